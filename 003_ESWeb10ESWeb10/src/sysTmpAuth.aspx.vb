' Renders and saves the access rights list of one template, whose id and name arrive in the query
' string. On the first request Page_Load stores that id in view state, fills the option lists and
' two tree views of the template's tables and fields, then loads the rights and renders them as an
' HTML table "tbAcl" with one row per entry, most of its columns hidden. On postback only
' linkSave_Click does work: it parses the pipe-separated rows posted in hidData back into entries,
' replaces the template's rights through SetAcl, and asks the parent window to close the dialog.
' The cell order written by AddRowToTable and the indices read by GetAciFromTable both follow
' grd_col.
Imports Microsoft.Web.UI.WebControls

Partial Public Class sysTmpAuth
    Inherits ESBasePage

#Region "define of page elements"
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents chkAll As System.Web.UI.WebControls.CheckBox
    Protected WithEvents selFld As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents divAcl As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents tdTab1 As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents lblTab1 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents tdTab2 As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents lblTab2 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents tdTab3 As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents lblTab3 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents tab1 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents selReadScope As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents chkSelf As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkBySub As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkFld1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents selFld1 As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents chkFld2 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents selFld2 As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents chkFld3 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents selFld3 As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents chkFld4 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents selFld4 As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents chkFld5 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtDesc As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents tab2 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents selhideScope As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents divSelFld As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents tvTreeView As Microsoft.Web.UI.WebControls.TreeView
    Protected WithEvents tab3 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents selScope As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents chkOnlySelf As System.Web.UI.WebControls.CheckBox
    Protected WithEvents divFld As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents tv2 As Microsoft.Web.UI.WebControls.TreeView
    Protected WithEvents btnAddRole As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnAddUser As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnDelItem As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnAcl As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnSave As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnCancel As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents linkSave As System.Web.UI.WebControls.LinkButton
    Protected WithEvents hidRoleIds As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidRoleNames As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Read by linkSave_Click as line-feed separated rows, each holding the tbAcl cells joined by
    ''' "|".
    ''' </summary>
    Protected WithEvents hidData As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidRtId As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidRtName As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Holds "1" or "0" from ESHome.AllowOuter and is passed as the second argument of openDept in
    ''' each department cell.
    ''' </summary>
    Protected WithEvents hidIsOuter As System.Web.UI.HtmlControls.HtmlInputHidden
