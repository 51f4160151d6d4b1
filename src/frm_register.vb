''' <summary>
''' Registration dialog that hands the typed user name and key to m_streg.register_user and, only if
''' that call does not throw, sets m_registered and hides itself. m_streg is never assigned here, so
''' the caller sets it before showing the form and reads m_registered afterwards.
''' </summary>
Public Class frm_register

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public m_registered As Boolean = False
    Public m_streg As cls_streg
    Private Sub cmd_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_ok.Click
        Try
            m_streg.register_user(txt_user_name.Text, txt_key.Text)
            m_registered = True
            Me.Hide()
        Catch exp As Exception
            ' Any failure, including a register_user rejection, leaves m_registered False and the
            ' dialog open, with focus back on the user name box.
            MsgBox(exp.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation)
            txt_user_name.Focus()
        End Try
    End Sub

    Private Sub cmd_cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_cancel.Click
        Me.Hide()
    End Sub

    Private Sub frm_register_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
