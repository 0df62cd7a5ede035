' Stand-in for ESCore11's server objects: cases and work items (ESM), templates (ESTmp), a
' template's tables and fields (ESxlTables), rules, queries, standard lists and trees, menus,
' notices and access control. Connecting stores the state; asking the server throws until the
' server's database stands behind it.

' Sign-in log, sessions and check-in: Sessions.vb; the tables of a template: Groups.vb.
Partial Public Class ESM
    Inherits ESServerObject
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState, Optional ByVal localConn As zenvoRia.cConnection = Nothing, Optional ByVal mode As Integer = 1)
        Attach(state, localConn)
    End Sub
    Public Function CaseOpen(ByVal rcId As String, ByRef wiId As Object, ByRef isReadOnly As Object, ByRef filter As Object, ByRef rtId As Object, ByRef filter2 As Object, ByRef docCreated As Object, ByRef kk As Object, ByRef wftId As Object, ByRef wftName As Object, ByRef piId As Object, ByRef lockFlds As Object, ByRef hideFlds As Object, ByRef changedFlds As Object, ByRef wiTempSaved As Object, ByRef isFirst As Object, ByRef logoutAfterCommit As Object, ByRef saveRetData As Object, ByRef wiReadOnly As Object, ByVal isNoticeOrLink As Boolean, ByVal noLock As Boolean) As Boolean
        Throw ServerPending()
    End Function
    Public Function caseNew(ByVal rtId As String, ByRef filter As Object, ByRef rcId As Object, ByRef wiId As Object, ByRef piId As Object, ByRef wftId As Object, ByRef wftName As Object, ByRef kk As Object, ByRef lockFlds As Object, ByRef hideFlds As Object, ByRef changedFlds As Object, ByVal fromLink As Boolean, ByVal linkPara As Object, ByVal userId As Integer, ByRef logoutAfterCommit As Object, ByVal initData As String) As Boolean
        Throw ServerPending()
    End Function
    Public Function CaseSave(ByVal kk As String, ByVal rtId As String, ByVal rcId As String, ByVal isNew As Boolean, ByVal wiId As String, ByVal wftId As Integer, ByVal wftName As String, ByVal saveTemp As Boolean, ByVal userId As Integer, ByRef note As Object, ByVal saveData As Object, ByRef newRcId As Object, ByVal keepLock As Boolean, ByRef savePrompt As Object, ByRef updId As Object, ByVal logPara As Object, ByVal quiet As Boolean, ByVal appPara As String, ByVal wiReadOnly As Boolean) As Boolean
        Throw ServerPending()
    End Function
    Public Function CaseDelete(ByVal rcId As String, ByVal rtId As Object, ByVal para As Object) As Boolean
        Throw ServerPending()
    End Function
    Public Function CheckOut(ByVal grpIds As Object, ByVal wiIds As Object, ByVal para As Object) As Boolean
        Throw ServerPending()
    End Function
    Public Function checkoutState(ByVal rcId As String, ByVal wiId As String, ByVal sesId As String, ByRef checkedOut As Object) As Boolean
        Throw ServerPending()
    End Function
    Public Function CheckNextWfts(ByVal kk As String, ByVal rtId As String, ByVal rcId As String, ByVal piId As Object, ByVal wftId As Object, ByRef nextWftsXml As Object) As Boolean
        Throw ServerPending()
    End Function
    Public Function BackWorkItem(ByVal wiId As String, ByRef nextTaskUsers As Object, ByVal rcId As String, ByVal rtId As String, ByVal kk As String, ByVal saveRetData As Object, ByRef atBeginning As Object) As Boolean
        Throw ServerPending()
    End Function
    Public Function MarkOpen(ByVal rcId As String, ByVal wiId As String, ByRef continueFor As Object, ByVal force As Boolean, ByVal mode As Integer) As Boolean
        Throw ServerPending()
    End Function
    Public Function RepearWorkItem(ByVal wiId As String, ByVal mode As Object, ByVal note As String) As Boolean
        Throw ServerPending()
    End Function
    Public Function ReleaseWorkItem(ByVal wiId As String) As Boolean
        Throw ServerPending()
    End Function
    Public Function Undo(ByVal wiId As String, ByVal para1 As Object, ByVal para2 As Object, ByVal mode As Object, ByVal note As String, ByVal quiet As Boolean, ByVal para3 As Object) As Boolean
        Throw ServerPending()
    End Function
    Public Function DeleteProc(ByVal wiId As String, ByVal para1 As Object, ByVal para2 As Object) As Boolean
        Throw ServerPending()
    End Function
    Public Function GetCurrentMsgNum(ByVal userId As Integer, ByVal lastTime As Object, ByRef msg As Object) As Integer
        Throw ServerPending()
    End Function
    Public Function GetLinkCaseRcId(ByVal rcId As String, ByVal para As Object, ByVal paraCount As Integer, ByVal linkRtId As String, ByRef linkRcId As Object, ByRef hasTmpAcl As Object, ByVal linkEditMode As Integer) As Boolean
        Throw ServerPending()
    End Function
    Public Function GetTmpAcl_withUser(ByVal rtId As String, ByVal userId As Integer, ByVal acl As Enum_TmpAcl) As Boolean
        Throw ServerPending()
    End Function
    Public Function GetFpTmp(ByVal field As ESxlField, ByVal isNew As Boolean, ByVal wiId As String, ByVal rtfValue As String, ByRef users As Object, ByRef fpTmps As Object) As Boolean
        Throw ServerPending()
    End Function
    Public Function picToLocal(ByVal picNo As String) As String
        Throw ServerPending()
    End Function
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
    Public PopWinOnSave As Integer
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

