' Stand-in for ESCore11's opening of a template and of a case on the server database
' (ESCommon.ServerDb): a new case or a saved one (es_case, es_work_item, es_case_lock, the data
' tables T<table id>) is copied into the session's local database under a new book key kk, in
' local tables T<table id>(kk, rn, cn, mark, F<field id>…, an empty value as ""); the template's
' settings (es_tmp, es_tmp_prop), its layout XML (es_tmp_css), the field XML of its tables, print
' settings (es_tmp_print) and the user's rights (es_tmp_acl).
Imports ESCommon

' An XML text as the library hands it out: the caller reads .xml.
Public Class ESXmlText
    Public xml As String
End Class

Friend Module XmlParts
    Sub SetAttrs(ByVal e As Xml.XmlElement, ByVal ParamArray nv() As Object)
        For i = 0 To nv.Length - 1 Step 2
            e.SetAttribute(CStr(nv(i)), CStr(nv(i + 1)))
        Next
    End Sub

    ' The number of column letters ("A" 1, "AA" 27).
    Function ColNo(ByVal letters As String) As Integer
        For Each ch In letters
            ColNo = ColNo * 26 + Asc(ch) - 64
        Next
    End Function
End Module

Partial Public Class ESM
    ' The latest case of template linkRtId whose fields named para(0, i) hold para(2, i), for
    ' the parameters 0 to paraCount marked as conditions (para(3, i) = 1), into linkRcId ("" when
    ' none); hasTmpAcl is True when the user may read but not change that template's cases.
    ' rcId and linkEditMode change nothing here.
    Public Function GetLinkCaseRcId(ByVal rcId As String, ByVal para As Object, ByVal paraCount As Integer, ByVal linkRtId As String, ByRef linkRcId As Object, ByRef hasTmpAcl As Object, ByVal linkEditMode As Integer) As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = Db(), sql = "select rc_id from es_case where rt_id = ?", p As New List(Of Object) From {linkRtId}
        For i = 0 To paraCount
            If CInt(para(3, i)) <> 1 Then Continue For
            Dim f = dba.ExecQuery("select f.id, f.tab_id from es_tmp_field f join es_tmp_table t on t.id = f.tab_id where t.rt_id = ? and f.name = ?", ServerDb.P(linkRtId, para(0, i)))
            If f.EOF Then Return Fail("The linked template has no field " & CStr(para(0, i)) & ".")
            sql &= " and rc_id in (select rc_id from T" & CInt(f.Fields(1)) & " where F" & CInt(f.Fields(0)) & " = ?)" : p.Add(para(2, i))
        Next
        Dim rs = dba.ExecQuery(sql & " order by rc_id desc limit 1", ServerDb.P(p.ToArray()))
        linkRcId = If(rs.EOF, "", CStr(rs.Fields(0)))
        hasTmpAcl = Not GetTmpAcl_withUser(linkRtId, mState.userId, Enum_TmpAcl.Enum_Acl_UseNode)
        Return True
    End Function

    ' Whether userId may change the cases of template rtId (acl changes nothing here).
    Public Function GetTmpAcl_withUser(ByVal rtId As String, ByVal userId As Integer, ByVal acl As Enum_TmpAcl) As Boolean
        Dim rs = Db().ExecQuery("with " & ESMenu.UserAcl & " select u from ua where rt_id = ?", ServerDb.P(userId, userId, rtId))
        Return Not rs.EOF AndAlso CInt(rs.Fields(0)) <> 0
    End Function

    ' A new case of template rtId for user userId (the session's user when 0): a new book key kk
    ' and the template's local tables; the case gets its id when it is saved. Refused without the
    ' right to create.
    Public Function caseNew(ByVal rtId As String, ByRef filter As Object, ByRef rcId As Object, ByRef wiId As Object, ByRef piId As Object, ByRef wftId As Object, ByRef wftName As Object, ByRef kk As Object, ByRef lockFlds As Object, ByRef hideFlds As Object, ByRef changedFlds As Object, ByVal fromLink As Boolean, ByVal linkPara As Object, ByVal userId As Integer, ByRef logoutAfterCommit As Object, ByVal initData As String) As Boolean
        If Not HasRight(rtId, "c", userId) Then Return Refuse(-2, "No right to create cases of this template.")
        rcId = "" : wiId = "" : piId = "" : wftId = 0 : wftName = "" : changedFlds = ""
        FieldAcl(rtId, userId, lockFlds, hideFlds)
        kk = Guid.NewGuid().ToString("N")
        LocalTables(rtId, CStr(kk))
        DropDowns(rtId, CStr(kk))
        Return True
    End Function

    ' Opens the case rcId, or the case of the work item wiId: its template, task, and its data in
    ' the local tables under a new kk. An editable open (not isReadOnly, not noLock) locks the
    ' case for the session; a case another session holds opens read-only. The user needs the
    ' right to read the template's cases unless a notice or a link opens the case.
    Public Function CaseOpen(ByVal rcId As String, ByRef wiId As Object, ByRef isReadOnly As Object, ByRef filter As Object, ByRef rtId As Object, ByRef filter2 As Object, ByRef docCreated As Object, ByRef kk As Object, ByRef wftId As Object, ByRef wftName As Object, ByRef piId As Object, ByRef lockFlds As Object, ByRef hideFlds As Object, ByRef changedFlds As Object, ByRef wiTempSaved As Object, ByRef isFirst As Object, ByRef logoutAfterCommit As Object, ByRef saveRetData As Object, ByRef wiReadOnly As Object, ByVal isNoticeOrLink As Boolean, ByVal noLock As Boolean) As Boolean
        Dim dba = Db()
        wftId = 0 : wftName = "" : piId = "" : changedFlds = ""
        If CStr(wiId) <> "" Then
            Dim w = dba.ExecQuery("select w.rc_id, w.task_id, k.name, w.state from es_work_item w join es_wf_task k on k.id = w.task_id where w.id = ?", ServerDb.P(wiId))
            If w.EOF Then Return Refuse(-3, "The work item does not exist.")
            rcId = CStr(w.Fields(0)) : wftId = CInt(w.Fields(1)) : wftName = CStr(w.Fields(2))
            wiReadOnly = CInt(w.Fields(3)) <> 0
        End If
        Dim c = dba.ExecQuery("select rt_id from es_case where rc_id = ?", ServerDb.P(rcId))
        If c.EOF Then Return Refuse(-3, "The case does not exist.")
        rtId = CStr(c.Fields(0))
        If Not isNoticeOrLink AndAlso Not HasRight(rtId, "r") Then Return Refuse(-2, "No right to read cases of this template.")
        FieldAcl(rtId, 0, lockFlds, hideFlds)
        If Not CBool(isReadOnly) AndAlso Not noLock Then
            If Not dba.ExecQuery("select 1 from es_case_lock where rc_id = ? and ses_id <> ?", ServerDb.P(rcId, mState.sesId)).EOF Then
                isReadOnly = True
            Else
                dba.ExecSql("insert into es_case_lock (rc_id, wi_id, ses_id, user_id) values (?, ?, ?, ?)", ServerDb.P(rcId, Val(wiId), mState.sesId, mState.userId))
            End If
        End If
        kk = Guid.NewGuid().ToString("N")
        For Each t In LocalTables(rtId, "")
            Dim rs = dba.ExecQuery("select * from T" & t & " where rc_id = ? order by rn", ServerDb.P(rcId))
            Do Until rs.EOF
                Dim names As New List(Of String) From {"kk"}, vals As New List(Of Object) From {kk}
                For i = 0 To rs.FieldCount - 1
                    If rs.FieldName(i) <> "rc_id" Then names.Add(rs.FieldName(i)) : vals.Add(rs.Fields(i, ""))
                Next
                mLocal.Execute("insert into T" & t & " (" & String.Join(",", names) & ") values (" & String.Join(",", names.Select(Function(n) "?")) & ")", vals.ToArray())
                rs.moveNext()
            Loop
        Next
        LocalTables(rtId, CStr(kk))
        DropDowns(rtId, CStr(kk))
        docCreated = True : wiTempSaved = False : isFirst = 0
        Return True
    End Function

    ' The rights rows a of template rtId (the first parameter) that apply to a user (the next two):
    ' his own and his roles', with their editable (e) and hidden (h) field ids between commas.
    Friend Const FieldAclRows As String = "a as (select ',' || flds_editable || ',' as e, ',' || flds_hidden || ',' as h from es_tmp_acl where rt_id = ? and ((auth_type = 0 and role_id in (select role_id from es_user_role where user_id = ?)) or (auth_type = 1 and user_id = ?)))"

    ' The fields of template rtId that user userId (the session's user when 0) may not see,
    ' hideFlds (";"-separated ids), and may not change, lockFlds (comma list of ids): those that
    ' a rights row of his or of his roles hides, and those that such a row leaves out of its
    ' editable fields (an empty list leaves out none).
    Private Sub FieldAcl(ByVal rtId As String, ByVal userId As Integer, ByRef lockFlds As Object, ByRef hideFlds As Object)
        If userId = 0 Then userId = mState.userId
        Dim rs = Db().ExecQuery("with " & FieldAclRows & " select coalesce(group_concat(case when exists (select 1 from a where instr(a.e, ',' || f.id || ',') = 0 and a.e <> ',,') then f.id end, ','), ''), " &
            "coalesce(group_concat(case when exists (select 1 from a where instr(a.h, ',' || f.id || ',') > 0) then f.id end, ';'), '') " &
            "from es_tmp_field f join es_tmp_table t on t.id = f.tab_id where t.rt_id = ?", ServerDb.P(rtId, userId, userId, rtId))
        lockFlds = CStr(rs.Fields(0)) : hideFlds = CStr(rs.Fields(1))
    End Sub

    ' Whether user userId (the session's user when 0) has the right ("c", "u", "d" or "r") on
    ' template rtId.
    Private Function HasRight(ByVal rtId As String, ByVal right As String, Optional ByVal userId As Integer = 0) As Boolean
        If userId = 0 Then userId = mState.userId
        Return Not Db().ExecQuery("with " & ESMenu.UserAcl & " select 1 from ua where rt_id = ? and " & right & " > 0", ServerDb.P(userId, userId, rtId)).EOF
    End Function

    Private Function Refuse(ByVal num As Integer, ByVal desc As String) As Boolean
        errNumber = num
        errDescription = desc
        Return False
    End Function

    ' Creates the local table of each table of template rtId that the session lacks, and gives
    ' each one-record table (style 1) its record of book kk when it has none; returns the ids.
    Friend Function LocalTables(ByVal rtId As String, ByVal kk As String) As List(Of Integer)
        Dim dba = Db(), ids As New List(Of Integer)
        Dim rs = dba.ExecQuery("select t.id, group_concat('F' || f.id || case f.base_type when 1 then ' double' else ' text' end, ', '), t.style from es_tmp_table t join es_tmp_field f on f.tab_id = t.id where t.rt_id = ? group by t.id order by t.id", ServerDb.P(rtId))
        Do Until rs.EOF
            Dim t = "T" & rs.Fields(0)
            ids.Add(CInt(rs.Fields(0)))
            mLocal.Execute("create table if not exists " & t & " (kk text, rn integer default 1, cn integer default 1, mark integer default 0, " & rs.Fields(1) & ")")
            If kk <> "" AndAlso CInt(rs.Fields(2)) = CESEnum_TabStyle.Fixed Then mLocal.Execute("insert into " & t & " (kk) select ? where not exists (select 1 from " & t & " where kk = ?)", New Object() {kk, kk})
            rs.moveNext()
        Loop
        Return ids
    End Function

    ' Gives book kk a drop-down list (case_dd) for each field of template rtId whose standard is
    ' a drop-down (std_type 3): named as the standard, waiting to be bound to the whole field
    ' (case_dd_rf, rn and cn 0), editable when the standard allows input (mia), and holding
    ' (case_dd_v) the return-text column of the rows of the standard list std_id.
    Private Sub DropDowns(ByVal rtId As String, ByVal kk As String)
        Dim rs = Db().ExecQuery("select f.tab_id, f.id, s.std_id, s.std_name, s.mia from es_tmp_field f join es_tmp_table t on t.id = f.tab_id join es_tmp_field_std s on s.fld_id = f.id where t.rt_id = ? and s.std_type = 3 order by f.id", ServerDb.P(rtId))
        Do Until rs.EOF
            Dim name = CStr(rs.Fields(3)), l As New ESStdList
            mLocal.Execute("insert into case_dd (kk, cboName, waiting, canEdit) values (?, ?, 1, ?)", New Object() {kk, name, rs.Fields(4)})
            mLocal.Execute("insert into case_dd_rf (kk, rttId, rtfId, rn, cn, cboName) values (?, ?, ?, 0, 0, ?)", New Object() {kk, rs.Fields(0), rs.Fields(1), name})
            l.conn(mState)
            If l.GetOne(CESEnum_STDTree.cESId, rs.Fields(2)) Then
                Dim col = l.Cast(Of CESType_ListFld).First(Function(f) f.isReturnText).dispName, v = l.Execute("", 0, 1, "", "", rtId, kk, mLocal, "", 0, Nothing, "")
                Do Until v.EOF
                    mLocal.Execute("insert into case_dd_v (kk, cboName, v) values (?, ?, ?)", New Object() {kk, name, v.Fields(col)})
                    v.moveNext()
                Loop
            End If
            rs.moveNext()
        Loop
    End Sub
