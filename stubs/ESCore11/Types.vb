' Stand-in for ESCore11's server objects: cases and work items (ESM), templates (ESTmp), a
' template's tables and fields (ESxlTables), rules, queries, standard lists and trees, menus,
' notices and access control. Connecting stores the state.

' Sign-in log, sessions and check-in: Sessions.vb; the tables of a template: Groups.vb.
Partial Public Class ESM
    Inherits ESServerObject
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState, Optional ByVal localConn As zenvoRia.cConnection = Nothing, Optional ByVal mode As Integer = 1)
        Attach(state, localConn)
    End Sub
    ' The case tables of the session's local database: drop-down lists (case_dd), the cells
    ' they bind to (case_dd_rf) and their values (case_dd_v), the case's pictures and files.
    Public Sub CreateLocalTabs()
        For Each sql As String In New String() {
            "create table if not exists case_dd (kk text, cboName text, waiting integer, canEdit integer)",
            "create table if not exists case_dd_rf (kk text, rttId integer, rtfId integer, rn integer, cn integer, cboName text)",
            "create table if not exists case_dd_v (kk text, cboName text, v text)",
            "create table if not exists case_pic (kk text, no text, state integer, name text, type text, path text, rtfId integer, sh integer, r integer, c integer)",
            "create table if not exists case_link (kk text, no text, state integer, name text, type text, path text, rtfId integer, sh integer, r integer, c integer, display text, fileName text)"}
            mLocal.Execute(sql)
        Next
    End Sub
End Class

Public Class ESMClass
    Inherits ESM
End Class

' A template's settings as the book reads them.
Public Class ESTmpProp
    Public makeWeb As Integer
    Public LockFormula As Integer
    Public PromptPrint As Integer
    Public PromptNext As Integer
    Public NoSaveNoPrint As Boolean
    Public WebFillable As Integer
    Public PopWinOnSave As Boolean
    Public canDownLoad As Boolean
End Class

Public Structure CESType_TmpDesigner
    Dim userId As Integer
    Dim userName As String
    Dim r As Boolean
    Dim w As Boolean
    Dim Map As Boolean
    Dim Dgn As Boolean
End Structure

Partial Public Class ESTmp
    Inherits ESServerObject
    Public rtId As String
    Public rtName As String
    Public RtNo As String
    Public version As String
    Public qryOnly As Boolean
    Public className As String
    Public classFullName As String
    Public CreUName As String
    Public UpdUName As String
    Public UpdTime As Object
    Public Prop As New ESTmpProp
    Public Acl As New ESTmpAcl
    Public designers As New ESList(Of CESType_TmpDesigner)
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState, Optional ByVal localConn As zenvoRia.cConnection = Nothing)
        Attach(state, localConn)
    End Sub
End Class

Public Class ESTmpClass_2
    Inherits ESTmp
End Class

' The template classes (folders), each with Id, SuperId and Name.
Partial Public Class ESTmpClass
    Inherits ESList(Of Object)
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

Public Structure CESType_FilterTmp
    Dim rtClassId As String
    Dim userId As Integer
    Dim canDesign As Boolean
    Dim canFill As Integer
End Structure

Partial Public Class ESTmps
    Inherits ESList(Of ESTmp)
    Protected mFilter As CESType_FilterTmp
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Sub setFilter(ByVal filter As CESType_FilterTmp)
        mFilter = filter
    End Sub
End Class

Public Class ESTmpsClass
    Inherits ESTmps
End Class

' One access-control entry of a template, for a role (AuthType 0) or a user (1).
Public Class ESTmpAci
    Public authId As Integer
    Public AuthType As Integer
    Public roleId As Integer
    Public roleName As String
    Public userId As Integer
    Public userName As String
    Public deptIds As String
    Public deptNames As String
    Public deptScope As Integer
    Public C As Boolean
    Public U As Boolean
    Public D As Boolean
    Public r As Boolean
    Public Prt As Boolean
    Public saveLocal As Boolean
    Public Export As Boolean
    Public readScope As Integer
    Public partInProc As Integer
    Public fillBySub As Integer
    Public fillBySuper As Integer
    Public fldsEditable As String
    Public fldsHidden As String
    Public selfUpd As Integer
    Public byFlds As String
    Public expSpec As String
    Public expDesc As String
End Class

Public Class ESTmpAcl
    Inherits ESList(Of ESTmpAci)
End Class

