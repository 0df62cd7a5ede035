' Loads a workbook template from XML, splits its WebContent section into named nodes, and derives
' per-sheet layout data, field tables and a calculator from them. One constructor rebuilds the
' book from session data, decrypting the template and reusing the stored value array and
' row/column lists; the other takes a template root, runs the open rule lookup, builds the value
' array and then applies the opening rule. toSession and fmSession are a matched pair, encrypting
' and decrypting the same fields. loadRoot must assign moBkRoot, moCsRoot and moFsRoot before
' MakeSheetInfo runs, because sheet info reads all three.
Imports System.Web.HttpContext
Imports System.Xml
Imports System.Math
Imports System.Web

Partial Public Class BaseBook
    Public moDebug As New ESDebug
    Public moFormat As ESFormat
    Public moIfFormat As ESFormat
    Private thisBook As BookProp

    ''' <summary>
    ''' Cell values nested by sheet, row and column; each cell read through GetCellVal is a
    ''' Hashtable with "v" (value) and "txt" (display text) keys.
    ''' </summary>
    Public moArrV As New ArrayList
    Public moTpRoot As System.Xml.XmlElement
    Public moTpRootOld As System.Xml.XmlElement
    Public moBkRoot As System.Xml.XmlElement
    Public moTsNode As System.Xml.XmlElement
    Public moFsRoot, moCsRoot, moChartsRoot, moCssNode As System.Xml.XmlElement
    Public moStsRoot As System.Xml.XmlElement '样式绑定节点
    Public moFcsAllRoot As System.Xml.XmlElement '所有单元格绑定公式
    Public moPicRoot As System.Xml.XmlElement
    Public moLinkRoot As System.Xml.XmlElement
    Public moIfStsRoot As System.Xml.XmlElement
    Public moDvsAllRoot As System.Xml.XmlElement
    Public moOptions As System.Xml.XmlElement

    '13-2：增加“moLockAreaRoot”节点
    Public moLockAreaRoot As System.Xml.XmlElement

    Public moSheetInfo As ArrayList '各个sheet的基本信息。

    Public moRulesInputsRoot As System.Xml.XmlElement

    ''' <summary>
    ''' Only its count is read here: any entry makes NeedCalFormulas return True.
    ''' </summary>
    Public mhFormulaCells As New Hashtable()

    ''' <summary>
    ''' Doubles as the CacheCellsChanged flag: the flag is True exactly when this table is not
    ''' Nothing.
    ''' </summary>
    Public mhResult As Hashtable
    Public moCalculator As ESCalculator

    Public msPrintProp As String = ""

    '13-2：增加“格式区域”
    Public msLockArea As String

    Public m_oRuleAgent As ESCore11.ESRuleAgent
    Public m_oRowsHidden As New ArrayList()
    Public m_oRowsNotstd As New ArrayList()
    Public m_oRowsStd As New ArrayList()
    Public m_oColsHidden As New ArrayList()

    Private Const cstRows As Integer = 0
    Private Const cstCols As Integer = 0
    Private Const cstWidthExcursion As Integer = 0
    Private Const cstHeightExcursion As Integer = 0
    Private Const cstHeaderHeight As String = "22px"
    Private Const cstHeaderWidth As String = "38px"

    Private m_err As ESCommon.CESType_ErrInfo
    Private thisConn As connInfo
    Private mhAutoPostbackCells As New Hashtable()
    Private m_oESTabs As ESCore11.ESxlTables
    Private m_oTabs As xlTables
    Private m_oRuleQrys As ESCore11.ESRules
    Private DBPub As New ESCommon.DBPub
    Private m_oDba As ESCommon.IDBAccessor

    '非复用书薄构造函数
    Public Sub New(ByRef conn As connInfo, ByRef bookData As BookData, Optional ByVal CacheCellsChanged As Boolean = False)
        ' CacheCellsChanged is set before fmSession so the result table exists before the book is
        ' rebuilt from session data.
        thisConn = conn
        m_oDba = DBPub.CreateDBA_Local(thisConn.conn)
        Me.CacheCellsChanged = CacheCellsChanged
        Call fmSession(bookData)
    End Sub

    '复用书薄构造函数
    Public Sub New(ByVal tpRoot As System.Xml.XmlElement, ByRef book As BookProp,
                   ByRef conn As connInfo, Optional ByVal printProp As String = "",
                   Optional ByVal inputsRoot As System.Xml.XmlElement = Nothing,
                   Optional ByVal needExpand As Boolean = False,
                   Optional ByVal ChangedFlds As String = "")

        ' The order matters: loadRoot fills moTpRoot before the "ts" lookup, and GetESRules_ runs
        ' before GetOpenDoRule_, which takes m_oRuleQrys and returns openedRuleID by reference.
        thisBook = book
        thisConn = conn
        m_oDba = DBPub.CreateDBA_Local(thisConn.conn)

        'loadRoot
        loadRoot(tpRoot)

        GetESRules_()
        Dim tsNode As XmlElement = moTpRoot.SelectSingleNode("ts")
        Dim openedRuleID As String = ""
        Rules.GetOpenDoRule_(m_oRuleQrys, thisBook, tsNode, openedRuleID, ChangedFlds)

        ' Nothing becomes an empty string, so later length checks on msPrintProp work.
        If printProp Is Nothing Then printProp = ""
        msPrintProp = printProp

        If Not inputsRoot Is Nothing Then moRulesInputsRoot = inputsRoot

        '13-5：解决“文本回车换行”问题。moArrV，将PageLoad和MakeArrv整合到一起
        '2007-3-13：如果MakeArrv内部报错，则抛出异常
        MakeArrv(ChangedFlds)

        ''编码2006-3-7
        If openedRuleID.Length > 0 Then
            Dim oRules As New Rules
            ' A visible book runs the opened rule under the "PageLoad" event, a hidden one under
            ' "autofilling". A failed apply is raised with the rule object's own error number and
            ' description.
            If Not oRules.Rule_Apply(IIf(thisBook.Visible, "PageLoad", "autofilling"),
                            openedRuleID, Nothing, thisConn, Nothing, Me,
                            False, False, False, -1, -1, -1, -1, -1) Then
                Err.Raise(oRules.errNumber, , oRules.errDesc)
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

    Public ReadOnly Property NeedCalFormulas() As Boolean
        Get
            Return mhFormulaCells.Count > 0
        End Get
    End Property

    Public ReadOnly Property ArrV() As ArrayList
        Get
            Return moArrV
        End Get
    End Property

    Public Property SheetInfo() As ArrayList
        Get
            Return moSheetInfo
        End Get
        Set(ByVal value As ArrayList)
            moSheetInfo = value
        End Set
    End Property

    Public ReadOnly Property Tables() As xlTables
        Get
            ' Loaded lazily; loadRoot already calls GetTables, so this matters only if the field
            ' is still Nothing.
            If m_oTabs Is Nothing Then GetTables()
            Return m_oTabs
        End Get
    End Property

    Public ReadOnly Property EsTables() As ESCore11.ESxlTables
        Get
            If m_oESTabs Is Nothing Then GetTables()
            Return m_oESTabs
        End Get
    End Property

    ''' <summary>
    ''' Setting True always allocates a new table and discards earlier cached results; setting False
    ''' drops them.
    ''' </summary>
    Public Property CacheCellsChanged() As Boolean
        Get
            Return Not mhResult Is Nothing
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mhResult = New Hashtable()
            Else
                mhResult = Nothing
            End If
        End Set
    End Property

    Public ReadOnly Property ArrVResult() As ArrayList
        Get
            ' Reads mhResult directly, so it needs CacheCellsChanged to be True; the list is a
            ' snapshot of the table's values at call time.
            Return New ArrayList(mhResult.Values)
        End Get
    End Property

    Public Function GetFldWithPosition(ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer) As xlField
        Dim fld As xlField = Nothing
        Dim fNode As System.Xml.XmlElement
        Dim fldIndex As Integer
        ' Matches the first "f" whose sheet equals sh and whose rectangle r1..r2, c1..c2 contains
        ' the cell. Example: f sh=1 r1=3 r2=5 c1=2 c2=4 matches sh=1, r=4, c=3.
        fNode = moTsNode.SelectSingleNode("t/f[@sh='" & sh & "' and @r1<=" & r & " and @r2>=" & r &
                                          " and @c1<=" & c & " and @c2>=" & c & "]")
        If Not fNode Is Nothing Then
            fldIndex = CInt(fNode.GetAttribute("i"))
            fld = Tables.GetFld(fldIndex)
        End If
        ' Reached both when no "f" matches and when Tables.GetFld returns Nothing for the index.
        ' The message's "@" placeholders are filled with sh, r and c in that order.
        If fld Is Nothing Then
            Dim sMsg As String = "第 @ 个 Sheet, @ 行, @ 列上未定义数据字段。"
            Throw New Exception(publicCls.rmFunc(sMsg, New String() {CStr(sh), CStr(r), CStr(c)}))
        End If
        Return fld
    End Function

    Friend Function GetCellVal(ByVal sh As Integer, ByVal r1 As Long, ByVal c1 As Long, Optional ByRef txt As String = "") As Object
        ' Indexes moArrV by sheet, row and column. The display text goes out through txt and the
        ' raw value is returned.
        Dim cell As Hashtable = TryCast(ArrV(sh)(r1)(c1), Hashtable)
        txt = CStr(cell("txt"))
        Return cell("v")
    End Function

    Public Sub loadXml(ByVal sTp As String)
        Dim doc As New System.Xml.XmlDocument
        ' With no resolver, external DTDs and entities in the template are not fetched while
        ' parsing.
        doc.XmlResolver = Nothing
        doc.LoadXml(sTp)
        moTpRoot = doc.DocumentElement
        loadRoot(moTpRoot)
    End Sub

    ''' <summary>
    ''' Needs a "WebContent" child under the root; every section node below is read from it.
    ''' </summary>
    Private Sub loadRoot(ByRef tpRoot As System.Xml.XmlElement)
        moTpRoot = tpRoot
        moTsNode = moTpRoot.SelectSingleNode("ts")
        Dim webNode As System.Xml.XmlNode = moTpRoot.SelectSingleNode("WebContent")
        moCsRoot = webNode.SelectSingleNode("cs")
        moFsRoot = webNode.SelectSingleNode("fs")
        moChartsRoot = webNode.SelectSingleNode("charts")
        moCssNode = webNode.SelectSingleNode("css")
        moStsRoot = webNode.SelectSingleNode("sts")
        moIfStsRoot = webNode.SelectSingleNode("ifsts")
        moFormat = New ESFormat(moStsRoot)
        moIfFormat = New ESFormat(moIfStsRoot)
        moBkRoot = webNode.SelectSingleNode("bk")
        moFcsAllRoot = webNode.SelectSingleNode("fcsall")
        moDvsAllRoot = webNode.SelectSingleNode("dvsall")
        moOptions = webNode.SelectSingleNode("options")
        webNode = Nothing
        ' Runs after moBkRoot, moCsRoot and moFsRoot are set, since sheet info reads all three.
        MakeSheetInfo()
        ' Receives the current moArrV and moSheetInfo references, so it is built after
        ' MakeSheetInfo and after any restored array is assigned.
        moCalculator = New ESCalculator(tpRoot, moArrV, moFormat, moIfFormat, moSheetInfo)
        GetTables()
        GetRowsColsInfo()
    End Sub

    Public Sub toSession(ByRef thisBookData As BookData)
        ' The template, lock area and print properties each use their own esSec_op code, and
        ' fmSession must decrypt with the same code.
        thisBookData.TpXml = PubWeb.Encrypt(moTpRoot.OuterXml, PubWeb.esSec_op.Tpxml)
        ' An empty lock area or print property leaves the existing BookData field as it is.
        If msLockArea IsNot Nothing AndAlso msLockArea.Length > 0 Then
            thisBookData.LockArea = PubWeb.Encrypt(msLockArea, PubWeb.esSec_op.LockAreaXml)
        End If
        If msPrintProp IsNot Nothing AndAlso msPrintProp.Length > 0 Then
            thisBookData.printProp = PubWeb.Encrypt(msPrintProp, PubWeb.esSec_op.printXml)
        End If
        ' Rule inputs are stored as plain XML, not encrypted.
        If Not moRulesInputsRoot Is Nothing Then thisBookData.InputVars = moRulesInputsRoot.OuterXml
        thisBookData.thisBook = thisBook
        ' The array and row/column lists are assigned as object references, so BookData shares
        ' them with this book.
        thisBookData.ArrV = moArrV
        thisBookData.rowsHidden = m_oRowsHidden
        thisBookData.rowsNotStd = m_oRowsNotstd
        thisBookData.rowsStd = m_oRowsStd
        thisBookData.colsHidden = m_oColsHidden
    End Sub

    Private Sub fmSession(ByRef thisBookData As BookData)
        Dim sTp As String = PubWeb.Decrypt(thisBookData.TpXml, PubWeb.esSec_op.Tpxml)
        thisBook = thisBookData.thisBook
        m_oRowsHidden = thisBookData.rowsHidden
        m_oRowsNotstd = thisBookData.rowsNotStd
        m_oRowsStd = thisBookData.rowsStd
        m_oColsHidden = thisBookData.colsHidden
        Dim sPrint As String
        Dim doc As System.Xml.XmlDocument
        If Not thisBookData.printProp Is Nothing Then
            sPrint = PubWeb.Decrypt(thisBookData.printProp, PubWeb.esSec_op.printXml)
            ' A decrypted empty string keeps the default empty msPrintProp.
            If sPrint.Length > 0 Then msPrintProp = sPrint
        End If
        ' Assigned before loadXml so that ESCalculator, built inside loadRoot, gets the restored
        ' array and not the fresh one.
        If Not thisBookData.ArrV Is Nothing Then moArrV = thisBookData.ArrV
        If thisBookData.InputVars IsNot Nothing AndAlso thisBookData.InputVars.Length > 0 Then
            doc = New System.Xml.XmlDocument
            doc.XmlResolver = Nothing
            doc.LoadXml(thisBookData.InputVars)
            moRulesInputsRoot = doc.DocumentElement
        End If
        ' Parsed last, after the session fields above are in place.
        loadXml(sTp)
    End Sub

    Private Function MakeArrv(Optional ByVal ChangedFlds As String = "") As ArrayList
        ' Clear runs first, so Update rebuilds the values from an emptied state, passing on the
        ' changed-field list.
        Clear()
        Update(ChangedFlds)
        Return moArrV
    End Function

    Public Sub MakeArrv_PreRender()
        ' A hidden book skips all of this. Formula locking also needs LockFormula, and
        ' auto-postback cells are gathered only for an editable book.
        If thisBook.Visible Then
            '处理条件格式计算结果。
            Call calFormatConditions_All()

            '13-2：锁定公式。
            If Not thisBook.IsReadOnly AndAlso thisBook.LockFormula Then Call case_LockFormula()

            If Not thisBook.IsReadOnly Then Call case_getAutoPostbackCells()
        End If
    End Sub

    '建立各个Sheet基本信息:包含名称、隐藏属性
    Private Sub MakeSheetInfo()
        Dim sheetNode As XmlElement, bHd As Boolean, nNo As Integer
        moSheetInfo = New ArrayList
        ' Counts visible sheets only. A hidden sheet takes the index of the visible sheet before
        ' it, or -1 if none. Example: visible, hidden, visible gives indexes 0, 0, 1.
        Dim i As Integer = -1 '标识Visiblsheet的no。
        For Each sheetNode In moBkRoot.ChildNodes
            nNo = CInt(sheetNode.GetAttribute("i"))
            Dim shInfo As New Hashtable
            bHd = CBool(sheetNode.Attributes.GetNamedItem("hide") IsNot Nothing AndAlso sheetNode.GetAttribute("hide") = "1")
            If Not bHd Then i += 1

            shInfo.Add("name", sheetNode.GetAttribute("n"))
            shInfo.Add("index", i)
            ' The "i" attribute is 1-based; "no" stores it 0-based. GetParmasRng and
            ' GetMaxRngOfMerged still take the 1-based nNo.
            shInfo.Add("no", nNo - 1)
            shInfo.Add("isHide", IIf(bHd, True, False))

            Dim rngPara_r1, rngPara_c1, rngPara_r2, rngPara_c2 As Integer
            GetParmasRng(nNo, rngPara_r1, rngPara_c1, rngPara_r2, rngPara_c2)
            ' Parameter-range keys are added only when a positive start row was found.
            If rngPara_r1 > 0 Then
                shInfo.Add("RngPramsR1", rngPara_r1)
                shInfo.Add("RngPramsR2", rngPara_r2)
                shInfo.Add("RngPramsC1", rngPara_c1)
                shInfo.Add("RngPramsC2", rngPara_c2)
            End If

            Dim rowMax, colMax As Integer
            GetMaxRowCol(sheetNode, nNo, rowMax, colMax)
            ' The sheet extent grows to cover the parameter range even when it lies beyond the
            ' used cells.
            rowMax = Max(rowMax, rngPara_r2)
            colMax = Max(colMax, rngPara_c2)
            shInfo.Add("rows", rowMax)
            shInfo.Add("cols", colMax)
            shInfo.Add("rowsLoaded", 0) '装载函数中去改变

            Dim DisplayHeader As Boolean = False
            ' Headers are shown only for visible sheets with content, when the first "standard"
            ' element's header attribute is 1.
            If Not bHd AndAlso sheetNode.ChildNodes.Count > 0 Then
                DisplayHeader = CDbl(CType(sheetNode.GetElementsByTagName("standard").Item(0), XmlElement).GetAttribute("header")) = 1
            End If
            shInfo.Add("DisplayHeader", DisplayHeader) '是否显示表头

            Dim DisplayGridline As Boolean = True
            ' An empty sheet node keeps gridlines on; otherwise the gridline attribute must equal
            ' 1.
            If sheetNode.ChildNodes.Count > 0 Then
                DisplayGridline = CDbl(CType(sheetNode.GetElementsByTagName("standard").Item(0), XmlElement).GetAttribute("gridline")) = 1
            End If
            shInfo.Add("DisplayGridline", DisplayGridline) '是否显示网格线

            Dim sColWidth As String = "56pt", sRowHeight As String = "18pt"
            ' Width and height come from att/standard and get a "pt" suffix; an empty sheet keeps
            ' 56pt by 18pt.
            If sheetNode.ChildNodes.Count > 0 Then
                Dim stdElm As XmlElement = CType(sheetNode.SelectSingleNode("att").SelectSingleNode("standard"), XmlElement)
                sColWidth = stdElm.GetAttribute("width") & "pt"
                sRowHeight = stdElm.GetAttribute("height") & "pt"
            End If
            shInfo.Add("RowHeight", sRowHeight)
            shInfo.Add("ColWidth", sColWidth)

            '获取合并行、列。

            Dim mergedR1, mergedC1, mergedR2, mergedC2 As Integer
            GetMaxRngOfMerged(sheetNode, nNo, mergedR1, mergedR2, mergedC1, mergedC2)
            ' Merged-range keys are added only when both bounds were found, i.e. both are
            ' positive.
            If mergedR1 > 0 AndAlso mergedR2 > 0 Then
                shInfo.Add("RngMergedMinR1", mergedR1)
                shInfo.Add("RngMergedMaxR2", mergedR2)
            End If
            If mergedC1 > 0 AndAlso mergedC2 > 0 Then
                shInfo.Add("RngMergedMinC1", mergedC1)
                shInfo.Add("RngMergedMaxC2", mergedC2)
            End If

            moSheetInfo.Add(shInfo)
        Next
    End Sub

    Private Sub GetMaxRngOfMerged(ByVal shNode As System.Xml.XmlElement, ByVal no As Integer,
                                  ByRef r1 As Integer, ByRef r2 As Integer, ByRef c1 As Integer, ByRef c2 As Integer)
        ' Zero means "none found" to the caller.
        r1 = 0 : r2 = 0 : c1 = 0 : c2 = 0

        Dim shMerged As XmlElement = CType(moCsRoot.SelectSingleNode("cssh[@i=" & no & "]"), XmlElement)
        Dim cNode As System.Xml.XmlElement
        ' Because XPath node-set comparisons are existential, this selects a merged cell (c2>0)
        ' whose r1 is no greater than any earlier sibling's r2 or any later sibling's r1, which is
        ' the topmost one. A missing r2 means a single row.
        cNode = shMerged.SelectSingleNode("c[@c2>0 and not(@r1 > preceding-sibling::c[@c2>0]/@r2) and not(@r1 > following-sibling::c[@c2>0]/@r1)]")
        If Not cNode Is Nothing Then
            r1 = CInt(cNode.GetAttribute("r1"))
            If cNode.Attributes.GetNamedItem("r2") IsNot Nothing Then
                r2 = CInt(cNode.GetAttribute("r2"))
            Else
                r2 = r1
            End If

            ' Selects the cell whose r1 is not below any earlier r2 or later r1, the bottommost
            ' one, and takes its bottom row. Example: cells rows 2-3 and 5-6 give r1=2, r2=6.
            cNode = shMerged.SelectSingleNode("c[@c2>0 and not(@r1 < preceding-sibling::c[@c2>0]/@r2) and not(@r1 < following-sibling::c[@c2>0]/@r1)]")
            If Not cNode Is Nothing Then
                If cNode.Attributes.GetNamedItem("r2") IsNot Nothing Then
                    r2 = CInt(cNode.GetAttribute("r2"))
                Else
                    r2 = CInt(cNode.GetAttribute("r1"))
                End If
            End If
        End If

        ' Same search over columns, limited to cells with r2>0: the leftmost c1 first, then the
        ' right edge of the rightmost cell.
        cNode = shMerged.SelectSingleNode("c[@r2>0 and not(@c1 > preceding-sibling::c[@r2>0]/@c2) and not(@c1 > following-sibling::c[@r2>0]/@c1)]")
        If Not cNode Is Nothing Then
            c1 = CInt(cNode.GetAttribute("c1"))
            If Not cNode.Attributes.GetNamedItem("c2") Is Nothing Then
                c2 = CInt(cNode.GetAttribute("c2"))
            Else
                c2 = c1
            End If

            cNode = shMerged.SelectSingleNode("c[@r2>0 and not(@c1 < preceding-sibling::c[@r2>0]/@c2) and not(@c1 < following-sibling::c[@r2>0]/@c1)]")
            If Not cNode Is Nothing Then
                If cNode.Attributes.GetNamedItem("c2") IsNot Nothing Then
                    c2 = CInt(cNode.GetAttribute("c2"))
                Else
                    c2 = CInt(cNode.GetAttribute("c1"))
                End If
            End If
        End If
    End Sub

    Private Sub GetParmasRng(ByVal no As Integer, ByRef r1 As Integer, _
                            ByRef c1 As Integer, ByRef r2 As Integer, ByRef c2 As Integer)
        r1 = 0 : c1 = 0 : r2 = 0 : c2 = 0
        ' With no or empty "fs", all four bounds stay 0, and MakeSheetInfo then skips the
        ' parameter keys.
        If moFsRoot Is Nothing OrElse moFsRoot.ChildNodes.Count = 0 Then Exit Sub
        Dim pcNode As System.Xml.XmlElement

        ' Picks this sheet's "pc" with an r2 no smaller than that of any other such "pc", which is
        ' the largest r2.
        pcNode = moFsRoot.SelectSingleNode(".//pc[@sh='" & no & "' and @r2>0 " & _
                            "and not(@r2 < preceding::pc[@sh='" & no & "' and @r2>0]/@r2) " & _
                            "and not (@r2 <following::pc[@sh='" & no & "' and @r2>0]/@r2)]")
        If Not pcNode Is Nothing Then r2 = CInt(pcNode.GetAttribute("r2"))

        pcNode = moFsRoot.SelectSingleNode(".//pc[@sh='" & no & "' and @c2>0 " & _
                            "and not(@c2 < preceding::pc[@sh='" & no & "' and @c2>0]/@c2) " & _
                            "and not (@c2 <following::pc[@sh='" & no & "' and @c2>0]/@c2)]")

        If Not pcNode Is Nothing Then c2 = CInt(pcNode.GetAttribute("c2"))

        pcNode = moFsRoot.SelectSingleNode(".//pc[@sh='" & no & "' and @r2_n>0 " & _
                            "and not(@r2_n < preceding::pc[@sh='" & no & "' and @r2_n>0]/@r2_n) " & _
                            "and not(@r2_n < following::pc[@sh='" & no & "' and @r2_n>0]/@r2_n)]")
        ' r2_n can extend the bottom row. Example: largest r2=10 and largest r2_n=14 give r2=14.
        If Not pcNode Is Nothing Then r2 = Max(r2, CInt(pcNode.GetAttribute("r2_n")))

        pcNode = moFsRoot.SelectSingleNode(".//pc[@sh='" & no & "' and @c2_n>0 " & _
                            "and not(@c2_n < preceding::pc[@sh='" & no & "' and @c2_n>0]/@c2_n) " & _
                             "and not(@c2_n < following::pc[@sh='" & no & "' and @c2_n>0]/@c2_n)]")
        If Not pcNode Is Nothing Then c2 = Max(c2, CInt(pcNode.GetAttribute("c2_n")))

        ' The comparison is reversed here, so this and the c1 query pick the smallest start row
        ' and column.
        pcNode = moFsRoot.SelectSingleNode(".//pc[@sh='" & no & "' and @r1>0 " & _
                            "and not(@r1 > preceding::pc[@sh='" & no & "' and @r1>0]/@r1) " & _
                            "and not (@r1 > following::pc[@sh='" & no & "' and @r1>0]/@r1)]")
        If Not pcNode Is Nothing Then r1 = CInt(pcNode.GetAttribute("r1"))

        pcNode = moFsRoot.SelectSingleNode(".//pc[@sh='" & no & "' and @c1>0 " & _
                            "and not(@c1 > preceding::pc[@sh='" & no & "' and @c1>0]/@c1) " & _
                            "and not (@c1 >following::pc[@sh='" & no & "' and @c1>0]/@c1)]")
        If Not pcNode Is Nothing Then c1 = CInt(pcNode.GetAttribute("c1"))

    End Sub
End Class
