' Applies query and fill rules to a workbook model. Rule_Apply binds the book, connection and an
' input-variable element, then hands the chosen cell range and mode flags to Apply. After a rule's
' query, Rule_doAfterQry_ chooses by fill operation and table style whether to clear, delete rows
' or columns, or fill, sending filling to the free-table, matched (Rule_FillMatch_) or unmatched
' (Rule_fillNoMatch_) path. A dictionary passed between calls records field names already handled,
' so the clear-once branches skip them later. CheckCellInFld maps a cell rectangle to the first
' table field it overlaps, Rule_GetRepVar copies tables and fields listed in XML into the local
' database, and the shared helpers collect rule ids and resolve tree parameters.
Option Strict Off
Option Explicit On

Imports System.Xml

Partial Public Class Rules
    ''' <summary>
    ''' Error code and text: ResetErr_ zeroes both at the start of Rule_Apply, and pushErr_ sets
    ''' both together.
    ''' </summary>
    Public errNumber As Integer
    Public errDesc As String
    Dim moDebug As ESDebug
    Dim moBaseBook As BaseBook

    ''' <summary>
    ''' Tables of the bound base book, looked up by local name such as "T5" or "T5_0", or by 1-based
    ''' index. SetBaseBook must fill this before any lookup.
    ''' </summary>
    Dim m_oTabs As xlTables

    Dim m_conn As zenvoRia.cConnection
    Dim m_oRuleAgent As ESCore11.ESRuleAgent

    ''' <summary>
    ''' Copied into Rule_Apply's ByRef hasOps after Apply returns.
    ''' </summary>
    Dim mbMakedDropDown As Boolean
    Sub New()
        MyBase.new()
    End Sub
    ''' <summary>
    ''' Binds the book at construction, so the table and debug references are ready without waiting
    ''' for Rule_Apply.
    ''' </summary>
    Sub New(ByVal oBaseBook As BaseBook)
        SetBaseBook(oBaseBook)
    End Sub
    Private Sub ResetErr_()
        errNumber = 0
        errDesc = ""
    End Sub

    Private Sub pushErr_(ByVal num As Integer, ByVal desc As String)
        errNumber = num
        errDesc = desc
    End Sub
    ''' <summary>
    ''' Caches the book's table collection and debug log. Rule_Apply calls this on every run, so the
    ''' rules always read the tables of the book passed most recently.
    ''' </summary>
    Private Sub SetBaseBook(ByVal basebook As BaseBook)
        moBaseBook = basebook
        m_oTabs = moBaseBook.Tables
        moDebug = moBaseBook.moDebug
    End Sub

    ''' <summary>
    ''' Entry point. It resets the error state, rebinds the book and connection, builds the target
    ''' range, and runs Apply. The -1 coordinate defaults mean no explicit range was given.
    ''' </summary>
    Public Function Rule_Apply(ByVal useBy As String, ByVal rules As String, ByVal inputRoot As System.Xml.XmlElement, ByVal thisconn As connInfo, ByVal rm As System.Resources.ResourceManager, ByRef oBaseBook As BaseBook, Optional ByRef hasOps As Boolean = False, Optional ByRef expanded As Boolean = False, Optional ByVal expandThenReturn As Boolean = False, Optional ByVal sh As Integer = -1, Optional ByVal r1 As Integer = -1, Optional ByVal c1 As Integer = -1, Optional ByVal r2 As Integer = -1, Optional ByVal c2 As Integer = -1) As Boolean
        ResetErr_()
        SetBaseBook(oBaseBook)
        m_conn = thisconn.conn
        moDebug.Append("Rule_Apply")
        ' A missing input root is replaced by an empty "allInputVars" element, so Apply always
        ' receives a non-null element.
        If IsNothing(inputRoot) Then
            Dim xmlDoc As New XmlDocument
            inputRoot = xmlDoc.createElement("allInputVars")
        End If

        Dim rngIn As New xlRng
        With rngIn
            .setRng(r1, c1, r2, c2, sh)
        End With
        ' The first flag is True only for "manualApply". The second is True for "first", "second"
        ' or "manualFill". Any other useBy value passes both as False.
        Apply(rules, inputRoot, thisconn, expandThenReturn, expanded, useBy = "manualApply", useBy = "first" OrElse useBy = "second" OrElse useBy = "manualFill", rngIn)
        hasOps = mbMakedDropDown

        moDebug.Append("Rule_Apply", True)
        ' Returns True unconditionally. Failure cannot be read from the return value.
        Return True
    End Function
    ''' <summary>
    ''' Runs after one query rule. needFill False means there is nothing to write, so only clearing
    ''' or deletion happens. hFldCleared is shared across calls. startR is the first data row or
    ''' column the rule may touch.
    ''' </summary>
    Private Sub Rule_doAfterQry_(ByRef rule As ESCore11.ESRuleQry, ByVal needFill As Boolean, ByVal fillNotMatched As Boolean, ByVal insBatch As String, ByRef hFldCleared As Scripting.Dictionary, ByVal hasMatchRng As Boolean, ByRef matchRng As xlRng, ByRef startR As Integer)
        '根据rule的设置填充值到webBook,关闭查询状况窗口
        Dim bAtTab As Boolean, bClearDataFld As Boolean, fillOp As ESCore11.Enum_RuleFillOp, tab1 As xlTable, sKey As String, sNotToClear As String, curVals As String
        Dim dataStartR As Integer, oRow As Integer, arrVals() As String, k As Integer
        rule.getInfo(sKey, fillOp, sNotToClear, curVals, bAtTab, bClearDataFld)
        ' Removes the protected fields from the key list. For example, "F1,F2,F3" minus "F2" gives
        ' "F1,F2"→"F1,F3", so later clearing leaves F2 alone.
        If Len(sNotToClear) > 0 Then
            sKey = f_setMinus(sKey, sNotToClear)
        End If
        tab1 = m_oTabs.item(rule.DestTabLocalName)

        If Not needFill Then
            If fillOp = ESCore11.Enum_RuleFillOp.rFill_aChg Or fillOp = ESCore11.Enum_RuleFillOp.rFill_aSum Then
                ' Exists is tested with the whole comma list. A multi-field key therefore only
                ' counts as cleared if that exact string was stored. The loop at the end stores
                ' single names only.
                If Not hFldCleared.Exists(sKey) Then
                    moBaseBook.Rule_clearFlds(hFldCleared, tab1, sKey, fillOp, hasMatchRng, matchRng, 1, , True, curVals)
                    moBaseBook.Rule_clearDD(tab1, sKey, hasMatchRng, matchRng)
                End If
            ElseIf (tab1.Style = ESCore11.CESEnum_TabStyle.Tab__H Or tab1.Style = ESCore11.CESEnum_TabStyle.Tab_V) And (Not rule.FillManner.HasMatchOp) And rule.FillManner.ifDelRow Then
                ' This deletes trailing rows or columns from startR through RecNum. For example,
                ' with RecNum 10, startR 4 and first field r1 = 5, oRow = 4 + 5 - 1 = 8, and 10 -
                ' 4 + 1 = 7 rows are deleted.
                dataStartR = tab1.RecNum
                If startR <= dataStartR Then
                    oRow = startR + IIf(tab1.Style = ESCore11.CESEnum_TabStyle.Tab__H, tab1.item(1).rng.r1, tab1.item(1).rng.c1) - 1
                    moBaseBook.delRC(IIf(tab1.Style = ESCore11.CESEnum_TabStyle.Tab__H, "r", "c"), dataStartR - startR + 1, oRow, tab1.item(1))
                End If

            ElseIf rule.FillManner.ifClearDataFld Then
                moBaseBook.Rule_clearFlds(hFldCleared, tab1, f_setMinus(sKey, sNotToClear), fillOp, hasMatchRng, matchRng, startR, , , curVals)
            End If
        Else
            '有数据需要填充
            If fillOp = ESCore11.Enum_RuleFillOp.rFill_aChg Or fillOp = ESCore11.Enum_RuleFillOp.rFill_aSum Then
                ' For change and sum operations, old values are cleared only once per key,
                ' starting from data row 1 rather than startR.
                If Not hFldCleared.Exists(sKey) Then
                    moBaseBook.Rule_clearFlds(hFldCleared, tab1, f_setMinus(sKey, sNotToClear), fillOp, hasMatchRng, matchRng, 1, , , curVals)
                End If
                ' Change and sum operations are written through the drop-down data path, not
                ' through the per-table fill routines.
                moBaseBook.showData_dd_(True)
            Else
                ' Queues the trigger rules of every field about to be filled before the data is
                ' written.
                Rule_TriggerRule(f_setMinus(sKey, sNotToClear), tab1)
                If tab1.Style = ESCore11.CESEnum_TabStyle.Tab_free Then
                    '自由表
                    moBaseBook.showData_1_(tab1, False, sKey, sNotToClear, curVals)
                ElseIf rule.FillManner.HasMatchOp Then
                    Rule_FillMatch_(rule, hFldCleared, hasMatchRng, matchRng, startR, insBatch, fillNotMatched)
                Else
                    Rule_fillNoMatch_(rule, hFldCleared, startR)
                End If
            End If
        End If
        ' Marks each filled field as handled (value 0 is a placeholder) so the Exists checks in
        ' later calls sharing this dictionary skip clearing it again.
        If Len(sKey) > 0 Then
            arrVals = Split(sKey, ",")
            For k = 0 To UBound(arrVals)
                If Not hFldCleared.Exists(arrVals(k)) Then
                    hFldCleared.Add(arrVals(k), 0)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fills a table without key matching, starting at lStartR. It first clears cross-table body
    ''' fields and protected fields when ifClearDataFld is set, then writes rows.
    ''' </summary>
    Private Sub Rule_fillNoMatch_(ByRef oRule As ESCore11.ESRuleQry, ByRef hFldCleared As Scripting.Dictionary, ByRef lStartR As Integer)
        Dim bAtTab As Boolean = False, bClearDataFld As Boolean = False, lngInsteredEndRow As Integer, tFill As xlTable
        Dim fillOp As ESCore11.Enum_RuleFillOp, tab1 As xlTable, sKey As String, sToFill As String
        Dim sNotToClear As String, curVals As String, sBatchName As String
        oRule.getInfo(sKey, fillOp, sToFill, curVals, bAtTab, bClearDataFld, sNotToClear, sBatchName)

        tFill = m_oTabs.item(oRule.DestTabLocalName)
        If tFill.IsCross Then
            '所有交叉字段都清ch_
            If oRule.FillManner.ifClearDataFld Then
                ' A cross table's body fields live in companion table "T{tabId}_0". Every field
                ' there is cleared from lStartR using the cross table's own style.
                tab1 = m_oTabs.item("T" & tFill.tabId & "_0")
                '交叉表，只清主体字段
                moBaseBook.Rule_clearFlds(hFldCleared, tab1, tab1.fldsList, fillOp, False, , lStartR, tFill.Style)
            End If
        End If

        '已知表的dbname,可以放入数据了
        If Len(sNotToClear) > 0 Then
            If oRule.FillManner.ifClearDataFld Then
                moBaseBook.Rule_clearFlds(hFldCleared, tFill, sNotToClear, fillOp, False, , lStartR, ESCore11.CESEnum_TabStyle.Tab__H, False, "")
            End If

        End If
        ' Writes the query rows from lStartR onward. The final 0 and the ifDelRow flag are passed
        ' straight through to showData_n_.
        moBaseBook.showData_n_(tFill, False, sKey, sToFill, lStartR, curVals, 0, , oRule.FillManner.ifDelRow)
        lngInsteredEndRow = tFill.RecNum
        ' If lStartR is still within RecNum after writing, leftover rows remain. Without row
        ' deletion, those rows' non-filled key fields are cleared here. With ifDelRow, this step
        ' is skipped.
        If lStartR <= lngInsteredEndRow Then
            '一定超过了原来的行数了
            If Not oRule.FillManner.ifDelRow Then
                '已经在b_delOutR中调用了clearFlds ch_
                If (oRule.FillManner.ifClearDataFld) Then
                    moBaseBook.Rule_clearFlds(hFldCleared, tFill, f_setMinus(sKey, sToFill), fillOp, False, , lStartR, ESCore11.CESEnum_TabStyle.Tab__H, False, "")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills by matching keys. It clears optionally, inserts a batch optionally, and matches
    ''' existing rows. Then, when there is no manual range and bFillNotMatched is set, it appends
    ''' the unmatched rows after the last used row.
    ''' </summary>
    Private Sub Rule_FillMatch_(ByRef oRule As ESCore11.ESRuleQry, ByRef hFldCleared As Scripting.Dictionary, ByVal bHasMatchRng As Boolean, ByRef manualFillRng As xlRng, ByRef lStartR As Long, ByVal sInsBatch As String, ByVal bFillNotMatched As Boolean)
        Dim tab1 As xlTable, sKey As String, sToFill As String, fillOp As ESCore11.Enum_RuleFillOp, sFilter As String, curVals As String
        tab1 = m_oTabs.item(oRule.DestTabLocalName)
        oRule.getInfo(sKey, fillOp, sToFill, curVals, , , , sFilter)
        '清
        If oRule.FillManner.ifClearDataFld Then
            moBaseBook.Rule_clearFlds(hFldCleared, tab1, f_setMinus(sKey, sToFill), fillOp, bHasMatchRng, manualFillRng)
        End If
        ' An empty sInsBatch skips the batch insert.
        If Len(sInsBatch) > 0 Then
            '插入与查询元组
            moBaseBook.Rule_insBatch(tab1, sInsBatch)
        End If
        moBaseBook.showData_match(tab1, False, sKey, True, sToFill, curVals, oRule.FillManner.ifClearDataFld)
        If Not bHasMatchRng And bFillNotMatched Then
            'fillnotmatched
            moBaseBook.Rule_delMarkedInLocalDB(tab1)
            ' Appending starts one past MaxRn, and the ByRef lStartR passes that row back to the
            ' caller. The field list adds the filter fields to the key.
            lStartR = tab1.MaxRn + 1
            moBaseBook.showData_n_(tab1, False, sKey & "," & sFilter, sToFill, lStartR, curVals, 0)
        End If
    End Sub

    ''' <summary>
    ''' sFlds is a comma list of field names in t. An empty list does nothing. Fields with an empty
    ''' triggerRule are skipped.
    ''' </summary>
    Private Sub Rule_TriggerRule(ByVal sFlds As String, ByRef t As xlTable)
        If Len(sFlds) = 0 Then Exit Sub
        Dim arrFlds() As String, oFld As xlField
        Dim i As Integer
        arrFlds = Split(sFlds, ",")
        For i = 0 To UBound(arrFlds)
            oFld = t.item(arrFlds(i))
            If Len(oFld.triggerRule) > 0 Then
                m_oRuleAgent.appendRules(oFld.triggerRule)
            End If
            oFld = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Returns True when the top-left cell of rng lies in a field of t. Free tables and a Nothing
    ''' range always give False. Only (r1, c1) is tested, not the whole range.
    ''' </summary>
    Friend Function Rule_rngInDestTab_(ByRef rng As xlRng, ByRef t As xlTable) As Boolean
        '检查dest表是否在指定区域中
        Dim flag As Boolean, rtfName As String, iRtfId As Integer
        If t.Style <> ESCore11.CESEnum_TabStyle.Tab_free Then
            If Not rng Is Nothing Then
                If xlBook_CheckCellInFld(rng.sheetIdx, rng.r1, rng.c1, rng.r1, rng.c1, iRtfId, rtfName) Then
                    ' The found field id is looked up in t as "F" plus the id. A field from
                    ' another table has no entry here, so flag stays False.
                    If Not t.item("F" & iRtfId) Is Nothing Then flag = True
                End If
            End If
        End If
        Return flag
    End Function

    ''' <summary>
    ''' Wraps CheckCellInFld to return the field's id, name and base type. The Boolean result is
    ''' returned as Object. On no match, the id is 0 and the name is empty, while bt keeps its
    ''' incoming value.
    ''' </summary>
    Private Function xlBook_CheckCellInFld(ByVal sheetId As Integer, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByRef rtfId As Integer, ByRef rtfName As String, Optional ByRef bt As ESCommon.CESEnum_BaseType = 2, Optional ByRef style As ESCore11.CESEnum_TabStyle = 1) As Object
        Dim oFld As xlField
        xlBook_CheckCellInFld = CheckCellInFld(sheetId, r1, c1, r2, c2, oFld, style)
        If Not (oFld Is Nothing) Then
            rtfId = oFld.fldId
            rtfName = oFld.FldName
            bt = oFld.BaseType
        Else
            rtfId = 0
            rtfName = ""
        End If
    End Function

    ''' <summary>
    ''' Finds the first field on sheetId whose range overlaps the rectangle (r1,c1)-(r2,c2). It sets
    ''' f, t0 and style and returns True. Passing t0 limits the search to that table.
    ''' </summary>
    Friend Function CheckCellInFld(ByVal sheetId As Integer, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByRef f As xlField, Optional ByRef style As ESCore11.CESEnum_TabStyle = 1, Optional ByRef t0 As xlTable = Nothing, Optional ByRef singleFld As Boolean = False) As Boolean
        Dim i As Integer, j As Integer
        Dim flag As Boolean
        singleFld = True
        Dim fldNum As Integer
        Dim rTab As xlTable
        For i = 1 To m_oTabs.Count
            rTab = m_oTabs.item(i)
            ' Once a match sets t0, later tables with other local names are skipped. So the first
            ' matching table wins, even though Exit For only leaves the field loop.
            If Not (t0 Is Nothing) Then
                If rTab.LocalName <> t0.LocalName Then
                    GoTo nextI
                End If
            End If
            If rTab.SheetId = sheetId Then
                fldNum = rTab.fieldNum
                For j = 1 To fldNum
                    With rTab.item(j)
                        ' This is a rectangle-overlap test. For example, a field spanning rows
                        ' 3-10 in column 2 overlaps the query cell (5,2) and the query range
                        ' (2,2)-(5,2).
                        If (r1 <= .rng.r2 And c1 <= .rng.c2 And r2 >= .rng.r1 And c2 >= .rng.c1) Then
                            flag = True
                            ' A field in a cross table reports its header orientation: headMark 1
                            ' gives horizontal, 2 gives vertical, and anything else gives cross.
                            If rTab.Style = ESCore11.CESEnum_TabStyle.Tab_Cross Then
                                If rTab.item(j).headMark = 1 Then
                                    style = ESCore11.CESEnum_TabStyle.Tab__H
                                ElseIf rTab.item(j).headMark = 2 Then
                                    style = ESCore11.CESEnum_TabStyle.Tab_V
                                Else
                                    style = ESCore11.CESEnum_TabStyle.Tab_Cross
                                End If
                            Else
                                style = rTab.Style
                            End If

                            f = rTab.item(j)
                            t0 = rTab
                            ' singleFld is True only when the query lies wholly inside the field.
                            ' (5,2)-(5,2) in rows 3-10 gives True, and (2,2)-(5,2) gives False. It
                            ' stays True when nothing matches.
                            singleFld = r1 >= .rng.r1 And c1 >= .rng.c1 And r2 <= .rng.r2 And c2 <= .rng.c2
                            Exit For
                        End If
                    End With
                Next j
            End If
