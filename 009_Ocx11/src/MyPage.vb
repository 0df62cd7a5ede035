''' <summary>
''' A pager bar that shows the record count and the current and total page, and lets the user change
''' page through link labels or by typing a page number. The host calls setPageInfo to turn paging
''' on or off and set the page size. After each data load it calls showPageInfo, which recomputes
''' the page count, clamps the index and refreshes labels and layout. Every navigation raises
''' PageIndexChanged with the index and page size, so the host reloads and calls showPageInfo again.
''' The multi-select and statistic check boxes report changes through their own events.
''' </summary>
<System.Drawing.ToolboxBitmapAttribute(GetType(HScrollBar))> _
Public Class MyPage
    Inherits System.Windows.Forms.UserControl
    Private pageCount_ As Integer
    Private currentPageIndex_ As Integer
    Private recordNum_ As Integer
    Private multiSelect_ As Boolean
    ''' <summary>
    ''' Set in KeyDown and read in the KeyPress that follows, so a character from a non-digit key is
    ''' swallowed before it reaches the text box.
    ''' </summary>
    Private nonNumberEntered As Boolean = False
    Private showTitle_ As Boolean

    Private pageSize_ As Integer '当前页面大小,为0表示不分页
    ''' <summary>
    ''' Size chosen by the host, kept so that ticking chkByPage again restores it after paging was
    ''' turned off.
    ''' </summary>
    Private userPageSize_ As Integer
    Private statisticSelect_ As Boolean

#Region "页码操作类型"
    Private Enum PageOpt
        pageFirst
        pagePrev
        pageNext
        pageLast
    End Enum
#End Region

#Region "事件"
    Public Event StatisticChanged(ByVal [checked] As Boolean)
    Public Event MultiChanged(ByVal [checked] As Boolean)
    Public Event PageIndexChanged(ByVal pageIndex As Integer, ByVal pageSize As Integer)
#End Region

#Region "构造函数"
    ''' <summary>
    ''' Height in pixels that SizeChanged forces. Setting Me.Size there raises SizeChanged again,
    ''' but the height then matches, so it does not recurse further.
    ''' </summary>
    Private kConstHeight As Integer = 31
    Public Sub New()
        MyBase.New()

        '此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '初始化
        pageCount_ = 1
        currentPageIndex_ = 1
        recordNum_ = 0
        showTitle = True
    End Sub

    Public Sub init()
        ' Resets to zero records on page 1, which gives one page and disables every navigation
        ' link and the page box.
        showPageInfo("", pageSize_, 0, 1)
    End Sub

    Private Sub MyPage_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        Dim sz As Size = Me.Size
        If (sz.Height <> kConstHeight) Then
            sz.Height = kConstHeight
            Me.Size = sz
        End If
    End Sub
#End Region

#Region "属性"
    '是否分页(任意时候可设置)
    Public Sub setPageInfo(ByVal byPage As Boolean, ByVal pageSize As Integer)
        ' Stored before ticking chkByPage, because a change in Checked runs
        ' chkByPage_CheckedChanged, which reads userPageSize_ and raises PageIndexChanged with it.
        userPageSize_ = pageSize
        chkByPage.Checked = byPage
        setPageSize(byPage)
    End Sub

    Private Sub setPageSize(ByVal byPage As Boolean)
        If byPage Then
            pageSize_ = userPageSize_
        Else
            pageSize_ = 0
        End If
    End Sub

    Public ReadOnly Property pageSize() As Integer
        Get
            Return pageSize_
        End Get
    End Property

    '当前索引页(任意时候可设置)
    Public Property currentPageIndex() As Integer
        Get
            Return currentPageIndex_
        End Get
        Set(ByVal Value As Integer)
            ' Zero and negative values are ignored. Nothing is raised and no label is refreshed,
            ' so the new index shows only after the next showPageInfo.
            If Value <= 0 Then Return
            currentPageIndex_ = Value
        End Set
    End Property

    '总页数(程序不可设置)
    Public ReadOnly Property pageCount() As Integer
        Get
            Return pageCount_
        End Get
    End Property

    '是否显示标题
    Public Property showTitle() As Boolean
        Get
            Return showTitle_
        End Get
        Set(ByVal Value As Boolean)
            showTitle_ = Value
            lblName.Visible = Value
            lblPoint.Visible = Value
        End Set
    End Property

    '是否支持多选(任意时候可设置)
    Public Property MultiSelect() As Boolean
        Get
            Return multiSelect_
        End Get
        Set(ByVal Value As Boolean)
            ' Unticking happens while the box is still visible, so turning the option off raises
            ' MultiChanged(False) if the box was ticked.
            If multiSelect_ = Value Then Return
            multiSelect_ = Value
            If Value = False Then chkMulti.Checked = False
            chkMulti.Visible = Value
        End Set
    End Property

    Public Property MultiValue() As Boolean
        Get
            If multiSelect_ = False Then Return False
            Return chkMulti.Checked
        End Get
        Set(ByVal Value As Boolean)
            If multiSelect_ = False Then Return
            If chkMulti.Checked = Value Then Return
            chkMulti.Checked = Value
            ' When the box is visible, its CheckedChanged handler raises the event. When hidden,
            ' the handler stays silent, so the setter raises it here and the host gets exactly one
            ' notification.
            If chkMulti.Visible = False Then RaiseEvent MultiChanged(Value)
        End Set
    End Property

    Public Property StatisticSelect() As Boolean
        Get
            Return statisticSelect_
        End Get
        Set(ByVal Value As Boolean)
            If statisticSelect_ = Value Then Return
            statisticSelect_ = Value
            If Value = False Then chkStatistic.Checked = False
            chkStatistic.Visible = Value
        End Set
    End Property

    Public Property StatisticValue() As Boolean
        Get
            If statisticSelect_ = False Then Return False
            Return chkStatistic.Checked
        End Get
        Set(ByVal Value As Boolean)
            If statisticSelect_ = False Then Return
            If chkStatistic.Checked = Value Then Return
            chkStatistic.Checked = Value
            ' Same rule as MultiValue: the event comes from the handler when visible and from here
            ' when hidden.
            If chkStatistic.Visible = False Then RaiseEvent StatisticChanged(Value)
        End Set
    End Property
