''' <summary>
''' Takes a database path and password, trims the path and ensures it ends in ".stf", then passes
''' both to m_db_bl to open the database, closing only on success; m_db_bl is never assigned here,
''' so it has to be set before OK is clicked.
''' </summary>
Public Class frm_open_db
    Public m_db_bl As cls_bl_db

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub cmd_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_ok.Click
        If Len(Trim(txt_db_path.Text)) = 0 Then
            MsgBox("You need to enter a file name.", MsgBoxStyle.Exclamation)
            txt_db_path.Focus()
            Exit Sub
        End If

        'open the database
        txt_db_path.Text = Trim(txt_db_path.Text)

        ' The check is case-sensitive, so "data.STF" becomes "data.STF.stf".
        If txt_db_path.Text.EndsWith(".stf") = False Then
            'append file extension
            txt_db_path.Text += ".stf"
        End If
        Try
            ' On any failure the message is shown and the form stays open for another try.
            m_db_bl.open_db(txt_db_path.Text, txt_password.Text, False)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            txt_db_path.Focus()
            Exit Sub
        End Try

        Me.Close()

    End Sub

    Private Sub cmd_cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_cancel.Click
        Me.Close()
    End Sub

    Private Sub cmd_get_document_path_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_get_document_path.Click
        txt_db_path.Text = cls_stcommon.get_file_path(dlg_file_open, "", "SolveRa-db file (*.stf)|*.stf")
        txt_db_path.Focus()
    End Sub
End Class