' A standard list a field may take its values from.
Public Structure CesFldStdList
    Dim stdId As Integer
    Dim stdType As CESEnum_StdType
    Dim stdName As String
    Dim stdFilter As String
    Dim stdFilterSpec As String
    Dim StdMia As Integer
    Dim ListGrpSpec As String
    Dim treeSeparateFill As Boolean
    Dim multiSelList As Boolean
    Dim ListFill As String
End Structure

Public Class ESxlFldStdList
    Inherits ESList(Of CesFldStdList)
    ' The first list of the given type whose name is the given one; an empty list when none is.
    Public Function FindByName(ByVal stdName As String, ByVal stdType As CESEnum_StdType) As CesFldStdList
        For Each s As CesFldStdList In Me
            If s.stdName = stdName AndAlso s.stdType = stdType Then Return s
        Next
        Return Nothing
    End Function
End Class

Partial Public Class ESxlField
    Inherits ESServerObject
    Public Id As Integer
    Public Name As String
    Public [Alias] As String
    Public BaseType As Integer
    Public HeadMark As Integer
    Public hasFormula As Boolean
    Public NotNull As Boolean
    Public IsIdentity As Boolean
    Public IsFindFld As Boolean
    Public Prompt As String
    Public linkType As Enum_LinkType
    Public linkRtId As String
    Public linkRtName As String
    Public linkUrl As String
    Public linkPara As String
    Public linkEditMode As Integer
    Public treeSeparateFill As Boolean
    Public stdId As String
    Public stdType As CESEnum_StdType
    Public stdName As String
    Public stdFilter As String
    Public stdFilterSpec As String
    Public StdMia As Integer
    Public ListGrpSpec As String
    Public ListFill As String
    Public NoClear As Boolean
    Public isMerge As Boolean
    Public multiSelList As Boolean
    Public FldStdList As New ESxlFldStdList
    Public OpCondSpec As String
    Public IsUrl As Boolean
    Public InputFingerPrint As Boolean
    Public RtnTypeOnFpMatched As CESEnum_RtnTypeOnFpMatched
    Public RtnOnFpMatched As String
    Public RtnOnFpMatchFail As String
    Public ScopeOfFpMatch As CESEnum_ScopeOfFpMatch
    Public RtfIdForFpMatch As Integer
    Public FldMeanForFpMatch As CESEnum_FldMeanForFpMatch
    Public l As Integer
    Public SheetId As Integer
    Public Rf As Integer
    Public Cf As Integer
    Public Rt As Integer
    Public Ct As Integer
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

' GetGrpTree: Groups.vb.
Partial Public Class ESxlTable
    Inherits ESServerObject
    Public Id As Integer
    Public Name As String
    Public [Alias] As String
    Public SheetId As Integer
    Public style As CESEnum_TabStyle
    Public ExtRightward As Boolean
    Public ExtDownward As Boolean
    Public Fields As New ESList(Of ESxlField)
End Class

Public Structure CESType_FilterXlTable
    Dim createdOnly As Integer
End Structure

' The tables of a template, by position or by local name ("T" & id).
Partial Public Class ESxlTables
    Inherits ESList(Of ESxlTable)
    Public TabsProp As Object
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState, Optional ByVal localConn As zenvoRia.cConnection = Nothing)
        Attach(state, localConn)
    End Sub
End Class

Public Class ESxlTablesClass
    Inherits ESxlTables
End Class

' How a query rule fills its destination.
Public Class cRuleFillManner
    Public HasMatchOp As Boolean
    Public ifDelRow As Boolean
    Public ifClearDataFld As Boolean
End Class

Partial Public Class cRuleQry
    Public RuleId As String
    Public RuleName As String
    Public op As String
    Public appMenu As String
    Public DestTabLocalName As String
    Public InputVars As String
    Public FillManner As New cRuleFillManner
End Class

Public Structure CESType_FilterRule
    Dim rtIds As String
    Dim RuleType As Integer
    Dim wftId As Integer
    Dim op As String
End Structure

Partial Public Class ESRules
    Inherits ESList(Of cRuleQry)
    Protected mFilter As CESType_FilterRule
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Sub setFilter(ByVal filter As CESType_FilterRule)
        mFilter = filter
    End Sub
End Class

Partial Public Class ESRuleAgent
    Inherits ESServerObject
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState, Optional ByVal localConn As zenvoRia.cConnection = Nothing)
        Attach(state, localConn)
    End Sub
End Class

Public Class ESRuleAgentClass
    Inherits ESRuleAgent
End Class

Partial Public Class ESwfTask
    Inherits ESServerObject
    Public flag As CESEnum_wftaskCoManner
    Public noTempSave As Boolean
    Public canReturn As Boolean
    Public saveCaption As String = ""
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

