Option Strict On

Imports System.Security.Cryptography

''' <summary>
''' Builds and checks registration keys tied to an application name of up to eight upper-case
''' characters. sta interleaves the name with random letters into 16 characters, appends four
''' checksum letters, passes the 20 characters through m_stvga.stvga and groups the result into
''' five-character blocks joined by dashes. stz reverses these steps: it strips the dashes, applies
''' m_stvga.stvgz, recomputes the checksums and throws on a mismatch before reading the name back
''' from the even positions. valid_stz wraps stz so callers get True or False instead of an
''' exception.
''' </summary>
Public Class cls_staz
    Private Const m_enc_key As String = "ENCKEYPLACEHOLDER"
    Private Const m_key_size As Integer = 4 * 5 'add '-' after every 5th char
    Private Const m_key_delimeter As String = "-"

    Private m_stvga As cls_stvg
    Private m_application_name As String

    Public Sub New(ByVal application_name As String)
        Me.m_stvga = New cls_stvg(m_enc_key)
        ' Trimmed, upper-cased and cut to eight characters so it fits the eight even positions of
        ' the 16-character body; stz and valid_stz compare against this normalised form.
        Me.m_application_name = Left(UCase(Trim(application_name)), 8)
    End Sub

    Public Function sta() As String
        Dim i, j, k As Integer
        Dim out_string As String

        j = 1 '++++++++++++++++++++++++++++++ obfuscate app name
        k = 0
        out_string = ""
        For i = 1 To 16
            ' Even positions take the next name character until the name runs out; odd positions,
            ' and even ones after a short name, get a random letter from A to Z.
            If (i Mod 2 = 0) And j <= m_application_name.Length Then
                out_string &= Mid(m_application_name, j, 1)
                j += 1
            Else
                out_string &= get_random_char()
            End If
            k += Asc(Mid(out_string, out_string.Length, 1))
        Next

        For i = 1 To 16 Step 4 '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++checksum
            k = 0
            For j = i To i + 3
                k += Asc(Mid(out_string, j, 1))
            Next
            ' Each group of four characters maps to one letter, e.g. ABCD sums to 266, 266 mod 26
            ' is 6, giving G.
            k = 65 + (k Mod 26)
            out_string &= Chr(k)
        Next

        out_string = Me.m_stvga.stvga(out_string)

        Return format_key(out_string)
    End Function

    Public Function stz(ByVal enc_string As String) As String
        Dim i, j, k As Integer
        Dim checksum As Integer
        Dim out_string As String
        k = 16
        out_string = ""

        enc_string = unformat_key(enc_string)
        enc_string = Me.m_stvga.stvgz(enc_string)

        For i = 1 To 16 Step 4
            checksum = 0
            For j = i To i + 3
                checksum += Asc(Mid(enc_string, j, 1))
            Next
            checksum = 65 + (checksum Mod 26)

            k += 1
            ' Characters 17 to 20 must equal the checksums of groups 1 to 4; an input too short
            ' for this makes Asc of an empty Mid throw, which valid_stz also turns into False.
            If checksum <> Asc(Mid(enc_string, k, 1)) Then
                Throw New Exception("Invalid Key")
            End If
            enc_string &= Chr(checksum)
        Next

        ' Every second character from position 2 yields the name; Left then drops the random
        ' fillers and the checksum letters.
        For i = 2 To Len(enc_string) Step 2
            out_string &= Mid(enc_string, i, 1)
        Next

        Return Left(out_string, m_application_name.Length)
    End Function

    Public Function valid_stz(ByVal enc_string As String) As Boolean
        Dim rv As String
        Try
            rv = stz(enc_string)
            Return (Left(rv, m_application_name.Length) = Me.m_application_name)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function format_key(ByVal in_key As String) As String
        Dim i As Integer
        Dim out_key As String = Nothing
        For i = 1 To m_key_size
            out_key &= Mid(in_key, i, 1)
            ' Takes exactly 20 characters and inserts a dash after the 5th, 10th and 15th, giving
            ' XXXXX-XXXXX-XXXXX-XXXXX.
            If i Mod 5 = 0 And i < m_key_size Then
                out_key &= m_key_delimeter
            End If
        Next
        Return out_key
    End Function

    Private Function unformat_key(ByVal in_key As String) As String
        Return Replace(in_key, m_key_delimeter, "")
    End Function

    Private Function get_random_char() As String
        Dim asc_char As Integer
        Dim random_bytes(0) As Byte
        Using rng As New RNGCryptoServiceProvider
            rng.GetBytes(random_bytes)
        End Using
        ' One random byte taken mod 26 and offset by 65 gives an upper-case letter from A to Z.
        asc_char = random_bytes(0) Mod 26

        Return CChar(Chr(asc_char + 65))
    End Function

End Class