Public Class ESTmp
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
    Public Function GetOne(ByVal rtId As String, Optional ByVal mode As Integer = 0) As Boolean
        Throw ServerPending()
    End Function
    Public Function GetOne_Local(ByVal rtId As String, ByVal localConn As zenvoRia.cConnection) As Boolean
        Throw ServerPending()
    End Function
    Public Function GetProp_Local(ByVal localConn As zenvoRia.cConnection, ByVal rtId As String) As Boolean
        Throw ServerPending()
    End Function
    Public Function GetCss(ByVal rtId As String) As String
        Throw ServerPending()
    End Function
    Public Function GetTmpFile(ByVal rtId As String, ByVal path As String, ByVal fileName As String, ByVal para1 As Object, ByVal para2 As Object, ByRef urlName As Object, ByVal overwrite As Boolean, ByVal mode As Integer) As Boolean
        Throw ServerPending()
    End Function
    Public Function GetAcl(ByVal rtId As String, ByVal para As Object) As Boolean
        Throw ServerPending()
    End Function
    Public Function GetDesigners(ByVal rtId As String, ByVal para As Object) As Boolean
        Throw ServerPending()
    End Function
    Public Function SetDesigners(ByVal rtId As String, ByVal para As Object) As Boolean
        Throw ServerPending()
    End Function
End Class

Public Class ESTmpClass_2
    Inherits ESTmp
End Class

' The template classes (folders), each with Id, SuperId and Name.
Public Class ESTmpClass
    Inherits ESList(Of Object)
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Function GetAll(ByVal superId As Integer, ByVal withTmps As Boolean) As Boolean
        Throw ServerPending()
    End Function
End Class

Public Structure CESType_FilterTmp
    Dim rtClassId As String
    Dim userId As Integer
    Dim canDesign As Boolean
    Dim canFill As Integer
End Structure

Public Class ESTmps
    Inherits ESList(Of ESTmp)
    Protected mFilter As CESType_FilterTmp
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Sub setFilter(ByVal filter As CESType_FilterTmp)
        mFilter = filter
    End Sub
    Public Function GetAll() As Boolean
        Throw ServerPending()
    End Function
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

Public Class ESxlField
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
    Public Function UpdFilterSpec(ByVal fldId As Integer, ByVal filter As String, ByVal rtId As String, ByRef value As Object, Optional ByVal forTree As Boolean = False, Optional ByVal para As Object = Nothing, Optional ByRef newExp As ESExpression = Nothing) As String
        Throw ServerPending()
    End Function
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
    Public Function GetData(ByVal userId As Integer, ByVal filter As Object, ByVal rcId As String, ByVal tId As Integer, ByVal maxCount As Integer, ByVal page As Integer, ByVal fromTab As String, ByVal showFlds As String, ByVal wiState As Object, ByVal wiState1 As Object, ByVal para As String, ByVal flds As String, ByVal orderByFld As String, ByVal orderBy As Integer, ByRef recordCount As Object, ByVal para2 As String) As ESCommon.IRecordset
        Throw ServerPending()
    End Function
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
    Public Function GenerateXML(ByVal forWeb As Boolean, ByVal wftId As Object, ByVal dataXml As String, ByVal rtId As String, ByVal needInitial As String) As Object
        Throw ServerPending()
    End Function
    Public Function ReplaceFilterFlds(ByVal filter As Object, ByVal forLocal As Boolean) As String
        Throw ServerPending()
    End Function
    Public Function canExportRep(ByVal userId As Integer, ByVal rtId As String, ByRef hasDel As Object, ByRef hasMove As Object, ByVal quiet As Boolean) As Boolean
        Throw ServerPending()
    End Function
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

