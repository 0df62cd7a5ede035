' Turns raw cell values into display text using style nodes read from an XML element. The
' constructor maps each field id in a child's "flds" list to that child node. getValByStyle finds
' the style for a field id, or first turns a sheet, row and column into a field id through a
' "ts/t/f" range node, and passes the node to FormatVal. FormatVal switches on the node's "t"
' attribute: 3 goes through myFormatDateTime, 1 tries a Number object with the "nfl" pattern and
' falls back to myFormatNumber, and 2 renders a percentage. The raw value sV and its text sTxt are
' passed by reference along this path.
Option Explicit On
Imports System
Imports System.Xml
Imports System.Web.UI
Imports System.Collections
Imports System.Data.SqlClient
Imports ESWeb10.Resources

Public Class ESFormat
    ''' <summary>
    ''' Maps a field id string to its style XmlElement. Only the constructor fills it, and lookups
    ''' compare keys by exact, case-sensitive string.
    ''' </summary>
    Private m_hFormat As Hashtable
    Public Sub New(ByVal stsRoot As XmlElement)
        m_hFormat = New Hashtable
        m_hFormat.Clear()
        ' A missing or childless root leaves the table empty, so every lookup takes the unstyled
        ' path in getValByStyle.
        If stsRoot Is Nothing OrElse stsRoot.ChildNodes.Count = 0 Then
            Return
        End If
        Dim oNode As XmlElement
        Dim arrFlds() As String, i As Integer
        ' "*" selects only element children. A child whose "flds" attribute is absent or empty
        ' adds no keys, while a list such as "a,,b" also stores an empty id.
        For Each oNode In stsRoot.SelectNodes("*")
            If oNode.GetAttribute("flds") <> "" Then
                arrFlds = oNode.GetAttribute("flds").Split(","c)
                For i = 0 To arrFlds.Length - 1
                    ' A field id listed again, in the same or a later style node, maps to the
                    ' last node listing it. Ids are not trimmed: "a, b" stores "a" and " b".
                    m_hFormat(arrFlds(i).ToString) = oNode
                Next
            End If
        Next
    End Sub
    '-----------------------------------------------------
    Public Function getValByStyle(ByVal sFldId As String, ByRef sV As String, ByRef sTxt As String) As Boolean
        ' Returns True only when a style node was found and applied. sTxt starts as a copy of sV,
        ' so a field with no style, or a style whose type writes nothing, shows the raw value.
        getValByStyle = False
        sTxt = sV
        Dim tpRoot As XmlElement = Nothing
        If m_hFormat.ContainsKey(sFldId) = True Then
            tpRoot = m_hFormat.Item(sFldId)
        End If
        If tpRoot Is Nothing = False Then
            FormatVal(tpRoot, sV, sTxt)
            getValByStyle = True
        End If
        If getValByStyle = False Then
            ' Unstyled numbers in exponent form are rewritten in both sV and sTxt. For example,
            ' "1.23E+3" goes through CDbl to 1230 and then becomes "1230". The search is
            ' case-sensitive and needs the E after the first character, so "1.2e5" stays as it is.
            If IsNumeric(sV) AndAlso sV.IndexOf("E") > 0 Then
                sV = Math.Round(CDbl(sV), 15).ToString()
                sTxt = sV
            End If
        End If
    End Function
    ''' <summary>
    ''' Resolves a cell position to a field id and then defers to the string overload. If no range
    ''' node matches, the id stays empty and the lookup succeeds only if some "flds" list held an
    ''' empty entry.
    ''' </summary>
    Public Sub getValByStyle(ByVal tpRoot As XmlElement, ByVal sh As Integer, ByVal r As Long, ByVal c As Long, ByRef sV As String, ByRef sTxt As String)
        Dim sFldId As String = ""
        ' Takes the first f node whose sh equals the sheet and whose inclusive r1..r2 and c1..c2
        ' ranges contain the cell. For example, r=5 and c=3 match r1=2, r2=10, c1=1, c2=4.
        Dim tpNode As XmlElement = tpRoot.SelectSingleNode("ts/t/f[@sh='" & sh & "' and @r1<=" & r & " and @r2>=" & r & " and @c1<=" & c & " and @c2>=" & c & "]")
        If tpNode Is Nothing = False Then
            sFldId = tpNode.GetAttribute("i")
        End If
        getValByStyle(sFldId, sV, sTxt)
    End Sub
    '-----------------------------------------------------
    Private Function myFormatNumber(ByVal oNode As XmlElement, ByVal sV As String) As String
        ' Non-numeric input is returned unchanged.
        If Not (IsNumeric(sV)) Then
            Return (sV)
        End If
        ' The attribute d sets the number of decimals (default 0), c=1 selects grouped "N" output
        ' instead of fixed "F", and m is a prefix. For example, "1234.567" with d=2, c=1, m="$"
        ' gives "$1,234.57" under a culture that uses comma grouping.
        Dim iD As Integer = 0
        Dim iC As Integer = 0 '0-敿也1-???2-??0.0%
        Dim sM As String = ""
        If (oNode.Attributes.GetNamedItem("d") IsNot Nothing) Then iD = oNode.GetAttribute("d")
        If (oNode.Attributes.GetNamedItem("c") IsNot Nothing) Then iC = oNode.GetAttribute("c")
        If (oNode.Attributes.GetNamedItem("m") IsNot Nothing) Then sM = oNode.GetAttribute("m")
        ' Math.Round uses round-half-to-even by default, so "2.5" with d=0 becomes 2. The rounded
        ' Double is stored back into the string sV before it is formatted again.
        sV = Math.Round(CDbl(sV), iD) '0ξ4???
        Dim sVf As String
        If iC = 1 Then
            sVf = CDbl(sV).ToString("N" & iD)
        Else
            sVf = CDbl(sV).ToString("F" & iD)
        End If

        If sM <> "" Then sVf = sM & "" & sVf
        Return sVf
    End Function

    ''' <summary>
    ''' Writes sTxt only for numeric types 1 and 2 with numeric input, and for type 3 with a date.
    ''' In every other case sTxt keeps whatever the caller passed. Its date switch matches
    ''' myFormatDateTime except that it has no d23 case.
    ''' </summary>
    Private Sub getVal_old(ByVal oNode As XmlElement, ByRef sV As String, ByRef sTxt As String)
        Dim iD As Integer = 0
        Dim iC As Integer = 0
        Dim sM As String = ""
        Dim sVT As String = sV
        Dim iT As Integer = oNode.GetAttribute("t")
        Select Case iT
            Case 0
                Exit Sub
            Case 1
                If IsNumeric(sV) = True Then
                    If (oNode.Attributes.GetNamedItem("d") IsNot Nothing) Then
                        iD = oNode.GetAttribute("d")
                    End If
                    If (oNode.Attributes.GetNamedItem("c") IsNot Nothing) Then
                        iC = oNode.GetAttribute("c")
                    End If
                    If (oNode.Attributes.GetNamedItem("m") IsNot Nothing) Then
                        sM = oNode.GetAttribute("m")
                    End If
                    sV = Math.Round(CDbl(sV), iD) '0ξ4???
                    If iC = 1 Then
                        sTxt = CDbl(sV).ToString("N" & iD)
                    Else
                        sTxt = CDbl(sV).ToString("F" & iD)
                    End If
                    If sM <> "" Then sTxt = sM & "" & sTxt
                End If
            Case 2
                If IsNumeric(sV) = True Then
                    If (oNode.Attributes.GetNamedItem("d") IsNot Nothing) Then
                        iD = oNode.GetAttribute("d")
                    End If
                    sTxt = CDbl(sV).ToString("p" & iD)
                End If
            Case 3 '??

                If IsDate(sV) = True Then
                    Dim sMd As String = oNode.GetAttribute("s")
                    Dim sNfmt As String = oNode.GetAttribute("nfl") '??????ʾ???
                    If Left(sMd, 1) = "d" Then '?????????????̡???????????????????? m -> M
                        sNfmt = Replace(sNfmt, "m", "M")
                    End If
                    Select Case sMd
                        Case "d1"
                            sTxt = getDbnum1(Year(sV), 0) & res.S00248 & getDbnum1(Month(sV), 1) & res.S00249 & getDbnum1(Day(sV), 1) & res.S00250
                        Case "d2"
                            sTxt = getDbnum1(Year(sV), 0) & res.S00248 & getDbnum1(Month(sV), 1) & res.S00249
                        Case "d3"
                            sTxt = getDbnum1(Month(sV), 1) & res.S00249 & getDbnum1(Day(sV), 1) & res.S00250
                        Case "d4", "d5", "d6"
                            sTxt = Format(CDate(sV), sNfmt)
                        Case "d7"
                            sTxt = Weekday(CDate(sV), Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                            sTxt = WeekdayName(sTxt, False, Microsoft.VisualBasic.FirstDayOfWeek.System)
                        Case "d8"
                            sTxt = Weekday(CDate(sV), Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                            sTxt = Right(WeekdayName(sTxt, True, Microsoft.VisualBasic.FirstDayOfWeek.System), 1)
                        Case "d9"
                            sTxt = Format(CDate(sV), sNfmt)
                        Case "d10"
                            sNfmt = Replace(sNfmt, "h:MM AM/PM", "h:mm tt")
                            sTxt = Format(CDate(sV), sNfmt)
                        Case "d11"
                            sNfmt = Replace(sNfmt, "h:MM", "H:mm")
                            sTxt = Format(CDate(sV), sNfmt)
                        Case "d12", "d13", "d14", "d15", "d16", "d17", "d18", "d19", "d20", "d21", "d22"
                            sTxt = Format(CDate(sV), sNfmt)
                        Case "t1"
                            '? ????????????????????????????13:36 ???ʾΪ13???
                            '?? nfl : h?? ???ʾΪ1 nfl : HH ???ʾΪ01 
                            sNfmt = Replace(sNfmt, "h", "H")
                            sTxt = Format(CDate(sV), sNfmt)
                        Case "t2"
                            sNfmt = Replace(sNfmt, "AM/PM", "tt")
                            sTxt = Format(CDate(sV), sNfmt)
                        Case "t3"
                            sNfmt = Replace(sNfmt, "h", "H")
                            sTxt = Format(CDate(sV), sNfmt)
                        Case "t4"
                            sNfmt = Replace(sNfmt, "AM/PM", "tt")
                            sTxt = Format(CDate(sV), sNfmt)
                        Case "t5"
                            sNfmt = Replace(sNfmt, "h", "H")
                            sTxt = Format(CDate(sV), sNfmt)
                        Case "t6"
                            sNfmt = Replace(sNfmt, "h", "H")
                            sTxt = Format(CDate(sV), sNfmt)
                        Case "t7"
                            sNfmt = Replace(sNfmt, res.S00269, "tt")
                            sTxt = Format(CDate(sV), sNfmt)
                        Case "t8"
                            sNfmt = Replace(sNfmt, res.S00269, "tt")
                            sTxt = Format(CDate(sV), sNfmt)
                        Case "t9"
                            sTxt = getDbnum1(Hour(CDate(sV)), 1) & res.S00251 & getDbnum1(Minute(CDate(sV)), 1) & res.S00252
                        Case "t10"
                            sTxt = Format(CDate(sV), "tt") & getDbnum1(Format(CDate(sV), "%h"), 1) & res.S00251 & getDbnum1(Minute(CDate(sV)), 1) & res.S00252
                        Case Else
                            sTxt = FormatDateTime(sV, DateFormat.ShortDate)
                    End Select
                End If
        End Select
    End Sub
    ' d22 -> 2000??3???15??
    Private Function getDbnum1(ByVal v As Integer, ByVal hasUnit As Boolean) As String
        ' Spells a value of up to four digits with resource words: S00254 through S00263 for the
        ' digits 0 to 9, and S00264 through S00266 as the tens, hundreds and thousands units,
        ' which are added only when hasUnit is true.
        Dim i As Integer, sInt As String, Length As Integer, sV As String
        Dim idx1 As Integer, idx2 As Integer, sPlace As String
        Dim oWrod(9) As String
        For i = 0 To 9
            oWrod(i) = res.ResourceManager.GetObject("S00" & (254 + i).ToString()) '0~8
        Next

        Dim oUnit(3) As String '???λ,???10,??ʮ,??ǧ
        oUnit(0) = ""
        oUnit(1) = res.S00264
        oUnit(2) = res.S00265
        oUnit(3) = res.S00266

        Dim sIdx(3, 4) As String
        ' The sign is dropped, zero returns the zero-digit word, and five or more digits come back
        ' as plain numerals.
        v = Math.Abs(v)
        If v = 0 Then Return oWrod(0)

        sInt = CStr(v)
        Length = Len(sInt)
        If Length > 4 Then Return CStr(v)
        idx2 = -1
        ' Walks the digits from the right, so slot 0 holds the ones digit and its empty unit, slot
        ' 1 the tens digit, and so on.
        For i = Length To 1 Step -1
            sPlace = Mid(sInt, i, 1)
            idx2 = idx2 + 1
            sIdx(0, idx2) = sPlace
            sIdx(1, idx2) = oWrod(sPlace)
            sIdx(2, idx2) = oUnit(idx2)
        Next

        idx1 = idx2
        sV = ""
        ' Rebuilds the text from the most significant slot. For v=15 with units, this gives word1,
        ' the tens unit, then word5. For 20 it gives word2, the tens unit, then word0, because
        ' zero digits are spelled too. For a year without units, 2024 gives four digit words.
        For i = idx1 To 0 Step -1

            If (hasUnit = True) Then
                sV = sV & sIdx(1, i) & sIdx(2, i)
            Else
                sV = sV & sIdx(1, i)
            End If

        Next
        '00?? ->?? ??????һ?????鵽??ͷΪ0?
        If sV.Length > 2 Then
            ' When the text starts with the one-digit word followed by the tens unit, Mid drops
            ' the first character. This turns word1, the tens unit, word5 into the tens unit
            ' followed by word5.
            If Left(sV, 2) = res.S00255 & res.S00264 Then sV = Mid(sV, 2)
        End If
        Return sV
    End Function
    ''' <summary>
    ''' Returns an empty string for input that is not a date. For "d" styles, every lowercase m in
    ''' the pattern becomes M so that it formats as a month. The d10, d11 and d23 cases then restore
    ''' minutes in their "h:MM" pieces, and d11 and d23 also switch to the 24-hour H.
    ''' </summary>
    Private Function myFormatDateTime(ByVal s As String, ByVal sNfl As String, ByVal sV As String) As String
        myFormatDateTime = ""
        If IsDate(sV) = False Then
            Return ""
        End If
        If Left(s, 1) = "d" Then '?????????????̡??? s???? s???? s???? m???? ???M
            sNfl = Replace(sNfl, "m", "M")
        End If
        Dim sTxt As String
        Select Case s
            ' d1 to d3 spell the parts with getDbnum1 and join them with resource unit words. The
            ' year is spelled digit by digit without place units, while the month and day use
            ' units.
            Case "d1"
                sTxt = getDbnum1(Year(sV), 0) & res.S00248 & getDbnum1(Month(sV), 1) & res.S00249 & getDbnum1(Day(sV), 1) & res.S00250
            Case "d2"
                sTxt = getDbnum1(Year(sV), 0) & res.S00248 & getDbnum1(Month(sV), 1) & res.S00249
            Case "d3"
                sTxt = getDbnum1(Month(sV), 1) & res.S00249 & getDbnum1(Day(sV), 1) & res.S00250
            Case "d4", "d5", "d6"
                sTxt = Format(CDate(sV), sNfl)
            Case "d7"
                ' The day number is computed with Sunday as day 1. d7 shows the full weekday name,
                ' and d8 keeps only the last character of the abbreviated name.
                sTxt = Weekday(CDate(sV), Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                sTxt = WeekdayName(sTxt, False, Microsoft.VisualBasic.FirstDayOfWeek.System)
            Case "d8"
                sTxt = Weekday(CDate(sV), Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                sTxt = Right(WeekdayName(sTxt, True, Microsoft.VisualBasic.FirstDayOfWeek.System), 1)
            Case "d9"
                sTxt = Format(CDate(sV), sNfl)
            Case "d10"
                sNfl = Replace(sNfl, "h:MM AM/PM", "h:mm tt")
                sTxt = Format(CDate(sV), sNfl)
            Case "d11"
                sNfl = Replace(sNfl, "h:MM", "H:mm")
                sTxt = Format(CDate(sV), sNfl)
            Case "d12", "d13", "d14", "d15", "d16", "d17", "d18", "d19", "d20", "d21", "d22"
                sTxt = Format(CDate(sV), sNfl)
            Case "d23"
                sNfl = Replace(sNfl, "h:MM", "H:mm")
                sTxt = Format(CDate(sV), sNfl)
            Case "t1"
                '? ????????????????????????????13:36 ???ʾΪ13???
                '?? nfl : h?? ???ʾΪ1 nfl : HH ???ʾΪ01 
                sNfl = Replace(sNfl, "h", "H")
                sTxt = Format(CDate(sV), sNfl)
            Case "t2"
                sNfl = Replace(sNfl, "AM/PM", "tt")
                sTxt = Format(CDate(sV), sNfl)
            Case "t3"
                sNfl = Replace(sNfl, "h", "H")
                sTxt = Format(CDate(sV), sNfl)
            Case "t4"
                sNfl = Replace(sNfl, "AM/PM", "tt")
                sTxt = Format(CDate(sV), sNfl)
            Case "t5"
                sNfl = Replace(sNfl, "h", "H")
                sTxt = Format(CDate(sV), sNfl)
            Case "t6"
                sNfl = Replace(sNfl, "h", "H")
                sTxt = Format(CDate(sV), sNfl)
            Case "t7"
                sNfl = Replace(sNfl, res.S00269, "tt")
                sTxt = Format(CDate(sV), sNfl)
            Case "t8"
                sNfl = Replace(sNfl, res.S00269, "tt")
                sTxt = Format(CDate(sV), sNfl)
            Case "t9"
                sTxt = getDbnum1(Hour(CDate(sV)), 1) & res.S00251 & getDbnum1(Minute(CDate(sV)), 1) & res.S00252
            Case "t10"
                Dim arrTxt() As String
                ' The AM/PM designator comes first, then the 12-hour hour. "%h" makes the
                ' single-character pattern a custom format, and its string result is converted to
                ' an Integer for getDbnum1. The minute follows, with each number joined to its
                ' resource unit word.
                arrTxt = {Format(CDate(sV), "tt"), getDbnum1(Format(CDate(sV), "%h"), 1), res.S00251, getDbnum1(Minute(CDate(sV)), 1), res.S00252}
                sTxt = String.Concat(arrTxt)
            Case Else
                ' Any style code not listed falls back to the short date form.
                sTxt = FormatDateTime(sV, DateFormat.ShortDate)
        End Select
        Return sTxt
    End Function
    Public Sub FormatVal(ByVal oNode As XmlElement, ByRef sV As String, ByRef sTxt As String)
        ' The "t" attribute must be present and numeric, because an empty string cannot convert to
        ' Integer. A type not handled below leaves sTxt as the caller set it.
        Dim iT As Integer = oNode.GetAttribute("t")

        Select Case iT
            Case 0
                Exit Sub
            Case 3
                ' A type 3 value that is not a date is shown raw, rather than the empty string
                ' myFormatDateTime would return.
                If IsDate(sV) = True Then
                    Dim sMd As String = oNode.GetAttribute("s")
                    Dim sNfmt As String = oNode.GetAttribute("nfl")
                    sTxt = myFormatDateTime(sMd, sNfmt, sV)
                Else
                    sTxt = sV
                End If
            Case 1
                Dim sNfmt As String = oNode.GetAttribute("nfl")

                If IsNumeric(sV) = True Then
                    Try
                        ' Number is bound late through Object. Any exception from constructing it
                        ' or applying the "nfl" pattern falls back to the d, c and m attributes in
                        ' myFormatNumber.
                        Dim oNumber As Object = New Number(sV)
                        oNumber.numberFormat(sNfmt)
                        sTxt = oNumber.ToString()
                    Catch ex As Exception
                        sTxt = myFormatNumber(oNode, sV)
                    End Try
                Else
                    sTxt = sV
                End If
            Case 2
                If IsNumeric(sV) = True Then
                    Dim iD As Integer = 0
                    If (oNode.Attributes.GetNamedItem("d") IsNot Nothing) Then iD = oNode.GetAttribute("d")
                    ' Percent format multiplies by 100 with d decimals. For example, "0.1234" with
                    ' d=1 gives 12.3 followed by a culture-dependent percent sign. Non-numeric
                    ' input leaves sTxt untouched.
                    sTxt = CDbl(sV).ToString("p" & iD)
                End If
        End Select
    End Sub
End Class
