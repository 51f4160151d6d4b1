Option Strict On

Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Text

Imports System.Xml
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Shared Windows Forms helpers: type-ahead completion for combo boxes, a file dialog wrapper, XML
''' text escaping, and saving and restoring DataGrid column widths and DataView sort order in an XML
''' file. autofill_combo_keyup takes the KeyUp arguments and autofill_combo_leave runs as focus
''' leaves the combo box. save_grid_layout writes the tablestyle, columnstyle and width structure
''' that load_grid_layout reads back, with both matching by mapping name.
''' </summary>
Public Class cls_stcommon

    Public Shared Sub autofill_combo_keyup(ByVal cbo As ComboBox, ByVal e As KeyEventArgs)
        Dim item_index As Integer
        Dim out_item As Object
        Dim item_string, combo_string, completion_string As String

        ' Navigation and deletion keys are skipped so the user can erase a suggested completion
        ' without it being added again.
        Select Case e.KeyCode
            Case Keys.Back : Return
            Case Keys.Left : Return
            Case Keys.Right : Return
            Case Keys.Up : Return
            Case Keys.Delete : Return
            Case Keys.Down : Return
        End Select


        ' FindString matches the first item starting with the typed text, so typing Ap against an
        ' item Apple gives completion ple.
        item_index = cbo.FindString(cbo.Text)

        If item_index >= 0 Then
            out_item = cbo.Items(item_index)
            item_string = cbo.GetItemText(out_item)
            completion_string = item_string.Substring(cbo.Text.Length)
            If completion_string.Length = 0 Then Return
            combo_string = cbo.Text
            cbo.Text = combo_string & completion_string
            ' The appended part stays selected (start 2, length 3 in the Apple example), so the
            ' next typed character replaces it.
            cbo.SelectionStart = combo_string.Length
            cbo.SelectionLength = completion_string.Length
        End If

    End Sub

    Public Shared Sub autofill_combo_leave(ByVal cbo As ComboBox)
        Dim out_index As Integer
        ' FindStringExact returns -1 when no item matches, so leaving with unmatched text clears
        ' the selection.
        out_index = cbo.FindStringExact(cbo.Text)
        cbo.SelectedIndex = out_index
    End Sub


    Public Shared Function get_file_path(ByVal dlg_file As FileDialog, _
                                   ByVal initial_dir As String, _
                                   ByVal filter As String) As String
        ' An empty filter falls back to showing all files.
        If Len(filter) = 0 Then filter = "*.*|*.*"
        dlg_file.InitialDirectory = initial_dir
        dlg_file.Filter = filter
        ' A cancelled dialog returns an empty string rather than a path.
        If dlg_file.ShowDialog = DialogResult.OK Then
            Return dlg_file.FileName
        Else
            Return ""
        End If
    End Function

    Public Shared Function fix_xml_str(ByVal in_string As String) As String
        Dim out_string As String
        Dim out_sb As New System.Text.StringBuilder
        Dim i, out_asc As Integer


        For i = 0 To in_string.Length - 1
            out_string = in_string.Substring(i, 1)
            out_asc = Asc(out_string)
            ' Escapes one character at a time, e.g. a<b becomes a&lt;b; line breaks become numeric
            ' references so they survive inside attribute values.
            Select Case out_asc
                Case 10 : out_sb.Append("&#10;")
                Case 13 : out_sb.Append("&#13;")
                Case Asc("<"c) : out_sb.Append("&lt;")
                Case Asc(">"c) : out_sb.Append("&gt;")
                Case Asc("&"c) : out_sb.Append("&amp;")
                Case Asc("'"c) : out_sb.Append("&apos;")
                Case Asc(""""c) : out_sb.Append("&quot;")
                Case Else : out_sb.Append(out_string)
            End Select
        Next

        Return out_sb.ToString

    End Function

    Public Shared Sub load_grid_layout(ByVal file_path As String, _
                                     ByVal in_grid As DataGrid, _
                                     ByVal in_dv As DataView)
        Dim xml_doc As New XmlDocument

        ' A missing layout file is not an error; the grid keeps its current layout.
        If Not File.Exists(file_path) Then Return
        xml_doc.Load(file_path)

        For Each xml_ts_node As XmlNode In xml_doc.SelectNodes("//tablestyle")

            Dim ts_name, ts_sort, col_name As String
            Dim dt_style As DataGridTableStyle
            Dim dg_column_style As DataGridColumnStyle
            Dim xml_column_node, xml_col_style_node, sort_node As XmlNode

            ts_name = xml_ts_node.Attributes.GetNamedItem("name").InnerText
            ' The sort is restored only for the table style matching the view's table, and an
            ' expression the view rejects is ignored.
            If in_dv.Table.TableName = ts_name Then
                sort_node = xml_ts_node.Attributes.GetNamedItem("sort")
                If sort_node IsNot Nothing Then
                    ts_sort = sort_node.InnerText
                    If Len(Trim(ts_sort)) > 0 Then
                        Try
                            in_dv.Sort = ts_sort
                        Catch ex As Exception
                        End Try
                    End If
                End If

            End If

            ' Widths apply only to table and column styles present in both the file and the grid;
            ' other entries are skipped.
            If in_grid.TableStyles.Contains(ts_name) Then
                dt_style = in_grid.TableStyles(ts_name)

                For Each xml_column_node In xml_ts_node.SelectNodes("columnstyle")
                    col_name = xml_column_node.Attributes.GetNamedItem("name").InnerText
                    If dt_style.GridColumnStyles.Contains(col_name) Then
                        dg_column_style = dt_style.GridColumnStyles(col_name)
                        xml_col_style_node = xml_column_node.SelectSingleNode("width")
                        ' The width element's text is parsed as an integer.
                        dg_column_style.Width = Integer.Parse(xml_col_style_node.InnerText)
                    End If
                Next
            End If
        Next

    End Sub

    Public Shared Sub save_grid_layout(ByVal file_path As String, _
                                     ByVal in_grid As DataGrid, _
                                     ByVal in_dv As DataView)
        Dim xml_doc As New XmlDocument

        ' Starts a fresh document each time, so the saved file holds only the grid's current
        ' styles.
        xml_doc.LoadXml("<xml version=""2.0""><grid_layout name=""" & in_grid.Name & """/></xml>")
        Dim xml_table_style_node, xml_column_node, xml_col_style_node As XmlNode
        Dim dt_style As DataGridTableStyle
        Dim dg_column_style As DataGridColumnStyle
        Dim grid_layout_node As XmlNode = xml_doc.SelectSingleNode("//grid_layout")
        Dim xml_attribute As XmlAttribute

        For Each dt_style In in_grid.TableStyles

            xml_table_style_node = grid_layout_node.AppendChild(xml_doc.CreateElement("tablestyle"))
            xml_attribute = xml_doc.CreateAttribute("name")
            xml_attribute.Value = dt_style.MappingName
            xml_table_style_node.Attributes.SetNamedItem(xml_attribute)

            xml_attribute = xml_doc.CreateAttribute("sort")
            ' Only the style mapping the view's table records its sort; others get an empty sort,
            ' which load_grid_layout skips.
            If (dt_style.MappingName = in_dv.Table.TableName) Then
                xml_attribute.Value = in_dv.Sort
            Else
                xml_attribute.Value = ""
            End If
            xml_table_style_node.Attributes.SetNamedItem(xml_attribute)

            For Each dg_column_style In dt_style.GridColumnStyles
                xml_column_node = xml_table_style_node.AppendChild(xml_doc.CreateElement("columnstyle"))

                xml_attribute = xml_doc.CreateAttribute("name")
                xml_attribute.Value = dg_column_style.MappingName
                xml_column_node.Attributes.SetNamedItem(xml_attribute)

                xml_col_style_node = xml_column_node.AppendChild(xml_doc.CreateElement("width"))
                xml_col_style_node.InnerText = dg_column_style.Width.ToString

            Next
        Next

        xml_doc.Save(file_path)

    End Sub


End Class
