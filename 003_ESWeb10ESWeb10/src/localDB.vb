' Loads record data held as XML into a per-connection in-memory SQLite database. NewDB creates the
' database and its local tables once per connection. RcXml2LocalDB then walks each "t" table node
' and routes it by table style: structure tables are updated in place, grid list tables are
' replaced in one batch, and detail tables are written three times (row header, column header,
' body). Each writer first deletes the rows for the key kk and then inserts, so reloading the same
' kk replaces its data rather than duplicating it.
Imports System.Text
Imports System.Xml
Imports System.Collections
Imports ESCore11
Imports ESCommon

Public Class localDB


    Const cstKey As String = ""
    Public Shared Function NewDB(ByRef thisconn As connInfo, Optional ByVal path As String = "") As Boolean
        If path Is Nothing Then path = ""
        ' An existing connection is left as it is, and the call returns False (the function's
        ' default value) without creating anything.
        If Not thisconn.conn Is Nothing Then Exit Function
        Try
            If path.Length > 0 Then
                '并发时存在的文件夹，只有一个删除，其它的应该还在用的，不能删除
                PubWeb.DeleteOldFileInDir(path)
            End If
            Dim mydbconn As zenvoRia.cConnection = New zenvoRia.cConnection
            ' The database lives only in memory, so its contents last only as long as the
            ' connection object stored in thisconn.conn.
            mydbconn.CreateNewDB(":memory:", Nothing, True)
            mydbconn.Execute("PRAGMA encoding = ""UTF-8""")
            thisconn.conn = mydbconn
            ' Local tables are created only when the state is assigned and names a non-empty db;
            ' otherwise the connection is stored with an empty database.
            If thisconn.m_state.assigned AndAlso Not thisconn.m_state.db Is Nothing AndAlso thisconn.m_state.db.Length > 0 Then
                Dim m_esm As ESM = New ESM
                ' Failures in creating or configuring the database are caught below and reported
                ' as False, with the exception discarded.
                m_esm.connect(thisconn.m_state, mydbconn, 1)
                m_esm.CreateLocalTabs()
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ' 将 RcXml 转换到 本地DB - 同时更新或添加到本地DB
    <CLSCompliant(False)> _
    Public Shared Sub RcXml2LocalDB(ByVal root As XmlElement, ByVal rtId As String, ByVal kk As String, ByRef conn As zenvoRia.cConnection, Optional ByVal saveLinkAndPic As Boolean = False)
        Dim ts As New ESxlTables
        ' The template tables for rtId must load before any XML can be mapped; a failure is
        ' re-raised with the collection's own error number and text.
        If Not ts.GetAll(rtId, conn, True) Then
            Err.Raise(ts.errNumber, , ts.errDescription)
        End If
        Dim n As XmlElement
        ' The data node may be passed directly as root or found as its "d" child; with neither,
        ' nothing is written, including links and pictures.
        If root.Name = "d" Then
            n = root
        Else
            n = root.SelectSingleNode("d")
        End If
        If n Is Nothing Then Exit Sub

        Dim oTNode As XmlElement
        Dim tId As Long '模板Id
        Dim t As ESxlTable
        For Each oTNode In n.ChildNodes
            If oTNode.Name = "t" Then
                If oTNode.ChildNodes.Count = 0 Then Continue For
                ' Each "t" node names its template by its "i" attribute, and the table collection
                ' is keyed as "T" plus that id. Templates missing from the collection are skipped.
                tId = CLng(oTNode.GetAttribute("i"))
                t = ts("T" & tId)
                If t Is Nothing Then Continue For
                If t.style = CESEnum_TabStyle.esTabStyle_Structure Then    '结构表
                    'rc.datanode.R[k] 到 result 集  '(In fact only 1 record here)
                    If oTNode.FirstChild.ChildNodes.Count = 0 Then Continue For
                    RcXml2LocalDB_1(conn, t, oTNode.FirstChild, kk)
                ElseIf t.style <> CESEnum_TabStyle.esTabStyle_MX Then   '网格清单表
                    '将网格清单一次写人到临时表
                    'rc.datanode.R[k] 到 result 集
                    RcXml2LocalDB_n(conn, t, oTNode, kk)
                Else        '明细表
                    '将明细表（三次）写人到临时表
                    RcXml2LocalDB_x(conn, t, oTNode, kk, 1)    'history
                    ' Detail tables fill three physical tables, suffixed _1, _2 and _0, for row
                    ' header, column header and body.
                    RcXml2LocalDB_x(conn, t, oTNode, kk, 2)    'rep
                    RcXml2LocalDB_x(conn, t, oTNode, kk)    't.MX
                End If
            End If
        Next
        If saveLinkAndPic Then
            '处理 links
            Link2LocalDB(conn, root.SelectSingleNode("links"), kk)
            '添加 pics
            Pic2LocalDB(conn, root.SelectSingleNode("pics"), kk)
        End If

    End Sub

