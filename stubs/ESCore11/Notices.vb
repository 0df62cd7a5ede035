' Stand-in for ESCore11's notices and messages on the server database (ESCommon.ServerDb):
' tables es_notice and es_msg.
Imports ESCommon

Partial Public Class ESNotice
    ' Loads notice id, with ValidDates the days it stays valid (0: always; below 0: expired) and
    ' DB the database it belongs to. mode changes nothing here.
    Public Function GetOne(ByVal mode As Integer, ByVal id As String) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = MyBase.Db().ExecQuery("select id, rc_id, db, title, content, cre_time, case valid_days when 0 then 0 else valid_days - cast(julianday('now', 'localtime') - julianday(cre_time) as integer) end from es_notice where id = ?", ServerDb.P(id))
        If rs.EOF Then
            errNumber = -3
            errDescription = "The notice does not exist."
            Return False
        End If
        Load(rs)
        Return True
    End Function

    Friend Sub Load(ByVal rs As IRecordset)
        Id = CStr(rs.Fields(0))
        RcId = CStr(rs.Fields(1))
        DB = If(CStr(rs.Fields(2)) = "", mState.db, CStr(rs.Fields(2)))
        Title = CStr(rs.Fields(3))
        content = CStr(rs.Fields(4))
        CreTime = CDate(rs.Fields(5))
        ValidDates = CInt(rs.Fields(6))
    End Sub
End Class

Partial Public Class ESNoticeList
    ' Lists the notices still valid, newest first: only the public ones for mode 1, and with
    ' validDays above -1 only those made in the last validDays days. filter changes nothing here.
    Public Function GetAll(ByVal mode As Integer, ByVal validDays As Integer, ByVal filter As String) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery("select id, rc_id, db, title, content, cre_time, 0 from es_notice where (? <> 1 or is_public = 1) and (valid_days = 0 or julianday(cre_time) + valid_days >= julianday('now', 'localtime')) " &
            "and (? < 0 or julianday(cre_time) + ? >= julianday('now', 'localtime')) order by cre_time desc, id desc", ServerDb.P(mode, validDays, validDays))
        Do Until rs.EOF
            Dim n As New ESNoticeClass
            n.Attach(mState, Nothing)
            n.Load(rs)
            Add(n)
            rs.moveNext()
        Loop
        Return True
    End Function
End Class

Partial Public Class ESM
    ' The messages to userId that no poll has shown yet, whenever sent (lastTime changes nothing
    ' here): their number, and in msg one line "<sender>: <text>" each. They count as shown from
    ' now on.
    Public Function GetCurrentMsgNum(ByVal userId As Integer, ByVal lastTime As Object, ByRef msg As Object) As Integer
        errNumber = 0 : errDescription = ""
        Dim dba = Db(), lines As New List(Of String)
        Dim rs = dba.ExecQuery("select m.id, coalesce(u.name, ''), m.content from es_msg m left join es_user u on u.id = m.from_uid where m.user_id = ? and m.shown = 0 order by m.id", ServerDb.P(userId))
        Do Until rs.EOF
            dba.ExecSql("update es_msg set shown = 1 where id = ?", ServerDb.P(rs.Fields(0)))
            lines.Add(rs.Fields(1) & ": " & rs.Fields(2))
            rs.moveNext()
        Loop
        msg = String.Join(vbCrLf, lines)
        Return lines.Count
    End Function
End Class
