<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_add_document
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cmb_doc_category As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_add_document))
        Me.cmb_doc_category = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txt_doc_name = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txt_doc_text = New System.Windows.Forms.RichTextBox
        Me.cmd_close = New System.Windows.Forms.Button
        Me.cmd_save_close = New System.Windows.Forms.Button
        Me.cmd_save = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmb_doc_category
        '
        Me.cmb_doc_category.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmb_doc_category.Location = New System.Drawing.Point(304, 8)
        Me.cmb_doc_category.MaxLength = 32767
        Me.cmb_doc_category.Name = "cmb_doc_category"
        Me.cmb_doc_category.Size = New System.Drawing.Size(176, 21)
        Me.cmb_doc_category.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(248, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 23)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Category:"
        '
        'txt_doc_name
        '
        Me.txt_doc_name.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txt_doc_name.Location = New System.Drawing.Point(48, 8)
        Me.txt_doc_name.Name = "txt_doc_name"
        Me.txt_doc_name.Size = New System.Drawing.Size(192, 20)
        Me.txt_doc_name.TabIndex = 0
        Me.txt_doc_name.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Name:"
        '
        'txt_doc_text
        '
        Me.txt_doc_text.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txt_doc_text.Location = New System.Drawing.Point(8, 40)
        Me.txt_doc_text.Name = "txt_doc_text"
        Me.txt_doc_text.Size = New System.Drawing.Size(472, 216)
        Me.txt_doc_text.TabIndex = 2
        Me.txt_doc_text.Text = ""
        '
        'cmd_close
        '
        Me.cmd_close.Location = New System.Drawing.Point(384, 264)
        Me.cmd_close.Name = "cmd_close"
        Me.cmd_close.Size = New System.Drawing.Size(96, 23)
        Me.cmd_close.TabIndex = 5
        Me.cmd_close.Text = "&Close"
        '
        'cmd_save_close
        '
        Me.cmd_save_close.Location = New System.Drawing.Point(176, 264)
        Me.cmd_save_close.Name = "cmd_save_close"
        Me.cmd_save_close.Size = New System.Drawing.Size(96, 23)
        Me.cmd_save_close.TabIndex = 3
        Me.cmd_save_close.Text = "&Save && Close"
        '
        'cmd_save
        '
        Me.cmd_save.Location = New System.Drawing.Point(280, 264)
        Me.cmd_save.Name = "cmd_save"
        Me.cmd_save.Size = New System.Drawing.Size(96, 23)
        Me.cmd_save.TabIndex = 4
        Me.cmd_save.Text = "&Save"
        '
        'frm_add_document
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmd_close
        Me.ClientSize = New System.Drawing.Size(494, 295)
        Me.Controls.Add(Me.cmd_save)
        Me.Controls.Add(Me.cmd_close)
        Me.Controls.Add(Me.cmd_save_close)
        Me.Controls.Add(Me.txt_doc_text)
        Me.Controls.Add(Me.cmb_doc_category)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txt_doc_name)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_add_document"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SolveRa - Add Text"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt_doc_name As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_doc_text As System.Windows.Forms.RichTextBox
    Friend WithEvents cmd_save_close As System.Windows.Forms.Button
    Friend WithEvents cmd_save As System.Windows.Forms.Button
    Friend WithEvents cmd_close As System.Windows.Forms.Button

End Class