#Region "private fucs to save xml datanode to local db."
    ' 添加 Link 到ca2
    Private Shared Sub Link2LocalDB(ByRef conn As zenvoRia.cConnection, ByRef root As XmlElement, ByVal kk As String)
        ' The old link rows for kk are deleted before the empty-input check, so a missing or empty
        ' "links" node still clears the existing links for that key.
        Dim pub As New DBPub
        Dim DBA As IDBAccessor = pub.CreateDBA_Local(conn)
        Dim r As Integer, c As Integer, strRng As String
        ' Column arrays are used from index 1, and element 0 stays unused. This matches the other
        ' writers in this class.
        Dim dbcn(1) As CESType_dbCol
        '更新时用到该列
        pub.SetDbCol(dbcn(1), kk, "kk")
        DBA.DeleteTable("case_link", dbcn, "", "", 1)

        If root Is Nothing OrElse root.ChildNodes.Count = 0 Then Return

        ReDim dbcn(12)
        '更新时用到该列
        pub.SetDbCol(dbcn(1), kk, "kk")
        Dim n As XmlElement
        Dim node As XmlElement
        For Each n In root.ChildNodes
            node = n
            pub.SetDbCol(dbcn(2), node.GetAttribute("i"), "no")
            pub.SetDbCol(dbcn(3), 1, "state", CESEnum_DataType.esdtNumber)
            pub.SetDbCol(dbcn(4), node.GetAttribute("name"), "name")
            pub.SetDbCol(dbcn(5), node.GetAttribute("type"), "type")
            pub.SetDbCol(dbcn(6), node.GetAttribute("path"), "path")
            pub.SetDbCol(dbcn(7), node.GetAttribute("fId"), "rtfId")
            pub.SetDbCol(dbcn(8), node.GetAttribute("sh"), "sh")
            strRng = node.GetAttribute("rng")
            ' The "rng" cell reference is split into numeric row and column values stored
            ' separately. For example, a single-cell range yields one r and one c.
            PubWeb.CellInterpreter(strRng, r, c)
            pub.SetDbCol(dbcn(9), r, "r")
            pub.SetDbCol(dbcn(10), c, "c")

            pub.SetDbCol(dbcn(11), node.GetAttribute("display"), "display")
            ' The "display" attribute fills both the display and fileName columns.
            pub.SetDbCol(dbcn(12), node.GetAttribute("display"), "fileName")
            node = Nothing
            DBA.InsertTable("case_link", dbcn, "", "", 1)
        Next

    End Sub

    ' 添加 Pic 到ca2
    Private Shared Sub Pic2LocalDB(ByRef conn As zenvoRia.cConnection, ByRef root As XmlElement, ByVal kk As String)

        Dim pub As New DBPub
        Dim DBA As IDBAccessor = pub.CreateDBA_Local(conn)
        Dim r As Integer, c As Integer, strRng As String
        Dim dbcn(1) As CESType_dbCol
        '更新时用到该列
        pub.SetDbCol(dbcn(1), kk, "kk")
        ' Picture rows follow the same pattern as links: delete by kk, then insert one row per
        ' child node with no display or fileName columns.
        DBA.DeleteTable("case_pic", dbcn, "", "", 1)

        If root Is Nothing OrElse root.ChildNodes.Count = 0 Then Return

        ReDim dbcn(10)
        '更新时用到该列
        pub.SetDbCol(dbcn(1), kk, "kk")
        Dim n As XmlElement
        Dim node As XmlElement
        For Each n In root.ChildNodes
            node = n
            pub.SetDbCol(dbcn(2), node.GetAttribute("i"), "no")
            pub.SetDbCol(dbcn(3), 1, "state", CESEnum_DataType.esdtNumber)
            pub.SetDbCol(dbcn(4), node.GetAttribute("name"), "name")
            pub.SetDbCol(dbcn(5), node.GetAttribute("type"), "type")
            pub.SetDbCol(dbcn(6), node.GetAttribute("path"), "path")
            pub.SetDbCol(dbcn(7), node.GetAttribute("fId"), "rtfId")
            pub.SetDbCol(dbcn(8), node.GetAttribute("sh"), "sh")
            strRng = node.GetAttribute("rng")
            PubWeb.CellInterpreter(strRng, r, c)
            pub.SetDbCol(dbcn(9), r, "r")
            pub.SetDbCol(dbcn(10), c, "c")

            node = Nothing
            DBA.InsertTable("case_pic", dbcn, "", "", 1)
        Next

    End Sub
    '   将 rows(rIndex).data 到 result(2)(1)
    Private Shared Sub RcXml2LocalDB_1(ByRef conn As zenvoRia.cConnection, ByRef t As ESxlTable, ByRef oRNode As XmlElement, ByVal kk As String)
        ' Builds one column per field child, named "F" plus the field id, typed through dbType_.
        ' It then updates the existing row whose kk matches rather than inserting one, so that row
        ' must already exist.
        If oRNode.ChildNodes.Count = 0 Then Exit Sub

        Dim pub As New DBPub
        Dim DBA As IDBAccessor = pub.CreateDBA_Local(conn)
        Dim cn As Integer = oRNode.ChildNodes.Count
        Dim cns(cn) As CESType_dbCol
        Dim f As XmlElement
        Dim fId As Long
        Dim bt As Integer
        Dim v As Object
        For c As Integer = 1 To cn
            f = oRNode.ChildNodes(c - 1)
            fId = CLng(f.GetAttribute("i"))
            bt = CInt(f.GetAttribute("bt"))
            v = f.GetAttribute("v")
            pub.SetDbCol(cns(c), v, "F" & fId, dbType_(bt), False, "=", False, False)
        Next
        Dim tableName As String = "T" & t.Id
        Dim param(1) As CESType_dbCol
        pub.SetDbCol(param(1), kk, "kk")

        '将一行数据更新到数据表 xxx
        DBA.UpdateTable(tableName, cns, param, "", "", 1)
    End Sub
    '  '将网格清单 rows 到 result集
    '   :由于一次循环完成，不做其他，不用考虑更改当前 r 的 records 属性，极大的提高速度 .
    Private Shared Sub RcXml2LocalDB_n(ByRef conn As zenvoRia.cConnection, ByRef t As ESxlTable, ByRef oTNode As XmlElement, ByVal kk As String)

        Dim pub As New DBPub
        Dim DBA As IDBAccessor = pub.CreateDBA_Local(conn)
        Dim cns() As CESType_dbCol
        Dim r(,) As Object
        Dim cn As Integer, c As Integer
        Dim lngR As Long = 0
        '网格清单表，暂时只根据 kk 删除原有数据，再插入新的
        Dim tableName As String = "T" & t.Id
        Dim param(1) As CESType_dbCol
        pub.SetDbCol(param(1), kk, "kk")
        ' The rows for kk are deleted first, so a table node with no rows leaves the table empty
        ' for that key.
        DBA.DeleteTable(tableName, param, "", "", 1)

        If oTNode.ChildNodes.Count = 0 Then Exit Sub

        Dim oRNode As XmlElement = oTNode.FirstChild
        cn = oRNode.ChildNodes.Count
        c = 2
        ' The column layout is kk, rn, then one "F"+id column per field of the first row. For
        ' example, a first row with 3 fields gives indexes 1 to 5. Every later row is assumed to
        ' list its fields in that same order.
        ReDim cns(c + cn)
        Dim f As XmlElement
        Dim x As Long = 0
        For Each f In oRNode.ChildNodes
            x += 1
            pub.SetDbCol(cns(c + x), 0, "F" + f.GetAttribute("i"), dbType_(CInt(f.GetAttribute("bt"))), False)
        Next
        pub.SetDbCol(cns(1), "", "kk")
        pub.SetDbCol(cns(2), 0, "rn")
        ' The value grid is indexed (column, record) from 1 and sized for every row node, although
        ' rows marked nu="1" are skipped and leave unused slots.
        ReDim r(c + cn, oTNode.ChildNodes.Count)
        Dim oRTempNode As XmlElement  '20130817 R改成了n 为保证行号正常，增加 R 属性
        For Each oRTempNode In oTNode.ChildNodes
            If oRTempNode.Attributes.GetNamedItem("nu") IsNot Nothing AndAlso oRTempNode.GetAttribute("nu") = "1" Then Continue For
            Dim rowIdx As Integer = CInt(oRTempNode.GetAttribute("n"))
            lngR = lngR + 1
            r(1, lngR) = kk
            ' rn stores the row's own "n" attribute, not its position, so skipped rows leave gaps
            ' in rn.
            r(2, lngR) = rowIdx
            x = 0
            rowIdx = CInt(oRTempNode.GetAttribute("n"))
            For Each f In oRTempNode.ChildNodes
                x += 1
                r(c + x, lngR) = f.GetAttribute("v")
            Next
        Next
        If lngR = 0 Then Exit Sub

        DBA.BatchInsert(tableName, cns, r, "", "", lngR, False)
    End Sub

    Private Shared Sub RcXml2LocalDB_x(ByRef conn As zenvoRia.cConnection, ByRef t As ESxlTable, ByRef oTNode As XmlElement, ByVal kk As String, Optional ByVal headmark As Integer = 0)
        'oTNode 明细表模板节点
        '   headmark 头标记：0 主体明细表区域 1-行头 2-列头

        Dim pub As New DBPub
        Dim DBA As IDBAccessor = pub.CreateDBA_Local(conn)
        Dim cns() As CESType_dbCol
        Dim r(,) As Object
        Dim cn As Integer, c As Long
        Dim tableName As String = "T" & t.Id
        tableName = tableName + "_" + headmark.ToString
        Dim param(1) As CESType_dbCol
        pub.SetDbCol(param(1), kk, "kk")
        ' Detail rows for kk are cleared in the table matching this headmark before any rows are
        ' rebuilt.
        DBA.DeleteTable(tableName, param, "", "", 1)

        If oTNode.ChildNodes.Count = 0 Then Exit Sub

        Dim nHash As New Hashtable
        Dim f As XmlElement
        Dim fld As ESxlField
        Dim f_id As Long
        Dim f_bt As CESEnum_BaseType

        ' nHash collects the ids of fields whose HeadMark equals the requested one. f_id and f_bt
        ' end up holding the last HeadMark-0 field, which alone supplies body values.
        For Each fld In t.Fields
            If fld.HeadMark = 0 Then
                f_id = fld.Id        '列ID
                f_bt = fld.BaseType       '基础类型
            End If
            If fld.HeadMark = headmark Then nHash.Add(fld.Id.ToString, 0)
        Next
        '首先确定有多少记录  n = MxRows.count

        Dim rs As XmlElement = oTNode.FirstChild
        ' Header passes use the leading columns kk and rn. The body pass adds cn as a third
        ' leading column.
        cn = CInt(IIf(headmark <> 0, 2, 3))    '额外不需要的列
        Dim cn2 As Integer = 0
        For Each f In rs.ChildNodes
            If nHash.ContainsKey(f.GetAttribute("i").ToString) Then cn2 += 1
        Next


        ReDim cns(cn + cn2)
        Dim x As Long = 0
        For Each f In rs.ChildNodes
            If nHash.ContainsKey(f.GetAttribute("i").ToString) Then
                x += 1
                pub.SetDbCol(cns(cn + x), 0, "F" + f.GetAttribute("i"), dbType_(CInt(f.GetAttribute("bt"))), False)
            End If
        Next
        pub.SetDbCol(cns(1), "", "kk")
        pub.SetDbCol(cns(2), 0, "rn")
        If headmark = 0 Then pub.SetDbCol(cns(3), 0, "cn")

        ReDim r(cn + cn2, oTNode.ChildNodes.Count)
        Dim tx As Long = 1
        Dim SearchItem As XmlNodeList = Nothing
        Dim x0, y0 As Long
        Dim rn As Long
        ' The first row's x and y (default 1) are the origin that row and column numbers are made
        ' relative to.
        x0 = IIf(rs.HasAttribute("x"), rs.GetAttribute("x"), 1)
        y0 = IIf(rs.HasAttribute("y"), rs.GetAttribute("y"), 1)
        If headmark = 1 Then        '只有头头标题才要有RowTitle 
            ' The row-header pass takes rows on the origin's y line and numbers them by x offset.
            ' For example, x0=3 and a row with x=5 gives rn=3. The column-header pass does the
            ' reverse using the y offset.
            SearchItem = oTNode.SelectNodes("r[@y=" & y0 & " and @nu=0]")
        ElseIf headmark = 2 Then
            SearchItem = oTNode.SelectNodes("r[@x=" & x0 & " and @nu=0]")
        ElseIf headmark = 0 Then    '仅明细区域需要根据列标题来取列信息
            ' The body pass selects every field with the body field id across all rows; each match
            ' becomes one record located by its parent row's x and y.
            SearchItem = oTNode.SelectNodes("r/f[@i=" & f_id & "]")
        End If

        For Each rs In SearchItem
            Dim IsNull As Boolean = True    '空标识，默认记录为空
            '  将rs 到 当前记录, k1 = rs.attr('r').v; k2 = rs.attr('c').v
            r(1, tx) = kk
            If headmark = 1 Then
                rn = IIf(rs.HasAttribute("x"), rs.GetAttribute("x"), 1) - x0 + 1
            ElseIf headmark = 2 Then
                rn = IIf(rs.HasAttribute("y"), rs.GetAttribute("y"), 1) - y0 + 1
            Else
                ' For body cells, rn comes from the parent row's x offset and cn from its y
                ' offset.
                rn = IIf(CType(rs.ParentNode, XmlElement).HasAttribute("x"), CType(rs.ParentNode, XmlElement).GetAttribute("x"), 1) - x0 + 1
                c = IIf(CType(rs.ParentNode, XmlElement).HasAttribute("y"), CType(rs.ParentNode, XmlElement).GetAttribute("y"), 1) - y0 + 1
            End If
            r(2, tx) = rn
            If headmark = 0 Then
                ' Under a column-header pass, c is reused below as the running column counter, so
                ' it is written into r only for the body pass.
                r(3, tx) = c
            End If
            If headmark = 0 Then
                Dim JUNK As Object = rs.GetAttribute("v")
                xl_getV(JUNK, f_bt, IsNull)
                '更新 列名 为 F|15 
                r(4, tx) = JUNK
            Else
                c = 0
                For Each f In rs.ChildNodes
                    If nHash.ContainsKey(f.GetAttribute("i").ToString) Then
                        c += 1
                        Dim JUNK As Object = f.GetAttribute("v")
                        ' IsNull starts True per record and is only ever cleared, so one non-empty
                        ' field marks the whole record as present.
                        xl_getV(JUNK, CInt(f.GetAttribute("bt")), IsNull)
                        '更新 列名 为 F|15 
                        r(2 + c, tx) = JUNK
                    End If
                Next
            End If
            ' tx advances only for non-empty records, so an empty record's slot is overwritten by
            ' the next one. The final decrement turns tx into the count of kept records.
            If Not IsNull Then tx += 1
        Next
        tx -= 1
        If tx = 0 Then Exit Sub
        DBA.BatchInsert(tableName, cns, r, "", "", tx, False)   '由于插入前先 delete了，不检查唯一索引
    End Sub
    ' 取V
    Private Shared Sub xl_getV(ByRef v As Object, ByVal bt As CESEnum_BaseType, ByRef bIsNull As Boolean)
        ' Error values and a tab are normalised to an empty string before the emptiness test.
        If IsError(v) Then v = ""
        If v = Chr(9) Then v = ""
        If v = Chr(-24159) Then v = ""
        If bIsNull Then
            ' Integer fields count as present only when numeric and non-zero; every other type
            ' counts as present when its text is non-empty.
            If bt = CESEnum_BaseType.xlbtIntger Then
                If IsNumeric(v) Then
                    If v <> 0 Then
                        bIsNull = False
                    End If
                End If
            Else
                If Len(v) > 0 Then
                    bIsNull = False
                End If
            End If
        End If
    End Sub
    ' bt 映射到 esdt 
    Private Shared Function dbType_(ByVal bt As CESEnum_BaseType) As CESEnum_DataType

        ' Integer base types map to the logic data type, and date maps to date. Currency, bytes,
        ' link, picture and any other type are stored as text.
        If bt = CESEnum_BaseType.xlbtIntger Then
            dbType_ = CESEnum_DataType.esdtLogic
        ElseIf bt = CESEnum_BaseType.xlbtDate Then
            dbType_ = CESEnum_DataType.esdtDate
        ElseIf bt = CESEnum_BaseType.xlbtCurrency Then
            dbType_ = CESEnum_DataType.esdtText
        ElseIf bt = CESEnum_BaseType.xlbtBytes Then
            dbType_ = CESEnum_DataType.esdtText
        ElseIf bt = CESEnum_BaseType.xlbtLink Then
            dbType_ = CESEnum_DataType.esdtText
        ElseIf bt = CESEnum_BaseType.xlbtPic Then
            dbType_ = CESEnum_DataType.esdtText
        Else
            dbType_ = CESEnum_DataType.esdtText
        End If
    End Function
#End Region
End Class
