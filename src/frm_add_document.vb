''' <summary>
''' Stores text documents through m_db_bl and offers categories taken from m_dt_grid, so callers
''' must set both public fields before the form is first activated. The category list is filled
''' once, on first activation. Save stores the entry and clears the text for another, Save and Close
''' stores it and closes, and Close asks about saving only when the text box has content. Any
''' exception from add_document is shown in a message box, and the input stays in place.
''' </summary>
Public Class frm_add_document
    Inherits System.Windows.Forms.Form
    Public m_dt_grid As DataTable
    Public m_db_bl As cls_bl_db
    ''' <summary>
    ''' Set on first activation so that later activations do not rebuild the category list.
    ''' </summary>
    Private m_activated As Boolean = False

    Private Sub cmd_cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
        Exit Sub
    End Sub

    Private Sub frm_add_document_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If m_activated = False Then
            m_activated = True
            load_categories()
        End If
    End Sub
    Private Sub load_categories()
        Dim current_cat As String
        Dim i As Integer
        cmb_doc_category.Items.Clear()
        For i = 0 To m_dt_grid.Rows.Count - 1
            current_cat = m_dt_grid.Rows(i).Item("Category")
            ' FindStringExact ignores case, so rows Work, work, Home give only Work and Home, and
            ' the first spelling seen is kept.
            If cmb_doc_category.FindStringExact(current_cat) < 0 Then cmb_doc_category.Items.Add(current_cat)
        Next
    End Sub

    Private Sub cmb_doc_category_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmb_doc_category.KeyUp
        cls_stcommon.autofill_combo_keyup(sender, e)
    End Sub

    Private Sub cmb_doc_category_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles cmb_doc_category.Layout
        cls_stcommon.autofill_combo_leave(sender)
    End Sub

    Private Sub cmd_save_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_save_close.Click
        Try
            Me.m_db_bl.add_document(Me.txt_doc_name.Text, _
                                    Me.cmb_doc_category.Text, _
                                    "Text", _
                                    Me.txt_doc_text.Text, _
                                    "")
            ' Reached only if add_document did not throw, so a failed save leaves the form open.
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation)
        End Try
    End Sub

    Private Sub cmd_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_close.Click
        If Len(Me.txt_doc_text.Text) > 0 Then
            Select Case MsgBox("Would you like to save your changes ?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question)
                Case MsgBoxResult.Cancel
                    ' None overrides any DialogResult set on the button, so the form stays open
                    ' for further editing.
                    Me.DialogResult = Windows.Forms.DialogResult.None
                Case MsgBoxResult.Yes
                    cmd_save_close_Click(sender, e)
                Case Else
                    Me.Close()
            End Select
        Else
            Me.Close()
        End If
    End Sub
    Private Sub cmd_save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_save.Click
        Try
            Me.m_db_bl.add_document(Me.txt_doc_name.Text, _
                                    Me.cmb_doc_category.Text, _
                                    "Text", _
                                    Me.txt_doc_text.Text, _
                                    "")
            ' Only the text is cleared; the name and category stay, and the name is selected for
            ' the next document.
            Me.txt_doc_text.Text = ""
            Me.txt_doc_name.Focus()
            Me.txt_doc_name.SelectAll()
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation)
        End Try
    End Sub
End Class
