Imports ESSa11
Imports System.Resources
Imports Microsoft.Win32

Public Class main_userreq
    Inherits ESBasePage

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents panInfo As System.Web.UI.WebControls.Panel
    Protected WithEvents lblInfo As System.Web.UI.WebControls.Label
    Protected WithEvents rdoOuter As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rdoInner As System.Web.UI.WebControls.RadioButton
    Protected WithEvents txtName As System.Web.UI.WebControls.TextBox
    Protected WithEvents rquName As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtfuncNameOld As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLogin As System.Web.UI.WebControls.TextBox
    Protected WithEvents rquLogin As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtPwd As System.Web.UI.WebControls.TextBox
    Protected WithEvents tCom As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents txtCompany As System.Web.UI.WebControls.TextBox
    Protected WithEvents rquCom As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents tAddr As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents txtAddress As System.Web.UI.WebControls.TextBox
    Protected WithEvents rquAddr As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents tZipCode As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents txtZipcode As System.Web.UI.WebControls.TextBox
    Protected WithEvents tTele As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents txtTelePhone As System.Web.UI.WebControls.TextBox
    Protected WithEvents rquTele As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents tDept As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents txtDept As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSelDept As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents rquDept As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtMobile As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEmail As System.Web.UI.WebControls.TextBox
    Protected WithEvents rquEmail As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents rguEmail As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents txtattribute As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSubmit As System.Web.UI.WebControls.Button
    Protected WithEvents btnReset As System.Web.UI.WebControls.Button
    Protected WithEvents btnBack As System.Web.UI.WebControls.Button
    Protected WithEvents sumInfo As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents hidDeptId As System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' Database server name worked out in Page_Load on the first request. An empty string means no
    ''' source has supplied it yet, so each later fallback runs only while it is still empty.
    ''' </summary>
    Dim sDBServer As String = ""


#Region " Web µÄ´°Ìå Web Çé¨Ó¼ïÙÄ§ÖÃ¼Ü¹¹ "


