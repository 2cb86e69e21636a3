Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>One row of a refund request: a bill item or an advance.</summary>
    Public Class RefundRequestDtlDto
        Public Property RfModuleslNo As String
        Public Property RfModulecnt As String
        Public Property pdcode As String
        Public Property mhcode As String
        Public Property UserCode As String
        Public Property bmcslno As String
        Public Property qty As Decimal
        Public Property rate As Decimal
        Public Property RfcCancel As String
    End Class
End Namespace