End Class

Partial Public Class ESTmp
    ' Reads template rtId's name, number, version and whether it only serves queries.
    Public Function GetOne_Local(ByVal rtId As String, ByVal localConn As zenvoRia.cConnection) As Boolean
        Dim rs = Db().ExecQuery("select id, name, no, version, qry_only from es_tmp where id = ?", ServerDb.P(rtId))
        If rs.EOF Then
            errNumber = -3 : errDescription = "The template does not exist."
            Return False
        End If
        Me.rtId = CStr(rs.Fields(0)) : rtName = CStr(rs.Fields(1)) : RtNo = CStr(rs.Fields(2)) : version = CStr(rs.Fields(3)) : qryOnly = CInt(rs.Fields(4)) <> 0
        Return True
    End Function

    ' Reads template rtId's settings, and puts its fill properties in the local table
    ' Rt_FillProp (rtId, the fields the user may fill or "*", -, -, the fields numbered before
    ' saving).
    Public Function GetProp_Local(ByVal localConn As zenvoRia.cConnection, ByVal rtId As String) As Boolean
        Dim rs = Db().ExecQuery("select make_web, lock_formula, prompt_print, prompt_next, no_save_no_print, web_fillable from es_tmp_prop where rt_id = ?", ServerDb.P(rtId))
        If Not rs.EOF Then
            Prop.makeWeb = CInt(rs.Fields(0)) : Prop.LockFormula = CInt(rs.Fields(1)) : Prop.PromptPrint = CInt(rs.Fields(2)) : Prop.PromptNext = CInt(rs.Fields(3)) : Prop.NoSaveNoPrint = CInt(rs.Fields(4)) <> 0 : Prop.WebFillable = CInt(rs.Fields(5))
        End If
        localConn.Execute("create table if not exists Rt_FillProp (rtId text, fillProp text, c2 text, c3 text, autoIds text)")
        localConn.Execute("delete from Rt_FillProp where rtId = ?", New Object() {rtId})
        localConn.Execute("insert into Rt_FillProp values (?, '*', '', '', '')", New Object() {rtId})
        Return True
    End Function

    ' The layout XML (WebContent) of template rtId, empty when it was never saved, with the
    ' formulas of its fields in fs: per formula <fm><txt1> the formula with a parameter P<n> for
    ' each cell or range it reads, <pas><pa i sh>P<n></pa></pas>, <rcs><rc sh r1 c1 r2 c2 deep>
    ' the field's cell with <pc i sh r1 c1 r2 c2/> the cells of each parameter</rc></rcs></fm>.
    Public Function GetCss(ByVal rtId As String) As String
        Dim dba = Db()
        Dim rs = dba.ExecQuery("select xml from es_tmp_css where rt_id = ?", ServerDb.P(rtId))
        If rs.EOF Then Return ""
        Dim doc As New Xml.XmlDocument
        doc.LoadXml(CStr(rs.Fields(0)))
        Dim fs = doc.DocumentElement.SelectSingleNode("fs")
        Dim deep = 0
        rs = dba.ExecQuery("select t.sheet_id, f.r, f.c, f.formula from es_tmp_field f join es_tmp_table t on t.id = f.tab_id where t.rt_id = ? and f.formula <> '' order by f.id", ServerDb.P(rtId))
        Do Until rs.EOF
            Dim sh = CStr(rs.Fields(0)), n = 0, fm = doc.CreateElement("fm"), pas = doc.CreateElement("pas"), rc = doc.CreateElement("rc")
            deep += 1
            SetAttrs(rc, "sh", sh, "r1", rs.Fields(1), "c1", rs.Fields(2), "r2", rs.Fields(1), "c2", rs.Fields(2), "deep", deep)
            Dim txt = Text.RegularExpressions.Regex.Replace(CStr(rs.Fields(3)).TrimStart("="c), "\$?([A-Z]{1,3})\$?(\d+)(?::\$?([A-Z]{1,3})\$?(\d+))?",
                Function(m)
                    n += 1
                    Dim pa = doc.CreateElement("pa"), pc = doc.CreateElement("pc")
                    pa.InnerText = "P" & n
                    SetAttrs(pa, "i", n, "sh", sh)
                    pas.AppendChild(pa)
                    Dim g2 = If(m.Groups(3).Success, 3, 1)
                    SetAttrs(pc, "i", n, "sh", sh, "r1", m.Groups(2).Value, "c1", ColNo(m.Groups(1).Value), "r2", m.Groups(g2 + 1).Value, "c2", ColNo(m.Groups(g2).Value))
                    rc.AppendChild(pc)
                    Return "P" & n
                End Function)
            fm.AppendChild(doc.CreateElement("txt1")).InnerText = txt
            fm.AppendChild(pas)
            fm.AppendChild(doc.CreateElement("rcs")).AppendChild(rc)
            fs.AppendChild(fm)
            rs.moveNext()
        Loop
        Return doc.OuterXml
    End Function
