<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_CustomFilter
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_CustomFilter))
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdoOr = New System.Windows.Forms.RadioButton
        Me.rdoAnd = New System.Windows.Forms.RadioButton
        Me.txtFilter1 = New System.Windows.Forms.TextBox
        Me.txtFilter = New System.Windows.Forms.TextBox
        Me.cboOp1 = New Ocx11.MyCbo
        Me.cboOp = New Ocx11.MyCbo
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(139, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Tag = "R40516"
        Me.Label1.Text = "显示符合下列条件的行："
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(12, 33)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(31, 13)
        Me.lblName.TabIndex = 1
        Me.lblName.Text = "字段"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdoOr)
        Me.GroupBox1.Controls.Add(Me.rdoAnd)
        Me.GroupBox1.Controls.Add(Me.txtFilter1)
        Me.GroupBox1.Controls.Add(Me.txtFilter)
        Me.GroupBox1.Controls.Add(Me.cboOp1)
        Me.GroupBox1.Controls.Add(Me.cboOp)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 52)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(432, 115)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'rdoOr
        '
        Me.rdoOr.AutoSize = True
        Me.rdoOr.Location = New System.Drawing.Point(115, 52)
        Me.rdoOr.Name = "rdoOr"
        Me.rdoOr.Size = New System.Drawing.Size(51, 17)
        Me.rdoOr.TabIndex = 5
        Me.rdoOr.Tag = "R40518"
        Me.rdoOr.Text = "或(&O)"
        Me.rdoOr.UseVisualStyleBackColor = True
        '
        'rdoAnd
        '
        Me.rdoAnd.AutoSize = True
        Me.rdoAnd.Checked = True
        Me.rdoAnd.Location = New System.Drawing.Point(39, 52)
        Me.rdoAnd.Name = "rdoAnd"
        Me.rdoAnd.Size = New System.Drawing.Size(50, 17)
        Me.rdoAnd.TabIndex = 4
        Me.rdoAnd.TabStop = True
        Me.rdoAnd.Tag = "R40517"
        Me.rdoAnd.Text = "与(&A)"
        Me.rdoAnd.UseVisualStyleBackColor = True
        '
        'txtFilter1
        '
        Me.txtFilter1.Location = New System.Drawing.Point(204, 76)
        Me.txtFilter1.Name = "txtFilter1"
        Me.txtFilter1.Size = New System.Drawing.Size(216, 20)
        Me.txtFilter1.TabIndex = 3
        '
        'txtFilter
        '
        Me.txtFilter.Location = New System.Drawing.Point(204, 24)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(216, 20)
        Me.txtFilter.TabIndex = 2
        '
        'cboOp1
        '
        Me.cboOp1.autoSize = False
        Me.cboOp1.DisplayMember = "text"
        Me.cboOp1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOp1.FormattingEnabled = True
        Me.cboOp1.ItemData = Nothing
        Me.cboOp1.Location = New System.Drawing.Point(12, 76)
        Me.cboOp1.Name = "cboOp1"
        Me.cboOp1.Size = New System.Drawing.Size(186, 21)
        Me.cboOp1.TabIndex = 1
        Me.cboOp1.ValueMember = "item"
        '
        'cboOp
        '
        Me.cboOp.autoSize = False
        Me.cboOp.DisplayMember = "text"
        Me.cboOp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOp.FormattingEnabled = True
        Me.cboOp.ItemData = Nothing
        Me.cboOp.Location = New System.Drawing.Point(12, 24)
        Me.cboOp.Name = "cboOp"
        Me.cboOp.Size = New System.Drawing.Size(186, 21)
        Me.cboOp.TabIndex = 0
        Me.cboOp.ValueMember = "item"
        '
        'btnOk
        '
        Me.btnOk.Enabled = False
        Me.btnOk.Location = New System.Drawing.Point(284, 176)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Tag = "1"
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(368, 176)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Tag = "2"
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frm_CustomFilter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(454, 214)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_CustomFilter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "R40515"
        Me.Text = "自定义自动筛选方式"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents lblName As System.Windows.Forms.Label
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents rdoAnd As System.Windows.Forms.RadioButton
    Private WithEvents btnOk As System.Windows.Forms.Button
    Private WithEvents btnCancel As System.Windows.Forms.Button
    Private WithEvents cboOp As MyCbo
    Private WithEvents txtFilter As System.Windows.Forms.TextBox
    Private WithEvents cboOp1 As MyCbo
    Private WithEvents txtFilter1 As System.Windows.Forms.TextBox
    Private WithEvents rdoOr As System.Windows.Forms.RadioButton
End Class
