Imports solvera

Public Class database_tests
    <Fact>
    Public Sub new_database_keeps_a_text_behind_its_password()
        Dim db_path As String = Path.Combine(main_harness.temp_dir(), "core.stf")
        Dim db As New cls_bl_db
        db.open_db(db_path, "secret", True)
        db.add_document("note", "work", "Text", "hello world", "")
        db.close_db()

        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() db.open_db(db_path, "wrong", False))
        Assert.Equal("Invalid Password", ex.Message)
        Assert.False(db.is_db_open)

        db.open_db(db_path, "secret", False)
        Dim unit As cls_bl_db.s_unit = DirectCast(Assert.Single(db.get_sta_list()), cls_bl_db.s_unit)
        Assert.Equal("note", unit.sta_name)
        Assert.Equal("work", unit.sta_category)
        Assert.Equal("hello world", db.get_document(unit.sta_guid))
        db.close_db()
    End Sub
End Class
