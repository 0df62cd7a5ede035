' Wraps template XML elements for a table and a field so callers can read them through properties.
' A Table reads its category from attribute "s" (1 to 4, as in its constants). A Field is found by
' its "i" attribute under ts/t, or is given directly. Its table id comes from the parent element's
' "i", and it builds "sheet:row:col" strings, where the sheet is the parent's "sh" minus 1.
Imports System.Xml

Namespace ES
Public Class Table
    Private moTableNode As XmlElement
    Public Shared MAIN_TABLE As Short = 1
    Public Shared ROW_DEATIL_TABLE As Short = 2
    Public Shared COL_DEATIL_TABLE As Short = 3
    Public Shared CROSS_TABLE As Short = 4

    Public Sub New(ByVal tableNode As XmlElement)
        moTableNode = tableNode
    End Sub

    Public ReadOnly Property tableCategory() As Short
        Get
            ' GetAttribute gives an empty string when "s" is absent, and CShort of that throws, so
            ' every table element needs a numeric "s".
            Return CShort(moTableNode.GetAttribute("s"))
        End Get
    End Property
End Class

Public Class Field
    Private moTableNode As XmlElement
    Private moFieldNode As XmlElement
    Private moTable As Table
    Private msFieldId As String
    Private mlTId As Integer
    Public Shared PLAIN_FIELD As Short = 0
    Public Shared CROSS_TABLE_ROW As Short = 1
    Public Shared CROSS_TABLE_COLUMN As Short = 2

    Public Sub New(ByVal templateRoot As XmlElement, ByVal fieldId As String)
        msFieldId = fieldId
        ' If no f element has this id, SelectSingleNode returns Nothing and the ParentNode access
        ' on the next line throws.
        moFieldNode = CType(templateRoot.SelectSingleNode("ts/t/f[@i='" & fieldId & "']"), XmlElement)
        moTableNode = CType(moFieldNode.ParentNode, XmlElement)
        mlTId = CInt(moTableNode.GetAttribute("i"))
    End Sub

    Public Sub New(ByVal fieldNode As XmlElement)
        moTableNode = CType(fieldNode.ParentNode, XmlElement)
        msFieldId = fieldNode.GetAttribute("i")
        moFieldNode = fieldNode
        mlTId = CInt(moTableNode.GetAttribute("i"))
    End Sub

    Private Function isNull(ByVal o As String) As Boolean
        ' GetAttribute returns an empty string for a missing attribute, so the tree and tpara
        ' properties turn both missing and empty values into Nothing.
        Return o Is Nothing Or o.Length = 0
    End Function

    Public ReadOnly Property tabId() As Integer
        Get
            Return mlTId
        End Get
    End Property

    Public ReadOnly Property parentTable() As Table
        Get
            ' The Table wrapper is built on first use and then reused.
            If moTable Is Nothing Then moTable = New Table(moTableNode)
            Return moTable
        End Get
    End Property

    Public ReadOnly Property tree() As String
        Get
            If isNull(moFieldNode.GetAttribute("tree")) Then
                Return Nothing
            Else
                Return moFieldNode.GetAttribute("tree")
            End If
        End Get
    End Property

    Public ReadOnly Property tpara() As String
        Get
            If isNull(moFieldNode.GetAttribute("tpara")) Then
                Return Nothing
            Else
                Return moFieldNode.GetAttribute("tpara")
            End If
        End Get
    End Property

    Public ReadOnly Property coordinates() As String
        Get
            ' For example, sh="2", r1="5", c1="3" gives "1:5:3".
            Return CStr(CDbl(CType(moFieldNode.ParentNode, XmlElement).GetAttribute("sh")) - 1) & ":" & moFieldNode.GetAttribute("r1") & ":" & moFieldNode.GetAttribute("c1")
        End Get
    End Property

    Public ReadOnly Property coordinatesEx(Optional ByVal tId As Integer = 0) As String
        Get
            ' And/Or here evaluate both sides. A field takes the first branch that matches, so a
            ' plain field in a row-detail table (category 2) goes to the row branch.
            If fieldCategory = PLAIN_FIELD And parentTable.tableCategory = Table.MAIN_TABLE Then
                Return coordinates
            ElseIf fieldCategory = CROSS_TABLE_ROW Or parentTable.tableCategory = Table.ROW_DEATIL_TABLE Then
                ' With no tId, or the field's own table, the row becomes "n": sh=1, c1=4 gives
                ' "0:n:4". From another table the row span is used instead: r1=3, r2=7 gives
                ' "0:3-7:4".
                If tId = 0 OrElse mlTId = tId Then
                    Return CStr(CDbl(CType(moFieldNode.ParentNode, XmlElement).GetAttribute("sh")) - 1) & ":n:" & moFieldNode.GetAttribute("c1")
                Else
                    Return CStr(CDbl(CType(moFieldNode.ParentNode, XmlElement).GetAttribute("sh")) - 1) & ":" & moFieldNode.GetAttribute("r1") & "-" & moFieldNode.GetAttribute("r2") & ":" & moFieldNode.GetAttribute("c1")
                End If
            ElseIf fieldCategory = CROSS_TABLE_COLUMN Or parentTable.tableCategory = Table.COL_DEATIL_TABLE Then
                ' This mirrors the row case with the column as "n": sh=1, r1=2 gives "0:2:n", and
                ' from another table c1=4, c2=6 gives "0:2:4-6".
                If tId = 0 OrElse mlTId = tId Then
                    Return CStr(CDbl(CType(moFieldNode.ParentNode, XmlElement).GetAttribute("sh")) - 1) & ":" & moFieldNode.GetAttribute("r1") & ":n"
                Else
                    Return CStr(CDbl(CType(moFieldNode.ParentNode, XmlElement).GetAttribute("sh")) - 1) & ":" & moFieldNode.GetAttribute("r1") & ":" & moFieldNode.GetAttribute("c1") & "-" & moFieldNode.GetAttribute("c2")
                End If
            Else
                ' This covers, for example, a plain field in a cross table (category 4), which
                ' gets the fixed single-cell form.
                Return coordinates
            End If
        End Get
    End Property

    Public ReadOnly Property fieldId() As String
        Get
            Return msFieldId
        End Get
    End Property

    Public ReadOnly Property fieldCategory() As Short
        Get
            ' The "hm" attribute holds 0, 1 or 2, matching PLAIN_FIELD, CROSS_TABLE_ROW and
            ' CROSS_TABLE_COLUMN.
            Return CShort(moFieldNode.GetAttribute("hm"))
        End Get
    End Property
End Class
End Namespace
