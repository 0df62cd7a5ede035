' Stand-in for ESCore11's template files and exports on the server database
' (ESCommon.ServerDb): a template's file (es_tmp_file, an .xlsx of its sheets, cell texts and
' formulas made with ClosedXML at its first download), the right to export a template's cases
' (es_tmp_acl) and a view's rows (es_qry) as a text file.
Imports ESCommon

Partial Public Class ESTmp
    ' Writes the file of template rtId to path & "." & its extension (into ext), making it first
    ' when the template has none. fileName, the paras, overwrite and mode change nothing here.
    Public Function GetTmpFile(ByVal rtId As String, ByVal path As String, ByVal fileName As String, ByVal para1 As Object, ByVal para2 As Object, ByRef ext As Object, ByVal overwrite As Boolean, ByVal mode As Integer) As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = Db(), data As Byte()
        Dim rs = dba.ExecQuery("select ext, data from es_tmp_file where rt_id = ?", ServerDb.P(rtId))
        If Not rs.EOF Then
            ext = CStr(rs.Fields(0)) : data = CType(rs.Fields(1), Byte())
        Else
            If Not GetOne_Local(rtId, Nothing) Then Return False
            ext = "xlsx" : data = MakeXlsx(dba, rtId)
            dba.ExecSql("insert into es_tmp_file (rt_id, ext, data) values (?, ?, ?)", ServerDb.P(rtId, ext, data))
        End If
        IO.File.WriteAllBytes((path & "." & CStr(ext)).Replace("\"c, IO.Path.DirectorySeparatorChar), data)
        Return True
    End Function

    ' The sheets of template rtId with the texts of its layout and its fields' formulas.
    Private Function MakeXlsx(ByVal dba As IDBAccessor, ByVal rtId As String) As Byte()
        Using wb As New ClosedXML.Excel.XLWorkbook, ms As New IO.MemoryStream
            Dim css As New Xml.XmlDocument, xml = GetCss(rtId)
            If xml <> "" Then css.LoadXml(xml)
            Dim rs = dba.ExecQuery("select sheet_id, name from es_tmp_sheet where rt_id = ? order by sheet_id", ServerDb.P(rtId))
            Do Until rs.EOF
                Dim ws = wb.Worksheets.Add(CStr(rs.Fields(1)))
                For Each c As Xml.XmlElement In css.SelectNodes("WebContent/cs/cssh[@i='" & CStr(rs.Fields(0)) & "']/c[val]")
                    ws.Cell(CInt(c.GetAttribute("r1")), CInt(c.GetAttribute("c1"))).Value = CType(c.SelectSingleNode("val"), Xml.XmlElement).GetAttribute("v")
                Next
                Dim fs = dba.ExecQuery("select f.r, f.c, f.formula from es_tmp_field f join es_tmp_table t on t.id = f.tab_id where t.rt_id = ? and t.sheet_id = ? and f.formula <> ''", ServerDb.P(rtId, rs.Fields(0)))
                Do Until fs.EOF
                    ws.Cell(CInt(fs.Fields(0)), CInt(fs.Fields(1))).FormulaA1 = CStr(fs.Fields(2))
                    fs.moveNext()
                Loop
                rs.moveNext()
            Loop
            wb.SaveAs(ms)
            Return ms.ToArray()
        End Using
    End Function
End Class

Partial Public Class ESxlTables
    ' Whether userId may export the cases of template rtId (canExport) and save them to disk
    ' (canSaveLocal), by the rights of the user and the user's roles. quiet changes nothing here.
    Public Function canExportRep(ByVal userId As Integer, ByVal rtId As String, ByRef canExport As Object, ByRef canSaveLocal As Object, ByVal quiet As Boolean) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery("select coalesce(max(export), 0), coalesce(max(save_local), 0) from es_tmp_acl where rt_id = ? and ((auth_type = 0 and role_id in (select role_id from es_user_role where user_id = ?)) or (auth_type = 1 and user_id = ?))", ServerDb.P(rtId, userId, userId))
        canExport = CInt(rs.Fields(0)) <> 0 : canSaveLocal = CInt(rs.Fields(1)) <> 0
        Return True
    End Function
End Class

Partial Public Class ESQry
    ' Writes the rows of the view that exportPara names as the view page keeps it
    ' ("viewId|…;iPageSize|…;CurrentPageIndex|…;sFilter|…;sGrpFilter|…;OrdByFld=|…;OrdBy|…")
    ' to the text file filePath: the fields' names, then a line a row, tab-separated (UTF-8); the
    ' page it names, or every row when exportAll. Refused when the view allows no export.
    Public Function getTxTFile(ByVal exportPara As String, ByVal filePath As String, ByVal exportAll As Boolean) As Boolean
        Dim m = Text.RegularExpressions.Regex.Match(exportPara, "^viewId\|(.*?);iPageSize\|(.*?);CurrentPageIndex\|(.*?);sFilter\|(.*?);sGrpFilter\|(.*?);OrdByFld=?\|(.*?);OrdBy\|(.*)$", Text.RegularExpressions.RegexOptions.Singleline)
        If Not m.Success Then Throw New ArgumentException("The export settings are not a view's.", "exportPara")
        Dim g = Function(i As Integer) m.Groups(i).Value
        If Not GetOne(ESQryObjType.esqtView, g(1), mState.userId, True) Then Return False
        If Not bExport Then
            errNumber = -2 : errDescription = "The view allows no export."
            Return False
        End If
        Dim rs = GetData(CInt(g(1)), If(exportAll, 0, CInt(g(2))), CInt(g(3)), g(4), g(5), False, "", g(6), CInt(g(7)), Nothing, "", 0)
        Using w As New IO.StreamWriter(filePath.Replace("\"c, IO.Path.DirectorySeparatorChar))
            w.WriteLine(String.Join(vbTab, Me.Cast(Of ESQryFld).Select(Function(f) f.FldName)))
            Do Until rs.EOF
                w.WriteLine(String.Join(vbTab, Enumerable.Range(0, Count).Select(Function(i) CStr(If(IsDBNull(rs.Fields(i)), "", rs.Fields(i))))))
                rs.moveNext()
            Loop
        End Using
        Return True
    End Function
End Class
