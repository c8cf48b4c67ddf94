Imports Cylaza.Sysatro.CAS.Domain

Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>
    ''' Reads only the first row of hospital_settings, so that table needs at least one row, or
    ''' Rows(0) throws.
    ''' </summary>
    Public Class SettingsBLL

        Public Function GetHospitalSettings() As HospitalSettingsDto
            Dim settings As New HospitalSettingsDto
            settings.WebImagePath = DataAccess.GetTable("SELECT web_image_path FROM hospital_settings").Rows(0)(0).ToString
            Return settings
        End Function
    End Class
End Namespace