#End Region

#Region "功能函数"
    '请求页面内容
    '(程序不可以调用此函数,切换页面时自动生成PageIndexChanged事件)
    Private Sub pageData(ByVal Index As PageOpt)
        ' No bounds check here. It relies on showPageInfo disabling First and Prev on page 1 and
        ' Next and Last on the last page.
        Select Case Index
            Case PageOpt.pageFirst
                currentPageIndex_ = 1
            Case PageOpt.pagePrev
                currentPageIndex_ = currentPageIndex_ - 1
            Case PageOpt.pageNext
                currentPageIndex_ = currentPageIndex_ + 1
            Case PageOpt.pageLast
                currentPageIndex_ = pageCount_
        End Select
        refreshGrid()
    End Sub

    Private Sub refreshGrid()
        ' The host's PageIndexChanged handlers run synchronously inside RaiseEvent, so the wait
        ' cursor covers the whole reload.
        Me.UseWaitCursor = True
        Me.Cursor = Cursors.WaitCursor
        RaiseEvent PageIndexChanged(currentPageIndex_, pageSize_)
        Me.Cursor = Cursors.Default
        Me.UseWaitCursor = False
    End Sub

    '显示翻页信息
    Public Sub showPageInfo(ByVal tabName As String, ByVal pageSize As Integer, ByVal recordNum As Integer, ByVal pageIndex As Integer)
        recordNum_ = recordNum
        currentPageIndex_ = pageIndex

        ' Without paging there is always exactly one page, whatever index was passed.
        If pageSize_ = 0 Then
            currentPageIndex_ = 1
            pageCount_ = 1
        Else
            ' Rounds up. For example, 25 records at 10 per page gives 25\10 = 2 plus 1 for the
            ' remainder 5, so 3 pages. Zero records gives 0 pages, which is raised to 1 below.
            pageCount_ = recordNum_ \ pageSize_
            If recordNum_ Mod pageSize_ > 0 Then
                pageCount_ = pageCount_ + 1
            End If
            If pageCount_ < 1 Then
                pageCount_ = 1
            End If
            ' Keeps the index inside the new range when the record count shrank. For example,
            ' index 5 with 3 pages becomes 3.
            If currentPageIndex_ > pageCount_ Then
                currentPageIndex_ = pageCount_
            End If
        End If

        lblRecNum.Text = recordNum_
        lblPageNum.Text = Me.currentPageIndex & "/" & pageCount_
        txtPage.Text = currentPageIndex_
        ' With a single page there is nothing to type, so the box is disabled.
        txtPage.Enabled = (pageCount_ > 1)

        lblName.Text = tabName

        lblFirst.Enabled = (currentPageIndex_ > 1)
        lblPrev.Enabled = (currentPageIndex_ > 1)
        lblNext.Enabled = (currentPageIndex_ < pageCount_)
        lblLast.Enabled = (currentPageIndex_ < pageCount_)

        ' Label texts have just changed, so positions are recomputed from their current widths.
        reLayout()
    End Sub

    Private Sub reLayout()
        GroupBox1.SuspendLayout()
        Me.SuspendLayout()

        txtPage.Width = lblPageNum.Width

        ' With the title hidden, the chain starts at the left edge instead of after the hidden
        ' name labels.
        If showTitle_ Then
            lblPoint.Left = lblName.Left + lblName.Width + 5
            Label1.Left = lblPoint.Left + lblPoint.Width - 5
        Else
            Label1.Left = 3
        End If
        ' Each control is placed 5 pixels after the right edge of the one before it, left to
        ' right. Any change in order or width shifts everything after it.
        lblRecNum.Left = Label1.Left + Label1.Width + 5
        Label3.Left = lblRecNum.Left + lblRecNum.Width + 5
        lblFirst.Left = Label3.Left + Label3.Width + 5
        lblPrev.Left = lblFirst.Left + lblFirst.Width + 5
        lblNext.Left = lblPrev.Left + lblPrev.Width + 5
        lblLast.Left = lblNext.Left + lblNext.Width + 5
        Label2.Left = lblLast.Left + lblLast.Width + 5
        lblPageNum.Left = Label2.Left + Label2.Width + 5
        Label4.Left = lblPageNum.Left + lblPageNum.Width + 5
        txtPage.Left = Label4.Left + Label4.Width + 5
        Label5.Left = txtPage.Left + txtPage.Width + 5
        chkByPage.Left = Label5.Left + Label5.Width + 5
        chkMulti.Left = chkByPage.Left + chkByPage.Width + 5

        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
    End Sub
