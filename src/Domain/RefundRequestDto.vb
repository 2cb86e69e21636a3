Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>The head of a refund request.</summary>
    Public Class RefundRequestDto
        Public Property OuCode As String
        Public Property RfdDate As Date
        Public Property RfcType As String
        Public Property PTNo As String
        Public Property IPNo As String
        Public Property USCode As String
        Public Property RfcCancel As String
        Public Property mhCode As String
        ''' <summary>
        ''' Stored as rf_module_no: the bill serial whose open requests RefundRequestCount counts.
        ''' </summary>
        Public Property RfModuleNo As String
        Public Property Remark As String
        Public Property cacr As String
        Public Property approved As String
    End Class
End Namespace
