' Builds and holds a workbook model from an XML template. It parses the template's "ts" and
' "WebContent" sections into element references, derives one layout hashtable per sheet, and
' creates the calculator and table objects over the shared value array moArrV. One constructor
' builds from a template element, fills the value array and runs any open-time rules. The other
' rebuilds a model from session data written by toSession, re-parsing the decrypted template. Both
' session methods pass moArrV and the row/column lists by reference, and MakeArrv_PreRender
' prepares formats, locks and postback cells before rendering.
Imports System.Xml
Imports ESCommon
Imports ESCore11
Partial Public Class BaseBook
#Region "Const and Private variables"
    Private Const cstRows As Integer = 0
    Private Const cstCols As Integer = 0
    Private Const cstWidthExcursion As Integer = 0
    Private Const cstHeightExcursion As Integer = 0
    Private Const cstHeaderHeight As String = "22px"
    Private Const cstHeaderWidth As String = "38px"
    Private m_err As CESType_ErrInfo
    Private thisConn As connInfo
    Private thisBook As BookProp
    Public moDebug As ESDebug = New ESDebug         ' 调试对象 
    Public moFormat As ESFormat
    Public moIfFormat As ESFormat
    Public moArrV As ArrayList = New ArrayList ' array of value
    Private mhAutoPostbackCells As Hashtable = New Hashtable
    Public moTpRoot As XmlElement
