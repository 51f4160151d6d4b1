Imports solvera

Public Class document_tests
    Private Shared Function make_file(ByVal dir As String, ByVal file_name As String, ByVal size As Integer) As String
        Dim data(size - 1) As Byte
        Dim rnd As New Random(size)
        rnd.NextBytes(data)
        Dim file_path As String = Path.Combine(dir, file_name)
        File.WriteAllBytes(file_path, data)
        Return file_path
    End Function

    ''' <summary>
    ''' The progress windows that frm_main opens while the test runs.
    ''' </summary>
    Private Shared Function progress_windows(ByVal main As main_harness) As List(Of Form)
        Dim windows As New List(Of Form)
        AddHandler main.m_db_bl.add_document_started, Sub(unit) windows.AddRange(Application.OpenForms.OfType(Of frm_progress))
        Return windows
    End Function

    <Fact>
    Public Sub add_text_saves_and_offers_used_categories()
        Using main As New main_harness
            main.Show()
            main.new_db(Path.Combine(main_harness.temp_dir(), "texts.stf"), "pw")
            Dim progress As List(Of Form) = progress_windows(main)
            main.m_on_dialog = Sub(dialog)
                                   Dim frm As frm_add_document = DirectCast(dialog, frm_add_document)
                                   frm.txt_doc_name.Text = "first"
                                   frm.cmb_doc_category.Text = "Work"
                                   frm.txt_doc_text.Text = "one"
                                   frm.cmd_save.PerformClick()
                                   Assert.True(frm.Visible)
                                   Assert.Equal("", frm.txt_doc_text.Text)
                                   frm.txt_doc_name.Text = "second"
                                   frm.txt_doc_text.Text = "two"
                                   frm.cmd_save_close.PerformClick()
                                   Assert.False(frm.Visible)
                               End Sub
            main.mnu_document_add_text.PerformClick()
            Assert.Equal(2, progress.Count)
            Assert.DoesNotContain(progress, Function(frm) frm.Visible)
            Assert.Equal(2, main.m_dt_grid.Rows.Count)
            Assert.Equal("Work", main.row_of("first")("Category"))
            Assert.Equal("two", main.m_db_bl.get_document(CStr(main.row_of("second")("ID"))))

            Dim categories As Object() = Nothing
            main.m_on_dialog = Sub(dialog)
                                   Dim frm As frm_add_document = DirectCast(dialog, frm_add_document)
                                   main_harness.raise_event(frm, "OnActivated", EventArgs.Empty)
                                   categories = frm.cmb_doc_category.Items.Cast(Of Object).ToArray()
                                   ' Shift+W, o, r, k as they are typed: each letter takes the place of the selection, and each key's release raises KeyUp, Shift's too.
                                   Dim release As Action(Of Keys) = Sub(key) main_harness.raise_event(frm.cmb_doc_category, "OnKeyUp", New KeyEventArgs(key))
                                   frm.cmb_doc_category.Focus()
                                   frm.cmb_doc_category.SelectedText = "W"
                                   release(Keys.W Or Keys.Shift)
                                   release(Keys.ShiftKey)
                                   For Each letter As Char In "ork"
                                       frm.cmb_doc_category.SelectedText = letter
                                       release(CType(Asc(Char.ToUpper(letter)), Keys))
                                   Next
                                   Assert.Equal("Work", frm.cmb_doc_category.Text)
                                   frm.Close()
                               End Sub
            main.mnu_document_add_text.PerformClick()
            Assert.Contains("Work", categories)

            Assert.Equal("Document name can not be blank", Assert.ThrowsAny(Of Exception)(Sub() main.m_db_bl.add_document("", "", "Text", "x", "")).Message)
            Assert.Equal("Text can not be blank", Assert.ThrowsAny(Of Exception)(Sub() main.m_db_bl.add_document("x", "", "Text", "", "")).Message)
            Assert.Equal(2, main.m_dt_grid.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub files_come_back_byte_for_byte_and_cancel_leaves_none()
        Dim dir As String = main_harness.temp_dir()
        Using main As New main_harness
            main.new_db(Path.Combine(dir, "files.stf"), "pw")
            For Each size As Integer In New Integer() {10000, 4088}
                Dim file_path As String = make_file(dir, "data" & size & ".bin", size)
                main.m_db_bl.add_document(Path.GetFileName(file_path), "", "File", "", file_path)
                Dim row As DataRowView = main.row_of("data" & size & ".bin")
                Assert.Equal(CLng(size), row("Size"))
                Assert.Equal(file_path, row("File Name"))
                main.m_db_bl.extract_document(CStr(row("ID")), file_path & ".out")
                Assert.Equal(File.ReadAllBytes(file_path), File.ReadAllBytes(file_path & ".out"))
            Next

            Dim labels As String = ""
            Dim cancel As cls_bl_db.add_document_progressEventHandler =
                Sub(percent As Double, size As Long, processed As Long, ByRef cancel_flag As Boolean)
                    Dim frm As frm_progress = Application.OpenForms.OfType(Of frm_progress).Single()
                    labels = frm.lbl_document_name.Text & "|" & frm.lbl_document_size.Text
                    frm.m_cancel_flag = True
                End Sub
            AddHandler main.m_db_bl.add_document_progress, cancel
            Dim big_file As String = make_file(dir, "big.bin", 3 * 1024 * 1024)
            main.m_db_bl.add_document("big.bin", "", "File", "", big_file)
            RemoveHandler main.m_db_bl.add_document_progress, cancel
            Assert.Equal("big.bin|Document size: 3145728 bytes", labels)
            Assert.Empty(Application.OpenForms.OfType(Of frm_progress))
            Assert.Equal(2, main.m_dt_grid.Rows.Count)
            Assert.Equal(2, main.m_db_bl.get_sta_list().Count)

            ' a file that can't be read ends the add with its error and closes the progress window
            Assert.ThrowsAny(Of FileNotFoundException)(Sub() main.m_db_bl.add_document("gone.bin", "", "File", "", Path.Combine(dir, "gone.bin")))
            Assert.Empty(Application.OpenForms.OfType(Of frm_progress))
            Assert.Equal(2, main.m_db_bl.get_sta_list().Count)
            main.m_db_bl.add_document("empty.bin", "", "File", "", make_file(dir, "empty.bin", 0))
            main.mnu_file_close.PerformClick()
        End Using

        ' a database cut short ends the extract with its error and leaves no file
        Dim db_path As String = Path.Combine(dir, "cut.stf")
        Dim db As New cls_bl_db
        db.open_db(db_path, "pw", True)
        db.add_document("data.bin", "", "File", "", make_file(dir, "data.bin", 10000))
        Dim id As String = DirectCast(db.get_sta_list()(0), cls_bl_db.s_unit).sta_guid
        db.close_db()
        Using fs As New FileStream(db_path, FileMode.Open)
            fs.SetLength(fs.Length - 100)
        End Using
        db.open_db(db_path, "pw", False)
        Dim finished As Boolean = False
        AddHandler db.add_document_finished, Sub() finished = True
        Dim extract As Task = Task.Run(Sub() db.extract_document(id, db_path & ".out"))
        Assert.True(CType(extract, IAsyncResult).AsyncWaitHandle.WaitOne(10000), "the extract never ends")
        Assert.True(extract.IsFaulted)
        Assert.True(finished)
        Assert.False(File.Exists(db_path & ".out"))
        db.close_db()
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub view_shows_the_text_and_saves_the_edit_in_its_place()
        Using main As New main_harness
            main.Show()
            main.new_db(Path.Combine(main_harness.temp_dir(), "view.stf"), "pw")
            main.m_db_bl.add_document("first", "work", "Text", "one", "")
            main.m_db_bl.add_document("second", "", "Text", "two", "")
            Dim progress As List(Of Form) = progress_windows(main)
            Dim shown As String = Nothing
            main.m_on_dialog = Sub(dialog)
                                   Dim frm As frm_text_view = DirectCast(dialog, frm_text_view)
                                   main_harness.raise_event(frm, "OnActivated", EventArgs.Empty)
                                   shown = frm.xpc_document.CaptionText & "|" & frm.txt_document.Text & "|" & frm.cmd_save_close.Enabled
                                   frm.txt_document.Text = "one, edited"
                                   frm.cmd_save_close.PerformClick()
                               End Sub
            main.dg_documents.CurrentRowIndex = main.m_dv_grid.Cast(Of DataRowView).ToList().FindIndex(Function(row) CStr(row("Name")) = "first")
            main.mnu_document_view.PerformClick()
            Assert.Equal("first|one|False", shown)
            Assert.False(Assert.Single(progress).Visible)
            Assert.Equal(2, main.m_dt_grid.Rows.Count)
            Assert.Equal("work", main.row_of("first")("Category"))
            Assert.Equal("one, edited", main.m_db_bl.get_document(CStr(main.row_of("first")("ID"))))

            ' a text emptied in the view is refused with a message, and the document keeps its text
            main.m_on_dialog = Sub(dialog)
                                   Dim frm As frm_text_view = DirectCast(dialog, frm_text_view)
                                   main_harness.raise_event(frm, "OnActivated", EventArgs.Empty)
                                   frm.txt_document.Text = ""
                                   frm.cmd_save_close.PerformClick()
                               End Sub
            main.dg_documents.CurrentRowIndex = main.m_dv_grid.Cast(Of DataRowView).ToList().FindIndex(Function(row) CStr(row("Name")) = "first")
            main.mnu_document_view.PerformClick()
            Assert.Single(main.m_message_boxes)
            Assert.Equal("one, edited", main.m_db_bl.get_document(CStr(main.row_of("first")("ID"))))
        End Using
    End Sub

    <Fact>
    Public Sub view_hands_the_extracted_file_to_xdg_open_and_the_work_folder_goes_with_the_window()
        Dim dir As String = main_harness.temp_dir()
        Dim opened As String = Path.Combine(dir, "opened")
        ' an opener on PATH that keeps a copy of the file it is handed
        File.WriteAllText(Path.Combine(dir, "xdg-open"), "#!/bin/sh" & vbLf & "cp ""$1"" """ & opened & ".part"" && mv """ & opened & ".part"" """ & opened & """" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(dir, "xdg-open") & """").WaitForExit()
        Dim path_before As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", dir & ":" & path_before)
        Try
            Dim main As New main_harness
            main.Show()
            main.new_db(Path.Combine(dir, "open.stf"), "pw")
            Dim file_path As String = make_file(dir, "my pictüre.png", 5000)
            main.m_db_bl.add_document("my pictüre.png", "", "File", "", file_path)
            main.dg_documents.CurrentRowIndex = 0
            main.mnu_document_view.PerformClick()
            For i As Integer = 1 To 50
                If File.Exists(opened) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Empty(main.m_message_boxes)
            Assert.Equal(File.ReadAllBytes(file_path), File.ReadAllBytes(opened))
            Assert.True(File.Exists(Path.Combine(main.m_work_folder, "my pictüre.png")))
            main.Close()
            Assert.False(Directory.Exists(main.m_work_folder))
        Finally
            Environment.SetEnvironmentVariable("PATH", path_before)
        End Try
    End Sub

    <Fact>
    Public Sub deleted_document_leaves_the_list_and_its_neighbours_stay_readable()
        Dim db_path As String = Path.Combine(main_harness.temp_dir(), "delete.stf")
        Using main As New main_harness
            main.Show()
            main.new_db(db_path, "pw")
            For Each doc_name As String In New String() {"a", "b", "c"}
                main.m_db_bl.add_document(doc_name, "", "Text", doc_name & " text", "")
            Next
            main.m_db_bl.delete_document(CStr(main.row_of("b")("ID")))
            Assert.Equal(2, main.m_dt_grid.Rows.Count)
            main.mnu_file_close.PerformClick()
            main.m_db_bl.open_db(db_path, "pw", False)
            Assert.Equal(New String() {"a", "c"}, main.m_dt_grid.Rows.Cast(Of DataRow).Select(Function(row) CStr(row("Name"))).ToArray())
            Assert.Equal("c text", main.m_db_bl.get_document(CStr(main.row_of("c")("ID"))))
            Assert.Equal("a text", main.m_db_bl.get_document(CStr(main.row_of("a")("ID"))))

            ' the last row chosen by a click on its row header and deleted as Delete does on Yes: a Close leaves no row in the grid,
            ' and a click on the list of the next database chooses its row instead of ending the program
            main.click_row_header(main.m_dv_grid.Count - 1)
            main.m_db_bl.delete_document(CStr(main.m_dv_grid(main.dg_documents.CurrentRowIndex)("ID")))
            main.mnu_file_close.PerformClick()
            Assert.Equal(0, main.dg_documents.VisibleRowCount)
            main.m_db_bl.open_db(db_path, "pw", False)
            main.click_row_header(0)
            Assert.True(main.dg_documents.IsSelected(0))
        End Using
    End Sub
End Class
