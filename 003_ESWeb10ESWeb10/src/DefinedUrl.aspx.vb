' Serves an admin page that adds or edits one defined URL record: its name, address, description,
' classification, show/open flags, one optional parameter and a role/department access list.
' Page_Load checks the request first. On first load it either clears hidden state for an add or
' loads the record through ESOuterLinkClass.GetOne and fills the controls. showGrd then builds the
' one-row parameter grid, and any stored parameter is put back into it. ShowAcl passes the access
' list to the client function ShowLinkAcl. SetSave validates input, rebuilds the parameter string
' and access list from hidden fields, and calls Add or Update depending on whether hidLinkid holds
' an id.
Imports ESWCom10

Partial Public Class DefinedUrl
    Inherits ESBasePage

    Dim mhBookDatas As Hashtable

    Enum colHeaderText
        colChecked
        paraName
        paraVal
    End Enum
    ''' <summary>
    ''' Stored Paras string of the loaded record, set only on the edit path of a first load, so it
    ''' stays empty on postbacks and for new records.
    ''' </summary>
    Dim mPara As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without a session connection the page shows error S00272, binds and stops before
        ' touching thisConn.
        If Session("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            Page.DataBind()
            Exit Sub
        End If
        If mRm IsNot Nothing Then Page.DataBind()

        ' Ends the response unless a session connection exists and the admin check on
        ' thisConn.m_login passes.
        If Not (Session("conn") IsNot Nothing AndAlso (Not thisConn.m_login.isAdmin) = 0) Then
            Response.End()
        End If

        ' Sessions working by replacer are also stopped here.
        If Session("conn") Is Nothing OrElse Session("conn").workByReplacer Then
            Response.End()
        End If

        If Not Page.IsPostBack Then
            ' The client check checkUrlData must return true for the Save postback to happen.
            btnSave.Attributes.Add("onclick", "if (!checkUrlData()) return false;")

            ' Both combos hold the same two entries; SetSave maps S00491 to 1 and anything else to
            ' 0, and loading maps a false flag to S00492, so S00491 is the "yes" entry.
            cboIsView.Items.Add(mRm.GetString("S00491"))
            cboIsView.Items.Add(mRm.GetString("S00492"))

            cboIsOpen.Items.Add(mRm.GetString("S00491"))
            cboIsOpen.Items.Add(mRm.GetString("S00492"))

            '添加/修改 菜单连接
            If Request.QueryString("sType").Trim <> "" Then
                hidsType.Value = Request.QueryString("sType").Trim
                ' Clearing hidLinkid makes SetSave take the Add path; ShowAcl with no argument
                ' sends empty role and department lists to the client.
                If hidsType.Value = "AddRs" Then    '添加菜单连接
                    hidLinkid.Value = ""
                    hidDridCurPage.Value = ""
                    hidDridSortExp.Value = ""

                    hidRoleIds.Value = ""
                    hidRoleNames.Value = ""
                    hidTmpClassId.Value = ""

                    ShowAcl()
                ElseIf hidsType.Value = "EditRs" Then
                    ' Editing needs sUrlID; a non-empty hidLinkid later routes SetSave to Update
                    ' with this id.
                    If Request.QueryString("sUrlID").Trim <> "" Then
                        hidLinkid.Value = Request.QueryString("sUrlID").Trim
                    Else
                        errWindow.errDebug(Me, 3859, mRm.GetString("S00062"), True)
                        Page.DataBind()
                        Exit Sub
                    End If
                    ' The list grid's page and sort expression arrive URL-encoded and are carried
                    ' in hidden fields, decoded, or blank when absent.
                    If Request.QueryString("sSendDgridCurPage").Trim <> "" Then
                        hidDridCurPage.Value = Server.UrlDecode(Request.QueryString("sSendDgridCurPage").Trim)
                    Else
                        hidDridCurPage.Value = ""
                    End If

                    If Request.QueryString("sSendDgridSortExp").Trim <> "" Then
                        hidDridSortExp.Value = Server.UrlDecode(Request.QueryString("sSendDgridSortExp").Trim)
                    Else
                        hidDridSortExp.Value = ""
                    End If
                    Dim myOuterLink As New ESOuterLinkClass
                    myOuterLink.conn(thisConn.m_state)
                    ' On a failed load the component's own error number and text are shown and the
                    ' page stops.
                    If myOuterLink.GetOne(1, CInt(hidLinkid.Value)) = False Then
                        errWindow.errDebug(Me, myOuterLink.errNumber, myOuterLink.errDescription, True)
                        myOuterLink = Nothing
                        Page.DataBind()
                        Exit Sub
                    End If
                    txtRtClass.Text = myOuterLink.ClassName.Trim
                    ' The full class path goes to a hidden field, while the text box shows only
                    ' the class name; SetSave reduces the full path back to its last segment.
                    hidRtClass.Value = myOuterLink.ClassFullName.Trim
                    hidTmpClassId.Value = myOuterLink.ClassId
                    txtUrlName.Text = myOuterLink.name.Trim
                    txtUrlPath.Text = myOuterLink.url.Trim
                    txtUrlDes.Text = myOuterLink.Desc.Trim
                    cboIsView.SelectedValue = IIf(myOuterLink.ifShow = False, mRm.GetString("S00492"), mRm.GetString("S00491"))
                    cboIsOpen.SelectedValue = IIf(myOuterLink.ifOpen = False, mRm.GetString("S00492"), mRm.GetString("S00491"))

                    ' Kept until after showGrd, because the grid's check box and text box do not
                    ' exist yet.
                    mPara = myOuterLink.Paras
                    '角色
                    ShowAcl(myOuterLink.Acl)
                    myOuterLink = Nothing
                Else
                    errWindow.errDebug(Me, 3859, mRm.GetString("S00062"), True)
                    Page.DataBind()
                    Exit Sub
                End If
            End If
        End If
        Page.DataBind()

        showGrd()
        If mPara <> "" Then
            Dim ParasArr() As String
            ParasArr = Split(mPara, "|")
            ' Only the first segment is restored. For a stored "abc|1" the box is checked and the
            ' text becomes "abc"; the "|1" flag part is dropped.
            DirectCast(grd.Items(0).Cells(0).Controls(0), CheckBox).Checked = True
            DirectCast(grd.Items(0).Cells(1).Controls(0), TextBox).Text = ParasArr(0)

        End If


    End Sub

    Private Sub showGrd()
        ' Builds the grid only when it has no rows, so a grid that already has items is not
        ' rebound.
        If grd.Items.Count > 0 Then Exit Sub
        Dim dt As New DataTable
        With dt
            ' Three string columns titled from resources; the single row carries only the third
            ' column's text S00630, which SetSave compares against to set the parameter flag.
            .Columns.Add(New DataColumn(mRm.GetString("S00426"), GetType(String)))
            .Columns.Add(New DataColumn(mRm.GetString("S00631"), GetType(String)))
            .Columns.Add(New DataColumn(mRm.GetString("S00632"), GetType(String)))
            Dim row As DataRow

            row = dt.NewRow()
            row(2) = mRm.GetString("S00630")
            dt.Rows.Add(row)

        End With
        Dim dv As New DataView(dt)
        With grd
            .DataSource = dv
            .CellPadding = 3
            .CellSpacing = 0
            .DataBind()
            ' Widths are set on the cells of the only row after binding, since Items exists only
            ' after DataBind.
            .Items(0).Cells(0).Width = Unit.Parse("80")
            .Items(0).Cells(1).Width = Unit.Parse("179")
            .Items(0).Cells(2).Width = Unit.Parse("179")

        End With

        ' The check box and text box are added as the first control of cells 0 and 1, which is
        ' where Page_Load and SetSave look for them with Controls(0).
        Dim c0 As New CheckBox
        grd.Items(0).Cells(0).Controls.Add(c0)

        Dim c1 As New TextBox
        grd.Items(0).Cells(1).Controls.Add(c1)

    End Sub

    ''' <summary>
    ''' With no ACL, or an empty one, all four strings stay Nothing; JsString turns them into "", so
    ''' the client receives ShowLinkAcl('','','','').
    ''' </summary>
    Private Sub ShowAcl(Optional ByVal linkAcl As ESOuterLinkAcl = Nothing)
        Dim strOwnerDepts As String
        Dim strOwnerDeptNames As String
        Dim sRoleIds As String
        Dim sRoleNames As String

        If linkAcl IsNot Nothing Then
            If linkAcl.Count > 0 Then

                Dim bizAci As CESType_OuterLinkAci
                ' The ACL collection is read from index 1 to Count. Role ids and names are joined
                ' with "," and department lists with "|", so two entries give e.g. "5,7" and
                ' "1,2|3".
                For i As Integer = 1 To linkAcl.Count
                    bizAci = linkAcl.Item(i)
                    If i = 1 Then
                        sRoleIds = bizAci.roleId
                        sRoleNames = bizAci.roleName
                        strOwnerDepts = bizAci.deptIds
                        strOwnerDeptNames = bizAci.deptNames
                    Else
                        sRoleIds = sRoleIds & "," & bizAci.roleId
                        sRoleNames = sRoleNames & "," & bizAci.roleName
                        strOwnerDepts = strOwnerDepts & "|" & bizAci.deptIds
                        strOwnerDeptNames = strOwnerDeptNames & "|" & bizAci.deptNames
                    End If
                Next


            End If

        End If
        ' Only role ids and names go into hidden fields; SetSave rejects a save when hidRoleIds is
        ' empty.
        hidRoleIds.Value = sRoleIds
        hidRoleNames.Value = sRoleNames
        Dim sJobScript As String
        sJobScript = ""
        sJobScript = "<script type='text/javascript' language='javascript'>"
        sJobScript += "ShowLinkAcl('" & JsString(sRoleIds) & "','" & JsString(sRoleNames) & "','" & JsString(strOwnerDepts) & "','" & JsString(strOwnerDeptNames) & "');"
        sJobScript += "</script>"
        ClientScript.RegisterStartupScript(Me.GetType(), "sJobScript", sJobScript)
    End Sub

    Private Shared Function JsString(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder(value.Length)
        For Each ch As Char In value
            Dim code As Integer = AscW(ch)
            If code < 32 OrElse code = &H2028 OrElse code = &H2029 OrElse ch = "\"c OrElse ch = "'"c OrElse ch = """"c OrElse ch = "<"c OrElse ch = ">"c OrElse ch = "&"c Then
                sb.Append("\u").Append(code.ToString("x4"))
            Else
                sb.Append(ch)
            End If
        Next
        Return sb.ToString()
    End Function

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SetSave()
    End Sub

    ''' <summary>
    ''' Reads the form, validates it, builds the Paras string and access list, then adds or updates
    ''' the record and registers the follow-up client script.
    ''' </summary>
    Private Sub SetSave()
        Dim mhClassifyId As Integer

        Dim sName, sClass, sURL As String
        Dim sDesc As String
        Dim sView As String, sOpen As String
        Dim strPars As String


        sClass = hidRtClass.Value
        sName = txtUrlName.Text.Trim
        sURL = txtUrlPath.Text.Trim
        sDesc = txtUrlDes.Text.Trim
        sView = cboIsView.SelectedValue.Trim
        sOpen = cboIsOpen.SelectedValue.Trim
        strPars = ""


        ' An empty hidden class id means class id 0; otherwise the string is converted on
        ' assignment to the Integer.
        If hidTmpClassId.Value = "" Then
            mhClassifyId = 0
        Else
            mhClassifyId = hidTmpClassId.Value.Trim
        End If
        If sClass <> "" Then
            ' A comma-separated full class path keeps only its last segment as the class name, so
            ' "A,B,C" gives "C".
            If sClass.IndexOf(",") >= 0 Then
                Dim strSplit() As String
                strSplit = sClass.Split(",")
                Dim ubounds As Integer = UBound(strSplit)
                sClass = strSplit(ubounds)
            End If
        End If

        ' Each validation failure first calls clearData so the access list is redrawn on the
        ' returned page, then shows the message and stops.
        If sName.Equals("") Then
            clearData()
            errWindow.errDebug(Me, 3859, mRm.GetString("S00469"), True)
            Exit Sub
        End If

        If sView.Equals("") Then
            clearData()
            errWindow.errDebug(Me, 3859, mRm.GetString("S00471"), True)
            Exit Sub
        End If
        If hidRoleIds.Value.Equals("") Then
            clearData()
            errWindow.errDebug(Me, 3859, mRm.GetString("S00472"), True)
            Exit Sub
        End If


        If grd.Items.Count > 0 Then
            Dim Num As Integer
            ' Each checked row must have text. Its line is "text|Num", where Num is 1 when the
            ' third cell shows S00630 and otherwise 0. Num is declared outside the loop, so a
            ' value of 1 stays for later rows. Lines join with "||", so one row with "abc" gives
            ' "abc|1".
            For j As Integer = 0 To grd.Items.Count - 1
                If DirectCast(grd.Items(j).Cells(0).Controls(0), CheckBox).Checked Then
                    If CType(grd.Items(j).Cells(1).Controls(0), TextBox).Text = "" Then
                        clearData()
                        errWindow.errDebug(Me, 3859, mRm.GetString("S00638"), True)
                        Exit Sub
                    End If
                    '处理
                    If grd.Items(j).Cells(2).Text.Trim = mRm.GetString("S00630") Then
                        Num = 1
                    End If
                    Dim strLine As String = CStr(DirectCast(grd.Items(j).Cells(1).Controls(0), TextBox).Text) & "|" + CStr(Num)

                    strPars = IIf(strPars = "", strLine, strPars & "||" & strLine)

                End If

            Next
        End If


        Dim myOuterLink As New ESOuterLinkClass
        myOuterLink.conn(thisConn.m_state)
        With myOuterLink
            .name = sName
            .url = sURL
            .Desc = sDesc
            .ClassId = mhClassifyId
            .ClassName = sClass
            .ClassFullName = hidRtClass.Value
            .ifShow = IIf(sView = mRm.GetString("S00491"), 1, 0)
            .ifOpen = IIf(sOpen = mRm.GetString("S00491"), 1, 0)
            .CreUid = thisConn.m_state.userId
            .CreUName = thisConn.m_state.userName
            .CreTime = Now
            .Paras = strPars

        End With
        '角色属性SET
        Dim strAbleRoleIds As String
        Dim strAbleRoleNames As String
        ' The access list comes from hidRoles and hidDepts, not from the hidRoleIds value checked
        ' above; when hidRoles is blank no Acl is assigned.
        strAbleRoleIds = hidRoles.Value.Trim
        strAbleRoleNames = hidDepts.Value.Trim
        If strAbleRoleIds <> "" Then
            Dim myOuterLinkAcl As New ESOuterLinkAclClass
            Dim singleBizAci As CESType_OuterLinkAci
            Dim strSpaceArray() As String
            Dim strLineArray() As String
            Dim splitArray() As String
            Dim splitArray2() As String

            ' Entries are separated by ":" and paired by index. Each role entry is
            ' "roleId|roleName" and each department entry is "deptIds|deptNames", so both strings
            ' need the same number of entries, each containing "|". A blank role id becomes 0.
            splitArray = Split(strAbleRoleIds, ":")
            splitArray2 = Split(strAbleRoleNames, ":")
            For srIndex As Integer = 0 To splitArray.Length - 1
                strSpaceArray = Split(splitArray(srIndex), "|")
                strLineArray = Split(splitArray2(srIndex), "|")

                singleBizAci.roleId = If(strSpaceArray(0).Trim = "", 0, CInt(strSpaceArray(0).Trim))
                singleBizAci.roleName = strSpaceArray(1).Trim
                singleBizAci.deptIds = strLineArray(0).Trim
                singleBizAci.deptNames = strLineArray(1).Trim

                myOuterLinkAcl.Add(singleBizAci)
            Next
            myOuterLink.Acl = myOuterLinkAcl
        End If


        ' An empty hidLinkid means a new record; otherwise the id loaded in Page_Load is updated.
        If hidLinkid.Value = "" Then

            If myOuterLink.Add = False Then
                clearData()
                errWindow.errDebug(Me, myOuterLink.errNumber, myOuterLink.errDescription, True)
                myOuterLink = Nothing
                Exit Sub
            End If

        Else
            If myOuterLink.Update(hidLinkid.Value) = False Then
                clearData()
                errWindow.errDebug(Me, myOuterLink.errNumber, myOuterLink.errDescription, True)
                myOuterLink = Nothing
                Exit Sub
            End If

        End If


        ' The success alert is written straight into the response, ahead of the page markup,
        ' before the mode-specific startup script is registered.
        Response.Write("<script type='text/javascript' language='javascript'>alert('" & mRm.GetString("S00146") & "');</script>")

        ' After an add the client asks about adding another record; after an edit it returns to
        ' the list. Any other mode shows error S00062.
        If hidsType.Value = "AddRs" Then
            Dim sSriptText As String = ""
            sSriptText = "<script type='text/javascript' language='javascript'>"
            sSriptText += " IsAddNextRecord();"
            sSriptText += "</script>"
            ClientScript.RegisterStartupScript(Me.GetType(), "sScript", sSriptText)
        ElseIf hidsType.Value = "EditRs" Then
            Dim sSriptText As String = ""
            sSriptText = "<script type='text/javascript' language='javascript'>"

            sSriptText += "GoDefinedUrlList();"
            sSriptText += "</script>"
            ClientScript.RegisterStartupScript(Me.GetType(), "sScript", sSriptText)

        Else
            myOuterLink = Nothing
            errWindow.errDebug(Me, 3859, mRm.GetString("S00062"), True)
            Exit Sub
        End If


        myOuterLink = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the access list from hidRoles and hidDepts using the same ":" and "|" layout as
    ''' SetSave, and redraws it through ShowAcl so a failed save keeps the user's choices.
    ''' </summary>
    Private Sub clearData()
        Dim mRolesArr As String = hidRoles.Value
        Dim mDeptsArr As String = hidDepts.Value

        ' With no role entries, every ACL hidden field is cleared and the client is sent empty
        ' lists.
        If mRolesArr = "" Then
            hidRoleIds.Value = ""
            hidRoleNames.Value = ""
            hidDeptIds.Value = ""
            hidDeptNames.Value = ""
            hidRoles.Value = ""
            hidDepts.Value = ""
            ShowAcl()
            Exit Sub

        End If

        Dim myOuterLinkAcl As New ESOuterLinkAclClass
        Dim singleBizAci As CESType_OuterLinkAci
        Dim strSpaceArray() As String
        Dim strLineArray() As String
        Dim splitArray() As String
        Dim splitArray2() As String

        splitArray = mRolesArr.Split(":")
        splitArray2 = mDeptsArr.Split(":")
        For srIndex As Integer = 0 To UBound(splitArray)
            strSpaceArray = Split(splitArray(srIndex), "|")
            strLineArray = Split(CStr(splitArray2(srIndex)), "|")

            ' The role id text is converted on assignment; unlike SetSave, a blank id is not
            ' mapped to 0 here.
            singleBizAci.roleId = strSpaceArray(0)
            singleBizAci.roleName = strSpaceArray(1)
            singleBizAci.deptIds = strLineArray(0)
            singleBizAci.deptNames = strLineArray(1)

            myOuterLinkAcl.Add(singleBizAci)
        Next


        ShowAcl(myOuterLinkAcl)

    End Sub

End Class