#End Region

    Public moTpRootOld As XmlElement
    Public moBkRoot As XmlElement
    Public moTsNode As XmlElement
    Public moFsRoot As XmlElement
    Public moCsRoot As XmlElement
    Public moChartsRoot As XmlElement
    Public moCssNode As XmlElement
    Public moStsRoot As XmlElement
    Public moFcsAllRoot As XmlElement
    Public moPicRoot As XmlElement
    Public moLinkRoot As XmlElement
    Public moIfStsRoot As XmlElement

    Public moDvsAllRoot As XmlElement
    Public moOptions As XmlElement
    Public moLockAreaRoot As XmlElement
    Public moSheetInfo As ArrayList
    Public moRulesInputsRoot As XmlElement
    Private m_oESTabs As ESxlTables
    Private m_oTabs As xlTables
    Private m_oRuleQrys As ESRules
    'valued fields position
    Public mhFormulaCells As Hashtable = New Hashtable

    ''' <summary>
    ''' Reads as true exactly when mhResult exists. Setting true always allocates a new empty
    ''' Hashtable, discarding any cells cached so far, and setting false drops the cache entirely.
    ''' </summary>
    Public Property CacheCellsChanged As Boolean
        Get
            Return Not mhResult Is Nothing
        End Get
        Set(value As Boolean)
            If value Then
                mhResult = New Hashtable
            Else
                mhResult = Nothing
            End If
        End Set
    End Property
    'used to store the value in cells changed
    Public mhResult As Hashtable

    Public moCalculator As ESCalculator
    ''' <summary>
    ''' book render properites for print
    ''' </summary>
    Public msPrintProp As String = ""
    Public msLockArea As String

    Public m_oRuleAgent As ESCore11.ESRuleAgent

    Public m_oRowsHidden As New ArrayList
    Public m_oRowsNotstd As New ArrayList
    Public m_oRowsStd As New ArrayList

    Public m_oColsHidden As New ArrayList
    Private DBPub As ESCommon.DBPub = New DBPubClass
    Private m_oDba As IDBAccessor

    ''' <summary>
    ''' Rebuilds a book from session data. The connection is set first because fmSession ends in
    ''' loadXml, which builds tables that may need it.
    ''' </summary>
    Public Sub New(ByRef conn As connInfo, ByRef bookData As BookData, _
            Optional ByVal CacheCellsChanged As Boolean = False)
        thisConn = conn
        m_oDba = DBPub.CreateDBA_Local(thisConn.conn)
        ' Me is required because the parameter has the same name as the property; without it the
        ' assignment would only change the parameter.
        Me.CacheCellsChanged = CacheCellsChanged
        ' fmSession restores moArrV before it calls loadXml, so the calculator created in loadRoot
        ' receives the restored value array rather than the empty one from the field initialiser.
        fmSession(bookData)
    End Sub

    'init ESWB model
    Public Sub New(ByVal tpRoot As XmlElement, ByRef book As BookProp, ByRef conn As connInfo, _
                    Optional ByVal printProp As String = "", _
                    Optional ByVal inputsRoot As XmlElement = Nothing, Optional ByVal needExpand As Boolean = False, _
                    Optional ByVal ChangedFlds As String = "")
        ' Builds a fresh book from a template element. The sequence is: parse the template, load
        ' the rule queries, pick the open-time rules, fill the value array, then apply those rules
        ' to the filled values.
        thisBook = book
        thisConn = conn

        m_oDba = DBPub.CreateDBA_Local(thisConn.conn)
        loadRoot(tpRoot)
        GetESRules_()
        ' GetOpenDoRule_ receives the rule queries, the book and the template's "ts" node, and can
        ' hand back a rule filter in xpExprFilter; the rules are only applied below if that filter
        ' comes back non-empty.
        Dim tsNode As XmlElement = moTpRoot.SelectSingleNode("ts")
        Dim xpExprFilter As String = ""
        Rules.GetOpenDoRule_(m_oRuleQrys, thisBook, tsNode, xpExprFilter, ChangedFlds)
        ' Nothing is turned into an empty string so later Length checks, such as the one in
        ' toSession, always see a string.
        If printProp Is Nothing Then printProp = ""
        msPrintProp = printProp
        ' The print properties and the rule inputs are assigned before MakeArrv because, per its
        ' remarks, table SQL may use these variables.
        If Not inputsRoot Is Nothing Then
            moRulesInputsRoot = inputsRoot
        End If
        ' Runs before the rules so that they operate on a populated value array.
        MakeArrv(ChangedFlds)
        If xpExprFilter.Length > 0 Then
            Dim oRules As New Rules()
            ' Visible books apply the filtered rules as "PageLoad", hidden ones as "autofilling".
            ' A failed application raises an error carrying the rule object's own number and
            ' description, aborting construction.
            If Not (oRules.Rule_Apply(IIf(thisBook.Visible, "PageLoad", "autofilling"), xpExprFilter, Nothing, thisConn, Nothing, Me, False, False, False, -1, -1, -1, -1, -1)) Then
                Err.Raise(oRules.errNumber, Nothing, oRules.errDesc)
            End If
        End If
    End Sub

    Public ReadOnly Property errNumber() As Integer
        Get
            Return m_err.Number
        End Get
    End Property
    Public ReadOnly Property ErrDescription() As String
        Get
            Return m_err.Description
        End Get
    End Property

    Public ReadOnly Property BookProp() As BookProp
        Get
            Return thisBook
        End Get
    End Property
    ''' <summary>
    ''' determine whether it needs to calculate the formulas in setResultToArrV
    ''' when cell value changed and reculation for all cells that has a formula except the case of loading file and Do rule(used to paste cuted formulas)
    ''' if don't need to calculate, save time
    ''' </summary>
    ''' <value>true if need calculate formulas, otherwise false</value>
    Public ReadOnly Property NeedCalFormulas() As Boolean
        Get
            ' Any registered formula cell means a recalculation is needed. An empty table lets
            ' value updates skip formula evaluation.
            Return (mhFormulaCells.Count > 0)
        End Get
    End Property

#Region "for properties of Class BaseBook"

    Public ReadOnly Property ArrV() As ArrayList
        Get
            Return moArrV
        End Get
    End Property

    Public Property SheetInfo() As ArrayList
        Get
            Return moSheetInfo
        End Get
        Set(ByVal Value As ArrayList)
            moSheetInfo = Value
        End Set
    End Property

    Public ReadOnly Property Tables() As xlTables
        Get
            ' Lazily built: the first access to either Tables or EsTables calls GetTables when its
            ' field is still Nothing.
            If (m_oTabs Is Nothing) Then
                GetTables()
            End If
            Return m_oTabs

        End Get
    End Property

    Public ReadOnly Property EsTables() As ESxlTables
        Get
            If (m_oESTabs Is Nothing) Then
                GetTables()
            End If
            Return m_oESTabs

        End Get
    End Property

    Public ReadOnly Property ArrVResult() As ArrayList
        Get
            ' Returns a new list of the cached changed cells. Its order follows the hashtable's
            ' enumeration, not cell position.
            Return New ArrayList(mhResult.Values)
        End Get
    End Property

    ''' <summary>
    ''' get fld by have position (used for getBaseBook.fsxlTables.Item(Keys)) that multi
    ''' </summary>
    Public Function GetFldWithPosition(ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer) As xlField
        Dim fld As xlField = Nothing
        ' Matches the first field under "t" on the given sheet whose rectangle contains the cell.
        ' For example, r=5, c=3 matches a field with r1=4, r2=6, c1=1, c2=3.
        Dim nodeF As XmlElement = moTsNode.SelectSingleNode("t/f" _
            & "[@sh='" & sh & "' and @r1<=" & r & " and @r2>=" & r & " and @c1<=" & c _
            & " and @c2>=" & c & "]")
        If (Not (nodeF Is Nothing)) Then
            Dim i As Integer = CInt(nodeF.GetAttribute("i"))
            fld = Me.Tables.GetFld(i)
        End If
        ' Raised both when no rectangle contains the cell and when Tables has no field for the
        ' index that was found.
        If (fld Is Nothing) Then
            Err.Raise(-228, Nothing, "fld not exists.")
        End If

        Return fld

    End Function
    ''' <summary>
    ''' 返回单元格的值，如果txt为存在，并则返回txt值
    ''' </summary>
    ''' <param name="sh">页签索引(0开始)</param>
    ''' <param name="r1">行索引(从1开始)</param>
    ''' <param name="c1">列索引(从1开始)</param>
    ''' <param name="txt">合并单元格的文本</param>
    ''' <returns>value of the cell</returns>
    Friend Function GetCellVal(ByVal sh As Integer, ByVal r1 As Long, ByVal c1 As Long, Optional ByRef txt As String = "") As Object
        Dim oht As Hashtable
        ' ArrV is indexed sheet, then row, then column. Each cell is a Hashtable whose "v" entry
        ' is the value and whose "txt" entry, when present, is the merged-cell text handed back
        ' through txt.
        oht = TryCast(ArrV(sh)(r1)(c1), Hashtable)
        txt = oht("txt")
        Return oht("v")
    End Function

