Imports NFS_UI
Imports Xunit

Public Class CesErrorTests

    <Fact>
    Public Sub CheckExecIsOk_KeepsTheFirstFailureOfACalleeAndResetClearsIt()
        Dim e As New CesError()
        Assert.True(e.CheckExecIsOk(0, "ignored"))
        Assert.Equal(0, e.errNumber)

        Dim callee As New NFSClnSettings("u")
        Assert.True(e.CheckExecIsOk(callee))

        Assert.False(e.CheckExecIsOk(-164, "save failed", "NFSClnSettings.Save"))
        Assert.Equal(-164, e.errNumber)
        Assert.Equal("save failed", e.errDescription)
        Assert.Equal("NFSClnSettings.Save", e.source)

        e.Reset()
        Assert.Equal(0, e.errNumber)
        Assert.Equal("", e.errDescription)
    End Sub

    <Fact>
    Public Sub CheckExecIsOkTakesAnICesErrorWithItsSource()
        Dim inner As New CesError()
        inner.SetError(5, "Disk full", "upload")
        Dim e As New CesError()
        Assert.False(e.CheckExecIsOk(CType(inner, ICesError)))
        Assert.Equal("Disk full(5)", e.ToString())
        Assert.Equal("upload", e.source)
    End Sub

End Class
