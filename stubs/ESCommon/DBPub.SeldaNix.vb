' Stand-in for ESCommon's DBPub members that 001_SeldaNix calls: id blocks kept in the table
' ES_SYSID of the accessor's database, and the database's "now".
Imports CoDBCommonLib

Partial Public Class DBPub
    Public Property errNumber As Integer
    Public Property errDescription As String = ""

    Public ReadOnly Property err As Object
        Get
            Return Me
        End Get
    End Property

    ' Reserves count consecutive ids of one kind on dba (committed with dba's work) and returns
    ' the first.
    Public Function GetSysId(dba As CoDBCommonLib.IDBAccessor, kind As CESENUM_SYSID, count As Integer) As Integer
        errNumber = 0 : errDescription = ""
        Dim p As New cESParams
        p.SetInt(0, "n", count)
        p.SetInt(1, "kind", kind)
        Dim rs As IESRecordset = Nothing
        If dba.ExecSql("CREATE TABLE IF NOT EXISTS ES_SYSID(kind INTEGER PRIMARY KEY, last_id INTEGER NOT NULL)", New cESParams) AndAlso
           dba.ExecSql("INSERT OR IGNORE INTO ES_SYSID(kind, last_id) VALUES(@kind, 0)", p) AndAlso
           dba.ExecSql("UPDATE ES_SYSID SET last_id = last_id + @n WHERE kind = @kind", p) Then
            rs = dba.ExecQuery("SELECT last_id FROM ES_SYSID WHERE kind = @kind", p)
        End If
        If rs Is Nothing Then
            errNumber = dba.errNumber : errDescription = dba.errDescription
            Return 0
        End If
        Return rs.fieldsInt(0) - count + 1
    End Function

    Public Function GetSysId_s(dba As CoDBCommonLib.IDBAccessor, kind As CESENUM_SYSID) As String
        Return CStr(GetSysId(dba, kind, 1))
    End Function

    Public Function SqlFuncDateTime(kind As IDBMSTypeEnum) As String
        Return "datetime('now', 'localtime')"
    End Function

    Public Function GetSysTime(dba As CoDBCommonLib.IDBAccessor, ByRef now As Date) As Boolean
        Dim rs As IESRecordset = dba.ExecQuery("SELECT " & SqlFuncDateTime(dba.DBMSType), New cESParams)
        errNumber = dba.errNumber : errDescription = dba.errDescription
        If rs Is Nothing Then Return False
        now = rs.fieldsDate(0)
        Return True
    End Function
End Class
