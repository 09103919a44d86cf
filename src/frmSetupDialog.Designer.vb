Partial Class frmSetupDialog
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblReport As System.Windows.Forms.Label
    Friend WithEvents cboReport As System.Windows.Forms.ComboBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents chklstFields As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblSortBy As System.Windows.Forms.Label
    Friend WithEvents cboSortBy As System.Windows.Forms.ComboBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblReport = New System.Windows.Forms.Label
        Me.cboReport = New System.Windows.Forms.ComboBox
        Me.lblTitle = New System.Windows.Forms.Label
        Me.txtTitle = New System.Windows.Forms.TextBox
        Me.chklstFields = New System.Windows.Forms.CheckedListBox
        Me.lblSortBy = New System.Windows.Forms.Label
        Me.cboSortBy = New System.Windows.Forms.ComboBox
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblReport
        '
        Me.lblReport.Location = New System.Drawing.Point(8, 11)
        Me.lblReport.Name = "lblReport"
        Me.lblReport.Size = New System.Drawing.Size(56, 16)
        Me.lblReport.Text = "Report:"
        '
        'cboReport
        '
        Me.cboReport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReport.Location = New System.Drawing.Point(64, 8)
        Me.cboReport.Name = "cboReport"
        Me.cboReport.Size = New System.Drawing.Size(64, 21)
        Me.cboReport.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(8, 43)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(56, 16)
        Me.lblTitle.Text = "Title:"
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(64, 40)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(216, 20)
        Me.txtTitle.TabIndex = 1
        '
        'chklstFields
        '
        Me.chklstFields.CheckOnClick = True
        Me.chklstFields.Location = New System.Drawing.Point(8, 68)
        Me.chklstFields.Name = "chklstFields"
        Me.chklstFields.Size = New System.Drawing.Size(272, 154)
        Me.chklstFields.TabIndex = 2
        '
        'lblSortBy
        '
        Me.lblSortBy.Location = New System.Drawing.Point(8, 235)
        Me.lblSortBy.Name = "lblSortBy"
        Me.lblSortBy.Size = New System.Drawing.Size(56, 16)
        Me.lblSortBy.Text = "Sort by:"
        '
        'cboSortBy
        '
        Me.cboSortBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSortBy.Location = New System.Drawing.Point(64, 232)
        Me.cboSortBy.Name = "cboSortBy"
        Me.cboSortBy.Size = New System.Drawing.Size(216, 21)
        Me.cboSortBy.TabIndex = 3
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(160, 264)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(56, 23)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "&Save"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(224, 264)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(56, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "&Close"
        '
        'frmSetupDialog
        '
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(288, 295)
        Me.Controls.Add(Me.lblReport)
        Me.Controls.Add(Me.cboReport)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.chklstFields)
        Me.Controls.Add(Me.lblSortBy)
        Me.Controls.Add(Me.cboSortBy)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetupDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Setup Reports"
        Me.ResumeLayout(False)

    End Sub

End Class
