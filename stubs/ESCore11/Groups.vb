' Stand-in for ESCore11's tables of a template and the groups of its cases on the server
' database (ESCommon.ServerDb): es_tmp_table, es_tmp_field (grp: the fields the cases are
' grouped by; es_find_fld: those a case may be searched by), the data tables T<table id> and
' the user's rights (ESMenu.UserAcl).
Imports ESCommon

Partial Public Class ESM
    ' The tables of template rtId with their fields, into a new tabs. The task tId changes
    ' nothing here; the user's rights come with tabs.setUserAuthData.
    Public Function getBenchTmpTable(ByVal rtId As String, ByVal userId As Integer, ByVal tId As Object, ByRef tabs As ESxlTables) As Boolean
        tabs = New ESxlTables
        tabs.connect(mState, mLocal)
        If tabs.GetAll(rtId, mLocal, True) Then Return True
        errNumber = tabs.errNumber
        errDescription = tabs.errDescription
        Return False
    End Function
End Class

Partial Public Class ESxlTables
    ' Loads the tables of template rtId (keys "T" & id), with their fields (keys "F" & id) when
    ' withFields is True. The local connection changes nothing here.
    Public Function GetAll(ByVal rtId As String, Optional ByVal localConn As Object = Nothing, Optional ByVal withFields As Object = True) As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = Db()
        Dim rs = dba.ExecQuery("select id, name, alias, sheet_id, style from es_tmp_table where rt_id = ? order by id", ServerDb.P(rtId))
        Do Until rs.EOF
            Dim tab As New ESxlTableClass With {.Id = CInt(rs.Fields(0)), .Name = CStr(rs.Fields(1)), .Alias = CStr(rs.Fields(2)), .SheetId = CInt(rs.Fields(3)), .style = CInt(rs.Fields(4))}
            tab.Attach(mState, mLocal)
            If CBool(withFields) Then
                Dim fs = dba.ExecQuery("select id, name, alias, base_type, r, c, formula, not_null, exists (select 1 from es_find_fld where fld_id = es_tmp_field.id) from es_tmp_field where tab_id = ? order by id", ServerDb.P(tab.Id))
                Do Until fs.EOF
                    Dim f As New ESxlField With {.Id = CInt(fs.Fields(0)), .Name = CStr(fs.Fields(1)), .Alias = CStr(fs.Fields(2)), .BaseType = CInt(fs.Fields(3)),
                        .Rf = CInt(fs.Fields(4)), .Cf = CInt(fs.Fields(5)), .Rt = CInt(fs.Fields(4)), .Ct = CInt(fs.Fields(5)), .hasFormula = CStr(fs.Fields(6)) <> "", .NotNull = CInt(fs.Fields(7)) <> 0, .IsFindFld = CInt(fs.Fields(8)) <> 0, .SheetId = tab.SheetId}
                    f.Attach(mState, Nothing)
                    f.LoadSettings(dba)
                    tab.Fields.Add(f, "F" & f.Id)
                    fs.moveNext()
                Loop
            End If
            Add(tab, "T" & tab.Id)
            rs.moveNext()
        Loop
        Return True
    End Function

    ' True when userId may read or fill template rtId; else False with errDescription. The task
    ' and the clear flag change nothing here.
    Public Function setUserAuthData(ByVal rtId As String, ByVal userId As Integer, ByVal tId As Object, ByVal clear As Boolean) As Boolean
        errNumber = 0 : errDescription = ""
        If Not Db().ExecQuery("with " & ESMenu.UserAcl & " select 1 from ua where rt_id = ? and r + c + u > 0", ServerDb.P(userId, userId, rtId)).EOF Then Return True
        errNumber = -1
        errDescription = "No access to this template."
        Return False
    End Function
End Class

Partial Public Class ESxlTable
    ' The distinct values of the table's group fields (columns F<field id>, as text, in group
    ' order) over the cases userId sees: withFlow 0 the cases of templates the user may read,
    ' 1 those with a work item to do of the user, 2 those with one done (of task taskId when it
    ' is above 0). An empty recordset when the table has no group field. orderBy and para change
    ' nothing here.
    Public Function GetGrpTree(ByVal userId As Integer, ByVal withFlow As Integer, ByVal taskId As Object, ByVal orderBy As String, ByVal para As Object) As IRecordset
        errNumber = 0 : errDescription = ""
        Dim dba = Db()
        Dim rs = dba.ExecQuery("select id from es_tmp_field where tab_id = ? and grp > 0 order by grp", ServerDb.P(Id))
        Dim cols As New List(Of String)
        Do Until rs.EOF
            cols.Add("F" & CInt(rs.Fields(0)))
            rs.moveNext()
        Loop
        If cols.Count = 0 Then Return New IRecordset
        Dim sel = String.Join(", ", cols.Select(Function(c) "coalesce(cast(d." & c & " as text), '') as " & c))
        Dim cond = If(withFlow = 0, "c.rt_id in (select rt_id from ua where r > 0)",
            "exists (select 1 from es_work_item w where w.rc_id = c.rc_id and w.user_id = ? and w.state = ? and (? <= 0 or w.task_id = ?))")
        Return dba.ExecQuery("with " & ESMenu.UserAcl & " select distinct " & sel & " from T" & Id & " d join es_case c on c.rc_id = d.rc_id where " & cond & " order by " & String.Join(", ", cols),
            If(withFlow = 0, ServerDb.P(userId, userId), ServerDb.P(userId, userId, userId, If(withFlow = 1, 0, 2), CInt(taskId), CInt(taskId))))
    End Function
End Class
