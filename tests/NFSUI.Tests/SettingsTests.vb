Imports System.IO
Imports NFS_UI
Imports Xunit

' Settings.xml lives in the current directory, so each test runs in a fresh one. Windows Forms
' parts need an X display (DISPLAY) under Mono.
Public Class SettingsTests
    Implements IDisposable

    Private ReadOnly oldDir As String = Directory.GetCurrentDirectory()
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(dir)
        Directory.SetCurrentDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.SetCurrentDirectory(oldDir)
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub ChoiceSavedIsReadBackPerUserAfterEachSave()
        Assert.True(New NFSClnSettings("alice").SetPromptBeforeOpenRemoteFile(False))
        Assert.False(New NFSClnSettings("alice").GetPromptBeforeOpenRemoteFile())
        Assert.True(New NFSClnSettings("bob").GetPromptBeforeOpenRemoteFile())
        Assert.True(New NFSClnSettings("alice").SetPromptBeforeOpenRemoteFile(False))
        Assert.False(New NFSClnSettings("alice").GetPromptBeforeOpenRemoteFile())
    End Sub

    <Fact>
    Public Sub TickingDontPromptInTheNoticeKeepsTheChoice()
        g_oClnSettings = New NFSClnSettings("carol")
        Dim f As New frmPromtBeforeOpenRemoteFile()
        f.Show()
        Assert.Equal("Changes you make to this file will not affect the file on the remote host.", f.Controls("lblMsg").Text)
        CType(f.Controls("chkNoPrompt"), CheckBox).Checked = True
        CType(f.Controls("btnOk"), Button).PerformClick()
        Assert.False(f.Visible)
        Assert.False(New NFSClnSettings("carol").GetPromptBeforeOpenRemoteFile())
    End Sub

    <Fact>
    Public Sub CheckExecIsOkTakesTheFailureOfALateBoundCallee()
        File.WriteAllText("Settings.xml", "not xml")
        Dim callee As New NFSClnSettings("dave")
        callee.GetPromptBeforeOpenRemoteFile()
        Dim e As New CesError()
        Assert.False(e.CheckExecIsOk(callee, "reading settings"))
        Assert.Equal(-164, e.errNumber)
        Assert.Equal(callee.errDescription, e.errDescription)
        Assert.Equal("reading settings", e.source)
    End Sub

    <Fact>
    Public Sub OpenFileWithDefaultAppHandsTheFileToXdgOpen()
        File.WriteAllText("xdg-open", "#!/bin/sh" & vbLf & "echo ""$1"" > opened.txt" & vbLf)
        Process.Start("chmod", "+x xdg-open").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", dir & ":" & Environment.GetEnvironmentVariable("PATH"))
        File.WriteAllText("note.txt", "hello")
        Assert.True(OpenFileWithDefaultApp(Path.Combine(dir, "note.txt")))
        For i As Integer = 1 To 50
            If File.Exists("opened.txt") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(Path.Combine(dir, "note.txt"), File.ReadAllText("opened.txt").Trim())
    End Sub

End Class