nextI:
        Next i
        CheckCellInFld = flag
    End Function

    ''' <summary>
    ''' Copies worksheet data into the local database for each table or field named in repVarXml. An
    ''' empty string does nothing. A child element with no children lists whole tables by
    ''' comma-separated id. A child with children names one table, and those children name its
    ''' fields.
    ''' </summary>
    Friend Sub Rule_GetRepVar(ByVal repVarXml As String, Optional ByVal tId As Integer = 0, Optional ByVal hasMatchRng As Boolean = False, Optional ByRef rngLimit As xlRng = Nothing, Optional ByVal ruleExecCon As Boolean = False)
        If Len(repVarXml) = 0 Then Exit Sub
        Dim arrTId() As String, i As Integer, j As Integer, t As Integer
        Dim xmlDoc As New XmlDocument
        Dim strTabName As String, strFldNames As String, strFldName As String, strFld As String
        xmlDoc.LoadXml(repVarXml)
        Dim k As Integer
        Dim xmlEle As XmlElement
        Dim xmlEleF As XmlElement
        Dim oTab As xlTable
        For Each xmlEleF In xmlDoc.DocumentElement.ChildNodes
            If xmlEleF.ChildNodes.Count = 0 Then
                arrTId = Split(xmlEleF.GetAttribute("id"), ",")
                For i = 0 To UBound(arrTId)
                    strTabName = "T" & arrTId(i)
                    ' Each listed whole table must exist, or error -718 is raised.
                    If Not m_oTabs.exists(strTabName) Then Call Err.Raise(-718, , "table not exists.")
                    oTab = m_oTabs.item(strTabName)
                    moBaseBook.xl_2_localDb_1(oTab)
                Next
            Else
                '有子节点
                t = (xmlEleF.GetAttribute("id"))
                strTabName = "T" & t
                strFldNames = ""
                For Each xmlEle In xmlEleF.ChildNodes
                    ' Field children whose id is 0 or negative are ignored.
                    If CDbl(xmlEle.GetAttribute("id")) > 0 Then
                        f_appItemToList("F" & xmlEle.GetAttribute("id"), strFldNames, ",")
                    End If
                Next
                If (m_oTabs.exists(strTabName)) Then
                    oTab = m_oTabs.item(strTabName)
                    ' The match-range restriction applies only when this table is the one with id
                    ' tId.
                    moBaseBook.xl_2_localDb_nx(oTab, strFldNames, hasMatchRng And oTab.tabId = tId, rngLimit, ruleExecCon)
                Else
                    ' When "T{t}" does not exist, its fields are spread over parts "T{t}_0" to
                    ' "T{t}_2". While fields remain unassigned, each part must exist, or error
                    ' -749 is raised.
                    For i = 0 To 2
                        If Len(strFldNames) > 0 Then
                            strTabName = "T" & t & "_" & i
                            If Not m_oTabs.exists(strTabName) Then Call Err.Raise(-749, , strTabName & " not exists.")
                            oTab = m_oTabs.item(strTabName)
                            arrTId = Split(strFldNames, ",")
                            k = UBound(arrTId)
                            strFldName = ""
                            For j = 0 To k
                                strFld = arrTId(j)
                                If Not oTab.item(strFld) Is Nothing Then
                                    '存在改字段
                                    f_appItemToList(strFld, strFldName, ",")
                                    ' A field found in one part is removed from the remaining
                                    ' list, so each field is copied from the first part that holds
                                    ' it. Once the list is empty, later parts are not checked.
                                    strFldNames = f_setMinus(strFldNames, strFld)
                                End If
                            Next
                            If Len(strFldName) > 0 Then
                                moBaseBook.xl_2_localDb_nx(oTab, strFldName, hasMatchRng And oTab.tabId = tId, rngLimit, ruleExecCon)
                            End If
                        End If
                    Next
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds the rule list to run when a book opens. It collects query rules for the book's state,
    ''' then appends the rules tied to changed fields.
    ''' </summary>
    Public Shared Sub GetOpenDoRule_(ByRef RuleQrys As ESCore11.ESRules, ByVal thisBook As BookProp, ByVal tsNode As System.Xml.XmlElement, ByRef OpenDoRule As String, ByVal sChangedFlds As String)
        ' Switch chooses the operation: a new book gets op_get, a read-only book gets op_loadData,
        ' and any other book gets op_subm. When the work item was temp-saved, op_cmptFml is added
        ' as a comma list.
        GetQryRules(RuleQrys, OpenDoRule, Switch(thisBook.IsNew, ESCore11.Enum_esRuleOp.esRule_op_get, thisBook.IsReadOnly, ESCore11.Enum_esRuleOp.esRule_op_loadData, True, ESCore11.Enum_esRuleOp.esRule_op_subm & IIf(thisBook.WiIsTempSaved, "," & ESCore11.Enum_esRuleOp.esRule_op_cmptFml, "")))
        GetRules(OpenDoRule, sChangedFlds, tsNode)
    End Sub
    ''' <summary>
    ''' Appends the id and name of every rule whose op list intersects op. An empty collection
    ''' returns at once.
    ''' </summary>
    Public Shared Sub GetQryRules(ByRef oRules As ESCore11.ESRules, ByRef ruleIds As String, ByVal op As String, Optional ByRef ruleNames As String = "")
        If oRules.Count = 0 Then Exit Sub
        Dim i As Integer
        For i = 1 To oRules.Count
            If f_hasIntersection(oRules.Item(i).op, op) Then
                f_appItemToList(oRules.Item(i).RuleId, ruleIds)
                f_appItemToList(oRules.Item(i).RuleName, ruleNames)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends the rules attribute of each changed field to rules. An empty sChangedFlds adds
    ''' nothing.
    ''' </summary>
    Public Shared Sub GetRules(ByRef rules As String, ByVal sChangedFlds As String, ByRef tsRoot As System.Xml.XmlElement)
        If sChangedFlds.Length > 0 Then
            ' Entries of the form "x:F12;y:F13" are reduced to the part after each colon. For
            ' example, this gives "F12,F13".
            If sChangedFlds.IndexOf(":") > 0 Then
                Dim arr() As String
                arr = Split(sChangedFlds, ";")
                sChangedFlds = ""
                Dim i As Integer
                For i = 0 To UBound(arr)
                    f_appItemToList(Split(arr(i), ":")(1), sChangedFlds)
                Next
            End If
            ' Removing "F" leaves bare ids, for example "12,13". This removes every "F" in the
            ' string, not just prefixes.
            sChangedFlds = sChangedFlds.Replace("F", "")
            Dim nl As XmlNodeList, oEl As XmlElement
            ' Wrapping both the list and each @i in commas makes "12" match ",12," but not
            ' ",112,". Fields with an empty rules attribute are excluded.
            nl = tsRoot.SelectNodes("t/f[contains('," & sChangedFlds & ",',concat(',',@i,','))  and @rules!='']")
            If nl.Count > 0 Then
                For Each oEl In nl
                    f_appItemToList(oEl.GetAttribute("rules"), rules)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' params is a comma list of "tab:row:col" entries, where arrV(tab)(row)(col).item("v") holds
    ''' the value. The results are joined with ",".
    ''' </summary>
    Public Overloads Shared Function getTreeParams(ByVal params As String, ByVal arrV As ArrayList, ByVal thisR As Integer, ByVal thisC As Integer) As String

        'paramsArr(k) = tabNo & ":" & fldRow & ":" & fldCol
        'return:
        ' 将n替换为真实的行列 10,2 即是row,col的值
        ' 这样是考虑到插入行的情况
        ' 对应找到元素
        ' 再取val

        '保留替换后的字段格式
        ' 1:3:n
        Dim paramsArr() As String
        Dim paramsArr1() As String
        Dim i As Integer
        Dim tabNo As Integer
        Dim fldRow As String
        Dim fldCol As String

        Dim idx1 As Integer
        Dim idx2 As Integer

        Dim idx11 As Integer
        Dim idx12 As Integer
        Dim idx21 As Integer
        Dim idx22 As Integer

        paramsArr = params.Split(",")
        getTreeParams = ""
        For i = 0 To paramsArr.Length - 1
            paramsArr1 = paramsArr(i).Split(":")
            tabNo = paramsArr1(0)
            fldRow = paramsArr1(1)
            fldCol = paramsArr1(2)
            If i > 0 Then getTreeParams &= ","
            ' "n" is replaced by the current row or column. If both parts are "n", only the row is
            ' replaced.
            If fldRow = "n" Or fldCol = "n" Then
                If fldRow = "n" Then
                    fldRow = thisR
                ElseIf fldCol = "n" Then
                    fldCol = thisC
                End If
                getTreeParams &= arrV(tabNo)(fldRow)(fldCol).item("v")
            ElseIf fldRow.IndexOf("-") <= 0 And fldCol.IndexOf("-") <= 0 Then
                getTreeParams &= arrV(tabNo)(fldRow)(fldCol).item("v")
            Else
                ' A range "a-b" collects values from a through b, joined with ":". For example,
                ' "1:3-5:2" gives the values at rows 3, 4 and 5 of column 2, such as "x:y:z".
                idx1 = fldRow.IndexOf("-")
                If idx1 > 0 Then
                    idx11 = fldRow.Substring(0, idx1)
                    idx12 = fldRow.Substring(idx1 + 1, fldRow.Length - idx1 - 1)
                    For idx1 = idx11 To idx12
                        If idx1 > idx11 Then getTreeParams += ":"
                        getTreeParams &= arrV(tabNo)(idx1)(fldCol).item("v")
                    Next
                Else
                    idx2 = fldCol.IndexOf("-")
                    If idx2 > 0 Then
                        idx21 = fldCol.Substring(0, idx2)
                        idx22 = fldCol.Substring(idx2 + 1, fldCol.Length - idx2 - 1)
                        For idx2 = idx21 To idx22
                            If idx2 > idx21 Then getTreeParams += ":"
                            getTreeParams &= arrV(tabNo)(fldRow)(idx2).item("v")
                        Next
                    End If
                End If
            End If
        Next
        Return getTreeParams
    End Function

    ''' <summary>
    ''' Widens the nested value array of sheet sheetNo (1-based) by inserting insertNum blank rows
    ''' or columns at baseRC. With match set, it also appends to fldLst every field of table tId not
    ''' yet listed.
    ''' </summary>
    Private Sub expandArrV0(ByRef arrV As ArrayList, ByVal insertAt As String, ByVal sheetNo As Integer, ByVal baseRC As Integer, ByVal insertNum As Integer, ByVal match As Boolean, ByVal tpRoot As System.Xml.XmlElement, ByVal tId As Integer, ByRef fldLst As String)
        Dim subV As ArrayList
        Dim thisArr As ArrayList
        Dim str1 As String
        Dim k1 As Integer
        Dim nl As XmlNodeList, oEl As XmlElement
        thisArr = arrV.Item(sheetNo - 1)
        str1 = ""
        ' Width - 1 commas split into width empty strings. For example, a 4-cell row gives ",,,"
        ' and four blanks, so each new row matches the existing row width.
        str1 = str1.PadLeft(thisArr.Item(0).Count - 1, ",")
        If insertAt.ToLower = "r" Then
            For k1 = 1 To insertNum
                '初始化arraylist
                subV = New ArrayList
                subV.AddRange(Split(str1, ","))
                ' Every new row is inserted at the same index, so the blank rows stack at baseRC.
                thisArr.Insert(baseRC, subV)
            Next
        Else
            ' For columns, insertNum - 1 commas give insertNum blanks. These are inserted into
            ' every row at baseRC.
            str1 = "".PadLeft(insertNum - 1, ",")
            For Each subV In thisArr
                subV.InsertRange(baseRC, Split(str1, ","))
            Next
        End If
        If match Then
            '未插入的部分的匹配字段也需要expand
            nl = tpRoot.SelectNodes("ts/t/f[../@i='" & tId & "' and not(contains('," & fldLst & ",',concat(',',@i,',')))]")
            For Each oEl In nl
                fldLst += "," & oEl.GetAttribute("i")
            Next
        End If
    End Sub


End Class