#End Region
#Region "初始化 引擎所需的数据"
    ''' <summary>
    ''' 通过 引擎template 字符串，初始化引擎实例
    ''' </summary>
    ''' <param name="sTp">引擎template字符串</param>
    Public Sub loadXml(ByVal sTp As String)
        Dim oXmlDoc As New XmlDocument
        ' The document element becomes the new template root. Every element reference and derived
        ' object is rebuilt from it in loadRoot.
        oXmlDoc.LoadXml(sTp)
        moTpRoot = oXmlDoc.DocumentElement
        loadRoot(moTpRoot)
    End Sub
    Private Sub loadRoot(ByRef tpRoot As XmlElement)
        Dim webc As XmlNode
        moTpRoot = tpRoot
        ' Every section reference is taken from this root. The WebContent child is read without a
        ' check, so templates passed here are expected to have it.
        moTsNode = moTpRoot.SelectSingleNode("ts")
        webc = moTpRoot.SelectSingleNode("WebContent")
        moCsRoot = webc.SelectSingleNode("cs")
        moFsRoot = webc.SelectSingleNode("fs")
        moChartsRoot = webc.SelectSingleNode("charts")
        moCssNode = webc.SelectSingleNode("css")
        moStsRoot = webc.SelectSingleNode("sts")
        moIfStsRoot = webc.SelectSingleNode("ifsts")
        ' Separate format objects are built for ordinary styles ("sts") and conditional styles
        ' ("ifsts"). Both are passed to the calculator below.
        moFormat = New ESFormat(moStsRoot)
        moIfFormat = New ESFormat(moIfStsRoot)
        moBkRoot = webc.SelectSingleNode("bk")
        moFcsAllRoot = webc.SelectSingleNode("fcsall")

        moDvsAllRoot = webc.SelectSingleNode("dvsall")
        moOptions = webc.SelectSingleNode("options")
        webc = Nothing
        ' Must follow the assignments above, because sheet info reads moBkRoot, moCsRoot and
        ' moFsRoot. It must also precede the calculator, which receives moSheetInfo.
        MakeSheetInfo()

        ' The calculator is given the same moArrV list object, so values it writes appear in ArrV.
        moCalculator = New ESCalculator(tpRoot, moArrV, moFormat, moIfFormat, moSheetInfo)
        GetTables()

        GetRowsColsInfo()

    End Sub


