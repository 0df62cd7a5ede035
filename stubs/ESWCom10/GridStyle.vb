' Stand-in for ESWCom10's DataGridStyle loading and storing on the server database (ESCommon.ServerDb):
' es_grid_style holds settings by property name, user 0 the ones every user starts from.
Imports ESCommon

Partial Public Class DataGridStyle
    ' Loads the style of the connection's user: the settings of user 0, then the user's own over
    ' them; what neither sets keeps its empty value. False with errDesc for a setting this class
    ' does not have.
    Public Function ReturnValue() As Boolean
        errNumber = 0 : errDesc = ""
        Dim rs = ServerDb.Open(m_state).ExecQuery("select name, value from es_grid_style where user_id in (0, ?) order by user_id", ServerDb.P(m_state.userId))
        Do Until rs.EOF
            Dim p = GetType(DataGridStyle).GetProperty(CStr(rs.Fields(0)))
            If p Is Nothing Then
                errNumber = -1
                errDesc = "Unknown grid style setting " & CStr(rs.Fields(0))
                Return False
            End If
            p.SetValue(Me, Convert.ChangeType(rs.Fields(1, ""), p.PropertyType))
            rs.moveNext()
        Loop
        Return True
    End Function

    ' Stores every setting of the style as the connection's user's own.
    Public Function Save() As Boolean
        errNumber = 0 : errDesc = ""
        Dim dba = ServerDb.Open(m_state)
        For Each p In GetType(DataGridStyle).GetProperties()
            If p.Name <> "errNumber" AndAlso p.Name <> "errDesc" Then dba.ExecSql("insert or replace into es_grid_style (user_id, name, value) values (?, ?, ?)", ServerDb.P(m_state.userId, p.Name, CStr(p.GetValue(Me))))
        Next
        Return True
    End Function

    ' Drops the connection's user's own settings: the user gets the style every user starts from.
    Public Function ToResume() As Boolean
        errNumber = 0 : errDesc = ""
        ServerDb.Open(m_state).ExecSql("delete from es_grid_style where user_id = ?", ServerDb.P(m_state.userId))
        Return True
    End Function
End Class
