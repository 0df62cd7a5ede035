' Stand-in for ESCore11's rules of a template on the server database (ESCommon.ServerDb): es_rule.
Imports ESCommon

Partial Public Class ESRules
    ' Loads the rules of the filter's templates, of its task or of every task when wftId is 0.
    Public Function GetAllRuleQrys(ByVal localConn As zenvoRia.cConnection) As Boolean
        Return GetAll()
    End Function

    ' As GetAllRuleQrys, keeping the rules that run at the filter's op when it names one.
    Public Function GetAll(Optional ByVal withDetail As Boolean = True) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery("select id, name, op, app_menu, dest_tab, input_vars, data_flds, src_sql, params, read_tabs from es_rule where (',' || ? || ',') like ('%,' || rt_id || ',%') and (wft_id = 0 or ? = 0 or wft_id = ?) and (? = '' or (',' || op || ',') like ('%,' || ? || ',%')) order by id",
            ServerDb.P(If(mFilter.rtIds, ""), mFilter.wftId, mFilter.wftId, If(mFilter.op, ""), If(mFilter.op, "")))
        Do Until rs.EOF
            Add(New cRuleQry With {.RuleId = CStr(rs.Fields(0)), .RuleName = CStr(rs.Fields(1)), .op = CStr(rs.Fields(2)), .appMenu = CStr(rs.Fields(3)), .DestTabLocalName = CStr(rs.Fields(4)), .InputVars = CStr(rs.Fields(5)), .DataFlds = CStr(rs.Fields(6)), .SrcSql = CStr(rs.Fields(7)), .Params = CStr(rs.Fields(8)), .ReadTabs = CStr(rs.Fields(9))}, CStr(rs.Fields(0)))
            rs.moveNext()
        Loop
        Return True
    End Function
End Class
