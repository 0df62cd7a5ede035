''' <summary>
''' Handles only the first load of a picture upload form: it data-binds the page when resources
''' exist and reports a missing session connection.
''' </summary>
Public Class insertPic
    Inherits ESBasePage


    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents myFile As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            ' Data binding runs before the connection check, and only when mRm is set.
            If Not mRm Is Nothing Then Page.DataBind()
            If Session("conn") Is Nothing Then
                errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            Else

            End If
        Else

        End If
    End Sub


End Class