#End Region

    ''' <summary>
    ''' Runs at Init, before Load, so captions and validator messages come from the resource lookup
    ''' on every request, postbacks included. The readonly attribute stops the browser from
    ''' accepting typed text in txtDept, and the submitted department id is read from hidDeptId
    ''' instead.
    ''' </summary>
    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        rdoOuter.Text = mRm.GetString("S00319")
        rdoInner.Text = mRm.GetString("S00320")
        rquName.ErrorMessage = mRm.GetString("S00335")
        rquLogin.ErrorMessage = mRm.GetString("S00336")
        rquCom.ErrorMessage = mRm.GetString("S00337")
        rquAddr.ErrorMessage = mRm.GetString("S00338")
        rquTele.ErrorMessage = mRm.GetString("S00339")
        rquDept.ErrorMessage = mRm.GetString("S00340")
        rquEmail.ErrorMessage = mRm.GetString("S00341")
        rguEmail.ErrorMessage = mRm.GetString("S00342")
        sumInfo.HeaderText = mRm.GetString("S00343")
        btnSubmit.Text = mRm.GetString("S00332")
        btnReset.Text = mRm.GetString("S00333")
        btnBack.Text = mRm.GetString("S00334")
        txtDept.Attributes.Add("readonly", "true")
    End Sub

    ''' <summary>
    ''' All setup happens only on the first request: find the server, open the connection, store it
    ''' in Session("conn"), and shape the form from ESHome settings. Postbacks skip this block
    ''' entirely.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            If Not mRm Is Nothing Then Page.DataBind()

            Dim AepUrl As String = ""
            Dim server As Object
            sDBServer = ""
            ' The referring page is saved in ViewState("AepUrl") so btnBack can return there. With
            ' no referrer, it falls back to "../index.aspx".
            If Not Request.UrlReferrer Is Nothing Then
                AepUrl = Request.UrlReferrer.AbsoluteUri
            End If
            If AepUrl <> "" Then
                Me.ViewState("AepUrl") = AepUrl
                ' Splitting "app/index.aspx" on "/" leaves "index.aspx" as the last element, so
                ' the server comes from the posted txtServerName field. Any other referring page
                ' is read from txtServer instead. A referrer ending in "index.aspx?x=1" does not
                ' match, because the query string stays in the last element.
                server = Split(AepUrl, "/")
                If LCase(server(UBound(server))) = "index.aspx" Then
                    If Not Request.Form("txtServerName") Is Nothing Then
                        If Request.Form("txtServerName").Trim <> "" Then
                            sDBServer = Request.Form("txtServerName").Trim
                        End If
                    End If
                Else
                    If Not Request.Form("txtServer") Is Nothing Then
                        If Request.Form("txtServer").Trim <> "" Then
                            sDBServer = Request.Form("txtServer").Trim
                        End If
                    End If
                End If
            Else
                Me.ViewState("AepUrl") = "../index.aspx"
            End If
            ' The sources are tried in a fixed order: posted form field, then the "Server"
            ' setting, then the DBServer registry value. The first non-empty one wins.
            If sDBServer = "" Then
                sDBServer = publicCls.GetSettings("Server", "")
            End If
            If sDBServer = "" Then
                Dim objReg As Microsoft.Win32.RegistryKey
                ' The key is opened read-only. A missing key returns Nothing, which leaves
                ' sDBServer empty.
                objReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Cynoren\Excel Server", False)
                If Not objReg Is Nothing Then
                    sDBServer = objReg.GetValue("DBServer")
                    objReg.Close()
                End If
                objReg = Nothing
            End If
            Dim sDb As String = publicCls.GetSettings("DB", "")
            ' The port defaults to "7777" when no setting exists. thisConn is filled by
            ' GetThisConn and kept in session for later requests.
            ESVbPub.GetThisConn(thisConn, sDBServer, publicCls.GetSettings("Port", "7777"), sDb)
            Session("conn") = thisConn
            Dim eshome As New ESSa11.ESHome
            eshome.conn(thisConn.m_state)
            lblInfo.Text = eshome.RegPrompt
            ' If AutoRegUser is off, the whole info panel is hidden. If it is on but AllowOuter is
            ' off, both radio buttons are hidden and the form is fixed to the internal layout.
            ' Submit then treats the user as internal, because rdoOuter stays unchecked.
            If eshome.AutoRegUser Then
                If eshome.AllowOuter Then
                    rdoOuter.Checked = True
                    showOuter(True)
                Else
                    showOuter(False)
                    rdoOuter.Visible = False
                    rdoInner.Visible = False
                End If
            Else
                panInfo.Visible = False
            End If


            eshome = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Runs on the postback that carries the radio change and switches the visible rows.
    ''' </summary>
    Private Sub rdoOuter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoOuter.CheckedChanged
        showOuter(True)
    End Sub


    Private Sub rdoInner_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoInner.CheckedChanged
        showOuter(False)
    End Sub
    ''' <summary>
    ''' True shows the company, address, zip and telephone rows plus the email-required validator,
    ''' and hides the department row; False does the reverse. ASP.NET does not evaluate validators
    ''' that are not visible, so required checks in hidden rows do not block submission.
    ''' </summary>
    Private Sub showOuter(ByVal outer As Boolean)
        tCom.Visible = outer
        tAddr.Visible = outer
        tZipCode.Visible = outer
        tTele.Visible = outer
        tDept.Visible = Not outer
        rquEmail.Visible = outer
    End Sub

    ''' <summary>
    ''' IsValid reflects the server-side validators that are still visible. External-only fields are
    ''' copied only when rdoOuter is checked. An internal user gets a deptId only when hidDeptId
    ''' holds a value, and CInt throws if that value is not numeric.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        If Not IsValid Then Exit Sub

        Dim myUser As ESSa11.ESUser
        myUser = New ESSa11.ESUserClass
        myUser.conn(thisConn.m_state)
        myUser.Name = txtName.Text
        myUser.login = txtLogin.Text
        myUser.pwd = txtPwd.Text
        myUser.MobilePhone = txtMobile.Text
        myUser.Email = txtEmail.Text
        myUser.IsOuter = rdoOuter.Checked
        If rdoOuter.Checked Then
            myUser.Company = txtCompany.Text
            myUser.Address = txtAddress.Text
            myUser.ZipCode = txtZipcode.Text
            myUser.TelePhone = txtTelePhone.Text
        ElseIf hidDeptId.Value <> "" Then
            myUser.deptId = CInt(hidDeptId.Value)
        End If

        Dim errDesc As String = ""
        ' checkUnique fills errDesc by reference. The text is combined with the S24582 resource
        ' template through rmFunc before it is shown.
        If myUser.checkUnique(errDesc) = False Then
            doError(publicCls.rmFunc(mRm.GetString("S24582"), errDesc))
            Exit Sub
        End If
        ' Reg is called with two empty strings. When it returns False, the object's errDescription
        ' is shown and registration stops.
        If myUser.Reg("", "") = False Then
            doError(myUser.errDescription)
            myUser = Nothing
            Exit Sub
        End If
        myUser = Nothing

        Dim eHome As ESSa11.ESHome
        ' A separate ESHome on the same connection supplies EmailContent, which is appended to the
        ' S00346 success text and shown as an alert.
        eHome = New ESSa11.ESHomeClass
        eHome.conn(thisConn.m_state)
        doError(mRm.GetString("S00346") & eHome.EmailContent)
        eHome = Nothing
    End Sub

    Private Sub sendEmail(ByVal name As String, ByVal email As String)
    End Sub
    ''' <summary>
    ''' JavaScriptStringEncode escapes quotes, backslashes and line breaks, so the message cannot
    ''' end the single-quoted literal early. Response.Write places the script ahead of the page
    ''' markup.
    ''' </summary>
    Private Sub doError(ByVal errMsg As String)
        Response.Write("<script type='text/javascript' language='javaScript'>alert('" & System.Web.HttpUtility.JavaScriptStringEncode(errMsg) & "');</script>")
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        clearAll()
    End Sub
    ''' <summary>
    ''' Only the text boxes are emptied. hidDeptId and the radio selection keep their current
    ''' values.
    ''' </summary>
    Private Sub clearAll()
        txtName.Text = ""
        txtLogin.Text = ""
        txtPwd.Text = ""
        txtCompany.Text = ""
        txtAddress.Text = ""
        txtZipcode.Text = ""
        txtTelePhone.Text = ""
        txtDept.Text = ""
        txtMobile.Text = ""
        txtEmail.Text = ""
        txtattribute.Text = ""
    End Sub

    ''' <summary>
    ''' Redirects to the referrer saved on the first load, which ViewState carries across postbacks,
    ''' or to "../index.aspx" when there was none.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Response.Redirect(Me.ViewState("AepUrl"))
    End Sub
End Class
