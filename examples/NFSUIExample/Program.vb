' Opens a "remote file" the way the file-share client does: the notice shows until the user ticks
' "don't prompt again", and that choice stays in Settings.xml in the current directory across runs.
Module Program
    Sub Main()
        g_oClnSettings = New NFSClnSettings(Environment.UserName)
        Dim f As New Form With {.Text = "NFSUI example", .Width = 460, .Height = 160}
        Dim state As New Label With {.Dock = DockStyle.Top, .Height = 40}
        Dim open As New Button With {.Text = "Open remote file", .Dock = DockStyle.Left, .Width = 200}
        Dim reset As New Button With {.Text = "Prompt again", .Dock = DockStyle.Right, .Width = 200}
        Dim show As Action = Sub() state.Text = "Prompt before opening a remote file: " & g_oClnSettings.GetPromptBeforeOpenRemoteFile() & vbLf & IO.Path.GetFullPath("Settings.xml")
        AddHandler open.Click, Sub()
                                   If g_oClnSettings.GetPromptBeforeOpenRemoteFile() Then
                                       Dim notice As New frmPromtBeforeOpenRemoteFile()
                                       notice.ShowDialog(f)
                                   End If
                                   show()
                               End Sub
        AddHandler reset.Click, Sub()
                                    g_oClnSettings.SetPromptBeforeOpenRemoteFile(True)
                                    show()
                                End Sub
        f.Controls.AddRange(New Control() {open, reset, state})
        AddHandler f.Shown, Sub() open.PerformClick()
        Application.Run(f)
    End Sub
End Module
