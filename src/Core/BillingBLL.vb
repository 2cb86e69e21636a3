Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>An IP bill item's refunds, requests and lab or radiology progress.</summary>
    Public Class BillingBLL

        ''' <summary>RFN_RATE: the amount (rate times qty) requested and not cancelled for the item; the page passes "" as rfcType, which the query does not use.</summary>
        Public Function GetTotalQuantityRequested(ByVal bmcslno As String, ByVal pdcode As String, ByVal bmccnt As String, ByVal mhCode As String, ByVal rfcType As String) As DataTable
            Return Query("SELECT SUM(rfn_rate * rfn_qty) AS rfn_rate FROM refund_request_dtl WHERE bmc_slno = @p0 AND pd_code = @p1 AND rf_module_cnt = @p2 AND mh_code = @p3 AND rfc_cancel = 'N'", bmcslno, pdcode, bmccnt, mhCode)
        End Function

        ''' <summary>BDN_REFUNDAMT: what has been refunded on the item.</summary>
        Public Function GetRefundedQuantityRequested(ByVal bmcslno As String, ByVal pdcode As String, ByVal bmccnt As String, ByVal mhCode As String) As DataTable
            Return Query("SELECT d.bdn_refundamt FROM bill_detail d JOIN bill_master m ON m.bmc_slno = d.bmc_slno WHERE d.bmc_slno = @p0 AND d.pd_code = @p1 AND d.bmc_cnt = @p2 AND m.mh_code = @p3", bmcslno, pdcode, bmccnt, mhCode)
        End Function

        ''' <summary>"Y" when the lab has accepted the item's sample.</summary>
        Public Function CheckSampleCollectionStatus(ByVal pdcode As String, ByVal bmcslno As String, ByVal mhCode As String, ByVal bmccnt As String) As String
            Return YesNo(Text("SELECT d.bdc_sampleaccepted FROM bill_detail d JOIN bill_master m ON m.bmc_slno = d.bmc_slno WHERE d.bmc_slno = @p0 AND d.pd_code = @p1 AND d.bmc_cnt = @p2 AND m.mh_code = @p3", bmcslno, pdcode, bmccnt, mhCode))
        End Function

        ''' <summary>"Y" when the lab result of the item is entered.</summary>
        Public Function CheckTestEnteredStatus(ByVal bmcslno As String, ByVal pdcode As String, ByVal bmccnt As String) As String
            Return ResultEntered(bmcslno, pdcode, bmccnt)
        End Function

        ''' <summary>"Y" when the radiology result of the item is entered.</summary>
        Public Function CheckScanEnteredStatus(ByVal bmcslno As String, ByVal pdcode As String, ByVal bmccnt As String) As String
            Return ResultEntered(bmcslno, pdcode, bmccnt)
        End Function

        Private Function ResultEntered(ByVal bmcslno As String, ByVal pdcode As String, ByVal bmccnt As String) As String
            Return YesNo(Text("SELECT bdc_resultentered FROM bill_detail WHERE bmc_slno = @p0 AND pd_code = @p1 AND bmc_cnt = @p2", bmcslno, pdcode, bmccnt))
        End Function

        Private Function YesNo(ByVal flag As String) As String
            Return If(flag = "Y", "Y", "N")
        End Function

    End Class
End Namespace
