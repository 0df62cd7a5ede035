Imports System.Web.UI

Public Class Menu

    ''' <summary>
    ''' 显示树型菜单
    ''' </summary>
    ''' <param name="myPage">WEB窗体</param>
    ''' <param name="arrMenu">菜单数组</param>
    ''' <remarks></remarks>
    Public Sub ShowTree(ByRef myPage As Page, ByVal arrMenu As System.Array, ByVal startnum As Short)
        ' The whole tree is built in one buffer and handed to the page as a single startup block
        ' at the end.
        Dim strOut As New System.Text.StringBuilder
        Dim imgSrc As String
        imgSrc = "../images/plus.gif"
        Dim i, n, m As Integer
        Dim strPath As String
        Dim strTmp As String
        strTmp = ""
        ' Group numbers start at startnum because n is raised before each group is written. With
        ' startnum 3 and captions A, A, B, the ids are Img3/item3/Content3 and
        ' Img4/item4/Content4, matching the number passed to turnit.
        n = startnum - 1
        With strOut
            .Append("<table width=100% height=100% border=0 cellpadding=0 cellspacing=0 id='left' >")
            .Append("<tr>")
            .Append("<td valign=top>")
            .Append("<table width='170' border='0' cellspacing='0' cellpadding='0' style='margin-left:5px;margin-top:10px'>")
            ' Items are the columns of the array: row 0 holds the group caption, row 1 the link
            ' text and row 2 the link URL.
            m = UBound(arrMenu, 2)
            For i = 0 To m
                strPath = arrMenu(0, i)
                ' A new group begins whenever the caption differs from the previous column, so
                ' items must be sorted by group. The same caption in two separated runs yields two
                ' groups.
                If strPath <> strTmp Then
                    n = n + 1
                    strTmp = strPath
                    ' Closes the previous group's inner table and row before opening the next one;
                    ' the first group has nothing to close.
                    If i > 0 Then .Append("</table></td></tr>")
                    .Append("<tr height=18>")
                    .Append("<td width='9' background='../images/plus_bg.gif' STYLE=cursor:'pointer'; onmouseup=turnit(" & n & ");>")
                    .Append("<img src=" & imgSrc & " id= Img" & n & ">")
                    .Append("</td>")

                    .Append("<td id=item" & n & " onmouseup=turnit(" & n & "); style=cursor:'pointer'; align='left' nowrap=nowrap>")
                    .Append("<img src='../images/i03.gif' width='18' height='18' border='0' align='left'>" + "&nbsp;&nbsp;")
                    .Append(arrMenu(0, i))
                    .Append("</td>")
                    .Append("</tr>")
                    .Append("<tr>")
                    ' The side cell omits the plus_bg background only when the last column opens
                    ' its own group.
                    If i = m Then
                        .Append("<td width='9' id=Aux" & n & " style='display:none'></td>")
                    Else
                        .Append("<td width='9' background='../images/plus_bg.gif' id=Aux" & n & " style='display:none'></td>")
                    End If
                    .Append("<td id=Content" & n & " style='display:none'>")
                    .Append(vbTab & "<table width='100%' border=0 cellpadding=0 cellspacing=0>")
                End If
                .Append("<tr height=18>")
                ' Only the final column gets the i04c image; every other item, including the last
                ' item of earlier groups, gets i04b.
                If i = m Then
                    .Append("<td height=16 nowrap=nowrap><img src='../images/i04c.gif' border='0' align='left'><img src='../images/i05.gif' width='17' height='17' border='0' align='left'>")
                Else
                    .Append("<td height=16 nowrap=nowrap><img src='../images/i04b.gif' border='0' align='left'><img src='../images/i05.gif' width='17' height='17' border='0' align='left'>")
                End If
                ' All links open in the window named by the session's target value.
                .Append("<a href=" & Trim(arrMenu(2, i)) & " target=" & myPage.Session("target") & ">" & arrMenu(1, i) & "</a>")
                .Append("</td>")
                .Append("</tr>")

            Next

            ' After the loop i equals m + 1, so this closes the last group whenever any column
            ' exists. With no columns m is -1, the loop never runs and i stays 0.
            If i > 0 Then .Append("</table></td></tr>")
            .Append("</table>")
            .Append("</td></tr></table>")
        End With
        ' The block is registered under a fixed type and key, so ASP.NET ignores a second call on
        ' the same page and only the first tree is emitted.
        myPage.ClientScript.RegisterStartupScript(Me.GetType, "aaa", strOut.ToString())
    End Sub

    ''' <summary>
    ''' 显示菜单的标题
    ''' </summary>
    ''' <param name="myPage">WEB窗体</param>
    ''' <param name="menuTitle">菜单的标题</param>
    ''' <remarks></remarks>
    Public Sub showMenuTitle(ByRef myPage As Page, ByVal menuTitle As String)
        ' Written straight to the response, so the title lands wherever output stands at the call.
        ' The focusColor application value colours both the caption and the rule row below it.
        With myPage
            .Response.Write("<table border=0 width=100% cellspacing=0 >")
            .Response.Write("  <tr>")
            .Response.Write("    <td width=100% height=10>&nbsp;</td>")
            .Response.Write("  </tr>")
            .Response.Write("  <tr>")
            .Response.Write("    <td width=100% ><font color=" & myPage.Application("focusColor") & ">&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & Trim(menuTitle) & "</font></td>")
            .Response.Write("  </tr>")
            .Response.Write("  <tr>")
            .Response.Write("    <td width=100% bgcolor=#FFFFFF></td>")
            .Response.Write("  </tr>")
            .Response.Write("  <tr>")
            .Response.Write("    <td width=100% bgcolor=" & myPage.Application("focusColor") & "></td>")
            .Response.Write("  </tr>")
            .Response.Write("  <tr>")
            .Response.Write("    <td width=100% >&nbsp; </td>")
            .Response.Write("  </tr>")
            .Response.Write("</table>")

        End With
    End Sub

End Class
