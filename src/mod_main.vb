Option Strict Off
Option Explicit On 
''' <summary>
''' Runs the main form's message loop on an STA thread, showing the message and stack trace of any
''' exception escaping it in a message box.
''' </summary>
Module mod_main
    <STAThread()> _
    Sub main()
        Dim main_form As New solvera.frm_main
        Try
            System.Windows.Forms.Application.Run(main_form)
        Catch exp As Exception
            MsgBox(exp.Message & exp.StackTrace)
        End Try
    End Sub
End Module
