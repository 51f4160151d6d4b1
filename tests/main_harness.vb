<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' frm_main behind the licence check: its Load is skipped unless a test asks for it, and its
''' dialogs are shown modelessly and handed to the test instead of blocking it.
''' </summary>
Friend Class main_harness
    Inherits solvera.frm_main

    Public m_run_load As Boolean = False
    Public m_dialogs As New List(Of Form)
    Public m_on_dialog As Action(Of Form)

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If m_run_load Then MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub show_dialog(ByVal frm As Form)
        m_dialogs.Add(frm)
        If m_on_dialog IsNot Nothing Then
            frm.Show()
            m_on_dialog(frm)
        End If
    End Sub

    Public Shared Function temp_dir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "solvera_test_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function
End Class
