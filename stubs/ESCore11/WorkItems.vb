' Stand-in for ESCore11's work items, their lists, withdrawal, undo and deletion, and a case's
' schedule on the server database (ESCommon.ServerDb): es_work_item with its task, case and
' locks (es_case_lock, es_case_fix).
Imports ESCommon

Partial Public Class ESWorkItems
    ' The work items of userId: state 0 those to do, 1 those to do that a session of the user
    ' has open, any other those done, filter "<from>,<to>" (dates, either may be empty) keeping
    ' the ones done in that span (refused for a value that is no date). The columns showFlds
    ' chooses, then the hidden ones (ListSql); a page of pageSize (all for 0) sorted as
    ' ListSql.Query, else by id. para, replacerId, para2 and mode change nothing here.
    Public Function GetList(ByVal userId As Integer, ByVal state As CESEnum_wiState, ByVal para As Object, ByVal pageSize As Integer, ByVal page As Integer, ByVal showFlds As String, ByVal orderByFld As String, ByVal orderBy As Integer, ByVal replacerId As Object, ByRef recordCount As Object, ByVal filter As String, ByVal para2 As String, ByVal mode As Integer) As IRecordset
        errNumber = 0 : errDescription = ""
        Dim p As New List(Of Object) From {userId, userId, userId}
        Dim body = " from es_work_item w join es_case c on c.rc_id = w.rc_id join es_tmp t on t.id = w.rt_id join es_wf_task k on k.id = w.task_id left join es_user fu on fu.id = c.fill_uid left join ua on ua.rt_id = c.rt_id where w.user_id = ? and "
        Select Case state
            Case CESEnum_wiState.todo : body &= "w.state = 0"
            Case CESEnum_wiState.CESEnum_wiState_ON_PROCESSING : body &= "w.state = 0 and exists (select 1 from es_case_lock x where x.wi_id = w.id and x.user_id = w.user_id)"
            Case Else
                body &= "w.state = 2"
                Dim span = Split(If(filter, "") & ",", ",")
                For i = 0 To 1
                    If span(i) <> "" Then
                        If Not IsDate(span(i)) Then
                            Fail("The date " & span(i) & " is not valid.")
                            Return Nothing
                        End If
                        body &= If(i = 0, " and w.com_date >= ?", " and w.com_date <= ?")
                        p.Add(CDate(span(i)).ToString("yyyy-MM-dd HH:mm:ss"))
                    End If
                Next
        End Select
        Return ListSql.Query(Db(), ListSql.ShowCols(showFlds), body, "w.id", orderByFld, orderBy, pageSize, page, p, recordCount)
    End Function
End Class

