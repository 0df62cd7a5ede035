Imports Ocx11
Imports Xunit

' Windows Forms tests: they need an X display (DISPLAY) under Mono, whose Windows Forms set-up
' must not run on two threads at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
Public Class MyGridTests

    Private Shared Function NewGrid() As MyGrid
        Dim f As New Form()
        Dim g As New MyGrid()
        f.Controls.Add(g)
        Return g
    End Function

    <Fact>
    Public Sub ColumnIndexesAreOneBasedWithoutTheSelectColumn()
        Dim g As MyGrid = NewGrid()
        Assert.Equal(1, g.addCol("A", 50))
        Assert.Equal(2, g.addCol("B", 50))
        g.Rows.Add()
        g.setRow(0, "a", "b")
        Assert.Equal("b", g.text(0, 2))
        Assert.Equal("B", g.Columns(g.columnIndex(2)).Name)
    End Sub

    <Fact>
    Public Sub SelectColumnSetOnAnEmptyGridComesOnceAndShiftsIndexes()
        Dim g As MyGrid = NewGrid()
        g.chkMultiSelect = True
        Assert.Equal(1, g.addCol("A", 50))
        Assert.Equal(2, g.addCol("B", 50))
        Assert.Equal({"_chkMultiSelect", "A", "B", "_Blank"}, g.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name))
        g.Rows.Add()
        g.setRow(0, True, "a", "b")
        Assert.True(g(0))
        Assert.Equal("b", g.text(0, 2))
        Assert.Equal("A", g.headerText(1))
    End Sub

    <Fact>
    Public Sub SetDataSourceHidesColumnsAndBindsTheSameTableTwice()
        Dim g As MyGrid = NewGrid()
        Dim t As New DataTable()
        t.Columns.Add("id", GetType(Integer))
        t.Columns.Add("ExcelServer_Name")
        t.Columns.Add("qty", GetType(Integer))
        t.Columns.Add("paid", GetType(Boolean))
        t.Rows.Add(1, "pen", 3, True)
        t.Rows.Add(2, "ink", 5, False)
        For run As Integer = 1 To 2
            g.setDataSource(t, "1,3")
            Assert.Equal(2, g.RowCount)
            Assert.False(g.Columns("id").Visible)
            Assert.True(g.Columns("ExcelServer_Name").Visible)
            Assert.Equal("Name", g.Columns("ExcelServer_Name").HeaderText)
            Assert.False(g.Columns("qty").Visible)
            Assert.Equal("ink", g.text(1, "ExcelServer_Name"))
            Assert.True(g.Columns("paid").ReadOnly)
        Next
        Assert.Equal(5, t.Columns.Count)
    End Sub

    ' Rows coloured with no colour are striped again when painted, each by its own position.
    <Fact>
    Public Sub RowsWithoutColourAreStripedEachByPosition()
        Dim g As MyGrid = NewGrid()
        g.addCol("A", 50)
        g.Rows.Add(3)
        g.SetRowColor(0, 2)
        g.DrawToBitmap(New Drawing.Bitmap(200, 200), New Drawing.Rectangle(0, 0, 200, 200))
        Assert.Equal(Drawing.SystemColors.Window, g.Rows(0).DefaultCellStyle.BackColor)
        Assert.NotEqual(Drawing.SystemColors.Window, g.Rows(1).DefaultCellStyle.BackColor)
        Assert.Equal(Drawing.SystemColors.Window, g.Rows(2).DefaultCellStyle.BackColor)
    End Sub

    ' Alt+Down on a grid without a current cell opens no filter list and throws nothing.
    <Fact>
    Public Sub AltDownWithoutCurrentCellDoesNothing()
        Dim g As MyGrid = NewGrid()
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {New KeyEventArgs(Keys.Alt Or Keys.Down)})
    End Sub

End Class
