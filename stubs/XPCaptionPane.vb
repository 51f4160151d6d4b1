' Stand-in for SteepValley.Windows.Forms.XPCaptionPane, from an outside control library that no
' registry serves: a Panel with a caption label, holding the members frm_text_view's designer uses.
Namespace Global.SteepValley.Windows.Forms
    Public Class XPCaptionPane
        Inherits System.Windows.Forms.Panel

        Private m_caption As New System.Windows.Forms.Label

        Public ReadOnly Property CaptionControl() As System.Windows.Forms.Label
            Get
                Return m_caption
            End Get
        End Property

        Public Property CaptionText() As String
            Get
                Return m_caption.Text
            End Get
            Set(ByVal value As String)
                m_caption.Text = value
            End Set
        End Property
    End Class
End Namespace
