' Stand-in for the base the application server's objects share (ESCore11's and ESSa11's): the
' connection state it was given and its last error.
Public MustInherit Class ServerObject
    Public errNumber As Integer
    Public errDescription As String = ""
    Protected mState As CESType_ConnState

    ' Keeps the connection state and clears the last error.
    Protected Sub SetState(ByVal state As CESType_ConnState)
        mState = state
        errNumber = 0
        errDescription = ""
    End Sub

    ' Sets the last error to desc (number -1); False.
    Protected Function Fail(ByVal desc As String) As Boolean
        errNumber = -1
        errDescription = desc
        Return False
    End Function

    ' Clears the last error and gives fill the first row the server database gives for sql with
    ' values; False with errDescription desc when there is none.
    Protected Function FillOne(ByVal fill As Action(Of IRecordset), ByVal desc As String, ByVal sql As String, ByVal ParamArray values() As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery(sql, ServerDb.P(values))
        If rs.EOF Then Return Fail(desc)
        fill(rs)
        Return True
    End Function

    ' The server database of the connection state.
    Protected Function Db() As IDBAccessor
        Return ServerDb.Open(mState)
    End Function
End Class
