Namespace Cylaza.Sysatro.CAS.Domain
    Public Class HospitalSettingsDto
        ' The number of decimals the hospital shows amounts with.
        Public Property HospitalDecimal As Integer
    End Class
End Namespace
