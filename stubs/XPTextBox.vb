' Stand-in for SteepValley.Windows.Forms.XPTextBox, from an outside control library that no
' registry serves: a plain TextBox with the members frm_register's designer sets.
Namespace Global.SteepValley.Windows.Forms
    Public Class XPTextBox
        Inherits System.Windows.Forms.TextBox

        Public Property PasswortChar() As Char
            Get
                Return Me.PasswordChar
            End Get
            Set(ByVal value As Char)
                Me.PasswordChar = value
            End Set
        End Property
    End Class
End Namespace
