' Shared constants for a web report and workbook system (log kinds, report kinds, cycles, access
' rights, data types, cell attribute defaults, trigger moments) and two helpers that keep a
' delimiter-separated string as a list of unique items. The constants hold no state, and the
' helpers touch only the strings they are given. f_appItemToList and f_itemExists use the same
' wrapped-delimiter test, so a list built by the one can be queried by the other with the same
' separator.
#Region "imports"
Imports System.io
Imports System.Web
#End Region

Namespace inc
Public Module pubfunc
#Region "Log 日志"
    Public Const esLogOp = 1 '操作日志
    Public Const esLogErr = 2 '错误日志
    Public Const esLogBak = 3 '备份日志
#End Region

#Region "report"
    Public Const esRepOther = 0 '其他
    Public Const esRepSheet = 1 '表单
    Public Const esRepBook = 2 '统计汇总表
    Public Const esRepReport = 3 '分析表
#End Region

#Region "按钮状态"
    Public Const esColorSelected = 192
    Public Const esColorDefault = -2147483640
    Public Const esFocusBtnColor = &HFFFFC8 'rgb(200,255,255)
#End Region

#Region "点不激活，单击只是选择"
    ''' <summary>
    ''' Members have no explicit values, so they take 0, 1 and 2 in order.
    ''' </summary>
    Public Enum esPrintProp
        eCopies
        eRange '份数和范围
        eTarget
    End Enum
#End Region

#Region "书和wi的标识"
    Public Const esBKTemp As String = "T"       '模板库
    Public Const esBKCase As String = "C"       '案件库
    Public Const esBKBook As String = "B"       '科目库
    Public Const esBKWi As String = "W"         '工作事项
#End Region

    ''' <summary>
    ''' Equals the smallest 32-bit signed integer, stored as a Double.
    ''' </summary>
    Public Const esMin As Double = -2147483648
#Region "连接"
    Public Const esById = 1
    Public Const esByName = 2
    Public Const esByNo = 3
    Public Const esByRt = 4
    ''' <summary>
    ''' esByPattern and esByLogin share the value 3 with esByNo, so a comparison against 3 alone
    ''' cannot tell these three apart.
    ''' </summary>
    Public Const esByPattern As Integer = 3  '3,4,5是对表单属性，表单类别以及表单进行分析的形式
    Public Const esByLogin = 3
#End Region

#Region "周期"
    Public Const esCycleYear = 1
    Public Const esCycleSemiYear = 2
    Public Const esCycleQuarter = 3
    Public Const esCycleMonth = 4
    Public Const esCycleSemiMonth = 5 '半月
    Public Const esCycleTenDay = 6
    Public Const esCycleWeek = 7
    Public Const esCycleDay = 8
    Public Const esCycleWorkShift = 9 '工班
    Public Const esCycleNo = 0
#End Region


#Region "报表"
    Public Const esRepGenMonth = 0 '一般月报
    Public Const esRepFinMonth = 1 '工程月报
#End Region

#Region "状态"
    Public Const esRTStateStop = 0
    Public Const esRTStateUse = 1
#End Region

#Region "访问权限"
    Public Const esACWrite = 1 '录入权
    Public Const esACRead = 2 '浏览权
    Public Const esACCreate = 3 '建立权
    Public Const esACDesign = 4 '表单设计权 

    Public Const esGiveTo = 1
    Public Const esGetFrom = 2
#End Region


#Region "数据字推状态"
    Public Const esDTStateInitial = 0 '初始化的
    Public Const esDTStateCreated = 1 '已建立
    Public Const esDTStateStop = 2
#End Region

#Region "数据类别"
    Public Const esTypeNum = 1
    Public Const esTypeString = 2
    Public Const esTypeDate = 3
    Public Const esTypeLogic = 4
    Public Const esTypeVar = 5 '一行一列的区域
    Public Const esTypeNone = 0
    Public Const esTypePic = 6
    Public Const esTypeLink = 7
    Public Const esTypeUrl = 20
    Public Const esTypeFp = 21
