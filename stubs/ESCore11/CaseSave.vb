' Stand-in for ESCore11's saving of a case on the server database (ESCommon.ServerDb): the book's
' rows in the session's local tables T<table id> (kk) go to the data tables T<table id> (rc_id) of
' a new or saved case (es_case), its pictures (case_pic) to es_case_pic; a work item
' (es_work_item) is saved for later or done, handing the case to the chosen users of the next
' tasks (es_wf_task.next_ids), or sent back.
Imports ESCommon

Partial Public Class ESM
    ' Saves book kk as case rcId of template rtId, a new case (its id into newRcId) when isNew,
    ' for user userId (the session's user when 0).
    ' With work item wiId: saveTemp keeps it to do (temp_saved), else it is done and each next
    ' task of task wftId gets a work item to do for each user that nextWfts ("task-user,user|…")
    ' names for it; a next task without users refuses the save. Refused without the right to
    ' create (new) or update cases of the template, and for a work item done (wiReadOnly). The
    ' other arguments change nothing here.
    Public Function CaseSave(ByVal kk As String, ByVal rtId As String, ByVal rcId As String, ByVal isNew As Boolean, ByVal wiId As String, ByVal wftId As Integer, ByVal wftName As String, ByVal saveTemp As Boolean, ByVal userId As Integer, ByRef nextWfts As Object, ByVal saveData As Object, ByRef newRcId As Object, ByVal keepLock As Boolean, ByRef savePrompt As Object, ByRef updId As Object, ByVal logPara As Object, ByVal quiet As Boolean, ByVal appPara As String, ByVal wiReadOnly As Boolean) As Boolean
        errNumber = 0 : errDescription = ""
        If userId = 0 Then userId = mState.userId
        If wiReadOnly Then Return Refuse(-4, "The work item is done.")
        If Not HasRight(rtId, If(isNew, "c", "u"), userId) Then Return Refuse(-2, "No right to save cases of this template.")
        Dim dba = Db(), nexts As New List(Of String())
        If wiId <> "" AndAlso Not saveTemp Then
            Dim chosen = Split(CStr(nextWfts), "|").Select(Function(x) Split(x, "-", 2)).Where(Function(x) x.Length = 2 AndAlso x(1) <> "").ToList()
            Dim rs = dba.ExecQuery(NextTasks, ServerDb.P(wftId))
            Do Until rs.EOF
                Dim c = chosen.Find(Function(x) x(0) = CStr(rs.Fields(0)))
                If c Is Nothing Then Return Refuse(-5, "Choose the users of the task " & CStr(rs.Fields(1)) & ".")
                nexts.Add(c)
                rs.moveNext()
            Loop
        End If
        dba.BeginTrans()
        Try
            If isNew Then
                dba.ExecSql("insert into es_case (rt_id, fill_uid) values (?, ?)", ServerDb.P(rtId, userId))
                rcId = CStr(dba.ExecQuery("select last_insert_rowid()").Fields(0))
            End If
            SaveRows(dba, kk, rtId, rcId)
            If wiId <> "" Then
                dba.ExecSql("update es_work_item set temp_saved = ?, state = ?, com_date = case when ? = 2 then datetime('now', 'localtime') end where id = ?", ServerDb.P(If(saveTemp, 1, 0), If(saveTemp, 0, 2), If(saveTemp, 0, 2), wiId))
                For Each n In nexts
                    For Each u In Split(n(1), ",")
                        dba.ExecSql("insert into es_work_item (rc_id, rt_id, task_id, user_id) values (?, ?, ?, ?)", ServerDb.P(rcId, rtId, n(0), u))
                    Next
                Next
            End If
            dba.CommitTrans()
        Catch
            dba.RollbackTrans()
            Throw
        End Try
        newRcId = rcId
        Return True
    End Function

    ' The tasks that follow a task (?): id, name, roles, departments, whether the user who hands
    ' the case on is left out of its users, its assigned users.
    Private Const NextTasks As String = "select n.id, n.name, n.roles, n.depts, n.except_com, n.assigned_users from es_wf_task k join es_wf_task n on instr(',' || k.next_ids || ',', ',' || n.id || ',') > 0 where k.id = ? order by n.id"

    ' Replaces the data of case rcId in each table of template rtId by the rows of book kk, and
    ' keeps the book's uploaded pictures (local case_pic) as the case's (es_case_pic).
    Private Sub SaveRows(ByVal dba As IDBAccessor, ByVal kk As String, ByVal rtId As String, ByVal rcId As String)
        Dim loc = New DBPub().CreateDBA_Local(mLocal)
        For Each t In LocalTables(rtId, "")
            dba.ExecSql("delete from T" & t & " where rc_id = ?", ServerDb.P(rcId))
            Dim rs = loc.ExecQuery("select * from T" & t & " where kk = ? order by rn", ServerDb.P(kk))
            Do Until rs.EOF
                Dim names As New List(Of String) From {"rc_id"}, vals As New List(Of Object) From {rcId}
                For i = 0 To rs.FieldCount - 1
                    If rs.FieldName(i) = "rn" OrElse rs.FieldName(i).StartsWith("F") Then names.Add(rs.FieldName(i)) : vals.Add(rs.Fields(i))
                Next
                dba.ExecSql("insert into T" & t & " (" & String.Join(",", names) & ") values (" & String.Join(",", names.Select(Function(n) "?")) & ")", ServerDb.P(vals.ToArray()))
                rs.moveNext()
            Loop
        Next
        Dim pics = loc.ExecQuery("select no, name, type, path from case_pic where kk = ?", ServerDb.P(kk))
        Do Until pics.EOF
            Dim file = CStr(pics.Fields(3)).Replace("\"c, IO.Path.DirectorySeparatorChar)
            If IO.File.Exists(file) Then dba.ExecSql("insert or replace into es_case_pic (no, rc_id, name, type, data) values (?, ?, ?, ?, ?)", ServerDb.P(pics.Fields(0), rcId, pics.Fields(1), pics.Fields(2), IO.File.ReadAllBytes(file)))
            pics.moveNext()
        Loop
    End Sub

    ' Whether this session sesId holds work item wiId (checkedOut). rcId changes nothing here.
    Public Function checkoutState(ByVal rcId As String, ByVal wiId As String, ByVal sesId As String, ByRef checkedOut As Object) As Boolean
        errNumber = 0 : errDescription = ""
        checkedOut = Not Db().ExecQuery("select 1 from es_case_lock where wi_id = ? and ses_id = ?", ServerDb.P(wiId, sesId)).EOF
        Return True
    End Function

    ' The tasks that follow task wftId, as <Tasks><Task Id Name Roles Depts ExceptCom
    ' AssignedUsers/></Tasks>; empty when none does. The other arguments change nothing here.
    Public Function CheckNextWfts(ByVal kk As String, ByVal rtId As String, ByVal rcId As String, ByVal piId As Object, ByVal wftId As Object, ByRef nextWftsXml As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Dim doc As New Xml.XmlDocument, root = doc.AppendChild(doc.CreateElement("Tasks"))
        Dim rs = Db().ExecQuery(NextTasks, ServerDb.P(wftId))
        Do Until rs.EOF
            SetAttrs(CType(root.AppendChild(doc.CreateElement("Task")), Xml.XmlElement), "Id", rs.Fields(0), "Name", rs.Fields(1), "Roles", rs.Fields(2), "Depts", rs.Fields(3), "ExceptCom", rs.Fields(4), "AssignedUsers", rs.Fields(5))
            rs.moveNext()
        Loop
        nextWftsXml = If(root.HasChildNodes, doc.OuterXml, "")
        Return True
    End Function

    ' Sends work item wiId of case rcId back: it is done, and the user of the case's work item
    ' done last before it (into nextTaskUsers) gets a work item of that task to do; the book kk
    ' is saved first when saveRetData. When none was done before it (atBeginning) it is refused.
    Public Function BackWorkItem(ByVal wiId As String, ByRef nextTaskUsers As Object, ByVal rcId As String, ByVal rtId As String, ByVal kk As String, ByVal saveRetData As Object, ByRef atBeginning As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = Db()
        Dim rs = dba.ExecQuery("select task_id, user_id from es_work_item where rc_id = ? and id <> ? and state = 2 order by com_date desc, id desc limit 1", ServerDb.P(rcId, wiId))
        atBeginning = rs.EOF
        If rs.EOF Then Return Refuse(-6, "The work item is the first of its case; it cannot go back.")
        dba.BeginTrans()
        Try
            If CBool(saveRetData) Then SaveRows(dba, kk, rtId, rcId)
            dba.ExecSql("update es_work_item set state = 2, com_date = datetime('now', 'localtime') where id = ?", ServerDb.P(wiId))
            dba.ExecSql("insert into es_work_item (rc_id, rt_id, task_id, user_id) values (?, ?, ?, ?)", ServerDb.P(rcId, rtId, rs.Fields(0), rs.Fields(1)))
            dba.CommitTrans()
        Catch
            dba.RollbackTrans()
            Throw
        End Try
        nextTaskUsers = CStr(rs.Fields(1))
        Return True
    End Function
End Class

Partial Public Class ESwfTask
    ' Reads task wftId: how its users share it and whether its work items may go back. para and
    ' withDetail change nothing here.
    Public Function GetOne(ByVal wftId As Integer, ByVal para As Object, ByVal withDetail As Boolean) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery("select co_manner, can_return from es_wf_task where id = ?", ServerDb.P(wftId))
        If rs.EOF Then
            errNumber = -3 : errDescription = "The task does not exist."
            Return False
        End If
        flag = CInt(rs.Fields(0)) : canReturn = CInt(rs.Fields(1)) <> 0
        Return True
    End Function
End Class

Partial Public Class ESTmp
    ' Reads template rtId (GetOne_Local) and its settings. mode changes nothing here.
    Public Function GetOne(ByVal rtId As String, Optional ByVal mode As Integer = 0) As Boolean
        If Not GetOne_Local(rtId, Nothing) Then Return False
        Dim rs = Db().ExecQuery("select prompt_print, prompt_next, web_fillable, pop_win_on_save from es_tmp_prop where rt_id = ?", ServerDb.P(rtId))
        If Not rs.EOF Then Prop.PromptPrint = CInt(rs.Fields(0)) : Prop.PromptNext = CInt(rs.Fields(1)) : Prop.WebFillable = CInt(rs.Fields(2)) : Prop.PopWinOnSave = CInt(rs.Fields(3)) <> 0
        Return True
    End Function
End Class
