' Stand-in for ESWCom10, the web components' grid-style and outer-link library. What these
' classes load and store lives on the server database (GridStyle.vb, OuterLinks.vb,
' OuterLinkAdmin.vb).
Imports ESCommon

' The grid style of a user: header (Tit…) and body (CIn…) colours, fonts and flags.
' ReturnValue, Save, ToResume: GridStyle.vb.
Partial Public Class DataGridStyle
    Protected m_state As CESType_ConnState
    Public Property errNumber As Integer
    Public Property errDesc As String = ""

    Public Property Titbackcolor As String = ""
    Public Property TitFontcolor As String = ""
    Public Property TitFontname As String = ""
    Public Property TitFontsize As Integer
    Public Property TitHeight As Integer
    Public Property TitBold As Integer
    ' The style page's name for TitBold (and TFstrikeout for TitStrikeout): one value.
    Public Property TFbold As Integer
        Get
            Return TitBold
        End Get
        Set(ByVal value As Integer)
            TitBold = value
        End Set
    End Property
    Public Property TitItalic As Integer
    Public Property TitOverline As Integer
    Public Property TitUnderline As Integer
    Public Property TitStrikeout As Integer
    Public Property TFstrikeout As Integer
        Get
            Return TitStrikeout
        End Get
        Set(ByVal value As Integer)
            TitStrikeout = value
        End Set
    End Property
    Public Property TitClrj As Integer
    Public Property CInBackcolor As String = ""
    Public Property CInFontcolor As String = ""
    Public Property CInFontname As String = ""
    Public Property CInFontsize As Integer
    Public Property CInHeight As Integer
    Public Property CInBold As Integer
    Public Property CInItalic As Integer
    Public Property CInOverline As Integer
    Public Property CInUnderline As Integer
    Public Property CInStrikeout As Integer
    Public Property CInClrj As Integer
    Public Property CInWidthFlag As Integer
    Public Property CInStyleFlag As Integer
    Public Property CInRowNum As Integer
    Public Property CInSelect As String = ""
    Public Property CInOver As String = ""
    Public Property CInTurnOne As String = ""
    Public Property CInTurnTwo As String = ""

    Public Sub conn(ByVal state As CESType_ConnState)
        m_state = state
    End Sub
End Class

Public Class DataGridStyleClass
    Inherits DataGridStyle
End Class

' One role's access to an outer link, with the departments it is limited to.
Public Structure CESType_OuterLinkAci
    Public roleId As Integer
    Public roleName As String
    Public deptIds As String
    Public deptNames As String
End Structure

' The access list of an outer link (items from 1).
Public Class ESOuterLinkAcl
    Private ReadOnly m_items As New List(Of CESType_OuterLinkAci)

    Public Sub Add(ByVal aci As CESType_OuterLinkAci)
        m_items.Add(aci)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return m_items.Count
        End Get
    End Property

    Public Function Item(ByVal index As Integer) As CESType_OuterLinkAci
        Return m_items(index - 1)
    End Function
End Class

Public Class ESOuterLinkAclClass
    Inherits ESOuterLinkAcl
End Class

' A link to an outside web address shown in the site's menu. GetOne, Add, Update: OuterLinkAdmin.vb.
Partial Public Class ESOuterLink
    Protected m_state As CESType_ConnState
    Public Property errNumber As Integer
    Public Property errDescription As String = ""
    Public Property name As String = ""
    Public Property url As String = ""
    Public Property Desc As String = ""
    Public Property ClassId As Integer
    Public Property ClassName As String = ""
    Public Property ClassFullName As String = ""
    Public Property ifShow As Boolean
    Public Property ifOpen As Boolean
    Public Property CreUid As Integer
    Public Property CreUName As String = ""
    Public Property CreTime As Date
    Public Property Paras As String = ""
    Public Property Acl As ESOuterLinkAcl = New ESOuterLinkAcl

    Public Sub conn(ByVal state As CESType_ConnState)
        m_state = state
    End Sub
End Class

Public Class ESOuterLinkClass
    Inherits ESOuterLink
End Class

' All outer links (items from 1).
' GetAll: OuterLinks.vb.
Partial Public Class ESOuterLinks
    Protected m_state As CESType_ConnState
    Protected ReadOnly m_items As New List(Of ESOuterLink)
    Public Property errNumber As Integer
    Public Property errDescription As String = ""

    Public Sub conn(ByVal state As CESType_ConnState)
        m_state = state
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return m_items.Count
        End Get
    End Property

    Public Function Item(ByVal index As Integer) As ESOuterLink
        Return m_items(index - 1)
    End Function
End Class
