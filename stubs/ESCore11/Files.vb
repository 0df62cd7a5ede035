' Stand-in for ESCore11's pictures of cases and fingerprint templates on the server database
' (ESCommon.ServerDb): es_case_pic (a saved case's pictures) and es_user_fp (users' templates).
Imports ESCommon

Partial Public Class ESM
    ' The local file of picture picNo: the session's upload (local case_pic) when it is one, else
    ' the saved picture, written into the session's folder (workDir) as <picNo><type>.
    Public Function picToLocal(ByVal picNo As String) As String
        errNumber = 0 : errDescription = ""
        Dim rs = New DBPub().CreateDBA_Local(mLocal).ExecQuery("select path from case_pic where no = ?", ServerDb.P(picNo))
        If Not rs.EOF AndAlso IO.File.Exists(CStr(rs.Fields(0))) Then Return CStr(rs.Fields(0))
        rs = Db().ExecQuery("select type, data from es_case_pic where no = ?", ServerDb.P(picNo))
        If rs.EOF Then
            errNumber = -3 : errDescription = "The picture does not exist."
            Return ""
        End If
        Dim file = mState.workDir & "\" & picNo & CStr(rs.Fields(0))
        IO.File.WriteAllBytes(file.Replace("\"c, IO.Path.DirectorySeparatorChar), CType(rs.Fields(1), Byte()))
        Return file
    End Function

    ' The users whose fingerprints a field may match and their templates, both comma lists in the
    ' same order: every user with a template, or with scope "using a field" (es_SOF_usingRtf) the
    ' user whose login is that field's value rtfValue.
    Public Function GetFpTmp(ByVal field As ESxlField, ByVal isNew As Boolean, ByVal wiId As String, ByVal rtfValue As String, ByRef users As Object, ByRef fpTmps As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery("select u.login, f.tmpl from es_user_fp f join es_user u on u.id = f.user_id where ? <> ? or u.login = ? order by u.id",
            ServerDb.P(CInt(field.ScopeOfFpMatch), CInt(CESEnum_ScopeOfFpMatch.es_SOF_usingRtf), rtfValue))
        Dim u As New List(Of String), t As New List(Of String)
        Do Until rs.EOF
            u.Add(CStr(rs.Fields(0))) : t.Add(CStr(rs.Fields(1)))
            rs.moveNext()
        Loop
        users = String.Join(",", u) : fpTmps = String.Join(",", t)
        Return True
    End Function
End Class
