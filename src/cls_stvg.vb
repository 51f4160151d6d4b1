Public Class cls_stvg

    Private Const m_reference_list = "ABCDEFGHIJKLMNOPQRSTUVWXYZ123456789"
    Private m_key As String

    Public Sub New( _
       ByVal in_key As String _
       )

        m_key = in_key
    End Sub

    Public Function stvga( _
        ByVal in_string As String _
        ) As String

        Dim temp As Char, temp2 As String, i As Integer
        Dim result As String = ""

        in_string = UCase(in_string)

        'run it through the alphabet filter
        For i = 1 To in_string.Length
            temp2 = Mid(in_string, i, 1)
            If InStr(m_reference_list, temp2) > 0 Then
                result = result & temp2
            End If
        Next

        'finally, we can transform
        For i = 0 To result.Length - 1
            'create the alphabet for this character
            'The temp alphabet creation routine is now
            'inside the char_stvga function.

            temp = char_stvga(Mid(m_key, i Mod m_key.Length + 1, 1), Mid(result, i + 1, 1))

            stvga = stvga & temp
        Next
    End Function

#Region "Helper Functions"

    'character-level stvg function. The only
    'thing that changes for this functions is
    'which character is used to create the
    'alphabet.
    Private Function char_stvga(ByVal X As Char, ByVal Y As Char) As Char
        Dim stvg_temp As String

        Dim XP As Byte = m_reference_list.IndexOf(X)
        Dim YP As Byte = m_reference_list.IndexOf(Y)
        'use X to create the temp alpabet then return
        'the character in YP

        stvg_temp = m_reference_list.Substring(XP) & m_reference_list.Remove(XP, Len(m_reference_list) - XP)

        char_stvga = Mid(stvg_temp, YP + 1, 1)

    End Function

    Private Function char_stvgz(ByVal X As Char, ByVal Result As Char) As Char
        Dim stvg_temp As String

        Dim XP As Byte = m_reference_list.IndexOf(X)
        Dim YP As Byte = m_reference_list.IndexOf(Result)

        'find X in m_reference_list and build
        'a temporary string by removing all characters
        'between position 0 and the position of X and
        'moving those characters to the end of the
        'sting.

        stvg_temp = m_reference_list.Substring(XP) & m_reference_list.Remove(XP, Len(m_reference_list) - XP)

        char_stvgz = Mid(m_reference_list, stvg_temp.IndexOf(Result) + 1, 1)
    End Function


#End Region

    Public Function stvgz( _
         ByVal in_string As String _
         ) As String

        Dim i As Integer

        For i = 0 To in_string.Length - 1

            Dim current_char As Char = char_stvgz(Mid(m_key, i Mod m_key.Length + 1, 1), Mid(in_string, i + 1, 1))
            stvgz = stvgz & current_char

        Next
    End Function

End Class
