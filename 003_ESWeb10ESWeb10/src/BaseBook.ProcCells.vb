' Copies stored cell contents, report-field definitions and data-validation rules from XML nodes
' into the per-cell Hashtables held in moArrV(sheet)(row)(column), and keeps each cell's value,
' text and edit style current after calculation. Sheet numbers in the XML are 1-based and become
' 0-based indexes here. ProcCellInCs_ and ProcCellInTab_ both send multi-cell ranges through
' setMergeCell, which marks covered cells with mr/mc offsets that ProcOneCell_ and
' ProcOneCell_SetV_ later skip. ProcOneCell_ first stores the value through ProcOneCell_SetV_,
' then applies lock, unlock and dropdown changes and formatting. When mhResult is set, changed
' cells and merges are also pushed into it through PubWeb.PushCell and PubWeb.PushMerge.
Imports ESWeb10.ESWeb10.inc.pubfunc
Imports System.Xml
Imports System.xml.XPath
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Data.SqlClient
Imports ESCal10
Imports ESSa11
Imports System.Web.Script.Serialization


Partial Public Class BaseBook


 

#Region "//pbpubdefine	全局定义"

#End Region


#Region "将SO信息写入到XML,方便前端重建对象"

    ''' <summary>
    ''' Walks each sheet element under moCsRoot and each cell element inside it. The val child's v
    ''' attribute becomes the cell's v, and its inner text (or v when the text is empty) becomes
    ''' txt. The xl attribute becomes css. Missing r2/c2 default to r1/c1, so only cells whose
    ''' stored range is wider or taller reach setMergeCell.
    ''' </summary>
    Private Sub ProcCellInCs_()
        '将cell样式、控件信息、合并单元格等信息与数、公式存在一起
        'ess从mco中获取信息（单元格的属性、合并信息），自定义写入到cell中
        Dim a, c As Int32
        Dim oC As Hashtable
        ' Without the storage tree there is nothing to copy and moArrV is left unchanged.
        If moCsRoot Is Nothing Then Exit Sub
        Dim sheets As XmlElement = moCsRoot
        For Each oSheet0 As XmlElement In sheets.ChildNodes
            ' Subtracting 1 turns the 1-based i attribute into the sheet index, so a non-numeric i
            ' throws here.
            Dim sh As Int32 = oSheet0.GetAttribute("i") - 1
            For Each oSNode As XmlElement In oSheet0.ChildNodes
                Dim r, cc As Int32
                Dim v As String = ""
                r = CInt(oSNode.GetAttribute("r1"))
                a = CInt(oSNode.GetAttribute("c1"))
                ' The cell is taken straight from moArrV, so r1/c1 must already lie inside that
                ' sheet's row and column lists.
                oC = moArrV(sh)(r)(a)
                Dim valnode As XmlElement = DirectCast(oSNode.SelectSingleNode("val"), XmlElement)
                If Not valnode Is Nothing Then
                    v = valnode.GetAttribute("v")
                    PubWeb.appendProp(oC, "v", v)
                    Dim newv As String = valnode.InnerText
                    If newv = "" Then newv = v
                    ' Zero hiding applies only when the running object is exactly BaseBook and the
                    ' view/window DisplayZeros option is the string False; e.g. v "0.00" gives an
                    ' empty txt while v stays "0.00".
                    If TypeName(Me) = "BaseBook" Then
                        If PubWeb.GetWorkBookOptions(moOptions, "view/window", "DisplayZeros") = "False" Then
                            If IsNumeric(v) Then newv = IIf(CDbl(v) = 0, "", newv) '不显示0值，那么如果值为零，则显示空
                        End If
                    End If
                    PubWeb.appendProp(oC, "txt", newv)
                End If
                Dim xl As String = oSNode.GetAttribute("xl")
                If xl.Length > 0 Then PubWeb.appendProp(oC, "css", xl)
                If Not oSNode.Attributes.GetNamedItem("r2") Is Nothing Then
                    cc = CInt(oSNode.GetAttribute("r2"))
                Else
                    cc = r
                End If
                If Not oSNode.Attributes.GetNamedItem("c2") Is Nothing Then
                    c = CInt(oSNode.GetAttribute("c2"))
                Else
                    c = a
                End If
                ' A range spanning only one cell in both directions is left unmerged.
                If cc > r OrElse c > a Then
                    setMergeCell(sh, r, a, cc, c)
                End If
            Next
        Next

    End Sub


    ''' <summary>
    ''' ess完成合并单元格信息添加
    ''' </summary>
    ''' <param name="sheetNo">sheetno号，从0开始</param>
    ''' <param name="r1"></param>
    ''' <param name="c1"></param>
    ''' <param name="r2"></param>
    ''' <param name="c2"></param>
    ''' <remarks></remarks>
    Private Sub setMergeCell(ByVal sheetNo As Integer, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
        Dim oTabRow As ArrayList
        Dim oTabCell As ArrayList
        Dim ir, ic As Integer
        Dim oRangeCell As Hashtable
        Dim o As Hashtable
        Dim rowSpan As Integer

        ' The top-left cell owns the merge; if its style equals editStyle.VisibitiHidden, nothing
        ' is changed, neither spans nor covered cells.
        o = moArrV(sheetNo)(r1)(c1) '获取合并的区域
        If o.ContainsKey("s") AndAlso o.Item("s") = editStyle.VisibitiHidden Then Exit Sub

        '1、给这个单元格设置属性 rowspan、colspan
        If r2 > r1 Then PubWeb.appendProp(o, "rowSpan", r2 - r1 + 1) '给高度赋值
        ' Spans count both ends: merging (2,3) to (3,4) gives rowSpan 2 and colSpan 2, while a
        ' one-row merge sets only colSpan.
        If c2 > c1 Then PubWeb.appendProp(o, "colSpan", c2 - c1 + 1) '给宽度赋值


        '2、动态设置单元格之间的边界问题
        If Not mhResult Is Nothing Then
            '添加到 行号这个数组里面  结合minrow maxrow cmincalidx cmaxcalidx  的范围，决定是在mincalculate还是maxcalculate中
            '结合上面怎么判断是在上面还是在下面  暂时保存合并信息，当有一个单元格超过范围的时候写入sh
            PubWeb.PushMerge(mhResult, sheetNo, r1, c1, PubWeb.getProp(o, "v", ""), PubWeb.getProp(o, "txt", ""), "", r2 - r1 + 1, c2 - c1 + 1, PubWeb.getProp(o, "css", ""))
        End If


        '3、设置r1r2之间行的每个单元格为-5并设置mr mc 有了合并单元格的基础信息 r2>r1 and c2>c1 情况下给多行多列赋值
        oTabRow = moArrV(sheetNo)
        ' Every cell in the rectangle except the top-left becomes covered: style -5, no value,
        ' text or spans, and mr/mc hold its offset from the top-left. In the (2,3)-(3,4) example,
        ' (2,4) gets mc 1, (3,3) gets mr 1, and (3,4) gets both; zero offsets are not written.
        rowSpan = r2 - r1
        For ir = 0 To rowSpan
            oTabCell = oTabRow(r1 + ir)
            For ic = 0 To c2 - c1
                If ir <> 0 OrElse ic <> 0 Then
                    oRangeCell = oTabCell(c1 + ic)

                    PubWeb.appendProp(oRangeCell, "s", -5)
                    ' Removing spans means a cell that owned an earlier merge loses its spans when
                    ' a later overlapping merge covers it.
                    PubWeb.removeProp(oRangeCell, "v") '删除值、文本和行列合并信息
                    PubWeb.removeProp(oRangeCell, "txt")
                    PubWeb.removeProp(oRangeCell, "rowSpan")
                    PubWeb.removeProp(oRangeCell, "colSpan")
                    ' The presence of mr or mc is what makes ProcOneCell_ and ProcOneCell_SetV_
                    ' skip a covered cell.
                    If ir > 0 Then PubWeb.appendProp(oRangeCell, "mr", ir) '给行赋值
                    If ic > 0 Then PubWeb.appendProp(oRangeCell, "mc", ic) '给列赋值

                    'push到result,判断的时候比较分类
                    If Not mhResult Is Nothing AndAlso Not (ir = 0 AndAlso ic = 0) Then

                        ' Each covered cell is reported with style -5, no value or text and zero
                        ' spans, after the owner's entry pushed above.
                        PubWeb.PushMerge(mhResult, sheetNo, r1 + ir, c1 + ic, "", "", (-5).ToString, 0, 0, "")
                    End If
                End If
            Next
        Next

    End Sub


    ''' <summary>
    ''' Reads each t element as one field group: sh is its 1-based sheet, s its expansion mode (1
    ''' fixed, 2 by row, 3 by column, 4 by hm) and ev/eh the row and column expansion strings. Each
    ''' child field node is applied cell by cell through ProcCellInTab_setAtt_, with merges added by
    ''' setMergeCell. Modes or hm values outside the listed cases leave the field's cells untouched.
    ''' </summary>
    Private Sub ProcCellInTab_()
        '    根据格式获取节点cell的数、格式、公式，并加入到chash中

        Dim bExpandC As Boolean
        Dim r, c2, r2, c, hm As Integer
        Dim FNode As XmlElement

        Dim sNodes As XmlNodeList
        Dim sNode As XmlElement
        Dim editstyle_ As editStyle
        Dim transfor As String = ""
        ' GetElementsByTagName finds t elements at any depth under moTsNode, not only direct
        ' children.
        sNodes = moTsNode.GetElementsByTagName("t")
        For Each sNode In sNodes
            Dim sh As Integer = sNode.GetAttribute("sh") - 1
            Dim isExpand As Integer = CInt(sNode.GetAttribute("s")) '2行扩展 3列扩展 4按Hm扩展
            Dim expR As String = sNode.GetAttribute("ev") '行扩展的格式串
            Dim expC As String = sNode.GetAttribute("eh") '列扩展的格式串
            transfor = expR & expC
            For Each FNode In sNode.ChildNodes

                r = CInt(FNode.GetAttribute("r1"))
                c = CInt(FNode.GetAttribute("c1"))
                r2 = CInt(FNode.GetAttribute("r2"))
                c2 = CInt(FNode.GetAttribute("c2"))
                hm = CInt(FNode.GetAttribute("hm"))
                ' Default style when the node gives none: cantEdit for a read-only book, textbox
                ' otherwise.
                editstyle_ = CInt(IIf(thisBook.IsReadOnly = True, editStyle.cantEdit, editStyle.textbox))


                ' An explicit style wins, but a read-only book turns any style above -1 into
                ' cantEdit; styles at or below -1 are kept.
                If Not FNode.Attributes.GetNamedItem("s") Is Nothing AndAlso FNode.GetAttribute("s") <> "" Then
                    editstyle_ = CInt(FNode.GetAttribute("s"))

                    If thisBook.IsReadOnly = True And editstyle_ > -1 Then
                        editstyle_ = editStyle.cantEdit
                        FNode.SetAttribute("s", CStr(editstyle_))
                    End If

                Else
                    ' Writing the resolved style back matters because ProcCellInTab_setAtt_ reads
                    ' s from the node, not from this variable.
                    FNode.SetAttribute("s", CStr(editstyle_))
                End If
                Dim expandRC As String
                Select Case isExpand
                    Case 1  '固定单元格
                        ' Fixed mode writes the field once at the top-left with no expansion flag
                        ' and merges the whole range if it is larger than one cell.
                        bExpandC = (r2 > r) Or (c2 > c)
                        ProcCellInTab_setAtt_(sh, r, c, FNode, "00")
                        If bExpandC Then setMergeCell(sh, r, c, r2, c2)
                    Case 2  '按行扩展
                        ' Row expansion gives each row from r1 to r2 the field in column c1 and
                        ' merges each row across c1..c2 on its own; e.g. rows 5 to 7 with columns
                        ' 2 to 3 yield three one-row merges.
                        bExpandC = (c2 > c)
                        For r0 As Int32 = r To r2
                            ProcCellInTab_setAtt_(sh, r0, c, FNode, transfor)
                            If bExpandC Then setMergeCell(sh, r0, c, r0, c2)
                        Next
                    Case 3  '按列扩展
                        ' Column expansion mirrors the row case: each column gets the field in row
                        ' r1 and its own merge down r1..r2.
                        bExpandC = (r2 > r)
                        For c0 As Int32 = c To c2
                            ProcCellInTab_setAtt_(sh, r, c0, FNode, transfor)
                            If bExpandC Then setMergeCell(sh, r, c0, r2, c0)
                        Next
                    Case 4 ' Hm
                        Select Case hm
                            Case 0 'Hm  hv
                                ' hm 0 writes the field into every cell of the rectangle, without
                                ' merges, carrying both expansion strings.
                                bExpandC = False
                                expandRC = expR & expC
                                For r0 As Int32 = r To r2
                                    For c0 As Int32 = c To c2
                                        ProcCellInTab_setAtt_(sh, r0, c0, FNode, expandRC)
                                    Next
                                Next
                            Case 1 ' vm
                                bExpandC = (c2 > c)
                                ' hm 1 keeps only the row string and writes 0 for the column part,
                                ' so an ev of 1 yields 10.
                                expandRC = expR & "0"
                                For r0 As Int32 = r To r2
                                    ProcCellInTab_setAtt_(sh, r0, c, FNode, expandRC)
                                    If bExpandC Then setMergeCell(sh, r0, c, r0, c2)
                                Next
                            Case 2 ' vm
                                bExpandC = (r2 > r)
                                ' hm 2 writes 0 for the row part and keeps the column string,
                                ' merging each column down r1..r2.
                                expandRC = "0" & expC
                                For c0 As Int32 = c To c2
                                    ProcCellInTab_setAtt_(sh, r, c0, FNode, expandRC)
                                    If bExpandC Then setMergeCell(sh, r, c0, r2, c0)
                                Next
                        End Select
                End Select
            Next
        Next


    End Sub


    ''' <summary>
    ''' Copies one field node onto the cell at (sh, r, c): annotation type, link marker, css, edit
    ''' style, field id, expansion flag, dropdown settings and default value. An expandRC of 00
    ''' means no expansion and is not stored.
    ''' </summary>
    Private Sub ProcCellInTab_setAtt_(ByVal sh As Integer, ByVal r As Int32, ByVal c As Int32, ByRef FNode As XmlElement, Optional ByVal expandRC As String = "00")
        ' expandRC:扩展行列标识，如"00"、"01"、"10"

        Dim oCell As Hashtable
        oCell = moArrV(sh)(r)(c)
        Dim fldId As String
        Dim xf As String
        Dim editstyle_ As editStyle

        fldId = FNode.GetAttribute("i")
        '2010-5-17
        '按照行列保存批注的概念
        If Not FNode.Attributes.GetNamedItem("bt") Is Nothing AndAlso FNode.GetAttribute("bt") <> "" Then
            ' isUrl and isFp replace the bt value with fixed codes 20 and 21; isUrl is tested
            ' first, so a node with both gets 20.
            If FNode.GetAttribute("isUrl") = "1" Then
                PubWeb.appendProp(oCell, "bt", 20)
            ElseIf FNode.GetAttribute("isFp") = "1" Then
                PubWeb.appendProp(oCell, "bt", 21)
            Else
                PubWeb.appendProp(oCell, "bt", FNode.GetAttribute("bt"))
            End If
        End If

        ' LinkFlds is a comma-separated list of field ids; the cell gets link only when its own id
        ' is in it.
        If thisBook.LinkFlds <> "" AndAlso f_itemExists(fldId, thisBook.LinkFlds, ",") = True Then '这里需要判断该节点是否需要增加link,注意特殊符号
            PubWeb.appendProp(oCell, "link", fldId)
        End If

        xf = FNode.GetAttribute("xl") '这里可以添加新字体等样式
        If xf.Length > 0 Then PubWeb.appendProp(oCell, "css", xf)


        ' A style already on the cell at or below editStyle.hiddenV is kept so the field node does
        ' not overwrite it; otherwise the node's style, resolved by ProcCellInTab_, is stored.
        If oCell.ContainsKey("s") AndAlso oCell("s") <= editStyle.hiddenV Then
            editstyle_ = CInt(oCell("s"))
        Else
            editstyle_ = CInt(FNode.GetAttribute("s"))
            PubWeb.appendProp(oCell, "s", CInt(editstyle_))
        End If

        ' fid is stored for every cell, before the exit for styles at or below -1, so such cells
        ' never receive e, sn, mia or st.
        PubWeb.appendProp(oCell, "fid", fldId)
        If CInt(editstyle_) <= -1 Then Exit Sub

        If Not expandRC = "00" Then PubWeb.appendProp(oCell, "e", expandRC)

        If Not FNode.Attributes.GetNamedItem("sn") Is Nothing AndAlso FNode.GetAttribute("sn") <> "" Then PubWeb.appendProp(oCell, "sn", FNode.GetAttribute("sn"))
        ' mia is copied only when it is exactly 1, and only for dropdown, tree and list styles.
        If editstyle_ = editStyle.dropdown OrElse editstyle_ = editStyle.tree OrElse editstyle_ = editStyle.list Then
            Dim isAssign As Integer = 0
            If Not FNode.Attributes.GetNamedItem("mia") Is Nothing AndAlso FNode.GetAttribute("mia") = "1" Then
                isAssign = 1
            End If
            If isAssign <> 0 Then
                PubWeb.appendProp(oCell, "mia", FNode.GetAttribute("mia"))
            End If

        End If
        If editstyle_ = editStyle.tree OrElse editstyle_ = editStyle.list Then
            ' For tree and list styles this replaces any sn set above with the tree attribute and
            ' field id joined by a comma.
            PubWeb.appendProp(oCell, "sn", FNode.GetAttribute("tree") & "," & FNode.GetAttribute("i"))
        End If
        '为下拉单元格设定默认值：TAB或FML中若有固定值或变量vo_。。。，则保存到哈希表中
        If Not FNode.Attributes.GetNamedItem("st") Is Nothing AndAlso FNode.GetAttribute("st") <> "" Then PubWeb.appendProp(oCell, "st", FNode.GetAttribute("st"))

    End Sub


