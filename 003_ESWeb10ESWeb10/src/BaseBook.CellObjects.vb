Imports ESCommon
Imports ESCore11

Partial Public Class BaseBook
    ''' <summary>
    ''' Writes a list or cross table of the sheet into its local table t.LocalName: the current
    ''' case's rows are deleted (with hasMatchRng only the record numbers being written), then the
    ''' records go in with kk, rn (and cn for a cross body) ahead of the fields. Errors go to m_err
    ''' and give False.
    ''' </summary>
    Friend Function xl_2_localDb_nx(ByVal t As xlTable, ByVal flds As String, ByVal hasMatchRng As Boolean, ByRef rngLimit As xlRng, ByVal ruleExecCon As Boolean) As Boolean
        Dim arrVals As Object = Nothing, recNum As Integer, cols() As CESType_dbCol, pa(3) As CESType_dbCol
        Dim fIds() As String, i As Integer, pre As Integer = 2, sql As String
        Try
            If t.Style = CESEnum_TabStyle.ES_CrossTab Then
                xl_2_localDb_x(arrVals, t(1), recNum, hasMatchRng, rngLimit, ruleExecCon)
                fIds = New String() {t(1).LocalName}
                pre = 3
            Else
                xl_2_localDb_n(t, flds, arrVals, recNum, hasMatchRng, rngLimit, ruleExecCon)
                fIds = Split(IIf(Len(flds) > 0, flds, t.fldsList), ",")
            End If
            ReDim cols(pre + fIds.Length)
            DBPub.SetDbCol(cols(1), "", "kk")
            DBPub.SetDbCol(cols(2), 0, "rn")
            If pre = 3 Then DBPub.SetDbCol(cols(3), 0, "cn")
            For i = 0 To UBound(fIds)
                DBPub.SetDbCol(cols(pre + 1 + i), 0, fIds(i), dbType_(t(fIds(i)).BaseType), False)
            Next
            DBPub.SetDbCol(pa(1), thisBook.kk, "kk")
            sql = "delete from " & t.LocalName & " where kk=?"
            If hasMatchRng AndAlso recNum > 0 Then
                DBPub.SetDbCol(pa(2), arrVals(2, 1), "rn")
                DBPub.SetDbCol(pa(3), arrVals(2, recNum), "rn")
                sql = sql & " and rn between ? and ?"
            Else
                ReDim Preserve pa(1)
            End If
            m_oDba.ExecSql(sql, pa, Nothing, False, 1)
            If recNum > 0 Then m_oDba.BatchInsert(t.LocalName, cols, arrVals, "", "", recNum, False)
            Return True
        Catch ex As Exception
            assignErr(m_err, Err.Number, ex.Message, "xl_2_localDb_nx")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The sheet is in the local tables now: the server's table definitions are let go, while
    ''' m_oTabs stays for the checks that follow (ValidNotNull_).
    ''' </summary>
    Private Sub case_clearObject()
        m_oESTabs = Nothing
    End Sub

    ''' <summary>
    ''' Puts the template's trigger rules (ts/t/f/@rules) on the xlField of the same id, so a
    ''' changed value queues them.
    ''' </summary>
    Private Sub Rule_setFldPropTriggerRule()
        Dim i As Integer, k As Integer, t As xlTable, fX As XmlElement
        For i = 1 To m_oTabs.Count
            t = m_oTabs.item(i)
            For k = 1 To t.fieldNum
                fX = moTsNode.SelectSingleNode("t/f[@i='" & t(k).fldId & "']")
                If Not fX Is Nothing Then t(k).triggerRule = fX.GetAttribute("rules")
            Next k
        Next i
    End Sub

    ''' <summary>
    ''' A picture (link) cell holds the stored name of its file; its "src" becomes that file in
    ''' chart/: the one uploaded into this case (case_pic, case_link), else the server's copy.
    ''' </summary>
    Private Sub ProcOneCell_pic_(ByRef oCell As Hashtable, ByVal v As String, ByVal r As Integer, ByVal c As Integer)
        ProcOneCell_src_(oCell, "case_pic", v)
    End Sub

    Private Sub ProcOneCell_link_(ByRef oCell As Hashtable, ByVal v As String, ByVal r As Integer, ByVal c As Integer)
        ProcOneCell_src_(oCell, "case_link", v)
    End Sub

    Private Sub ProcOneCell_src_(ByRef oCell As Hashtable, ByVal tbl As String, ByVal v As String)
        Dim pa(2) As CESType_dbCol, rs As IRecordset, path As String
        DBPub.SetDbCol(pa(1), thisBook.kk, "kk")
        DBPub.SetDbCol(pa(2), v, "name")
        rs = m_oDba.SelectTable(tbl, "path", pa, "")
        If rs.EOF Then path = ExcelView.GetPicFileToLocal(v, thisConn) Else path = rs.Fields(0)
        PubWeb.appendProp(oCell, "src", "../chart/" & Mid(path, InStrRev(path.Replace("/", "\"), "\") + 1))
    End Sub
End Class
