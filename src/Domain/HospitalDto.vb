Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>The hospital's settings.</summary>
    Public Class HospitalDto
        ''' <summary>Decimals shown for amounts; "" when unset.</summary>
        Public Property HospitalDecimal As String = ""
    End Class
End Namespace