#End Region

#Region "session 相关"
    Public Sub toSession(ByRef thisBookData As BookData)
        ' The template, lock area and print properties are encrypted, each with its own operation
        ' code. The lock area and print properties are stored only when non-empty.
        thisBookData.TpXml = Encrypt(moTpRoot.OuterXml, esSec_op.Tpxml)
        If Not msLockArea Is Nothing AndAlso msLockArea.Length > 0 Then
            thisBookData.LockArea = Encrypt(msLockArea, esSec_op.LockAreaXml)
        End If
        If Not (msPrintProp Is Nothing) AndAlso msPrintProp.Length > 0 Then
            thisBookData.printProp = Encrypt(msPrintProp, esSec_op.printXml)
        End If
        If Not moRulesInputsRoot Is Nothing Then
            ' The rule inputs are stored as plain XML and re-parsed by fmSession.
            thisBookData.InputVars = moRulesInputsRoot.OuterXml
        End If
        thisBookData.thisBook = thisBook
        ' These lists are stored as references, not copies, so later changes to this book's lists
        ' also change the session object.
        thisBookData.ArrV = moArrV
        thisBookData.rowsHidden = m_oRowsHidden
        thisBookData.rowsNotStd = m_oRowsNotstd
        thisBookData.rowsStd = m_oRowsStd
        thisBookData.colsHidden = m_oColsHidden
    End Sub
    Private Sub fmSession(ByRef thisBookData As BookData)
        Dim strTpXml As String
        ' The template must be decrypted with the same operation code toSession used. It is parsed
        ' last, after the state it depends on has been restored.
        strTpXml = Decrypt(thisBookData.TpXml, esSec_op.Tpxml)
        thisBook = thisBookData.thisBook

        m_oRowsHidden = thisBookData.rowsHidden
        m_oRowsNotstd = thisBookData.rowsNotStd
        m_oRowsStd = thisBookData.rowsStd
        m_oColsHidden = thisBookData.colsHidden

        If Not thisBookData.printProp Is Nothing Then
            Dim strl As String = Decrypt(thisBookData.printProp, esSec_op.printXml)
            ' An empty decrypted string leaves msPrintProp at its existing value.
            If strl.Length > 0 Then msPrintProp = strl
        End If

        If Not thisBookData.ArrV Is Nothing Then
            ' Without a stored array, the list from the field initialiser is kept.
            moArrV = thisBookData.ArrV
        End If
        If Not thisBookData.InputVars Is Nothing AndAlso thisBookData.InputVars.Length > 0 Then
            Dim oXmlDoc As New XmlDocument
            oXmlDoc.LoadXml(thisBookData.InputVars)
            moRulesInputsRoot = oXmlDoc.DocumentElement
        End If
        ' Parsing goes through loadRoot, which rebuilds sheet info, the calculator and the tables
        ' from the restored template and array.
        loadXml(strTpXml)
    End Sub
