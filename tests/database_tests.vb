Imports solvera

Public Class database_tests
    <Fact>
    Public Sub new_database_keeps_a_text_behind_its_password()
        Dim db_path As String = Path.Combine(main_harness.temp_dir(), "core.stf")
        Dim db As New cls_bl_db
        db.open_db(db_path, "sécret", True)
        db.add_document("nöte", "büro", "Text", "héllo wörld", "")
        db.close_db()

        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() db.open_db(db_path, "wrong", False))
        Assert.Equal("Invalid Password", ex.Message)
        Assert.False(db.is_db_open)

        db.open_db(db_path, "sécret", False)
        Dim unit As cls_bl_db.s_unit = DirectCast(Assert.Single(db.get_sta_list()), cls_bl_db.s_unit)
        Assert.Equal("nöte", unit.sta_name)
        Assert.Equal("büro", unit.sta_category)
        Assert.Equal("héllo wörld", db.get_document(unit.sta_guid))
        db.close_db()
    End Sub

    <Fact>
    Public Sub new_database_appends_stf_and_opens_it()
        Using main As New main_harness
            Dim db_file As String = main.new_db(Path.Combine(main_harness.temp_dir(), "first"), "pw")
            Assert.EndsWith("first.stf", db_file)
            Assert.True(File.Exists(db_file))
            Assert.True(main.mnu_document.Enabled)
            Assert.Contains(db_file, main.Text)
            Assert.Equal(0, main.m_dt_grid.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub open_lists_documents_and_close_empties_the_grid_and_the_layout_outlives_a_wrong_password()
        Dim db_path As String
        Using main As New main_harness
            db_path = main.new_db(Path.Combine(main_harness.temp_dir(), "list.stf"), "pw")
            main.m_db_bl.add_document("b note", "home", "Text", "bee", "")
            main.m_db_bl.add_document("a note", "work", "Text", "a longer text", "")
            Dim dt As DataTable = main.m_dt_grid
            Assert.Equal(New String() {"Name", "Category", "Size", "Type", "File Name", "ID"},
                         dt.Columns.Cast(Of DataColumn).Select(Function(dc) dc.ColumnName).ToArray())
            Assert.Equal(GetType(Long), dt.Columns("Size").DataType)
            Assert.Equal(MappingType.Hidden, dt.Columns("ID").ColumnMapping)
            Assert.Equal(2, dt.Rows.Count)
            Assert.Equal("a longer text", main.m_db_bl.get_document(CStr(dt.Rows(1)("ID"))))
            Assert.Equal(13L, dt.Rows(1)("Size"))

            main.m_dv_grid.Sort = "Name DESC"
            main.dg_documents.TableStyles(dt.TableName).GridColumnStyles("Category").Width = 171
            main.mnu_file_close.PerformClick()
            Assert.False(main.m_db_bl.is_db_open)
            Assert.Equal(0, dt.Rows.Count)
            Assert.False(main.mnu_document.Enabled)
            Assert.DoesNotContain(db_path, main.Text)
        End Using

        Using main As New main_harness
            Dim offered As String = Nothing
            main.m_on_dialog = Sub(dialog)
                                   Dim frm As frm_open_db = DirectCast(dialog, frm_open_db)
                                   offered = frm.txt_db_path.Text
                                   ' a wrong password first: the saved layout must outlive it
                                   Assert.ThrowsAny(Of Exception)(Sub() frm.m_db_bl.open_db(offered, "wrong", False))
                                   frm.txt_password.Text = "pw"
                                   frm.cmd_ok.PerformClick()
                               End Sub
            main.mnu_file_open.PerformClick()
            Assert.Equal(db_path, offered)
            Assert.Contains(db_path, main.Text)
            Assert.Equal("Name DESC", main.m_dv_grid.Sort)
            Assert.Equal("b note", main.m_dv_grid(0)("Name"))
            Assert.Equal(171, main.dg_documents.TableStyles(0).GridColumnStyles("Category").Width)
        End Using
    End Sub

    <Fact>
    Public Sub change_password_needs_the_current_one()
        Dim db As New cls_bl_db
        Dim db_path As String = Path.Combine(main_harness.temp_dir(), "pw.stf")
        db.open_db(db_path, "old", True)
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() db.change_password("wrong", "new"))
        Assert.Equal("Current password is invalid.", ex.Message)
        db.change_password("old", "nëw")
        db.close_db()

        Assert.ThrowsAny(Of Exception)(Sub() db.open_db(db_path, "old", False))
        db.open_db(db_path, "nëw", False)
        Assert.True(db.is_db_open)
        db.close_db()
    End Sub
End Class
