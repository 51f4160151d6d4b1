''' <summary>
''' Edits the text of one document, identified by m_doc_id, and never saves anything itself: it
''' passes the id and current text out through save_text for a handler to store. TextChanged events
''' raised before the first Activated are ignored, so filling the box before showing the form is not
''' counted as an edit.
''' </summary>
Public Class frm_text_view

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public m_doc_id As String
    Dim m_activated As Boolean = False
    Dim m_text_changed As Boolean
    Public Event save_text(ByVal doc_id As String, ByVal doc_text As String)

    Private Sub frm_text_view_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Only the first activation resets the flags, so switching back to this window later keeps
        ' an unsaved change marked.
        If Not m_activated Then
            m_activated = True
            m_text_changed = False
            cmd_save_close.Enabled = False
        End If
    End Sub

    Private Sub txt_document_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_document.TextChanged
        If m_activated Then
            m_text_changed = True
            cmd_save_close.Enabled = True
        End If
    End Sub

    Private Sub cmd_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_close.Click
        If m_text_changed Then
            ' Cancel keeps the form open, No closes and drops the edits, and Yes raises save_text
            ' before closing.
            Select Case MsgBox("Would you like to save your changes ?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question)
                Case MsgBoxResult.No
                    'do nothing
                Case MsgBoxResult.Cancel
                    Exit Sub
                Case MsgBoxResult.Yes
                    RaiseEvent save_text(m_doc_id, txt_document.Text)
            End Select
        End If
        Me.Close()
    End Sub

    Private Sub cmd_save_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_save_close.Click
        RaiseEvent save_text(m_doc_id, txt_document.Text)
        Me.Close()
    End Sub
End Class
