
' Builds the report header on first load. Without a session connection it reports an error, binds,
' hides the add button and stops. Otherwise it passes repref and flag to the client through hidden
' fields and queues a clkMenu script: 2 for the Q flag and 4 otherwise. The add button shows only
' for the flags TRWC, TW or Q, and only if the template named by repref is web-fillable. The
' template is read locally first; only when GetOne_Local or GetProp_Local fails is it fetched
' through the session connection with GetOne. A failure there reports the error and jumps to
' CloseObj, which skips the name and fillable checks. Session webFillable receives the repref key
' and a 1 or 0, as in "key,1", and msRptName takes the template's rtName before the final
' DataBind.
Partial Public Class Appfunc_rcHead
    Inherits ESBasePage

    Public msRptName As String = ""
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.IsPostBack Then
            If Session("conn") Is Nothing Then
                errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
                Me.DataBind()
                btnAdd.Visible = False
                Exit Sub
            Else
                btnAdd.Visible = False
                Dim lActionFlag As String
                lActionFlag = CStr(Session("flag"))
                ' The menu's flag: T a template, R to read, W to fill, C to create; Q query-only.
                ' Only TRWC, TW and Q may show the add button; a report that is not web-fillable
                ' hides it again below.
                If lActionFlag = "TRWC" Or lActionFlag = "TW" Or lActionFlag = "Q" Then
                    btnAdd.Visible = True
                End If
            End If
            hidRepRef.Value = Session("repref")
            hidFlag.Value = Session("flag")
            Dim lStrScript As String = ""
            If Session("flag") = "Q" Then
                lStrScript = "clkMenu(2)"
                errWindow.innerScript(Me, lStrScript, "JavaScript", "showMsgClientScript", True, 0)
            Else
                lStrScript = "clkMenu(4)"
                errWindow.innerScript(Me, lStrScript, "JavaScript", "showMsgClientScript", True, 0)
            End If
            Dim lESTmp As New ESCore11.ESTmp
            Dim lDokey As String
            Dim lStatus As Boolean
            lDokey = Me.Session("repref")
            If Not lDokey Is Nothing AndAlso lDokey.Length > 0 Then
                lStatus = True
                If lESTmp.GetOne_Local(lDokey, thisConn.conn) Then
                    If lESTmp.GetProp_Local(thisConn.conn, lDokey) Then
                        lStatus = False
                    End If
                End If
                If lStatus Then
                    Call lESTmp.conn(thisConn.m_state)
                    If Not lESTmp.GetOne(lDokey, 1) Then
                        errWindow.errDebug(Me, lESTmp.errNumber, lESTmp.errDescription, True)
                        GoTo CloseObj
                    End If
                End If
                msRptName = lESTmp.rtName

                Session("webFillable") = lDokey & "," & IIf(lESTmp.Prop.WebFillable <> 0, 1, 0)
                If lESTmp.Prop.WebFillable = 0 Then
                    btnAdd.Visible = False
                End If
            End If
            lESTmp = Nothing
CloseObj:
            If IsNothing(msRptName) Then msRptName = ""
            Me.DataBind()
        End If

    End Sub

End Class
