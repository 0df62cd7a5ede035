' Applies query and fill rules to a workbook's table model and copies sheet values into the local
' DB that those rules read. Rule_Apply binds the book's tables and debug log, builds a range from
' the optional coordinates and passes control to Apply. After a query rule, Rule_doAfterQry_
' chooses between clearing destination fields, deleting surplus rows or columns, and showing
' fetched data, handing list-like tables to Rule_fillNoMatch_ or Rule_FillMatch_. A dictionary of
' already-handled fields is shared across rules in one run, so a later rule does not clear an
' earlier rule's output. Shared helpers gather rule ids by operation and by changed field, and
' build parameter strings from a nested cell-value array.
Imports VB = Microsoft.VisualBasic
Imports ESCore11
Imports ESCommon
Partial Public Class Rules

    ''' <summary>
    ''' Last error code and text: ResetErr_ zeroes both at the start of each Rule_Apply call, and
    ''' pushErr_ always sets them together.
    ''' </summary>
    Public errNumber As Integer
    Public errDesc As String
    ''' <summary>
    ''' These three are taken from the book in SetBaseBook; after the parameterless constructor they
    ''' stay Nothing until Rule_Apply binds a book.
    ''' </summary>
    Private moDebug As ESDebug
    Private moBaseBook As BaseBook
    Private m_oTabs As xlTables

    ''' <summary>
    ''' Connection handle copied from the connInfo passed to Rule_Apply.
    ''' </summary>
    Private m_conn As zenvoRia.cConnection

    '存放规则的对象
    Private m_oRuleAgent As ESRuleAgent

    Sub New()

    End Sub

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
    ''' Rebinds the cached table collection and debug log to the given book; a Nothing book fails at
    ''' the .Tables access.
    ''' </summary>
    Private Sub SetBaseBook(ByVal basebook As BaseBook)
        moBaseBook = basebook
        m_oTabs = moBaseBook.Tables
        moDebug = moBaseBook.moDebug

    End Sub
    ''' <summary>
    ''' Rule_Apply copies this flag to its hasOps argument after Apply returns.
    ''' </summary>
    Private mbMakedDropDown As Boolean
    ''' <summary>
    ''' Returns True on every path that reaches the end; the range arguments default to -1 when the
    ''' caller gives no area.
    ''' </summary>
    Public Function Rule_Apply(ByVal useBy As String, _
                                    ByVal rules As String, _
                                    ByVal inputRoot As Xml.XmlElement, _
                                    ByVal thisconn As connInfo, _
                                    ByVal rm As System.Resources.ResourceManager, _
                               ByRef oBaseBook As BaseBook, _
                               Optional ByRef hasOps As Boolean = False, _
                               Optional ByRef expanded As Boolean = False, _
                               Optional ByVal expandThenReturn As Boolean = False, _
                               Optional ByVal sh As Integer = -1, _
                               Optional ByVal r1 As Integer = -1, _
                               Optional ByVal c1 As Integer = -1, _
                               Optional ByVal r2 As Integer = -1, _
                                    Optional ByVal c2 As Integer = -1) As Boolean
        ResetErr_()
        SetBaseBook(oBaseBook)
        m_conn = thisconn.conn
        moDebug.Append("Rule_Apply", False, True)
        ' An empty allInputVars element is substituted so Apply always receives an element.
        If inputRoot Is Nothing Then inputRoot = (New Xml.XmlDocument).CreateElement("allInputVars")
        Dim rng As New xlRng
        rng.setRng(r1, c1, r2, c2, sh)

        ' The two flags come from useBy: "manualApply" sets only the first, while "first",
        ' "second" or "manualFill" set only the second; e.g. useBy = "second" passes False, True.
        Me.Apply(rules, inputRoot, thisconn, expandThenReturn, expanded, useBy = "manualApply", useBy = "first" OrElse useBy = "second" OrElse useBy = "manualFill", rng)
        hasOps = mbMakedDropDown
        moDebug.Append("Rule_Apply", True, True)
        Return True
    End Function

    '执行取数规则后的更新
    '执行规则后的清空工作；
    '执行规则后的dataFld的展开，如果有wiSeries的过渡；
    '执行规则后的显示，包括单行列表和多行汇总表
    Private Sub Rule_doAfterQry_(ByRef rule As ESCore11.cRuleQry, ByVal needFill As Boolean, ByVal fillNotMatched As Boolean, ByVal insBatch As String, _
                                    ByRef hFldCleared As Scripting.Dictionary, _
                                ByVal hasMatchRng As Boolean, ByRef matchRng As xlRng, _
                                    ByRef startR As Integer)
        ' hFldCleared is shared by all rules of one run and keyed by field name; startR is the
        ' first record index whose old data is still to be removed.
        Dim sDataFlds As String, oDestTab As xlTable
        Dim iDelStartCn As Integer
        Dim bFillCalculated As Boolean, bSingleRowMode As Boolean, lRecNum As Integer
        Dim sListConstFlds As String, sDataCFlds As String, eFillOp As ESCore11.Enum_RuleFillOp
        Dim ii As Integer

        With rule
            ' getInfo fills the locals by reference: data fields, fill operation, calculated
            ' fields, list constant fields and the two mode flags.
            Call .getInfo(sDataFlds, eFillOp, sDataCFlds, sListConstFlds, bFillCalculated, bSingleRowMode)
            ' Calculated fields are removed from the data field list, so they are neither cleared
            ' nor recorded as handled below.
            If Len(sDataCFlds) > 0 Then
                sDataFlds = PubWeb.f_setMinus(sDataFlds, sDataCFlds)
            End If

            oDestTab = m_oTabs.item(.DestTabLocalName)
            If Not needFill Then

                '1,没有填充数据，需要对其已有数据进行处理：
                '  1.1,如果这些数据列是覆盖性(Overwrite)模式；
                '  1.2,如果这些数据列是追加(Append)模式；
                If eFillOp = ESCore11.Enum_RuleFillOp.fillOp_Overwrite Or eFillOp = ESCore11.Enum_RuleFillOp.fillOp_Append Then
                    Dim vbTmp As Object
                    'hFldCleared存放在此rule之前被该rule的dataFields已经处理过的fields；
                    vbTmp = sDataFlds
                    ' The lookup uses the whole comma list as one key, while the loop at the end
                    ' adds single field names, so a multi-field list matches only if that exact
                    ' string was added as a key.
                    If Not hFldCleared.Exists(vbTmp) Then
                        sDataFlds = vbTmp
                        '清空dataField的内容；
                        Call moBaseBook.Rule_clearFlds(hFldCleared, oDestTab, sDataFlds, eFillOp, hasMatchRng, matchRng, 1, ESCore11.CESEnum_TabStyle.Tabstyle_List, True, sListConstFlds)
                        ' Drop-down lists tied to the same fields are cleared after their values.
                        Call moBaseBook.Rule_clearDD(oDestTab, sDataFlds, hasMatchRng, matchRng)
                    End If
                ElseIf (oDestTab.Style = CESEnum_TabStyle.Tabstyle_List Or oDestTab.Style = ESCore11.CESEnum_TabStyle.Tabstyle_Crosstab) And _
                Not .FillManner.HasMatchOp And .FillManner.ifDelRow Then

                    '这种类列表，可以采取DelRow的处理方式来清空已有的填充数据；
                    lRecNum = oDestTab.RecNum
                    ' Example for a List table: startR = 3, RecNum = 10, first field starting at
                    ' sheet row 5 gives iDelStartCn = 3 + 5 + 1 = 9, and 10 - 3 + 1 = 8 rows are
                    ' deleted from there; a Crosstab uses the column start and deletes columns.
                    If startR <= lRecNum Then
                        iDelStartCn = (startR + VB.IIf(oDestTab.Style = CESEnum_TabStyle.Tabstyle_List, oDestTab(1).rng.r1, oDestTab(1).rng.c1) + 1)
                        Call moBaseBook.delRC( _
                                                VB.IIf(oDestTab.Style = CESEnum_TabStyle.Tabstyle_List, "r", "c"), _
                                                lRecNum - startR + 1, iDelStartCn, oDestTab(1), _
                                                0, 0)
                    End If

                Else
                    ' When deleting rows is not allowed, data fields are cleared only if
                    ' ifClearDataFld is set, starting at startR rather than at record 1.
                    If .FillManner.ifClearDataFld Then
                        Call moBaseBook.Rule_clearFlds(hFldCleared, oDestTab, PubWeb.f_setMinus(sDataFlds, sDataCFlds), eFillOp, hasMatchRng, matchRng, startR, CESEnum_TabStyle.Tabstyle_Crosstab, False, sListConstFlds)
                    End If

                End If

            Else
                '已经有数据准备好，可以直接去展开数据了；
                If eFillOp = ESCore11.Enum_RuleFillOp.fillOp_Overwrite Or eFillOp = ESCore11.Enum_RuleFillOp.fillOp_Append Then
                    Dim vbTmp As Object
                    ' Both Append and Overwrite clear the fields once, from record 1, when the
                    ' list is not yet in hFldCleared; only Overwrite then calls showData_dd_.
                    If eFillOp = ESCore11.Enum_RuleFillOp.fillOp_Append Then
                        vbTmp = sDataFlds
                        If Not hFldCleared.Exists(vbTmp) Then
                            sDataFlds = vbTmp
                            Call moBaseBook.Rule_clearFlds(hFldCleared, oDestTab, PubWeb.f_setMinus(sDataFlds, sDataCFlds), eFillOp, hasMatchRng, matchRng, 1, ESCore11.CESEnum_TabStyle.Tabstyle_List, False, sListConstFlds)
                        End If
                    Else
                        vbTmp = sDataFlds
                        If Not hFldCleared.Exists(vbTmp) Then
                            sDataFlds = vbTmp
                            Call moBaseBook.Rule_clearFlds(hFldCleared, oDestTab, PubWeb.f_setMinus(sDataFlds, sDataCFlds), eFillOp, hasMatchRng, matchRng, 1, ESCore11.CESEnum_TabStyle.Tabstyle_List, False, sListConstFlds)
                        End If

                        moBaseBook.showData_dd_(True)
                    End If


                Else
                    ' Trigger rules of the filled fields are queued before the data is shown.
                    Call Rule_TriggerRule(PubWeb.f_setMinus(sDataFlds, sDataCFlds), oDestTab)

                    ' Single-style tables show one record directly; other styles split into the
                    ' match and no-match paths.
                    If oDestTab.Style = CESEnum_TabStyle.Tabstyle_single Then
                        moBaseBook.showData_1_(oDestTab, False, sDataFlds, sListConstFlds, sDataCFlds)
                    Else
                        '需要分别处理Match与NoMatch两种情况
                        If .FillManner.HasMatchOp Then
                            Call Rule_FillMatch_(rule, hFldCleared, hasMatchRng, matchRng, startR, insBatch, fillNotMatched)
                        Else
                            Call Rule_fillNoMatch_(rule, hFldCleared, startR)
                        End If
                    End If
                End If

            End If

            ' Each data field is recorded as handled. The Exists check matters because
            ' Scripting.Dictionary.Add raises an error for a key that is already present.
            Dim sflds() As String
            If Len(sDataFlds) > 0 Then
                sflds = Split(sDataFlds, ",")
                For ii = 0 To UBound(sflds)
                    If Not hFldCleared.Exists(sflds(ii)) Then
                        Call hFldCleared.Add(sflds(ii), 0)
                    End If
                Next ii
            End If
        End With

    End Sub

    ''' <summary>
    ''' Clears companion and constant fields, shows the fetched records from lStartR, then clears
    ''' any records left past them when rows are not deleted.
    ''' </summary>
    Private Sub Rule_fillNoMatch_(ByRef oRule As ESCore11.cRuleQry, ByRef hFldCleared As Scripting.Dictionary, ByRef lStartR As Integer)
        '清空已有的数据行，然后用Match_from的rng完全展开
        Dim sRngTab_On As String, eFillOp As ESCore11.Enum_RuleFillOp
        Dim sListConstFlds As String, sDataFlds As String, sRngCol_From As String, lRecNum As Integer
        With oRule
            Call .getInfo(sRngTab_On, eFillOp, sRngCol_From, sDataFlds, False, False, sListConstFlds)
        End With

        Dim oDestTab As xlTable
        oDestTab = m_oTabs.item(oRule.DestTabLocalName)
        Dim tmpTab As xlTable

        ' A cross table's field data sits in a companion table named "T" plus the table id plus
        ' "_0", e.g. tabId 12 gives "T12_0"; all of its fields are cleared from lStartR.
        If oDestTab.IsCross AndAlso oRule.FillManner.ifClearDataFld Then
            tmpTab = m_oTabs.item("T" & CStr(oDestTab.tabId) & "_0")
            Call moBaseBook.Rule_clearFlds(hFldCleared, tmpTab, tmpTab.fldsList, eFillOp, False, Nothing, lStartR, oDestTab.Style, False, "")
        End If
        If Len(sListConstFlds) > 0 AndAlso oRule.FillManner.ifClearDataFld Then
            Call moBaseBook.Rule_clearFlds(hFldCleared, oDestTab, sListConstFlds, eFillOp, False, Nothing, lStartR, CESEnum_TabStyle.Tabstyle_List, False, "")
        End If
        Call moBaseBook.showData_n_(oDestTab, False, sRngTab_On, sRngCol_From, lStartR, sDataFlds, 0, "", oRule.FillManner.ifDelRow)

        ' After display, if records still exist at or beyond lStartR and rows are not deleted, the
        ' range-table fields other than the source column are cleared from lStartR.
        lRecNum = oDestTab.RecNum
        If lStartR <= lRecNum Then
            If Not oRule.FillManner.ifDelRow AndAlso oRule.FillManner.ifClearDataFld Then
                Call moBaseBook.Rule_clearFlds(hFldCleared, oDestTab, PubWeb.f_setMinus(sRngTab_On, sRngCol_From), eFillOp, False, Nothing, lStartR, CESEnum_TabStyle.Tabstyle_List, False, "")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Clears target fields from record 1, inserts the batch, writes matched values, and, without a
    ''' manual range and with fillNotMatched set, appends unmatched records after the last one.
    ''' </summary>
    Private Sub Rule_FillMatch_(ByRef oRule As ESCore11.cRuleQry, _
                            ByRef hFldCleared As Scripting.Dictionary, _
                            ByVal bHasMatchRng As Boolean, ByRef manualFillRng As xlRng, _
                            ByRef lStartR As Long, _
                            ByVal sInsBatch As String, _
                            ByVal bFillNotMatched As Boolean)
        Dim sRng_to As String, sRng_from As String, bFillMode As ESCore11.Enum_RuleFillOp, sFlds As String
        Dim sRngTab_From As String

        Dim oDestTab As xlTable
        oDestTab = m_oTabs.item(oRule.DestTabLocalName)

        With oRule
            ' The eighth getInfo slot returns the source-table fields that are later appended with
            ' the unmatched rows.
            Call .getInfo(sRng_to, bFillMode, sFlds, sRng_from, False, False, , sRngTab_From)
            If .FillManner.ifClearDataFld Then
                ' The match fields in sFlds are kept; only the other target fields are cleared.
                Call moBaseBook.Rule_clearFlds(hFldCleared, oDestTab, PubWeb.f_setMinus(sRng_to, sFlds), bFillMode, bHasMatchRng, manualFillRng, 1, CESEnum_TabStyle.Tabstyle_List, False, "")
            End If
        End With

        If Len(sInsBatch) > 0 Then
            Call moBaseBook.Rule_insBatch(oDestTab, sInsBatch)

        End If
        Call moBaseBook.showData_match(oDestTab, False, sRng_to, True, sFlds, sRng_from, oRule.FillManner.ifClearDataFld)

        ' Only for a rule-wide fill: marked rows are dropped from the local DB, then unmatched
        ' records start after the highest record number, e.g. MaxRn = 7 gives lStartR = 8.
        If Not bHasMatchRng And bFillNotMatched Then
            Call moBaseBook.Rule_delMarkedInLocalDB(oDestTab)

            lStartR = oDestTab.MaxRn + 1
            Call moBaseBook.showData_n_(oDestTab, False, sRng_to & "," & sRngTab_From, sFlds, lStartR, sRng_from, 0, "", False)

        End If


    End Sub

    ''' <summary>
    ''' For each named field of t, appends its triggerRule text to the rule agent; an empty list
    ''' returns at once.
    ''' </summary>
    Private Sub Rule_TriggerRule(ByVal sFlds As String, ByRef t As xlTable)
        Dim flds() As String, i As Integer, f As xlField
        If Len(sFlds) = 0 Then Exit Sub
        flds = Split(sFlds, ",")
        For i = 0 To UBound(flds)
            f = t(flds(i))
            If Len(f.triggerRule) > 0 Then
                Call m_oRuleAgent.appendRules(f.triggerRule, False)

            End If
            f = Nothing
        Next i
    End Sub
    ''' <summary>
    ''' Result stays False for single-style tables and for a Nothing range. Only the range's
    ''' top-left cell is tested, and the answer is True when the field found there has an
    ''' "F&lt;id&gt;" key in t.
    ''' </summary>
    Friend Function Rule_rngInDestTab_(ByRef rng As xlRng, _
                                       ByRef t As xlTable) As Boolean
        Dim sheetId As Integer, r1 As Integer, c1 As Integer, fldId As Integer
        If t.Style = CESEnum_TabStyle.Tabstyle_single Then Exit Function
        If rng Is Nothing Then Exit Function
        sheetId = rng.sheetIdx
        r1 = rng.r1
        c1 = rng.c1
        If xlBook_CheckCellInFld(sheetId, r1, c1, r1, c1, fldId, "") Then
            If Not t("F" & CStr(fldId)) Is Nothing Then
                Rule_rngInDestTab_ = True

            End If
        End If
    End Function

    ''' <summary>
    ''' Wraps CheckCellInFld and returns its Boolean as Object. On a hit it outputs the field's id,
    ''' name and base type; on a miss id is 0, name is empty, and bt keeps its input value.
    ''' </summary>
    Private Function xlBook_CheckCellInFld(ByVal sheetId As Integer, _
                                            ByVal r1 As Integer, ByVal c1 As Integer, _
                                            ByVal r2 As Integer, ByVal c2 As Integer, _
                                            ByRef rtfId As Integer, ByRef rtfName As String, _
                                            Optional ByRef bt As ESCommon.CESEnum_BaseType = CESEnum_BaseType.esbReport, _
                                            Optional ByRef style As ESCore11.CESEnum_TabStyle = ESCore11.CESEnum_TabStyle.Tabstyle_single) As Object
        Dim oFld As xlField

        xlBook_CheckCellInFld = CheckCellInFld(sheetId, r1, c1, r2, c2, oFld, style)

        If Not oFld Is Nothing Then
            rtfId = oFld.fldId
            rtfName = oFld.FldName
            bt = oFld.BaseType
        Else
            rtfId = 0
            rtfName = ""
        End If

    End Function
    ''' <summary>
    ''' Scans tables in collection order, limited to t0's local name when t0 is given and always to
    ''' the same sheet. The first field whose rectangle overlaps r1..r2 by c1..c2 wins, and f and t0
    ''' are set to that field and table.
    ''' </summary>
    Friend Function CheckCellInFld(ByVal sheetId As Integer, ByVal r1 As Integer, ByVal c1 As Integer, _
                                   ByVal r2 As Integer, ByVal c2 As Integer, ByRef f As xlField, _
                                        Optional ByRef style As ESCore11.CESEnum_TabStyle = ESCore11.CESEnum_TabStyle.Tabstyle_single, _
                                        Optional ByRef t0 As xlTable = Nothing, Optional ByRef singleFld As Boolean = False) As Boolean

        Dim t As xlTable, i As Integer, k As Integer, leftFldNum As Integer
        Dim tmpf As xlField

        CheckCellInFld = False

        ' singleFld stays True when no field overlaps.
        singleFld = True
        For i = 1 To m_oTabs.Count
            t = m_oTabs.item(i)
            If Not t0 Is Nothing Then
                If t.LocalName <> t0.LocalName Then Continue For
            End If
            If t.SheetId <> sheetId Then Continue For
            leftFldNum = t.fieldNum

            For k = 1 To leftFldNum
                tmpf = t(k)
                ' Overlap test: field rows 3-5 and columns 2-4 against a query of rows 5-6,
                ' columns 4-6 gives 5<=5, 4<=4, 6>=3, 6>=2, so it counts as a hit.
                If r1 <= tmpf.rng.r2 And c1 <= tmpf.rng.c2 And _
                    r2 >= tmpf.rng.r1 And c2 >= tmpf.rng.c1 Then
                    CheckCellInFld = True
                    ' Inside a cross table, headMark 1 reports the cell as List style, 2 as Tree,
                    ' and anything else as Crosstab.
                    If t.Style = ESCore11.CESEnum_TabStyle.Tabstyle_Crosstab Then
                        If tmpf.headMark = 1 Then
                            style = CESEnum_TabStyle.Tabstyle_List
                        ElseIf tmpf.headMark = 2 Then
                            style = CESEnum_TabStyle.Tabstyle_Tree
                        Else
                            style = ESCore11.CESEnum_TabStyle.Tabstyle_Crosstab
                        End If
                    Else
                        style = t.Style
                    End If
                    f = t(k)
                    t0 = t
                    ' True only when the query rectangle lies wholly inside the field.
                    singleFld = r1 >= tmpf.rng.r1 And c1 >= tmpf.rng.c1 And r2 <= tmpf.rng.r2 And c2 <= tmpf.rng.c2
                    Exit Function

                End If
                tmpf = Nothing

            Next k
        Next i
    End Function

    ''' <summary>
    ''' Parses the XML and, for each child element, copies sheet data into the local DB: a leaf
    ''' element lists whole tables, and an element with children lists field ids of one table.
    ''' </summary>
    Friend Sub Rule_GetRepVar(ByVal repVarXml As String, Optional ByVal tId As Integer = 0, Optional ByVal hasMatchRng As Boolean = False, Optional ByRef rngLimit As xlRng = Nothing, Optional ByVal ruleExecCon As Boolean = False)
        'tId为0只是为了framework的兼容性，所以两个key表里的id不能重复，如果tId不为0，则只更新该key的表
        Dim repVars As System.Xml.XmlDocument, repVar As Xml.XmlElement, given() As String, tObjId As String, t As xlTable, flds As String, tabId As Integer
        Dim fldX As Xml.XmlElement, i As Integer, fld() As String, c As Integer, rn As Integer, fldLstA As String, fldLst As String
        If Len(repVarXml) = 0 Then Exit Sub
        '1,得到所有的key；
        repVars = New Xml.XmlDocument
        ' Clearing the resolver stops LoadXml from fetching external resources.
        repVars.XmlResolver = Nothing
        repVars.LoadXml(repVarXml)
        For Each repVar In repVars.DocumentElement.ChildNodes
            If repVar.ChildNodes.Count = 0 Then
                ' The id attribute may hold several table ids; the i-th space-separated word of
                ' the name attribute is used in the error for a missing table.
                given = Split(repVar.GetAttribute("id"), ",")

                For i = 0 To UBound(given)
                    tObjId = "T" & given(i)
                    If Not m_oTabs.exists(tObjId) Then
                        Err.Raise(-721, , publicCls.rmFunc(Global.ESWeb10.Resources.res.S01018, Split(repVar.GetAttribute("name"), " ")(i)))
                    End If
                    t = m_oTabs.item(tObjId)
                    Call moBaseBook.xl_2_localDb_1(t)

                Next i
            Else
                tabId = CInt(repVar.GetAttribute("id"))
                tObjId = "T" & CStr(tabId)

                flds = ""
                For Each fldX In repVar.ChildNodes
                    ' Field ids of 0 or less are skipped; the rest are collected as "F<id>".
                    If fldX.GetAttribute("id") > 0 Then PubWeb.f_appItemToList("F" & fldX.GetAttribute("id"), flds)
                Next

                If m_oTabs.exists(tObjId) Then
                    t = m_oTabs.item(tObjId)
                    ' Match-range limiting applies only when this table's id equals tId.
                    Call moBaseBook.xl_2_localDb_nx(t, flds, hasMatchRng And t.tabId = tId, rngLimit, ruleExecCon)

                Else
                    ' With no "T<id>" table, the parts "T<id>_0" to "T<id>_2" are tried in turn;
                    ' each takes the listed fields it holds, and those are removed from flds.
                    ' Example: F1 in _0 and F2,F3 in _1 gives "F1" then "F2,F3", and _2 is skipped
                    ' because flds is empty.
                    For c = 0 To 2

                        If Len(flds) > 0 Then

                            tObjId = "T" & CStr(tabId) & "_" & CStr(c)
                            If Not m_oTabs.exists(tObjId) Then
                                Err.Raise(-752, , publicCls.rmFunc(Global.ESWeb10.Resources.res.S01019, repVar.GetAttribute("name")))
                            End If
                            t = m_oTabs.item(tObjId)
                            '分析出来使用该表的key；
                            fld = Split(flds, ",")
                            rn = UBound(fld)
                            fldLstA = ""


                            For i = 0 To rn
                                fldLst = fld(i)
                                If Not t(fldLst) Is Nothing Then
                                    PubWeb.f_appItemToList(fldLst, fldLstA)
                                    flds = PubWeb.f_setMinus(flds, fldLst)
                                End If
                            Next i
                            If Len(fldLstA) > 0 Then
                                Call moBaseBook.xl_2_localDb_nx(t, fldLstA, hasMatchRng And t.tabId = tId, rngLimit, ruleExecCon)
                            End If
                        End If
                    Next c

                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' A new book gets removeEmpty; otherwise a read-only book gets immuneReadOnly; otherwise
    ''' openDo, plus openTemp when the book was temp-saved. Query rules matching that op are
    ''' appended to OpenDoRule, then rules triggered by the changed fields.
    ''' </summary>
    Public Shared Sub GetOpenDoRule_(ByRef RuleQrys As ESCore11.ESRules, thisBook As BookProp, tsNode As Xml.XmlElement, ByRef OpenDoRule As String, sChangedFlds As String)

        'OpenDo
        Dim op As String, rulenames As String
        op = VB.Switch(thisBook.IsNew, Enum_esRuleOp.removeEmpty, thisBook.IsReadOnly, Enum_esRuleOp.immuneReadOnly, True, Enum_esRuleOp.openDo & IIf(thisBook.WiIsTempSaved, "," & Enum_esRuleOp.openTemp, ""))
        rulenames = ""
        ESWeb10.Rules.GetQryRules(RuleQrys, OpenDoRule, op, rulenames)


        'Open 还得包括triggerRule的规则
        ESWeb10.Rules.GetRules(OpenDoRule, sChangedFlds, tsNode)
    End Sub
    ''' <summary>
    ''' Appends the id and name of each rule whose op list intersects op; ruleIds and ruleNames are
    ''' appended to, not reset.
    ''' </summary>
    Public Shared Sub GetQryRules(ByRef oRules As ESCore11.ESRules, ByRef ruleIds As String, ByVal op As String, Optional ByRef ruleNames As String = "")
        With oRules
            If .Count = 0 Then Exit Sub
            Dim i As Integer
            For i = 1 To .Count
                If PubWeb.f_hasIntersection(.Item(i).op, op) Then
                    PubWeb.f_appItemToList(.Item(i).RuleId, ruleIds)
                    PubWeb.f_appItemToList(.Item(i).RuleName, ruleNames)
                End If
            Next
        End With
    End Sub
    Public Shared Sub GetRules(ByRef rules As String, ByVal sChangedFlds As String, ByRef tsRoot As Xml.XmlElement)

        '触发及时取数规则
        '需判断字符串长度
        If sChangedFlds.Length > 0 Then
            Dim rulesnodesTrigger As Xml.XmlNodeList, flds() As String, fld As Xml.XmlElement, i As Integer
            '规范化sChangedFlds
            If sChangedFlds.IndexOf(":") > 0 Then
                flds = Split(sChangedFlds, ";")
                sChangedFlds = ""
                For i = 0 To UBound(flds)
                    PubWeb.f_appItemToList(Split(flds(i), ":")(1), sChangedFlds)
                Next
            End If

            ' Every "F" character is removed, not only leading ones.
            sChangedFlds = sChangedFlds.Replace("F", "")
            ' Selects fields whose @i appears in the comma-wrapped list and whose rules attribute
            ' is not empty; e.g. ",12,3," contains ",12,".
            rulesnodesTrigger = tsRoot.SelectNodes("t/f[contains('," & sChangedFlds & ",',concat(',',@i,','))  and @rules!='']")
            If rulesnodesTrigger.Count > 0 Then

                For Each fld In rulesnodesTrigger
                    PubWeb.f_appItemToList(fld.GetAttribute("rules"), rules)
                Next

            End If

        End If

    End Sub
    ''' <summary>
    ''' params holds comma-separated "sheet:row:col" items looked up as
    ''' arrV(sheet)(row)(col).item("v"). An "n" row or column takes thisR or thisC, and a row or
    ''' column range "a-b" joins its values with ":". Example: "0:2:n,1:3-5:4" with thisC = 7 yields
    ''' v(0,2,7) then v(1,3,4):v(1,4,4):v(1,5,4).
    ''' </summary>
    Public Shared Function getTreeParams(ByVal params As String, ByVal arrV As ArrayList, ByVal thisR As Integer, ByVal thisC As Integer) As String
        Dim param As String(), pms() As String, str As String, shIndex As Integer, Rn As String, Cn As String, i As Integer, j As Integer
        Dim r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer

        param = params.Split(New Char() {","c})

        str = ""
        For i = 0 To param.Length - 1

            pms = param(i).Split(New Char() {":"c})
            shIndex = CInt(pms(0)) : Rn = pms(1) : Cn = pms(2)
            If i > 0 Then str = str & ","
            ' When both row and column are "n", only the row is replaced.
            If Rn = "n" Or Cn = "n" Then    '需要循环的行列号名称为n
                '单个格的特殊情况：如果某格子的行或列号为n，就去该格子赋值

                If Rn = "n" Then
                    Rn = CStr(thisR)  '格子所在的行
                ElseIf Cn = "n" Then
                    Cn = CStr(thisC)  '格子所在的列
                End If
                str = str & arrV(shIndex)(Rn)(Cn).item("v")
            Else        '有具体的行列号或行列号范围
                ' A "-" at position 0 does not count as a range.
                If Rn.IndexOf("-") <= 0 And Cn.IndexOf("-") <= 0 Then    '字符串里面没包含'-',就是一个具体的数
                    str = str & arrV(shIndex)(Rn)(Cn).item("v")
                ElseIf Rn.IndexOf("-") > 0 Then
                    r1 = CInt(Rn.Substring(0, Rn.IndexOf("-")))
                    r2 = CInt(Rn.Substring(Rn.IndexOf("-") + 1, Rn.Length - Rn.IndexOf("-") - 1))
                    For j = r1 To r2
                        If j > r1 Then str = str & ":"
                        str = str & arrV(shIndex)(j)(Cn).item("v")
                    Next

                ElseIf Cn.IndexOf("-") > 0 Then
                    c1 = CInt(Cn.Substring(0, Cn.IndexOf("-")))
                    c2 = CInt(Cn.Substring(Cn.IndexOf("-") + 1, Cn.Length - Cn.IndexOf("-") - 1))
                    For j = c1 To c2
                        If j > c1 Then str = str & ":"
                        str = str & arrV(shIndex)(Rn)(j).item("v")
                    Next

                End If

            End If
        Next

        Return str
    End Function
    ''' <summary>
    ''' sheetNo is 1-based. For "r", insertNum rows of empty strings, each as wide as the sheet's
    ''' first row, are inserted at baseRC; otherwise insertNum empty cells are inserted at baseRC in
    ''' every row.
    ''' </summary>
    Private Sub expandArrV0(ByRef arrV As ArrayList, ByVal insertAt As String, ByVal sheetNo As Integer, ByVal baseRC As Integer, ByVal insertNum As Integer, _
                      ByVal match As Boolean, _
                     ByVal tpRoot As Xml.XmlElement, ByVal tId As Integer, ByRef fldLst As String)
        Dim sheetArr As ArrayList, addedStr As String
        Dim i As Integer
        Dim curArr As ArrayList
        sheetArr = arrV(sheetNo - 1)
        addedStr = ""
        ' A first row of 4 cells gives ",,," which splits into 4 empty strings.
        addedStr = addedStr.PadLeft(sheetArr(0).Count - 1, ",")
        Dim flds As Xml.XmlNodeList, fldX As Xml.XmlElement
        If insertAt.ToLower = "r" Then
            For i = 1 To insertNum
                curArr = New ArrayList()
                Call curArr.AddRange(Split(addedStr, ","))
                Call sheetArr.Insert(baseRC, curArr)
            Next i
        Else

            ' insertNum - 1 commas split into insertNum empty entries, so insertNum must be at
            ' least 1.
            addedStr = "".PadLeft(insertNum - 1, ",")
            For Each curArr In sheetArr
                Call curArr.InsertRange(baseRC, Split(addedStr, ","))
            Next

        End If
        If match Then

            ' With match set, ids of table tId's fields not already in fldLst are appended to it.
            flds = tpRoot.SelectNodes("ts/t/f[../@i='" & CStr(tId) & "' and not(contains('," & fldLst & ",',concat(',',@i,',')))]")
            For Each fldX In flds
                fldLst = fldLst & "," & fldX.GetAttribute("i")
            Next
        End If

    End Sub


End Class
