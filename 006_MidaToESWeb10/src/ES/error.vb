' Wraps template XML elements for tables and fields: Table reports a table element's category from
' its "s" attribute, and Field finds a field element under ts/t by its "i" id, or takes one
' directly. Field reads its table id, "tree" and "tpara" attributes and a category from "hm", and
' builds coordinate strings of the form sheet:row:column with a zero-based sheet number. The
' parent Table is created only when first needed. coordinatesEx combines the field and table
' categories to choose between a single cell, a placeholder "n" for a repeating row or column, and
' a row or column span.
Imports ESCommon.CESEnum_ErrClass
Namespace ES
    Public Class Table
        Dim moTableNode As Xml.XmlElement
        ''' <summary>
        ''' Codes compared against the "s" attribute that tableCategory reads.
        ''' </summary>
        Public Shared MAIN_TABLE As Short = 1
        Public Shared ROW_DEATIL_TABLE As Short = 2
        Public Shared COL_DEATIL_TABLE As Short = 3
        Public Shared CROSS_TABLE As Short = 4

        Public Sub New(ByVal tableNode As Xml.XmlElement)
            moTableNode = tableNode
        End Sub
        Public ReadOnly Property tableCategory() As Short
            Get
                Dim sh As Short
                ' The attribute string is converted implicitly to Short, so a missing or
                ' non-numeric "s" raises a cast error.
                sh = moTableNode.GetAttribute("s")
                Return sh
            End Get
        End Property

    End Class
    Public Class Field
        Dim moTableNode As Xml.XmlElement
        Dim moFieldNode As Xml.XmlElement
        Dim moTable As Table
        Dim msFieldId As String
        Dim mlTId As Integer
        Public Shared PLAIN_FIELD As Short = 0 '常规字段
        Public Shared CROSS_TABLE_ROW As Short = 1 '交叉表行字段
        Public Shared CROSS_TABLE_COLUMN As Short = 2 '交叉表列字段

        ''' <summary>
        ''' The field id must exist in the template; if the XPath finds no node, moFieldNode is
        ''' Nothing and the next line throws.
        ''' </summary>
        Public Sub New(ByVal templateRoot As Xml.XmlElement, ByVal fieldId As String)
            msFieldId = fieldId
            moFieldNode = templateRoot.SelectSingleNode("ts/t/f[@i='" & fieldId & "']")
            moTableNode = moFieldNode.ParentNode
            mlTId = CInt(moTableNode.GetAttribute("i"))
        End Sub
        Public Sub New(ByVal fieldNode As Xml.XmlElement)
            moTableNode = fieldNode.ParentNode
            msFieldId = fieldNode.GetAttribute("i")
            moFieldNode = fieldNode
            mlTId = CInt(moTableNode.GetAttribute("i"))
        End Sub
        Private Function isNull(ByVal o As String) As Boolean
            ' Callers pass GetAttribute results, which are an empty string when the attribute is
            ' absent, so a missing "tree" or "tpara" makes those properties return Nothing.
            Return o Is Nothing Or o.Length = 0
        End Function
        Public ReadOnly Property tabId() As Integer
            Get
                Return mlTId
            End Get
        End Property
        ''' <summary>
        ''' The Table wrapper is created once on first use and reused by later calls.
        ''' </summary>
        Public ReadOnly Property parentTable() As Table
            Get
                If moTable Is Nothing Then
                    moTable = New Table(moTableNode)
                End If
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
        ''' <summary>
        ''' Subtracts one from the table's "sh" attribute, so the sheet number is zero-based; e.g.
        ''' sh=2, r1=5, c1=3 gives "1:5:3".
        ''' </summary>
        Public ReadOnly Property coordinates() As String
            Get
                Return ((CType(moFieldNode.ParentNode, Xml.XmlElement).GetAttribute("sh") - 1) & ":" & _
                        moFieldNode.GetAttribute("r1") & ":" & moFieldNode.GetAttribute("c1"))
            End Get
        End Property
        ''' <summary>
        ''' With tId 0 or the field's own table, a row-type field gives "sheet:n:c1" and a
        ''' column-type field "sheet:r1:n"; for another table the span is written out, e.g. sh=1,
        ''' r1=3, r2=7, c1=4 gives "0:3-7:4" for a row-type field.
        ''' </summary>
        Public ReadOnly Property coordinatesEx(Optional ByVal tId As Integer = 0) As String
            Get
                Dim sCoordinates As String
                ' A plain field outside a main table falls through to the checks below, so a plain
                ' field in a row-detail table gets the row form because of the Or there.
                If (fieldCategory = PLAIN_FIELD And parentTable.tableCategory = Table.MAIN_TABLE) Then
                    sCoordinates = coordinates
                Else
                    If (fieldCategory = CROSS_TABLE_ROW Or parentTable.tableCategory = Table.ROW_DEATIL_TABLE) Then
                        ' 行交叉或行明细表
                        If tId = 0 OrElse mlTId = tId Then
                            ' 获取第一行字段
                            sCoordinates = _
                            ((CType(moFieldNode.ParentNode, Xml.XmlElement).GetAttribute("sh") - 1) & _
                            ":n:" & _
                            moFieldNode.GetAttribute("c1"))
                        Else
                            sCoordinates = _
                            ((CType(moFieldNode.ParentNode, Xml.XmlElement).GetAttribute("sh") - 1) & _
                            ":" & _
                            moFieldNode.GetAttribute("r1") & "-" & moFieldNode.GetAttribute("r2") & ":" & _
                            moFieldNode.GetAttribute("c1"))
                        End If
                    Else
                        If (fieldCategory = CROSS_TABLE_COLUMN Or parentTable.tableCategory = Table.COL_DEATIL_TABLE) Then
                            ' 列交叉或列明细表
                            If tId = 0 OrElse mlTId = tId Then
                                ' 获取第一列字段
                                sCoordinates = ((CType(moFieldNode.ParentNode, Xml.XmlElement).GetAttribute("sh") - 1) & ":" & moFieldNode.GetAttribute("r1") & ":n")
                            Else
                                sCoordinates = _
                                ((CType(moFieldNode.ParentNode, Xml.XmlElement).GetAttribute("sh") - 1) & ":" & _
                                moFieldNode.GetAttribute("r1") & ":" & moFieldNode.GetAttribute("c1") & "-" & moFieldNode.GetAttribute("c2"))
                            End If
                        Else
                            sCoordinates = coordinates
                        End If
                    End If
                End If
                Return sCoordinates
            End Get
        End Property
        Public ReadOnly Property fieldId() As String
            Get
                Return msFieldId
            End Get
        End Property
        ''' <summary>
        ''' Reads "hm" with an implicit Short conversion, so a missing or non-numeric attribute
        ''' raises a cast error.
        ''' </summary>
        Public ReadOnly Property fieldCategory() As Short
            Get
                Dim sht As Short
                sht = moFieldNode.GetAttribute("hm")
                Return sht
            End Get
        End Property
    End Class


End Namespace
