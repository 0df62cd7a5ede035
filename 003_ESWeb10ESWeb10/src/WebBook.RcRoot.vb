Imports System.Xml
Imports ESCommon

Partial Public Class WebBook
    ''' <summary>
    ''' A new case keeps the NoClear fields of the previous case lastKK: a one-row table copies
    ''' their values into the new row, a list table copies its rows with those columns (then
    ''' bNoClearDetail is set). The fields are added to sChangedFlds as "T&lt;table id&gt;:F&lt;id&gt;,…",
    ''' parted by ";", as BaseBook.showDataOnFlds reads them.
    ''' </summary>
    Private Sub noClear(ByVal lastKK As String, ByVal kk As String, ByRef bNoClearDetail As Boolean, ByRef sChangedFlds As String)
        Dim i As Integer, j As Integer, t As ESCore11.ESxlTable, flds As String, tab As String
        Dim pa(1) As CESType_dbCol, pn(1) As CESType_dbCol, pa2(2) As CESType_dbCol, cols() As CESType_dbCol, rs As IRecordset, fs() As String
        DBPub.SetDbCol(pa(1), lastKK, "kk")
        DBPub.SetDbCol(pn(1), kk, "kk")
        pa2(1) = pn(1) : pa2(2) = pa(1)
        For i = 1 To m_oESTabs.Count
            t = m_oESTabs.Item(i)
            flds = ""
            For j = 1 To t.Fields.Count
                If t.Fields.Item(j).NoClear Then f_appItemToList("F" & t.Fields.Item(j).Id, flds, ",")
            Next
            If flds = "" OrElse t.style = ESCore11.CESEnum_TabStyle.esTabStyle_MX Then Continue For
            f_appItemToList("T" & t.Id & ":" & flds, sChangedFlds, ";")
            tab = "T" & t.Id
            If t.style = ESCore11.CESEnum_TabStyle.esTabStyle_Structure Then
                rs = m_oDba.SelectTable(tab, flds, pa, "")
                If rs.EOF Then Continue For
                fs = Split(flds, ",")
                ReDim cols(fs.Length)
                For j = 1 To fs.Length
                    DBPub.SetDbCol(cols(j), rs.Fields(j - 1), fs(j - 1))
                Next
                m_oDba.UpdateTable(tab, cols, pn, "", "", 1)
            Else
                m_oDba.ExecSql("insert into " & tab & "(kk,rn," & flds & ") select ?,rn," & flds & " from " & tab & " where kk=?", pa2, Nothing, False, 1)
                bNoClearDetail = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Values passed over from a link (openLink's TransPara: field id to its list of values) go
    ''' into the new case: a one-row table takes the first value, a list table value n in row n.
    ''' The fields go into sChangedFlds as "T&lt;table id&gt;:F&lt;id&gt;", parted by ";", as
    ''' BaseBook.showDataOnFlds reads them.
    ''' </summary>
    Private Sub TransData(ByVal TransPara As Hashtable, ByRef sChangedFlds As String, ByVal kk As String)
        Dim k As Object, i As Integer, j As Integer, n As Integer, t As ESCore11.ESxlTable, tab As String, f As String
        Dim vs As ArrayList, one As Boolean, pa() As CESType_dbCol, ins(4) As CESType_dbCol
        For Each k In TransPara.Keys
            f = "F" & CStr(k).Replace("F", "")
            vs = TransPara(k)
            For i = 1 To m_oESTabs.Count
                t = m_oESTabs.Item(i)
                one = (t.style = ESCore11.CESEnum_TabStyle.esTabStyle_Structure)
                For j = 1 To t.Fields.Count
                    If "F" & t.Fields.Item(j).Id <> f Then Continue For
                    tab = "T" & t.Id
                    f_appItemToList(tab & ":" & f, sChangedFlds, ";")
                    For n = 1 To IIf(one, Math.Min(1, vs.Count), vs.Count)
                        ReDim pa(IIf(one, 2, 3))
                        DBPub.SetDbCol(pa(1), vs(n - 1), f)
                        DBPub.SetDbCol(pa(2), kk, "kk")
                        If Not one Then
                            DBPub.SetDbCol(pa(3), n, "rn")
                            ins(1) = pa(2) : ins(2) = pa(3) : ins(3) = pa(2) : ins(4) = pa(3)
                            m_oDba.ExecSql("insert into " & tab & "(kk,rn) select ?,? where not exists(select 1 from " & tab & " where kk=? and rn=?)", ins, Nothing, False, 1)
                        End If
                        m_oDba.ExecSql("update " & tab & " set " & f & "=? where kk=?" & IIf(one, "", " and rn=?"), pa, Nothing, False, 1)
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Gives every tree field whose standard list has a filter spec its tpara: the ids of the
    ''' fields the filter takes as parameters.
    ''' </summary>
    Private Sub GetTreeParas(ByVal CoNode As XmlElement, ByVal rtId As String)
        Dim el As XmlElement, fld As ESCore11.ESxlField
        For Each el In CoNode.SelectNodes("t/f[@tree!='']")
            fld = m_oESTabs.Item(CType(el.ParentNode, XmlElement).GetAttribute("n")).Fields.Item(el.GetAttribute("n"))
            If Not String.IsNullOrEmpty(fld.stdFilterSpec) Then SetFNodeTPara(fld.stdFilterSpec, el)
        Next
    End Sub

    ''' <summary>
    ''' The case's drop-down lists as &lt;ops sn="name"&gt;&lt;v&gt;item&lt;/v&gt;...&lt;/ops&gt;,
    ''' the form inc.mainfunc.getOpsHash reads back.
    ''' </summary>
    Private Sub MakeRcRoot_ops(ByVal dNode As XmlElement, ByVal kk As String)
        Dim ops As Hashtable = localDB.getOpsHash(thisConn.conn, kk), sn As Object, v As Object
        For Each sn In ops.Keys
            Dim opsNode As XmlElement = NewNode(dNode, "ops", "sn", sn)
            For Each v In ops(sn)
                NewNode(opsNode, "v").InnerText = v
            Next
        Next
    End Sub

    ''' <summary>
    ''' The case's links and pictures (case_link, case_pic) with the attributes
    ''' localDB.RcXml2LocalDB reads back.
    ''' </summary>
    Private Sub MakeRcRoot_links(ByVal RcRoot As XmlElement, ByVal kk As String)
        MakeRcRoot_files(RcRoot, kk, "case_link", "links")
    End Sub

    Private Sub MakeRcRoot_pics(ByVal RcRoot As XmlElement, ByVal kk As String)
        MakeRcRoot_files(RcRoot, kk, "case_pic", "pics")
    End Sub

    Private Sub MakeRcRoot_files(ByVal RcRoot As XmlElement, ByVal kk As String, ByVal tbl As String, ByVal tag As String)
        Dim pa(1) As CESType_dbCol, rs As IRecordset, node As XmlElement = NewNode(RcRoot, tag)
        DBPub.SetDbCol(pa(1), kk, "kk")
        rs = m_oDba.SelectTable(tbl, "*", pa, "")
        While Not rs.EOF
            NewNode(node, tag.TrimEnd("s"c), "i", rs.Fields("no"), "name", rs.Fields("name"), "type", rs.Fields("type"), "path", rs.Fields("path"), _
                "fId", rs.Fields("rtfId"), "sh", rs.Fields("sh"), "rng", PubWeb.CellCombiner(rs.Fields("r"), rs.Fields("c")), "display", rs.Fields("display", ""))
            rs.moveNext()
        End While
    End Sub
End Class
