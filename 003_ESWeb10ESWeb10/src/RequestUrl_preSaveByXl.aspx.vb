Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports ESCal10
Imports System.Resources

Partial Public Class RequestUrl_preSaveByXl

   Inherits ESBasePage

   ''' <summary>
   ''' Book state for this request, taken from the session table "bookDatas" under the key given in
   ''' query parameter k.
   ''' </summary>
   Private thisBookData As BookData
   Private thisBookKey As String

   Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
       Dim mhMsg As Hashtable = New Hashtable

       ' Without a session connection a JSON error with errNum 60 is written; Response.End raises
       ' ThreadAbortException, so the code below does not run in that case.
       If Session("conn") Is Nothing Then
           mhMsg.Add("isOk", False)
           mhMsg.Add("errNum", 60)
           mhMsg.Add("errMsg", mRm.GetString("S00272"))
           Dim sMsg As String = toJson(mhMsg)
           Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
           Response.Write(sMsg)
           Response.Flush()
           Response.End()
           Response.Close()
       End If
       Dim sKey As String
       sKey = Request.QueryString("k")

       Dim oHash As Hashtable
       oHash = Session("bookDatas")
       Me.thisBookData = oHash.Item(sKey)

       Dim oCalculator As New ESCal10.Calculator
       ' The posted form field data is decrypted with a fixed key by the ESCal10 calculator; the
       ' result must be well-formed XML, or LoadXml throws.
       Dim sData As String = oCalculator.DecryptMessage(Request.Form("data"), "-24Uie9+")
       oCalculator = Nothing
       Dim xmlDoc As XmlDocument = New XmlDocument
       xmlDoc.LoadXml(sData)
       Dim oXmlRoot As XmlElement
       oXmlRoot = xmlDoc.DocumentElement
       ' The posted XML is written into the local database for this book's RtId and key before any
       ' rule runs, so the pre-save rules work on the submitted values.
       localDB.RcXml2LocalDB(oXmlRoot, Me.thisBookData.thisBook.RtId, sKey, thisConn.conn, True)

       Call applyRulesAtPreSave()

       mhMsg.Add("isOk", True)
       Dim sMsg2 As String = toJson(mhMsg)
       Response.Write(sMsg2)
       Response.Flush()
       Response.End()
       Response.Close()
   End Sub

   ''' <summary>
   ''' Collects the ids of batch-at-pre-save rules that match the book's RtId, its workflow template
   ''' when wftId is positive, and add or modify depending on IsNew; f_appItemToList joins them into
   ''' sRuleIds.
   ''' </summary>
   Private Sub applyRulesAtPreSave()
       Dim oConn As connInfo = Session("conn")
       Dim iCmp As Integer
       Dim oBaseBook As BaseBook
       Dim oRules As Rules

       Dim rRules As ESCore11.ESRules
       rRules = New ESCore11.ESRules
       Dim sRuleIds As String = ""
       rRules.conn(oConn.m_state)
       Dim oFilter As ESCore11.CESType_FilterRule
       oFilter.rtIds = thisBookData.thisBook.RtId
       oFilter.RuleType = ESCore11.Enum_esRuleType.es_rule_batchAtPreSave
       If thisBookData.thisBook.wftId > 0 Then oFilter.wftId = thisBookData.thisBook.wftId
       oFilter.op = IIf(thisBookData.thisBook.IsNew, ESCore11.Enum_esRuleOp.es_rule_op_add, ESCore11.Enum_esRuleOp.es_rule_op_modify)
       rRules.setFilter(oFilter)
       If rRules.GetAll() Then
           For iCmp = 1 To rRules.count
               f_appItemToList(rRules.Item(iCmp).RuleId, sRuleIds)
           Next
       End If
       ' With no matching rules no BaseBook is built and nothing is saved back to the session.
       If sRuleIds.Length = 0 Then Exit Sub
       oBaseBook = New BaseBook(oConn, Me.thisBookData)
       ' The book is filled with the case data first, so the rules see the current values.
       oBaseBook.showDataOnOpenCase_()


       oRules = New Rules
       If Not oRules.Rule_Apply("manualApply", sRuleIds, Nothing, oConn, mRm, oBaseBook, False, False) Then

       End If

       ' Results of the rules go back to the local database, and the book is stored in the session
       ' for later requests.
       oBaseBook.xl_2_localDb()
       SaveBookToSession(Me, oBaseBook)


   End Sub
End Class
