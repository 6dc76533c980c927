Namespace Cylaza.Sysatro.CAS.Core
    Public Class SettingsBLL
        ' Reads the hospital's one settings row.
        Public Function GetHospitalSettings() As Cylaza.Sysatro.CAS.Domain.HospitalSettingsDto
            Dim HospitalSettingsDto As New Cylaza.Sysatro.CAS.Domain.HospitalSettingsDto
            Using con As New MySqlConnection(ConfigurationManager.ConnectionStrings("CASConnection").ConnectionString)
                Using cmd As New MySqlCommand("SELECT HospitalDecimal FROM HospitalSettings", con)
                    con.Open()
                    ' ExecuteScalar reads the first column of the first row returned. With no rows
                    ' it gives Nothing, which CInt turns into 0, while a NULL value makes the
                    ' conversion throw.
                    HospitalSettingsDto.HospitalDecimal = CInt(cmd.ExecuteScalar())
                End Using
            End Using
            Return HospitalSettingsDto
        End Function
    End Class
End Namespace
