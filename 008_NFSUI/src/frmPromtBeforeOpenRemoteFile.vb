' Dialog shown before a remote file is opened; the constructor replaces designer captions with
' resource strings, and confirming with the checkbox ticked turns that prompt off in the shared
' client settings.
Imports Microsoft.VisualBasic
Imports System

Public Class frmPromtBeforeOpenRemoteFile

    Private Sub frmPromtBeforeOpenRemoteFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' An unticked box leaves the stored setting unchanged, so this dialog can only disable the
        ' prompt.
        If (chkNoPrompt.Checked) Then
            g_oClnSettings.SetPromptBeforeOpenRemoteFile(False)
        End If
        Me.Close()
    End Sub

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        btnOk.Text = My.Resources.Res.S00092
        ' These run after InitializeComponent, so they override any designer text.
        Me.Text = My.Resources.Res.S00093
        Label1.Text = My.Resources.Res.S00094
        chkNoPrompt.Text = My.Resources.Res.S00095
        lblMsg.Text = My.Resources.Res.S00096
    End Sub
End Class
