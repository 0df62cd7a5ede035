' Lists, in a grid, the input variables of the rules chosen for one book whose data sits in
' session. Init fetches the session hashtable of book data. On the first request only, Load checks
' for a connection, keeps query key "k" in ViewState, reads that book's InputVars XML and the
' sSelRules id list, then calls bindGrid. bindGrid turns the XML into a DataTable and binds it.
' Any missing data, bad XML or empty result ends in doCancel, which sends client VBScript instead.
Imports System.Xml
Public Class Appfunc_InputVar
    Inherits ESBasePage


    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents Grid As System.Web.UI.WebControls.DataGrid
    Protected WithEvents hidRecordCount As System.Web.UI.HtmlControls.HtmlInputHidden

    Dim msInputVars As String 
    ''' <summary>
    ''' Selected rule ids, wrapped in commas so a lookup only matches whole ids.
    ''' </summary>
    Dim msSelInputs As String

    Dim thisBookData As BookData
    Dim mhBookDatas As Hashtable
    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init

        mhBookDatas = CType(Session("bookDatas"), Hashtable)

    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            If Session("conn") Is Nothing Then
                errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
                Exit Sub
            End If
            If Not IsPostBack Then
                Me.ViewState("thisBookKey") = Request.QueryString("k")
            End If
            ' Without a session table or a book key there is nothing to show, so the page cancels
            ' on the client.
            If mhBookDatas Is Nothing OrElse Me.ViewState("thisBookKey") Is Nothing Then
                doCancel("")
                Exit Sub
            End If
            thisBookData = mhBookDatas(Me.ViewState("thisBookKey"))
            msInputVars = thisBookData.InputVars
            If Request.QueryString("sSelRules") <> "" Then
                ' With sSelRules "3,12" this becomes ",3,12,", so rule id "1" tests ",1," and does
                ' not match inside "12". When it is empty, no rule matches and bindGrid cancels
                ' with S00189.
                msSelInputs = "," & Request.QueryString("sSelRules") & ","
            Else
                msSelInputs = ""
            End If
            bindGrid()
        End If
    End Sub

    Public Sub bindGrid()
        Dim xmlDoc As New xmlDocument
        Dim root As Xml.XmlElement
        Try
            xmlDoc.LoadXml(msInputVars)
            root = xmlDoc.DocumentElement
        Catch ex As Exception
            doCancel(ex.Message)
            Exit Sub
        End Try
        Dim dt As New DataTable
        Dim dc As DataColumn
        dc = New DataColumn("Id")
        dt.Columns.Add(dc)
        dc = New DataColumn("RuleName")
        dt.Columns.Add(dc)
        dc = New DataColumn("Name")
        dt.Columns.Add(dc)
        dc = New DataColumn("dataType")
        dt.Columns.Add(dc)
        dc = New DataColumn("val")
        dt.Columns.Add(dc)
        Dim sid As String
        Dim sRuleName As String
        Dim rule As Xml.XmlElement
        Dim input As Xml.XmlElement
        ' Each child of the root is a rule carrying id and rulename attributes. Each child of a
        ' rule is an input carrying name and bt attributes, and its text is the value.
        For Each rule In root.ChildNodes
            sid = rule.GetAttribute("id")
            If msSelInputs.IndexOf("," & sid & ",") >= 0 Then
                sRuleName = rule.GetAttribute("rulename")
                For Each input In rule.ChildNodes
                    Dim dr As DataRow = dt.NewRow
                    With dr
                        .Item("id") = sid
                        .Item("ruleName") = sRuleName
                        .Item("name") = input.GetAttribute("name")
                        .Item("dataType") = input.GetAttribute("bt")
                        .Item("val") = input.InnerText
                    End With
                    dt.Rows.Add(dr)
                Next
            End If
        Next
        If dt.Rows.Count = 0 Then
            doCancel(mRm.GetString("S00189"))
            Exit Sub
        End If
        ' The row count is stored in a hidden field so it posts back with the form.
        hidRecordCount.Value = dt.Rows.Count
        With Grid
            .HeaderStyle.BackColor = System.Drawing.Color.fromName(CStr(Application("thBgColor")))
            .DataSource = dt
            Try
                .DataBind()
            Catch ex As HttpException
                errWindow.errDebug(Me, ex.ErrorCode, ex.Message, True)
                .DataBind()
            End Try
        End With
    End Sub
    Public Sub doCancel(ByVal err As String)
        err = PubWeb.instead(err, 2)
        Dim s As String = ""
        ' The emitted script tests the message against an empty string, so an empty err skips the
        ' msgbox and only calls the client doCancel.
        s += "if """"<>""" & err & """ then msgbox """ & err & """" & vbCrLf
        s += "call doCancel " & vbCrLf
        errWindow.innerScript(Me, s, "vbscript", "doCancel", False, 1)
    End Sub
End Class
