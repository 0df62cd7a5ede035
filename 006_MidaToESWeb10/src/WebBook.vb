' Builds the XML data behind a case's web form on top of the ESCore11 COM objects. NewBook opens
' or creates the case and loads the template through TmpInstance_. It then assembles a <tp> root
' holding the css and field specs, and ProcView_ marks that root with lock, hide, css, format and
' rule-input details before a BaseBook is returned. The template, its tables and its rule queries
' are loaded once and cached in m_oTmp, m_oESTabs and m_oRuleQrys. MakeTpRoot_, GetLinkFlds,
' dealMenu and GetTreeInfo read those caches, so TmpInstance_ must run before them. NewBook
' reports failures through errNumber and errDesc instead of throwing, while dealMenu, dealRuleMenu
' and GetTreeInfo fill hashtables that describe button states and tree specs for the client.
Imports System.Runtime.InteropServices
Imports MidaTo.ESWeb10.ES
Imports MidaTo.ESWeb10.inc
Imports System.Xml

Partial Public Class WebBook

   ''' <summary>
   ''' Last error code from NewBook; ResetErr_ sets it to 0 and errDesc to empty at the start of
   ''' every NewBook call, so 0 after a call means no failure was recorded.
   ''' </summary>
   Public errNumber As Integer
   Public errDesc As String

   ''' <summary>
   ''' hashtable for button info
   ''' the key is the button name
   ''' </summary>
   Public maMenus As New Collections.Hashtable()

   ''' <summary>
   ''' hashtable for all elements in maDtDocRule
   ''' 是从服务器维护的RulesMenu
   ''' 获取过来的，格式为：true|false|ruleId1,ruleId2... 
   ''' </summary>
   Public maRuleMenus As New Collections.Hashtable()

   Public WorkDir As String

   ''' <summary>
   ''' ESTmp.GetOne  includes rule-query to server, so, we need a  thisConn
   ''' </summary>
   Private thisConn As connInfo
   Private m_oDba As ESCommon.IDBAccessor

   Private DBPub As ESCommon.DBPub = New ESCommon.DBPubClass
   Private m_oEm As ESCore11.ESM = New ESCore11.ESMClass
   Private m_oTmp As ESCore11.ESTmp 'maintains only ONE instance, should use method TmpInstance_ on using this
   Private m_oESTabs As ESCore11.ESxlTables
   Private m_oFlds As Scripting.Dictionary = New Scripting.DictionaryClass
   Private m_oRuleQrys As ESCore11.ESRules
   Private Const cstEmpty = "&nbsp;"
   Private m_oRule As New Rules
   Private maSheetInfo As Collections.ArrayList


#Region "constructors, destructors, connections"
   ''' <summary>
   ''' thisConn is stored first, and its conn is replaced by localConn when one is given, so that
   ''' connESM_ connects ESM and the local accessor over that connection.
   ''' </summary>
   Sub New(ByRef conn As connInfo, ByRef localConn As zenvoRia.cConnection)
      MyBase.New()
      thisConn = conn
      If Not localConn Is Nothing Then
         thisConn.conn = localConn
      End If
      connESM_()
   End Sub

   ''' <summary>
   ''' Rebuilds a BaseBook from saved BookData without reopening the case, then refreshes its
   ''' BookProp from the template, which loads the template caches on the first call.
   ''' </summary>
   Public Function loadFromSession(ByRef thisBookData As BookData) As BaseBook
      Dim oThisBook As New BaseBook(thisConn, thisBookData, False)
      SetThisBookPropOnTmp_(oThisBook.BookProp)
      loadFromSession = oThisBook
   End Function

   Private Sub ResetErr_()
      errNumber = 0
      errDesc = ""
   End Sub
   Private Sub pushErr_(ByVal num As Integer, ByVal desc As String)
      errNumber = num
      errDesc = desc
   End Sub

   ''' <summary>
   ''' ESM must be connected here because NewBook calls CaseOpen and caseNew on it, and m_oDba is
   ''' the accessor that case_FillPropFromLocal_ queries.
   ''' </summary>
   Private Sub connESM_()
      m_oEm.connect(thisConn.m_state, thisConn.conn, 1)
      m_oDba = DBPub.CreateDBA_Local(thisConn.conn)
   End Sub

#End Region


