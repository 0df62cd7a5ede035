' On first load, reads the template id and name from the query string into ViewState and fills grd
' with one row per user returned by GetAllDesigner. It then ticks each row's four checkboxes from
' the template's stored designer flags, looked up by user name. grid_itemDataBound hides the id
' cell and attaches client click handlers that receive 1-based row numbers. On OK, every row with
' read, write or map ticked becomes a designer entry saved for the template, and at least one row
' must have all three ticked. OK after a successful save, and Cancel, both close the dialog
' through the parent window's closeAcl.
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Public Class sysTmpDesigner
    Inherits ESBasePage

    ''' <summary>
    ''' The values are used directly as cell indexes in each grid row, so col_id is cell 0 and
    ''' col_map is cell 5; the client handlers rely on col_r, col_w and col_map being 3, 4 and 5.
    ''' </summary>
    Private Enum grd_col
        col_id
        col_dgn
        col_d
        col_r
        col_w
        col_map
    End Enum

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Not IsPostBack Then
            '验证会话过期
            If Session("conn") Is Nothing Then
                ' A session without "conn" is reported as error 3859 and nothing is loaded.
                errDebug(Me, 3859, mRm.GetString("S00272"), True)
                Exit Sub
            End If

            If Not mRm Is Nothing Then
                '绑定语言资源
                Page.DataBind()
            End If

            InitData()
            showData()
        End If
    End Sub

    '初始化数据
    Private Sub InitData()
        ' Missing parameters are stored as empty strings, so later reads of ViewState get a string
        ' rather than Nothing.
        If Not Request.QueryString("rtId") Is Nothing Then
            ViewState("rtId") = Request.QueryString("rtId")
        Else
            ViewState("rtId") = ""
        End If

        If Not Request.QueryString("rtName") Is Nothing Then
            ViewState("rtName") = Server.UrlDecode(Request.QueryString("rtName"))
        Else
            ViewState("rtName") = ""
        End If
    End Sub

    Private Sub showData()
        Dim objTmp As New ESCore11.ESTmp
        Dim objESU As New ESSa11.ESUsers

        Dim dr As DataRow
        Dim tblData As New DataTable
        Dim i As Integer

        Try
            objTmp.conn(thisConn.m_state, Nothing)
            ' Fills objTmp.designers with the template's current entries, which are later looked
            ' up by user name.
            objTmp.GetDesigners(ViewState("rtId"), Nothing)

            Dim TRN As New ListItem
            TRN.Value = ViewState("rtId")
            TRN.Text = ViewState("rtName")
            selTmpName.Items.Add(TRN)


            '取得用户数据
            objESU.conn(thisConn.m_state)
            objESU.GetAllDesigner(thisConn.m_state.userId, 0, 0)

            '添加列
            With tblData
                .Columns.Add(New DataColumn("userId", GetType(String)))
                .Columns.Add(New DataColumn("dgn", GetType(String)))
            End With

            ' Rows are copied in collection order, so grid row i matches objESU.item(i + 1).
            If objESU.Count > 0 Then
                For i = 1 To objESU.Count
                    With objESU.Item(i)
                        dr = tblData.NewRow
                        dr(0) = .Id
                        dr(1) = .Name
                        tblData.Rows.Add(dr)
                    End With
                Next
            End If

            Dim dv As DataView
            dv = New DataView(tblData)


            With grd
                .Width = Unit.Parse("100%")
                .CellPadding = 0
                .CellSpacing = 0
                .HeaderStyle.BackColor = Color.FromName("#c9d7e4")
                .HeaderStyle.Height = Unit.Parse("24px")

                .DataSource = dv
                ' The handler is attached before DataBind so it runs for the header and for every
                ' data row.
                AddHandler .ItemDataBound, AddressOf grid_itemDataBound
                .DataBind()
            End With

            Dim trDgn As ESCore11.CESType_TmpDesigner
            For i = 0 To grd.Items.Count - 1
                ' Converts the 0-based grid row to the 1-based user collection, e.g. row 0 reads
                ' item 1.
                trDgn = objTmp.designers.Item(objESU.item(i + 1).Name)
                CType(grd.Items(i).Cells(grd_col.col_d).Controls(1), CheckBox).Checked = trDgn.Dgn
                CType(grd.Items(i).Cells(grd_col.col_r).Controls(1), CheckBox).Checked = trDgn.r
                CType(grd.Items(i).Cells(grd_col.col_w).Controls(1), CheckBox).Checked = trDgn.w
                CType(grd.Items(i).Cells(grd_col.col_map).Controls(1), CheckBox).Checked = trDgn.Map
            Next

        Catch ex As Exception
            Throw New Exception(ex.ToString)
        Finally
            objTmp = Nothing
            objESU = Nothing
        End Try
    End Sub

    Private Sub grid_itemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        e.Item.Cells(grd_col.col_id).Style.Add("display", "none")
        ' ItemIndex + 1 gives client functions 1-based row numbers; the header item has ItemIndex
        ' -1, so it passes 0.
        e.Item.Cells(grd_col.col_d).Attributes.Add("onclick", "setChk(" & (e.Item.ItemIndex + 1) & ")")
        ' The second argument equals the cell index of the clicked column: 3 for read, 4 for write
        ' and 5 for map.
        e.Item.Cells(grd_col.col_r).Attributes.Add("onclick", "setchkDgnChk(" & (e.Item.ItemIndex + 1) & ",3)")
        e.Item.Cells(grd_col.col_w).Attributes.Add("onclick", "setchkDgnChk(" & (e.Item.ItemIndex + 1) & ",4)")
        e.Item.Cells(grd_col.col_map).Attributes.Add("onclick", "setchkDgnChk(" & (e.Item.ItemIndex + 1) & ",5)")


        Dim i As Integer
        ' Sets cells 2 through 5, the four checkbox columns, to width 90.
        For i = grd_col.col_d To grd_col.col_map
            e.Item.Cells(i).Width = Unit.Parse("90")
        Next

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' From here on, a failing statement jumps to errHandler, which reports the error and leaves the dialog open.
        On Error GoTo errHandler
        Dim bR, bW, bM As Boolean
        Dim i As Integer
        Dim objTmp As New ESCore11.ESTmp

        Dim trDgn As ESCore11.CESType_TmpDesigner

        objTmp.conn(thisConn.m_state, Nothing)

        Dim cnt As Integer = 0

        For i = 0 To grd.Items.Count - 1
            bR = CType(grd.Items(i).Cells(grd_col.col_r).Controls(1), CheckBox).Checked
            bW = CType(grd.Items(i).Cells(grd_col.col_w).Controls(1), CheckBox).Checked
            bM = CType(grd.Items(i).Cells(grd_col.col_map).Controls(1), CheckBox).Checked

            ' Rows with none of read, write or map ticked are left out; the first checkbox column
            ' is never read here.
            If (bR Or bW Or bM) Then

                trDgn.userName = CType(grd.Items(i).Cells(grd_col.col_dgn).Controls(1), Label).Text
                trDgn.userId = CType(grd.Items(i).Cells(grd_col.col_id).Controls(1), Label).Text
                trDgn.r = bR
                trDgn.w = bW
                trDgn.Map = bM
                ' A user counts as a full designer only when all three are ticked; read and write
                ' without map gives Dgn False, but the entry is still saved.
                trDgn.Dgn = trDgn.r And trDgn.w And trDgn.Map
                cnt += IIf(trDgn.Dgn, 1, 0)
                objTmp.designers.Add(trDgn)
            End If
        Next

        ' At least one full designer is required, otherwise an alert is shown and nothing is
        ' saved.
        If cnt = 0 Then
            innerScript(Me, "alert('" & mRm.GetString("S01033") & "');", "JavaScript", "showMsgClientScript", True, 0)
            grd.HeaderStyle.BackColor = Color.FromName("#c9d7e4")
            Exit Sub
        End If

        If Not objTmp.SetDesigners(ViewState("rtId"), Nothing) Then
            ' The component's error number is reduced by &H80042000 before it is reported.
            errDebug(Me, objTmp.errNumber - &H80042000, objTmp.errDescription, True)
            Exit Sub
        End If

        ' The dialog closes only after SetDesigners succeeds; every failure path exits earlier.
        Response.Write("<script type='text/javascript' language='javascript'>window.parent.closeAcl();</script>")
        Exit Sub
errHandler:
        errDebug(Me, Err.Number, Err.Description, True)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Response.Write("<script type='text/javascript' language='javascript'>window.parent.closeAcl();</script>")
    End Sub

    Protected Sub grd_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grd.SelectedIndexChanged
    End Sub
End Class