#End Region

#Region "关键字"
    Public Const esGlWord = 1
    Public Const esGlSubject = 2
#End Region

#Region "预印末几个字段"
    Public Const CFtr_assigned = 0
    Public Const CFtr_fixed = 1
    Public Const CFtr_calculated = 2
#End Region
    '工作事项状态
    Public Enum wi_state1
        Normal = 0
        saveTemp = 1
        untread = 2
    End Enum
    ''' <summary>
    ''' These plain constants and the wi_state1 enum above use the same numbers 0 to 2 under
    ''' different meanings.
    ''' </summary>
    Public Const wiState_wait = 0
    Public Const wiState_open = 1
    Public Const wiState_close = 2


#Region "属性获取的常量"
    ''' <summary>
    ''' Default cell attribute values; AttRn and AttCn both default to a span of 1.
    ''' </summary>
    Public Const AttRn = 1
    Public Const AttCn = 1
    Public Const AttAutowrap = 0
    Public Const AttFont = "宋体"
    Public Const AttFontsize = "10pt"
    Public Const AttAlign = "left"
    Public Const AttValign = "bottom"
    Public Const AttClass = "td0000"
    Public Const AttBgcolor = "#FFFFFF"
    Public Const AttFontcolor = "#000000"
    Public Const AttEnabled = 1
#End Region

    Public Const esManual = 0
    Public Const esAuto = 1
    Public Const esWhenNew = 2
    Public Const esWhenOpen = 3
    Public Const esWhenRead = 4
    Public Const esBeforeSave = 5
    ''' <summary>
    ''' esWhenSave and esWhenDelete reuse 0 and 1, the values of esManual and esAuto.
    ''' </summary>
    Public Const esWhenSave = 0
    Public Const esWhenDelete = 1

    Public Const kCssHidden As String = "xlHidden"
    Public Const kDpi As Integer = 96
    Public Const kPtPerInch As Integer = 72


    ''' <summary>
    ''' 添加项目到列表中
    ''' </summary>
    ''' <param name="itemName"></param>
    ''' <param name="itemList"></param>
    ''' <param name="splitChar"></param>
    ''' <param name="ignoreChkRepeat">忽略检查重复，主要用于大量数据的处理，提升处理速度.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function f_appItemToList(ByVal itemName As String, ByRef itemList As String, Optional splitChar As String = ",", Optional ignoreChkRepeat As Boolean = False) As Boolean
        Dim iPos As Integer
        ' An empty or Nothing list takes the item as is, without a duplicate check, so an empty
        ' itemName also becomes the whole list.
        If IsNothing(itemList) OrElse itemList.Length = 0 Then
            itemList = itemName
        Else
            ' With ignoreChkRepeat set, iPos keeps its default 0 and the item is always appended.
            If Not ignoreChkRepeat Then
                ' Both sides are wrapped in the separator so only whole items match: item "b" in
                ' list "a,bc" searches ",b," in ",a,bc,", finds nothing, and the list becomes
                ' "a,bc,b". Letter case follows the project's Option Compare setting.
                iPos = InStr(1, splitChar + itemList + splitChar, splitChar + itemName + splitChar)
            End If
            If iPos = 0 Then '不存在
                itemList = itemList + splitChar + itemName
            End If
        End If
        ' The result is always True, whether the item was appended or already present.
        Return True
    End Function

    ''' <summary>
    ''' 判断列表中是否包含项目
    ''' </summary>
    ''' <param name="itemName"></param>
    ''' <param name="itemList"></param>
    ''' <param name="splitChar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function f_itemExists(ByVal itemName As String, ByRef itemList As String, Optional splitChar As String = ",") As Boolean
        ' itemList is passed ByRef but is only read here.
        If IsNothing(itemList) OrElse itemList.Length = 0 Then Return False
        ' Same whole-item test as f_appItemToList: "b" is not found in "a,bc", but "bc" is.
        Return InStr(splitChar + itemList + splitChar, splitChar + itemName + splitChar) > 0
    End Function

End Module
End Namespace
