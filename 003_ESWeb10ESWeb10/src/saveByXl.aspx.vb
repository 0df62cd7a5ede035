
' At Init, picks up the session's bookDatas hashtable if there is one, and sets the label and
' button captions from mRm. On first load it requires a session connection and reports an error
' without one. With a connection it copies the user id and session id into the txtUserId and
' txtConnId fields before binding.
Partial Public Class Appfunc_saveByXl
    Inherits ESBasePage

    Private thisBookData As BookData
    Private mhBookDatas As Hashtable
    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        If Not Session("bookDatas") Is Nothing Then
            mhBookDatas = CType(Session("bookDatas"), Hashtable)
        End If


        l1.Text = mRm.GetString("S00190")
        l2.Text = mRm.GetString("S00191")
        l3.Text = mRm.GetString("S00192")
        l4.Text = mRm.GetString("S00193")
        l5.Text = mRm.GetString("S00194")

        btnNewFile.Text = mRm.GetString("S02006")
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.IsPostBack Then
            If Session("conn") Is Nothing Then
                errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
                Me.Page.DataBind()
                Exit Sub
            End If

            txtUserId.Value = thisConn.m_state.userId
            txtConnId.Value = thisConn.m_state.sesId

            Me.Page.DataBind()
        Else
        End If
    End Sub

End Class
