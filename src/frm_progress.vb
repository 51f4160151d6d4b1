Public Class frm_progress
    ''' <summary>
    ''' Set only after the user confirms cancelling; nothing in this form clears it again.
    ''' </summary>
    Public m_cancel_flag As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub cmd_cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_cancel.Click
        Dim answer As Integer
        ' Pressing Esc also reaches here, because this button is the form's CancelButton.
        answer = MsgBox("Are you sure you want to cancel ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
        If answer = MsgBoxResult.Yes Then
            m_cancel_flag = True
        End If
    End Sub

    Private Sub frm_progress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'clear the labels
        lbl_bytes_per_second.Text = ""
        lbl_bytes_processed.Text = ""
        lbl_document_name.Text = ""
        lbl_document_size.Text = ""
        lbl_time_left.Text = ""
    End Sub
End Class
