' Stand-in for ESCore11's log, session end and check-in on the server database
' (ESCommon.ServerDb): tables es_log, es_session, es_case_lock and es_auto_id_order.
Imports ESCommon

Partial Public Class ESM
    ' Writes one log entry for the session's user.
    Public Sub AddLog(ByVal funcName As String, ByVal desc As String, ByVal appNo As Object, ByVal logType As Object)
        Db().ExecSql("insert into es_log (ses_id, user_id, app_no, log_type, func_name, descr) values (?, ?, ?, ?, ?, ?)", ServerDb.P(mState.sesId, mState.userId, CInt(appNo), CInt(logType), funcName, desc))
    End Sub

    ' Ends the session sesId.
    Public Sub TerminateSession(ByVal sesId As String)
        Db().ExecSql("update es_session set end_time = datetime('now', 'localtime') where ses_id = ? and end_time is null", ServerDb.P(sesId))
    End Sub

    ' Checks the case rcId or the work item wiId in: this session's locks on it go (any
    ' session's when force is True); refused when there is none.
    Public Function CheckIn(ByVal rcId As String, ByVal wiId As String, ByVal para As Object, ByVal force As Boolean) As Boolean
        errNumber = 0 : errDescription = ""
        If Db().ExecSql("delete from es_case_lock where (ses_id = ? or ?) and ((rc_id = ? and ? <> '') or (wi_id = ? and ? <> ''))", ServerDb.P(mState.sesId, CInt(force), rcId, rcId, wiId, wiId)) = 0 Then Return Refuse(-6, "The case or work item is not checked out.")
        Return True
    End Function
End Class

Partial Public Class ESStdAutoId
    ' Frees the auto-numbers the session sesId holds for the case rcId or the work item wiId.
    Public Sub FreeOrdered(ByVal rcId As String, ByVal wiId As String, ByVal sesId As String, ByVal para As Object)
        Db().ExecSql("delete from es_auto_id_order where ses_id = ? and ((rc_id = ? and ? <> '') or (wi_id = ? and ? <> ''))", ServerDb.P(sesId, rcId, rcId, wiId, wiId))
    End Sub
End Class