#End Region


#Region "计算后的结果集中单元格的处理"
    '2011-4-20
    Private Sub ProcOneCell_(ByRef oCell As Hashtable, ByVal v As String, ByVal f As xlField, ByVal CallOnOpenCase As Boolean, ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer, _
                                  Optional ByVal doLock As Boolean = False, Optional ByVal createdropdown As Boolean = False, Optional ByVal sn As String = "", Optional ByVal mia As Integer = 0, Optional ByVal doUnlock As Boolean = False, Optional ByVal clearDD As Boolean = False)
        ' Updates one calculated cell: stores its value, applies lock, unlock and dropdown
        ' changes, formats the display text and records the change in mhResult. Covered merge
        ' cells are skipped entirely; an invisible book stores only the value.
        Dim f0 As String
        Dim f1 As Integer
        '1 判断是不是可编辑的
        Dim editstyle_ As editStyle
        Dim lockTag As Boolean
        If oCell.ContainsKey("mr") OrElse oCell.ContainsKey("mc") Then Exit Sub '是合并单元格时，不判断，不计算！
        Dim hasBeenTreated As Boolean
        Dim v0 As String
        Dim sfDsp As String
        Dim notEditable As Boolean

        ' 1 根据r c 获取对应单元格的信息，判断是不是无需改变的标式
        '2 根据fid判断，计算单元格、控件、链接、连接选择的目标

        ProcOneCell_SetV_(oCell, v, f, CallOnOpenCase, sh, r, c, hasBeenTreated, createDropdown:=createdropdown)
        If thisBook.Visible = False Then
            Exit Sub
        End If
        editstyle_ = CInt(oCell("s"))
        ' Lock, unlock and dropdown changes apply only to styles above -3. The branches are
        ' tried in order: dropdown creation, then lock, then dropdown clearing, then plain unlock.
        notEditable = (editstyle_.ToString = "" OrElse editstyle_ <= editStyle.hiddenV) '不可编辑的话，不做锁定处理

        If Not notEditable Then
            lockTag = False
            ' Dropdown creation needs a non-empty sn; the new sn and mia overwrite the cell's own.
            If createdropdown = True AndAlso sn.Length > 0 Then
                editstyle_ = editStyle.dropdown
                lockTag = True
                PubWeb.appendProp(oCell, "sn", sn)
                PubWeb.appendProp(oCell, "mia", mia)
            ElseIf doLock Then
                ' Locking leaves styles at or below -1 alone, so only editable cells become
                ' cantEdit.
                If editstyle_ > -1 Then
                    editstyle_ = editStyle.cantEdit
                    lockTag = True
                End If
            ElseIf clearDD AndAlso doUnlock Then
                If editstyle_ = editStyle.dropdown Then
                    ' Clearing a dropdown gives back the field's own style, or textbox when the
                    ' field itself is a dropdown, so the cell stops being a dropdown.
                    If f.EditStyle = editStyle.dropdown Then
                        editstyle_ = editStyle.textbox
                    Else
                        editstyle_ = f.EditStyle
                    End If
                    lockTag = True
                End If '强制解锁下拉控件
            ElseIf doUnlock Then
                ' A plain unlock restores the style saved in sOld by an earlier lock and always
                ' removes sOld; without sOld nothing changes.
                If oCell.ContainsKey("sOld") Then
                    If editstyle_ <> oCell("sOld") Then
                        editstyle_ = CInt(oCell("sOld"))
                        lockTag = True
                    End If
                    oCell.Remove("sOld")
                End If
            End If

            If lockTag Then
                ' The prior style is saved only on lock and only once, so repeated locks keep the
                ' first one and one unlock returns to it; e.g. a textbox locked to cantEdit stores
                ' sOld textbox, and unlock restores textbox and removes sOld.
                If doUnlock = False AndAlso oCell.ContainsKey("sOld") = False AndAlso oCell.ContainsKey("s") Then oCell.Add("sOld", CInt(oCell("s")))
                PubWeb.appendProp(oCell, "s", CInt(editstyle_))
            End If
        End If

        '3、判断设置srd,格式化数据

        v0 = v
        ' Display text starts from the new value when it changed, else from the cell's existing
        ' txt, falling back to the value.
        sfDsp = CStr(IIf(hasBeenTreated, v0, PubWeb.getProp(oCell, "txt", v)))
        f0 = CStr(f.FldId)
        f1 = CInt(f.BaseType)
        Dim esrd As String = ""

        ' Formatting and zero hiding run only on open or when the value changed; other calls keep
        ' the cell's txt untouched.
        If CallOnOpenCase = True OrElse hasBeenTreated = True Then '是否通过onOpen事件设置格式化
            ' Empty values and base types 6 and 7, which are handled below as picture and link,
            ' are not passed to moFormat.getValByStyle.
            If Not v0 Is Nothing AndAlso v0.Length > 0 AndAlso Not f1 = 7 AndAlso Not f1 = 6 Then
                moFormat.getValByStyle(f0, v0, sfDsp)
            End If
            '不再放到保存时来改变数据
            If TypeName(Me) = "BaseBook" Then '说明这个是baseXX.aspx
                If PubWeb.GetWorkBookOptions(moOptions, "view/window", "DisplayZeros") = "False" Then
                    If IsNumeric(v) Then sfDsp = CStr(IIf(CDbl(v) = 0, "", sfDsp)) '不显示0值，那么如果值为零，则显示空
                End If
            End If
            PubWeb.appendProp(oCell, "txt", sfDsp)
            ' Hidden cells leave here after their text is set, so they are never pushed to
            ' mhResult.
            If notEditable Then Exit Sub '不可编辑

            '只存储srd需要的单元格
            If f1 = 6 Then
                ' For types 6 and 7 the src left on the cell becomes esrd for mhResult; an empty
                ' value skips the helper but still reads any existing src. The push that follows
                ' happens only for visible sheets and only when the value changed or the style was
                ' changed.
                If Not v0 = "" Then ProcOneCell_pic_(oCell, v0, r, c)
                esrd = CStr(PubWeb.getProp(oCell, "src", ""))
            ElseIf f1 = 7 Then
                If Not v0 = "" Then ProcOneCell_link_(oCell, v0, r, c)
                esrd = CStr(PubWeb.getProp(oCell, "src", ""))
            End If
        End If

        '5、把信息加入cells(恒等于0)中，为result创建节点做准备
        '隐藏的sheet不保存到mhResult中
        If Not mhResult Is Nothing AndAlso Not moSheetInfo(sh).item("isHide") Then
            '将oCell对象的修改保存到mhResult中
            If hasBeenTreated OrElse lockTag Then PubWeb.PushCell(mhResult, sh, r, c, f1, f0, v0, sfDsp, createdropdown, CStr(IIf(lockTag, editstyle_, "")), sn, mia, esrd)
        End If

    End Sub

    ''' <summary>
    ''' Stores the incoming value in the cell's v after normalizing it by base type and reports
    ''' through valChged whether it differs from what the cell held; v is ByRef, so the caller gets
    ''' the normalized value. A change also collects dependent formula cells into mhFormulaCells.
    ''' </summary>
    Private Sub ProcOneCell_SetV_(ByRef oCell As Hashtable, ByRef v As String, ByVal f As xlField, ByVal CallOnOpenCase As Boolean, ByVal sh As Integer, ByVal r As Integer, ByVal c As Integer, ByRef valChged As Boolean, Optional ByVal createdropdown As Boolean = False)
        Dim v0 As String
        Dim f1 As Integer
        If oCell.ContainsKey("mr") OrElse oCell.ContainsKey("mc") Then Exit Sub '是合并单元格时，不判断，不计算！

        If v Is Nothing Then v = ""
        valChged = False
        ' On open, when thisBookIsNewOrTransWi_ is True, an empty incoming value does not wipe a
        ' stored one: the stored value is reused and still counts as changed, so it is formatted
        ' and pushed.
        If CallOnOpenCase AndAlso thisBookIsNewOrTransWi_() AndAlso v = "" AndAlso Not PubWeb.getProp(oCell, "v", "").ToString = "" Then
            'cell 中有值了，需要将oCell中的值取出，（txtOfSheet）和v进行比较 可能存在客户端清空了某个单元格数据，而没有设置为入库
            v = PubWeb.getProp(oCell, "v", "").ToString
            valChged = True
        Else
            ' The comparison uses the raw value before normalization, so an incoming 5.50 against
            ' a stored 5.5 counts as changed.
            If Not v.ToString = PubWeb.getProp(oCell, "v", "").ToString Then
                valChged = True
            End If
        End If

        ' Dependants are looked up with a 1-based sheet number; dropdown creation never triggers
        ' this, and on open it runs only when calAllFormulas_ is True.
        If Not createdropdown AndAlso valChged AndAlso (Not CallOnOpenCase OrElse calAllFormulas_()) Then
            moCalculator.getNeedCalCellsByParam(sh + 1, r, c, mhFormulaCells)
        End If

        v0 = v
        f1 = CInt(f.BaseType)
        If Not v0 Is Nothing AndAlso v0.Length > 0 AndAlso Not f1 = 7 AndAlso Not f1 = 6 Then
            '只要是时间类，就去掉时间部分"00:00:00"

            If f1 = 3 AndAlso v0.IndexOf("00:00:00") <> -1 Then
                ' Only the literal 00:00:00 is removed; any separator before it stays in the
                ' value.
                v0 = v0.Replace("00:00:00", "")
            End If
            '后台格式化，存储日期格式和数字格式，以解决两个打开报表中同一单元格，数字格式化不一致时，保存后的值的修改问题，
            '（如在报表1中，用0.00格式化了D6的值，而在报表2中，
            '没有定义数字格式化，则打开后D6单元格不会用0.00格式化，当用户进行位置变动时，D6会被清空）
            '因此在打开报表时，就要格式化好从数组中读出来的数据（此方法应该在数组中存入带格式的数据，但当报表中公式需要计算时，需重新计算并格式化数据以持久化数据）
            If f1 = 3 AndAlso IsNumeric(v0) Then
                ' Numeric text in a type 3 field is converted by PubWeb.numToDate; numeric text in
                ' a type 1 field is re-rendered by Format with an empty pattern, so 5.50 becomes
                ' 5.5.
                v0 = PubWeb.numToDate(v0)
            ElseIf f1 = 1 AndAlso IsNumeric(v0) Then
                v0 = Format(CDbl(v0), "")
            End If
        End If
        ' Indexer assignment adds v when absent and replaces it otherwise.
        oCell("v") = v0
        v = v0
    End Sub

#End Region


#Region "处理数据有效性"

    ''' <summary>
    ''' Applies each validation rule under sNode to every cell of its rng rectangle on sheet sh,
    ''' which is 1-based in the XML. Rules lacking rng or dv are skipped, and a rule whose t is not
    ''' above 0 adds nothing.
    ''' </summary>
    Private Sub ProcCellDataValidation(ByVal sNode As XmlElement)
        '注意有效性的值存储的时候,是一个字符串

        Dim a, b, c, r, r2 As Integer
        Dim oCell As Hashtable
        Dim DNode, FNode As XmlElement

        If sNode Is Nothing Then Exit Sub
        For Each FNode In sNode.ChildNodes
            DNode = DirectCast(FNode.SelectSingleNode("rng"), XmlElement)
            If DNode Is Nothing Then
                Continue For
            End If
            Dim dNode0 As XmlElement = DirectCast(FNode.SelectSingleNode("dv"), XmlElement)
            If dNode0 Is Nothing Then
                Continue For
            End If
            r = CInt(DNode.GetAttribute("r1"))
            r2 = CInt(DNode.GetAttribute("r2"))
            a = CInt(DNode.GetAttribute("c1"))
            b = CInt(DNode.GetAttribute("c2"))
            ' Here c holds the sheet index and a and b the column range; the loops run rows r1..r2
            ' and columns c1..c2.
            c = DNode.GetAttribute("sh") - 1
            For a0 As Int32 = r To r2
                For b0 As Int32 = a To b
                    oCell = moArrV(c)(a0)(b0)
                    ' t must be numeric, since CDbl throws on anything else.
                    If CDbl(dNode0.GetAttribute("t")) > 0 Then
                        PubWeb.appendProp(oCell, "dvt", dNode0.GetAttribute("t"))
                        ' dvsi, dvit and dvim are set only when si is exactly the string True; ime
                        ' is stored for every rule with t above 0, even if the node has no ime
                        ' attribute.
                        If dNode0.GetAttribute("si") = "True" Then
                            PubWeb.appendProp(oCell, "dvsi", dNode0.GetAttribute("si"))
                            PubWeb.appendProp(oCell, "dvit", dNode0.GetAttribute("it"))
                            PubWeb.appendProp(oCell, "dvim", dNode0.GetAttribute("im"))
                        End If
                        PubWeb.appendProp(oCell, "ime", dNode0.GetAttribute("ime"))
                    End If
                Next
            Next
        Next
    End Sub
#End Region

End Class
