Partial Class frmFind
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblField As System.Windows.Forms.Label
    Friend WithEvents cboField As System.Windows.Forms.ComboBox
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblField = New System.Windows.Forms.Label
        Me.cboField = New System.Windows.Forms.ComboBox
        Me.lblValue = New System.Windows.Forms.Label
        Me.txtValue = New System.Windows.Forms.TextBox
        Me.btnFind = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblField
        '
        Me.lblField.Location = New System.Drawing.Point(8, 11)
        Me.lblField.Name = "lblField"
        Me.lblField.Size = New System.Drawing.Size(64, 16)
        Me.lblField.Text = "Field:"
        '
        'cboField
        '
        Me.cboField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboField.Location = New System.Drawing.Point(72, 8)
        Me.cboField.Name = "cboField"
        Me.cboField.Size = New System.Drawing.Size(200, 21)
        Me.cboField.TabIndex = 0
        '
        'lblValue
        '
        Me.lblValue.Location = New System.Drawing.Point(8, 43)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(64, 16)
        Me.lblValue.Text = "Find:"
        '
        'txtValue
        '
        Me.txtValue.Location = New System.Drawing.Point(72, 40)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(200, 20)
        Me.txtValue.TabIndex = 1
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(152, 72)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(56, 23)
        Me.btnFind.TabIndex = 2
        Me.btnFind.Text = "&Find"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(216, 72)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(56, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "&Close"
        '
        'frmFind
        '
        Me.AcceptButton = Me.btnFind
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(280, 103)
        Me.Controls.Add(Me.lblField)
        Me.Controls.Add(Me.cboField)
        Me.Controls.Add(Me.lblValue)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFind"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Find"
        Me.ResumeLayout(False)

    End Sub

End Class