Partial Public Class ESM
    ' Checks the work items wiIds (a comma list; grpIds, their cases, change nothing here) to do
    ' of the session's user out for the session; wiIds keeps those it now holds, leaving out
    ' those another session holds; refused at one that is not the user's to do. para changes
    ' nothing here.
    Public Function CheckOut(ByVal grpIds As Object, ByRef wiIds As Object, ByVal para As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = Db(), held As New List(Of String)
        For Each wi In Split(CStr(wiIds), ",").Where(Function(x) x <> "")
            dba.ExecSql("insert into es_case_lock (rc_id, wi_id, ses_id, user_id) select rc_id, id, ?, user_id from es_work_item w where id = ? and user_id = ? and state = 0 and not exists (select 1 from es_case_lock where wi_id = w.id)", ServerDb.P(mState.sesId, wi, mState.userId))
            Dim lk = dba.ExecQuery("select l.ses_id from es_case_lock l join es_work_item w on w.id = l.wi_id where l.wi_id = ? and w.user_id = ? and w.state = 0", ServerDb.P(wi, mState.userId))
            If lk.EOF Then Return Refuse(-3, "The work item does not exist or is not yours to do.")
            If CStr(lk.Fields(0)) = mState.sesId Then held.Add(wi)
        Next
        wiIds = String.Join(",", held)
        Return True
    End Function

    ' Sets work item wiId back to not handled: every session's hold on it goes; refused when
    ' none holds it.
    Public Function ReleaseWorkItem(ByVal wiId As String) As Boolean
        errNumber = 0 : errDescription = ""
        If Db().ExecSql("delete from es_case_lock where wi_id = ?", ServerDb.P(wiId)) = 0 Then Return Refuse(-6, "The work item is not checked out.")
        Return True
    End Function

    ' Marks case rcId open (lock state 0) before its process is withdrawn: the holds on it go;
    ' refused while an administrator locked it or another session holds it, unless force.
    ' wiId, continueFor and mode change nothing here.
    Public Function MarkOpen(ByVal rcId As String, ByVal wiId As String, ByRef continueFor As Object, ByVal force As Boolean, ByVal mode As Integer) As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = Db()
        If Not force AndAlso Not dba.ExecQuery("select 1 from es_case_fix where rc_id = ? union all select 1 from es_case_lock where rc_id = ? and ses_id <> ?", ServerDb.P(rcId, rcId, mState.sesId)).EOF Then Return Refuse(-4, "The case is locked or open in another session.")
        dba.ExecSql("delete from es_case_fix where rc_id = ?", ServerDb.P(rcId))
        dba.ExecSql("delete from es_case_lock where rc_id = ?", ServerDb.P(rcId))
        Return True
    End Function

    ' Repeals work item wiId: it and the work items of its case made after it go, with the holds
    ' on them; refused when one made after it is done. mode and note change nothing here.
    Public Function RepearWorkItem(ByVal wiId As String, ByVal mode As Object, ByVal note As String) As Boolean
        Return DropItems(wiId, True, 0)
    End Function

    ' Takes work item wiId back to be handled again: it is to do, and the work items of its case
    ' made after it go, with the holds on them; refused when one made after it is done. The
    ' other parameters change nothing here.
    Public Function Undo(ByVal wiId As String, ByVal para1 As Object, ByVal para2 As Object, ByVal mode As Object, ByVal note As String, ByVal quiet As Boolean, ByVal para3 As Object) As Boolean
        If Not DropItems(wiId, True, 1) Then Return False
        Db().ExecSql("update es_work_item set state = 0, com_date = null where id = ?", ServerDb.P(wiId))
        Return True
    End Function

    ' Deletes the process of work item wiId's case: all its work items and the holds on them.
    ' para1 and para2 change nothing here.
    Public Function DeleteProc(ByVal wiId As String, ByVal para1 As Object, ByVal para2 As Object) As Boolean
        Return DropItems(wiId, False, Integer.MinValue)
    End Function

    ' Drops the work items of wiId's case from id wiId + after on, with the holds on them;
    ' refused when wiId does not exist or, with checkNext, when one made after it is done.
    Private Function DropItems(ByVal wiId As String, ByVal checkNext As Boolean, ByVal after As Integer) As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = Db()
        Dim rs = dba.ExecQuery("select rc_id, exists (select 1 from es_work_item x where x.rc_id = w.rc_id and x.id > w.id and x.state = 2) from es_work_item w where id = ?", ServerDb.P(wiId))
        If rs.EOF Then Return Refuse(-3, "The work item does not exist.")
        If checkNext AndAlso CInt(rs.Fields(1)) <> 0 Then Return Refuse(-5, "The next step of this work item is handled.")
        Dim items = " in (select id from es_work_item where rc_id = ? and id >= ?)", p = ServerDb.P(rs.Fields(0), CLng(wiId) + after)
        dba.ExecSql("delete from es_case_lock where wi_id" & items, p)
        dba.ExecSql("delete from es_work_item where id" & items, p)
        Return True
    End Function
End Class

Partial Public Class ESProcInst
    ' The schedule of the case of work item wiId: <schedule> with one <wi> (id, task, user,
    ' state, creTime, comDate) per work item of the case. msg and mode change nothing here.
    Public Function getSchedule(ByVal wiId As String, ByRef schedule As Object, ByRef msg As Object, ByVal mode As Integer) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery("select w.id, k.name, u.name, w.state, w.cre_time, coalesce(w.com_date, '') from es_work_item w join es_wf_task k on k.id = w.task_id join es_user u on u.id = w.user_id where w.rc_id = (select rc_id from es_work_item where id = ?) order by w.id", ServerDb.P(wiId))
        If rs.EOF Then
            errNumber = -3
            errDescription = "The work item does not exist."
            Return False
        End If
        Dim doc As New Xml.XmlDocument, root = doc.AppendChild(doc.CreateElement("schedule"))
        Do Until rs.EOF
            Dim e = doc.CreateElement("wi")
            For i = 0 To 5
                e.SetAttribute({"id", "task", "user", "state", "creTime", "comDate"}(i), CStr(rs.Fields(i)))
            Next
            root.AppendChild(e)
            rs.moveNext()
        Loop
        schedule = doc.OuterXml
        Return True
    End Function
End Class

Partial Public Class ESWorkItem
    ' Reads work item wiId: its case and template. para changes nothing here.
    Public Function GetOne(ByVal wiId As String, ByVal para As Object) As Boolean
        Return FillOne(Sub(rs)
                           RcId = CStr(rs.Fields(0)) : rtId = CStr(rs.Fields(1))
                       End Sub, "The work item does not exist.", "select rc_id, rt_id from es_work_item where id = ?", wiId)
    End Function
End Class
