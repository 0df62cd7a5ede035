' Shows the controls of 009_Ocx11 on data made here.
Module Program
    Private ReadOnly bound As New MyGrid With {.chkMultiSelect = True, .FilteringEnabled = True, .Dock = DockStyle.Fill}
    Private ReadOnly edit As New MyGrid With {.Dock = DockStyle.Fill}
    Private ReadOnly pager As New MyPage With {.Dock = DockStyle.Bottom}
    Private ReadOnly status As New Label With {.Dock = DockStyle.Bottom, .Height = 40}

    Sub Main()
        Dim f As New Form With {.Text = "Ocx11 example", .Size = New Size(1000, 720)}
        Dim split As New SplitContainer With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal, .SplitterDistance = 300}
        split.Panel1.Controls.Add(bound)
        split.Panel1.Controls.Add(pager)
        Dim tabs As New FlatTabControl With {.Dock = DockStyle.Fill}
        tabs.TabPages.Add("Columns")
        tabs.TabPages.Add("Tree and panel")
        tabs.TabPages(0).Controls.Add(edit)
        Dim tree As New MyTree With {.CheckBoxes = True, .Width = 300, .Dock = DockStyle.Left}
        tree.AddNode("fruit", "Fruit", , , , , True)
        tree.AddNode("apple", "Apple", "fruit")
        tree.AddNode("pear", "Pear", "fruit")
        tree.AddNode("veg", "Vegetables", , , , , True)
        tree.AddNode("leek", "Leek", "veg")
        Dim scroll As New ScrollPanel With {.AutoScroll = True, .Dock = DockStyle.Fill, .BorderStyle = BorderStyle.FixedSingle}
        scroll.Controls.Add(New Label With {.Text = "Scroll me", .AutoSize = True, .Location = New Point(800, 600)})
        AddHandler scroll.Scroll, Sub(s, d) status.Text = "ScrollPanel scrolled: " & d.ToString()
        tabs.TabPages(1).Controls.Add(scroll)
        tabs.TabPages(1).Controls.Add(tree)
        split.Panel2.Controls.Add(tabs)
        Dim cbo As New MyCbo With {.Width = 160}
        cbo.addRange(New Object(,) {{1, 2, 3}, {"Red", "Green", "Blue"}})
        cbo.ItemData = 2
        Dim btn As New Button With {.Text = "Custom filter...", .Width = 140}
        Dim conds As String = ""
        AddHandler btn.Click, Sub()
                                  Dim filters As String = ""
                                  If New frm_CustomFilter().ShowAndReturn("Name", "ExcelServer_Name", conds, filters) = DialogResult.OK Then
                                      CType(bound.DataSource, BindingSource).Filter = filters
                                      status.Text = "Filter: " & filters & "   Conds: " & conds
                                  End If
                              End Sub
        Dim top As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32}
        top.Controls.AddRange(New Control() {cbo, btn})
        f.Controls.AddRange(New Control() {split, top, status})
        AddHandler cbo.SelectedIndexChanged, Sub() status.Text = "MyCbo: " & cbo.ItemData
        AddHandler pager.PageIndexChanged, Sub(i, size) pager.showPageInfo("Items", size, 25, i)
        AddHandler edit.popup, Sub(r, c) edit.value(r, c) = "picked at " & Now.ToLongTimeString()
        AddHandler edit.popClear, Sub(r, c) status.Text = "popClear row " & r & ", column " & c
        AddHandler f.Shown, Sub() Fill()
        Application.Run(f)
    End Sub

    Private Sub Fill()
        Dim t As New DataTable()
        t.Columns.Add("id", GetType(Integer))
        t.Columns.Add("ExcelServer_Name")
        t.Columns.Add("qty", GetType(Integer))
        t.Columns.Add("due", GetType(DateTime))
        For i As Integer = 1 To 25
            t.Rows.Add(i, "item " & (i Mod 7), i * 3 Mod 11, DateTime.Today.AddDays(i))
        Next
        bound.setDataSource(t, "1", "qty", SortOrder.Ascending)
        bound.Sort("qty", SortOrder.Ascending)
        pager.setPageInfo(True, 10)
        pager.showPageInfo("Items", 10, t.Rows.Count, 1)
        edit.addCol("Text", 100, MyGrid.CESEnum_GridColEditStyle.eStyleText)
        edit.addCol("Colour", 100, MyGrid.CESEnum_GridColEditStyle.eStyleDropDown)
        edit.addCol("Date", 110, MyGrid.CESEnum_GridColEditStyle.eStylePopDate, MyGrid.CESEnum_GridColDataType.eColIsDate)
        edit.addCol("Pick", 160, MyGrid.CESEnum_GridColEditStyle.eStylePopup)
        edit.setDropDown(2, New Object(,) {{1, 2, 3}, {"Red", "Green", "Blue"}})
        edit.Rows.Add(3)
        For r As Integer = 0 To 2
            edit.setRow(r, "row " & r, r + 1, DateTime.Today.AddDays(r), "")
        Next
    End Sub
End Module
