<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_new_db
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents dlg_file_save As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cmd_cancel As System.Windows.Forms.Button
    Friend WithEvents cmd_ok As System.Windows.Forms.Button
    Friend WithEvents txt_password As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_db_path As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txt_reenter_password As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmd_get_document_path As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_new_db))
        Me.dlg_file_save = New System.Windows.Forms.SaveFileDialog()
        Me.cmd_cancel = New System.Windows.Forms.Button()
        Me.cmd_ok = New System.Windows.Forms.Button()
        Me.txt_password = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_db_path = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmd_get_document_path = New System.Windows.Forms.Button()
        Me.txt_reenter_password = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmd_cancel
        '
        Me.cmd_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_cancel.Location = New System.Drawing.Point(408, 88)
        Me.cmd_cancel.Name = "cmd_cancel"
        Me.cmd_cancel.TabIndex = 4
        Me.cmd_cancel.Text = "&Cancel"
        '
        'cmd_ok
        '
        Me.cmd_ok.Location = New System.Drawing.Point(328, 88)
        Me.cmd_ok.Name = "cmd_ok"
        Me.cmd_ok.TabIndex = 3
        Me.cmd_ok.Text = "&O.K"
        '
        'txt_password
        '
        Me.txt_password.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txt_password.Location = New System.Drawing.Point(120, 32)
        Me.txt_password.MaxLength = 20
        Me.txt_password.Name = "txt_password"
        Me.txt_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txt_password.Size = New System.Drawing.Size(168, 20)
        Me.txt_password.TabIndex = 1
        Me.txt_password.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 16)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Password:"
        '
        'txt_db_path
        '
        Me.txt_db_path.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txt_db_path.Location = New System.Drawing.Point(120, 8)
        Me.txt_db_path.Name = "txt_db_path"
        Me.txt_db_path.Size = New System.Drawing.Size(280, 20)
        Me.txt_db_path.TabIndex = 0
        Me.txt_db_path.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 16)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Database:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmd_get_document_path)
        Me.Panel1.Controls.Add(Me.txt_reenter_password)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.cmd_cancel)
        Me.Panel1.Controls.Add(Me.cmd_ok)
        Me.Panel1.Controls.Add(Me.txt_password)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txt_db_path)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(492, 117)
        Me.Panel1.TabIndex = 0
        '
        'cmd_get_document_path
        '
        Me.cmd_get_document_path.Location = New System.Drawing.Point(408, 8)
        Me.cmd_get_document_path.Name = "cmd_get_document_path"
        Me.cmd_get_document_path.TabIndex = 24
        Me.cmd_get_document_path.Text = "&Browse"
        '
        'txt_reenter_password
        '
        Me.txt_reenter_password.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txt_reenter_password.Location = New System.Drawing.Point(120, 56)
        Me.txt_reenter_password.MaxLength = 20
        Me.txt_reenter_password.Name = "txt_reenter_password"
        Me.txt_reenter_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txt_reenter_password.Size = New System.Drawing.Size(168, 20)
        Me.txt_reenter_password.TabIndex = 2
        Me.txt_reenter_password.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 16)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Re-enter Password:"
        '
        'frm_new_db
        '
        Me.AcceptButton = Me.cmd_ok
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmd_cancel
        Me.ClientSize = New System.Drawing.Size(492, 117)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_new_db"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SolveRa - Create New Database"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
