' Stand-in for ESCore11's case facts for print and the desktop client on the server database
' (ESCommon.ServerDb): a case's template, filler and fill date (es_case), and its last print.
Imports ESCommon

Partial Public Class ESRepCase
    ' Reads case rcId: its template, the name of its filler and its fill date.
    Public Function GetOne(ByVal rcId As String) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery("select c.rt_id, coalesce(u.name, ''), c.fill_date from es_case c left join es_user u on u.id = c.fill_uid where c.rc_id = ?", ServerDb.P(rcId))
        If rs.EOF Then
            errNumber = -3 : errDescription = "The case does not exist."
            Return False
        End If
        rtId = CStr(rs.Fields(0)) : FillUser = CStr(rs.Fields(1)) : fillDate = CDate(rs.Fields(2))
        Return True
    End Function

    ' Records now as the last print of case rcId.
    Public Function setPrintTime(ByVal rcId As String) As Boolean
        errNumber = 0 : errDescription = ""
        If Db().ExecSql("update es_case set print_time = datetime('now', 'localtime') where rc_id = ?", ServerDb.P(rcId)) > 0 Then Return True
        errNumber = -3 : errDescription = "The case does not exist."
        Return False
    End Function
End Class
