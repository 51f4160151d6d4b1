Partial Class frm_progress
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

    Friend WithEvents prg_status As System.Windows.Forms.ProgressBar
    Friend WithEvents lbl_document_name As System.Windows.Forms.Label
    Friend WithEvents cmd_cancel As System.Windows.Forms.Button
    Friend WithEvents lbl_time_left As System.Windows.Forms.Label
    Friend WithEvents lbl_bytes_processed As System.Windows.Forms.Label
    Friend WithEvents lbl_document_size As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lbl_bytes_per_second As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_progress))
        Me.prg_status = New System.Windows.Forms.ProgressBar()
        Me.lbl_document_name = New System.Windows.Forms.Label()
        Me.cmd_cancel = New System.Windows.Forms.Button()
        Me.lbl_time_left = New System.Windows.Forms.Label()
        Me.lbl_document_size = New System.Windows.Forms.Label()
        Me.lbl_bytes_processed = New System.Windows.Forms.Label()
        Me.lbl_bytes_per_second = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'prg_status
        '
        Me.prg_status.Location = New System.Drawing.Point(8, 40)
        Me.prg_status.Name = "prg_status"
        Me.prg_status.Size = New System.Drawing.Size(384, 16)
        Me.prg_status.TabIndex = 0
        '
        'lbl_document_name
        '
        Me.lbl_document_name.Location = New System.Drawing.Point(8, 8)
        Me.lbl_document_name.Name = "lbl_document_name"
        Me.lbl_document_name.Size = New System.Drawing.Size(384, 32)
        Me.lbl_document_name.TabIndex = 1
        '
        'cmd_cancel
        '
        Me.cmd_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_cancel.Location = New System.Drawing.Point(264, 96)
        Me.cmd_cancel.Name = "cmd_cancel"
        Me.cmd_cancel.TabIndex = 2
        Me.cmd_cancel.Text = "Cancel"
        '
        'lbl_time_left
        '
        Me.lbl_time_left.Location = New System.Drawing.Point(16, 120)
        Me.lbl_time_left.Name = "lbl_time_left"
        Me.lbl_time_left.Size = New System.Drawing.Size(184, 16)
        Me.lbl_time_left.TabIndex = 3
        Me.lbl_time_left.Text = "label"
        '
        'lbl_document_size
        '
        Me.lbl_document_size.Location = New System.Drawing.Point(16, 72)
        Me.lbl_document_size.Name = "lbl_document_size"
        Me.lbl_document_size.Size = New System.Drawing.Size(184, 16)
        Me.lbl_document_size.TabIndex = 4
        Me.lbl_document_size.Text = "label"
        '
        'lbl_bytes_processed
        '
        Me.lbl_bytes_processed.Location = New System.Drawing.Point(16, 88)
        Me.lbl_bytes_processed.Name = "lbl_bytes_processed"
        Me.lbl_bytes_processed.Size = New System.Drawing.Size(184, 16)
        Me.lbl_bytes_processed.TabIndex = 5
        Me.lbl_bytes_processed.Text = "label"
        '
        'lbl_bytes_per_second
        '
        Me.lbl_bytes_per_second.Location = New System.Drawing.Point(16, 104)
        Me.lbl_bytes_per_second.Name = "lbl_bytes_per_second"
        Me.lbl_bytes_per_second.Size = New System.Drawing.Size(184, 16)
        Me.lbl_bytes_per_second.TabIndex = 6
        Me.lbl_bytes_per_second.Text = "label"
        '
        'frm_progress
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmd_cancel
        Me.ClientSize = New System.Drawing.Size(402, 146)
        Me.Controls.Add(Me.lbl_bytes_per_second)
        Me.Controls.Add(Me.lbl_bytes_processed)
        Me.Controls.Add(Me.lbl_document_size)
        Me.Controls.Add(Me.lbl_time_left)
        Me.Controls.Add(Me.cmd_cancel)
        Me.Controls.Add(Me.lbl_document_name)
        Me.Controls.Add(Me.prg_status)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frm_progress"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SolveRa - Processing File"
        Me.ResumeLayout(False)

    End Sub

End Class
