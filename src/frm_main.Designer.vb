<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_main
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

    Friend WithEvents mnu_main As System.Windows.Forms.MainMenu
    Friend WithEvents mnu_file As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_file_new As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_file_open As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_file_close As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_file_sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_file_change_password As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_file_sep2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_file_import As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_file_export As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_document As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_document_add_text As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_document_add_file As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_document_view As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_document_extract As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_document_delete As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_help As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_help_register As System.Windows.Forms.MenuItem
    Friend WithEvents dg_documents As System.Windows.Forms.DataGrid
    Friend WithEvents dlg_file_open As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlg_file_save As System.Windows.Forms.SaveFileDialog

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_main))
        Me.mnu_main = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnu_file = New System.Windows.Forms.MenuItem()
        Me.mnu_file_new = New System.Windows.Forms.MenuItem()
        Me.mnu_file_open = New System.Windows.Forms.MenuItem()
        Me.mnu_file_close = New System.Windows.Forms.MenuItem()
        Me.mnu_file_sep1 = New System.Windows.Forms.MenuItem()
        Me.mnu_file_change_password = New System.Windows.Forms.MenuItem()
        Me.mnu_file_sep2 = New System.Windows.Forms.MenuItem()
        Me.mnu_file_import = New System.Windows.Forms.MenuItem()
        Me.mnu_file_export = New System.Windows.Forms.MenuItem()
        Me.mnu_document = New System.Windows.Forms.MenuItem()
        Me.mnu_document_add_text = New System.Windows.Forms.MenuItem()
        Me.mnu_document_add_file = New System.Windows.Forms.MenuItem()
        Me.mnu_document_view = New System.Windows.Forms.MenuItem()
        Me.mnu_document_extract = New System.Windows.Forms.MenuItem()
        Me.mnu_document_delete = New System.Windows.Forms.MenuItem()
        Me.mnu_help = New System.Windows.Forms.MenuItem()
        Me.mnu_help_register = New System.Windows.Forms.MenuItem()
        Me.dg_documents = New System.Windows.Forms.DataGrid()
        Me.dlg_file_open = New System.Windows.Forms.OpenFileDialog()
        Me.dlg_file_save = New System.Windows.Forms.SaveFileDialog()
        CType(Me.dg_documents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnu_main
        '
        Me.mnu_main.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_file, Me.mnu_document, Me.mnu_help})
        '
        'mnu_file
        '
        Me.mnu_file.Index = 0
        Me.mnu_file.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_file_new, Me.mnu_file_open, Me.mnu_file_close, Me.mnu_file_sep1, Me.mnu_file_change_password, Me.mnu_file_sep2, Me.mnu_file_import, Me.mnu_file_export})
        Me.mnu_file.Text = "&File"
        '
        'mnu_file_new
        '
        Me.mnu_file_new.Index = 0
        Me.mnu_file_new.Text = "&New..."
        '
        'mnu_file_open
        '
        Me.mnu_file_open.Index = 1
        Me.mnu_file_open.Text = "&Open..."
        '
        'mnu_file_close
        '
        Me.mnu_file_close.Index = 2
        Me.mnu_file_close.Text = "&Close"
        '
        'mnu_file_sep1
        '
        Me.mnu_file_sep1.Index = 3
        Me.mnu_file_sep1.Text = "-"
        '
        'mnu_file_change_password
        '
        Me.mnu_file_change_password.Index = 4
        Me.mnu_file_change_password.Text = "Change &Password..."
        '
        'mnu_file_sep2
        '
        Me.mnu_file_sep2.Index = 5
        Me.mnu_file_sep2.Text = "-"
        '
        'mnu_file_import
        '
        Me.mnu_file_import.Index = 6
        Me.mnu_file_import.Text = "&Import..."
        '
        'mnu_file_export
        '
        Me.mnu_file_export.Index = 7
        Me.mnu_file_export.Text = "&Export..."
        '
        'mnu_document
        '
        Me.mnu_document.Index = 1
        Me.mnu_document.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_document_add_text, Me.mnu_document_add_file, Me.mnu_document_view, Me.mnu_document_extract, Me.mnu_document_delete})
        Me.mnu_document.Text = "&Document"
        '
        'mnu_document_add_text
        '
        Me.mnu_document_add_text.Index = 0
        Me.mnu_document_add_text.Text = "Add &Text..."
        '
        'mnu_document_add_file
        '
        Me.mnu_document_add_file.Index = 1
        Me.mnu_document_add_file.Text = "Add &File..."
        '
        'mnu_document_view
        '
        Me.mnu_document_view.Index = 2
        Me.mnu_document_view.Text = "&View"
        '
        'mnu_document_extract
        '
        Me.mnu_document_extract.Index = 3
        Me.mnu_document_extract.Text = "&Extract..."
        '
        'mnu_document_delete
        '
        Me.mnu_document_delete.Index = 4
        Me.mnu_document_delete.Text = "&Delete"
        '
        'mnu_help
        '
        Me.mnu_help.Index = 2
        Me.mnu_help.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_help_register})
        Me.mnu_help.Text = "&Help"
        '
        'mnu_help_register
        '
        Me.mnu_help_register.Index = 0
        Me.mnu_help_register.Text = "&Register..."
        '
        'dg_documents
        '
        Me.dg_documents.DataMember = ""
        Me.dg_documents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dg_documents.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dg_documents.Location = New System.Drawing.Point(0, 0)
        Me.dg_documents.Name = "dg_documents"
        Me.dg_documents.ReadOnly = True
        Me.dg_documents.Size = New System.Drawing.Size(592, 353)
        Me.dg_documents.TabIndex = 0
        '
        'dlg_file_open
        '
        Me.dlg_file_open.Multiselect = True
        '
        'frm_main
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(592, 353)
        Me.Controls.Add(Me.dg_documents)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnu_main
        Me.Name = "frm_main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SolveRa"
        CType(Me.dg_documents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
