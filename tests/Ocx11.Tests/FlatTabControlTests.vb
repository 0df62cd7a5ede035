Imports System.Drawing
Imports Ocx11
Imports Xunit

Public Class FlatTabControlTests

    <Fact>
    Public Sub ATabImageIsDrawnInsideABottomTab()
        Dim f As New Form With {.Size = New Size(300, 200)}
        Dim tabs As New FlatTabControl With {.Dock = DockStyle.Fill, .Alignment = TabAlignment.Bottom, .ImageList = New ImageList()}
        Dim icon As New Bitmap(16, 16)
        Graphics.FromImage(icon).Clear(Color.Red)
        tabs.ImageList.Images.Add(icon)
        tabs.TabPages.Add(New TabPage("Items") With {.ImageIndex = 0})
        f.Controls.Add(tabs)
        f.Show()
        Dim shot As New Bitmap(tabs.Width, tabs.Height)
        tabs.DrawTabs(Graphics.FromImage(shot), tabs.TabPages(0), 0)
        Dim r As Rectangle = tabs.GetTabRect(0)
        Assert.Equal(Color.Red.ToArgb(), shot.GetPixel(r.X + 16, r.Y + r.Height \ 2).ToArgb())
        f.Close()
    End Sub

End Class
