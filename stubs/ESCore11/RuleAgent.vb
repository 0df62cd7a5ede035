' Stand-in for ESCore11's rule agent: the expansion of a repeating table in the book's XML.

Partial Public Class ESRuleAgent
    ' Inserts n rows (insertFlag "r") or columns ("c") into table tabId of the book's XML tpXml:
    ' before row or column fromRc, or after it when lastRc. Everything on the table's sheet at or
    ' past that place moves on by n (cells, fields, formulas, formats, checks, chart ranges, the
    ' sheet's extent); what reaches into it, and what of the table ends at its last row or column,
    ' grows by n.
    Public Function ExpandTableForWeb(ByRef tpXml As Object, ByVal tabId As Integer, ByRef newDom As Object, ByVal printProp As Object, ByVal n As Integer, ByVal insertFlag As String, ByVal fromRc As Integer, ByRef lastRc As Object, Optional ByVal para As String = "") As Boolean
        Dim doc As New Xml.XmlDocument
        doc.LoadXml(CStr(tpXml))
        Dim t = CType(doc.SelectSingleNode("tp/ts/t[@i='" & tabId & "']"), Xml.XmlElement)
        If t Is Nothing Then
            errNumber = -3 : errDescription = "The table is not in the book."
            Return False
        End If
        Dim sh = t.GetAttribute("sh"), a1 = insertFlag & "1", a2 = insertFlag & "2"
        Dim p = fromRc + If(CBool(lastRc), 1, 0), tEnd = CInt(t.GetAttribute(a2))
        For Each e As Xml.XmlElement In doc.SelectNodes("//*[@" & a1 & "]")
            Dim owner = e.SelectSingleNode("(ancestor-or-self::*/@sh | ancestor-or-self::*[@r1]/@sheet | ancestor::cssh/@i)[last()]")
            Dim eSh = owner?.Value
            If eSh <> sh Then Continue For
            Dim v1 = CInt(e.GetAttribute(a1)), v2 = If(e.HasAttribute(a2), CInt(e.GetAttribute(a2)), v1)
            If v1 >= p Then e.SetAttribute(a1, CStr(v1 + n))
            If e.HasAttribute(a2) AndAlso (v2 >= p OrElse (CBool(lastRc) AndAlso v2 = tEnd AndAlso v1 <= tEnd)) Then e.SetAttribute(a2, CStr(v2 + n))
        Next
        For Each s As Xml.XmlElement In doc.SelectNodes("tp/WebContent/bk/sh[@i='" & sh & "']")
            s.SetAttribute(insertFlag & "n", CStr(CInt(s.GetAttribute(insertFlag & "n")) + n))
        Next
        tpXml = doc.DocumentElement.OuterXml
        newDom = ""
        Return True
    End Function
End Class

' A query rule: what it fills (DataFlds, the local names of the destination table's fields) from
' a server query (SrcSql, its columns in DataFlds' order) whose ? take the book's values of the
' fields Params (local names, of the one-record tables ReadTabs) or, for $name, the user's value
' of the rule's input variable name.
Partial Public Class cRuleQry
    Friend DataFlds As String = ""
    Friend SrcSql As String = ""
    Friend Params As String = ""
    Friend ReadTabs As String = ""

    ' The rule fills DataFlds as values (fill op 0); it has no formula, drop-down or constant
    ' fields.
    Public Sub getInfo(ByRef dataFlds As Object, ByRef fillOp As Object, Optional ByRef dataCFlds As Object = Nothing, Optional ByRef listConstFlds As Object = Nothing, Optional ByRef fillCalculated As Object = Nothing, Optional ByRef singleRowMode As Object = Nothing, Optional ByRef constFlds As Object = Nothing, Optional ByRef fromTab As Object = Nothing)
        dataFlds = Me.DataFlds : fillOp = 0 : dataCFlds = "" : listConstFlds = "" : fillCalculated = False : singleRowMode = False : constFlds = "" : fromTab = ""
    End Sub
End Class

