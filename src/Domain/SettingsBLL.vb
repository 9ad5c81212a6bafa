Imports Cylaza.Sysatro.CAS.Core

Namespace Cylaza.Sysatro.CAS.Domain
    Public Class HospitalSettingsDto
        ''' <summary>
        ''' Starts as "", which is also what GetHospitalSettings puts for a key missing from
        ''' app_settings.
        ''' </summary>
        Public Property FtpImagePath As String = ""
        Public Property FtpUserName As String = ""
        Public Property FtpPassword As String = ""
        Public Property WebImagePath As String = ""
    End Class

    ''' <summary>The hospital's settings, kept in app_settings by key.</summary>
    Public Class SettingsBLL
        Public Function GetHospitalSettings() As HospitalSettingsDto
            ' Every key is loaded in one query. A duplicate as_key makes ToDictionary throw, CStr
            ' on a NULL value throws, and keys compare case-sensitively.
            Dim values = DbHelper.GetTable("SELECT as_key, as_value FROM app_settings").AsEnumerable().ToDictionary(Function(r) CStr(r(0)), Function(r) CStr(r(1)))
            ' A key with no row gives "".
            Dim setting = Function(key As String) If(values.ContainsKey(key), values(key), "")
            Return New HospitalSettingsDto With {.FtpImagePath = setting("FtpImagePath"), .FtpUserName = setting("FtpUserName"),
                                                 .FtpPassword = setting("FtpPassword"), .WebImagePath = setting("WebImagePath")}
        End Function
    End Class

    Public Class AppsettingsBLL
        ''' <summary>The allowed document extensions, comma-separated; "" when unset.</summary>
        Public Function GetDocumentFileTypes() As String
            Return GetValue("DocumentFileTypes")
        End Function

        Private Shared Function GetValue(ByVal key As String) As String
            ' No row gives Nothing and so "". If the key appears in several rows, the first row
            ' the query returns is used, with no order given.
            Return If(CStr(DbHelper.Scalar("SELECT as_value FROM app_settings WHERE as_key = @p0", key)), "")
        End Function
    End Class

    Public Class PatientFileBLL
        ''' <summary>The store that holds the patient's documents; no rows when none is set.</summary>
        Public Function GetScannedFilePath(ByVal ptNo As String) As DataTable
            ' This is an inner join, so an unknown patient, a patient without sf_code, or a code
            ' missing from scanned_file_stores all give no rows.
            Return DbHelper.GetTable("SELECT s.sfc_ftppath ""SFC_FTPPATH"", s.sfc_ftppathusname ""SFC_FTPPATHUSNAME"", s.sfc_ftppathpwd ""SFC_FTPPATHPWD"", " &
                                     "s.sfc_httppath ""SFC_HTTPPATH"" FROM patients p JOIN scanned_file_stores s ON s.sf_code = p.sf_code WHERE p.pt_no = @p0", ptNo)
        End Function
    End Class
End Namespace
