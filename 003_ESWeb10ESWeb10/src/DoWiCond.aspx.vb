Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class Appfunc_DoWiCond
    Inherits ESBasePage

#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents btnQry As System.Web.UI.WebControls.Button

    Protected WithEvents Table1 As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents rboAll As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rboCond As System.Web.UI.WebControls.RadioButton
    Protected WithEvents txtStartDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents imgStart As System.Web.UI.WebControls.Image
    Protected WithEvents txtEndDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents imgEnd As System.Web.UI.WebControls.Image

#End Region

    Public msBrowserLang As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only on first load, so a postback keeps what the user has entered and selected.
        If Not IsPostBack Then
            setTCond()
            Me.DataBind()
        End If
    End Sub

    Private Sub setTCond()
        Dim myDoWiCondArr(2) As String
        Const DoWiCondDef As String = "all"

        ' A missing session value compares equal to "" here, so a first visit falls back to "all".
        If Session("DoWiCond") = DoWiCondDef Or Session("DoWiCond") = "" Then
            rboAll.Checked = True

            txtStartDate.Enabled = False
            txtEndDate.Enabled = False

            imgStart.Attributes.Add("disabled", "disabled")
            imgEnd.Attributes.Add("disabled", "disabled")

        Else
            rboCond.Checked = True

            txtStartDate.Enabled = True
            txtEndDate.Enabled = True

            imgStart.Attributes.Remove("disabled")
            imgEnd.Attributes.Remove("disabled")

            ' The value is "start,end" as written by btnQry_Click. A stored value without a comma
            ' would make index 1 throw.
            myDoWiCondArr = Session("DoWiCond").ToString.Split(",")
            txtStartDate.Text = myDoWiCondArr(0)
            txtEndDate.Text = myDoWiCondArr(1)
        End If
    End Sub

    Protected Sub btnQry_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQry.Click
        If rboAll.Checked Then
            Session("DoWiCond") = "all"
        Else
            ' A comma typed into either date would shift the split in setTCond and misplace the
            ' dates.
            Session("DoWiCond") = txtStartDate.Text.Trim() & "," & txtEndDate.Text.Trim()
        End If

        Response.Redirect("../Appfunc/haveDone.aspx?ifHasCond=1")
    End Sub
End Class
