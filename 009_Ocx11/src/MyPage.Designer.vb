<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyPage
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyPage))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkStatistic = New System.Windows.Forms.CheckBox
        Me.chkByPage = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblPoint = New System.Windows.Forms.Label
        Me.lblLast = New System.Windows.Forms.LinkLabel
        Me.lblNext = New System.Windows.Forms.LinkLabel
        Me.lblPrev = New System.Windows.Forms.LinkLabel
        Me.lblFirst = New System.Windows.Forms.LinkLabel
        Me.chkMulti = New System.Windows.Forms.CheckBox
        Me.lblPageNum = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtPage = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblRecNum = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.chkStatistic)
        Me.GroupBox1.Controls.Add(Me.chkByPage)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblPoint)
        Me.GroupBox1.Controls.Add(Me.lblLast)
        Me.GroupBox1.Controls.Add(Me.lblNext)
        Me.GroupBox1.Controls.Add(Me.lblPrev)
        Me.GroupBox1.Controls.Add(Me.lblFirst)
        Me.GroupBox1.Controls.Add(Me.chkMulti)
        Me.GroupBox1.Controls.Add(Me.lblPageNum)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtPage)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.lblRecNum)
        Me.GroupBox1.Controls.Add(Me.lblName)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'chkStatistic
        '
        resources.ApplyResources(Me.chkStatistic, "chkStatistic")
        Me.chkStatistic.Name = "chkStatistic"
        Me.chkStatistic.UseVisualStyleBackColor = True
        '
        'chkByPage
        '
        resources.ApplyResources(Me.chkByPage, "chkByPage")
        Me.chkByPage.Checked = True
        Me.chkByPage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkByPage.Name = "chkByPage"
        Me.chkByPage.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lblPoint
        '
        resources.ApplyResources(Me.lblPoint, "lblPoint")
        Me.lblPoint.Name = "lblPoint"
        '
        'lblLast
        '
        Me.lblLast.ActiveLinkColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblLast.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.lblLast, "lblLast")
        Me.lblLast.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Me.lblLast.LinkColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblLast.Name = "lblLast"
        Me.lblLast.TabStop = True
        '
        'lblNext
        '
        Me.lblNext.ActiveLinkColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblNext.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.lblNext, "lblNext")
        Me.lblNext.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Me.lblNext.LinkColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblNext.Name = "lblNext"
        Me.lblNext.TabStop = True
        '
        'lblPrev
        '
        Me.lblPrev.ActiveLinkColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblPrev.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.lblPrev, "lblPrev")
        Me.lblPrev.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Me.lblPrev.LinkColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblPrev.Name = "lblPrev"
        Me.lblPrev.TabStop = True
        '
        'lblFirst
        '
        Me.lblFirst.ActiveLinkColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblFirst.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.lblFirst, "lblFirst")
        Me.lblFirst.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Me.lblFirst.LinkColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblFirst.Name = "lblFirst"
        Me.lblFirst.TabStop = True
        '
        'chkMulti
        '
        resources.ApplyResources(Me.chkMulti, "chkMulti")
        Me.chkMulti.Name = "chkMulti"
        Me.chkMulti.UseVisualStyleBackColor = True
        '
        'lblPageNum
        '
        resources.ApplyResources(Me.lblPageNum, "lblPageNum")
        Me.lblPageNum.MinimumSize = New System.Drawing.Size(17, 12)
        Me.lblPageNum.Name = "lblPageNum"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'txtPage
        '
        resources.ApplyResources(Me.txtPage, "txtPage")
        Me.txtPage.MinimumSize = New System.Drawing.Size(17, 12)
        Me.txtPage.Name = "txtPage"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'lblRecNum
        '
        resources.ApplyResources(Me.lblRecNum, "lblRecNum")
        Me.lblRecNum.MinimumSize = New System.Drawing.Size(17, 12)
        Me.lblRecNum.Name = "lblRecNum"
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.MinimumSize = New System.Drawing.Size(29, 12)
        Me.lblName.Name = "lblName"
        '
        'MyPage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "MyPage"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents lblLast As System.Windows.Forms.LinkLabel
    Private WithEvents lblNext As System.Windows.Forms.LinkLabel
    Private WithEvents lblPrev As System.Windows.Forms.LinkLabel
    Private WithEvents lblFirst As System.Windows.Forms.LinkLabel
    Private WithEvents chkMulti As System.Windows.Forms.CheckBox
    Private WithEvents lblPageNum As System.Windows.Forms.Label
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents txtPage As System.Windows.Forms.TextBox
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents lblRecNum As System.Windows.Forms.Label
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents lblName As System.Windows.Forms.Label
    Private WithEvents lblPoint As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents chkByPage As System.Windows.Forms.CheckBox
    Private WithEvents chkStatistic As System.Windows.Forms.CheckBox

End Class
