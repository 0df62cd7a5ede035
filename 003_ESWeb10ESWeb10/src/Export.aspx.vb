Imports System.Runtime.InteropServices
Imports System.Configuration
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Math
Imports System.Web.UI.WebControls
Imports zenvoRia

Public Class Export
    Inherits ESBasePage

    Public mRcIds As String
    Public mRtId As String
    Public mFormFlag As String
    Public mKK As String
    Private mbCanExport As Boolean = False

    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As Integer, _
    ByRef lpdwProcessId As IntPtr) As IntPtr

    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        chkName.Text = mRm.GetString("S00353")
        chkDate.Text = mRm.GetString("S00354")
        chkFiller.Text = mRm.GetString("S00355")
        chkNo.Text = mRm.GetString("S00356")
        chkProtect.Text = mRm.GetString("S00357")
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            If Session("conn") Is Nothing Then
                errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
                Exit Sub
            End If
            ' Export stays off unless this setting exists and is numeric. Any non-zero value
            ' enables it.
            If System.Configuration.ConfigurationManager.AppSettings.Item("exprotExlToLocal") IsNot Nothing AndAlso IsNumeric(System.Configuration.ConfigurationManager.AppSettings.Item("exprotExlToLocal")) Then
                mbCanExport = Not (System.Configuration.ConfigurationManager.AppSettings.Item("exprotExlToLocal") = 0)
            End If
            Dim xlTables As ESCore11.ESxlTables
            mRtId = Session("repref")
            ' A "t" query value overrides the report id held in the session.
            If Not Request.QueryString.Item("t") Is Nothing Then
                mRtId = CStr(Request.QueryString.Item("t"))
            End If
            Dim bHasDel, bHasMove As Boolean
            xlTables = New ESCore11.ESxlTables
            xlTables.connect(thisConn.m_state)
            xlTables.canExportRep((thisConn.m_state.userId), mRtId, bHasDel, bHasMove, False)
            ' Both the site setting and the bHasDel flag from canExportRep must allow export.
            ' Response.End stops the page here.
            If mbCanExport = False OrElse bHasDel = False Then
                Response.Write(mRm.GetString("S00360"))
                Response.End()
            End If
            If Not Request.QueryString.Item("s") Is Nothing Then
                mRcIds = CStr(Request.QueryString.Item("s"))
            End If
            If Not Request.QueryString.Item("f") Is Nothing Then
                mFormFlag = CStr(Request.QueryString.Item("f"))
            End If
            If Not Request.QueryString.Item("kk") Is Nothing Then
                mKK = CStr(Request.QueryString.Item("kk"))
            End If
            ' mRtId is a page field and is lost after this request, so the hidden field carries it
            ' to later posts.
            hidRtId.Value = mRtId
            If Not Request.Cookies.Item("ESWeb1") Is Nothing Then
                ' Only a non-empty saved path replaces the field. The cookie value is stored
                ' URL-encoded.
                If Request.Cookies.Item("ESWeb1").Item("userPath") <> Nothing AndAlso Request.Cookies.Item("ESWeb1").Item("userPath") <> "" Then
                    txtPath.Value = Server.UrlDecode(Request.Cookies("ESWeb1")("userPath"))
                End If
            End If

            Me.DataBind()
        End If
    End Sub

End Class
