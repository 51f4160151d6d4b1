Option Strict On

Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Globalization


''' <summary>
''' Tracks a 30-day evaluation period and user registration in registry settings stored under the
''' application name passed through cls_stvg.stvga. One entry (key8) holds, after stvga, either a
''' yyyyMMdd start date with zeros written as A or one of two eight-digit markers meaning new or
''' registered, and the constructor seeds it from key6 when empty. get_trial_days interprets that
''' entry, and register_user checks a key through cls_staz before writing the user name and the
''' registered marker.
''' </summary>
Public Class cls_streg
    Private Const m_reg_section As String = "settings"

    Private Const m_evaluation_period As Long = 30
    Private Const m_enc_key As String = "ENCKEYPLACEHOLDER"

    Private Const m_username_key As String = "key5"
    Private Const m_date_inst_key As String = "key6"
    Private Const m_date_key As String = "key8"

    Private Const m_new_licence_key As String = "11111111"
    Private Const m_registered_licence_key As String = "99999999"

    Private m_app_name As String
    Private m_stvg As cls_stvg
    Private m_staz As cls_staz

    Private m_reg_app As String

    Public Sub New(ByVal app_name As String)
        Me.m_app_name = app_name
        Me.m_stvg = New cls_stvg(m_enc_key)
        Me.m_staz = New cls_staz(app_name)

        Me.m_reg_app = m_stvg.stvga(Me.m_app_name)

        ' Copies key6 into key8 only while key8 is empty, so later runs keep any state already
        ' written to key8.
        If Len(GetSetting(Me.m_reg_app, Me.m_reg_section, m_date_key, "")) = 0 Then
            Dim date_inst As String
            date_inst = GetSetting(Me.m_reg_app, Me.m_reg_section, m_date_inst_key, "")
            SaveSetting(Me.m_reg_app, Me.m_reg_section, m_date_key, date_inst)
        End If
    End Sub

    Public Function get_trial_days() As Long
        Const reg_string_format As String = "yyyyMMdd"
        Dim trial_days As Long
        Dim dt_install As Date
        Dim date_from_reg, reg_date As String
        dt_install = Nothing
        reg_date = GetSetting(Me.m_reg_app, Me.m_reg_section, m_date_key, "")
        reg_date = m_stvg.stvgz(reg_date)

        ' Returns -2 when no state is stored and -1 when registered, so callers must test these
        ' before using the count.
        If Len(Trim(reg_date)) = 0 Then
            Return -2
        End If

        If reg_date = m_registered_licence_key Then
            Return -1
        End If

        ' On the new marker, today's date is stored as the start, so the first call returns the
        ' full 30 days.
        If reg_date = m_new_licence_key Then
            date_from_reg = m_stvg.stvga(get_reg_install_date())
            SaveSetting(Me.m_reg_app, Me.m_reg_section, m_date_key, date_from_reg)
            dt_install = Date.Today
        Else
            Dim format_provider As New CultureInfo("en-US")

            date_from_reg = fix_reg_date(reg_date)

            Try
                dt_install = DateTime.ParseExact(date_from_reg, reg_string_format, format_provider)
            Catch ex As Exception
                Return 0
            End Try
        End If

        ' Days left are 30 minus the day boundaries crossed since the start, e.g. a start 20 days
        ' back gives 10; results below zero are reported as 0.
        trial_days = m_evaluation_period - DateDiff("d", dt_install, Date.Now)
        If trial_days < 0 Then
            Return 0
        Else
            Return trial_days
        End If

    End Function

    Public Function get_user_name() As String
        Return m_stvg.stvgz(GetSetting(Me.m_reg_app, Me.m_reg_section, m_username_key, ""))
    End Function

    Public Sub register_user(ByVal user_name As String, ByVal key As String)
        ' The key is checked before the name, so an invalid key and an empty name together report
        ' Invalid Key.
        If Not m_staz.valid_stz(key) Then
            Throw New Exception("Invalid Key")
        End If

        If Len(Trim(user_name)) = 0 Then
            Throw New Exception("Invalid User Name")
        End If

        SaveSetting(Me.m_reg_app, Me.m_reg_section, m_username_key, m_stvg.stvga(user_name))
        SaveSetting(Me.m_reg_app, Me.m_reg_section, m_date_key, m_stvg.stvga(m_registered_licence_key))
    End Sub

    Private Function get_reg_install_date() As String
        Dim date_inst As String
        date_inst = Date.Now.ToString("yyyyMMdd")
        ' Zeros in the date are written as A; fix_reg_date turns them back before parsing.
        Return Replace(date_inst, "0", "A")
    End Function

    Private Function fix_reg_date(ByVal in_date As String) As String
        Return Replace(in_date, "A", "0")
    End Function

End Class
