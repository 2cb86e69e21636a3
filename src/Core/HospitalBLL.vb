Namespace Cylaza.Sysatro.CAS.Core
    Public Class HospitalBLL

        ''' <summary>The hospitals' settings, in code order.</summary>
        Public Function Retrieve(ByVal criteria As Criteria) As List(Of HospitalDto)
            Dim hospitals As New List(Of HospitalDto)
            For Each row As DataRow In Query("SELECT mhc_decimal FROM hospital ORDER BY mhc_code").Rows
                ' Each hospital row becomes one HospitalDto with only HospitalDecimal filled. The
                ' rows are in mhc_code order. A null mhc_decimal becomes "" through DBNull's
                ' ToString.
                hospitals.Add(New HospitalDto With {.HospitalDecimal = row("mhc_decimal").ToString()})
            Next
            Return hospitals
        End Function

    End Class
End Namespace