Public Class cRuleQry
    Public RuleId As String
    Public RuleName As String
    Public op As String
    Public appMenu As String
    Public DestTabLocalName As String
    Public InputVars As String
    Public FillManner As New cRuleFillManner
    Public Sub getInfo(ByRef dataFlds As Object, ByRef fillOp As Object, Optional ByRef dataCFlds As Object = Nothing, Optional ByRef listConstFlds As Object = Nothing, Optional ByRef fillCalculated As Object = Nothing, Optional ByRef singleRowMode As Object = Nothing, Optional ByRef constFlds As Object = Nothing, Optional ByRef fromTab As Object = Nothing)
        Throw New NotImplementedException("The application server stand-in does not serve this call yet.")
    End Sub
End Class

Public Structure CESType_FilterRule
    Dim rtIds As String
    Dim RuleType As Integer
    Dim wftId As Integer
    Dim op As String
End Structure

Public Class ESRules
    Inherits ESList(Of cRuleQry)
    Protected mFilter As CESType_FilterRule
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Sub setFilter(ByVal filter As CESType_FilterRule)
        mFilter = filter
    End Sub
    Public Function GetAll(Optional ByVal withDetail As Boolean = True) As Boolean
        Throw ServerPending()
    End Function
    Public Function GetAllRuleQrys(ByVal localConn As zenvoRia.cConnection) As Boolean
        Throw ServerPending()
    End Function
End Class

Public Class ESRuleAgent
    Inherits ESServerObject
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState, Optional ByVal localConn As zenvoRia.cConnection = Nothing)
        Attach(state, localConn)
    End Sub
    Public Sub initForApply(ByVal rtId As String, ByVal userId As Integer, ByVal rcId As String, ByVal kk As String, ByVal wftName As String, ByVal tabsProp As Object, Optional ByVal rule As Object = Nothing)
        Throw ServerPending()
    End Sub
    Public Function ApplySimple(ByVal filter As String, Optional ByVal para1 As Object = Nothing, Optional ByVal para2 As Object = Nothing, Optional ByVal start As Integer = 0, Optional ByVal page As Integer = 1, Optional ByVal s1 As String = "", Optional ByVal s2 As String = "", Optional ByVal s3 As String = "", Optional ByVal mode As Integer = 0) As ESCommon.IRecordset
        Throw ServerPending()
    End Function
    Public Function getRepVar(ByVal cond As String) As String
        Throw ServerPending()
    End Function
    Public Sub appendRules(ByVal ruleIds As String, ByVal runNow As Boolean)
        Throw ServerPending()
    End Sub
    ' The next queued rule and the XML of the book values it reads; False when none is left.
    Public Function NextRule(ByRef rule As cRuleQry, ByRef repVars As String) As Boolean
        Throw ServerPending()
    End Function
    ' Runs the rule's query into the local database; True when it found data to fill.
    Public Function ExecRule(ByVal rule As cRuleQry, ByVal inputRoot As System.Xml.XmlElement, ByVal isManual As Boolean, ByRef insBatch As String) As Boolean
        Throw ServerPending()
    End Function
    Public Function ExpandTableForWeb(ByRef tpXml As Object, ByVal tabId As Integer, ByRef newDom As Object, ByVal printProp As Object, ByVal n As Integer, ByVal insertFlag As String, ByVal fromRc As Integer, ByRef lastRc As Object, Optional ByVal para As String = "") As Boolean
        Throw ServerPending()
    End Function
End Class

Public Class ESRuleAgentClass
    Inherits ESRuleAgent
End Class

Public Class ESwfTask
    Inherits ESServerObject
    Public flag As CESEnum_wftaskCoManner
    Public noTempSave As Boolean
    Public canReturn As Boolean
    Public saveCaption As String = ""
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Function GetOne(ByVal wftId As Integer, ByVal para As Object, ByVal withDetail As Boolean) As Boolean
        Throw ServerPending()
    End Function
End Class

Public Class ESACMgr
    Inherits ESServerObject
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState, Optional ByVal localConn As zenvoRia.cConnection = Nothing)
        Attach(state, localConn)
    End Sub
    Public Function UserTmpAcl(ByVal userId As Integer, ByVal rtId As String, ByRef canExport As Object, ByRef canPrint As Object, ByVal quiet As Boolean) As Boolean
        Throw ServerPending()
    End Function
End Class

Public Class ESACMgrClass
    Inherits ESACMgr
End Class

Public Class ESSheetProps
    Inherits ESServerObject
    Public Prop As Object
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Sub init(ByVal rtId As String, ByVal printType As Short)
        Throw ServerPending()
    End Sub
    Public Sub Load()
        Throw ServerPending()
    End Sub
End Class

Partial Public Class ESStdAutoId
    Inherits ESServerObject
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
End Class

Public Class ESAgentSet
    Inherits ESServerObject
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Sub GetClients(ByVal userId As Integer, ByRef rtIds As Object)
        Throw ServerPending()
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

