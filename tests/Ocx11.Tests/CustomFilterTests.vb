Imports Ocx11
Imports Xunit

Public Class CustomFilterTests

    <Fact>
    Public Sub TwoConditionsGiveTheRowFilterAndTheirXml()
        Dim f As New frm_CustomFilter()
        AddHandler f.Shown, Sub() CType(f.Controls.Find("btnOk", True)(0), Button).PerformClick()
        Dim conds As String = "<filters op=""1""><filter op=""11"" filter=""abc"" /><filter op=""1"" filter=""O'Brien"" /></filters>"
        Dim filters As String = ""
        Assert.Equal(DialogResult.OK, f.ShowAndReturn("Name", "pname", conds, filters))
        Assert.Equal("([pname] LIKE '%abc%' OR [pname] = 'O''Brien')", filters)
        Assert.Equal("<filters op=""1""><filter op=""11"" filter=""abc"" /><filter op=""1"" filter=""O'Brien"" /></filters>", conds)
    End Sub

End Class