#Region "NewBook"

   ''' <summary>
   ''' Returns Nothing with errNumber and errDesc set on any failure. Errors raised with Err.Raise
   ''' inside the helpers surface as exceptions and are caught at the end of this method.
   ''' </summary>
   Public Function NewBook(ByRef thisBook As BookProp, Optional ByVal userId As Integer = 0, Optional ByVal lastRepref As String = "", Optional ByVal lastKK As String = "", _
   Optional ByVal TransPara As Collections.Hashtable = Nothing) As BaseBook
      ResetErr_()
      Dim retBaseBook As BaseBook = Nothing
      Dim filter As String = ""  'filter is never used in acllow.asp
      Dim relatedCaseIds As String = ""
      Dim relatedWis As String = ""
      Dim wfr As String = ""
      Dim bTempSaved As Boolean
      Dim printProp As String
      Dim inputsRoot As System.Xml.XmlElement
      Try
         ' A work item id or case id means an existing case, which is opened; with both empty a
         ' new case is created and thisBook is marked IsNew, which ProcTransData_, GetWiTaskInfo_
         ' and the BaseBook flag below depend on.
         If (Not thisBook.WiId = "") Or (Not thisBook.RcId = "") Then
            If Not m_oEm.CaseOpen(thisBook.RcId, thisBook.WiId, thisBook.IsReadOnly, filter, _
                  thisBook.RtId, filter, bTempSaved, thisBook.kk, _
                  thisBook.wftId, thisBook.wftName, thisBook.piId, relatedCaseIds, relatedWis, wfr, _
                  thisBook.WiIsTempSaved, thisBook.isFirst, thisBook.bLogoutAfterCommit, thisBook.bSaveRetData, thisBook.bWiIsReadOnly, _
                  thisBook.IsNotice Or thisBook.IsLink, False) Then
               ' The ESM error is copied into this object's error fields, so the caller reads
               ' errNumber and errDesc rather than catching an exception.
               pushErr_(m_oEm.errNumber, m_oEm.errDescription)
               Return retBaseBook
            End If
         Else
            If Not m_oEm.caseNew(thisBook.RtId, filter, thisBook.RcId, thisBook.WiId, thisBook.piId, thisBook.wftId, thisBook.wftName, thisBook.kk, relatedCaseIds, _
               relatedWis, wfr, False, Nothing, userId, thisBook.bLogoutAfterCommit, "") Then
               pushErr_(m_oEm.errNumber, m_oEm.errDescription)
               Return retBaseBook
            End If
            thisBook.IsNew = True
         End If

         ' Loads and caches the template, tables and rule queries for RtId and copies name, number
         ' and version onto thisBook; every later step reads these caches.
         SetThisBookPropOnTmp_(thisBook)
         ' A template saved without the web page format option cannot be rendered, so this case
         ' stops with error -190.
         If m_oTmp.Prop.makeWeb = 0 Then
            pushErr_(-190, "保存模板时未选择[生成web页格式]，请重新保存模板。")
            Return retBaseBook
         End If
         GetWiTaskInfo_(thisBook)
         Dim bNoClearDetail As Boolean = False
         ' wfr is passed ByRef as the changed-fields list, so noClear and TransData can extend
         ' what CaseOpen or caseNew returned before it reaches BaseBook.
         ProcTransData_(thisBook, wfr, lastRepref, lastKK, bNoClearDetail, TransPara)

         'TP(web页格式) records the web page format and fields spec in tpRoot and tsNode
         Dim TpRoot As System.Xml.XmlElement = Nothing
         MakeTpRoot_(TpRoot, thisBook)

         Dim ndsBackup As System.Xml.XmlElement = Nothing

         ' XmlElement is a reference type, so ndsBackup points to the same element that ProcView_
         ' changes below, not to a copy.
         ndsBackup = TpRoot

         If thisBook.Visible Then
            ' Manual and menu rule strings are only gathered when the case can be edited; a
            ' read-only case keeps whatever RulesManul and RulesMenu already held.
            If Not thisBook.IsReadOnly Then
               GetRulesManul_(thisBook.RulesManul)
               GetRulesMenu_(thisBook.RulesMenu)
            End If
            'ProcView_ calls ACMgr to see whether can print, canread, cando Opinion.
            ProcView_(thisBook, TpRoot, printProp, inputsRoot, bNoClearDetail, relatedCaseIds, relatedWis)
         End If

         ' The flag passed after inputsRoot is False only for a new case whose detail is cleared;
         ' for example IsNew True with bNoClearDetail False gives Not (True AndAlso True), which
         ' is False.
         retBaseBook = New BaseBook(TpRoot, thisBook, thisConn, printProp, inputsRoot, Not (thisBook.IsNew AndAlso Not bNoClearDetail), wfr)
         If Not retBaseBook Is Nothing Then
            retBaseBook.moTpRootOld = ndsBackup
         End If

      Catch exp As COMException
         ' COM failures keep their HRESULT as errNumber, and the description is prefixed with the
         ' failing type and method name.
         pushErr_(exp.ErrorCode, exp.TargetSite.DeclaringType.FullName & "." & exp.TargetSite.Name & ": " & exp.Message)
         Return retBaseBook
      Catch e As Exception
         ' Any other exception is reported under the fixed code -201 with only its message.
         pushErr_(-201, e.Message)
         Return retBaseBook
      End Try
      Return retBaseBook
   End Function
   ''' <summary>
   ''' SetThisBookPropOnTmp_ runs first because MakeTpRoot_ reads m_oTmp and m_oESTabs, which are
   ''' only filled by TmpInstance_.
   ''' </summary>
   Public Sub MakeTpRoot(ByRef TpRoot As System.Xml.XmlElement, ByVal thisBook As BookProp)
      SetThisBookPropOnTmp_(thisBook)
      MakeTpRoot_(TpRoot, thisBook)
   End Sub

   ''' <summary>
   ''' RulesManul is left unchanged unless both parts come back non-empty, in which case it becomes
   ''' "manual|menu".
   ''' </summary>
   Private Sub GetRulesManul_(ByRef RulesManul As String)
      If m_oRuleQrys.Count = 0 Then Exit Sub

      'related to app-rules
      Dim RuleManul As String = ""
      Dim RuleMenu As String = ""
      Rules.GetQryRules(m_oRuleQrys, RuleManul, 0, RuleMenu)
      If RuleManul.Length = 0 Then Exit Sub
      If RuleMenu.Length = 0 Then Exit Sub
      RulesManul = RuleManul & "|" & RuleMenu
   End Sub

   Private Sub GetRulesMenu_(ByRef RulesMenu As String)
      If m_oRuleQrys.Count = 0 Then Exit Sub
      'related to app-rules
      Dim RulesMenuIds As String = ""
      Dim RulesMenuNames As String = ""
      ' ESRules is indexed from 1. A rule is kept only when PubWeb.f_itemExists(0, op, ",") holds
      ' and appMenu is set; its id and name are then added to two lists separated by ",".
      For itemCount As Integer = 1 To m_oRuleQrys.Count
         If PubWeb.f_itemExists(0, m_oRuleQrys.Item(itemCount).op, ",") Then
            If CType(m_oRuleQrys.Item(itemCount), ESCore11.ESRuleQry).appMenu Then
               PubWeb.f_appItemToList(m_oRuleQrys.Item(itemCount).RuleId, RulesMenuIds, ",")
               PubWeb.f_appItemToList(m_oRuleQrys.Item(itemCount).RuleName, RulesMenuNames, ",")
            End If
         End If
      Next

      If RulesMenuIds.Length = 0 Then Exit Sub
      If RulesMenuNames.Length = 0 Then Exit Sub
      ' The result has the form "ids|names", with ids and names in matching order. RulesMenu stays
      ' untouched when no rule qualifies.
      RulesMenu = RulesMenuIds & "|" & RulesMenuNames
   End Sub

   ''' <summary>
   ''' Example: RtId "12" with template version 3 gives fn "12.3". LockFormula becomes True for any
   ''' nonzero template setting.
   ''' </summary>
   Private Sub SetThisBookPropOnTmp_(ByRef thisBook As BookProp)
      TmpInstance_(thisBook)
      thisBook.RtName = m_oTmp.rtName
      thisBook.RtNo = m_oTmp.RtNo
      thisBook.version = m_oTmp.version
      thisBook.fn = thisBook.RtId & "." & thisBook.version
      thisBook.QryOnly = m_oTmp.qryOnly
      thisBook.LockFormula = (m_oTmp.Prop.LockFormula <> 0)
   End Sub
   Private Sub ProcTransData_(ByVal thisBook As BookProp, ByRef sChangedFlds As String, ByVal lastRepref As String, ByVal lastKK As String, _
      ByRef bNoClearDetail As Boolean, ByVal TransPara As Collections.Hashtable)
      ' Fields are kept from the previous case only when a new, non-link case reuses the same
      ' template as lastRepref and a previous kk is given; noClear then sets bNoClearDetail and
      ' may add to sChangedFlds.
      If (Not thisBook.IsLink) And thisBook.IsNew Then
         If Not lastRepref Is Nothing Then
            If Not lastKK Is Nothing Then
               If lastRepref = thisBook.RtId Then
                  If lastKK.Length > 0 Then
                     noClear(lastKK, thisBook.kk, bNoClearDetail, sChangedFlds)
                  End If
               End If
            End If
         End If
      End If
      ' Transferred data is applied only when the book is flagged for it and a parameter table was
      ' actually passed.
      If thisBook.hasTransData Then
         If Not TransPara Is Nothing Then
            TransData(TransPara, sChangedFlds, thisBook.kk)
         End If
      End If
   End Sub

   Private Sub GetWiTaskInfo_(ByRef thisBook As BookProp)
      ' Task details apply only to an editable work item. GetOne failing raises an error, which
      ' NewBook's handler turns into errNumber and errDesc.
      If Not (thisBook.WiId = "") And (Not thisBook.IsReadOnly) Then
         Dim oESTask As New ESCore11.ESwfTask
         oESTask.connect(thisConn.m_state)
         If oESTask.GetOne(thisBook.wftId, Nothing, True) = False Then
            Err.Raise(oESTask.errNumber, , oESTask.errDescription)
         End If

         ' Any task flag other than 1 allows saving the work item temporarily; dealMenu hides that
         ' button when CanSaveTempWi is False or NoTempSave is True.
         If oESTask.flag <> 1 Then
            thisBook.CanSaveTempWi = True
         End If
         If oESTask.noTempSave Then
            thisBook.NoTempSave = True
         End If
         ' Returning a work item needs an existing case, a task that allows return, and isFirst
         ' not equal to 2.
         If Not thisBook.IsNew And oESTask.canReturn And thisBook.isFirst <> 2 Then
            thisBook.CanUntreadWi = True
         End If
         If Not thisBook.IsNew Then
            ' For an opened case, the work item counts as new only if it was not previously saved
            ' temporarily.
            thisBook.IsNewWi = Not thisBook.WiIsTempSaved
         End If

         If oESTask.saveCaption.Length > 0 Then
            thisBook.BtnSaveCaption = oESTask.saveCaption
         End If

         ' The COM task object is released explicitly once its values have been copied onto
         ' thisBook.
         PubWeb.ReleaseComObject(oESTask)
      End If
   End Sub

   Private Function TmpInstance_(ByVal thisBook As BookProp) As ESCore11.ESTmp
      '应确保返回OK
      If m_oTmp Is Nothing Then
         m_oTmp = New ESCore11.ESTmp
         If Not m_oTmp.GetOne_Local(thisBook.RtId, thisConn.conn) Then Err.Raise(m_oTmp.errNumber, , m_oTmp.errDescription)
         If Not m_oTmp.GetProp_Local(thisConn.conn, thisBook.RtId) Then Err.Raise(m_oTmp.errNumber, , m_oTmp.errDescription)

         m_oESTabs = New ESCore11.ESxlTables
         m_oESTabs.connect(thisConn.m_state, thisConn.conn)
         If Not m_oESTabs.GetAll(thisBook.RtId, thisConn.conn, True) Then Err.Raise(m_oESTabs.errNumber, , m_oESTabs.errDescription)

         m_oRuleQrys = New ESCore11.ESRules()
         m_oRuleQrys.conn(thisConn.m_state)
         ' Rule queries are filtered to this template and rule type 0, and narrowed to the
         ' workflow task only when wftId is positive.
         Dim rlFilter As ESCore11.CESType_FilterRule = Nothing
         rlFilter.rtIds = thisBook.RtId
         rlFilter.RuleType = 0
         If thisBook.wftId > 0 Then rlFilter.wftId = thisBook.wftId
         m_oRuleQrys.setFilter(rlFilter)
         If Not m_oRuleQrys.GetAllRuleQrys(thisConn.conn) Then Err.Raise(m_oRuleQrys.errNumber, , m_oRuleQrys.errDescription)
      End If
      Return m_oTmp
   End Function

   ''' <summary>
   ''' Raises an error when the template has no stored css. Otherwise TpRoot becomes &lt;tp&gt;
   ''' holding the css document element followed by the ts element built from the tables.
   ''' </summary>
   Private Sub MakeTpRoot_(ByRef TpRoot As System.Xml.XmlElement, ByVal thisBook As BookProp)
      Dim oTmp As New ESCore11.ESTmp
      Dim Css As String
      oTmp.conn(thisConn.m_state, Nothing)
      Css = oTmp.GetCss(thisBook.RtId)
      If Len(Css) = 0 Then
         Err.Raise(-1, , "模板格式未保存过。")
      End If

      Dim docCss As New System.Xml.XmlDocument
      Dim ndCss As System.Xml.XmlElement
      docCss.LoadXml(Css)
      ndCss = docCss.DocumentElement

      ' TpRoot is created by docCss but never made its document element, so reloading docCss with
      ' retXml below leaves the css subtree already under TpRoot intact.
      TpRoot = docCss.CreateElement("tp")
      TpRoot.AppendChild(ndCss)

      ' The print and next prompt attributes are added only when the template cache is loaded;
      ' GenerateXML below needs m_oESTabs from the same load.
      If Not m_oTmp Is Nothing Then
         TpRoot.SetAttribute("popprint", m_oTmp.Prop.PromptPrint)
         TpRoot.SetAttribute("popNext", m_oTmp.Prop.PromptNext)
      End If

      Dim fldIdsHasAutoIdBeforeSave As String = ""
      Dim caseJson As String = case_FillPropFromLocal_(thisBook.RtId, fldIdsHasAutoIdBeforeSave)
      ' The fill properties stored locally for this template are fed to GenerateXML; when no row
      ' exists, both caseJson and the id list are empty.
      Dim retXml As String = m_oESTabs.GenerateXML(True, thisBook.wftId, caseJson, thisBook.RtId, fldIdsHasAutoIdBeforeSave).xml

      Dim ndTs As System.Xml.XmlElement
      docCss.LoadXml(retXml)
      ndTs = docCss.DocumentElement
      TpRoot.AppendChild(ndTs)

      ' Tree parameters are attached only for a visible book, matching NewBook, which runs
      ' ProcView_ only in that case.
      If thisBook.Visible Then
         GetTreeParas(ndTs, thisBook.RtId)
      End If
   End Sub
   ''' <summary>
   ''' Reads the Rt_FillProp row for rtId; column 1 is returned as caseJson and column 4 goes to the
   ''' ByRef id list. With no row both stay empty.
   ''' </summary>
   Private Function case_FillPropFromLocal_(ByVal rtId As String, ByRef fldIdsHasAutoIdBeforeSave As String) As String
      '1: caseJson
      '2: fldIdsHasAutoIdBeforeSave
      Dim caseJson As String = ""
      Dim dbCols(1) As ESCommon.CESType_dbCol
      DBPub.SetDbCol(dbCols(1), rtId, "rtId")
      Dim recS As ESCommon.IRecordset = m_oDba.SelectTable("Rt_FillProp", "*", dbCols)
      If Not recS.EOF Then
         caseJson = recS.Fields(1)
         fldIdsHasAutoIdBeforeSave = recS.Fields(4)
      End If
      Return caseJson
   End Function

   ''' <summary>
   ''' Collects field ids from parameters whose paramsymbol is 7 and from every rtts/t/f element,
   ''' and stores them comma-separated in oFNode's tpara attribute. If neither yields an id, tpara
   ''' is not set.
   ''' </summary>
   Private Sub SetFNodeTPara(ByVal sSpec As String, ByVal oFNode As System.Xml.XmlElement)
      Dim oSubPNode, oParamFNode, oTFNode As System.Xml.XmlElement
      Dim doc_ts As New System.Xml.XmlDocument
      Dim ndTs As System.Xml.XmlElement
      Dim sTPara As String = ""
      doc_ts.LoadXml(sSpec)
      ndTs = doc_ts.DocumentElement
      'get paramsymbols
      oSubPNode = ndTs.SelectSingleNode("params")
      If Not oSubPNode Is Nothing Then
         Dim oParamFNodes As System.Xml.XmlNodeList
         oParamFNodes = oSubPNode.SelectNodes("*[@paramsymbol=" & 7 & "]")
         For Each oParamFNode In oParamFNodes
            PubWeb.f_appItemToList(GetRtfIdInPara_(oParamFNode.GetAttribute("paramname")), sTPara, ",")
         Next
      End If
      Dim nodes As XmlNodeList = ndTs.SelectNodes("rtts/t/f")
      If nodes.Count > 0 Then
         For Each oTFNode In nodes
            PubWeb.f_appItemToList(oTFNode.GetAttribute("id"), sTPara, ",")
         Next
      End If

      'set tpara value
      If sTPara.Length > 0 Then
         oFNode.SetAttribute("tpara", sTPara)
      End If
   End Sub

   ''' <summary>
   ''' Example: "&lt;F12&gt;" loses its first and last characters to become "F12", then the leading
   ''' F to become "12". A plain "12" is returned unchanged.
   ''' </summary>
   Private Function GetRtfIdInPara_(ByVal s As String) As String
      If s.StartsWith("<") Then
         s = s.Substring(1, s.Length - 2)
      End If
      If s.StartsWith("F") Then
         s = s.Substring(1)
      End If
      Return s
   End Function

   ''' <summary>
   ''' The result is a detached &lt;rc&gt; element with a &lt;d&gt; child for ops, plus the links
   ''' and pics filled from kk.
   ''' </summary>
   Private Sub MakeRcRoot_(ByRef RcRoot As System.Xml.XmlElement, ByVal kk As String)
      Dim odRoot As System.Xml.XmlElement
      Dim oDoc As New System.Xml.XmlDocument
      RcRoot = oDoc.CreateElement("rc")
      odRoot = NewNode(RcRoot, "d")
      MakeRcRoot_ops(odRoot, kk)
      MakeRcRoot_links(RcRoot, kk)
      MakeRcRoot_pics(RcRoot, kk)
   End Sub

   ''' <summary>
   ''' atts is read as name/value pairs; for example NewNode(p, "x", "a", "1", "b", "2") appends
   ''' &lt;x a="1" b="2"/&gt; to p and returns it.
   ''' </summary>
   Private Function NewNode(ByRef PNode As System.Xml.XmlElement, ByVal tag As String, ByVal ParamArray atts() As Object) As System.Xml.XmlElement
      Dim oDoc As System.Xml.XmlDocument
      Dim ndName As System.Xml.XmlElement
      Dim nCC As Integer
      Dim ATTc As Integer
      oDoc = PNode.OwnerDocument
      ndName = oDoc.CreateElement(tag)
      PNode.AppendChild(ndName)
      nCC = atts.GetLength(0)
      If nCC = 0 Then
         Return ndName
      End If
      nCC = nCC / 2
      With ndName
         For ATTc = 0 To nCC - 1
            .SetAttribute(atts(ATTc * 2), atts(ATTc * 2 + 1))
         Next
      End With
      Return ndName
   End Function

   ''' <summary>
   ''' The ACL call sets canPrintCase. The print format is loaded only when printing is allowed, so
   ''' printProp stays unset otherwise.
   ''' </summary>
   Public Sub ProcView_(ByRef thisBook As BookProp, ByRef tpRoot As System.Xml.XmlElement, ByRef printProp As String, _
      ByRef inputsRoot As System.Xml.XmlElement, ByVal bNoClearDetail As Boolean, _
       ByVal sLockFlds As String, ByVal sHideFlds As String)
      Dim oESACMgr As New ESCore11.ESACMgr
      oESACMgr.connect(thisConn.m_state, Nothing)
      If Not oESACMgr.UserTmpAcl(thisConn.m_state.userId, thisBook.RtId, Nothing, thisBook.canPrintCase, False) Then
         Err.Raise(oESACMgr.errNumber, , oESACMgr.errDescription)
      End If

      '获取打印格式
      If thisBook.canPrintCase Then
         Dim oSheetProps As New ESCore11.ESSheetProps
         oSheetProps.conn(thisConn.m_state)
         oSheetProps.init(thisBook.RtId, 0)
         oSheetProps.Load()
         If Not oSheetProps.Prop Is Nothing Then
            printProp = oSheetProps.Prop.xml
         End If
         oSheetProps = Nothing
      End If

      Dim ndTs, ndCss, ndCharts, ndBk As System.Xml.XmlElement

      ' The ts element carries one f per field under each t; the steps below mark those f elements
      ' in place with attributes s, xl and st.
      ndTs = tpRoot.SelectSingleNode("ts")

      ' NewBook passes the relatedCaseIds and relatedWis it received from CaseOpen or caseNew as
      ' sLockFlds and sHideFlds here.
      case_setArea(ndTs, sLockFlds, sHideFlds, thisBook.IsReadOnly)

      ndCss = tpRoot.SelectSingleNode("WebContent/css")

      If Not ndCss Is Nothing Then
         setFldCss(ndTs, ndCss)
      End If

      ndCharts = tpRoot.SelectSingleNode("WebContent/charts")
      ndBk = tpRoot.SelectSingleNode("WebContent/bk")
      If Not ndCharts Is Nothing Then
         setSheetToNo(ndCharts, ndBk)
      End If

      ' Field formats are applied only to editable books; css areas, charts, rule inputs and link
      ' fields are handled in both cases.
      If Not thisBook.IsReadOnly Then
         Dim ndStsRoot As System.Xml.XmlElement = tpRoot.SelectSingleNode("WebContent/sts")
         setFldFormat(ndStsRoot, ndTs)
      End If

      'get Input
      GetInputParaInRules(inputsRoot)

      'get LinkFlds
      thisBook.LinkFlds = GetLinkFlds()
   End Sub

   ''' <summary>
   ''' Walks every field of every cached table, both indexed from 1, and returns the comma-separated
   ''' ids of those with a nonzero linkType.
   ''' </summary>
   Private Function GetLinkFlds() As String
      Dim nTabC, nFldC As Integer
      Dim tab As ESCore11.ESxlTable
      Dim fld As ESCore11.ESxlField
      Dim retFlds As String = ""
      For nTabC = 1 To m_oESTabs.Count
         tab = m_oESTabs.Item(nTabC)
         For nFldC = 1 To tab.Fields.Count
            fld = tab.Fields.Item(nFldC)
            If Not fld.linkType = 0 Then
               inc.pubfunc.f_appItemToList(fld.Id, retFlds, ",", False)
            End If
         Next
      Next
      Return retFlds
   End Function

   ''' <summary>
   ''' Locked fields get s=-1, but only when the book is editable; hidden fields get s=-3 whatever
   ''' the read-only state. Hiding runs second, so a field in both lists ends up -3.
   ''' </summary>
   Private Sub case_setArea(ByRef tsNode As System.Xml.XmlElement, ByVal sLockFlds As String, ByVal sHiddenFlds As String, ByVal isReadOnly As Boolean)
      'sHideFlds is like:付款人账号:255;
      Dim aryHideName As Array
      Dim sHideFldsIds As String = ","
      Dim nodes As System.Xml.XmlNodeList
      Dim ndF As System.Xml.XmlElement
      Dim nFC As Integer
      If Not isReadOnly Then
         If Not sLockFlds Is Nothing Then
            If sLockFlds.Length > 0 Then
               ' Wrapping both the list and each @i in commas makes the match exact: with
               ' sLockFlds "3,7", field 3 matches ",3," but field 37 does not.
               nodes = tsNode.SelectNodes("t/f[contains('," & sLockFlds & ",',concat(',',@i,','))]")
               For Each ndF In nodes
                  ndF.SetAttribute("s", -1)
               Next
            End If
         End If
      End If

      If Not sHiddenFlds Is Nothing Then
         If sHiddenFlds.Length > 0 Then
            aryHideName = sHiddenFlds.Split(";")
            If aryHideName.Length > 0 Then
               For nFC = 0 To aryHideName.Length - 1
                  If CType(aryHideName(nFC), String).Length > 0 Then
                     ' Keeps the text after the first colon of each entry; for example
                     ' "付款人账号:255;" yields 255, so the list becomes ",255,". Entries without a
                     ' colon are kept whole, because IndexOf returns -1.
                     sHideFldsIds &= CType(aryHideName(nFC), String).Substring(CType(aryHideName(nFC), String).IndexOf(":") + 1) & ","
                  End If
               Next
            End If

            nodes = tsNode.SelectNodes("t/f[contains('" & sHideFldsIds & "',concat(',',@i,','))]")
            For Each ndF In nodes
               ndF.SetAttribute("s", -3)
            Next
         End If
      End If
   End Sub

   ''' <summary>
   ''' Each css xl element that has a non-empty flds list stamps its id as the xl attribute on every
   ''' matching ts field. Ids with no matching field are skipped.
   ''' </summary>
   Private Sub setFldCss(ByRef tsNode As System.Xml.XmlElement, ByRef cssNode As System.Xml.XmlElement)
      If Not cssNode Is Nothing Then
         Dim nodes As XmlNodeList
         Dim ndXl, ndF As XmlElement
         Dim Area, sFlds As String
         Dim s() As String
         Dim cC, nC As Integer
         Area = ""
         nodes = cssNode.SelectNodes("xl[@flds!='']")
         For Each ndXl In nodes
            Area = ndXl.Attributes("id").Value
            sFlds = ndXl.GetAttribute("flds")
            s = sFlds.Split(",")
            cC = UBound(s)
            For nC = 0 To cC
               ndF = tsNode.SelectSingleNode("t/f[@i='" & s(nC) & "']")
               If Not ndF Is Nothing Then
                  ndF.SetAttribute("xl", Area)
               End If
            Next
         Next
      End If
   End Sub

   ''' <summary>
   ''' Like setFldCss, but for sts/st elements: each listed field gets the st id as its st
   ''' attribute. If a field appears in several lists, the last st processed wins.
   ''' </summary>
   Private Sub setFldFormat(ByRef stsRoot As System.Xml.XmlElement, ByRef tsNode As System.Xml.XmlElement)
      Dim nodes As XmlNodeList
      Dim ndSt, ndF As XmlElement
      Dim st, sFlds As String
      Dim s As Object
      Dim cC, nC As Integer
      st = ""

      If stsRoot Is Nothing Then
         Exit Sub
      End If

      nodes = stsRoot.SelectNodes("st[@flds!='']")
      For Each ndSt In nodes
         st = ndSt.Attributes("id").Value
         sFlds = ndSt.GetAttribute("flds")
         s = sFlds.Split(",")
         cC = UBound(s)
         For nC = 0 To cC
            ndF = tsNode.SelectSingleNode("t/f[@i='" & s(nC) & "']")
            If Not ndF Is Nothing Then
               ndF.SetAttribute("st", st)
            End If
         Next
      Next
   End Sub

   ''' <summary>
   ''' Always returns a new allInputVars root, with one InputVars group for each rule query that has
   ''' InputVars set.
   ''' </summary>
   Private Sub GetInputParaInRules(ByRef inputsRoot As System.Xml.XmlElement)
      Dim CC, nC, nUb, nPos As Integer
      Dim ndInputs, ndInput As System.Xml.XmlElement
      Dim ss As String
      Dim sName, sBT As String
      Dim oRuleQ As ESCore11.ESRuleQry
      Dim ruleQuerySQL As String = ""

      Dim thatXML As New System.Xml.XmlDocument()
      inputsRoot = thatXML.CreateElement("allInputVars")
      For CC = 1 To m_oRuleQrys.Count
         oRuleQ = m_oRuleQrys.Item(CC)
         With oRuleQ
            ss = .InputVars
            If Not ss = "" Then
               ndInputs = thatXML.CreateElement("InputVars")
               inputsRoot.AppendChild(ndInputs)
               ndInputs.SetAttribute("id", .RuleId)
               ndInputs.SetAttribute("rulename", .RuleName)
               Dim s As Object
               s = Split(ss, ",")
               nUb = UBound(s)
               For nC = 0 To nUb
                  ndInput = thatXML.CreateElement("InputVar")
                  ' Each item is read as name[type]; for example "amount[N]" gives name "amount"
                  ' and bt "N", using only the first character after the bracket. Items without
                  ' "[" are skipped.
                  nPos = InStr(1, s(nC), "[")
                  If nPos = 0 Then
                     Continue For
                  End If
                  sName = Mid(s(nC), 1, nPos - 1)
                  sBT = Mid(s(nC), nPos + 1, 1)
                  ndInput.SetAttribute("name", sName)
                  ndInput.SetAttribute("bt", sBT)
                  ndInputs.AppendChild(ndInput)
               Next
            End If
         End With
      Next
   End Sub

   Private Sub setSheetToNo(ByVal chartsNode As System.Xml.XmlElement, ByVal bkNode As System.Xml.XmlElement)
   End Sub
#End Region


#Region "Properties"

   Private Function testIsReadOnly() As Boolean
      Return True
   End Function

#End Region


#Region "Menus"

   Public Enum clickedBtnSave
      notClicked = 0
      clicked
   End Enum

   ''' <summary>
   ''' maMenus.Add throws on an existing key, so this expects maMenus not to hold these buttons yet.
   ''' Entries set to "show" only change buttons already present.
   ''' </summary>
   Public Sub dealMenu(ByVal thisBook As BookProp)
      If thisBook.IsReadOnly Then
         dealMenu_hideAllBtn()
      Else
         If thisBook.QryOnly Then
            dealMenu_hideAllBtn()
            If maMenus.ContainsKey("btnQry") Then
               maMenus.Item("btnQry") = "show"
            End If
         Else
            ' For an editable, non-query book, the query button is hidden, and the temp-save and
            ' return buttons are hidden unless the work item allows them.
            maMenus.Add("btnQry", "hidden")
            If thisBook.WiId <> "" Then
               If Not thisBook.CanSaveTempWi Or thisBook.NoTempSave Then
                  maMenus.Add("btnSaveTempWi", "hidden")
               End If

               If Not thisBook.CanUntreadWi Then
                  maMenus.Add("btnUntreadWi", "hidden")
               End If
            Else
               maMenus.Add("btnSaveTempWi", "hidden")
               maMenus.Add("btnUntreadWi", "hidden")
            End If
         End If

         '12.2.2改过，不再maMenus.Add("btnAppRules", "hidden")
         If thisBook.hasRulesManual Then
            ' With manual rules the button is shown only if already listed. Without them it is
            ' disabled: the indexer sets it when btnQry is present, and Add inserts it otherwise.
            If maMenus.ContainsKey("btnAppRules") Then
               maMenus.Item("btnAppRules") = "show"
            End If
         Else
            If maMenus.ContainsKey("btnQry") Then
               maMenus.Item("btnAppRules") = "disable"
            Else
               maMenus.Add("btnAppRules", "disable")
            End If
         End If
      End If

      ' m_oTmp must already be loaded by TmpInstance_. Printing is disabled when not allowed, or
      ' when the template forbids printing an unsaved new case.
      If Not thisBook.canPrintCase Or (m_oTmp.Prop.NoSaveNoPrint And thisBook.IsNew) Then
         maMenus.Add("tbtn_print", "disable")
         maMenus.Add("tbtn_print_preview", "disable")
         maMenus.Add("tbtn_print_custom", "disable")
      End If
      If thisBook.WiId = "" Then
         maMenus.Add("btnSchedule", "hidden")
      End If

      ' Reloads the tables into m_oESTabs, replacing the cached set; a template with no tables
      ' cannot be saved.
      m_oESTabs = New ESCore11.ESxlTables
      m_oESTabs.connect(thisConn.m_state, thisConn.conn)
      If Not m_oESTabs.GetAll(thisBook.RtId, thisConn.conn, True) Then Err.Raise(m_oESTabs.errNumber, , m_oESTabs.errDescription)
      If m_oESTabs.Count = 0 Then
         maMenus.Add("btnSave", "disable")
      End If
   End Sub
   ''' <summary>
   ''' Records the text for a rule button; a repeated btnName makes Hashtable.Add throw.
   ''' </summary>
   Public Sub dealRuleMenu(ByVal btnName As String, ByVal sText As String)
      maRuleMenus.Add(btnName, sText)
   End Sub

   ''' <summary>
   ''' hash
   ''' </summary>
   Private Sub dealMenu_hideAllBtn()
      maMenus.Add("btnSave", "hidden")
      maMenus.Add("btnQry", "hidden")
      maMenus.Add("btnSaveTempWi", "hidden")
      maMenus.Add("btnUntreadWi", "hidden")
      maMenus.Add("btnAppRules", "disable")
   End Sub
#End Region

   ''' <summary>
   ''' clientHash is cleared first, so it holds only the treeSpec entries built for this tsNode.
   ''' </summary>
   Public Sub GetTreeInfo(ByRef clientHash As Hashtable, ByRef tpRoot As System.Xml.XmlElement, ByRef tsNode As System.Xml.XmlElement)
      clientHash.Clear()

      Dim nd_f As System.Xml.XmlElement
      Dim fld As ESCore11.ESxlField
      Dim list As ESCore11.ESxlFldStdList
      Dim nC As Integer
      Dim nodes As System.Xml.XmlNodeList
      Dim oStyle As editStyle
      Dim fldObj As ES.Field

      ' Selects fields with s of 2 or 3 that have a non-empty tree, plus every field with s of 4.
      nodes = tsNode.SelectNodes("t/f[((@s=" & 2 & " or @s=" & 3 _
         & ") and @tree!='') or @s=" & 4 & "]")
      If nodes.Count = 0 Then Exit Sub
      For Each nd_f In nodes
         oStyle = nd_f.GetAttribute("s")
         fldObj = New Field(nd_f)
         ' Dynamic fields take their tree names from the field's standard list, found by table
         ' name and field name. Each list entry overwrites the tree attribute and, when it has a
         ' filter spec, the tpara attribute before GetTreeInfo_ runs.
         If oStyle = editStyle.dynamic Then
            Dim tab As ESCore11.ESxlTable = m_oESTabs.Item(nd_f.ParentNode.Attributes("n").Value)
            fld = tab.Fields.Item(nd_f.GetAttribute("n"))
            list = fld.FldStdList
            For nC = 1 To list.Count()
               With list.Item(nC)
                  nd_f.SetAttribute("tree", .stdName)
                  If Not String.IsNullOrEmpty(.stdFilterSpec) Then
                     SetFNodeTPara(.stdFilterSpec, nd_f)
                  End If
                  GetTreeInfo_(fldObj, clientHash, tpRoot)
               End With
            Next
         Else
            GetTreeInfo_(fldObj, clientHash, tpRoot)
         End If
      Next
   End Sub

   ''' <summary>
   ''' Fields without a tree are ignored. Each distinct "tree,fieldId" key is added once to
   ''' clientHash("treeSpec"), mapped to a two-item list of fieldId and a comma-joined parameter
   ''' string.
   ''' </summary>
   Private Sub GetTreeInfo_(ByRef oField As ES.Field, ByRef clientHash As Hashtable, ByRef tpRoot As System.Xml.XmlElement)
      If Not oField.tree Is Nothing Then
         If Not clientHash.ContainsKey("treeSpec") Then
            clientHash.Add("treeSpec", New Collections.Hashtable())
         End If
         Dim treeHash As Hashtable = clientHash("treeSpec")
         If Not treeHash.ContainsKey(oField.tree & "," & oField.fieldId) Then
            Dim tpara As String = oField.tpara
            Dim treePara As String = ""
            If Not tpara Is Nothing Then
               Dim array() As String = tpara.Split(",")
               For Each id As String In array
                  ' Each id in tpara is looked up as a field under tpRoot, and its Item value for
                  ' this field's tabId is added to treePara.
                  Dim fld As ES.Field = New Field(tpRoot, id)
                  If treePara.Length > 0 Then
                     treePara &= ","
                  End If
                  treePara &= fld.Item(oField.tabId)
               Next
            End If
            Dim list As New ArrayList(2)
            list.Add(oField.fieldId)
            list.Add(treePara)
            treeHash.Add(oField.tree & "," & oField.fieldId, list)
            clientHash("treeSpec") = treeHash
         End If
      End If
   End Sub
End Class
