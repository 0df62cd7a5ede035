Imports ESCore11

Partial Public Class Rules
    ''' <summary>
    ''' The rule engine. The rule agent hands out the rules in "rules" and the trigger rules they
    ''' queue, one by one; for each, the book's tables the rule reads go to the local database
    ''' (Rule_GetRepVar), the agent runs its query into the local result, and Rule_doAfterQry_
    ''' shows, clears or matches that result in the book. A manual range inside the rule's
    ''' destination table limits both. When a rule made the book grow, expanded is set, and with
    ''' expandThenReturn the run stops there. hasOps tells whether the case has drop-down lists.
    ''' </summary>
    Private Sub Apply(ByVal rules As String, ByVal inputRoot As Xml.XmlElement, ByVal thisconn As connInfo, ByVal expandThenReturn As Boolean, _
                      ByRef expanded As Boolean, ByVal isManual As Boolean, ByVal fillNotMatched As Boolean, ByVal rng As xlRng)
        Dim bp As BookProp = moBaseBook.BookProp, rule As cRuleQry = Nothing, repVars As String = "", insBatch As String = ""
        Dim hFldCleared As New Scripting.Dictionary, hasMatchRng As Boolean, startR As Integer, size As Integer
        Dim oRules As New ESRules, filter As New CESType_FilterRule
        oRules.conn(thisconn.m_state)
        filter.rtIds = bp.RtId
        oRules.setFilter(filter)
        If Not oRules.GetAllRuleQrys(m_conn) Then Err.Raise(oRules.errNumber, , oRules.errDescription)
        m_oRuleAgent = New ESRuleAgentClass
        moBaseBook.m_oRuleAgent = m_oRuleAgent
        m_oRuleAgent.connect(thisconn.m_state, m_conn)
        m_oRuleAgent.initForApply(bp.RtId, thisconn.m_state.userId, bp.RcId, bp.kk, bp.wftName, Nothing, oRules)
        m_oRuleAgent.appendRules(rules, False)
        size = bookSize_()
        Do While m_oRuleAgent.NextRule(rule, repVars)
            hasMatchRng = rng.r1 > 0 AndAlso Rule_rngInDestTab_(rng, m_oTabs.item(rule.DestTabLocalName))
            Rule_GetRepVar(repVars, 0, hasMatchRng, rng, True)
            startR = 1
            Rule_doAfterQry_(rule, m_oRuleAgent.ExecRule(rule, inputRoot, isManual, insBatch), fillNotMatched, insBatch, hFldCleared, hasMatchRng, rng, startR)
            If bookSize_() > size Then expanded = True
            If expanded AndAlso expandThenReturn Then Exit Do
        Loop
        If m_oRuleAgent.errNumber <> 0 Then Err.Raise(m_oRuleAgent.errNumber, , m_oRuleAgent.errDescription)
        mbMakedDropDown = localDB.getOpsHash(m_conn, bp.kk).Count > 0
    End Sub

    Private Function bookSize_() As Integer
        Dim sh As ArrayList
        For Each sh In moBaseBook.ArrV
            bookSize_ += sh.Count + CType(sh(0), ArrayList).Count
        Next
    End Function
End Class
