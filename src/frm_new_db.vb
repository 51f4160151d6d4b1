''' <summary>
''' Collects a database file path and a password typed twice, checks them, and passes them to the
''' m_db_bl object's open_db. Any existing file at that path is deleted first, and the form closes
''' only when open_db succeeds.
''' </summary>
Public Class frm_new_db
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller must assign this before OK is clicked.
    ''' </summary>
    Public m_db_bl As cls_bl_db

    Private Sub cmd_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_ok.Click
        ' Passwords are checked before the path, so mismatched passwords are reported even when
        ' the path is blank.
        If txt_password.Text <> txt_reenter_password.Text Then
            MsgBox("The passwords do not match.", MsgBoxStyle.Exclamation)
            txt_password.Focus()
            Exit Sub
        End If

        If Len(Trim(txt_db_path.Text)) = 0 Then
            MsgBox("You need to enter a file name.", MsgBoxStyle.Exclamation)
            txt_db_path.Focus()
            Exit Sub
        End If

        txt_db_path.Text = Trim(txt_db_path.Text)
        ' This check is case-sensitive: "notes" becomes "notes.stf", but "notes.STF" becomes
        ' "notes.STF.stf".
        If txt_db_path.Text.EndsWith(".stf") = False Then
            txt_db_path.Text = txt_db_path.Text & ".stf"
        End If

        Try
            ' The old file is deleted without asking, so if open_db then fails, that file is
            ' already gone.
            If IO.File.Exists(txt_db_path.Text) = True Then
                IO.File.Delete(txt_db_path.Text)
            End If

            m_db_bl.open_db(txt_db_path.Text, txt_password.Text, True)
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
        txt_db_path.Text = cls_stcommon.get_file_path(Me.dlg_file_save, "", "SolveRa-db file (*.stf)|*.stf")
        txt_db_path.Focus()
    End Sub
End Class
