' Declares enums named after Excel object-model constants for borders, line styles, IME modes,
' data validation and conditional formatting; values follow Excel's own numbering, so many are
' negative or non-contiguous.
Imports ESWeb10.ESWeb10
Namespace Global.ESWeb10.Excel
''' <summary>
''' Width does not rise with the number: xlMedium is -4138 while xlThick is 4, so compare members by
''' name rather than by value order.
''' </summary>
Public Enum XlBorderWeight
    xlHairline = 1
    xlThin = 2
    xlThick = 4
    xlMedium = -4138
End Enum
Public Enum XlLineStyle
    xlContinuous = 1
    xlDash = -4115
    xlDashDot = 4
    xlDashDotDot = 5
    xlDot = -4118
    xlDouble = -4119
    xlLineStyleNone = -4142
    xlSlantDashDot = 13
End Enum
''' <summary>
''' Friend, like the rest of the Excel enums below this one, so only code in this assembly can use
''' it.
''' </summary>
Friend Enum XlIMEMode
    xlIMEModeNoControl = 0
    xlIMEModeOn = 1
    xlIMEModeOff = 2
    xlIMEModeDisable = 3
    xlIMEModeHiragana = 4
    xlIMEModeKatakana = 5
    xlIMEModeKatakanaHalf = 6
    xlIMEModeAlphaFull = 7
    xlIMEModeAlpha = 8
    xlIMEModeHangulFull = 9
    xlIMEModeHangul = 10
End Enum

Friend Enum XlDVType
    xlValidateInputOnly = 0
    xlValidateWholeNumber = 1
    xlValidateDecimal = 2
    xlValidateList = 3  ' 序列
    xlValidateDate = 4
    xlValidateTime = 5
    xlValidateTextLength = 6
    xlValidateCustom = 7
End Enum
Friend Enum XlFormatConditionOperator
    xlBetween = 1   ' 介于
    xlNotBetween = 2    ' 未介于
    xlEqual = 3     ' 等于
    xlNotEqual = 4  ' 不等于
    xlGreater = 5   ' 大于
    xlLess = 6      ' 小于
    xlGreaterEqual = 7 ' 大于或等于
    xlLessEqual = 8 ' 小于或等于
End Enum
Friend Enum XlContainsOperator
    xlContains = 0
    xlDoesNotContain = 1
    xlBeginsWith = 2
    xlEndsWith = 3
End Enum
Friend Enum XlDVAlertStyle
    xlValidAlertStop = 1
    xlValidAlertWarning = 2
    xlValidAlertInformation = 3
End Enum


''' <summary>
''' Values skip 7, 14 and 15, so a loop from 1 to 17 or a range check would hit numbers with no
''' member.
''' </summary>
Friend Enum XlFormatConditionType
    xlCellValue = 1
    xlExpression = 2
    xlColorScale = 3
    xlDatabar = 4
    xlTop10 = 5
    xlIconSets = 6
    xlUniqueValues = 8
    xlTextString = 9
    xlBlanksCondition = 10
    xlTimePeriod = 11
    xlAboveAverageCondition = 12
    xlNoBlanksCondition = 13
    xlErrorsCondition = 16
    xlNoErrorsCondition = 17
End Enum
End Namespace

Namespace Global.ESWeb10.Excel
' 条件格式里的时间期间
Friend Enum XlTimePeriods
    ''' <summary>
    ''' Values are not in time order: xlTomorrow is 6 and xlThisMonth is 9, after xlLastMonth at 5,
    ''' so sorting by value does not sort by date.
    ''' </summary>
    xlToday = 0
    xlYesterday = 1
    xlLast7Days = 2
    xlThisWeek = 3
    xlLastWeek = 4
    xlLastMonth = 5
    xlTomorrow = 6
    xlNextWeek = 7
    xlNextMonth = 8
    xlThisMonth = 9
End Enum
End Namespace
