Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
''' <summary>
''' The module holds no fields, so each routine works only on its arguments and ByRef parameters,
''' and no call depends on an earlier one.
''' </summary>
Public Module PubWeb

    ''' <summary>
    ''' The numeric value of each member is the rotation offset that getKey uses. Encrypt and
    ''' Decrypt must be given the same member for a round trip to succeed.
    ''' </summary>
    Public Enum esSec_op
        Tpxml = 0
        RcXml = 1
        LockAreaXml = 2
        printXml = 3
    End Enum

    '2014.07.07
    Public Sub ReleaseComObject(ByRef obj As Object)
        ' obj is ByRef, so the assignment to Nothing at the end also clears the caller's variable.
        ' A Nothing argument returns at once.
        If (obj Is Nothing) Then
            Return
        End If
        '未必一定要加排错处理
        '当使用Office组件导致内存无法释放，一般发生于用户数多的情况下，大量使用Office组件。
        If Marshal.IsComObject(obj) Then Marshal.FinalReleaseComObject(obj)
        obj = Nothing
    End Sub
    ''' <summary>
    ''' v arrives as text and is converted implicitly to Single for Pt2Px; the Integer result comes
    ''' back as text. For example, "15" in points gives 15/72*96 = 20, so the name is "xlHeight-20".
    ''' </summary>
    Public Function GetCssClsHeightName(v As String, Optional isPt As Boolean = True) As String
        If isPt Then
            v = Pt2Px(v)
        End If
        Return "xlHeight-" & v
    End Function
    ''' <summary>
    ''' The ratio 96/72 maps points to pixels. The Double result is narrowed to Integer with VB's
    ''' round-half-to-even: 11pt gives 14.67 and becomes 15, while 10.5pt gives exactly 14.
    ''' </summary>
    Public Function Pt2Px(v As Single) As Integer
        Return v / 72 * 96
    End Function
    ''' <summary>
    ''' This is the inverse of Pt2Px, kept to two decimals: 20px gives 15, and 13px gives 9.75.
    ''' </summary>
    Public Function Px2Pt(v As Integer) As Single
        Return Math.Round(v / 96 * 72, 2)
    End Function

    ''' <summary>
    ''' Builds an A1-style address with the column letters first, so row 3 and column 28 give "AB3".
    ''' </summary>
    Public Function CellCombiner(ByVal rn As Long, ByVal cn As Long) As String
        Return ColCombiner(cn) & rn
    End Function
    ''' <summary>
    ''' Produces at most two letters, so it covers columns 1 through 702 (A through ZZ). A multiple
    ''' of 26 borrows a full 26 into the suffix so that no letter is zero: 52 gives suffix 26 and
    ''' prefix (52-26)\26 = 1, which is "AZ".
    ''' </summary>
    Public Function ColCombiner(ByVal Col As Long) As String
        Dim A As Integer = 65
        Dim xColCount, ColSuffix As Integer
        If Col > 26 Then
            ColSuffix = Col Mod 26
            If ColSuffix = 0 Then
                ColSuffix = 26
            End If
            xColCount = (Col - ColSuffix) \ 26
        Else
            xColCount = Col
            ColSuffix = 0
        End If
        ColCombiner = Chr(A + xColCount - 1)
        If ColSuffix > 0 Then
            ColCombiner = ColCombiner & Chr(A + ColSuffix - 1)
        End If
        Return ColCombiner
    End Function
    ''' <summary>
    ''' Strips the "$" marks, then treats every character before the first digit as column letters
    ''' and the rest as the row. "$AB$12" gives rn=12 and cn=28. The function returns False for
    ''' empty input, for input with no digits, for a decimal or out-of-range row, or for an invalid
    ''' column.
    ''' </summary>
    Function CellInterpreter(ByVal CellAddr As String, ByRef rn As Long, ByRef cn As Long) As Boolean
        Dim s As String, i, sLen As Integer
        Dim sC, sR As String
        Dim xAddr As String = CellAddr.Replace("$", "")
        sLen = Len(xAddr)
        If sLen = 0 Then Return False
        sC = ""
        sR = ""
        For i = 1 To sLen
            s = Mid(xAddr, i, 1)
            If IsNumeric(s) Then
                sR = Mid(xAddr, i)
                Exit For
            Else
                sC = sC & s
            End If
        Next
        ' rn is reset before validation, but cn keeps its old value on the early False returns, so
        ' callers should read both only after a True result.
        rn = 0
        If Trim(sR) = "" Then Return False
        If Not IsNumeric(sR) Then Return False
        If InStr(sR, ".") Then Return False
        ' Rows are limited to 1 through 65535; for example, "A70000" is rejected.
        If CInt(sR) < 1 Or CInt(sR) > 65535 Then Return False
        rn = sR
        cn = ColInterpreter(sC)
        ' A missing column part (as in "12") gives 0, and more than two letters gives -1; both
        ' fail here.
        If cn <= 0 Then Return False
        Return True
    End Function
    ''' <summary>
    ''' A purely numeric string is returned as its number. Otherwise the letters are read in base 26
    ''' with A=1, so "AB" gives 1*26+2 = 28.
    ''' </summary>
    Private Function ColInterpreter(ByVal ColA As String) As Long
        '只可解释 1-256类型的列区间（包含1,256）
        Dim iColSub1 As String, iColSuffix As Integer, ColCount As Long
        Dim xColCount, ColSuffix As Integer
        Dim ColA1 As String = UCase(Replace(ColA, "$", ""))
        If Trim(ColA1) = "" Then Return 0
        If IsNumeric(ColA1) Then Return CInt(ColA1)
        iColSuffix = Len(ColA1)
        If iColSuffix > 2 Then Return -1

        ColCount = 0
        For xColCount = 1 To iColSuffix
            iColSub1 = Mid(ColA1, xColCount, 1)
            ColCount = ColCount * 26 + (Asc(iColSub1) - 65 + 1)
        Next

        Return ColCount
    End Function
    ''' <summary>
    ''' The plaintext is UTF-8. getKey always returns 8 ASCII characters, which matches the 8-byte
    ''' size that DES requires, and the same bytes serve as both Key and IV.
    ''' </summary>
    Public Function Encrypt(ByVal pToEncrypt As String, ByVal op As esSec_op) As Byte()
        Dim sKey As String = getKey(op)
        Dim des As New DESCryptoServiceProvider() 'Here des acts as an object originated by the cryptography class.
        Dim inputByteArray() As Byte 'Declaration of byte array (just a declartion no object has been declared here).
        inputByteArray = Encoding.UTF8.GetBytes(pToEncrypt) ' Encoding.UTF8.GetBytes method is used to convert string into byte.
        des.Key = ASCIIEncoding.ASCII.GetBytes(sKey)
        des.IV = ASCIIEncoding.ASCII.GetBytes(sKey)
        Dim ms As New MemoryStream() 'Originating a object of Memory stream for holding encrypted stream.
        Dim cs As New CryptoStream(ms, des.CreateEncryptor, CryptoStreamMode.Write) 'Origination of object of cryptostream  Which further needs 3 parameters here one is Memory stream second one is our  Encrytor type and last one is mode of Cryptostream.
        cs.Write(inputByteArray, 0, inputByteArray.Length) 'Here actually Encrytion or conversion of our string into encrypted stream beginns.
        ' FlushFinalBlock pads and writes the last block into ms. Without it, ToArray would lack
        ' the final partial block, and Decrypt would fail on the output.
        cs.FlushFinalBlock()
        Return ms.ToArray()
    End Function
    ''' <summary>
    ''' This mirrors Encrypt. It needs the same op so that getKey yields the same key and IV, and it
    ''' decodes the recovered bytes as UTF-8.
    ''' </summary>
    Public Function Decrypt(ByVal pToDecrypt As Byte(), ByVal op As esSec_op) As String
        Dim sKey As String = getKey(op)
        Dim des As New DESCryptoServiceProvider()
        des.Key = ASCIIEncoding.ASCII.GetBytes(sKey)
        des.IV = ASCIIEncoding.ASCII.GetBytes(sKey)
        Dim ms As New MemoryStream()
        Dim cs As New CryptoStream(ms, des.CreateDecryptor, CryptoStreamMode.Write)
        cs.Write(pToDecrypt, 0, pToDecrypt.Length)
        cs.FlushFinalBlock()
        Return Encoding.UTF8.GetString(ms.ToArray())
    End Function
    ''' <summary>
    ''' Returns the characters of the table rotated to start at index op. For example, op=2 takes
    ''' elements 2 through 7 and then 0 through 1, so the length is always 8.
    ''' </summary>
    Public Function getKey(ByVal op As esSec_op) As String
        Dim i As Integer, j As Integer, s As String
        Dim s2 As Integer() = {49, 50, 51, 52, 53, 54, 55, 56}
        s = ""
        j = UBound(s2)
        ' Out-of-range offsets are clamped, so a negative op acts like 0 and anything above the
        ' last index acts like 7.
        If op < 0 Then op = esSec_op.Tpxml
        If op > j Then op = j
        For i = op To j
            s = s & Chr(s2(i)).ToString
        Next i
        For i = 0 To op - 1
            s = s & Chr(s2(i)).ToString
        Next
        Return s
    End Function
    '将数值型（double）转换成日期字符串
    Public Function numToDate(ByVal x As Double) As String
        ' Reads a day serial in which 2 stands for 1900-01-01. The integer part gives the date and
        ' the fraction gives the time of day, working in milliseconds per unit.
        Dim time_s As Long
        Dim time_m As Long
        Dim time_h As Long
        Dim time_d As Long
        Dim strH, strT As String
        Dim xDay As Integer
        Dim xTime As Double
        Dim xH, xM, xS As Integer
        Dim myDate As DateTime
        If Not IsNumeric(x) Then Return ""
        strT = ""
        strH = ""
        time_s = 1000
        time_m = time_s * 60
        time_h = time_m * 60
        time_d = time_h * 24
        xDay = Int(x)
        xTime = x - xDay
        '将数值型（double）转换成日期字符串
        If xDay > 2 Then
            myDate = DateAdd("d", xDay - 2, #1/1/1900#)
            strT = myDate.ToShortDateString()
        End If
        ' 构建时间
        xH = xTime * time_d \ time_h
        xM = (xTime * time_d - xH * time_h) \ time_m
        xS = (xTime * time_d - xH * time_h - xM * time_m) \ time_s
        If Not (xH = 0 And xM = 0 And xS = 0) Then
            strH = TimeSerial(xH, xM, xS)
            ' A time with no date part leaves a leading space, as in " 12:00:00". Both parts are
            ' formatted with the current culture.
            strT = strT & " " & strH
        End If
        numToDate = strT
    End Function
    ' 将日期字符串（短日期或者长日期）转换为数值（1900-01-01 的序列值为 2,后续每天加 1 ; 小时折算为 0.x ）
    Public Function dateToNum(ByVal s As String) As Double
        ' This is the inverse of numToDate. Days are counted from 1900-01-01 and offset by 2, and
        ' the time of day becomes a fraction of 86400000 ms.
        Dim time_s As Long
        Dim time_m As Long
        Dim time_h As Long
        Dim time_d As Long
        Dim xH, xM, xS As Integer
        Dim xH2 As Double
        Dim myDate As DateTime
        time_s = 1000
        time_m = time_s * 60
        time_h = time_m * 60
        time_d = time_h * 24
        ' Text that IsDate rejects yields 0, which is lower than any serial this function
        ' otherwise returns.
        If Not IsDate(s) Then Return 0
        myDate = s
        ' 将日期字符串（短日期或者长日期）转换为数值
        dateToNum = DateDiff("d", #1/1/1900#, myDate) + 2 '2 为 1900-01-01
        ' Dates before 1900-01-01 are clamped to serial 2.
        If dateToNum < 2 Then dateToNum = 2
        xH = Hour(myDate)
        xM = Minute(myDate)
        xS = Second(myDate)
        If Not (xH = 0 And xM = 0 And xS = 0) Then
            ' The fraction is rounded to 10 decimals through Format before it is added. For
            ' example, 06:00:00 gives 0.25, so 1900-01-03 06:00 becomes 4.25.
            xH2 = Format((xH * time_h + xM * time_m + xS * time_s) / time_d, "0.0000000000")
            dateToNum = dateToNum + xH2
        End If
    End Function
    '2014 专业版
    Public Function instead(ByVal s As String, ByVal k As Short) As String
        ' Blank or whitespace-only input is returned untouched. Other input loses trailing spaces,
        ' and k picks which quote kind is doubled. For example, "O'Brien " with k=1 gives
        ' "O''Brien".
        instead = s
        If Trim(s) <> "" Then
            instead = RTrim(instead)
            If k = 1 Then '数据库操作前对自带引号进行处理
                instead = Replace(instead, "'", "''")
            ElseIf k = 2 Then  '数据库输出时替换回来
                instead = Replace(instead, """", """""")
            Else '数据库操作前对自带引号进行处理
                instead = Replace(instead, "'", "''")
                instead = Replace(instead, """", """""")
            End If
        End If
    End Function
    ''' <summary>
    ''' 集合的数据合并操作，将itemName加入到itemList集合中。50万数据测试63秒。
    ''' </summary>
    ''' <param name="itemName">集合内容元素</param>
    ''' <param name="itemList">集合</param>
    ''' <param name="splitChar">分隔符，默认逗点（,）。目前只支持单个分隔符。</param>
    ''' <returns>始终返回True。</returns>
    ''' <remarks></remarks>
    Public Function f_appItemToList(ByVal itemName As String, ByRef itemList As String, Optional ByVal splitChar As String = ",") As Boolean
        Dim i As Integer
        ' Both the list and the item are wrapped in splitChar, so only whole items match. Adding
        ' "b" to "a,bc" searches ",a,bc," for ",b,", finds nothing, and gives "a,bc,b". An item
        ' that is already present leaves the list unchanged.
        If itemList = "" Then
            itemList = itemName
        Else
            i = InStr(1, splitChar & itemList & splitChar, splitChar & itemName & splitChar)
            If i = 0 Then
                itemList = itemList & splitChar & itemName
            End If
        End If
        Return True
    End Function
    '2013.12.27
    Public Function f_removeItemFromList(ByVal itemName As String, _
                                         ByRef itemList As String, _
                                         Optional ByVal splitChar As String = ",") As Boolean
        ' Removing the only item empties the list. An empty list returns False, and False also
        ' signals that the item was not found, since the length did not drop.
        Dim xl As Integer = itemList.Length
        If xl = 0 Then Return False
        If itemList = itemName Then
            itemList = ""
            Return True
        End If
        ' Wrapping makes the first and last items removable too. Removing "b" from "a,b,c" gives
        ' ",a,b,c," then ",a,c,".
        itemList = (splitChar & itemList & splitChar).Replace(splitChar & itemName & splitChar, splitChar)
        ' This drops the one-character wrappers added above, so it relies on splitChar being a
        ' single character.
        itemList = itemList.Substring(1, itemList.Length - 2)
        Return itemList.Length < xl
    End Function
    ''' <summary>
    ''' A "*" on either side absorbs the other set. Otherwise each set2 item is trimmed and appended
    ''' unless already present, so "a,b" merged with "b, c" gives "a,b,c".
    ''' </summary>
    Public Sub f_mergeSet(ByRef set1 As String, ByVal set2 As String, Optional ByVal splitChar As String = ",")
        Dim A2() As String, i As Integer
        If set1 = "*" Or set2 = "*" Then
            set1 = "*"
            Return
        End If
        A2 = Split(set2, splitChar)
        For i = 0 To UBound(A2)
            f_appItemToList(Trim(A2(i)), set1, splitChar)
        Next
    End Sub
    ''' <summary>
    ''' 判断两个集合是否存在交集
    ''' </summary>
    ''' <param name="set1">集合1</param>
    ''' <param name="set2">集合2</param>
    ''' <returns>True则表示存在交集，False不存在交集</returns>
    ''' <remarks></remarks>
    Public Function f_hasIntersection(ByVal set1 As String, ByVal set2 As String, Optional ByVal splitChar As String = ",") As Boolean

        ' With either set empty, Exit Function leaves the default result False.
        If Len(set1) = 0 Or Len(set2) = 0 Then Exit Function
        Dim j() As String, i As Integer
        ' The set2 items are not trimmed here, unlike in f_mergeSet, so "a, b" checks " b" with
        ' its space.
        j = Split(set2, splitChar)
        For i = 0 To UBound(j)
            If f_itemExists(j(i), set1, splitChar) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' 判断集合的数据存在操作，如果itemName已经存在于itemList中，则返回True，否则返回False。50万数据测试30秒。
    ''' </summary>
    ''' <param name="itemName">集合内容元素</param>
    ''' <param name="itemList">集合</param>
    ''' <param name="splitChar">分隔符，默认逗点（,）。目前只支持单个分隔符。</param>
    ''' <returns>已经存在则返回True，否则为False</returns>
    ''' <remarks></remarks>
    Public Function f_itemExists(ByVal itemName As String, ByRef itemList As String, Optional ByVal splitChar As String = ",") As Boolean
        If Len(itemList) = 0 Then Return False
        ' The same delimiter wrapping as f_appItemToList ensures that "b" is not found inside
        ' "a,bc". itemList is ByRef but is never changed.
        Return InStr(splitChar & itemList & splitChar, splitChar & itemName & splitChar) > 0
    End Function
    ''' <summary>
    ''' 合并Hash value
    ''' </summary>
    ''' <param name="objHash">Dictionary</param>
    ''' <param name="itemSpe">值间隔符号</param>
    ''' <param name="keyValSpe">键值之间的分隔符</param>
    ''' <param name="keyIsFirst">keyValSpe参数有定义，键是否写在前面</param>
    ''' <returns></returns>
    ''' <remarks>2013.01.28</remarks>
    <CLSCompliant(False)> Public Function joinHash(ByRef objHash As Scripting.Dictionary, Optional ByVal itemSpe As String = "", Optional ByVal keyValSpe As String = "", Optional ByVal keyIsFirst As Boolean = False) As String
        ' Each entry becomes its key alone, unless its value is non-empty, keyValSpe is given, and
        ' the value differs from the key. Such an entry becomes value+sep+key, or key+sep+value
        ' when keyIsFirst is set. With ";" and "=" and keyIsFirst, the entries k1→v1 and k2→k2
        ' give "k1=v1;k2".
        Dim xRtn As String = "", i, j As Integer, vKey, vVal, xwkVal As String
        For i = 0 To objHash.Count - 1
            vVal = objHash.Items(i)
            vKey = objHash.Keys(i)
            If Len(vVal) > 0 And Len(keyValSpe) > 0 And vKey <> vVal Then
                If Not keyIsFirst Then
                    xwkVal = vVal & keyValSpe & vKey
                Else
                    xwkVal = vKey & keyValSpe & vVal
                End If
            Else
                xwkVal = vKey
            End If
            If i > 0 Then
                xRtn = xRtn & itemSpe
            End If
            xRtn = xRtn & xwkVal
        Next
        Return xRtn
    End Function
    ''' <summary>
    ''' Only the files directly in the folder are scanned. Any failure, such as a missing folder, is
    ''' swallowed, so the sub never throws.
    ''' </summary>
    Public Sub DeleteOldFileInDir(ByVal GIFpath As String)
        Try
            Dim dir As DirectoryInfo = New DirectoryInfo(GIFpath)
            Dim file As FileInfo

            For Each file In dir.GetFiles
                '删除超过3小时的临时图片PDF文件
                '2010.8.16 添加 删除创建不到3小时的文件 但超过2小时未写入的文件
                '当用户多时，创建文件量较大，防止造成目录夹文件数量超过5000
                If DateDiff("h", file.LastWriteTime, Now) >= 2 Then
                    ' Each delete has its own Try, so a locked file is skipped and the loop goes
                    ' on with the rest.
                    Try
                        file.Delete()
                    Catch
                    End Try
                End If
            Next
            dir = Nothing
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' 集合差集操作
    ''' </summary>
    ''' <param name="set1">集合1</param>
    ''' <param name="set2">集合2</param>
    ''' <returns>集合差集</returns>
    ''' <remarks></remarks>
    Public Function f_setMinus(ByVal set1 As String, ByVal set2 As String, Optional ByVal splitChar As String = ",") As String
        ' Keeps the set1 items, in order and with any duplicates, whose wrapped form is absent
        ' from the wrapped set2. "a,b,c" minus "b" gives "a,c". Any runtime error jumps to L1 and
        ' returns "".
        On Error GoTo L1
        Dim h(), w2, ret As String, i As Long, xl As Long, wkSet As String
        wkSet = splitChar & set2 & splitChar
        h = Split(set1, splitChar)
        xl = UBound(h)
        For i = 0 To xl
            w2 = splitChar & h(i) & splitChar
            If InStr(1, wkSet, w2) = 0 Then
                If ret = "" Then
                    ret = h(i)
                Else
                    ret = ret & splitChar & h(i)
                End If
            End If
        Next
        f_setMinus = ret
