Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>Search conditions handed to a BLL's Retrieve; the refund request page sets none.</summary>
    Public Class Criteria
    End Class
End Namespace
