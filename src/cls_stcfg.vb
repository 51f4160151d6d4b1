Option Strict On

''' <summary>
''' Reads and writes string settings through the Visual Basic GetSetting and SaveSetting helpers,
''' under a prefixed application name and a fixed section, with get_setting returning an empty
''' string for an absent key.
''' </summary>
Public Class cls_stcfg
    Private Const reg_app_prefix As String = "GartaRio_"
    Private Const reg_section As String = "settings"

    Private m_reg_app As String
    Public Sub New(ByVal app_name As String)
        m_reg_app = reg_app_prefix & app_name
    End Sub

    Public Function get_setting(ByVal key As String) As String
        Return GetSetting(m_reg_app, reg_section, key, "")
    End Function

    Public Sub save_setting(ByVal key As String, ByVal value As String)
        SaveSetting(m_reg_app, reg_section, key, value)
    End Sub

End Class
