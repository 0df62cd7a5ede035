Imports System.Runtime.InteropServices

<ComVisible(False)> _
Partial Public Class InputEx

    ''' <summary>
    ''' The designer makes this form borderless and TopMost, so it stays above other windows.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

End Class