#End Region

#Region "事件处理函数"
    Private Sub txtPage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPage.KeyDown
        nonNumberEntered = False
        ' Enter commits the typed page. Top-row digits, keypad digits and Backspace are allowed.
        ' Any other key is flagged so KeyPress cancels its character.
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            onPageChanged()
        ElseIf e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then
            If e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9 Then
                If e.KeyCode <> Keys.Back Then
                    nonNumberEntered = True
                End If
            End If
        End If
    End Sub

    Private Sub txtPage_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPage.KeyPress
        If nonNumberEntered = True Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtPage_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPage.LostFocus
        ' Leaving the box commits the page just as Enter does.
        onPageChanged()
    End Sub

    Private Sub chkMulti_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMulti.CheckedChanged
        ' A hidden box is being changed by a property setter, which raises the event itself, so it
        ' is not raised twice.
        If chkMulti.Visible = False Then Return
        RaiseEvent MultiChanged(chkMulti.Checked)
    End Sub

    Private Sub onPageChanged()
        ' With no records, whatever was typed is replaced by the current index and no event is
        ' raised.
        If recordNum_ = 0 Then
            txtPage.Text = currentPageIndex_
            Return
        End If
        '用户输入无效页码的情况
        Dim page As Integer
        ' Normalises the text first. For example, with 3 pages, "7" becomes "3", "0" becomes "1"
        ' and "abc" reverts to the current index.
        If (Not Integer.TryParse(txtPage.Text, page)) Then
            txtPage.Text = currentPageIndex_.ToString()
        ElseIf (page > pageCount_) Then
            txtPage.Text = pageCount_.ToString()
        ElseIf (page < 1) Then
            txtPage.Text = 1
        End If
        '页号未变化的情况
        If (CInt(txtPage.Text) = currentPageIndex_) Then
            Exit Sub
        End If
        '页号变化
        currentPageIndex_ = CInt(txtPage.Text)
        refreshGrid()
    End Sub

    Private Sub lblFirst_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblFirst.LinkClicked
        pageData(PageOpt.pageFirst)
    End Sub

    Private Sub lblPrev_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblPrev.LinkClicked
        pageData(PageOpt.pagePrev)
    End Sub

    Private Sub lblNext_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblNext.LinkClicked
        pageData(PageOpt.pageNext)
    End Sub

    Private Sub lblLast_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLast.LinkClicked
        pageData(PageOpt.pageLast)
    End Sub

    Private Sub chkByPage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkByPage.CheckedChanged
        ' Changing paging mode restarts on page 1 and asks the host to reload with the new size,
        ' which is 0 when paging is off.
        currentPageIndex_ = 1
        setPageSize(chkByPage.Checked)
        refreshGrid()
    End Sub

    Private Sub chkStatistic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStatistic.CheckedChanged
        If chkStatistic.Visible = False Then Return
        RaiseEvent StatisticChanged(chkStatistic.Checked)
    End Sub
#End Region

End Class
