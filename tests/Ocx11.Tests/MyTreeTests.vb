Imports Ocx11
Imports Xunit

Public Class MyTreeTests

    <Fact>
    Public Sub ANodeWithANumericIconAndNoSelectedIconIsAdded()
        Dim t As New MyTree()
        Dim n As TreeNode = t.AddNode("apple", "Apple", , "2")
        Assert.Equal(2, n.ImageIndex)
        Assert.Equal(2, n.SelectedImageIndex)
    End Sub

    <Fact>
    Public Sub TickingASecondUnnamedNodeUnticksTheFirst()
        Dim t As New MyTree With {.CheckBoxes = True}
        Dim a As New TreeNode("Apple")
        Dim b As New TreeNode("Pear")
        t.AddNode(a)
        t.AddNode(b)
        a.Checked = True
        b.Checked = True
        Assert.False(a.Checked)
        Assert.Same(b, t.checkedNode)
    End Sub

    <Fact>
    Public Sub RemovingTheParentOfTheCheckedNodeForgetsIt()
        Dim t As New MyTree With {.CheckBoxes = True}
        t.AddNode("fruit", "Fruit")
        t.AddNode("apple", "Apple", "fruit").Checked = True
        t.remove("fruit")
        Assert.Null(t.checkedNode)
        t.AddNode("veg", "Vegetables")
        t.AddNode("leek", "Leek", "veg").Checked = True
        t.removeChild("veg")
        Assert.Null(t.checkedNode)
    End Sub

End Class
