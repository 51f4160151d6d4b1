Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Data
Imports System.Xml

''' <summary>
''' Keeps many documents in one encrypted file. Every piece goes through write_buf, which encrypts
''' each buffer on its own. The file starts with an encrypted header at offset 0. Units follow it,
''' each one a document record immediately followed by that document's encrypted data. Units are
''' found only by walking forward from offset 512 and using each record's stored sizes. Events
''' report progress and state changes to whatever UI holds this object.
''' </summary>
Public Class cls_bl_db
    Private m_db_file As String
    Private m_db_sta_fs As System.IO.FileStream
    Private m_is_db_open As Boolean
    ''' <summary>
    ''' Plain header length. Encrypting 504 bytes with block padding gives 504 - 0 + 8 = 512 bytes,
    ''' so the first unit always begins at offset 512.
    ''' </summary>
    Const m_header_size As Integer = 504
    ''' <summary>
    ''' Chunk size for file data. 4088 is a multiple of 8, so each full chunk encrypts to exactly
    ''' 4096 bytes on disk, and reads can request the same 4088 and get whole chunks back.
    ''' </summary>
    Const m_buf_size As Integer = 4088

    Private m_sta_last_pos As Integer

    ''' <summary>
    ''' Record stored in front of each document's data. It has nine numeric fields followed by five
    ''' UTF-8 strings, whose byte lengths are held in the *_len fields. Deleted documents keep their
    ''' record, with both data sizes negated.
    ''' </summary>
    Structure s_unit
        Public sta_unit_size As Integer
        Public sta_unit_disk_size As Integer
        Public sta_data_size As Long
        Public sta_data_disk_size As Long
        Public sta_name_len As Integer
        Public sta_category_len As Integer
        Public sta_type_len As Integer
        Public sta_file_name_len As Integer
        Public sta_guid_len As Integer

        Public sta_name As String
        Public sta_category As String
        Public sta_type As String
        Public sta_file_name As String
        Public sta_guid As String

        ''' <summary>
        ''' Parses a record from buffer at start_pos, in the exact field order cnv_struct_to_byte
        ''' writes, and returns the number of bytes consumed. The strings are cut using the stored
        ''' lengths, so those lengths must fit inside buffer or GetString throws.
        ''' </summary>
        Public Function cnv_byte_to_struct(ByVal buffer() As Byte, ByVal start_pos As Integer) As Integer
            Dim cur_pos As Integer
            Dim cur_size As Integer

            cur_pos = start_pos

            sta_unit_size = BitConverter.ToInt32(buffer, cur_pos)
            cur_pos += 4

            sta_unit_disk_size = BitConverter.ToInt32(buffer, cur_pos)
            cur_pos += 4

            sta_data_size = BitConverter.ToInt32(buffer, cur_pos)
            cur_pos += 8

            sta_data_disk_size = BitConverter.ToInt32(buffer, cur_pos)
            cur_pos += 8

            sta_name_len = BitConverter.ToInt32(buffer, cur_pos)
            cur_pos += 4

            sta_category_len = BitConverter.ToInt32(buffer, cur_pos)
            cur_pos += 4

            sta_type_len = BitConverter.ToInt32(buffer, cur_pos)
            cur_pos += 4

            sta_file_name_len = BitConverter.ToInt32(buffer, cur_pos)
            cur_pos += 4

            sta_guid_len = BitConverter.ToInt32(buffer, cur_pos)
            cur_pos += 4

            ' The strings come after the 44 bytes of numeric fields, in name, category, type, file
            ' name, guid order.
            cur_size = sta_name_len
            sta_name = System.Text.Encoding.UTF8.GetString(buffer, cur_pos, cur_size)
            cur_pos += cur_size

            cur_size = sta_category_len
            sta_category = System.Text.Encoding.UTF8.GetString(buffer, cur_pos, cur_size)
            cur_pos += cur_size

            cur_size = sta_type_len
            sta_type = System.Text.Encoding.UTF8.GetString(buffer, cur_pos, cur_size)
            cur_pos += cur_size

            cur_size = sta_file_name_len
            sta_file_name = System.Text.Encoding.UTF8.GetString(buffer, cur_pos, cur_size)
            cur_pos += cur_size

            cur_size = sta_guid_len
            sta_guid = System.Text.Encoding.UTF8.GetString(buffer, cur_pos, cur_size)
            cur_pos += cur_size

            cnv_byte_to_struct = cur_pos - start_pos
        End Function

        ''' <summary>
        ''' Serializes the record into the caller's buffer starting at index 0 and returns the byte
        ''' count. The buffer must already be at least get_unit_size bytes long. write_unit sizes it
        ''' from sta_unit_size for this reason.
        ''' </summary>
        Public Function cnv_struct_to_byte(ByRef buffer() As Byte) As Integer
            Dim cur_pos As Integer
            Dim tmp_byte() As Byte

            cur_pos = 0

            tmp_byte = System.BitConverter.GetBytes(sta_unit_size)
            Array.Copy(tmp_byte, 0, buffer, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            tmp_byte = System.BitConverter.GetBytes(sta_unit_disk_size)
            Array.Copy(tmp_byte, 0, buffer, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            ' GetBytes on a Long yields 8 bytes, so each data size takes 8 bytes in the layout,
            ' against 4 for the Integer fields.
            tmp_byte = System.BitConverter.GetBytes(sta_data_size)
            Array.Copy(tmp_byte, 0, buffer, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            tmp_byte = System.BitConverter.GetBytes(sta_data_disk_size)
            Array.Copy(tmp_byte, 0, buffer, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            tmp_byte = System.BitConverter.GetBytes(sta_name_len)
            Array.Copy(tmp_byte, 0, buffer, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            tmp_byte = System.BitConverter.GetBytes(sta_category_len)
            Array.Copy(tmp_byte, 0, buffer, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            tmp_byte = System.BitConverter.GetBytes(sta_type_len)
            Array.Copy(tmp_byte, 0, buffer, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            tmp_byte = System.BitConverter.GetBytes(sta_file_name_len)
            Array.Copy(tmp_byte, 0, buffer, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            tmp_byte = System.BitConverter.GetBytes(sta_guid_len)
            Array.Copy(tmp_byte, 0, buffer, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            ' pad forces each string to its recorded length before encoding. add_document computes
            ' these lengths from the same strings, so normally nothing changes and the byte count
            ' matches get_unit_size.
            tmp_byte = System.Text.Encoding.UTF8.GetBytes(cls_bl_db.pad(sta_name, sta_name_len))
            Array.Copy(tmp_byte, 0, buffer, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            tmp_byte = System.Text.Encoding.UTF8.GetBytes(cls_bl_db.pad(sta_category, sta_category_len))
            Array.Copy(tmp_byte, 0, buffer, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            tmp_byte = System.Text.Encoding.UTF8.GetBytes(cls_bl_db.pad(sta_type, sta_type_len))
            Array.Copy(tmp_byte, 0, buffer, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            tmp_byte = System.Text.Encoding.UTF8.GetBytes(cls_bl_db.pad(sta_file_name, sta_file_name_len))
            Array.Copy(tmp_byte, 0, buffer, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            tmp_byte = System.Text.Encoding.UTF8.GetBytes(cls_bl_db.pad(sta_guid, sta_guid_len))
            Array.Copy(tmp_byte, 0, buffer, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length


            cnv_struct_to_byte = cur_pos
        End Function

        ''' <summary>
        ''' Fixed part is 4+4+8+8 plus five 4-byte lengths, which is 44 bytes, plus the string
        ''' bytes. Example: name 5, category 4, type 4, empty file name and a 32-char guid give 44 +
        ''' 45 = 89.
        ''' </summary>
        Public Function get_unit_size() As Integer
            get_unit_size = 4 + 4 + 8 + 8 + _
                            4 + 4 + 4 + 4 + 4 + _
                            sta_name_len + sta_category_len + sta_type_len + sta_file_name_len + sta_guid_len
        End Function

        ''' <summary>
        ''' Rounds up to the encrypted size, adding 1 to 8 bytes. For example, 89 gives 89 - 1 + 8 =
        ''' 96, and 88 gives 88 - 0 + 8 = 96. This matches the output length of triple_des_encrypt.
        ''' </summary>
        Public Function get_unit_crypt_size() As Integer
            Dim tmp_unit_size As Integer
            tmp_unit_size = get_unit_size()
            get_unit_crypt_size = tmp_unit_size - tmp_unit_size Mod 8 + 8
        End Function

    End Structure

    ''' <summary>
    ''' Header kept at offset 0. It holds the file end recorded after the last add, plus the open
    ''' password stored as text inside the encrypted block.
    ''' </summary>
    Structure s_header
        Public last_doc_pos As Integer
        Public password_len As Integer
        Public password As String

        ''' <summary>
        ''' Reads two Integers and then password_len bytes of UTF-8. It returns 8 plus the password
        ''' byte count.
        ''' </summary>
        Public Function cnv_byte_to_struct(ByVal buffer() As Byte, ByVal start_pos As Integer) As Integer
            Dim cur_pos As Integer
            Dim cur_size As Integer

            cur_pos = start_pos

            last_doc_pos = BitConverter.ToInt32(buffer, cur_pos)
            cur_pos += 4

            password_len = BitConverter.ToInt32(buffer, cur_pos)
            cur_pos += 4

            cur_size = password_len
            password = System.Text.Encoding.UTF8.GetString(buffer, cur_pos, cur_size)
            cur_pos += cur_size

            cnv_byte_to_struct = cur_pos - start_pos
        End Function

        ''' <summary>
        ''' Ignores the incoming array's size and replaces the caller's reference with a fresh
        ''' 504-byte array, zero-filled after the password. A password over 496 UTF-8 bytes makes
        ''' Array.Copy throw.
        ''' </summary>
        Public Function cnv_struct_to_byte(ByRef buffer() As Byte) As Integer
            Dim cur_pos As Integer
            Dim tmp_byte() As Byte
            Dim header_bytes(m_header_size - 1) As Byte
            cur_pos = 0

            tmp_byte = System.BitConverter.GetBytes(last_doc_pos)
            Array.Copy(tmp_byte, 0, header_bytes, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            tmp_byte = System.BitConverter.GetBytes(password_len)
            Array.Copy(tmp_byte, 0, header_bytes, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            tmp_byte = System.Text.Encoding.UTF8.GetBytes(cls_bl_db.pad(password, password_len))
            Array.Copy(tmp_byte, 0, header_bytes, cur_pos, tmp_byte.Length)
            cur_pos += tmp_byte.Length

            buffer = header_bytes

            cnv_struct_to_byte = buffer.Length
        End Function

    End Structure

    Public ReadOnly Property is_db_open() As Boolean
        Get
            is_db_open = m_is_db_open
        End Get
    End Property

    Public ReadOnly Property db_file() As String
        Get
            db_file = m_db_file
        End Get
    End Property

    ''' <summary>
    ''' Notification events only; no state here depends on handlers.
    ''' </summary>
    Public Event db_changed()
    Public Event add_document_finished()
    Public Event db_closed()
    Public Event add_document_started(ByVal cur_unit As s_unit)
    Public Event db_opened(ByVal db_name As String)
    ''' <summary>
    ''' cancel_flag is ByRef, so a handler stops the current add or extract by setting it to True.
    ''' </summary>
    Public Event add_document_progress(ByVal completed_percent As Double, ByVal document_size As Long, ByVal bytes_processed As Long, ByRef cancel_flag As Boolean)

    ''' <summary>
    ''' No file is opened here, so open_db must succeed before any other call touches m_db_sta_fs.
    ''' </summary>
    Public Sub New()
        m_is_db_open = False
    End Sub

    ''' <summary>
    ''' With is_new, CreateNew throws if the file exists, and a header is written whose last_doc_pos
    ''' points at the first unit slot. Otherwise the existing header is decrypted and its password
    ''' compared exactly, with no trimming. The open flag, file name and db_opened event are set
    ''' only after everything succeeds.
    ''' </summary>
    Public Sub open_db(ByVal file_name As String, ByVal password As String, ByVal is_new As Boolean)
        Dim tmp_file As String
        Dim header_buf As s_header
        ' Cleared first so db_file reads empty if the open throws.
        m_db_file = ""
        tmp_file = Trim(file_name)
        If is_new = True Then
            m_db_sta_fs = New FileStream(tmp_file, FileMode.CreateNew)

            header_buf.password = password
            header_buf.password_len = Encoding.UTF8.GetByteCount(header_buf.password)
            ' 512 is the encrypted header length, so the first document unit will be written
            ' there.
            header_buf.last_doc_pos = 512

            write_header(header_buf)

        Else
            m_db_sta_fs = New FileStream(tmp_file, FileMode.Open)
            ' A file that is not in this format usually fails decryption here. The stream is
            ' closed before rethrowing so the file is not left locked.
            Try
                read_header(header_buf)
            Catch ex As System.Exception
                m_db_sta_fs.Close()
                Throw
            End Try
            If header_buf.password <> password Then
                ' close_db raises db_closed here even though db_opened was never raised.
                close_db()
                Throw New System.Exception("Invalid Password")
            End If
        End If

        m_is_db_open = True
        m_db_file = tmp_file
        RaiseEvent db_opened(m_db_file)
    End Sub

    Public Sub verify_db()
    End Sub

    ''' <summary>
    ''' Requires a prior open_db. Otherwise m_db_sta_fs is Nothing and Close throws.
    ''' </summary>
    Public Sub close_db()
        m_db_sta_fs.Close()
        m_is_db_open = False
        RaiseEvent db_closed()
    End Sub

    ''' <summary>
    ''' Encrypts 504 header bytes into 512 at offset 0. The size never changes, so rewriting the
    ''' header cannot overlap the first unit.
    ''' </summary>
    Public Sub write_header(ByVal cur_header As s_header)
        Dim tmp_byte(m_header_size - 1) As Byte
        cur_header.cnv_struct_to_byte(tmp_byte)
        m_db_sta_fs.Seek(0, SeekOrigin.Begin)
        Call write_buf(m_db_sta_fs, tmp_byte)
    End Sub

    ''' <summary>
    ''' Appends the source file to the end of the store in 4088-byte chunks, each encrypted
    ''' separately. Example: 10000 bytes gives chunks 4088, 4088 and 1824, stored as 4096 + 4096 +
    ''' 1832 = 12024 bytes. file_size receives the source length and disk_size the stored length. It
    ''' returns -1 when a handler cancels and 0 otherwise.
    ''' </summary>
    Public Function write_file_to_db(ByVal file_path As String, ByVal start_offset As Long, ByRef file_size As Integer, ByRef disk_size As Integer) As Integer
        Dim filFile As FileStream
        Dim binRead As BinaryReader
        Dim tmpByte() As Byte
        Dim complete_size As Long
        Dim complete_flag As Boolean
        Dim cancel_flag As Boolean
        Dim complete_percent As Double
        Dim read_count As Integer
        Dim write_size As Integer

        filFile = New FileStream(file_path, FileMode.Open)
        binRead = New BinaryReader(filFile)

        ' Writing starts at the current end of file, right after the unit add_document just wrote.
        m_db_sta_fs.Seek(m_db_sta_fs.Length, SeekOrigin.Begin)
        file_size = 0
        disk_size = 0

        complete_size = 0
        complete_flag = False
        read_count = 0 'control when to poll event queue
        While complete_flag = False
            Try
                tmpByte = binRead.ReadBytes(m_buf_size)
                complete_size += tmpByte.Length
                ' A short read ends the loop. A file whose length is an exact multiple of 4088
                ' gets a final empty chunk, which still encrypts to 8 bytes. For 8176 bytes,
                ' disk_size is 4096 + 4096 + 8 = 8200, which is what extract_document's loop
                ' expects to skip.
                complete_flag = (tmpByte.Length < m_buf_size)
                write_size = write_buf(m_db_sta_fs, tmpByte)
                disk_size += write_size

                ' A zero-length source would divide by zero, so it is reported as 100 percent.
                If filFile.Length > 0 Then
                    complete_percent = complete_size / filFile.Length * 100
                Else
                    complete_percent = 100
                End If

                ' The counter resets after reaching 11, so pending window messages are pumped once
                ' every 11 chunks to keep the UI responsive.
                read_count += 1
                If read_count > 10 Then
                    read_count = 0
                    System.Windows.Forms.Application.DoEvents()
                End If

                ' Reset before every event, so a handler must set it during the same event it
                ' wants to cancel.
                cancel_flag = False
                RaiseEvent add_document_progress(complete_percent, filFile.Length, complete_size, cancel_flag)

                ' Chunks already written stay in the file. add_document truncates them when it
                ' sees -1.
                If cancel_flag = True Then
                    Exit While
                End If

            Catch ex As System.Exception
                ' Releases the source file before rethrowing. add_document's handler removes the
                ' partial unit from the store.
                filFile.Close()
                Throw
            End Try
        End While

        ' The Long length goes into a ByRef Integer, so a source over Integer.MaxValue bytes
        ' throws OverflowException here.
        file_size = filFile.Length
        filFile.Close()

        If cancel_flag = True Then
            write_file_to_db = -1
        Else
            write_file_to_db = 0
        End If
    End Function

    ''' <summary>
    ''' Encrypts the whole text as one buffer at the end of the store. text_size is the UTF-8 byte
    ''' count, not the character count. Example: 20 bytes of text gives disk_size 24. Empty text
    ''' writes nothing and leaves both sizes at 0.
    ''' </summary>
    Public Sub write_text_to_db(ByVal in_text As String, ByVal start_offset As Long, ByRef text_size As Integer, ByRef disk_size As Integer)
        m_db_sta_fs.Seek(m_db_sta_fs.Length, SeekOrigin.Begin)

        disk_size = 0
        Dim unicode_byte() As Byte = Encoding.UTF8.GetBytes(in_text)

        text_size = unicode_byte.Length
        If unicode_byte.Length > 0 Then
            disk_size = write_buf(m_db_sta_fs, unicode_byte)
        End If
    End Sub

    ''' <summary>
    ''' Returns the decoded data of the unit with this id, or Nothing when no unit matches. It
    ''' expects the data to be one encrypted buffer, as write_text_to_db stores it.
    ''' </summary>
    Public Function get_document(ByVal doc_id As String) As String
        Dim cur_unit As s_unit
        Dim unit_pos As Long

        unit_pos = find_unit(doc_id, cur_unit)
        ' find_unit returns 0 for no match, and every real unit starts at 512 or later.
        If unit_pos > m_header_size Then
            Dim data_buf(cur_unit.sta_data_size) As Byte
            ' find_unit's read leaves the stream at the start of this unit's data. read_buf then
            ' replaces data_buf with the decrypted array, so its extra slot never reaches
            ' GetString.
            Call read_buf(m_db_sta_fs, data_buf, cur_unit.sta_data_size)
            get_document = System.Text.Encoding.UTF8.GetString(data_buf)
        End If
    End Function

    ''' <summary>
    ''' Writes a document's plain bytes to out_file_name. Text is read as one buffer. Other types
    ''' are read in 4088-byte requests mirroring write_file_to_db, with progress events and cancel
    ''' support. On cancel or error, the partial output file is deleted.
    ''' </summary>
    Public Sub extract_document(ByVal doc_id As String, ByVal out_file_name As String)
        Dim filFile As FileStream
        Dim binWrite As BinaryWriter
        Dim write_size As Long
        Dim cur_unit As s_unit
        Dim num_data As Long
        Dim cancel_flag As Boolean
        Dim complete_percent As Double
        Dim num_read As Integer
        Dim unit_pos As Long
        Dim tmp_read_count As Integer
        Dim read_count As Integer

        ' Created or truncated before the lookup, so an unknown id leaves an empty output file.
        filFile = New FileStream(out_file_name, FileMode.Create)
        binWrite = New BinaryWriter(filFile)

        unit_pos = find_unit(doc_id, cur_unit)
        If unit_pos > m_header_size Then
            If cur_unit.sta_type = "Text" Then
                Dim data_buf(cur_unit.sta_data_size) As Byte
                Call read_buf(m_db_sta_fs, data_buf, cur_unit.sta_data_size)
                binWrite.Write(data_buf)
            Else
                RaiseEvent add_document_started(cur_unit)

                num_data = cur_unit.sta_data_size
                num_read = 0
                read_count = 0
                ' Each request is at most 4088 bytes. read_buf reads its encrypted size (4088
                ' becomes 4096, 1824 becomes 1832) and returns the decrypted length, which is
                ' subtracted from num_data.
                While num_data > 0
                    Try
                        write_size = num_data
                        If num_data > m_buf_size Then
                            write_size = m_buf_size
                        End If

                        Dim data_buf(write_size - 1) As Byte
                        tmp_read_count = read_buf(m_db_sta_fs, data_buf, write_size)

                        num_data = num_data - tmp_read_count
                        num_read = num_read + tmp_read_count
                        Call binWrite.Write(data_buf, 0, tmp_read_count)
                        read_count += 1
                        If read_count > 10 Then
                            read_count = 0
                            System.Windows.Forms.Application.DoEvents()
                        End If
                        ' sta_data_size is positive inside this loop, so the division is defined.
                        complete_percent = num_read / cur_unit.sta_data_size * 100
                        cancel_flag = False
                        RaiseEvent add_document_progress(complete_percent, cur_unit.sta_data_size, num_read, cancel_flag)

                        If cancel_flag = True Then
                            Exit While
                        End If
                    Catch ex As System.Exception
                        ' On any error, the output is closed and removed, and
                        ' add_document_finished is raised so listeners reset before the exception
                        ' propagates.
                        filFile.Close()
                        System.IO.File.Delete(out_file_name)
                        RaiseEvent add_document_finished()
                        Throw
                    End Try
                End While

                ' A cancelled extract leaves no partial output file behind.
                If cancel_flag = True Then
                    filFile.Close()
                    System.IO.File.Delete(out_file_name)
                End If

                RaiseEvent add_document_finished()
            End If
        End If

        binWrite.Close()
        filFile.Close()

    End Sub

    ''' <summary>
    ''' Walks every unit from offset 512 and returns copies of the records whose data size is
    ''' positive. Deleted units (negative size) and empty ones are left out.
    ''' </summary>
    Public Function get_sta_list() As ArrayList
        Dim sta_list As ArrayList
        Dim cur_unit As s_unit
        Dim sta_pos As Long
        Dim data_beg As Long


        sta_list = New ArrayList

        m_db_sta_fs.Seek(512, SeekOrigin.Begin)
        ' read_unit returns -1 once fewer than 4 bytes remain, which ends the walk.
        While read_unit(cur_unit, sta_pos, data_beg) = 0
            If cur_unit.sta_data_size > 0 Then
                sta_list.Add(cur_unit)
            End If
            ' read_unit leaves the stream at the data start. Math.Abs lets the walk skip deleted
            ' units, whose disk size was negated.
            m_db_sta_fs.Seek(Math.Abs(cur_unit.sta_data_disk_size), SeekOrigin.Current)
        End While

        get_sta_list = sta_list
    End Function

    ''' <summary>
    ''' Soft delete: both data sizes are negated and the record is rewritten in place. The data
    ''' bytes stay in the file. db_changed is raised even when the id is not found.
    ''' </summary>
    Public Sub delete_document(ByVal doc_id As String)
        Dim cur_unit As s_unit
        Dim unit_pos As Long

        unit_pos = find_unit(doc_id, cur_unit)
        If unit_pos > m_header_size Then
            cur_unit.sta_data_size = -cur_unit.sta_data_size
            cur_unit.sta_data_disk_size = -cur_unit.sta_data_disk_size
            ' The string lengths are unchanged, so the rewritten record encrypts to the same
            ' length and overwrites exactly the old one.
            Call write_unit(unit_pos, cur_unit)
        End If
        RaiseEvent db_changed()
    End Sub

    ''' <summary>
    ''' Stores the edited text as a new document with a new id, then soft-deletes the old one.
    ''' Adding first means a failed add leaves the original intact. The file path passed is empty,
    ''' so only type "Text" gets past add_document's checks.
    ''' </summary>
    Public Sub save_changed_document(ByVal doc_id As String, ByVal doc_text As String)
        Dim cur_unit As s_unit
        find_unit(doc_id, cur_unit)
        add_document(cur_unit.sta_name, cur_unit.sta_category, cur_unit.sta_type, doc_text, "")
        delete_document(doc_id)

    End Sub

    ''' <summary>
    ''' Builds a record with zero data sizes, validates it, and appends it at the end of the file.
    ''' It then appends the data, rewrites the record with the real sizes, and stores the new file
    ''' end in the header. On cancel or error, the file is cut back to where the record began.
    ''' </summary>
    Public Function add_document(ByVal doc_name As String, ByVal doc_category As String, ByVal doc_type As String, ByVal doc_text As String, ByVal doc_path As String) As String
        Dim header As s_header
        Dim cur_unit As s_unit
        Dim num_data As Integer
        Dim num_disk_data As Integer
        Dim unit_pos As Long

        Dim doc_id As String
        ' Format "N" gives 32 hex digits with no dashes. This is ASCII, so Len equals the UTF-8
        ' byte count used for sta_guid_len.
        doc_id = System.Guid.NewGuid.ToString("N")

        ' Re-read so the rewrite at the end keeps the current password.
        read_header(header)
        cur_unit.sta_name_len = Encoding.UTF8.GetByteCount(doc_name)
        cur_unit.sta_category_len = Encoding.UTF8.GetByteCount(doc_category)
        cur_unit.sta_type_len = Encoding.UTF8.GetByteCount(doc_type)
        cur_unit.sta_file_name_len = Encoding.UTF8.GetByteCount(doc_path)
        cur_unit.sta_name = doc_name
        cur_unit.sta_category = doc_category
        cur_unit.sta_type = doc_type
        cur_unit.sta_file_name = doc_path
        cur_unit.sta_guid_len = Len(doc_id)
        cur_unit.sta_guid = doc_id
        cur_unit.sta_unit_size = cur_unit.get_unit_size()
        ' Placeholder sizes. They are fixed-width fields, so the final write_unit with real values
        ' has the same length and lands on the same bytes.
        cur_unit.sta_unit_disk_size = 0
        cur_unit.sta_data_size = 0
        cur_unit.sta_data_disk_size = 0

        ' All checks run before anything is written, so a rejected document leaves the file
        ' untouched.
        If cur_unit.sta_name_len = 0 Then
            Throw New System.Exception("Document name can not be blank")
        End If

        ' The comparison with "Text" is exact and case-sensitive. Any other type is treated as a
        ' file read from doc_path.
        If cur_unit.sta_type = "Text" Then
            If doc_text.Length = 0 Then
                Throw New System.Exception("Text can not be blank")
            End If
        Else
            If cur_unit.sta_file_name_len = 0 Then
                Throw New System.Exception("File can not be blank")
            End If
        End If

        ' The end of file is both where the record goes and the truncation point if the add fails.
        unit_pos = m_db_sta_fs.Length
        ' Receives write_unit's return value, which is the encrypted length of the record body
        ' only, without the separately encrypted 8-byte size prefix.
        cur_unit.sta_unit_disk_size = write_unit(unit_pos, cur_unit)

        RaiseEvent add_document_started(cur_unit)

        Try
            If cur_unit.sta_type = "Text" Then
                Call write_text_to_db(doc_text, m_db_sta_fs.Length, num_data, num_disk_data)
            Else
                ' A negative result means a handler cancelled. Truncating to unit_pos removes the
                ' record and every chunk written so far.
                If write_file_to_db(doc_path, m_db_sta_fs.Length, num_data, num_disk_data) < 0 Then
                    m_db_sta_fs.SetLength(unit_pos)
                    RaiseEvent add_document_finished()
                    Exit Function
                End If
            End If
        Catch ex As System.Exception
            ' Same rollback for any exception from either writer.
            m_db_sta_fs.SetLength(unit_pos)
            RaiseEvent add_document_finished()
            Throw
        End Try
        RaiseEvent add_document_finished()
        cur_unit.sta_data_size = num_data
        cur_unit.sta_data_disk_size = num_disk_data

        ' Overwrites the placeholder record with the real sizes. Readers use sta_data_disk_size to
        ' jump to the next unit.
        Call write_unit(unit_pos, cur_unit)

        ' The length is read after the data has been appended, so it points past this document.
        header.last_doc_pos = m_db_sta_fs.Length
        write_header(header)
        RaiseEvent db_changed()
    End Function

    ''' <summary>
    ''' Serializes the record and writes it at file_pos in two separately encrypted parts. The first
    ''' part is the 4-byte unit size, always 8 bytes on disk. The second is the remaining
    ''' sta_unit_size - 4 bytes. This lets read_unit decrypt 8 bytes first to learn the size.
    ''' Example: an 89-byte record becomes 8 + 88 = 96 bytes. sta_unit_size must equal
    ''' get_unit_size.
    ''' </summary>
    Public Function write_unit(ByVal file_pos As Long, ByVal cur_unit As s_unit) As Integer
        Dim size_buf(cur_unit.sta_unit_size - 1) As Byte
        Dim int_buf(3) As Byte
        Dim sta_buf(cur_unit.sta_unit_size - 5) As Byte
        Dim num_write As Integer
        cur_unit.cnv_struct_to_byte(size_buf)
        Array.Copy(size_buf, int_buf, 4)
        Array.Copy(size_buf, 4, sta_buf, 0, cur_unit.sta_unit_size - 4)
        m_db_sta_fs.Seek(file_pos, SeekOrigin.Begin)
        num_write = write_buf(m_db_sta_fs, int_buf)
        num_write = write_buf(m_db_sta_fs, sta_buf)
        write_unit = num_write
    End Function

    ''' <summary>
    ''' Encrypts the whole buffer with the fixed key, writes it at the stream's current position,
    ''' and returns the encrypted length, n - n mod 8 + 8. The length of every later read depends on
    ''' this formula.
    ''' </summary>
    Public Function write_buf(ByVal in_fs As FileStream, ByRef buf() As Byte) As Integer
        Dim write_size As Integer
        Dim tmp_buf() As Byte = triple_des_encrypt(buf, "ENCRYPTION_KEY_PLACEHOLDER")
        write_size = tmp_buf.Length

        in_fs.Write(tmp_buf, 0, write_size)
        write_buf = write_size
    End Function

    ''' <summary>
    ''' Reverses one write_buf. It derives the encrypted length from the plain length (4 gives 8,
    ''' 4088 gives 4096), reads that many bytes, and replaces buf with the decrypted array. It
    ''' returns the decrypted length. bytes_to_read must equal the length originally written, or
    ''' decryption fails.
    ''' </summary>
    Public Function read_buf(ByVal in_fs As FileStream, ByRef buf() As Byte, ByVal bytes_to_read As Integer) As Integer
        Dim read_size As Integer
        read_size = bytes_to_read - bytes_to_read Mod 8 + 8

        Dim tmp_buf(read_size - 1) As Byte
        read_size = in_fs.Read(tmp_buf, 0, read_size)
        buf = triple_des_decrypt(tmp_buf, "ENCRYPTION_KEY_PLACEHOLDER")
        read_buf = buf.Length
    End Function

    ''' <summary>
    ''' Compares the UTF-8 byte count against length. A longer string is cut to length characters
    ''' with Left, an equal one is returned as is, and a shorter one gets trailing spaces. Example:
    ''' pad("abc", 5) gives "abc  ".
    ''' </summary>
    Public Shared Function pad(ByVal in_str As String, ByVal length As Integer) As String
        Dim in_len As Integer = Encoding.UTF8.GetByteCount(in_str)
        If in_len > length Then
            pad = Left(in_str, length)
        ElseIf in_len = length Then
            pad = in_str
        ElseIf in_len < length Then
            pad = in_str & Space(length - in_len)
        End If
    End Function

    ''' <summary>
    ''' Writes the string with the system default encoding at the current position, without
    ''' encryption.
    ''' </summary>
    Private Sub write_to_file(ByVal in_fs As FileStream, ByVal in_str As String)
        Dim bytes() As Byte
        bytes = System.Text.Encoding.Default.GetBytes(in_str)
        in_fs.Write(bytes, 0, bytes.Length)
    End Sub

    ''' <summary>
    ''' Reads length raw bytes from the current position into a length + 1 array, so the decoded
    ''' string carries one extra trailing zero character.
    ''' </summary>
    Private Function read_from_file(ByVal length As Integer) As String
        Dim byte_arr(length) As Byte
        Dim out_str As String

        m_db_sta_fs.Read(byte_arr, 0, length)
        out_str = System.Text.Encoding.Default.GetString(byte_arr)

        read_from_file = out_str
    End Function

    ''' <summary>
    ''' Decrypts the 512 bytes at offset 0 back into the 504-byte header and parses it. Any later
    ''' read continues from offset 512.
    ''' </summary>
    Private Sub read_header(ByRef header_buf As s_header)
        Dim tmp_byte(m_header_size - 1) As Byte
        m_db_sta_fs.Seek(0, SeekOrigin.Begin)
        Call read_buf(m_db_sta_fs, tmp_byte, m_header_size)
        header_buf.cnv_byte_to_struct(tmp_byte, 0)
    End Sub

    ''' <summary>
    ''' Linear walk from offset 512. Each step jumps from a record's data start by the absolute data
    ''' disk size. Matching is by id alone, deleted units included. It returns the record's offset
    ''' and leaves the stream at its data start, or returns 0 with out_unit unchanged.
    ''' </summary>
    Public Function find_unit(ByVal doc_id As String, ByRef out_unit As s_unit) As Long
        Dim unit_begin As Long
        Dim data_begin As Long
        Dim read_begin As Long
        Dim cur_unit As s_unit

        unit_begin = 512
        While unit_begin < m_db_sta_fs.Length
            m_db_sta_fs.Seek(unit_begin, SeekOrigin.Begin)
            ' The loop condition already guarantees the position is inside the file, so the return
            ' code is not checked.
            Call read_unit(cur_unit, read_begin, data_begin)
            If cur_unit.sta_guid = doc_id Then
                out_unit = cur_unit
                find_unit = unit_begin
                Exit Function
            Else
                unit_begin = data_begin + Math.Abs(cur_unit.sta_data_disk_size)
            End If
        End While
        find_unit = 0
    End Function

    ''' <summary>
    ''' Reads one record at the current position. It decrypts 8 bytes to get the size, then decrypts
    ''' size - 4 more, and reassembles the full record. Example: size 89 reads 8 + 88 bytes, so
    ''' begin_data = begin_unit + 96. It returns -1 when fewer than 4 bytes remain, leaving both
    ''' outputs 0.
    ''' </summary>
    Public Function read_unit(ByRef cur_unit As s_unit, ByRef begin_unit As Long, ByRef begin_data As Long) As Integer
        ' The declared length does not matter, because read_buf replaces the array with the 4
        ' decrypted bytes.
        Dim int_buf(4) As Byte
        Dim tmp_pos As Long
        Dim size As Integer
        begin_unit = 0
        begin_data = 0

        ' Position < Length - 3 means at least 4 bytes remain.
        If m_db_sta_fs.Position < m_db_sta_fs.Length - 3 Then
            tmp_pos = m_db_sta_fs.Position
            Call read_buf(m_db_sta_fs, int_buf, 4)
            size = BitConverter.ToInt32(int_buf, 0)

            Dim tmp_buf(size - 5) As Byte
            Dim tmp_unit_buf(size - 1) As Byte

            Call read_buf(m_db_sta_fs, tmp_buf, size - 4)
            Array.Copy(int_buf, tmp_unit_buf, 4)
            Array.Copy(tmp_buf, 0, tmp_unit_buf, 4, size - 4)

            cur_unit.cnv_byte_to_struct(tmp_unit_buf, 0)

            begin_unit = tmp_pos
            begin_data = m_db_sta_fs.Position
            read_unit = 0
        Else
            read_unit = -1
        End If

    End Function


    ''' <summary>
    ''' Checks the current password with both sides trimmed, unlike open_db's exact comparison. Only
    ''' the header's password changes. Data is encrypted with write_buf's constant key, so nothing
    ''' else is rewritten.
    ''' </summary>
    Public Sub change_password(ByVal current_password As String, ByVal new_password As String)
        Dim header As s_header
        read_header(header)

        If Trim(current_password) <> Trim(header.password) Then
            Throw New System.Exception("Current password is invalid.")
        End If

        header.password = new_password
        header.password_len = Encoding.UTF8.GetByteCount(new_password)

        write_header(header)
    End Sub

    ''' <summary>
    ''' Pads to the next multiple of 8 with the letter z (byte 122), always adding 1 to 8 bytes.
    ''' Example: 5 bytes get 3 z's, and 8 bytes grow to 16. The z fill is copied first and the
    ''' payload over it.
    ''' </summary>
    Public Function pad_block(ByVal plain_bytes() As Byte, ByVal key As String) As Byte()
        Dim encrypt_size As Integer
        Dim encrypted_bytes() As Byte

        encrypt_size = plain_bytes.Length - plain_bytes.Length Mod 8 + 8

        ReDim encrypted_bytes(encrypt_size - 1)

        Array.Copy(New System.Text.ASCIIEncoding().GetBytes(StrDup(encrypt_size, "z")), encrypted_bytes, encrypt_size)
        Array.Copy(plain_bytes, encrypted_bytes, plain_bytes.Length)

        pad_block = encrypted_bytes
    End Function

    ''' <summary>
    ''' Keeps everything up to the last byte that is not 122, checking at most the final 9 bytes.
    ''' Example: "abczzzzz" stops at index 2 and returns "abc".
    ''' </summary>
    Public Function unpad_block(ByVal encrypted_bytes() As Byte, ByVal key As String) As Byte()
        Dim i As Integer
        Dim tmp_byte() As Byte
        Dim buf_len As Integer
        Dim num_char As Integer
        Dim start_search_pos As Integer
        buf_len = encrypted_bytes.Length

        num_char = buf_len - 8 'move back possible padding
        start_search_pos = buf_len - 1

        For i = start_search_pos To num_char - 1 Step -1 'move back possible padding
            If encrypted_bytes(i) <> 122 Then
                Exit For
            End If
        Next

        ReDim tmp_byte(i)
        Array.Copy(encrypted_bytes, tmp_byte, i + 1)
        unpad_block = tmp_byte
    End Function

    ''' <summary>
    ''' Derives a 128-bit 3DES key from the key string with MD5 via CryptDeriveKey, using an empty
    ''' salt and a zero IV. The same input therefore always yields the same ciphertext. Output is n
    ''' - n mod 8 + 8 bytes because of the provider's default block padding.
    ''' </summary>
    Public Function triple_des_encrypt(ByVal plain_bytes() As Byte, ByVal key As String) As Byte()
        Dim provType As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider()

        Dim pwTempKey As PasswordDeriveBytes

        Dim cryptostream_out As CryptoStream
        Dim output_bytes() As Byte
        pwTempKey = New PasswordDeriveBytes(key, New Byte() {})
        Dim mstream As New MemoryStream(plain_bytes.Length)

        ' Encrypt and decrypt must use the same IV. Both set it to zeros.
        provType.IV = New Byte(7) {}
        provType.Key = pwTempKey.CryptDeriveKey("RC2", "MD5", 128, New Byte(7) {})

        cryptostream_out = New CryptoStream(mstream, provType.CreateEncryptor, CryptoStreamMode.Write)
        cryptostream_out.Write(plain_bytes, 0, plain_bytes.Length)
        ' Writes the last partial block plus padding. Without this call the final bytes would
        ' never reach mstream.
        cryptostream_out.FlushFinalBlock()

        ReDim output_bytes(mstream.Length - 1)
        mstream.Position = 0
        mstream.Read(output_bytes, 0, mstream.Length)
        cryptostream_out.Close()

        triple_des_encrypt = output_bytes
    End Function

    ''' <summary>
    ''' Mirror of triple_des_encrypt with the same key derivation and IV. FlushFinalBlock strips the
    ''' padding. It throws CryptographicException when the input length is not a multiple of 8 or
    ''' the padding does not check out, for example after reading the wrong span of the file.
    ''' </summary>
    Public Function triple_des_decrypt(ByVal encrypted_bytes() As Byte, ByVal key As String) As Byte()
        Dim provType As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider()
        Dim pwTempKey As PasswordDeriveBytes
        Dim cryptostream_in As CryptoStream
        Dim output_bytes() As Byte
        Dim mstream As MemoryStream

        pwTempKey = New PasswordDeriveBytes(key, New Byte() {})
        mstream = New MemoryStream(encrypted_bytes.Length)

        provType.IV = New Byte(7) {}
        provType.Key = pwTempKey.CryptDeriveKey("RC2", "MD5", 128, New Byte(7) {})

        cryptostream_in = New CryptoStream(mstream, provType.CreateDecryptor, CryptoStreamMode.Write)
        cryptostream_in.Write(encrypted_bytes, 0, encrypted_bytes.Length)
        cryptostream_in.FlushFinalBlock()

        ReDim output_bytes(mstream.Length - 1)
        mstream.Position = 0
        mstream.Read(output_bytes, 0, mstream.Length)
        cryptostream_in.Close()

        triple_des_decrypt = output_bytes
    End Function

    ''' <summary>
    ''' Loads a SpreadsheetML file, the format export_db writes. The first row must name six columns
    ''' in a fixed order. Each later row becomes one add_document call. The Size column is ignored.
    ''' A failing row stops the import, and rows already added stay in the store.
    ''' </summary>
    Public Sub import_db(ByVal import_file As String)
        Dim doc As XmlDocument = New XmlDocument()
        ' With no resolver, external DTDs and entities in the file are not fetched.
        doc.XmlResolver = Nothing
        doc.Load(import_file)

        Dim nsmgr As XmlNamespaceManager = New XmlNamespaceManager(doc.NameTable)
        nsmgr.AddNamespace("ss", "urn:schemas-microsoft-com:office:spreadsheet")

        ' //ss:Row matches rows anywhere in the document, across all worksheets.
        Dim nodes As XmlNodeList = doc.SelectNodes("//ss:Row", nsmgr)
        If nodes.Count = 0 Then
            Throw New System.Exception("Incompatible file format - No data rows found")
        End If

        Dim h_node As XmlNode = nodes(0)

        Dim h_cells As XmlNodeList = h_node.SelectNodes("ss:Cell", nsmgr)

        ' A missing header cell or Data element throws a NullReferenceException or an index error
        ' here, rather than the format message.
        If h_cells(0).SelectSingleNode("ss:Data", nsmgr).InnerText <> "Name" Then
            Throw New System.Exception("Incompatible file format - First column should be 'Name'")
        End If
        If h_cells(1).SelectSingleNode("ss:Data", nsmgr).InnerText <> "Category" Then
            Throw New System.Exception("Incompatible file format - First column should be 'Category'")
        End If
        If h_cells(2).SelectSingleNode("ss:Data", nsmgr).InnerText <> "Size" Then
            Throw New System.Exception("Incompatible file format - First column should be 'Size'")
        End If
        If h_cells(3).SelectSingleNode("ss:Data", nsmgr).InnerText <> "Type" Then
            Throw New System.Exception("Incompatible file format - First column should be 'Type'")
        End If
        If h_cells(4).SelectSingleNode("ss:Data", nsmgr).InnerText <> "File Name" Then
            Throw New System.Exception("Incompatible file format - First column should be 'File Name'")
        End If
        If h_cells(5).SelectSingleNode("ss:Data", nsmgr).InnerText <> "Text" Then
            Throw New System.Exception("Incompatible file format - First column should be 'Text'")
        End If

        Dim i As Integer
        For i = 1 To nodes.Count - 1
            Dim cell_xml_nodes As XmlNodeList = nodes(i).SelectNodes("ss:Cell", nsmgr)
            ' Columns map by fixed index: 0 is name, 1 category, 3 type, 5 text, and 4 file name.
            ' The file name goes last, as doc_path.
            add_document(cell_xml_nodes(0).SelectSingleNode("ss:Data", nsmgr).InnerText, cell_xml_nodes(1).SelectSingleNode("ss:Data", nsmgr).InnerText, cell_xml_nodes(3).SelectSingleNode("ss:Data", nsmgr).InnerText, cell_xml_nodes(5).SelectSingleNode("ss:Data", nsmgr).InnerText, cell_xml_nodes(4).SelectSingleNode("ss:Data", nsmgr).InnerText)
        Next

    End Sub

    ''' <summary>
    ''' Writes SpreadsheetML by hand. The header row lists the non-hidden column names plus "Text".
    ''' Each data row writes the non-hidden values, escaped with fix_xml_str. For rows of type
    ''' "Text", the stored text is looked up by the "ID" column, so the view needs "Type" and "ID"
    ''' columns even if they are hidden.
    ''' </summary>
    Public Sub export_db(ByVal export_file As String, ByVal curr_dv As DataView)
        Dim sr As StreamWriter
        Dim col_cnt As Integer
        Dim i As Integer
        Dim cur_rowview As DataRowView

        sr = File.CreateText(export_file)

        col_cnt = curr_dv.Table.Columns.Count

        sr.WriteLine("<?xml version=""1.0""?>")
        sr.WriteLine("<Workbook xmlns=""urn:schemas-microsoft-com:office:spreadsheet"" xmlns:ss=""urn:schemas-microsoft-com:office:spreadsheet"" xmlns:x=""urn:schemas-microsoft-com:office:excel"">")
        sr.WriteLine("<Styles>")
        sr.WriteLine("<Style ss:ID=""Default"" ss:Name=""Normal"">")
        sr.WriteLine("<Alignment ss:Vertical=""Top""/>")
        sr.WriteLine("</Style>")
        sr.WriteLine("<Style ss:ID=""wrap"">")
        sr.WriteLine("  <Alignment ss:Vertical=""Bottom"" ss:WrapText=""1""/>")
        sr.WriteLine(" </Style>")
        sr.WriteLine("</Styles>")

        ' The worksheet is named after the store's file path, escaped for XML.
        sr.WriteLine("<Worksheet ss:Name=""" & cls_stcommon.fix_xml_str(m_db_file) & """>")
        sr.WriteLine("<Table>")
        sr.WriteLine("<Row>")

        Dim dc As DataColumn
        For Each dc In curr_dv.Table.Columns
            If dc.ColumnMapping <> MappingType.Hidden Then
                sr.Write("<Cell><Data ss:Type='String'>")
                sr.Write(dc.ColumnName)
                sr.WriteLine("</Data></Cell>")
            End If
        Next

        sr.Write("<Cell><Data ss:Type='String'>")
        sr.Write("Text")
        sr.WriteLine("</Data></Cell>")

        sr.WriteLine("</Row>")

        Dim txt_field As String

        For Each cur_rowview In curr_dv
            sr.WriteLine("<Row>")
            For i = 0 To col_cnt - 1
                If Not curr_dv.Table.Columns(i).ColumnMapping = MappingType.Hidden Then
                    ' String columns are tagged String. Every other data type is tagged Number.
                    If curr_dv.Table.Columns(i).DataType Is System.Type.GetType("System.String") Then
                        sr.Write("<Cell><Data ss:Type='String'>")
                    Else
                        sr.Write("<Cell><Data ss:Type='Number'>")
                    End If

                    sr.Write(cls_stcommon.fix_xml_str(cur_rowview(i)))
                    sr.WriteLine("</Data></Cell>")
                End If
            Next

            If CStr(cur_rowview("Type")) = "Text" Then
                ' get_document seeks on the store's stream itself, so calling it while looping
                ' over the view does not depend on any earlier stream position.
                txt_field = cls_stcommon.fix_xml_str(get_document(cur_rowview("ID")))
            Else
                txt_field = ""
            End If

            sr.Write("<Cell ss:StyleID='wrap'><Data ss:Type='String'>")
            sr.Write(txt_field)
            sr.WriteLine("</Data></Cell>")

            sr.WriteLine("</Row>")
        Next

        sr.WriteLine("</Table></Worksheet></Workbook>")
        sr.Close()
    End Sub

    ''' <summary>
    ''' Same layout as export_db but as an HTML table. Cell values are escaped with fix_xml_str, and
    ''' document text is wrapped in literal double quotes.
    ''' </summary>
    Public Sub export_db_html(ByVal export_file As String, ByVal curr_dv As DataView)
        Dim sr As StreamWriter
        Dim col_cnt As Integer
        Dim i As Integer
        Dim cur_rowview As DataRowView

        sr = File.CreateText(export_file)

        col_cnt = curr_dv.Table.Columns.Count

        sr.WriteLine("<HTML>")

        sr.WriteLine("<TABLE>")
        sr.Write("<TR>")
        Dim dc As DataColumn
        For Each dc In curr_dv.Table.Columns
            If dc.ColumnMapping <> MappingType.Hidden Then
                sr.Write("<TD>")
                sr.Write(dc.ColumnName)
                sr.Write("</TD>")
            End If
        Next

        sr.Write("<TD>")
        sr.Write("Text")
        sr.Write("</TD>")

        sr.Write("</TR>")

        Dim txt_field As String

        For Each cur_rowview In curr_dv
            sr.Write("<TR>")
            For i = 0 To col_cnt - 1
                If Not curr_dv.Table.Columns(i).ColumnMapping = MappingType.Hidden Then
                    sr.Write("<TD>")
                    sr.Write(cls_stcommon.fix_xml_str(cur_rowview(i)))
                    sr.Write("</TD>")
                End If
            Next

            If CStr(cur_rowview("Type")) = "Text" Then
                txt_field = """" & cls_stcommon.fix_xml_str(get_document(cur_rowview("ID"))) & """"
            Else
                txt_field = ""
            End If

            sr.Write("<TD>")
            sr.Write(txt_field)
            sr.Write("</TD>")

            sr.Write("</TR>")
        Next

        sr.WriteLine("</TABLE>")
        sr.WriteLine("</HTML>")
        sr.Close()
    End Sub

    ''' <summary>
    ''' Tab-separated export. Every visible value is followed by a tab, so the Text column comes
    ''' last on each line. Values and document text are written unescaped, with the text wrapped in
    ''' double quotes.
    ''' </summary>
    Public Sub export_db_text(ByVal export_file As String, ByVal curr_dv As DataView)
        Dim sr As StreamWriter
        Dim col_cnt As Integer
        Dim i As Integer
        Dim cur_rowview As DataRowView

        sr = File.CreateText(export_file)

        col_cnt = curr_dv.Table.Columns.Count

        Dim dc As DataColumn
        For Each dc In curr_dv.Table.Columns
            If dc.ColumnMapping <> MappingType.Hidden Then
                sr.Write(dc.ColumnName)
                sr.Write(vbTab)
            End If
        Next

        sr.Write("Text")
        sr.Write(vbCrLf)

        Dim txt_field As String

        For Each cur_rowview In curr_dv
            For i = 0 To col_cnt - 1
                If Not curr_dv.Table.Columns(i).ColumnMapping = MappingType.Hidden Then
                    sr.Write(cur_rowview(i))
                    sr.Write(vbTab)
                End If
            Next

            If CStr(cur_rowview("Type")) = "Text" Then
                txt_field = """" & get_document(cur_rowview("ID")) & """"
            Else
                txt_field = ""
            End If

            sr.Write(txt_field)
            sr.Write(vbCrLf)
        Next
        sr.Close()
    End Sub

    ''' <summary>
    ''' Recursively deletes the folder. Every exception is swallowed, so a missing folder or a
    ''' locked file ends the call silently.
    ''' </summary>
    Public Sub delete_temp_files(ByVal wip_path As String)
        Try
            System.IO.Directory.Delete(wip_path, True)
        Catch ex As Exception
        End Try
    End Sub
End Class
