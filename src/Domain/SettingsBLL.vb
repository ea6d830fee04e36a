Namespace Cylaza.Mediware.CAS.Domain
    Public Class HospitalSettingsDto
        ''' <summary>The web folder that holds the patients' photos (under PatientPhoto/).</summary>
        Public Property WebImagePath As String = ""
    End Class

    Public Class SettingsBLL
        ''' <summary>The hospital's settings, read from HOSPITAL_SETTINGS.</summary>
        Public Function GetHospitalSettings() As HospitalSettingsDto
            Dim settings As New HospitalSettingsDto
            Dim table As DataTable = GetTable("SELECT HSC_WEBIMAGEPATH FROM HOSPITAL_SETTINGS")
            If table.Rows.Count > 0 Then settings.WebImagePath = table.Rows(0)("HSC_WEBIMAGEPATH").ToString()
            Return settings
        End Function
    End Class
End Namespace
