' A modal dialog lets the user set up to two comparison conditions on one field, joined by AND or
' OR. ShowAndReturn stores the earlier condition XML and field name, then shows the form. Load
' fills the operator combos and restores those conditions from the XML. Clicking OK builds both a
' new condition XML and a bracketed filter expression, which ShowAndReturn returns through its
' ByRef arguments only when the result is OK. F1 or the caption help button opens a help page
' chosen from the form's Tag.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Xml
Imports System.ComponentModel

Public Class frm_CustomFilter

#Region " 变量 "

    Public Enum CESEnum_CustomFilterOp
        eOpNone

        eOpEqual

        eOpUnEqual
        eOpGT
        eOpGE
        eOpLT
        eOpLE
        eOpBegin
        eOpNotBegin
        eOpEnd
        eOpNotEnd
        eOpLike
        eOpNotLike


    End Enum
    ''' <summary>
    ''' Condition XML: a "filters" root with op 0 for AND or 1 for OR, holding up to two "filter"
    ''' children, each with op and filter attributes. initConds reads it and btnOk_Click rewrites
    ''' it.
    ''' </summary>
    Private a_Conds As String
    Private a_Filters As String

    Private a_FldName As String
#End Region
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        AutoScaleMode = Windows.Forms.AutoScaleMode.Dpi
        KeyPreview = True

    End Sub
    ''' <summary>
    ''' Conds is read during Load through its Length, so callers pass an empty string for no earlier
    ''' conditions. On any result other than OK, both ByRef arguments keep their values.
    ''' </summary>
    Public Function ShowAndReturn(ByVal displayName As String, ByVal fldName As String,
                                  ByRef Conds As String, ByRef filters As String) As DialogResult

        a_Conds = Conds

        a_FldName = fldName
        lblName.Text = displayName
        Dim ret As DialogResult = MyBase.ShowDialog()
        If ret.Equals(DialogResult.OK) Then
            Conds = a_Conds
            filters = a_Filters
        End If

        Return ret
    End Function

    Private Sub frm_CustomFilter_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        If Not Me.HelpButton Then
            Return
        End If

        showHelp()
    End Sub
    Private Sub showHelp()
        Dim helpPath As String = Application.StartupPath & "\csHelp.chm"
        Dim helpFile As String = "Start-whatIs.htm"
        ' The Tag picks the page, so a Tag of "12" opens p12.htm, and an empty Tag keeps the start
        ' page.
        Dim ChildHelpFile As String = CStr(Me.Tag)

        If ChildHelpFile.Length > 0 Then
            helpFile = "p" & ChildHelpFile & ".htm"
        End If

        Windows.Forms.Help.ShowHelp(Me, helpPath, helpFile)
    End Sub
    Private Sub frm_CustomFilter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.F1 Then
            showHelp()
        End If
    End Sub

    Private Sub frm_CustomFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The combos are filled before initConds, so the saved operator codes it assigns through
        ' ItemData have items to match.
        Call ResourceControl.LoadResStrings(Me, True)
        Call initCbos()
        Call initConds()
    End Sub
    Private Sub initCbos()
        ' Row 0 holds operator codes and row 1 holds display texts for eight columns. Column 0 is
        ' code 0 with a blank text, columns 1 to 6 are codes 1 to 6 (resources R40503 to R40508),
        ' and column 7 is code 11, eOpLike (resource R40513).
        Dim s_r(1, 7) As String
        Dim i As Integer
        s_r(0, 0) = 0
        s_r(1, 0) = " "
        For i = 1 To 6
            s_r(0, i) = i
            s_r(1, i) = ResourceControl.loadResString("R" & (40502 + i))
        Next
        For i = 11 To 11
            ' The i - 4 offset puts code 11 into column 7, the slot after column 6.
            s_r(0, i - 4) = i
            s_r(1, i - 4) = ResourceControl.loadResString("R" & (40502 + i))
        Next

        cboOp.addRange(s_r)
        cboOp1.addRange(s_r)
        ' The first row defaults to eOpEqual, and the second row starts with no operator.
        cboOp.ItemData = frm_CustomFilter.CESEnum_CustomFilterOp.eOpEqual
    End Sub
#Region "获取复行信息"
    Private Sub initConds()
        If a_Conds.Length = 0 Then
            Exit Sub
        End If

        Dim root As XmlElement
        Dim xml_doc As New XmlDocument
        Dim xml_item As XmlElement
        xml_doc.LoadXml(a_Conds)

        root = xml_doc.DocumentElement
        ' Any op value other than "0" selects OR.
        If root.GetAttribute("op") = "0" Then rdoAnd.Checked = True Else rdoOr.Checked = True

        Dim idx As Integer = 0
        ' The first child fills the first row and every later child fills the second row, so with
        ' more than two children the last one wins.
        For Each xml_item In root.ChildNodes
            If idx = 0 Then
                cboOp.ItemData = xml_item.GetAttribute("op")
                txtFilter.Text = xml_item.GetAttribute("filter")
            Else
                cboOp1.ItemData = xml_item.GetAttribute("op")
                txtFilter1.Text = xml_item.GetAttribute("filter")
            End If
            idx = idx + 1
        Next

        xml_doc = Nothing
    End Sub
#End Region

#Region "控件事件处理"
    ''' <summary>打开或关闭“确认”按钮</summary>
    Private Sub showOk()
        ' Only the first row has to be complete, and the second row is optional.
        btnOk.Enabled = If((cboOp.Text.Trim().Length > 0) AndAlso (txtFilter.Text.Trim().Length > 0), True, False)
    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cboOp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboOp.SelectedIndexChanged
        showOk()
    End Sub

    Private Sub txtFilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFilter.TextChanged
        showOk()
    End Sub