End Class

Partial Public Class ESxlTables
    ' The field XML of template rtId's tables as the page reads it (n the local names T<id> and
    ' F<id>): <ts><t i n sh s r1 c1 r2 c2><f i n sh r1 c1 r2 c2 hm bt s nn rules st sn mia tree/></t></ts>,
    ' s the field's standard type (0 none, 3 a drop-down, 4 a tree, 5 a list, 6 dynamic), nn 1 when
    ' it must be filled, rules the rules a change of it runs.
    Public Function GenerateXML(ByVal forWeb As Boolean, ByVal wftId As Object, ByVal dataXml As String, ByVal rtId As String, ByVal needInitial As String) As Object
        Dim doc As New Xml.XmlDocument, ts = doc.AppendChild(doc.CreateElement("ts"))
        Dim rs = Db().ExecQuery("select t.id, t.sheet_id, t.style, f.id, f.r, f.c, f.base_type, max(f.r, f.r2), coalesce(s.std_type, 0), coalesce(s.std_id, ''), coalesce(s.std_name, ''), coalesce(s.mia, 0), f.not_null, f.rules " &
            "from es_tmp_table t join es_tmp_field f on f.tab_id = t.id left join es_tmp_field_std s on s.fld_id = f.id where t.rt_id = ? order by t.id, f.id", ServerDb.P(rtId))
        Dim t As Xml.XmlElement = Nothing
        Do Until rs.EOF
            If t Is Nothing OrElse t.GetAttribute("i") <> CStr(rs.Fields(0)) Then
                t = CType(ts.AppendChild(doc.CreateElement("t")), Xml.XmlElement)
                SetAttrs(t, "i", rs.Fields(0), "n", "T" & CStr(rs.Fields(0)), "sh", rs.Fields(1), "s", rs.Fields(2), "r1", rs.Fields(4), "c1", rs.Fields(5), "r2", rs.Fields(7), "c2", rs.Fields(5))
            End If
            Dim f = CType(t.AppendChild(doc.CreateElement("f")), Xml.XmlElement)
            SetAttrs(f, "i", rs.Fields(3), "n", "F" & CStr(rs.Fields(3)), "sh", rs.Fields(1), "r1", rs.Fields(4), "c1", rs.Fields(5), "r2", rs.Fields(7), "c2", rs.Fields(5), "hm", 0, "bt", rs.Fields(6), "s", rs.Fields(8), "nn", rs.Fields(12), "rules", rs.Fields(13))
            If CStr(rs.Fields(9)) <> "" Then SetAttrs(f, "st", rs.Fields(9), "sn", rs.Fields(10), "tree", rs.Fields(10), "mia", rs.Fields(11))
            For Each a In New String() {"r1", "c1"}
                t.SetAttribute(a, CStr(Math.Min(CInt(t.GetAttribute(a)), CInt(f.GetAttribute(a)))))
            Next
            For Each a In New String() {"r2", "c2"}
                t.SetAttribute(a, CStr(Math.Max(CInt(t.GetAttribute(a)), CInt(f.GetAttribute(a)))))
            Next
            rs.moveNext()
        Loop
        Return New ESXmlText With {.xml = doc.OuterXml}
    End Function
End Class

Partial Public Class ESACMgr
    ' The user's rights on template rtId: canExport when the user may read its cases, canPrint
    ' when the template has print settings.
    Public Function UserTmpAcl(ByVal userId As Integer, ByVal rtId As String, ByRef canExport As Object, ByRef canPrint As Object, ByVal quiet As Boolean) As Boolean
        Dim rs = Db().ExecQuery("with " & ESMenu.UserAcl & " select coalesce((select r from ua where rt_id = ?), 0), (select count(*) from es_tmp_print where rt_id = ?)", ServerDb.P(userId, userId, rtId, rtId))
        canExport = CInt(rs.Fields(0)) > 0
        canPrint = CInt(rs.Fields(1)) > 0
        Return True
    End Function
End Class

Partial Public Class ESSheetProps
    Private mRtId As String

    Public Sub init(ByVal rtId As String, ByVal printType As Short)
        mRtId = rtId
    End Sub

    ' Loads the print settings of the template into Prop (.xml); Nothing when it has none.
    Public Sub Load()
        Dim rs = Db().ExecQuery("select xml from es_tmp_print where rt_id = ?", ServerDb.P(mRtId))
        Prop = If(rs.EOF, Nothing, New ESXmlText With {.xml = CStr(rs.Fields(0))})
    End Sub
End Class

Partial Public Class ESxlField
    ' Reads the field's standard values (es_tmp_field_std), link (es_tmp_field_link), and the
    ' condition (es_tmp_field_dyn) that picks one of its standards (es_tmp_field_stdlist) per cell.
    Friend Sub LoadSettings(ByVal dba As IDBAccessor)
        Dim rs = dba.ExecQuery("select s.std_type, s.std_id, s.std_name, l.link_type, l.link_rt_id, l.link_url, l.link_para, l.link_edit_mode, d.cond, s.multi_sel from es_tmp_field f left join es_tmp_field_std s on s.fld_id = f.id left join es_tmp_field_link l on l.fld_id = f.id left join es_tmp_field_dyn d on d.fld_id = f.id where f.id = ?", ServerDb.P(Id))
        If Not IsDBNull(rs.Fields(0)) Then stdType = CInt(rs.Fields(0)) : stdId = CStr(rs.Fields(1)) : stdName = CStr(rs.Fields(2)) : multiSelList = CInt(rs.Fields(9)) <> 0
        If Not IsDBNull(rs.Fields(3)) Then linkType = CInt(rs.Fields(3)) : linkRtId = CStr(rs.Fields(4)) : linkUrl = CStr(rs.Fields(5)) : linkPara = CStr(rs.Fields(6)) : linkEditMode = CInt(rs.Fields(7))
        If Not IsDBNull(rs.Fields(8)) Then OpCondSpec = CStr(rs.Fields(8))
        rs = dba.ExecQuery("select no, std_type, std_name, mia from es_tmp_field_stdlist where fld_id = ? order by no", ServerDb.P(Id))
        Do Until rs.EOF
            FldStdList.Add(New CesFldStdList With {.stdId = CInt(rs.Fields(0)), .stdType = CInt(rs.Fields(1)), .stdName = CStr(rs.Fields(2)), .StdMia = CInt(rs.Fields(3))}, CStr(rs.Fields(0)))
            rs.moveNext()
        Loop
    End Sub
End Class
