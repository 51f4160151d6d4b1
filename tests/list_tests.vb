Imports solvera

Public Class list_tests
    ''' <summary>
    ''' Texts carry &amp;, &lt;, &gt;, quotes and both LF and CRLF breaks, so each export format's
    ''' escaping and line handling is exercised.
    ''' </summary>
    Private Shared ReadOnly m_texts As String() = {"milk & <eggs>" & vbLf & "bread", "say ""hi""" & vbCrLf & "twice"}

    Private Shared Sub filled_db(ByVal main As main_harness, ByVal dir As String)
        ' The database file name holds markup characters too; new_db fills and confirms the File ›
        ' New dialog.
        main.new_db(Path.Combine(dir, "R&D <notes>.stf"), "pw")
        main.m_db_bl.add_document("shopping", "home", "Text", m_texts(0), "")
        main.m_db_bl.add_document("quote", "", "Text", m_texts(1), "")
        Dim file_path As String = Path.Combine(dir, "a.bin")
        ' Three bytes, so the imported File row must report Size 3.
        File.WriteAllBytes(file_path, New Byte() {1, 2, 3})
        main.m_db_bl.add_document("a.bin", "files", "File", "", file_path)
    End Sub

    <Fact>
    Public Sub xml_export_imports_into_a_new_database()
        Dim dir As String = main_harness.temp_dir()
        Dim xml_file As String = Path.Combine(dir, "list.xml")
        Using source As New main_harness
            filled_db(source, dir)
            ' Filter index 1 is the XML format that import_db reads back.
            source.export_list(xml_file, 1)
        End Using
        ' Load throws unless the export is well-formed XML, which fails if &, < or > in the texts
        ' were written unescaped.
        Call New Xml.XmlDocument().Load(xml_file)

        Using target As New main_harness
            target.new_db(Path.Combine(dir, "target.stf"), "pw")
            target.m_db_bl.import_db(xml_file)
            Assert.Equal(3, target.m_dt_grid.Rows.Count)
            Assert.Equal("home", target.row_of("shopping")("Category"))
            ' Texts come back by ID with their special characters and line breaks intact.
            Assert.Equal(m_texts(0), target.m_db_bl.get_document(CStr(target.row_of("shopping")("ID"))))
            Assert.Equal(m_texts(1), target.m_db_bl.get_document(CStr(target.row_of("quote")("ID"))))
            Assert.Equal("File", target.row_of("a.bin")("Type"))
            Assert.Equal("files", target.row_of("a.bin")("Category"))
            Assert.Equal(3L, target.row_of("a.bin")("Size"))
        End Using
    End Sub

    <Fact>
    Public Sub each_format_holds_the_visible_columns_and_texts_in_the_grid_order()
        Dim dir As String = main_harness.temp_dir()
        Using main As New main_harness
            filled_db(main, dir)
            ' Descending by Name puts shopping, quote, a.bin in that order, which the two IndexOf
            ' checks require in every format.
            main.m_dv_grid.Sort = "Name DESC"
            For filter_index As Integer = 1 To 3
                Dim export_file As String = Path.Combine(dir, "list" & filter_index)
                main.export_list(export_file, filter_index)
                Dim content As String = File.ReadAllText(export_file)
                For Each header As String In New String() {"Name", "Category", "Size", "Type", "File Name", "Text"}
                    Assert.Contains(header, content)
                Next
                ' The ID column is not part of the export, so its value must not appear.
                Assert.DoesNotContain(CStr(main.row_of("quote")("ID")), content)
                Assert.Contains("twice", content)
                ' Format 2 writes text as is; formats 1 and 3 must escape &, < and > as entities.
                Assert.Contains(If(filter_index = 2, "milk & <eggs>", "milk &amp; &lt;eggs&gt;"), content)
                Assert.True(content.IndexOf("shopping") < content.IndexOf("quote"))
                Assert.True(content.IndexOf("quote") < content.IndexOf("a.bin"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub spreadsheet_with_a_wrong_header_is_refused()
        Dim dir As String = main_harness.temp_dir()
        Dim xml_file As String = Path.Combine(dir, "wrong.xml")
        ' A minimal spreadsheet whose first header cell is Title instead of Name.
        File.WriteAllText(xml_file, "<Workbook xmlns=""urn:schemas-microsoft-com:office:spreadsheet""><Worksheet><Table><Row>" &
                          "<Cell><Data>Title</Data></Cell></Row></Table></Worksheet></Workbook>")
        Using main As New main_harness
            main.new_db(Path.Combine(dir, "import.stf"), "pw")
            Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() main.m_db_bl.import_db(xml_file))
            Assert.Equal("Incompatible file format - First column should be 'Name'", ex.Message)
            ' The refusal happens before any row is added.
            Assert.Equal(0, main.m_dt_grid.Rows.Count)
        End Using
    End Sub
End Class
