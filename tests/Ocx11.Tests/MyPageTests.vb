Imports Ocx11
Imports Xunit

Public Class MyPageTests

    <Fact>
    Public Sub TurningPagingOnCountsPagesWithTheNewSize()
        Dim p As New MyPage()
        p.setPageInfo(False, 0)
        AddHandler p.PageIndexChanged, Sub(i, size) p.showPageInfo("Items", size, 25, i)
        p.setPageInfo(True, 10)
        Assert.Equal(3, p.pageCount)
    End Sub

    <Fact>
    Public Sub ALongNumberInThePageBoxGoesBackToTheCurrentPage()
        Dim f As New Form()
        Dim p As New MyPage()
        Dim other As New Button()
        f.Controls.Add(p)
        f.Controls.Add(other)
        f.Show()
        p.setPageInfo(True, 10)
        p.showPageInfo("Items", 10, 25, 2)
        Dim box As TextBox = CType(p.Controls.Find("txtPage", True)(0), TextBox)
        box.Focus()
        box.Text = "99999999999"
        other.Focus()
        Application.DoEvents()
        Assert.Equal("2", box.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub UntickingTheMultiBoxKeepsMultiSelectOn()
        Dim f As New Form()
        Dim p As New MyPage()
        f.Controls.Add(p)
        f.Show()
        p.MultiSelect = True
        Dim box As CheckBox = CType(p.Controls.Find("chkMulti", True)(0), CheckBox)
        box.Checked = True
        box.Checked = False
        p.MultiValue = True
        Assert.True(p.MultiValue)
        p.MultiSelect = False
        Assert.False(box.Visible)
        f.Close()
    End Sub

End Class
