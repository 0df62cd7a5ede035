' Shared helpers that manage a web user's session against the server-side component objects. login
' fills a connInfo and stores it in Session("conn"). logout checks in every book held in
' Session("bookDatas") and then ends the server session, where checkInBook releases a book on the
' server and deletes its rows from local tables. Other helpers read registry values, load tables
' with user permissions, build the XML column list for a list type, map recordset columns to
' indexes and hidden lists, hide DataGrid cells, translate operator text, and copy a found
' standard onto a dynamic field. Most methods create a component object, connect it with
' thisConn.m_state, make one call and drop the reference.
Imports System.IO
Imports System.Xml
Imports ESWeb10.Resources
Public Class ESVbPub
    ''' <summary>
    ''' Fills only m_state of the passed connInfo, from the agent's connection state for the given
    ''' server, port and database; the two middle arguments are passed as Nothing.
    ''' </summary>
    Public Shared Sub GetThisConn(ByRef thisconn As connInfo, ByVal server As String, ByVal port As String, ByVal db As String)
        Dim sa As New ESSa11.ESAgent
        thisconn.m_state = sa.getConnState(server, port, Nothing, Nothing, db, ESCommon.CESEnum_AppNo.esAppEsWeb10)
        sa = Nothing
    End Sub
    Public Shared Sub logout(ByRef page As ESBasePage)
        ' Does nothing when no connInfo is in session or it has no session id, so a second call
        ' after Session("conn") was cleared returns at once.
        If page.Session("conn") Is Nothing Then Exit Sub
        Dim thisConn As connInfo = page.Session("conn")
        If thisConn.m_state.sesId Is Nothing Then
            Exit Sub
        End If
        ' Books are checked in while the server session is still open, because checkInBook
        ' connects with the same m_state and session id that TerminateSession ends below.
        If Not page.Session("bookDatas") Is Nothing Then
            Dim hst As Hashtable = page.Session("bookDatas")
            If hst.Count > 0 Then
                Dim bookDatas As IEnumerator = hst.GetEnumerator
                Dim bd As BookData
                While (bookDatas.MoveNext())
                    ' Only the Hashtable values are used; Current is read late-bound as a
                    ' DictionaryEntry and its Value is the BookData.
                    bd = bookDatas.Current.value
                    ESVbPub.checkInBook(thisConn, bd.thisBook)
                End While
            End If
            page.Session("bookDatas") = Nothing
        End If

        ESVbPub.TerminateSession(thisConn)
        page.Session("conn") = Nothing
    End Sub
    ''' <summary>
    ''' Each call connects a fresh object, so every entry costs one connect; entries carry this web
    ''' application's number and the normal log type.
    ''' </summary>
    Public Shared Sub AddLog(ByRef thisConn As connInfo, ByVal funcName As String, ByVal desc As String)
        Dim esm As New ESCore11.ESM
        esm.connect(thisConn.m_state, Nothing, 1)
        esm.AddLog(funcName, desc, ESCommon.CESEnum_AppNo.esAppEsWeb10, ESCommon.CESEnum_LogType.esLogTypeNormal)
        esm = Nothing
    End Sub
    Public Shared Sub TerminateSession(ByRef thisConn As connInfo)
        If thisConn.m_state.sesId Is Nothing Then Exit Sub
        'modify on 2005-8-3 减少和Admin的Session交互
        Dim esm As ESCore11.ESM
        ' Any exception in this block is caught and ignored, so logout still goes on to clear
        ' Session("conn").
        Try
            esm = New ESCore11.ESM
            esm.connect(thisConn.m_state, Nothing, 1)
            ' The logout entry is written only when login was called with addLog True, since login
            ' stores that flag in addLogOnLogout.
            If thisConn.addLogOnLogout Then
                esm.AddLog(res.S00290 + " - " + res.S00211, res.S00210, ESCommon.CESEnum_AppNo.esAppEsWeb10, ESCommon.CESEnum_LogType.esLogTypeNormal)
            End If
            esm.TerminateSession(thisConn.m_state.sesId)
            PubWeb.ReleaseComObject(esm)
            ' The local connection is cancelled and dropped after the server session ends; a later
            ' checkInBook on this connInfo would find conn Nothing.
            If Not thisConn.conn Is Nothing Then
                thisConn.conn.Cancel()
                thisConn.conn = Nothing
            End If

        Catch ex As Exception
        End Try
        GC.Collect()
    End Sub
    ''' <summary>
    ''' Works in two phases: release on the server, then optional cleanup of local tables. A
    ''' read-only book keeps both ids empty, so no server call is made for it.
    ''' </summary>
    Public Shared Sub checkInBook(ByRef thisConn As connInfo, ByRef thisBook As BookProp, Optional ByVal removeBookFromSession As Boolean = True)
        Dim rcId As String = ""
        Dim wiId As String = ""
        If Not thisBook.IsReadOnly Then
            wiId = thisBook.WiId
            rcId = thisBook.RcId
            If wiId Is Nothing Then wiId = ""
            If rcId Is Nothing Then rcId = ""
        End If
        Dim esm As ESCore11.ESM
        ' Runs when at least one id is non-empty; a book with rcId "12" and no wiId is checked in
        ' as "12" with an empty work item id. FreeOrdered then runs with the current session id.
        If wiId.Length > 0 Or rcId.Length > 0 Then
            esm = New ESCore11.ESM
            esm.connect(thisConn.m_state, Nothing, 1)
            If esm.CheckIn(rcId, wiId, Nothing, False) = False Then

            End If
            Dim stdAutoId As New ESCore11.ESStdAutoId
            stdAutoId.conn(thisConn.m_state)
            stdAutoId.FreeOrdered(rcId, wiId, thisConn.m_state.sesId, Nothing)
        End If
        ' Callers pass False to release the book on the server but keep its local rows.
        If removeBookFromSession = False Then
            Exit Sub
        End If
        Try
            ' The Finally commits whenever a transaction is still open, including after an
            ' exception in the loop, so deletes done before a failure are kept.
            thisConn.conn.BeginTrans(Nothing)
            ' These fixed tables are always cleared; each table of the book's template appends
            ' more names below.
            Dim tabNames As String = "case_dd,case_dd_rf,case_dd_v,case_pic,case_link"
            Dim tabs As New ESCore11.ESxlTables
            Dim rc As Integer
            tabs.GetAll(thisBook.RtId, thisConn.conn, True)
            rc = tabs.Count()
            Dim i As Integer
            ' The table collection is indexed from 1 to Count.
            For i = 1 To rc
                ' A table with Id 7 in VForm style adds ",T7_0,T7_1,T7_2"; a table in any other
                ' style adds ",T7".
                If tabs.Item(i).style = ESCore11.CESEnum_TabStyle.esTabStyleVForm Then
                    tabNames = tabNames + ",T" + tabs.Item(i).Id.ToString + "_0"
                    tabNames = tabNames + ",T" + tabs.Item(i).Id.ToString + "_1"
                    tabNames = tabNames + ",T" + tabs.Item(i).Id.ToString + "_2"
                Else
                    tabNames = tabNames + ",T" + tabs.Item(i).Id.ToString
                End If
            Next
            f_delLocalTabBykk(tabNames, thisBook.kk, thisConn.conn)
        Catch ex As Exception

        Finally
            If Not thisConn.conn Is Nothing Then
                If thisConn.conn.TransactionStackCounter > 0 Then
                    thisConn.conn.CommitTrans(Nothing)
                End If
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Splits the comma list and issues one DELETE per name; single quotes in kk are doubled, so
    ''' O'B is matched as 'O''B'. Table names go into the statement as given. An empty list returns
    ''' at once.
    ''' </summary>
    Private Shared Sub f_delLocalTabBykk(ByVal tabNames As String, ByVal kk As String, ByRef conn As zenvoRia.cConnection)
        If Len(tabNames) = 0 Then Exit Sub
        Dim tabTmp() As String
        tabTmp = Split(tabNames, ",")
        Dim i As Integer
        For i = 0 To UBound(tabTmp)
            conn.Execute("delete from " & tabTmp(i) & " where kk='" & Replace(kk, "'", "''") & "'")
        Next
    End Sub
    ''' <summary>
    ''' Steps run in order: login name and connection count, accounting day, ReturnStr with the
    ''' page, workDir, local database, then the optional log entry. An exception skips the remaining
    ''' steps, but the connInfo is still saved to Session.
    ''' </summary>
    Public Shared Sub login(ByRef thisConn As connInfo, ByVal addLog As Boolean, ByRef page As System.Web.UI.Page, Optional ByVal path As String = "")
        Try
            thisConn.UserLoginName = thisConn.m_login.userLogin
            thisConn.connCount = 1
            thisConn.addLogOnLogout = addLog
            Dim ESH As New ESSa11.ESHome
            ESH.conn(thisConn.m_state)
            thisConn.AcctDay = ESH.acctDay
            thisConn.HasWorkFlow = True
            ESH = Nothing
            publicCls.ReturnStr(thisConn, page)
            ' One trailing backslash is removed, so "C:\work\" becomes "C:\work"; NewDB below
            ' still receives the untrimmed path.
            thisConn.m_state.workDir = If(path.EndsWith("\"), path.Substring(0, path.Length - 1), path)

            localDB.NewDB(thisConn, path)
            If addLog Then
                Dim esm As New ESCore11.ESM
                esm.connect(thisConn.m_state, Nothing, 1)
                esm.AddLog(res.S00290 + " - " + res.S00020, res.S00020, ESCommon.CESEnum_AppNo.esAppEsWeb10, ESCommon.CESEnum_LogType.esLogTypeNormal)
                esm = Nothing
            End If

        Catch ex As Exception

        End Try
        '修改thisConn后必须重新保存到Session中

        page.Session("conn") = thisConn
    End Sub
    ''' <summary>
    ''' The string starts empty and is filled through the second argument of GetClients for the
    ''' current user id.
    ''' </summary>
    Public Shared Function GetAgentUsers(ByRef thisConn As connInfo) As String
        Dim esAgent As New ESCore11.ESAgentSet
        esAgent.conn(thisConn.m_state)
        Dim rtIds As String = ""
        esAgent.GetClients(thisConn.m_state.userId, rtIds)
        esAgent = Nothing
        Return rtIds
    End Function
    ''' <summary>
    ''' Opens a fixed HKLM subkey read-only. A missing key or any exception gives "", while a
    ''' missing value name leaves the result as Nothing from GetValue.
    ''' </summary>
    Public Shared Function GetReg(ByVal name As String) As String
        Dim val As String = ""
        Try
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Cynoren\Excel Server\2010", False)
            If Not key Is Nothing Then
                val = key.GetValue(name)
                key.Close()
            End If
            key = Nothing
        Catch ex As Exception
            val = ""
        End Try
        Return val
    End Function

    ''' <summary>
    ''' Same as GetReg but reads from a different fixed subkey.
    ''' </summary>
    Public Shared Function GetReg_CAD(ByVal name As String) As String
        Dim val As String = ""
        Try
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Cynoren\ES2012", False)
            If Not key Is Nothing Then
                val = key.GetValue(name)
                key.Close()
            End If
            key = Nothing
        Catch ex As Exception
            val = ""
        End Try
        Return val
    End Function


    ''' <summary>
    ''' Always discards the incoming tables. An empty or Nothing rtId gives a new empty collection
    ''' and True. Otherwise it loads the tables over the local connection, then applies the user's
    ''' permissions only when at least one table came back. On either failure it shows the error
    ''' window with errNumber reduced by a fixed offset and returns False.
    ''' </summary>
    <CLSCompliant(False)>
    Public Shared Function getTabs_(ByVal page As System.Web.UI.Page, ByRef tabs As ESCore11.ESxlTables, ByRef thisConn As connInfo, ByVal rtId As String, Optional ByVal tId As Integer = 0) As Boolean
        If Not tabs Is Nothing Then
            tabs = Nothing
        End If
        If rtId Is Nothing OrElse rtId.Length = 0 Then
            tabs = New ESCore11.ESxlTables
            Return True
        End If
        Dim esm As New ESCore11.ESM
        esm.connect(thisConn.m_state, thisConn.conn, 1)
        If esm.getBenchTmpTable(rtId, thisConn.m_state.userId, tId, tabs) = False Then
            errWindow.errDebug(page, esm.errNumber - &H80040000, esm.errDescription, True)
            Return False
        End If

        If tabs.Count() > 0 Then
            If tabs.setUserAuthData(rtId, thisConn.m_state.userId, tId, True) = False Then
                errWindow.errDebug(page, tabs.errNumber - &H80040000, tabs.errDescription, True)
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads the user's saved field XML and picks the field element whose name equals sType. With
    ''' no saved XML, an empty "fields" element is searched, so the default list is used. For
    ''' example, "work" gives a field element with CreByName, CreDate, ComDate and datatable
    ''' children, each labelled. A user lookup error shows the error window and returns "".
    ''' </summary>
    Public Shared Function GetShowField(ByRef page As System.Web.UI.Page, ByRef thisConn As connInfo, ByVal sType As String) As String
        Dim stype_col As XmlElement
        Dim Cele As XmlElement
        Dim user As New ESSa11.ESUser
        Dim doc As New XmlDocument
        user.conn(thisConn.m_state)
        Dim cols As String = user.GetShowField(thisConn.m_state.userId)
        If user.errNumber <> 0 Then
            errWindow.errDebug(page, user.errNumber - &H80040000, user.errDescription, True)
            Return ""
        End If
        user = Nothing
        If cols = "" Then
            Cele = doc.CreateElement("fields")
        Else
            doc.LoadXml(cols)
            Cele = doc.DocumentElement
        End If

        stype_col = Cele.SelectSingleNode("field[@name='" & sType & "']")
        If stype_col Is Nothing Then
            ' The default XML is loaded into the same document, replacing the user's XML, and its
            ' root becomes the result.
            doc.LoadXml(SetDefaultCol(page.Application("RM"), sType, True))
            stype_col = doc.DocumentElement
        Else
            ReplaceCol(page.Application("RM"), stype_col)
        End If
        Return stype_col.OuterXml
    End Function
    ''' <summary>
    ''' Overwrites fldName on every child from GetColName, so labels come from the code and
    ''' resources, never from the saved XML.
    ''' </summary>
    Private Shared Sub ReplaceCol(ByRef mRm As System.Resources.ResourceManager, ByRef Node As XmlElement)
        Dim Nele As XmlElement
        For Each Nele In Node.ChildNodes
            Nele.SetAttribute("fldName", GetColName(mRm, Nele.InnerText))

        Next
    End Sub
    ''' <summary>
    ''' Matching ignores case because both sides are upper-cased. Some names map to fixed labels,
    ''' others to resource strings, and unknown names give "". replacerName_lstFill and ComByName_A
    ''' return the same label.
    ''' </summary>
    Private Shared Function GetColName(ByRef mRm As System.Resources.ResourceManager, ByVal col As String) As String
        Select Case col.ToUpper
            Case "datatable".ToUpper : Return "数据表"
            Case "lockstate".ToUpper : Return "锁状态"
            Case "lstFillerName".ToUpper : Return "最后修改"
            Case "fillDate".ToUpper : Return "填报时间"
            Case "FillUserName".ToUpper : Return "填报人"
            Case "FillDeptName".ToUpper : Return "填报部门"
            Case "rcDesc".ToUpper : Return "说明"
            Case "printTime".ToUpper : Return "打印时间"
            Case "lstFillDate".ToUpper : Return "最后修改时间"
            Case "replacerName_lstFill".ToUpper : Return "代理人"
            Case "tName".ToUpper : Return res.S00048
            Case "CreByName".ToUpper : Return res.S00050
            Case "CreDate".ToUpper : Return res.S00051
            Case "wiDesc".ToUpper : Return res.S00091
            Case "dlDate".ToUpper : Return res.S00052
            Case "ComDate".ToUpper : Return res.S00092
            Case "ComByName_A".ToUpper : Return "代理人"
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' An unknown sType gets "" from GetDefaultCol. Split then yields one empty element, so the
    ''' result is a field element with a single empty c child whose fldName is "".
    ''' </summary>
    Private Shared Function SetDefaultCol(ByRef mRm As System.Resources.ResourceManager, ByVal sType As String, ByVal bName As Boolean) As String
        Dim doc As New XmlDocument
        Dim ele, col_ele As XmlElement
        Dim strS As String = GetDefaultCol(sType)
        Dim i As Long
        Dim cols() As String = Split(strS, ",")
        Dim cnt As Long = UBound(cols)
        col_ele = doc.CreateElement("field")
        col_ele.SetAttribute("name", sType)
        For i = 0 To cnt
            ele = doc.CreateElement("c")
            ele.InnerText = cols(i)
            If bName Then
                ele.SetAttribute("fldName", GetColName(mRm, cols(i)))
            End If
            col_ele.AppendChild(ele)
        Next
        If IsArray(cols) Then
            cols = Nothing
        End If
        Return col_ele.OuterXml
    End Function
    ''' <summary>
    ''' Matches sType case-sensitively, unlike GetColName; any other value returns "".
    ''' </summary>
    Private Shared Function GetDefaultCol(ByVal sType As String) As String
        Dim cols As String = ""
        Select Case sType
            Case "report" : cols = "lockstate,datatable"
            Case "works" : cols = "tName,CreByName,CreDate,wiDesc,dlDate,ComDate,ComByName_A"
            Case "work" : cols = "CreByName,CreDate,ComDate,datatable"
            Case "workings" : cols = "tName,CreByName,CreDate,wiDesc,dlDate"
            Case "working" : cols = "CreByName,CreDate,dlDate,datatable"
        End Select
        Return cols
    End Function

    ''' <summary>
    ''' Walks every field and returns the indexes of columns to hide. System columns are always
    ''' hidden, and their positions are stored in thisColIndex only when isFstTab is True. Other
    ''' fields are hidden only when named in hiddenCols. With hiddenCols empty, fields (_rcid,
    ''' Amount, _count) hide indexes 0 and 2 and keep Amount.
    ''' </summary>
    <CLSCompliant(False)>
    Public Shared Function GetHiddenCols(ByRef rs As ESCommon.IRecordset, ByRef thisColIndex As colIndex, Optional ByVal hiddenCols As String = "", Optional ByVal isFstTab As Boolean = True, Optional ByRef recordNum As Long = 0) As String
        Dim quitStr As String = ""
        Dim quitIt As Boolean
        Dim i As Integer
        Dim fieldName As String
        For i = 0 To rs.FieldCount - 1
            fieldName = rs.FieldName(i)
            ' Hidden by default; only the Case Else branch can make a column visible.
            quitIt = True

            Select Case fieldName.ToLower
                Case "_rcid" : If isFstTab Then thisColIndex.rcId = i
                Case "_lstfiller" : If isFstTab Then thisColIndex.lstFiller = i
                Case "_wiid" : If isFstTab Then thisColIndex.wiId = i
                Case "_lockstate" : If isFstTab Then thisColIndex.lockState = i
                Case "_dldate" : If isFstTab Then thisColIndex.dlDate = i
                Case "_state1" : If isFstTab Then thisColIndex.state1 = i
                Case "_upd" : If isFstTab Then thisColIndex.canUpdate = i
                Case "_del" : If isFstTab Then thisColIndex.CanDelete = i
                Case "_exp" : If isFstTab Then thisColIndex.canExport = i
                Case "_prt" : If isFstTab Then thisColIndex.canPrint = i
                Case "_first" : If isFstTab Then thisColIndex.isFirst = i
                Case "_noticestate" : If isFstTab Then thisColIndex.noticeState = i
                Case "_lock" : If isFstTab Then thisColIndex.canLock = i
                Case "_unlock" : If isFstTab Then thisColIndex.canUnlock = i
                ' These system columns are hidden without recording an index.
                Case "_rownum", "_credate", "_comdate"

                Case "_rn", "_cn"

                Case "_count"
                    ' The total is read from the first row of the _count column.
                    recordNum = rs.Fields(i, 0)
                Case Else
                    If inc.pubfunc.f_itemExists(fieldName, hiddenCols, ",") = False Then
                        quitIt = False
                    End If
            End Select
            If quitIt Then inc.pubfunc.f_appItemToList(i, quitStr, ",", False)
        Next
        ' Without a _count column, the incoming recordNum is kept unless it is 0, in which case
        ' RowCount is used when rows exist.
        If recordNum = 0 AndAlso Not rs.EOF Then recordNum = rs.RowCount
        Return quitStr
    End Function

    ''' <summary>
    ''' Late-bound, so any object with a Style collection works.
    ''' </summary>
    Private Shared Sub SetStyleDisplyNone(ByRef obj As Object)
        obj.Style.Add("display", "none")
    End Sub
    ''' <summary>
    ''' Controls(0) holds the grid's rows. The indexes in hiddenCols count from offset t, which is
    ''' fixCols or, when that is 0, the number of declared columns. With 2 declared columns, "1"
    ''' hides cell 3 of every row, header included. When colsUsedByJavascript is True, cells stay
    ''' rendered but get display:none, so client script can still read them. Otherwise Visible False
    ''' leaves them out of the output.
    ''' </summary>
    Public Shared Sub setGridHiddenCols(ByVal g As Web.UI.WebControls.DataGrid, ByVal hiddenCols As String, Optional ByVal fixCols As Integer = 0, Optional ByVal colsUsedByJavascript As Boolean = False)
        If g.Controls.Count = 0 Then
            Exit Sub
        End If
        Dim rowele As Web.UI.WebControls.TableRow
        Dim i, t As Integer
        t = fixCols
        If t = 0 Then
            t = g.Columns.Count
        End If
        For Each rowele In g.Controls(0).Controls
            For i = t To rowele.Cells.Count - 1
                If inc.pubfunc.f_itemExists(i - t, hiddenCols, ",") Then
                    If colsUsedByJavascript Then
                        SetStyleDisplyNone(rowele.Cells(i))
                    Else
                        rowele.Cells(i).Visible = False
                    End If
                End If
            Next
        Next
    End Sub
    '从页面字符串获取操作Op
    Public Shared Function GetOp(ByVal opTxt As String, ByRef mRm As System.Resources.ResourceManager) As CESEnum_CompOp
        ' Symbol operators are matched literally, while the word operators are compared with
        ' resource strings, so their text follows the current resources. Unmatched text returns
        ' the enum's default value 0.
        Select Case opTxt
            Case "=" : Return CESEnum_CompOp.opEqual
            Case "<>" : Return CESEnum_CompOp.opNotEqual
            Case ">" : Return CESEnum_CompOp.opGT
            Case ">=" : Return CESEnum_CompOp.opGE
            Case "<" : Return CESEnum_CompOp.opLT
            Case "<=" : Return CESEnum_CompOp.opLE
            Case res.S00287 : Return CESEnum_CompOp.opBetween
            Case res.S00073 : Return CESEnum_CompOp.opLike
            Case res.S00285 : Return CESEnum_CompOp.opNotNull
            Case res.S00286 : Return CESEnum_CompOp.opNull
        End Select
    End Function

    ''' <summary>
    ''' The asserts only run in debug builds. An Id type looks the standard up by key, and any other
    ''' type searches by name and type. The field is left unchanged when the found standard's stdId
    ''' is 0.
    ''' </summary>
    Public Shared Sub SetFldStdInfoOnDynamic(ByVal f As ESCore11.ESxlField, ByVal stdNameOrId As String, ByVal stdType As ESCore11.CESEnum_StdType)
        Diagnostics.Debug.Assert(f.stdType = ESCore11.CESEnum_StdType.stdRefDynamicStd)
        Diagnostics.Debug.Assert(Not String.IsNullOrEmpty(stdNameOrId))
        Dim fs As ESCore11.CesFldStdList
        If stdType = ESCore11.CESEnum_StdType.stdRefStdById Then
            fs = f.FldStdList.Item(stdNameOrId)
        Else
            fs = f.FldStdList.FindByName(stdNameOrId, stdType)
        End If
        ' Copies only a found standard, including ListGrpSpec.
        If fs.stdId <> 0 Then
            f.stdType = fs.stdType : f.stdName = fs.stdName : f.stdFilter = fs.stdFilter : f.stdFilterSpec = fs.stdFilterSpec
            f.StdMia = fs.StdMia : f.ListGrpSpec = fs.ListGrpSpec
            f.treeSeparateFill = fs.treeSeparateFill : f.multiSelList = fs.multiSelList
            f.ListFill = fs.ListFill
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as the ESxlField overload, through m_oFldStdList, but this one does not copy
    ''' ListGrpSpec.
    ''' </summary>
    Public Shared Sub SetFldStdInfoOnDynamic(ByVal f As xlField, ByVal stdNameOrId As String, ByVal stdType As ESCore11.CESEnum_StdType)
        Diagnostics.Debug.Assert(f.StdType = ESCore11.CESEnum_StdType.stdRefDynamicStd)
        Diagnostics.Debug.Assert(Not String.IsNullOrEmpty(stdNameOrId))
        Dim fs As ESCore11.CesFldStdList
        If stdType = ESCore11.CESEnum_StdType.stdRefStdById Then
            fs = f.m_oFldStdList.Item(stdNameOrId)
        Else
            fs = f.m_oFldStdList.FindByName(stdNameOrId, stdType)
        End If
        If fs.stdId <> 0 Then
            f.StdType = fs.stdType : f.stdName = fs.stdName : f.StdFilter = fs.stdFilter : f.StdFilterSpec = fs.stdFilterSpec
            f.StdMia = fs.StdMia
            f.TreeSeparateFill = fs.treeSeparateFill : f.multiSelList = fs.multiSelList
            f.ListFill = fs.ListFill

        End If
    End Sub

    Public Const WiIsFist As String = "2"
    Public Const esById As Short = 1
End Class
