Public Class prePrintOptions
    Inherits ESBasePage
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not IsPostBack Then
            ' Without mRm, the page controls stay unbound on first load.
            If mRm IsNot Nothing Then
                Page.DataBind()
            End If
        End If
    End Sub


End Class
