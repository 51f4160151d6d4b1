Imports solvera

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' frm_main behind the licence check: its Load is skipped unless a test asks for it, and its
''' dialogs are shown modally, as the program shows them, and handed to the test once on screen;
''' a dialog the test leaves open is closed, and one without a test's hand is not shown.
''' </summary>
Friend Class main_harness
    Inherits solvera.frm_main

    Public m_run_load As Boolean = False
    Public m_dialogs As New List(Of Form)
    Public m_on_dialog As Action(Of Form)
    ''' <summary>
    ''' The message boxes that the program opened, each closed after a second: a fault that the
    ''' program shows in one fails a test instead of blocking it.
    ''' </summary>
    Public m_message_boxes As New List(Of String)
    Private WithEvents m_message_box_timer As New Timer With {.Interval = 1000, .Enabled = True}

    Private Sub m_message_box_timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_message_box_timer.Tick
        For Each frm As Form In Application.OpenForms.Cast(Of Form).Where(Function(open) open.GetType().Name = "MessageBoxForm").ToList()
            m_message_boxes.Add(frm.Text)
            frm.Close()
        Next
    End Sub

    Public Sub New()
        AddHandler Disposed, Sub() m_message_box_timer.Dispose()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If m_run_load Then MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub show_dialog(ByVal frm As Form)
        m_dialogs.Add(frm)
        If m_on_dialog Is Nothing Then Exit Sub
        Dim failure As Exception = Nothing
        AddHandler frm.Shown, Sub()
                                  Try
                                      m_on_dialog(frm)
                                  Catch ex As Exception
                                      failure = ex
                                  End Try
                                  If frm.Visible Then frm.Close()
                              End Sub
        MyBase.show_dialog(frm)
        If failure IsNot Nothing Then Throw failure
    End Sub

    ''' <summary>
    ''' File › New, as a user fills it in.
    ''' </summary>
    Public Function new_db(ByVal db_path As String, ByVal password As String) As String
        m_on_dialog = Sub(dialog)
                          Dim frm As frm_new_db = DirectCast(dialog, frm_new_db)
                          frm.txt_db_path.Text = db_path
                          frm.txt_password.Text = password
                          frm.txt_reenter_password.Text = password
                          frm.cmd_ok.PerformClick()
                      End Sub
        mnu_file_new.PerformClick()
        Return m_db_bl.db_file
    End Function

    ''' <summary>
    ''' A click on a row's header, as a user chooses a row in the list.
    ''' </summary>
    Public Sub click_row_header(ByVal row As Integer)
        Dim first_cell As Drawing.Rectangle = dg_documents.GetCellBounds(row, 0)
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, first_cell.X \ 2, first_cell.Y + first_cell.Height \ 2, 0)
        For Each handler As String In New String() {"OnMouseDown", "OnMouseUp"}
            raise_event(dg_documents, handler, click)
        Next
    End Sub

    Public Function row_of(ByVal doc_name As String) As DataRowView
        Return m_dv_grid.Cast(Of DataRowView).Single(Function(row) CStr(row("Name")) = doc_name)
    End Function

    ''' <summary>
    ''' Raises a control's event through its protected On… method, as Windows Forms raises it: a window
    ''' gets Activated from the window manager, which Xvfb lacks, and a key's release comes from the keyboard.
    ''' </summary>
    Public Shared Sub raise_event(ByVal ctl As Control, ByVal on_method As String, ByVal e As EventArgs)
        ctl.GetType().GetMethod(on_method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctl, New Object() {e})
    End Sub

    Public Shared Function temp_dir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "solvera_test_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function
End Class
