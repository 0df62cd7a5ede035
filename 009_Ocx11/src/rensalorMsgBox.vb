' Groups three small helpers: a spacing constant, a combo box entry that pairs display text with
' any object, and a resource lookup that localizes forms. ResourceControl treats each control's
' Tag as a key into an embedded resource set. LoadResStrings can retitle the form, then passes
' each child to showRes, which walks containers, strips, menus, tab pages and split panels by
' matching the runtime type name. Text is replaced only when a non-empty string comes back, so an
' untagged control or a missing key keeps its designer text.
Imports System.Resources




Public Class pagination
    Public Const cstControlSpace As Integer = 5
End Class

Public Class cboItem
        Private msText As String
        Private msItem As Object

        ''' <summary>
        ''' The single-argument form stores the text as the item too, so New cboItem("A") holds "A"
        ''' in both fields.
        ''' </summary>
        Public Sub New(ByVal text As String)
            Me.New(text, text)
        End Sub

        Public Sub New(ByVal text As String, ByVal item As Object)
            Me.msText = text
            Me.msItem = item
        End Sub

        Public Property text() As String
            Get
                Return msText
            End Get
            Set(ByVal Value As String)
                msText = Value
            End Set
        End Property
        Public Property item() As Object
            Get
                Return msItem
            End Get
            Set(ByVal Value As Object)
                msItem = Value
            End Set
        End Property
    End Class

Public Class ResourceControl

  ''' <summary>
  ''' One manager is shared by all lookups; its base name is this class's namespace followed by
  ''' ".res", read from the assembly that defines the class.
  ''' </summary>
  Private Shared m_oRm As New ResourceManager(GetType(ResourceControl).Namespace & ".res", GetType(ResourceControl).Assembly)
    ''' <summary>
    ''' Gives an empty string when the key is empty or has no value.
    ''' </summary>
    Friend Shared Function loadResString(name As String) As String
        Dim res As String = loadResString(name, "")
        Return res
    End Function


    Friend Shared Function loadResString(ByVal name As String, ByVal defaultText As String) As String
        ' An empty Tag converts to "" and returns the default without touching the resource
        ' manager.
        If name = "" Then Return defaultText

        Dim res As String = m_oRm.GetString(name)
        ' GetString returns Nothing for an unknown key, and VB's = treats Nothing as equal to "",
        ' so a missing key also falls back to defaultText.
        If res = "" Then
            res = defaultText
        End If
        Return res
    End Function


    'Paso de ser la función de un form a ser public
    Public Shared Sub LoadResStrings(ByVal frm As Object, Optional isForm As Boolean = True)
        Dim cc As Control

        Dim resTxt As String

        ' Only the container's own caption comes from its Tag here; every child goes through
        ' showRes.
        If isForm Then
            resTxt = loadResString(frm.tag)
            If resTxt <> "" Then
                frm.text = resTxt
            End If
        End If

        For Each cc In frm.Controls
            showRes(cc)
        Next

    End Sub

    ''' <summary>
    ''' Matching uses the exact type name, so a derived control with any other name, apart from
    ''' MyTree and MyGrid, falls through and its children are skipped.
    ''' </summary>
    Private Shared Sub showRes(ByRef ctl As Object)

        Dim resTxt As String = ""
            ' The lookup runs for every control, even where the branch below ignores the result,
            ' such as the layout panels.
            resTxt = loadResString(ctl.tag)

            Select Case ctl.GetType.Name
                ' Only the attached context menu is localized for these; the control's own Tag
                ' text is never applied.
                Case "TreeView", "MyTree", "MyGrid"
                    If ctl.ContextMenuStrip IsNot Nothing Then
                        showRes(ctl.ContextMenuStrip)
                    End If

                Case "Label", "Button", "CheckBox", "RadioButton", "ToolStripLabel", "ToolStripStatusLabel"

                    If resTxt <> "" Then
                        ctl.Text = resTxt
                    End If

                ' The strip itself gets no text; each item is recursed, so menu items reach the
                ' ToolStripMenuItem branch.
                Case "MenuStrip", "ToolStrip", "ContextMenuStrip", "StatusStrip"
                    Dim tl As ToolStripItem

                    For Each tl In ctl.Items
                        showRes(tl)
                    Next

                Case "ToolStripMenuItem", "ToolStripDropDownButton", "ToolStripSplitButton"

                    If resTxt <> "" Then
                        ctl.Text = resTxt
                        ctl.toolTipText = resTxt
                    End If

                    ' Recursing into drop-down items localizes nested menus of any depth.
                    If ctl.HasDropDownItems Then
                        Dim tl As ToolStripItem
                        For Each tl In ctl.DropDownItems
                            showRes(tl)
                        Next
                    End If

                ' The TabControl's own text is left alone; each page is handled by the TabPage
                ' branch.
                Case "TabControl"
                    Dim tb As TabControl = ctl
                    Dim tp As TabPage

                    For Each tp In tb.TabPages
                        showRes(tp)
                    Next

                Case "TabPage"

                    If resTxt <> "" Then
                        ctl.Text = resTxt
                        ctl.toolTipText = resTxt
                    End If

                    Dim cc As Control
                    For Each cc In ctl.controls
                        showRes(cc)
                    Next

                Case "ToolStripButton"

                    If resTxt <> "" Then
                        ctl.Text = resTxt
                        ctl.toolTipText = resTxt
                    End If

                Case "GroupBox"

                    If resTxt <> "" Then
                        ctl.Text = resTxt
                    End If

                    Dim cc As Control
                    For Each cc In ctl.controls
                        showRes(cc)
                    Next

                Case "TableLayoutPanel", "FlowLayoutPanel", "Panel"
                    Dim cc As Control
                    For Each cc In ctl.controls
                        showRes(cc)
                    Next

                Case "SplitContainer"
                    Dim cc As Control
                    ' The split container's Controls holds only its splitter panels, whose type
                    ' name has no case here, so both panels' children are walked directly.
                    For Each cc In ctl.panel1.controls
                        showRes(cc)
                    Next
                    For Each cc In ctl.panel2.controls
                        showRes(cc)
                    Next

                Case "PictureBox"
                    Dim cc As Control
                    For Each cc In ctl.controls
                        showRes(cc)
                    Next
            End Select

    End Sub


End Class