Partial Public Class ESACMgr
    Inherits ESServerObject
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState, Optional ByVal localConn As zenvoRia.cConnection = Nothing)
        Attach(state, localConn)
    End Sub
End Class

Public Class ESACMgrClass
    Inherits ESACMgr
End Class

Partial Public Class ESSheetProps
    Inherits ESServerObject
    Public Prop As Object
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

Partial Public Class ESStdAutoId
    Inherits ESServerObject
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

' GetClients: Menus.vb.
Partial Public Class ESAgentSet
    Inherits ESServerObject
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

Public Structure CESType_ESMenuItem
    Dim Id As String
    Dim Name As String
    Dim menu As Integer
    Dim menuPath As String
    Dim hasGrp As Boolean
    Dim itmType As String
    Dim objType As Integer
    Dim path As String
End Structure

' The menus: Menus.vb.
Partial Public Class ESMenu
    Inherits ESList(Of CESType_ESMenuItem)
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

' Lists: WorkItems.vb, Queries.vb, Notices.vb.
Partial Public Class ESWorkItems
    Inherits ESServerObject
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

' GetOne: WorkItems.vb.
Partial Public Class ESWorkItem
    Inherits ESServerObject
    Public RcId As String
    Public rtId As String
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

' Lists: WorkItems.vb, Queries.vb, Notices.vb.
Partial Public Class ESProcInst
    Inherits ESServerObject
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

' Lists: WorkItems.vb, Queries.vb, Notices.vb.
Partial Public Class ESRepCase
    Inherits ESServerObject
    Public rtId As String
    Public FillUser As String
    Public fillDate As Object
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

Public Class ESRepCaseClass
    Inherits ESRepCase
End Class

' Lists: WorkItems.vb, Queries.vb, Notices.vb.
Partial Public Class ESNotice
    Inherits ESServerObject
    Public Id As String
    Public RcId As String
    Public DB As String
    Public Title As String
    Public content As String
    Public CreTime As Date
    Public ValidDates As Integer
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

Public Class ESNoticeClass
    Inherits ESNotice
End Class

' Lists: WorkItems.vb, Queries.vb, Notices.vb.
Partial Public Class ESNoticeList
    Inherits ESList(Of ESNotice)
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

Public Class ESNoticeListClass
    Inherits ESNoticeList
End Class

Public Structure CESType_StdDs
    Dim dtId As Integer
    Dim dtName As String
    Dim dsType As Integer
End Structure

Public Class ESQryFld
    Public FldId As Integer
    Public FldName As String
    Public BaseType As Integer
End Class

' Lists: WorkItems.vb, Queries.vb, Notices.vb.
Partial Public Class ESQry
    Inherits ESList(Of ESQryFld)
    Public Id As Integer
    Public bExport As Boolean
    Public ds As CESType_StdDs
    Protected mName As String
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Function Name() As String
        Return mName
    End Function
    Public Function fld(ByVal index As Object) As ESQryFld
        Return Item(index)
    End Function
End Class

Public Class ESQryClass
    Inherits ESQry
End Class

Public Structure CESType_ListFld
    Dim FldId As Integer
    Dim FldName As String
    Dim dispName As String
    Dim BaseType As Integer
    Dim Hidden As Boolean
    Dim TreeId As Integer
    Dim TreeFldId As Integer
    Dim RealName As String
    Dim isGrp As Boolean
    Dim isReturnText As Boolean
End Structure

Partial Public Class ESStdList
    Inherits ESList(Of CESType_ListFld)
    Public ds As CESType_StdDs
    Public expSpec As String
    Public hasGrp As Boolean
    Public GrpType As Integer
    Public showByFilter As Boolean
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Function CountListFld() As Integer
        Return Count
    End Function
    Public Function ListFld(ByVal index As Integer) As CESType_ListFld
        Return Item(index)
    End Function
End Class

Public Structure CESType_StdValItem
    Dim key As String
    Dim val As String
    Dim fkey As String
End Structure

Public Class ESStdValSet
    Inherits ESList(Of CESType_StdValItem)
End Class

Partial Public Class ESStdTree
    Inherits ESServerObject
    Public Id As Integer
    Public codeLen As String
    Public leafOnly As Boolean
    Public mia As Boolean
    Public multiSelect As Boolean
    Public style As CESEnum_TreeStyle
    Public ds As CESType_StdDs
    Public valSet As New ESStdValSet
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

Public Class ESExpression
End Class
