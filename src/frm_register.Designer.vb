Partial Public Class frm_register
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmd_cancel As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmd_ok As System.Windows.Forms.Button
    Friend WithEvents txt_user_name As System.Windows.Forms.TextBox
    Friend WithEvents txt_key As System.Windows.Forms.TextBox
    Friend WithEvents XpTextBox1 As SteepValley.Windows.Forms.XPTextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_register))
        Me.cmd_cancel = New System.Windows.Forms.Button
        Me.cmd_ok = New System.Windows.Forms.Button
        Me.txt_key = New System.Windows.Forms.TextBox
        Me.txt_user_name = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.XpTextBox1 = New SteepValley.Windows.Forms.XPTextBox
        Me.SuspendLayout()
        '
        'cmd_cancel
        '
        Me.cmd_cancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_cancel.Location = New System.Drawing.Point(288, 112)
        Me.cmd_cancel.Name = "cmd_cancel"
        Me.cmd_cancel.TabIndex = 3
        Me.cmd_cancel.Text = "&Cancel"
        '
        'cmd_ok
        '
        Me.cmd_ok.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_ok.Location = New System.Drawing.Point(208, 112)
        Me.cmd_ok.Name = "cmd_ok"
        Me.cmd_ok.TabIndex = 2
        Me.cmd_ok.Text = "&O.K"
        '
        'txt_key
        '
        Me.txt_key.Location = New System.Drawing.Point(80, 80)
        Me.txt_key.Name = "txt_key"
        Me.txt_key.Size = New System.Drawing.Size(280, 20)
        Me.txt_key.TabIndex = 1
        Me.txt_key.Text = ""
        '
        'txt_user_name
        '
        Me.txt_user_name.Location = New System.Drawing.Point(80, 56)
        Me.txt_user_name.Name = "txt_user_name"
        Me.txt_user_name.Size = New System.Drawing.Size(280, 20)
        Me.txt_user_name.TabIndex = 0
        Me.txt_user_name.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "User Name:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Key:"
        '
        'XpTextBox1
        '
        Me.XpTextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XpTextBox1.Location = New System.Drawing.Point(0, 0)
        Me.XpTextBox1.Multiline = True
        Me.XpTextBox1.Name = "XpTextBox1"
        Me.XpTextBox1.PasswortChar = Microsoft.VisualBasic.ChrW(0)
        Me.XpTextBox1.Size = New System.Drawing.Size(368, 40)
        Me.XpTextBox1.TabIndex = 21
        Me.XpTextBox1.Text = "Please enter your name and the registration key provided when you purchased the p" & _
        "roduct."
        '
        'frm_register
        '
        Me.AcceptButton = Me.cmd_ok
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmd_cancel
        Me.ClientSize = New System.Drawing.Size(370, 151)
        Me.Controls.Add(Me.XpTextBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmd_cancel)
        Me.Controls.Add(Me.cmd_ok)
        Me.Controls.Add(Me.txt_key)
        Me.Controls.Add(Me.txt_user_name)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_register"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SolveRa - Registration"
        Me.ResumeLayout(False)

    End Sub
End Class
