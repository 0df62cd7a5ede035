Imports ESCore11

Imports System.Web.UI.WebControls
Imports System.Web.HttpServerUtility

Imports ESSa11


Public Class main_userreqN
    Inherits ESBasePage

    Protected Sub Page_Init1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Validator texts, summary header and button captions come from resources at Init, so they
        ' are set before load and rendering.
        rquName.ErrorMessage = mRm.GetString("S00335")
        rquLogin.ErrorMessage = mRm.GetString("S00336")

        sumInfo.HeaderText = mRm.GetString("S00343")


        btnSubmit.Text = mRm.GetString("S00332")
        btnReset.Text = mRm.GetString("S00333")
        btnBack.Text = mRm.GetString("S00334")

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If IsPostBack = False Then

            If mRm Is Nothing = False Then
                ' Binding happens only on the first request and only when a resource manager is
                ' present.
                Page.DataBind()
            End If

            Dim sess As String = ""
            ' The back URL is kept in view state on the first load, so it survives postbacks and
            ' is read by btnBack_Click.
            ViewState("AepUrl") = "../index.aspx"
        End If

    End Sub

    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click

        '1 get submit data
        Dim userName As String
        Dim loginName As String
        Dim pwdIn As String
        Dim firstName As String
        Dim lastName As String
        Dim mobileP As String
        Dim email As String
        Dim attr As String

        userName = txtName.Text
        loginName = txtLogin.Text
        pwdIn = txtPwd.Text
        firstName = txtFName.Text
        lastName = txtLName.Text


        mobileP = txtMobile.Text
        email = txtEmail.Text
        attr = txtattribute.Text
        '---------


        '---------------
        '2 assert data validate
        '
        Dim myDept As ESSa11.ESDept
        myDept = New ESSa11.ESDeptClass
        '1 user name check 
        If userName = "" Then
            ' Name and login are checked in order, and each failure shows an alert and stops, so
            ' only the first missing field is reported.
            doError(mRm.GetString("S00335"))
            Exit Sub
        End If


        If loginName = "" Then
            doError(mRm.GetString("S00336"))
            Exit Sub
        End If

        Dim connState As ESCommon.CESType_ConnState
        Dim myDBPub As ESCommon.DBPub
        Dim cn As ESCommon.IDBAccessor


        myDBPub = New ESCommon.DBPubClass

        Dim myUser As ESSa11.ESUser
        myUser = New ESSa11.ESUserClass


        Dim svr As String = ""
        Dim dbName As String = ""

        ' Server and database come from the query string; when either is absent, an empty string
        ' is passed to GetConnBeforeLogin.
        If Not Request.QueryString("svr") Is Nothing Then
            svr = Request.QueryString.Item("svr")
        End If

        If Not Request.QueryString("db") Is Nothing Then
            dbName = Request.QueryString.Item("db")
        End If
        ' The port setting defaults to "7777"; CInt fails on a non-numeric setting, and CShort
        ' below fails on values above 32767.
        Dim lePort As Integer = CInt(publicCls.GetSettings("Port", "7777"))


        '---------------
        myDBPub.GetConnBeforeLogin(connState, svr, CShort(lePort), dbName)
        cn = myDBPub.CreateDBA(connState)


        '   set the connection info 
        myUser.conn(connState)


        myUser.Name = userName
        myUser.login = loginName

        myUser.FirstName = firstName
        myUser.LastName = lastName

        ' Optional fields are assigned only when filled, so blank inputs leave the ESUser values
        ' as they were.
        If pwdIn <> "" Then
            myUser.pwd = pwdIn
        End If

        If mobileP <> "" Then
            myUser.MobilePhone = mobileP
        End If

        If email <> "" Then
            myUser.Email = email
        End If

        Dim errDesc As String
        errDesc = ""


        ' checkUnique fills errDesc, which rmFunc merges into the S24582 resource text.
        If myUser.checkUnique(errDesc) = False Then
            doError(publicCls.rmFunc(mRm.GetString("S24582"), errDesc))
            Exit Sub
        End If


        '--------------
        'update
        '----
        If myUser.Reg("", "") = False Then
            ' Registration stops here, and the component's own error description is shown.
            doError(myUser.errDescription)
            myUser = Nothing
            Exit Sub
        End If

        '----
        '--------------

        myUser = Nothing

        Dim eHome As ESSa11.ESHome
        eHome = New ESSa11.ESHomeClass
        ' This uses the page's session connection, thisConn.m_state, rather than the connState
        ' built above for registration.
        eHome.conn(thisConn.m_state)
        ' The success message also goes through doError, so it appears as an alert followed by the
        ' home e-mail content.
        doError(mRm.GetString("S00346") & eHome.EmailContent)
        eHome = Nothing
    End Sub

    Private Sub sendEmail(ByVal name As String, ByVal email As String)
    End Sub

    Private Sub doError(ByVal errMsg As String)
        ' JavaScriptStringEncode escapes quotes and line breaks, so the message stays inside the
        ' single-quoted alert literal.
        Response.Write("<script type='text/javascript' language='javaScript'>alert('" & System.Web.HttpUtility.JavaScriptStringEncode(errMsg) & "');</script>")
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        clearAll()
    End Sub

    Private Sub clearAll()
        ' Only the text boxes are cleared; validator and summary state is not touched.
        txtName.Text = ""
        txtLogin.Text = ""
        txtPwd.Text = ""
        txtMobile.Text = ""
        txtEmail.Text = ""
        txtattribute.Text = ""

        txtFName.Text = ""
        txtLName.Text = ""

    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' Redirects to the URL stored at first load, "../index.aspx".
        Response.Redirect(CStr(Me.ViewState("AepUrl")))
    End Sub
End Class