Partial Public Class ESRuleAgent
    Private mRules As ESRules
    Private mKk As String
    Private ReadOnly mQueue As New Queue(Of String)

    ' Prepares a run of the rules of rules (the template's, as ESRules) on book kk.
    Public Sub initForApply(ByVal rtId As String, ByVal userId As Integer, ByVal rcId As String, ByVal kk As String, ByVal wftName As String, ByVal tabsProp As Object, Optional ByVal rule As Object = Nothing)
        mRules = TryCast(rule, ESRules)
        mKk = kk
        mQueue.Clear()
    End Sub

    ' Queues the rules of the comma list ruleIds.
    Public Sub appendRules(ByVal ruleIds As String, ByVal runNow As Boolean)
        For Each id In Split(ruleIds, ",")
            If id <> "" Then mQueue.Enqueue(id)
        Next
    End Sub

    ' The next queued rule and the XML of the book values it reads (<vars><t id name/></vars>, the
    ' tables ReadTabs); False when none is left or the template has no such rule.
    Public Function NextRule(ByRef rule As cRuleQry, ByRef repVars As String) As Boolean
        Do While mQueue.Count > 0
            rule = mRules(mQueue.Dequeue())
            If rule Is Nothing Then Continue Do
            repVars = If(rule.ReadTabs = "", "", "<vars><t id=""" & rule.ReadTabs & """ name=""" & rule.ReadTabs.Replace(",", " ") & """/></vars>")
            Return True
        Loop
        Return False
    End Function

    ' The book values a condition (<cond tabs params>server query</cond>, as a field's OpCondSpec)
    ' reads, as NextRule gives them for a rule.
    Public Function getRepVar(ByVal cond As String) As String
        Dim c = CondXml(cond)
        Return If(c.GetAttribute("tabs") = "", "", "<vars><t id=""" & c.GetAttribute("tabs") & """ name=""" & c.GetAttribute("tabs").Replace(",", " ") & """/></vars>")
    End Function

    ' The rows of a condition's server query, its ? taking the book's values of its params.
    Public Function ApplySimple(ByVal filter As String, Optional ByVal para1 As Object = Nothing, Optional ByVal para2 As Object = Nothing, Optional ByVal start As Integer = 0, Optional ByVal page As Integer = 1, Optional ByVal s1 As String = "", Optional ByVal s2 As String = "", Optional ByVal s3 As String = "", Optional ByVal mode As Integer = 0) As ESCommon.IRecordset
        errNumber = 0 : errDescription = ""
        Dim c = CondXml(filter)
        Return Db().ExecQuery(c.InnerText, ESCommon.ServerDb.P(BookValues(c.GetAttribute("params"), c.GetAttribute("tabs")).ToArray()))
    End Function

    Private Shared Function CondXml(ByVal cond As String) As System.Xml.XmlElement
        Dim doc As New System.Xml.XmlDocument
        doc.LoadXml(cond)
        Return doc.DocumentElement
    End Function

    ' The book's values of the fields params (local names) of the one-record tables tabs (ids);
    ' a param $name takes the value the user gave the input variable name of the rule inputs.
    Private Function BookValues(ByVal params As String, ByVal tabs As String, Optional ByVal inputs As System.Xml.XmlElement = Nothing) As List(Of Object)
        Dim vals As New List(Of Object)
        For Each p In Split(params, ",")
            If p = "" Then Continue For
            If p.StartsWith("$") Then
                vals.Add(inputs?.SelectNodes("InputVar").Cast(Of System.Xml.XmlElement)().Where(Function(e) e.GetAttribute("name") = p.Substring(1)).Select(Function(e) e.InnerText).FirstOrDefault())
                Continue For
            End If
            Dim v As Object = Nothing
            For Each t In Split(tabs, ",")
                Dim rows = mLocal.OpenRecordset("select " & p & " from T" & CInt(t) & " where kk = ?", False, New Object() {mKk}).GetRows(-1, 0, Nothing, False)
                If rows.GetLength(1) > 0 Then v = rows(0, 0)
            Next
            vals.Add(v)
        Next
        Return vals
    End Function

    ' Runs the rule's query with the book's values of its Params and puts the rows found in the
    ' destination table of the book (local table, rows rn 1..n of kk, replacing what was there).
    ' True when rows were found.
    Public Function ExecRule(ByVal rule As cRuleQry, ByVal inputRoot As System.Xml.XmlElement, ByVal isManual As Boolean, ByRef insBatch As String) As Boolean
        Dim inputs = CType(inputRoot.SelectSingleNode("InputVars[@id='" & CInt(rule.RuleId) & "']"), System.Xml.XmlElement)
        Dim data = Db().ExecQuery(rule.SrcSql, ESCommon.ServerDb.P(BookValues(rule.Params, rule.ReadTabs, inputs).ToArray()))
        Dim flds = Split(rule.DataFlds, ",")
        mLocal.Execute("delete from " & rule.DestTabLocalName & " where kk = ?", New Object() {mKk})
        Dim n = 0
        Do Until data.EOF
            n += 1
            Dim row As New List(Of Object) From {mKk, n}
            For i = 0 To flds.Length - 1
                row.Add(data.Fields(i))
            Next
            mLocal.Execute("insert into " & rule.DestTabLocalName & " (kk, rn, " & rule.DataFlds & ") values (?, ?" & String.Concat(Enumerable.Repeat(", ?", flds.Length)) & ")", row.ToArray())
            data.moveNext()
        Loop
        insBatch = ""
        Return n > 0
    End Function
End Class
