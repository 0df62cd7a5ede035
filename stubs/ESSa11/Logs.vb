' Stand-in for ESSa11's log records and a user's list columns on the server database
' (ESCommon.ServerDb): tables es_log, es_user and es_tmp.
Imports ESCommon

Partial Public Class ESLogRecords
    ' The log entries of the filter's user (every user's for 0), newest first: log time, user name,
    ' user id, log type, function, description, template name. startDate and endDate are whole
    ' days (1900-01-01 leaves that end open); rtId and Desc, when given, keep the entries of that
    ' template and those whose description holds Desc. LogType changes nothing here.
    Public Function GetAll() As IRecordset
        errNumber = 0 : errDescription = ""
        Dim d1 = If(IsDate(mFilter.startDate) AndAlso CDate(mFilter.startDate).Year > 1900, CDate(mFilter.startDate).ToString("yyyy-MM-dd"), "")
        Dim d2 = If(IsDate(mFilter.endDate) AndAlso CDate(mFilter.endDate).Year > 1900, CDate(mFilter.endDate).AddDays(1).ToString("yyyy-MM-dd"), "")
        Return Db().ExecQuery("select l.log_time, coalesce(u.name, ''), l.user_id, l.log_type, l.func_name, l.descr, coalesce(t.name, '') from es_log l left join es_user u on u.id = l.user_id left join es_tmp t on t.id = l.rt_id " &
            "where (? = 0 or l.user_id = ?) and (? = '' or l.log_time >= ?) and (? = '' or l.log_time < ?) and (? = '' or l.rt_id = ?) and l.descr like ? order by l.log_time desc, l.id desc",
            ServerDb.P(mFilter.userId, mFilter.userId, d1, d1, d2, d2, If(mFilter.rtId, ""), If(mFilter.rtId, ""), "%" & mFilter.Desc & "%"))
    End Function
End Class

Partial Public Class ESUser
    ' The columns user userId chose for the lists (XML of field elements), empty for the defaults.
    Public Function GetShowField(ByVal userId As Integer) As String
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery("select show_field from es_user where id = ?", ServerDb.P(userId))
        Return If(rs.EOF, "", CStr(rs.Fields(0)))
    End Function
End Class