#End Region
    ''' <summary>Because some rules such as openRefreshTables related to the SQL string with variables,(moRulesInputsRoot and msPrintProp) ,
    ''' <para>so default msPrintProp= "",and set moRulesInputsRoot=Nothing</para>REMARK: 
    ''' </summary>
    ''' <remarks>after Call this function need to set msPrintProp</remarks>
    Private Function MakeArrv(Optional ByVal ChangedFlds As String = "") As ArrayList
        ' Clear runs first, then Update with the changed-field list, and the same moArrV list is
        ' returned.
        Clear()
        Update(ChangedFlds)
        Return moArrV
    End Function

    ''' <summary>在开始渲染之前，
    ''' 1.需要计算格式条件格式
    ''' 2.加锁公式
    ''' 3.获得需要回发的单元格
    ''' </summary>
    Public Sub MakeArrv_PreRender()
        '计算条件格式 
        If thisBook.Visible Then
            ' Hidden books skip all three steps. Formula locking and postback-cell collection
            ' additionally require an editable book.
            calFormatConditions_All()

            '处理加锁公式
            If Not thisBook.IsReadOnly AndAlso thisBook.LockFormula Then
                case_LockFormula()
            End If
            If Not thisBook.IsReadOnly Then
                case_getAutoPostbackCells()
            End If
        End If
    End Sub
    ''' <summary>
    ''' 获取页签的基本属性 
    ''' </summary>
    ''' <remarks>
    ''' 1. RngPramsR1,RngPramsR2,RngPramsC1,RngPramsC2 设置参数单元格的行列范围
    ''' </remarks>
    Private Sub MakeSheetInfo()
        Dim oht As Hashtable
        moSheetInfo = New ArrayList()

        Dim bHide As Boolean
        Dim c1 As Integer, c2 As Integer, c4 As Integer, r1 As Integer, r2 As Integer, r4 As Integer
        Dim ir As Integer = -1
        Dim iNo As Integer
        Dim bd As Boolean
        Dim dh As Boolean
        Dim sW As String, sH As String

        Dim rootCss As XmlElement

        ' Produces one hashtable per sheet element under "bk", in document order. The hashtable's
        ' keys describe naming, visibility, extent, default sizes and merged ranges.
        For Each rootSht As XmlElement In moBkRoot.ChildNodes
            iNo = CInt(rootSht.GetAttribute("i"))
            oht = New Hashtable()
            ' A sheet is hidden only when its "hide" attribute exists and equals "1".
            bHide = (Not rootSht.Attributes.GetNamedItem("hide") Is Nothing) AndAlso rootSht.GetAttribute("hide") = "1"
            If (Not bHide) Then
                ' The index counts visible sheets only; hidden sheets repeat the last visible
                ' index. For example, sheets i=1 visible, i=2 hidden and i=3 visible get index 0,
                ' 0, 1 and no 0, 1, 2.
                ir += 1
            End If
            oht.Add("name", rootSht.GetAttribute("n"))
            oht.Add("index", ir)
            oht.Add("no", iNo - 1)
            oht.Add("isHide", IIf(bHide, True, False))
            ' Parameter-range keys are added only when a parameter cell with a positive start row
            ' exists. r2 and c2 are still used below; they are 0 when no parameter cells exist.
            GetParmasRng(iNo, r1, c1, r2, c2)
            If (r1 > 0) Then '参数的行列范围(目前考虑参数要占有行列参数)
                oht.Add("RngPramsR1", r1)
                oht.Add("RngPramsR2", r2)
                oht.Add("RngPramsC1", c1)
                oht.Add("RngPramsC2", c2)
            End If
            GetMaxRowCol(rootSht, iNo, r4, c4)
            ' The extent is widened to cover parameter cells. For example, a sheet whose content
            ' ends at row 10, with parameters ending at row 12, gets rows = 12.
            r4 = Math.Max(r4, r2)
            c4 = Math.Max(c4, c2)
            oht.Add("rows", r4)
            oht.Add("cols", c4)
            oht.Add("rowsLoaded", 0)
            dh = False
            If Not bHide AndAlso rootSht.ChildNodes.Count > 0 Then
                ' Headers show only on visible sheets with child nodes whose first "standard"
                ' element has header equal to 1. Gridlines default to shown and follow the same
                ' element's gridline attribute.
                dh = CDbl((CType(rootSht.GetElementsByTagName("standard").Item(0), XmlElement)).GetAttribute("header")) = 1
            End If

            oht.Add("DisplayHeader", dh)

            bd = True
            If rootSht.ChildNodes.Count > 0 Then
                bd = CDbl((CType(rootSht.GetElementsByTagName("standard").Item(0), XmlElement)).GetAttribute("gridline")) = 1
            End If
            oht.Add("DisplayGridline", bd)


            ' These defaults apply only to sheets without child nodes. Otherwise the width and
            ' height come from att/standard in points.
            sW = "56pt" : sH = "18pt"

            If rootSht.ChildNodes.Count > 0 Then
                rootCss = rootSht.SelectSingleNode("att").SelectSingleNode("standard")
                sW = rootCss.GetAttribute("width") + "pt"
                sH = rootCss.GetAttribute("height") + "pt"
            End If
            oht.Add("RowHeight", sH)
            oht.Add("ColWidth", sW)

            ' The merged-row keys and the merged-column keys are each added only when both of
            ' their bounds are positive.
            GetMaxRngOfMerged(rootSht, iNo, r1, r2, c1, c2)
            If (r1 > 0) AndAlso (r2 > 0) Then
                oht.Add("RngMergedMinR1", r1)
                oht.Add("RngMergedMaxR2", r2)
            End If
            If (c1 > 0) AndAlso (c2 > 0) Then
                oht.Add("RngMergedMinC1", c1)
                oht.Add("RngMergedMaxC2", c2)
            End If
            moSheetInfo.Add(oht)
        Next
    End Sub
    ''' <summary>
    ''' 获取页签合并单元格的最大行列范围
    ''' </summary>
    Private Sub GetMaxRngOfMerged(ByVal shNode As XmlElement, ByVal no As Integer, ByRef r1 As Integer, ByRef r2 As Integer, ByRef c1 As Integer, ByRef c2 As Integer)

        ' All four outputs reset to 0 so a sheet without qualifying merged cells reports no range.
        ' Only "c" elements with a positive c2 feed the row range, and only those with a positive
        ' r2 feed the column range.
        r1 = 0 : r2 = 0 : c1 = 0 : c2 = 0
        Dim rootC As XmlElement
        Dim rootCss As XmlElement
        ' Finds the cell-style block for this sheet number.
        rootCss = moCsRoot.SelectSingleNode("cssh[@i=" & no & "]")

        ' XPath compares a value with a node set as true if any node satisfies it. This picks the
        ' first merged cell whose r1 is no greater than the r2 of every earlier merged cell and
        ' the r1 of every later one, giving the smallest start row.
        rootC = rootCss.SelectSingleNode("c[@c2>0 and not(@r1 > preceding-sibling::c[@c2>0]/@r2) and not(@r1 > following-sibling::c[@c2>0]/@r1)]")
        If Not rootC Is Nothing Then
            r1 = rootC.GetAttribute("r1")
            ' A missing r2 means the cell spans one row, so r2 falls back to r1.
            If (rootC.Attributes.GetNamedItem("r2") Is Nothing) Then
                r2 = r1
            Else
                r2 = rootC.GetAttribute("r2")
            End If
            ' The mirrored query picks a cell whose r1 is not below any other merged cell's bound.
            ' Its end row, or its r1 when r2 is missing, replaces the end row.
            rootC = rootCss.SelectSingleNode("c[@c2>0 and not(@r1 < preceding-sibling::c[@c2>0]/@r2) and not(@r1 < following-sibling::c[@c2>0]/@r1)]")
            If (Not rootC Is Nothing) Then
                If (rootC.Attributes.GetNamedItem("r2") Is Nothing) Then
                    r2 = rootC.GetAttribute("r1")
                Else
                    r2 = rootC.GetAttribute("r2")
                End If
            End If
        End If

        ' Same procedure for columns: smallest c1 first, then the end column of the cell with the
        ' largest c1.
        rootC = rootCss.SelectSingleNode("c[@r2>0 and not(@c1 > preceding-sibling::c[@r2>0]/@c2) and not(@c1 > following-sibling::c[@r2>0]/@c1)]")
        If Not rootC Is Nothing Then
            c1 = rootC.GetAttribute("c1")
            If (rootC.Attributes.GetNamedItem("c2") Is Nothing) Then
                c2 = c1
            Else
                c2 = rootC.GetAttribute("c2")
            End If
            rootC = rootCss.SelectSingleNode("c[@r2>0 and not(@c1 < preceding-sibling::c[@r2>0]/@c2) and not(@c1 < following-sibling::c[@r2>0]/@c1)]")
            If (Not rootC Is Nothing) Then
                If (rootC.Attributes.GetNamedItem("c2") Is Nothing) Then
                    c2 = rootC.GetAttribute("c1")
                Else
                    c2 = rootC.GetAttribute("c2")
                End If
            End If
        End If

    End Sub
    ''' <summary>页签的参数单元格范围</summary>
    ''' <param name="no">页签索引</param>
    ''' <param name="r1">行索引（开始）</param>
    ''' <param name="c1">列索引（开始）</param>
    ''' <param name="r2">行索引（结束）</param>
    ''' <param name="c2">列索引（结束）</param>
    ''' <remarks>
    ''' 获取参数单元格的范围<para></para>
    ''' 这里是以EWPA参数占用行少的情况下的方法<para></para>
    ''' 如果参数每放一个行列单元格，这个方法会需要fix
    ''' </remarks>
    Private Sub GetParmasRng(ByVal no As Integer, ByRef r1 As Integer, ByRef c1 As Integer, ByRef r2 As Integer, ByRef c2 As Integer)

        Dim rootC As XmlElement
        ' All outputs start at 0. Without an "fs" section, or with an empty one, the range stays 0
        ' and MakeSheetInfo adds no parameter keys.
        r1 = 0 : c1 = 0 : r2 = 0 : c2 = 0
        If (moFsRoot Is Nothing) Then Exit Sub

        If moFsRoot.ChildNodes.Count = 0 Then Exit Sub

        ' Selects, anywhere under "fs", a "pc" of this sheet whose r2 is not below any other
        ' positive r2 of the same sheet, which is the maximum. For example, r2 values 3, 7 and 5
        ' give 7. The sheet is matched as a quoted string.
        rootC = moFsRoot.SelectSingleNode(".//pc[@sh='" & no & "' and @r2>0 and not(@r2 < preceding::pc[@sh='" & no & "' and @r2>0]/@r2) and not (@r2 <following::pc[@sh='" & no & "' and @r2>0]/@r2)]")
        If Not rootC Is Nothing Then
            r2 = rootC.GetAttribute("r2")
        End If
        rootC = moFsRoot.SelectSingleNode(".//pc[@sh='" & no & "' and @c2>0 and not(@c2 < preceding::pc[@sh='" & no & "' and @c2>0]/@c2) and not (@c2 <following::pc[@sh='" & no & "' and @c2>0]/@c2)]")
        If Not rootC Is Nothing Then
            c2 = rootC.GetAttribute("c2")
        End If
        ' r2_n and c2_n form a second set of end bounds, merged in with Math.Max, so the larger
        ' end wins.
        rootC = moFsRoot.SelectSingleNode(".//pc[@sh='" & no & "' and @r2_n>0 and not(@r2_n < preceding::pc[@sh='" & no & "' and @r2_n>0]/@r2_n) and not(@r2_n < following::pc[@sh='" & no & "' and @r2_n>0]/@r2_n)]")
        If Not rootC Is Nothing Then
            r2 = Math.Max(r2, CInt(rootC.GetAttribute("r2_n")))
        End If
        rootC = moFsRoot.SelectSingleNode(".//pc[@sh='" & no & "' and @c2_n>0 and not(@c2_n < preceding::pc[@sh='" & no & "' and @c2_n>0]/@c2_n) and not(@c2_n < following::pc[@sh='" & no & "' and @c2_n>0]/@c2_n)]")
        If Not rootC Is Nothing Then
            c2 = Math.Max(c2, CInt(rootC.GetAttribute("c2_n")))
        End If

        ' The start bounds use the reverse comparison, selecting the minimum positive r1 and c1.
        ' For example, r1 values 4, 2 and 6 give 2.
        rootC = moFsRoot.SelectSingleNode(".//pc[@sh='" & no & "' and @r1>0 and not(@r1 > preceding::pc[@sh='" & no & "' and @r1>0]/@r1) and not (@r1 > following::pc[@sh='" & no & "' and @r1>0]/@r1)]")
        If Not rootC Is Nothing Then
            r1 = rootC.GetAttribute("r1")
        End If
        rootC = moFsRoot.SelectSingleNode(".//pc[@sh='" & no & "' and @c1>0 and not(@c1 > preceding::pc[@sh='" & no & "' and @c1>0]/@c1) and not (@c1 > following::pc[@sh='" & no & "' and @c1>0]/@c1)]")
        If Not rootC Is Nothing Then
            c1 = rootC.GetAttribute("c1")
        End If

    End Sub


End Class
