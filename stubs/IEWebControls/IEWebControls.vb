' Stand-in for the Internet-Explorer web controls (Microsoft.Web.UI.WebControls TreeView/TreeNode):
' a plain server control that renders its nodes as nested lists, keeps them in view state and
' posts back the index ("0", "0.2" …) of the node last clicked as SelectedNodeIndex.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TreeView
    Inherits WebControl
    Implements IPostBackDataHandler

    Private m_nodes As New TreeNodeCollection
    Public Property SystemImagesPath As String = ""
    Public Property Target As String = ""
    Public Property ImageUrl As String = ""
    Public Property ExpandedImageUrl As String = ""

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Public ReadOnly Property Nodes() As TreeNodeCollection
        Get
            Return m_nodes
        End Get
    End Property

    Public Property SelectedNodeIndex() As String
        Get
            Return If(CStr(ViewState("sel")), "")
        End Get
        Set(ByVal value As String)
            ViewState("sel") = value
        End Set
    End Property

    Protected Overrides Function SaveViewState() As Object
        Return New Pair(MyBase.SaveViewState(), m_nodes)
    End Function

    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        Dim p = CType(savedState, Pair)
        MyBase.LoadViewState(p.First)
        m_nodes = CType(p.Second, TreeNodeCollection)
    End Sub

    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        SelectedNodeIndex = postCollection(postDataKey)
        Return False
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub

    Protected Overrides Sub RenderContents(ByVal w As HtmlTextWriter)
        w.Write("<input type=""hidden"" id=""{0}_sel"" name=""{1}"" value=""{2}"" />", ClientID, UniqueID, HttpUtility.HtmlAttributeEncode(SelectedNodeIndex))
        RenderNodes(w, m_nodes, "", True)
    End Sub

    ' A node's image toggles its children; its text marks it selected and follows NavigateUrl.
    Private Sub RenderNodes(ByVal w As HtmlTextWriter, ByVal nodes As TreeNodeCollection, ByVal prefix As String, ByVal shown As Boolean)
        If nodes.Count = 0 Then Exit Sub
        w.Write("<ul{0}>", If(shown, "", " style=""display:none"""))
        For i = 0 To nodes.Count - 1
            Dim n = nodes(i), idx = prefix & i
            w.Write("<li class=""{0}"">", HttpUtility.HtmlAttributeEncode(n.Type))
            If n.CheckBox Then w.Write("<input type=""checkbox"" value=""{0}""{1} />", idx, If(n.Checked, " checked=""checked""", ""))
            Dim img = If(n.Expanded, If(n.ExpandedImageUrl, ExpandedImageUrl), If(n.ImageUrl, ImageUrl))
            If Not String.IsNullOrEmpty(img) Then w.Write("<img src=""{0}"" alt="""" onclick=""var u=this.parentNode.getElementsByTagName('ul')[0];if(u)u.style.display=u.style.display?'':'none';"" />", HttpUtility.HtmlAttributeEncode(img))
            w.Write("<a{0} href=""{1}"" target=""{2}"" onclick=""document.getElementById('{3}_sel').value='{4}';"">{5}</a>",
                If(String.IsNullOrEmpty(n.ID), "", " id=""" & HttpUtility.HtmlAttributeEncode(n.ID) & """"), HttpUtility.HtmlAttributeEncode(If(n.NavigateUrl, "#")),
                HttpUtility.HtmlAttributeEncode(If(n.Target, Target)), ClientID, idx, n.Text)
            RenderNodes(w, n.Nodes, idx & ".", n.Expanded)
            w.Write("</li>")
        Next
        w.Write("</ul>")
    End Sub
End Class

<Serializable()> Public Class TreeNodeCollection
    Inherits List(Of TreeNode)

    Public Sub AddAt(ByVal index As Integer, ByVal node As TreeNode)
        Insert(index, node)
    End Sub
End Class

<Serializable()> Public Class BaseChildNode
    Public Property ID As String
End Class

<Serializable()> Public Class TreeNode
    Inherits BaseChildNode

    Public Property Text As String = ""
    Public Property Type As String = ""
    Public Property NavigateUrl As String
    Public Property Target As String
    Public Property ImageUrl As String
    Public Property ExpandedImageUrl As String
    Public Property Expanded As Boolean
    Public Property CheckBox As Boolean
    Public Property Checked As Boolean
    Public ReadOnly Property Nodes As New TreeNodeCollection
End Class
