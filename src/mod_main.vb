Option Strict Off
Option Explicit On 
Module mod_main
    <STAThread()> _
    Sub main()
        Dim frm_main_section As New solvera.frm_main
        Try
            System.Windows.Forms.Application.Run(frm_main_section)
        Catch exp As Exception
            MsgBox(exp.Message & exp.StackTrace)
        End Try
    End Sub
End Module