#End Region

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If cboOp.Text.Trim().Length = 0 Then Return

        Dim xml_doc As New XmlDocument
        Dim xml_root As XmlElement = xml_doc.CreateElement("filters")
        Dim xml_item As XmlElement
        Dim strJoin As String = ""
        If rdoAnd.Checked Then
            xml_root.SetAttribute("op", "0")
            strJoin = " AND "
        Else
            xml_root.SetAttribute("op", "1")
            strJoin = " OR "
        End If
        Dim strFilters As String = ""

        Dim op As CESEnum_CustomFilterOp = CESEnum_CustomFilterOp.eOpNone
        Dim onef As String = ""
        Dim strOp As String = ""
        Dim val As String = ""
        xml_item = Nothing
        Dim idx As Integer
        ' When a row's operator text is blank, that row is skipped. op and val may still hold the
        ' first row's values, but they are not used.
        For idx = 0 To 1
            If idx = 0 Then
                strOp = cboOp.Text
                If strOp.Trim().Length > 0 Then
                    op = CType(cboOp.ItemData, CESEnum_CustomFilterOp)
                    val = txtFilter.Text.Trim()
                End If
            Else
                strOp = cboOp1.Text
                If strOp.Trim().Length > 0 Then
                    op = CType(cboOp1.ItemData, CESEnum_CustomFilterOp)
                    val = txtFilter1.Text.Trim()
                End If
            End If

            If strOp.Trim().Length > 0 Then
                xml_item = xml_doc.CreateElement("filter")
                xml_root.AppendChild(xml_item)
                With xml_item
                    ' The enum is stored by its numeric code, the form initConds reads back into
                    ' ItemData.
                    .SetAttribute("op", op)
                    .SetAttribute("filter", val)
                End With

                ' Single quotes are doubled only in the expression, after the raw value was saved
                ' to the XML.
                val = Replace(val, "'", "''")
                If op = CESEnum_CustomFilterOp.eOpLike Then
                    strOp = "LIKE"
                    ' LIKE gets wildcards: abc becomes %abc%, %abc becomes %abc%, and abc% or
                    ' %abc% stay as they are.
                    If Strings.Right(val, 1) <> "%" Then
                        If Strings.Left(val, 1) = "%" Then
                            val = val & "%"
                        Else
                            val = "%" & val & "%"
                        End If
                    End If
                End If
                ' For operators other than LIKE, the combo's displayed text is placed verbatim as
                ' the operator. For example, field Name with LIKE and abc gives [Name] LIKE
                ' '%abc%'.
                onef = String.Format("[{0}] {1} '{2}'", a_FldName, strOp, val)

                If Len(strFilters) = 0 Then
                    strFilters = onef
                Else
                    ' With two rows and OR, this gives "[F] op1 'v1' OR [F] op2 'v2'".
                    strFilters = strFilters & strJoin & onef
                End If

            End If
        Next

        If xml_root.HasChildNodes() Then
            a_Conds = xml_root.OuterXml
        Else
            a_Conds = ""
        End If
        ' The whole expression is wrapped in parentheses, so callers can combine it with other
        ' filters safely.
        a_Filters = "(" & strFilters & ")"


        xml_doc = Nothing
        xml_root = Nothing
        xml_item = Nothing
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
