<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_UpdateNew
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btn_Update = New System.Windows.Forms.Button
        Me.btn_cancel = New System.Windows.Forms.Button
        Me.cbo_drive_list = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Chk_PenDrive = New System.Windows.Forms.CheckBox
        Me.txt_password = New System.Windows.Forms.TextBox
        Me.lbl_pass = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Cbo_ApplicationFolder = New System.Windows.Forms.ComboBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Update
        '
        Me.btn_Update.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Update.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Update.ForeColor = System.Drawing.Color.Black
        Me.btn_Update.Location = New System.Drawing.Point(128, 10)
        Me.btn_Update.Name = "btn_Update"
        Me.btn_Update.Size = New System.Drawing.Size(118, 33)
        Me.btn_Update.TabIndex = 0
        Me.btn_Update.Text = "&Update"
        Me.btn_Update.UseVisualStyleBackColor = False
        '
        'btn_cancel
        '
        Me.btn_cancel.BackColor = System.Drawing.SystemColors.Control
        Me.btn_cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_cancel.ForeColor = System.Drawing.Color.Black
        Me.btn_cancel.Location = New System.Drawing.Point(252, 11)
        Me.btn_cancel.Name = "btn_cancel"
        Me.btn_cancel.Size = New System.Drawing.Size(95, 33)
        Me.btn_cancel.TabIndex = 1
        Me.btn_cancel.Text = "&Cancel"
        Me.btn_cancel.UseVisualStyleBackColor = False
        '
        'cbo_drive_list
        '
        Me.cbo_drive_list.FormattingEnabled = True
        Me.cbo_drive_list.Location = New System.Drawing.Point(130, 13)
        Me.cbo_drive_list.Name = "cbo_drive_list"
        Me.cbo_drive_list.Size = New System.Drawing.Size(59, 21)
        Me.cbo_drive_list.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(66, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Data Drive"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.SlateGray
        Me.GroupBox1.Controls.Add(Me.btn_Update)
        Me.GroupBox1.Controls.Add(Me.btn_cancel)
        Me.GroupBox1.Location = New System.Drawing.Point(-2, 93)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(364, 54)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        '
        'Chk_PenDrive
        '
        Me.Chk_PenDrive.AutoSize = True
        Me.Chk_PenDrive.Enabled = False
        Me.Chk_PenDrive.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_PenDrive.ForeColor = System.Drawing.Color.White
        Me.Chk_PenDrive.Location = New System.Drawing.Point(209, 13)
        Me.Chk_PenDrive.Name = "Chk_PenDrive"
        Me.Chk_PenDrive.Size = New System.Drawing.Size(144, 20)
        Me.Chk_PenDrive.TabIndex = 20
        Me.Chk_PenDrive.TabStop = False
        Me.Chk_PenDrive.Text = "&USB New Setting"
        Me.Chk_PenDrive.UseVisualStyleBackColor = True
        '
        'txt_password
        '
        Me.txt_password.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txt_password.Location = New System.Drawing.Point(130, 67)
        Me.txt_password.Name = "txt_password"
        Me.txt_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txt_password.Size = New System.Drawing.Size(100, 20)
        Me.txt_password.TabIndex = 2
        '
        'lbl_pass
        '
        Me.lbl_pass.AutoSize = True
        Me.lbl_pass.Location = New System.Drawing.Point(71, 70)
        Me.lbl_pass.Name = "lbl_pass"
        Me.lbl_pass.Size = New System.Drawing.Size(53, 13)
        Me.lbl_pass.TabIndex = 18
        Me.lbl_pass.Text = "Password"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Applcation Folder Name"
        '
        'Cbo_ApplicationFolder
        '
        Me.Cbo_ApplicationFolder.FormattingEnabled = True
        Me.Cbo_ApplicationFolder.Location = New System.Drawing.Point(130, 41)
        Me.Cbo_ApplicationFolder.Name = "Cbo_ApplicationFolder"
        Me.Cbo_ApplicationFolder.Size = New System.Drawing.Size(153, 21)
        Me.Cbo_ApplicationFolder.TabIndex = 1
        '
        'Form_UpdateNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.MediumAquamarine
        Me.ClientSize = New System.Drawing.Size(359, 141)
        Me.Controls.Add(Me.Chk_PenDrive)
        Me.Controls.Add(Me.Cbo_ApplicationFolder)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbl_pass)
        Me.Controls.Add(Me.txt_password)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cbo_drive_list)
        Me.Controls.Add(Me.Label4)
        Me.MaximizeBox = False
        Me.Name = "Form_UpdateNew"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Evraro UpdateNew"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_Update As System.Windows.Forms.Button
    Friend WithEvents btn_cancel As System.Windows.Forms.Button
    Friend WithEvents cbo_drive_list As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txt_password As System.Windows.Forms.TextBox
    Friend WithEvents lbl_pass As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Cbo_ApplicationFolder As System.Windows.Forms.ComboBox
    Friend WithEvents Chk_PenDrive As System.Windows.Forms.CheckBox

End Class