L0:
        Return f_setMinus
L1:
        f_setMinus = ""
        Resume L0
    End Function
    ''' <summary>
    ''' Deep-copies through a binary serialize and deserialize round trip in a Clone context. Every
    ''' object in the graph must be serializable, and the caller must cast the Object result.
    ''' </summary>
    Public Function CloneObject(ByRef obj As Object, Optional ByVal copynum As Integer = 1) As Object
        Dim ms As New MemoryStream
        Dim binaryFormatter As BinaryFormatter
        Dim strcntx As New StreamingContext(StreamingContextStates.Clone)
        binaryFormatter = New BinaryFormatter(Nothing, strcntx)
        binaryFormatter.Serialize(ms, obj)
        ms.Seek(0, SeekOrigin.Begin)
        Dim xObj = binaryFormatter.Deserialize(ms)
        ms.Close()
        Return xObj
    End Function
    ''' <summary>
    ''' Number and Description are overwritten, but Source keeps the earlier entries. Pushing "A"
    ''' onto an existing source "B" gives "A" CRLF "B", so the newest entry comes first.
    ''' </summary>
    Public Sub assignErr(ByRef errInfo As ESCommon.CESType_ErrInfo, ByVal errNumber As String, ByVal errPara As String, ByVal errSource As String)
        errInfo.Number = errNumber
        errInfo.Description = errPara
        errInfo.source = push(errSource, errInfo.source)
    End Sub


    Public Function push(itm As String, stack As String) As String
        ' An empty stack yields the item alone, with no leading line break.
        Return itm & IIf(stack = "", "", vbCrLf & stack)
    End Function
    ''' <summary>
    ''' Works as an insert-or-overwrite, so a key appears at most once and a later value replaces an
    ''' earlier one.
    ''' </summary>
    Public Sub appendProp(ByRef h As Hashtable, ByVal k As String, ByVal v As Object)
        If h.ContainsKey(k) Then
            h.Item(k) = v
        Else
            h.Add(k, v)
        End If
    End Sub
    ''' <summary>
    ''' The fallback v is returned when the key is absent. A stored Nothing is returned as Nothing,
    ''' not replaced by the fallback.
    ''' </summary>
    Public Function getProp(ByRef h As Hashtable, ByVal k As String, Optional ByVal v As Object = Nothing) As Object
        If h.ContainsKey(k) Then
            Return h.Item(k)
        End If
        Return v
    End Function
    Public Sub removeProp(ByRef h As Hashtable, ByVal k As String)
        If h.ContainsKey(k) Then
            h.Remove(k)
        End If
    End Sub
    ''' <summary>
    ''' Builds the cell key "sheet-row-col", such as "1-5-3", which parseId splits back apart.
    ''' </summary>
    Public Function joinId(ByVal sh As Integer, ByVal r As Long, ByVal c As Long) As String
        Return sh.ToString & "-" & r.ToString & "-" & c.ToString
    End Function
    ''' <summary>
    ''' The id must have at least three dash-separated numeric parts. A negative part can't
    ''' round-trip, since its sign adds another separator.
    ''' </summary>
    Public Sub parseId(ByVal id As String, ByRef sheetNo As Integer, ByRef r As Integer, ByRef c As Integer)
        sheetNo = Split(id, "-")(0)
        r = Split(id, "-")(1)
        c = Split(id, "-")(2)
    End Sub
    ''' <summary>
    ''' This is the get-or-create step that every Push routine shares. One Hashtable per cell, keyed
    ''' by joinId, is seeded once with t, r and c, so later calls for the same cell add to that same
    ''' entry.
    ''' </summary>
    Private Function PushIn(ByRef h As Hashtable, ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer) As Hashtable
        Dim k As String = joinId(sh, r, c)
        Dim x As Hashtable
        If h.ContainsKey(k) Then
            x = h.Item(k)
        Else
            x = New Hashtable
            x.Add("t", sh)
            x.Add("r", r)
            x.Add("c", c)
            h.Add(k, x)
        End If
        Return x
    End Function
    Public Sub PushCss(ByRef h As Hashtable, ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer, ByVal xl As String)
        Dim x As Hashtable
        x = PushIn(h, sh, r, c)

        ' "xl" is the same key that PushMerge writes for css, so whichever call runs last for a
        ' cell wins.
        appendProp(x, "xl", xl)
    End Sub
    Public Sub PushV(ByRef h As Hashtable, ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer, ByVal v As String, ByVal txt As String)
        Dim x As Hashtable
        x = PushIn(h, sh, r, c)

        appendProp(x, "v", v)
        appendProp(x, "txt", txt)
    End Sub
    'createdropdown 是否生成下拉图片
    Public Sub PushCell(ByRef h As Hashtable, ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer, ByVal bt As Integer, ByVal f As Integer, ByVal v As String, ByVal txt As String, ByVal createdropdown As Boolean, ByVal s As String, ByVal sn As String, ByVal mia As Integer, ByVal src As String)
        ' With createdropdown set, s, sn and mia are always written and src is ignored. Without
        ' it, s and src are written only when non-empty, and sn and mia are not touched.
        Dim x As Hashtable

        x = PushIn(h, sh, r, c)

        appendProp(x, "bt", bt)
        appendProp(x, "f", f)

        If createdropdown Then
            appendProp(x, "v", v)
            appendProp(x, "txt", txt)
            appendProp(x, "s", s)
            appendProp(x, "sn", sn)
            appendProp(x, "mia", mia)
        Else
            If s.Length > 0 Then
                appendProp(x, "s", s)
            End If
            appendProp(x, "v", v)
            appendProp(x, "txt", txt)
            If src.Length > 0 Then
                appendProp(x, "src", src)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The alert style is stored under the short key "as". Each call overwrites all ten properties
    ''' for the cell.
    ''' </summary>
    Public Sub PushDv(ByRef h As Hashtable, ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer, ByVal it As String, ByVal im As String, ByVal alertStyle As Byte, ByVal et As String, ByVal em As String, ByVal ib As Boolean, ByVal si As Boolean, ByVal se As Boolean, ByVal ime As Byte, ByVal re As Boolean)
        Dim x As Hashtable

        x = PushIn(h, sh, r, c)

        appendProp(x, "it", it)
        appendProp(x, "im", im)
        appendProp(x, "as", alertStyle)
        appendProp(x, "et", et)
        appendProp(x, "em", em)

        appendProp(x, "ib", ib)
        appendProp(x, "si", si)
        appendProp(x, "se", se)
        appendProp(x, "ime", ime)
        appendProp(x, "re", re)
    End Sub
    Public Sub PushMerge(ByRef h As Hashtable, ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer, ByVal v As String, ByVal txt As String, Optional ByVal s As String = "", Optional ByVal rowSpan As Integer = -1, Optional ByVal colSpan As Integer = -1, Optional ByVal css As String = "")
        Dim x As Hashtable
        x = PushIn(h, sh, r, c)
        ' A span of 1 is stored as 0, and a negative span (the -1 default) is not written at all.
        ' So rowSpan=3 is stored as 3, rowSpan=1 as 0, and an omitted span leaves the key absent.
        If rowSpan = 1 Then
            rowSpan = 0
        End If
        If colSpan = 1 Then
            colSpan = 0
        End If

        appendProp(x, "v", v)
        appendProp(x, "txt", txt)
        If s.Length > 0 Then
            appendProp(x, "s", s)
        End If
        If rowSpan >= 0 Then
            appendProp(x, "rowSpan", rowSpan)
        End If
        If colSpan >= 0 Then
            appendProp(x, "colSpan", colSpan)
        End If
        If css.Length > 0 Then
            appendProp(x, "xl", css)
        End If
    End Sub
    ''' <summary>
    ''' strNode is an XPath evaluated relative to oOptions. A missing node, or a missing options
    ''' element, gives an empty string, and so does a missing attribute via GetAttribute.
    ''' </summary>
    Public Function GetWorkBookOptions(ByVal oOptions As System.Xml.XmlElement, ByVal strNode As String, ByVal strAtt As String) As String
        If oOptions Is Nothing Then Return String.Empty
        Dim oNode As Xml.XmlElement = oOptions.SelectSingleNode(strNode)
        If Not oNode Is Nothing Then
            Return oNode.GetAttribute(strAtt)
        End If
        Return String.Empty
    End Function
    ''' <summary>
    ''' Returns Nothing for a missing file or unloadable XML, so callers must check the result;
    ''' GetCtiConfigFromXml accepts Nothing.
    ''' </summary>
    Public Function GetAppConfigXml(ByVal FileName As String) As Xml.XmlDocument
        Dim oXmlDoc As New Xml.XmlDocument
        If IO.File.Exists(FileName) Then
            Try
                oXmlDoc.Load(FileName)
            Catch
                Return Nothing
            End Try
            Return oXmlDoc
        Else
            Return Nothing
        End If
    End Function
    Public Sub GetCtiConfigFromXml(ByVal oXml As Xml.XmlDocument, ByRef appName As String, ByRef DBName As String, ByRef cti_server As String, ByRef cti_port As String, ByRef cti_rts As String, ByRef cti_rtfs As String)
        If oXml Is Nothing Then Exit Sub
        Dim oXmlNode As Xml.XmlElement = oXml.DocumentElement
        '原交换程序为draw--ctis 未来逐步改为 schedule--ctis   改动内容量较少，暂不处理。
        oXmlNode = oXmlNode.SelectSingleNode("/cti")
        If oXmlNode Is Nothing Then
            Exit Sub
        End If
        cti_server = oXmlNode.Attributes("cti_server").Value
        cti_port = oXmlNode.Attributes("cti_port").Value

        ' The first app element that matches either name wins. appName and DBName are then
        ' overwritten with that element's values, so the caller learns the name it did not supply.
        oXmlNode = oXmlNode.SelectSingleNode("app[@appName =" & XPathLiteral(appName) & " or @DBName =" & XPathLiteral(DBName) & "]")
        If oXmlNode Is Nothing Then
            Exit Sub
        End If
        appName = oXmlNode.GetAttribute("appName")
        DBName = oXmlNode.GetAttribute("DBName")
        Dim oXmlNodeList, oXmlSubNodeList As System.Xml.XmlNodeList
        ' Only a cti_rt with at least two cti_rtf children contributes, and any children after the
        ' first two are ignored. Results are appended to the existing ByRef strings, each with a
        ' trailing comma. For example, rtNo 5 with (a,1) and (b,2) adds "5," and "a|1|b|2,".
        oXmlNodeList = oXmlNode.SelectNodes("cti_rts/cti_rt")
        If oXmlNodeList Is Nothing Then Exit Sub
        For Each oXmlNode In oXmlNodeList
            oXmlSubNodeList = oXmlNode.SelectNodes("cti_rtfs/cti_rtf")
            If Not oXmlSubNodeList Is Nothing AndAlso oXmlSubNodeList.Count >= 2 Then
                cti_rts = cti_rts & oXmlNode.GetAttribute("rtNo") & ","
                cti_rtfs = cti_rtfs & oXmlSubNodeList(0).Attributes("txt").Value
                cti_rtfs = cti_rtfs & "|" & oXmlSubNodeList(0).Attributes("sh").Value
                cti_rtfs = cti_rtfs & "|" & oXmlSubNodeList(1).Attributes("txt").Value
                cti_rtfs = cti_rtfs & "|" & oXmlSubNodeList(1).Attributes("sh").Value
                cti_rtfs = cti_rtfs & ","
            End If
        Next
    End Sub
    ''' <summary>
    ''' XPath 1.0 string literals have no escapes. So the string is wrapped in whichever quote kind
    ''' it lacks, or, when it has both, split at each apostrophe into concat. For example, a'b"c
    ''' becomes concat('a',"'",'b"c').
    ''' </summary>
    Public Function XPathLiteral(ByVal s As String) As String
        If InStr(s, "'") = 0 Then Return "'" & s & "'"
        If InStr(s, """") = 0 Then Return """" & s & """"
        Return "concat('" & Replace(s, "'", "',""'"",'") & "')"
    End Function
End Module
