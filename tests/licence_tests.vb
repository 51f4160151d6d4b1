Imports solvera

Public Class licence_tests
    <Fact>
    Public Sub no_install_date_opens_register_dialog_and_ends_unregistered()
        ' Premise: with no install date stored, get_trial_days reports -2 before the main form
        ' loads.
        Assert.Equal(-2L, New cls_streg("SolveRa").get_trial_days())

        Using main As New main_harness
            main.m_run_load = True
            ' The harness runs this on the dialog's Shown event, so cancel is clicked inside the
            ' modal loop instead of blocking Application.Run.
            main.m_on_dialog = Sub(dialog) DirectCast(dialog, frm_register).cmd_cancel.PerformClick()
            Application.Run(main)
            Dim frm As frm_register = Assert.IsType(Of frm_register)(Assert.Single(main.m_dialogs))
            Assert.NotNull(frm.m_streg)
            Assert.False(frm.m_registered)
            Assert.True(main.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub made_up_key_is_refused()
        Dim streg As New cls_streg("SolveRa")
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() streg.register_user("Tester", "ABCDE-FGHIJ-KLMNO-PQRST"))
        Assert.Equal("Invalid Key", ex.Message)
        ' A refused key leaves the trial state as it was, still -2.
        Assert.Equal(-2L, streg.get_trial_days())
    End Sub
End Class