#End Region

    ''' <summary>
    ''' Ordinal of each cell in a tbAcl row and of each field after splitting a posted row on "|".
    ''' Members after col_Export continue implicitly from 13, so col_readScope is 13 and
    ''' col_authType is 25.
    ''' </summary>
    Private Enum grd_col
        col_authTypeDesc = 0
        col_roleName = 1
        col_DeptScope = 2
        col_DeptIds = 3
        col_DeptNames = 4
        col_Fill = 5
        col_c = 6
        col_u = 7
        col_d = 8
        col_Read = 9
        col_prt = 10
        col_saveLocal = 11
        col_Export = 12

        col_readScope
        col_partInProc
        col_fillBySub
        col_fillBySuper
        col_fldsEditable
        col_fldsHidden
        col_authId
        col_roleId
        col_SelfUpd
        col_byFlds
        col_expSpec
        col_expDesc
        col_authType
    End Enum

    ''' <summary>
    ''' Chooses how addToRow renders a cell: plain text, encoded text plus a "..." button, or a
    ''' checkbox.
    ''' </summary>
    Private Enum Fld_Type
        type_none
        type_input
        type_checkbox
    End Enum

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The grid and trees are built only on the first request; postbacks rely on the values
        ' kept in view state and hidden fields.
        If (IsPostBack) Then
            Return
        End If

        If Not mRm Is Nothing Then
            MyBase.Page.DataBind()
        End If

        ' Without a connection in the session, nothing can be loaded, so an error is shown and no
        ' controls are filled.
        If Session.Item("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            Return
        End If

        ' Order matters: InitData puts rtId in view state, which BuiltTree (called from InitInfo)
        ' and BuiltGrid read, and InitInfo sets hidIsOuter before BuiltGrid embeds it in the
        ' department buttons.
        Call InitData()

        Call Me.InitInfo()

        Call BuiltGrid()
    End Sub

    Private Sub InitData()
        ' A missing parameter becomes "" rather than Nothing, so later CStr and view state reads
        ' get a string.
        If Not (Request.QueryString("rtId") Is Nothing) Then
            ' Kept in view state so linkSave_Click can still find the template id on postback,
            ' when Page_Load returns before InitData.
            Me.ViewState("rtId") = Request.QueryString("rtId")
        Else
            Me.ViewState("rtId") = ""
        End If
        If Not (Request.QueryString("rtName") Is Nothing) Then
            Me.ViewState("rtName") = Server.UrlDecode(CType(Request.QueryString("rtName"), String))
        Else
            Me.ViewState("rtName") = ""
        End If

        hidRtId.Value = Me.ViewState("rtId")
        hidRtName.Value = Me.ViewState("rtName")
    End Sub

    Private Sub InitInfo()
        addListToSelect(selFld, "none", mRm.GetString("S00800"))
        addListToSelect(selFld, "new", mRm.GetString("S00709"))
        addListToSelect(selFld, "upd", mRm.GetString("S00216"))
        addListToSelect(selFld, "del", mRm.GetString("S00087"))
        addListToSelect(selFld, "read", mRm.GetString("S00801"))
        addListToSelect(selFld, "print", mRm.GetString("S00437"))
        addListToSelect(selFld, "savelocal", mRm.GetString("S00802"))
        addListToSelect(selFld, "import", mRm.GetString("S00803"))
        selFld.SelectedIndex = 0

        ' The enum values are stored as strings, so the list value is the numeric read scope code,
        ' not its text.
        addListToSelect(selReadScope, CStr(ESCore11.CESEnum_TmpReadScope.rs_self), mRm.GetString("S00433"))
        addListToSelect(selReadScope, CStr(ESCore11.CESEnum_TmpReadScope.rs_superInProc), mRm.GetString("S00804"))
        addListToSelect(selReadScope, CStr(ESCore11.CESEnum_TmpReadScope.rs_subInProc), mRm.GetString("S00805"))
        addListToSelect(selReadScope, CStr(ESCore11.CESEnum_TmpReadScope.rs_byFlds), mRm.GetString("S00806"))
        addListToSelect(selReadScope, CStr(ESCore11.CESEnum_TmpReadScope.rs_bySpecAuth), mRm.GetString("S00807"))
        selReadScope.SelectedIndex = 0

        addListToSelect(selhideScope, "none", mRm.GetString("S00061"))
        addListToSelect(selhideScope, "sel", mRm.GetString("S00808"))
        selhideScope.SelectedIndex = 0

        addListToSelect(selScope, "all", mRm.GetString("S00433"))
        addListToSelect(selScope, "sel", mRm.GetString("S00808"))
        selScope.SelectedIndex = 0

        ' Only tab1 is visible at first; the other two tabs start hidden.
        tab2.Style.Add("display", "none")
        tab3.Style.Add("display", "none")

        Dim oHome As New ESSa11.ESHome
        oHome.conn(thisConn.m_state)
        ' The outer flag is read once per first request and travels to the browser only through
        ' hidIsOuter.
        If oHome.AllowOuter = True Then
            hidIsOuter.Value = "1"
        Else
            hidIsOuter.Value = "0"
        End If
        oHome = Nothing

        BuiltTree()
    End Sub

    Private Sub addListToSelect(ByVal name As System.Web.UI.HtmlControls.HtmlSelect, ByVal value As String, ByVal text As String)
        Dim listItem As New System.Web.UI.WebControls.ListItem
        With listItem
            .Value = value
            .Text = text
        End With
        name.Items.Add(listItem)
    End Sub

    Private Sub BuiltGrid()
        Dim pclsTempAcl As ESCore11.ESTmpAcl
        Dim pclsTemp As ESCore11.ESTmp = New ESCore11.ESTmp
        Dim pTable As New System.Web.UI.HtmlControls.HtmlTable
        Dim pclsTempAci As ESCore11.ESTmpAci
        Dim iRec As Integer
        Dim strScript As String

        Try
            pclsTemp.conn(thisConn.m_state, Nothing)
            ' Loads the rights of the template into pclsTemp.Acl, which is read right after.
            pclsTemp.GetAcl(Me.ViewState("rtId"), Nothing)

            pclsTempAcl = pclsTemp.Acl
            BuiltTableHead(pTable)

            If pclsTempAcl.Count > 0 Then
                ' The rights collection is 1-based; iRow doubles as the row number given to
                ' setCurruntRow and openDept, and the header is row 0.
                For iRec = 1 To pclsTempAcl.Count
                    pclsTempAci = pclsTempAcl.Item(iRec)
                    AddRowToTable(pclsTempAcl.Item(iRec), pTable, iRec)
                    pclsTempAci = Nothing
                Next
            End If

            divAcl.Controls.Add(pTable)

            ' Only the header row exists when the template has no rights, so no row is selected on
            ' the client.
            If pTable.Rows.Count <= 1 Then
                Return
            End If

            strScript = "setCurruntRow(1);"
            ' Selects the first data row on the client, matching the highlight AddRowToTable gives
            ' row 1.
            errWindow.innerScript(Me, strScript, "JavaScript", "showMsgClientScript", True, 1)
        Catch ex As Exception
            ' Any failure is rethrown with the full exception text as the new message.
            Throw New Exception(ex.ToString)
        Finally
            pclsTemp = Nothing
            pclsTempAcl = Nothing
            pTable = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Appends one cell to row, rendering text according to type. hidden keeps the cell in the
    ''' markup with display none, so client script can still read it. iRow is used only by
    ''' type_input.
    ''' </summary>
    Private Sub addToRow(ByRef row As System.Web.UI.HtmlControls.HtmlTableRow, ByVal text As String, Optional ByVal type As Fld_Type = Fld_Type.type_none, Optional ByVal hidden As Boolean = False, Optional ByVal iRow As Integer = 1)
        Dim cell As New System.Web.UI.HtmlControls.HtmlTableCell
        Try
            Select Case type
                Case Fld_Type.type_none
                    ' InnerText is encoded by ASP.NET, so names with markup characters appear as
                    ' text.
                    cell.InnerText = text
                Case Fld_Type.type_input
                    ' For example, with iRow 3 and hidIsOuter "1" the button calls openDept(3,1),
                    ' so the client knows which row's department cells to update.
                    cell.InnerHtml = Server.HtmlEncode(text) + "<input type='button' id='btn' " + "value='...' onclick='openDept(" + CStr(iRow) + "," + hidIsOuter.Value + ")'>"
                Case Fld_Type.type_checkbox
                    ' Checked only when the text, in any case, is "true", which is what CStr gives
                    ' for a True value; any other text gives an unchecked box.
                    cell.InnerHtml = "<input type='checkbox'  id='chk' " & IIf(text.ToLower = "true", "checked", "") & " >"
            End Select
            If hidden Then
                cell.Style.Add("display", "none")
            End If
            row.Cells.Add(cell)
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the header row, one cell per grd_col member in the same order; hidden cells carry
    ''' internal names so the column count matches each data row.
    ''' </summary>
    Private Sub BuiltTableHead(ByRef table As System.Web.UI.HtmlControls.HtmlTable)
        Dim row As System.Web.UI.HtmlControls.HtmlTableRow

        With table
            .ID = "tbAcl"
            .Width = "100%"
            .CellPadding = 0
            .CellSpacing = 0
        End With

        '创建标题行
        row = New System.Web.UI.HtmlControls.HtmlTableRow
        row.Height = "24px"
        row.BgColor = "#c9d7e4"
        addToRow(row, mRm.GetString("S00809"), Fld_Type.type_none, False)
        addToRow(row, mRm.GetString("S00664"), Fld_Type.type_none, False)
        addToRow(row, "deptScope", Fld_Type.type_none, True)
        addToRow(row, "deptIds", Fld_Type.type_none, True)
        addToRow(row, mRm.GetString("S00810"), Fld_Type.type_none, False)
        addToRow(row, mRm.GetString("S00811"), Fld_Type.type_none, True)
        addToRow(row, mRm.GetString("S00709"), Fld_Type.type_none, False)
        addToRow(row, mRm.GetString("S00216"), Fld_Type.type_none, False)
        addToRow(row, mRm.GetString("S00087"), Fld_Type.type_none, False)
        addToRow(row, mRm.GetString("S00801"), Fld_Type.type_none, False)
        addToRow(row, mRm.GetString("S00437"), Fld_Type.type_none, False)
        addToRow(row, mRm.GetString("S00802"), Fld_Type.type_none, False)
        addToRow(row, mRm.GetString("S00803"), Fld_Type.type_none, False)
        addToRow(row, "readScope", Fld_Type.type_none, True)
        addToRow(row, "partInProc", Fld_Type.type_none, True)
        addToRow(row, "fillBySub", Fld_Type.type_none, True)
        addToRow(row, "fillBySuper", Fld_Type.type_none, True)
        addToRow(row, "fldsEditable", Fld_Type.type_none, True)
        addToRow(row, "fldsHidden", Fld_Type.type_none, True)
        addToRow(row, "authId", Fld_Type.type_none, True)
        addToRow(row, "roleId", Fld_Type.type_none, True)
        addToRow(row, "selfupd", Fld_Type.type_none, True)
        addToRow(row, "byFlds", Fld_Type.type_none, True)
        addToRow(row, "expSpec", Fld_Type.type_none, True)
        addToRow(row, "expDesc", Fld_Type.type_none, True)
        addToRow(row, "authType", Fld_Type.type_none, True)
        table.Rows.Add(row)
    End Sub

    Private Sub AddRowToTable(ByVal aci As ESCore11.ESTmpAci, ByRef table As System.Web.UI.HtmlControls.HtmlTable, ByVal iRow As Integer)
        Dim row As System.Web.UI.HtmlControls.HtmlTableRow
        row = New System.Web.UI.HtmlControls.HtmlTableRow
        ' Clicking a row tells client script which row is current, using the same 1-based number
        ' as BuiltGrid.
        row.Attributes.Add("onclick", "setCurruntRow(" & iRow & ")")

        If iRow = 1 Then row.Style.Add("background-color", "#fff5d7")

        With aci
            ' AuthType 0 marks a role entry, any other value a user entry; this picks the type
            ' label, the name, and the id in the roleId column.
            addToRow(row, IIf(.AuthType = 0, mRm.GetString("S00770"), mRm.GetString("S00771")), Fld_Type.type_none, False)
            addToRow(row, IIf(.AuthType = 0, .roleName, .userName), Fld_Type.type_none, False)
            addToRow(row, CStr(.deptScope), Fld_Type.type_none, True)
            addToRow(row, .deptIds, Fld_Type.type_none, True)
            ' An empty department list shows a placeholder text instead, and only role entries get
            ' the "..." button for choosing departments.
            addToRow(row, IIf(.deptNames = "", mRm.GetString("S00772"), .deptNames), IIf(.AuthType = 0, Fld_Type.type_input, Fld_Type.type_none), False, iRow)
            ' The hidden col_Fill cell holds C Or U Or D; GetAciFromTable does not read it back.
            addToRow(row, .C Or .U Or .D, Fld_Type.type_none, True)
            addToRow(row, CStr(.C), Fld_Type.type_checkbox, False)
            addToRow(row, CStr(.U), Fld_Type.type_checkbox, False)
            addToRow(row, CStr(.D), Fld_Type.type_checkbox, False)
            addToRow(row, CStr(.r), Fld_Type.type_checkbox, False)
            addToRow(row, CStr(.Prt), Fld_Type.type_checkbox, False)
            addToRow(row, CStr(.saveLocal), Fld_Type.type_checkbox, False)
            addToRow(row, CStr(.Export), Fld_Type.type_checkbox, False)
            addToRow(row, CStr(.readScope), Fld_Type.type_none, True)
            addToRow(row, CStr(.partInProc), Fld_Type.type_none, True)
            addToRow(row, CStr(.fillBySub), Fld_Type.type_none, True)
            addToRow(row, CStr(.fillBySuper), Fld_Type.type_none, True)
            addToRow(row, .fldsEditable, Fld_Type.type_none, True)
            addToRow(row, .fldsHidden, Fld_Type.type_none, True)
            addToRow(row, CStr(.authId), Fld_Type.type_none, True)
            addToRow(row, CStr(IIf(.AuthType = 0, .roleId, .userId)), Fld_Type.type_none, True)
            addToRow(row, CStr(.selfUpd), Fld_Type.type_none, True)
            addToRow(row, .byFlds, Fld_Type.type_none, True)
            addToRow(row, .expSpec, Fld_Type.type_none, True)
            addToRow(row, .expDesc, Fld_Type.type_none, True)
            addToRow(row, CStr(.AuthType), Fld_Type.type_none, True)
        End With
        table.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Fills both tree views and the four department field lists from the template's tables and
    ''' fields. Tables are keyed "T" plus the table name and fields "F" plus the field id, all under
    ''' the root key "All".
    ''' </summary>
    Private Sub BuiltTree()
        Dim oAllHash As System.Collections.Hashtable = New System.Collections.Hashtable
        Dim oTables As New ESCore11.ESxlTables
        Dim pTable As ESCore11.ESxlTable
        Dim pField As ESCore11.ESxlField
        Dim i As Integer
        Dim j As Integer


        Try
            oTables.connect(thisConn.m_state, Nothing)
            If oTables.GetAll(CStr(Me.ViewState("rtId")), Nothing, True) = False Then
                errWindow.errDebug(Me, oTables.errNumber, oTables.errDescription, True)
                Return
            End If

            ' With no tables there is no "All" entry in the hashtable, so returning here avoids
            ' reading a missing root.
            If oTables.Count = 0 Then Return

            For i = 1 To oTables.Count
                pTable = oTables.Item(i)
                With pTable
                    Dim tblId As String = .Name

                    BuildData(oAllHash, "T" + tblId, "All", pTable.Name)

                    For j = 1 To .Fields.Count
                        pField = .Fields.Item(j)
                        With pField
                            BuildData(oAllHash, "F" + CStr(.Id), "T" + tblId, .Name)
                            ' Only department-type fields can be chosen in selFld1 to selFld4,
                            ' each listed as "table.field" with the field id as value.
                            If .BaseType = ESCommon.CESEnum_BaseType.Enm_BT_Dept Then
                                addListToSelect(selFld1, CStr(.Id), tblId + "." + .Name)
                                addListToSelect(selFld2, CStr(.Id), tblId + "." + .Name)
                                addListToSelect(selFld3, CStr(.Id), tblId + "." + .Name)
                                addListToSelect(selFld4, CStr(.Id), tblId + "." + .Name)
                            End If
                        End With
                    Next

                End With
            Next

            Dim n As String
            Dim oAllRoot As nodeValue = oAllHash.Item("All")
            Dim oAllNodes() As String = oAllRoot.children
            ' Each table subtree is built twice, once per tree view, from the same hashtable.
            For Each n In oAllNodes
                showTree(Me.tvTreeView.Nodes, oAllHash, n)
                showTree(Me.tv2.Nodes, oAllHash, n)
            Next
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        Finally
            oTables = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Links sKey as a child of sFKey in oHash, creating either entry if absent. If both keys
    ''' already exist, nothing changes, so a field id already placed under one table is not added
    ''' under another; for example, "F5" under "TA", then again under a new "TB", leaves TB without
    ''' it.
    ''' </summary>
    Private Sub BuildData(ByRef oHash As System.Collections.Hashtable, ByVal sKey As String, ByVal sFKey As String, ByVal sText As String)
        Dim oParent As nodeValue
        Dim oChild As nodeValue
        Dim bIsParentExist As Boolean = True
        Dim bIsChildExist As Boolean = True

        If oHash.ContainsKey(sKey) = False Then
            oHash.Add(sKey, New nodeValue)
            bIsChildExist = False
        End If

        If oHash.ContainsKey(sFKey) = False Then
            oHash.Add(sFKey, New nodeValue)
            bIsParentExist = False
        End If

        If bIsChildExist And bIsParentExist Then
            Return
        End If

        ' nodeValue is a structure, so reading it from the hashtable gives a copy; the changes
        ' below take effect only because both copies are written back at the end.
        oChild = oHash.Item(sKey)
        oChild.parent = sFKey
        oChild.text = sText

        oParent = oHash.Item(sFKey)
        If oParent.children Is Nothing Then
            ' The first child creates a one-element array; each later child grows it by one,
            ' keeping earlier keys, so children stay in insertion order.
            ReDim oParent.children(0)
        Else
            ReDim Preserve oParent.children(UBound(oParent.children) + 1)
        End If

        oParent.children(UBound(oParent.children)) = sKey
        oHash.Item(sKey) = oChild
        oHash.Item(sFKey) = oParent
    End Sub

    ''' <summary>
    ''' Recursively adds the node stored under oRootKey, with its children, to nodes; a key not in
    ''' the hashtable adds nothing. Each tree node gets a checkbox and uses the hashtable key as its
    ''' ID.
    ''' </summary>
    Sub showTree(ByVal nodes As Microsoft.Web.UI.WebControls.TreeNodeCollection, ByRef oNodes As System.Collections.Hashtable, ByVal oRootKey As String)
        Dim child As Microsoft.Web.UI.WebControls.TreeNode
        Dim oRoot As New nodeValue
        Dim i As String

        If oNodes.ContainsKey(oRootKey) = False Then Return

        child = New Microsoft.Web.UI.WebControls.TreeNode

        oRoot = oNodes.Item(oRootKey)
        child.CheckBox = True

        child.Checked = False
        child.Text = oRoot.text
        child.ID = oRootKey
        '控制人员管理的部门相应节点是选中的
        If Me.ViewState("dept") <> "" Then
            ' Both sides are wrapped in commas so only whole items match: for a dept value "A,B",
            ' text "B" finds ",B," in ",A,B," and is checked, while text "AB" is not.
            If InStr("," & Me.ViewState("dept") & ",", "," + oRoot.text + ",") > 0 Then
                child.Checked = True
            End If
        End If

        nodes.Add(child)
        ' A node with no children is marked "leaf" and ends the recursion.
        If oRoot.children Is Nothing Then
            child.Type = "leaf"
        Else
            child.Type = "nonLeaf"
            For Each i In oRoot.children
                showTree(child.Nodes, oNodes, i)
            Next
        End If
    End Sub

    Private Sub linkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles linkSave.Click
        ' hidData holds the rows of tbAcl, one a line, which replace the template's rights.
        Dim pclsTemp As New ESCore11.ESTmp
        Dim s As String
        Try
            pclsTemp.conn(thisConn.m_state, Nothing)
            For Each s In Split(hidData.Value, vbLf)
                ' Blank lines, such as one after a trailing line feed, are skipped; each other
                ' line becomes one entry.
                If s <> "" Then pclsTemp.Acl.Add(GetAciFromTable(s))
            Next
            ' SetAcl receives only the entries parsed here, so any row missing from hidData is not
            ' kept.
            If Not pclsTemp.SetAcl(Me.ViewState("rtId"), Nothing) Then
                errWindow.errDebug(Me, pclsTemp.errNumber, pclsTemp.errDescription, True)
                Return
            End If
            ' On success the page runs in the parent window's context to close the dialog; on
            ' failure the dialog stays open with the error.
            Response.Write("<script type='text/javascript' language='javascript'>window.parent.closeAcl();</script>")
        Catch ex As Exception
            ' Parse errors, such as a row with too few fields, end here as error -3001.
            errWindow.errDebug(Me, -3001, ex.Message, True)
        Finally
            pclsTemp = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Parses one posted row into a rights entry using the grd_col indices; the row needs at least
    ''' 26 fields, indices 0 to 25. Cells 0, 2 and 5 are not read.
    ''' </summary>
    Private Function GetAciFromTable(ByVal s As String) As ESCore11.ESTmpAci
        Dim sRow() As String
        Dim oAci As New ESCore11.ESTmpAci

        sRow = s.Split("|")

        With oAci
            ' An empty authId gives 0.
            .authId = IIf(sRow(19) = "", 0, sRow(19))
            .AuthType = sRow(25)
            ' AuthType 1 means a user: cells 1 and 20 then fill userName and userId and the role
            ' fields get "" and 0; any other type fills the role fields instead.
            .roleId = IIf(.AuthType <> 1, sRow(20), 0)
            .roleName = IIf(.AuthType <> 1, sRow(1), "")
            .userId = IIf(.AuthType = 1, sRow(20), 0)
            .userName = IIf(.AuthType = 1, sRow(1), "")
            .deptIds = CStr(sRow(3))
            .deptNames = CStr(sRow(4))
            ' The scope is derived from the ids rather than read from cell 2: ids "" give 0, any
            ' ids such as "3,7" give 1.
            .deptScope = IIf(sRow(3) <> "", 1, 0)
            .C = sRow(6)
            .U = sRow(7)
            .D = sRow(8)
            .r = sRow(9)
            .Prt = sRow(10)
            .saveLocal = sRow(11)
            .Export = sRow(12)
            .partInProc = sRow(14)
            .fillBySub = sRow(15)
            .fillBySuper = sRow(16)
            ' Read scope comes from cell 13 as the integer code listed in selReadScope.
            .readScope = CInt(sRow(13))
            .fldsEditable = sRow(17)
            .fldsHidden = sRow(18)
            .selfUpd = sRow(21)
            .byFlds = sRow(22)
            .expSpec = sRow(23)
            .expDesc = sRow(24)
        End With

        Return oAci
    End Function

    ''' <summary>
    ''' One hashtable entry in BuiltTree: the parent key, the child keys in insertion order, and the
    ''' text shown on the tree node.
    ''' </summary>
    Public Structure nodeValue
        Public parent As String
        Public children() As String
        Public text As String
    End Structure
End Class
