Partial Public Class frm_text_view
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

    Friend WithEvents xpc_document As SteepValley.Windows.Forms.XPCaptionPane
    Friend WithEvents txt_document As System.Windows.Forms.RichTextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmd_save_close As System.Windows.Forms.Button
    Friend WithEvents cmd_close As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_text_view))
        Me.xpc_document = New SteepValley.Windows.Forms.XPCaptionPane
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cmd_close = New System.Windows.Forms.Button
        Me.cmd_save_close = New System.Windows.Forms.Button
        Me.txt_document = New System.Windows.Forms.RichTextBox
        Me.xpc_document.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'xpc_document
        '
        '
        'xpc_document.CaptionControl
        '
        Me.xpc_document.CaptionControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.xpc_document.CaptionControl.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.xpc_document.CaptionControl.Location = New System.Drawing.Point(1, 1)
        Me.xpc_document.CaptionControl.Name = "caption"
        Me.xpc_document.CaptionControl.Size = New System.Drawing.Size(542, 20)
        Me.xpc_document.CaptionControl.TabIndex = 0
        Me.xpc_document.CaptionText = ""
        Me.xpc_document.Controls.Add(Me.Panel1)
        Me.xpc_document.Controls.Add(Me.txt_document)
        Me.xpc_document.Controls.Add(Me.xpc_document.CaptionControl)
        Me.xpc_document.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'xpc_document.DockPadding
        '
        Me.xpc_document.DockPadding.All = 1
        Me.xpc_document.Location = New System.Drawing.Point(0, 0)
        Me.xpc_document.Name = "xpc_document"
        Me.xpc_document.Size = New System.Drawing.Size(544, 317)
        Me.xpc_document.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmd_close)
        Me.Panel1.Controls.Add(Me.cmd_save_close)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(1, 276)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(542, 40)
        Me.Panel1.TabIndex = 3
        '
        'cmd_close
        '
        Me.cmd_close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_close.Location = New System.Drawing.Point(440, 8)
        Me.cmd_close.Name = "cmd_close"
        Me.cmd_close.Size = New System.Drawing.Size(96, 23)
        Me.cmd_close.TabIndex = 1
        Me.cmd_close.Text = "&Close"
        '
        'cmd_save_close
        '
        Me.cmd_save_close.Location = New System.Drawing.Point(336, 8)
        Me.cmd_save_close.Name = "cmd_save_close"
        Me.cmd_save_close.Size = New System.Drawing.Size(96, 23)
        Me.cmd_save_close.TabIndex = 0
        Me.cmd_save_close.Text = "&Save && Close"
        '
        'txt_document
        '
        Me.txt_document.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt_document.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.txt_document.Location = New System.Drawing.Point(1, 21)
        Me.txt_document.Name = "txt_document"
        Me.txt_document.Size = New System.Drawing.Size(542, 295)
        Me.txt_document.TabIndex = 2
        Me.txt_document.Text = ""
        '
        'frm_text_view
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmd_close
        Me.ClientSize = New System.Drawing.Size(544, 317)
        Me.Controls.Add(Me.xpc_document)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frm_text_view"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SolveRa - View Document"
        Me.xpc_document.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