Public Class ESWorkItems
    Inherits ESServerObject
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Function GetList(ByVal userId As Integer, ByVal state As CESEnum_wiState, ByVal para As Object, ByVal pageSize As Integer, ByVal page As Integer, ByVal showFlds As String, ByVal orderByFld As String, ByVal orderBy As Integer, ByVal replacerId As Object, ByRef recordCount As Object, ByVal filter As String, ByVal para2 As String, ByVal mode As Integer) As ESCommon.IRecordset
        Throw ServerPending()
    End Function
End Class

Public Class ESWorkItem
    Inherits ESServerObject
    Public RcId As String
    Public rtId As String
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Function GetOne(ByVal wiId As String, ByVal para As Object) As Boolean
        Throw ServerPending()
    End Function
End Class

Public Class ESProcInst
    Inherits ESServerObject
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Function getSchedule(ByVal wiId As String, ByRef schedule As Object, ByRef msg As Object, ByVal mode As Integer) As Boolean
        Throw ServerPending()
    End Function
End Class

Public Class ESRepCase
    Inherits ESServerObject
    Public rtId As String
    Public FillUser As String
    Public fillDate As Object
    Public Sub connect(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Function GetOne(ByVal rcId As String) As Boolean
        Throw ServerPending()
    End Function
    Public Function checkState(ByVal rcId As String, ByVal para1 As Object, ByVal para2 As Object, ByVal para3 As Object, ByRef canEdit As Object, ByRef repName As Object, ByRef desc As Object, ByVal userId As Integer, ByRef editByLocker As Object) As Boolean
        Throw ServerPending()
    End Function
    Public Function openLock(ByVal rcId As String, ByVal mode As Integer) As Boolean
        Throw ServerPending()
    End Function
    Public Function setPrintTime(ByVal rcId As String) As Boolean
        Throw ServerPending()
    End Function
End Class

Public Class ESRepCaseClass
    Inherits ESRepCase
End Class

Public Class ESNotice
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
    Public Function GetOne(ByVal mode As Integer, ByVal id As String) As Boolean
        Throw ServerPending()
    End Function
End Class

Public Class ESNoticeClass
    Inherits ESNotice
End Class

Public Class ESNoticeList
    Inherits ESList(Of ESNotice)
    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        Attach(state, Nothing)
    End Sub
    Public Function GetAll(ByVal mode As Integer, ByVal validDays As Integer, ByVal filter As String) As Boolean
        Throw ServerPending()
    End Function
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

Public Class ESQry
    Inherits ESList(Of ESQryFld)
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
    Public Function GetOne(ByVal objType As Integer, ByVal id As Object, ByVal userId As Integer, ByVal withFlds As Boolean) As Boolean
        Throw ServerPending()
    End Function
    Public Function GetData(ByVal rtId As Integer, ByVal start As Integer, ByVal page As Integer, ByVal filter As String, ByVal grpFilter As String, ByVal distinct As Boolean, ByVal cols As String, ByVal orderBy As String, ByVal maxCount As Integer, ByVal fldId As Integer, ByVal para As String, ByVal mode As Integer) As ESCommon.IRecordset
        Throw ServerPending()
    End Function
    Public Function getTxTFile(ByVal exportPara As String, ByVal filePath As String, ByVal exportAll As Boolean) As Boolean
        Throw ServerPending()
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

Public Class ESStdList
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
    Public Function GetOne(ByVal by As Integer, ByVal key As Object) As Boolean
        Throw ServerPending()
    End Function
    Public Function Execute(ByVal expSpec As String, ByVal pageSize As Integer, ByVal page As Integer, ByVal grpFilter As String, ByVal filter As String, ByVal rtId As String, ByVal kk As String, ByVal localConn As zenvoRia.cConnection, ByVal orderByFld As String, ByVal orderBy As Integer, ByRef start As Object, ByVal para As String) As ESCommon.IRecordset
        Throw ServerPending()
    End Function
    Public Function ExecuteGrp(ByVal expSpec As String, ByVal pageSize As Integer, ByVal page As Integer, ByVal para As Object, ByVal rtId As String, ByVal kk As String, ByVal localConn As zenvoRia.cConnection, ByVal filter As String) As ESCommon.IRecordset
        Throw ServerPending()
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

Public Class ESStdTree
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
    Public Function GetOne(ByVal by As Integer, ByVal key As Object) As Boolean
        Throw ServerPending()
    End Function
    Public Function Execute(ByVal rtId As String, ByVal kk As String) As ESCommon.IRecordset
        Throw ServerPending()
    End Function
    Public Function CreateLocalData(ByVal localConn As zenvoRia.cConnection, ByVal dba As Object, ByVal mode As Integer, ByRef dataRs As Object) As Boolean
        Throw ServerPending()
    End Function
End Class

Public Class ESExpression
End Class
