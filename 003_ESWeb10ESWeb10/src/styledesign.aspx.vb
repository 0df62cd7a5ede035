' Lets a user edit a data grid's look (header and body fonts, colors, heights and alignment, hover
' or alternating row coloring, rows per page and width mode), preview it on sample rows, save it,
' or run ToResume, with both saving and ToResume going through ESWCom10.DataGridStyle. On the
' first request the form is filled once from the inc.styleInfo held in
' Session("GridStyleStructure") and the first tab is shown. On every postback the tab named in
' Session("tab") is redrawn and grid_itemData rebuilds the preview from the current control
' values. The preview binds dbgrid1 to rows from CreateDataSource, and grid_itemDataBound adds
' hover scripts and records each item's byte width in varrayList, which grid_itemData then reads
' to size the grid.
Imports System.Drawing
Public Class styledesign
    Inherits ESBasePage
    Dim mbLocal As Boolean = True
    Dim styleset As inc.styleInfo


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Read on every request, but only Data_itemload, which runs on the first request, reads
        ' it. Postbacks work from the posted control values instead.
        thisstyle = Session("GridStyleStructure")
        If Not IsPostBack Then
            ' Page-level binding runs only on the first request and only when mRm is set. It runs
            ' before Data_itemload, so the values filled in afterwards are not replaced by
            ' binding.
            If Not mRm Is Nothing Then
                Me.Page.DataBind()
            End If

            ' Without a connection in the session, the error window is raised with code 3859 and
            ' the page stops here, so neither the tabs nor the form are set up.
            If Session("conn") Is Nothing Then
                errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
                Return
            End If
            DBTitle()
            ' The preview panel stays hidden until btn_ll is clicked. Any child controls already
            ' in it are removed.
            panelMain.Visible = False
            If panelMain.Controls.Count > 0 Then
                panelMain.Controls.Clear()
            End If
            ' Runs only here, so later postbacks keep the user's edits through view state instead
            ' of reloading the saved style.
            Data_itemload()

        Else
            If Session("conn") Is Nothing Then
                errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
                Return
            End If
            ' Session("tab") is written only by DBTitle, DBClumn and DBYuanshi, so this redraws
            ' whichever tab was opened last. Any other value runs no tab method. A tab button's
            ' click handler runs after this and can switch the tab again.
            If Session("tab") = "tabs0" Then
                DBTitle()
            ElseIf Session("tab") = "tabs1" Then
                DBClumn()
            ElseIf Session("tab") = "tabs2" Then
                DBYuanshi()
            End If
            ' Rebuilt on every postback, even while panelMain is hidden, so the panels that
            ' grid_itemData shows or hides follow the radio buttons. When btn_ll is clicked it
            ' runs a second time; varrayList then holds the widths of both bindings, which leaves
            ' the maximum unchanged.
            grid_itemData()
        End If
    End Sub

    ''' <summary>
    ''' Builds the sample table for the preview: eight columns named from resource strings, the
    ''' third typed DateTime. A DataTable rejects a repeated column name, so the eight resource
    ''' strings must differ.
    ''' </summary>
    Function CreateDataSource() As ICollection
        Dim dtInvoices As New DataTable
        dtInvoices.Columns.Add(New DataColumn(mRm.GetString("S00543"), GetType(String)))
        dtInvoices.Columns.Add(New DataColumn(mRm.GetString("S00544"), GetType(String)))
        dtInvoices.Columns.Add(New DataColumn(mRm.GetString("S00545"), GetType(DateTime)))
        dtInvoices.Columns.Add(New DataColumn(mRm.GetString("S00546"), GetType(String)))
        dtInvoices.Columns.Add(New DataColumn(mRm.GetString("S00547"), GetType(String)))
        dtInvoices.Columns.Add(New DataColumn(mRm.GetString("S00548"), GetType(String)))
        dtInvoices.Columns.Add(New DataColumn(mRm.GetString("S00549"), GetType(String)))
        dtInvoices.Columns.Add(New DataColumn(mRm.GetString("S00550"), GetType(String)))
        Dim objDR As DataRow
        Dim i As Integer = 0
        ' The test comes after the body, so i runs from 0 through 10 and adds 11 identical rows.
        ' After the eleventh row i is 11 and the loop ends.
        Do
            objDR = dtInvoices.NewRow()

            objDR(0) = mRm.GetString("S00553")
            objDR(1) = "080409001"
            ' This column is typed DateTime, so the string is converted when it is stored in the
            ' row.
            objDR(2) = "2008-4-9"
            objDR(3) = "Admin"
            objDR(4) = mRm.GetString("S00551")
            objDR(5) = "KH001"
            objDR(6) = mRm.GetString("S00552")
            objDR(7) = "-"

            dtInvoices.Rows.Add(objDR)
            i = i + 1
        Loop While i <= 10
        ' Returned as a DataView, which meets the ICollection return type through its list
        ' interface.
        Dim dv As New DataView(dtInvoices)
        Return dv
    End Function

    ''' <summary>
    ''' Attached by AddHandler in grid_itemData, not by Handles, so it only runs for bindings done
    ''' there. It fires for every item, including the header and footer, but only item, alternating
    ''' and selected rows get hover scripts. In alternating-color mode no script is added, so the
    ''' colors set after binding stay fixed on hover.
    ''' </summary>
    Private Sub grid_itemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If rdo_yes.Checked Then
        Else
            If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.SelectedItem Then

                ' Selection color txt_sel1 and hover color txt_sel2 are compared after trimming
                ' and lowercasing. When they differ, the browser script leaves alone any row whose
                ' inline background equals the selection color, so the selected row keeps its
                ' highlight under the mouse.
                If txt_sel1.Text.ToString().Trim().ToLower() <> txt_sel2.Text.ToString().Trim().ToLower() Then
                    e.Item.Attributes.Add("onmouseover", "if('" + JsString(txt_sel1.Text.ToString().Trim().ToLower) + "'!=this.style.backgroundColor){this.style.backgroundColor='" + JsString(txt_sel2.Text.ToString().Trim()) + "'}")
                    ' Mouse-out restores the body background from txt_colbgcolor, not a per-row
                    ' color.
                    e.Item.Attributes.Add("onmouseout", "if('" + JsString(txt_sel1.Text.ToString().Trim().ToLower) + "'!=this.style.backgroundColor){this.style.backgroundColor='" + JsString(txt_colbgcolor.Text.ToString().Trim()) + "'}")
                Else
                    ' When both colors are equal, the script cannot tell the selected row from a
                    ' hovered one. The selected row therefore gets no mouse-out handler and keeps
                    ' the color.
                    e.Item.Attributes.Add("onmouseover", "this.style.backgroundColor='" + JsString(txt_sel2.Text.ToString().Trim()) + "'")
                    If dbgrid1.SelectedIndex <> e.Item.ItemIndex Then
                        e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor='" + JsString(txt_colbgcolor.Text.ToString().Trim()) + "'")
                    End If
                End If

            End If
        End If

        '表宽设置
        Dim i, j, k As Integer
        Dim enc As System.Text.Encoding
        k = 0
        ' The item's width is the sum of its cells' text lengths in bytes under the system default
        ' encoding, so characters that take two bytes in that code page count double. For example,
        ' cells "ab" and "cde" give 5. A cell holding only controls has empty text and adds 0.
        For j = 0 To e.Item.Cells.Count - 1
            enc = System.Text.Encoding.Default
            k += enc.GetByteCount(e.Item.Cells(j).Text)
        Next
        ' Stored as a string, one entry per bound item. grid_itemData parses them back with Val.
        varrayList.Add(k.ToString)

    End Sub

    Private Shared Function JsString(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            If Char.IsLetterOrDigit(c) OrElse c = "#"c OrElse c = " "c OrElse c = ","c OrElse c = "."c OrElse c = "("c OrElse c = ")"c OrElse c = "%"c Then
                sb.Append(c)
            Else
                ' AscW of a Char lies between 0 and 65535, so four lowercase hex digits always
                ' hold it. A surrogate pair is escaped as two separate units.
                sb.Append("\u" & AscW(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function
    
    ''' <summary>
    ''' Page_Load has already rebuilt the preview on this postback. This makes the panel visible and
    ''' binds the grid once more.
    ''' </summary>
    Private Sub btn_ll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ll.Click
        panelMain.Visible = True
        grid_itemData()

    End Sub

    ''' <summary>
    ''' Runs ToResume over the session connection state and reports success, or failure with the
    ''' component's errDesc. The form controls are not reloaded afterwards.
    ''' </summary>
    Private Sub btn_huifu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_huifu.Click
        Dim trn As ESWCom10.DataGridStyle
        trn = New ESWCom10.DataGridStyle
        With trn
            .conn(thisConn.m_state)
            If Not .ToResume() Then
                message.InnerHtml = mRm.GetString("S00557") + "," + .errDesc
                ' DBYuanshi, which Page_Load runs on this tab, hides the message. This handler
                ' runs after Load, so clearing display here is what makes the result show.
                message.Style.Item("display") = ""
            Else
                message.InnerHtml = mRm.GetString("S00556")
                message.Style.Item("display") = ""
            End If

        End With
        trn = Nothing
    End Sub

    ''' <summary>
    ''' Filled by grid_itemDataBound during dbgrid1.DataBind and read right after in grid_itemData.
    ''' As an instance field it starts empty on each request.
    ''' </summary>
    Private varrayList As New ArrayList()
    Private v As Integer
    Dim thisstyle As inc.styleInfo
    ''' <summary>
    ''' Copies the form onto dbgrid1 and binds it. An empty color or height box falls back to a
    ''' built-in default; other text is used as typed. Color.FromName keeps the typed text as the
    ''' color's name, so hex codes and color names reach the rendered style unchanged.
    ''' </summary>
    Private Sub grid_itemData()
        With dbgrid1
            .DataSource = CreateDataSource()
            .CellPadding = 3
            .CellSpacing = 0
            '设置标题样式

            If txt_titbgcolor.Text = "" Then
                .HeaderStyle.BackColor = System.Drawing.Color.FromName("#c9d7e4")
            Else
                .HeaderStyle.BackColor = System.Drawing.Color.FromName(Me.txt_titbgcolor.Text.ToString().Trim())
            End If
            If txt_titfontcolor.Text = "" Then
                .HeaderStyle.ForeColor = System.Drawing.Color.FromName("#000000")
            Else
                .HeaderStyle.ForeColor = System.Drawing.Color.FromName(Me.txt_titfontcolor.Text.ToString().Trim())
            End If
            .HeaderStyle.Font.Name = Me.cbo_fontname.SelectedValue.ToString().Trim()
            ' The list value gets "px" appended, so "12" becomes 12 pixels. Non-numeric text makes
            ' FontUnit.Parse throw.
            .HeaderStyle.Font.Size = System.Web.UI.WebControls.FontUnit.Parse(Me.cbo_fontsize.SelectedValue.ToString().Trim() + "px")
            If txt_height.Text = "" Then
                ' A plain number means pixels. Typed text such as "30" or "2em" is parsed the same
                ' way, and unparseable text throws.
                .HeaderStyle.Height = System.Web.UI.WebControls.Unit.Parse("24")
            Else
                .HeaderStyle.Height = System.Web.UI.WebControls.Unit.Parse(Me.txt_height.Text.ToString().Trim())
            End If
            ' Each Yes radio turns its header font flag on. A checked No, or neither radio
            ' checked, turns it off.
            If Me.rdo_boldYes.Checked = True Then
                .HeaderStyle.Font.Bold = True
            Else
                .HeaderStyle.Font.Bold = False
            End If
            If Me.rdo_ItalicYes.Checked = True Then
                .HeaderStyle.Font.Italic = True
            Else
                .HeaderStyle.Font.Italic = False
            End If
            If Me.rdo_OverlineYes.Checked = True Then
                .HeaderStyle.Font.Overline = True
            Else
                .HeaderStyle.Font.Overline = False
            End If
            If Me.rdo_UnderlineYes.Checked = True Then
                .HeaderStyle.Font.Underline = True
            Else
                .HeaderStyle.Font.Underline = False
            End If
            If Me.rdo_StrikeoutYes.Checked = True Then
                .HeaderStyle.Font.Strikeout = True
            Else
                .HeaderStyle.Font.Strikeout = False
            End If
            ' Only two alignments exist: anything but rdo_Center gives Left.
            If Me.rdo_Center.Checked = True Then
                .HeaderStyle.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center
            Else
                .HeaderStyle.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left
            End If
            ' The same defaults and parsing as the header, applied to body rows from the second
            ' set of controls.
            If txt_colbgcolor.Text = "" Then
                .ItemStyle.BackColor = System.Drawing.Color.FromName("#ffffff")
            Else
                .ItemStyle.BackColor = System.Drawing.Color.FromName(Me.txt_colbgcolor.Text.ToString().Trim())
            End If
            If txt_colfontcolor.Text = "" Then
                .ItemStyle.ForeColor = System.Drawing.Color.FromName("#000000")
            Else
                .ItemStyle.ForeColor = System.Drawing.Color.FromName(Me.txt_colfontcolor.Text.ToString().Trim())
            End If
            ' Like the header size, the body font size is the list value read as pixels.
            .ItemStyle.Font.Size = System.Web.UI.WebControls.FontUnit.Parse((Me.cbo_hfontsize.SelectedValue.ToString().Trim()) + "px")
            .ItemStyle.Font.Name = Me.cbo_hfontname.SelectedValue.ToString().Trim()
            If txt_Hheight.Text = "" Then
                .ItemStyle.Height = System.Web.UI.WebControls.Unit.Parse("24")
            Else
                .ItemStyle.Height = System.Web.UI.WebControls.Unit.Parse(Me.txt_Hheight.Text.ToString().Trim())
            End If
            If Me.rdo_HBoldYes.Checked = True Then
                .ItemStyle.Font.Bold = True
            Else
                .ItemStyle.Font.Bold = False
            End If
            If Me.rdo_HItalicYes.Checked = True Then
                .ItemStyle.Font.Italic = True
            Else
                .ItemStyle.Font.Italic = False
            End If
            If Me.rdo_HOverlineYes.Checked = True Then
                .ItemStyle.Font.Overline = True
            Else
                .ItemStyle.Font.Overline = False
            End If
            If Me.rdo_HUnderlineYes.Checked = True Then
                .ItemStyle.Font.Underline = True
            Else
                .ItemStyle.Font.Underline = False
            End If
            If Me.rdo_HStrikeoutYes.Checked = True Then
                .ItemStyle.Font.Strikeout = True
            Else
                .ItemStyle.Font.Strikeout = False
            End If
            If Me.rdo_HCenter.Checked = True Then
                .ItemStyle.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center
            Else
                .ItemStyle.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left
            End If
            ' Hover and selection mode shows the pnl_sel panels, hides the pnl_turn panels and
            ' sets the selected row color from txt_sel1. That color only shows because a row is
            ' selected at the end of this method.
            If Me.rdo_no.Checked = True Then
                Me.rdo_yes.Checked = False
                pnl_sel.Style.Item("display") = ""
                pnl_sel2.Style.Item("display") = ""
                pnl_sel3.Style.Item("display") = ""
                pnl_sel4.Style.Item("display") = ""
                pnl_turn.Style.Item("display") = "none"
                pnl_turn2.Style.Item("display") = "none"
                pnl_turn3.Style.Item("display") = "none"
                pnl_turn4.Style.Item("display") = "none"
                .SelectedItemStyle.BackColor = System.Drawing.Color.FromName(Me.txt_sel1.Text.ToString().Trim().ToLower())
            End If

            '每页行数设置
            ' Val reads only leading digits, so "25rows" gives 25; a count below 1, such as "abc"
            ' or "0", previews 10 rows as an empty box does.
            If Val(Me.txt_rowmax.Text.ToString().Trim()) < 1 Then
                .PageSize = 10
            Else
                .PageSize = Val(Me.txt_rowmax.Text.ToString().Trim())
            End If

            '绑定表
            AddHandler .ItemDataBound, AddressOf grid_itemDataBound
            ' The handler must be attached before DataBind, or varrayList stays empty and the
            ' fixed width comes out as 0. Each call attaches one more handler to this grid, so
            ' when this runs twice in a request, the second binding records each item twice.
            .DataBind()
            ' rdo_tbzh gives a full-width grid. Otherwise a fixed width is derived from the widest
            ' bound item.
            If Me.rdo_tbzh.Checked = True Then
                .Width = System.Web.UI.WebControls.Unit.Parse("100%")
            Else
                Dim i, j As Integer
                j = 0
                ' j ends as the largest recorded byte width, or 0 when nothing was recorded.
                For i = 0 To varrayList.Count - 1
                    If Val(varrayList(i)) > j Then
                        j = Val(varrayList(i))
                    End If
                Next
                Dim i1, i2 As Integer
                ' Width is the widest byte count times (font size − 1), worked out for both the
                ' header and the body sizes, and the larger is used as pixels. For example, a
                ' widest row of 60 bytes with header size 12 and body size 14 gives 660 and 780,
                ' so the width is 780.
                i1 = j * (Val(cbo_fontsize.SelectedValue) - 1)
                i2 = j * (Val(cbo_hfontsize.SelectedValue) - 1)
                If i1 > i2 Then
                    .Width = System.Web.UI.WebControls.Unit.Parse(i1.ToString())
                Else
                    .Width = System.Web.UI.WebControls.Unit.Parse(i2.ToString())
                End If
            End If
        End With
        ' Alternating mode runs after binding because Items exist only then. Items excludes the
        ' header, so index 0 is the first data row and gets txt_jx1, and odd rows get txt_jx2. The
        ' per-row BackColor overrides ItemStyle.
        If Me.rdo_yes.Checked = True Then
            rdo_no.Checked = False
            pnl_sel.Style.Item("display") = "none"
            pnl_sel2.Style.Item("display") = "none"

            pnl_sel3.Style.Item("display") = "none"
            pnl_sel4.Style.Item("display") = "none"
            pnl_turn.Style.Item("display") = ""
            pnl_turn2.Style.Item("display") = ""

            pnl_turn3.Style.Item("display") = ""
            pnl_turn4.Style.Item("display") = ""
            Dim i As Integer
            For i = 0 To dbgrid1.Items.Count - 1
                If i Mod 2 = 0 Then
                    dbgrid1.Items(i).BackColor = System.Drawing.Color.FromName(txt_jx1.Text.ToString().Trim())
                Else
                    dbgrid1.Items(i).BackColor = System.Drawing.Color.FromName(txt_jx2.Text.ToString().Trim())
                End If
            Next
        End If

        '选择第一行
        If dbgrid1.SelectedIndex = -1 And dbgrid1.Items.Count > 0 Then
            dbgrid1.SelectedIndex = 0
        End If
        ' A stale index past the last bound row, left over from an earlier binding, is reset to
        ' the first row.
        If dbgrid1.SelectedIndex > dbgrid1.Items.Count - 1 Then
            dbgrid1.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Loads both font lists with up to sixteen resource strings, skipping empty ones, then copies
    ''' each thisstyle field into its control. Empty strings and zeros are replaced by defaults.
    ''' Every flag is compared with 1, so any other value selects the No or second option.
    ''' </summary>
    Public Function Data_itemload()
        If mRm.GetString("S00560") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00560"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00560"))
        End If
        If mRm.GetString("S00561") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00561"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00561"))
        End If
        If mRm.GetString("S00562") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00562"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00562"))
        End If
        If mRm.GetString("S00563") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00563"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00563"))
        End If
        If mRm.GetString("S00564") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00564"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00564"))
        End If
        If mRm.GetString("S00565") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00565"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00565"))
        End If
        If mRm.GetString("S00566") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00566"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00566"))
        End If
        If mRm.GetString("S00567") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00567"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00567"))
        End If
        If mRm.GetString("S00568") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00568"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00568"))
        End If
        If mRm.GetString("S00569") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00569"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00569"))
        End If
        If mRm.GetString("S00570") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00570"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00570"))
        End If
        If mRm.GetString("S00571") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00571"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00571"))
        End If
        If mRm.GetString("S00572") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00572"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00572"))
        End If
        If mRm.GetString("S00573") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00573"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00573"))
        End If
        If mRm.GetString("S00574") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00574"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00574"))
        End If
        If mRm.GetString("S00575") <> "" Then
            Me.cbo_fontname.Items.Add(mRm.GetString("S00575"))
            Me.cbo_hfontname.Items.Add(mRm.GetString("S00575"))
        End If
        If thisstyle.thBgColor = "" Then
            txt_titbgcolor.Text = "#c9d7e4"
        Else
            txt_titbgcolor.Text = thisstyle.thBgColor
        End If
        If thisstyle.thbgFontColor = "" Then
            txt_titfontcolor.Text = "#000000"
        Else
            txt_titfontcolor.Text = thisstyle.thbgFontColor
        End If
        If thisstyle.thbgFontName.Trim() = "" Then
            ' Setting SelectedValue to a value that is not among the list's items throws, so the
            ' default "Arial" and any saved font name must match an item.
            cbo_fontname.SelectedValue = "Arial"
        Else
            cbo_fontname.SelectedValue = thisstyle.thbgFontName
        End If
        If thisstyle.thbgFontSize.ToString() = "" Then
            ' The number 12 is converted to the string "12" and must match an item of the size
            ' list.
            cbo_fontsize.SelectedValue = 12
        Else
            cbo_fontsize.SelectedValue = thisstyle.thbgFontSize
        End If

        If thisstyle.setBold = 1 Then
            rdo_boldYes.Checked = True
            rdo_boldNo.Checked = False
        Else
            rdo_boldNo.Checked = True
            rdo_boldYes.Checked = False
        End If
        If thisstyle.setItalic = 1 Then
            rdo_ItalicYes.Checked = True
            rdo_ItalicNo.Checked = False
        Else
            rdo_ItalicNo.Checked = True
            rdo_ItalicYes.Checked = False
        End If
        If thisstyle.setOverline = 1 Then
            rdo_OverlineYes.Checked = True
            rdo_OverlineNo.Checked = False
        Else
            rdo_OverlineNo.Checked = True
            rdo_OverlineYes.Checked = False
        End If
        If thisstyle.setUnderline = 1 Then
            rdo_UnderlineYes.Checked = True
            rdo_UnderlineNo.Checked = False
        Else
            rdo_UnderlineNo.Checked = True
            rdo_UnderlineYes.Checked = False
        End If
        If thisstyle.setStrikeout = 1 Then
            rdo_StrikeoutYes.Checked = True
            rdo_StrikeoutNo.Checked = False
        Else
            rdo_StrikeoutNo.Checked = True
            rdo_StrikeoutYes.Checked = False
        End If
        If thisstyle.theight = 0 Then
            ' The integer is converted to text for the box, as with the other numeric defaults
            ' below.
            txt_height.Text = 24
        Else
            txt_height.Text = thisstyle.theight
        End If
        If thisstyle.setClrj = 1 Then
            rdo_Center.Checked = True
            rdo_Left.Checked = False
        Else
            rdo_Left.Checked = True
            rdo_Center.Checked = False
        End If
        If thisstyle.HbgColor = "" Then
            txt_colbgcolor.Text = "#ffffff"
        Else
            txt_colbgcolor.Text = thisstyle.HbgColor
        End If
        If thisstyle.HbgFontColor = "" Then
            txt_colfontcolor.Text = "#000000"
        Else
            txt_colfontcolor.Text = thisstyle.HbgFontColor
        End If
        If thisstyle.HbgFontName = "" Then
            cbo_hfontname.SelectedValue = "Arial"
        Else
            cbo_hfontname.SelectedValue = thisstyle.HbgFontName
        End If
        If thisstyle.HbgFontSize = 0 Then
            cbo_hfontsize.SelectedValue = 12
        Else
            cbo_hfontsize.SelectedValue = thisstyle.HbgFontSize
        End If
        If thisstyle.setHBold = 1 Then
            rdo_HBoldYes.Checked = True
            rdo_HBoldNo.Checked = False
        Else
            rdo_HBoldNo.Checked = True
            rdo_HBoldYes.Checked = False
        End If
        If thisstyle.setHItalic = 1 Then
            rdo_HItalicYes.Checked = True
            rdo_HItalicNo.Checked = False
        Else
            rdo_HItalicNo.Checked = True
            rdo_HItalicYes.Checked = False
        End If
        If thisstyle.setHOverline = 1 Then
            rdo_HOverlineYes.Checked = True
            rdo_HOverlineNo.Checked = False
        Else
            rdo_HOverlineNo.Checked = True
            rdo_HOverlineYes.Checked = False
        End If
        If thisstyle.setHUnderline = 1 Then
            rdo_HUnderlineYes.Checked = True
            rdo_HUnderlineNo.Checked = False
        Else
            rdo_HUnderlineNo.Checked = True
            rdo_HUnderlineYes.Checked = False
        End If
        If thisstyle.setHStrikeout = 1 Then
            rdo_HStrikeoutYes.Checked = True
            rdo_HStrikeoutNo.Checked = False
        Else
            rdo_HStrikeoutNo.Checked = True
            rdo_HStrikeoutYes.Checked = False
        End If

        If thisstyle.setHClrj = 1 Then
            rdo_HCenter.Checked = True
            rdo_HLeft.Checked = False
        Else
            rdo_HLeft.Checked = True
            rdo_HCenter.Checked = False
        End If
        ' A value of 1 selects the full-width preview (rdo_tbzh); anything else selects rdo_tbgd,
        ' the fixed width.
        If thisstyle.setHWeight = 1 Then
            rdo_tbzh.Checked = True
            rdo_tbgd.Checked = False
        Else
            rdo_tbgd.Checked = True
            rdo_tbzh.Checked = False
        End If
        ' The same pairing of radio buttons and panel visibility that grid_itemData reapplies on
        ' each postback.
        If thisstyle.turnflag = 1 Then
            rdo_yes.Checked = True
            rdo_no.Checked = False
            pnl_sel.Style.Item("display") = "none"
            pnl_sel2.Style.Item("display") = "none"
            pnl_sel3.Style.Item("display") = "none"
            pnl_sel4.Style.Item("display") = "none"
            pnl_turn.Style.Item("display") = ""
            pnl_turn2.Style.Item("display") = ""
            pnl_turn3.Style.Item("display") = ""
            pnl_turn4.Style.Item("display") = ""
            
        Else
            rdo_no.Checked = True
            rdo_yes.Checked = False
            pnl_sel.Style.Item("display") = ""
            pnl_sel2.Style.Item("display") = ""
            pnl_sel3.Style.Item("display") = ""
            pnl_sel4.Style.Item("display") = ""
            pnl_turn.Style.Item("display") = "none"
            pnl_turn2.Style.Item("display") = "none"
            pnl_turn3.Style.Item("display") = "none"
            pnl_turn4.Style.Item("display") = "none"
        End If
        If thisstyle.turnColor1 = "" Then
            txt_jx1.Text = "white"
        Else
            txt_jx1.Text = thisstyle.turnColor1
        End If
        If thisstyle.turnColor2 = "" Then
            txt_jx2.Text = "#E1E8EF"
        Else
            txt_jx2.Text = thisstyle.turnColor2
        End If

        If thisstyle.thselBgColor = "" Then
            txt_sel1.Text = "#fff5d7"
        Else
            txt_sel1.Text = thisstyle.thselBgColor
        End If
        If thisstyle.thoverColor = "" Then
            txt_sel2.Text = "#E1E8EF"
        Else
            txt_sel2.Text = thisstyle.thoverColor
        End If

        If thisstyle.Htheight = 0 Then
            txt_Hheight.Text = 24
        Else
            txt_Hheight.Text = thisstyle.Htheight
        End If
        ' The form default here is 15, while grid_itemData falls back to 10 only when the box
        ' holds no usable count.
        If thisstyle.pageSize = 0 Then
            txt_rowmax.Text = 15
        Else
            txt_rowmax.Text = thisstyle.pageSize
        End If
    End Function

    ''' <summary>
    ''' Like the other two tab buttons, this runs after Page_Load has redrawn the previous tab and
    ''' switches to its own tab.
    ''' </summary>
    Private Sub btn_title_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_title.Click
        DBTitle()

    End Sub

    Private Sub tbn_clumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbn_clumn.Click

        DBClumn()

    End Sub

    Private Sub btn_yuanshi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_yuanshi.Click
        DBYuanshi()

    End Sub
    ''' <summary>
    ''' Shows the first tab and hides the other two. It shows the save, preview and message cells,
    ''' hides td_huifu, moves the highlight class to this tab's button and title, and records
    ''' "tabs0" for Page_Load. DBClumn differs only in which tab and highlight it uses, while
    ''' DBYuanshi also swaps the save and preview cells for td_huifu and hides the message.
    ''' </summary>
    Private Sub DBTitle()
        ' Cleared on every postback, because Page_Load calls a tab method. Status text from a save
        ' or ToResume still shows, because click handlers set it after Load.
        message.InnerHtml = ""
        Session("tab") = "tabs0"
        Tabs0.Style.Item("display") = ""
        Tabs1.Style.Item("display") = "none"
        Tabs2.Style.Item("display") = "none"
        td_save.Style.Item("display") = ""
        td_ll.Style.Item("display") = ""
        message.Style.Item("display") = ""
        td_huifu.Style.Item("display") = "none"
        btn_title.CssClass = "titlemouseover"
        tbn_clumn.CssClass = "tabtitle"
        btn_yuanshi.CssClass = "tabtitle"
        '-------------------------------
        TabTitle0.Attributes("class") = "titlemouseover"
        TabTitle1.Attributes("class") = "tabtitle"
        TabTitle2.Attributes("class") = "tabtitle"
    End Sub
    Private Sub DBClumn()
        message.InnerHtml = ""
        Session("tab") = "tabs1"
        Tabs0.Style.Item("display") = "none"
        Tabs1.Style.Item("display") = ""
        Tabs2.Style.Item("display") = "none"
        td_save.Style.Item("display") = ""
        td_ll.Style.Item("display") = ""
        message.Style.Item("display") = ""
        td_huifu.Style.Item("display") = "none"
        btn_title.CssClass = "tabtitle"
        tbn_clumn.CssClass = "titlemouseover"
        btn_yuanshi.CssClass = "tabtitle"
        TabTitle0.Attributes("class") = "tabtitle"
        TabTitle1.Attributes("class") = "titlemouseover"
        TabTitle2.Attributes("class") = "tabtitle"
    End Sub
    Private Sub DBYuanshi()
        message.InnerHtml = ""
        Session("tab") = "tabs2"
        Tabs0.Style.Item("display") = "none"
        Tabs1.Style.Item("display") = "none"
        Tabs2.Style.Item("display") = ""
        td_save.Style.Item("display") = "none"
        td_ll.Style.Item("display") = "none"
        message.Style.Item("display") = "none"
        td_huifu.Style.Item("display") = ""
        btn_title.CssClass = "tabtitle"
        tbn_clumn.CssClass = "tabtitle"
        btn_yuanshi.CssClass = "titlemouseover"
        TabTitle0.Attributes("class") = "tabtitle"
        TabTitle1.Attributes("class") = "tabtitle"
        TabTitle2.Attributes("class") = "titlemouseover"
    End Sub

    ''' <summary>
    ''' Copies every control into DataGridStyle, turning radio pairs into 1 or 0, then saves over
    ''' the session connection. Unlike the preview, no default is substituted: CInt throws on an
    ''' empty or non-numeric height or row count box.
    ''' </summary>
    Private Sub btn_save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_save.Click
        Dim trn As ESWCom10.DataGridStyle
        trn = New ESWCom10.DataGridStyle
        With trn
            .Titbackcolor = Me.txt_titbgcolor.Text.ToString().Trim()
            .TitFontcolor = Me.txt_titfontcolor.Text.ToString().Trim()
            .TitFontname = Me.cbo_fontname.SelectedValue.ToString().Trim()
            .TitFontsize = CInt(Me.cbo_fontsize.SelectedValue.ToString().Trim())
            .TitHeight = CInt(Me.txt_height.Text.ToString().Trim())
            If Me.rdo_boldYes.Checked = True Then
                .TFbold = 1
            Else
                .TFbold = 0
            End If
            If Me.rdo_ItalicYes.Checked = True Then
                .TitItalic = 1
            Else
                .TitItalic = 0
            End If
            If Me.rdo_OverlineYes.Checked = True Then
                .TitOverline = 1
            Else
                .TitOverline = 0
            End If
            If Me.rdo_UnderlineYes.Checked = True Then
                .TitUnderline = 1
            Else
                .TitUnderline = 0
            End If
            If Me.rdo_StrikeoutYes.Checked = True Then
                .TFstrikeout = 1
            Else
                .TFstrikeout = 0
            End If
            If Me.rdo_Center.Checked = True Then
                .TitClrj = 1
            Else
                .TitClrj = 0
            End If
            .CInBackcolor = Me.txt_colbgcolor.Text.ToString().Trim()
            .CInFontcolor = Me.txt_colfontcolor.Text.ToString().Trim()
            .CInFontname = Me.cbo_hfontname.SelectedValue.ToString().Trim()
            .CInFontsize = CInt(Me.cbo_hfontsize.SelectedValue.ToString().Trim())
            .CInHeight = CInt(Me.txt_Hheight.Text.ToString().Trim())
            .CInRowNum = CInt(Me.txt_rowmax.Text.ToString().Trim())
            .CInTurnOne = Me.txt_jx1.Text.ToString().Trim()
            .CInTurnTwo = Me.txt_jx2.Text.ToString().Trim()
            .CInSelect = Me.txt_sel1.Text.ToString().Trim()
            .CInOver = Me.txt_sel2.Text.ToString().Trim()
            If Me.rdo_HBoldYes.Checked = True Then
                .CInBold = 1
            Else
                .CInBold = 0
            End If
            If Me.rdo_HItalicYes.Checked = True Then
                .CInItalic = 1
            Else
                .CInItalic = 0
            End If
            If Me.rdo_HOverlineYes.Checked = True Then
                .CInOverline = 1
            Else
                .CInOverline = 0
            End If
            If Me.rdo_HUnderlineYes.Checked = True Then
                .CInUnderline = 1
            Else
                .CInUnderline = 0
            End If
            If Me.rdo_HStrikeoutYes.Checked = True Then
                .CInStrikeout = 1
            Else
                .CInStrikeout = 0
            End If
            If Me.rdo_HCenter.Checked = True Then
                .CInClrj = 1
            Else
                .CInClrj = 0
            End If
            If Me.rdo_yes.Checked = True Then
                .CInStyleFlag = 1
            Else
                .CInStyleFlag = 0
            End If
            If Me.rdo_tbzh.Checked = True Then
                .CInWidthFlag = 1
            Else
                .CInWidthFlag = 0
            End If
            ' The connection is handed over after all values are set and before Save.
            .conn(thisConn.m_state)
            If .Save() = True Then
                ' On success, the message and the publicCls.ReturnStr call both run. On failure,
                ' the component's errDesc follows the failure text.
                message.InnerHtml = mRm.GetString("S00554")
                publicCls.ReturnStr(thisConn, Me)
            Else
                message.InnerHtml = mRm.GetString("S00555") + "," + .errDesc
            End If
        End With
        trn = Nothing
    End Sub


End Class
