Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>What a refund request reads of bills, advances and earlier requests, and how it is stored.</summary>
    Public Class RefundRequestBLL

        ''' <summary>MHC_REFUNDAUTOAPPROVE and MHC_RETASSAMEBILLTYPE of the hospital.</summary>
        Public Function GetAssameBillType(ByVal hoCode As String) As DataTable
            Return Query("SELECT mhc_refundautoapprove, mhc_retassamebilltype FROM hospital WHERE mhc_code = @p0", hoCode)
        End Function

        ''' <summary>The patient's current (not discharged) IP number; "" if none.</summary>
        Public Function GetAdmitIpNo(ByVal ptno As String) As String
            Return Text("SELECT ip_no FROM admission WHERE pt_no = @p0 AND dis_date IS NULL ORDER BY adm_date DESC LIMIT 1", ptno)
        End Function

        Public Function GetBillStatusFromOpParam() As DataTable
            Return Query("SELECT opc_visitbasedopcredit FROM op_settings")
        End Function

        ''' <summary>DMC_CACR: the payment type at the patient's last discharge.</summary>
        Public Function GetPaymentTypeWhileDischarge(ByVal ptno As String, ByVal mhCode As String) As DataTable
            Return Query("SELECT dmc_cacr FROM admission WHERE pt_no = @p0 AND mh_code = @p1 AND dis_date IS NOT NULL ORDER BY dis_date DESC LIMIT 1", ptno, mhCode)
        End Function

        ''' <summary>The payment type of the patient's last OP consolidated bill; "" if none.</summary>
        Public Function GetPaymentTypeWhileConsolidateBill(ByVal ptno As String, ByVal mhCode As String) As String
            Return Text("SELECT opc_cacr FROM op_consolidated WHERE pt_no = @p0 AND mh_code = @p1 ORDER BY opc_date DESC LIMIT 1", ptno, mhCode)
        End Function

        ''' <summary>The approved flag of the unit's last open refund request; "" if none.</summary>
        Public Function RefundRequestStatus(ByVal oucode As String) As String
            Return Text("SELECT approved FROM refund_request WHERE ou_code = @p0 AND rfc_cancel = 'N' ORDER BY rrc_slno DESC LIMIT 1", oucode)
        End Function

        ''' <summary>How many open refund requests the bill has.</summary>
        Public Function RefundRequestCount(ByVal bmcslno As String, ByVal mhCode As String) As String
            Return Text("SELECT COUNT(*) FROM refund_request WHERE rf_module_no = @p0 AND mh_code = @p1 AND rfc_cancel = 'N'", bmcslno, mhCode)
        End Function

        ''' <summary>The bill's items (BIL, OPR), or the advance receipt (IPA, ADV), to refund.</summary>
        Public Function GetProcedureForrefund(ByVal bmcslno As String, ByVal billtype As String, ByVal mhCode As String) As DataTable
            If IsAdvance(billtype) Then
                Return Query("SELECT bm_no, 'Advance' AS pdc_desc, '001' AS bmc_cnt, 'ADV' AS pd_code, adn_amount AS bmn_netamt FROM advance WHERE bmc_slno = @p0 AND mh_code = @p1", bmcslno, mhCode)
            End If
            ' The columns stand in one order for both kinds of bill; an amount is 9th (index 8).
            If billtype = "OPR" Then
                Return Query("SELECT m.bm_no, p.pdc_desc, d.bmc_cnt, d.pd_code, d.bmn_netamt, 'OPR' AS billtype, p.pcc_type, NULL AS bmc_scoll, d.pdn_rate, NULL AS bdc_radaccepted, d.pdn_qty, d.bmn_disper, d.bmn_disamt, m.pt_no, d.bmc_slno, 'N' AS bmc_approvalreq, m.bmd_date" &
                    " FROM " & ItemTables(billtype) & " JOIN procedure p ON p.pd_code = d.pd_code WHERE d.bmc_slno = @p0 AND m.mh_code = @p1 ORDER BY d.bmc_cnt", bmcslno, mhCode)
            End If
            Return Query("SELECT m.bm_no, p.pdc_desc, d.bmc_cnt, d.pd_code, d.bmn_netamt, 'BIL' AS billtype, p.pcc_type, d.bmc_scoll, d.pdn_rate, d.bdc_radaccepted, d.pdn_qty, d.bmn_disper, d.bmn_disamt, m.pt_no, d.bmc_slno, d.bmc_approvalreq, m.bmd_date" &
                " FROM " & ItemTables(billtype) & " JOIN procedure p ON p.pd_code = d.pd_code WHERE d.bmc_slno = @p0 AND m.mh_code = @p1 ORDER BY d.bmc_cnt", bmcslno, mhCode)
        End Function

        ''' <summary>REFUNDAMT: what has been refunded on the whole bill.</summary>
        Public Function GetProcedurerefundAmount(ByVal bmcslno As String, ByVal billtype As String, ByVal pdcode As String, ByVal mhCode As String) As DataTable
            Return Query("SELECT SUM(d." & RefundColumn(billtype) & ") AS refundamt FROM " & ItemTables(billtype) & " WHERE d.bmc_slno = @p0 AND m.mh_code = @p1", bmcslno, mhCode)
        End Function

        ''' <summary>REFUNDAMT and Settled, one row: an advance's refunded and settled amounts, or an item's refunded amount.</summary>
        Public Function GetProcedurerefundAmountForSave(ByVal bmcslno As String, ByVal billtype As String, ByVal pdcode As String, ByVal mhCode As String) As DataTable
            If IsAdvance(billtype) Then
                Return Query("SELECT SUM(adn_refundamt) AS refundamt, SUM(adn_settled) AS settled FROM advance WHERE bmc_slno = @p0 AND mh_code = @p1", bmcslno, mhCode)
            End If
            Return Query("SELECT SUM(d." & RefundColumn(billtype) & ") AS refundamt, 0 AS settled FROM " & ItemTables(billtype) & " WHERE d.bmc_slno = @p0 AND m.mh_code = @p1 AND d.pd_code = @p2", bmcslno, mhCode, pdcode)
        End Function

        ''' <summary>BMN_OUTCOLL and BMN_NETAMT of the IP bill.</summary>
        Public Function GetCashCollectedStatus(ByVal bmcslno As String, ByVal mhCode As String, ByVal oucode As String) As DataTable
            Return Query("SELECT bmn_outcoll, bmn_netamt FROM bill_master WHERE bmc_slno = @p0 AND mh_code = @p1 AND ou_code = @p2", bmcslno, mhCode, oucode)
        End Function

        ''' <summary>RPN_OUTCOLL and RPN_NETAMT of the OP bill.</summary>
        Public Function GetCashCollectedStatusBasedOnOp(ByVal bmcslno As String, ByVal mhCode As String) As DataTable
            Return Query("SELECT rpn_outcoll, rpn_netamt FROM op_bill WHERE bmc_slno = @p0 AND mh_code = @p1", bmcslno, mhCode)
        End Function

        ''' <summary>VSD_BILLGENERATED of the patient's visit on the bill date: has the OP consolidated bill been made.</summary>
        Public Function GetBillGenerateStatus(ByVal billDate As Date, ByVal ptno As String, ByVal mhCode As String) As DataTable
            Return Query("SELECT vsd_billgenerated FROM visit WHERE vsd_date = CAST(@p0 AS date) AND pt_no = @p1 AND mh_code = @p2", billDate, ptno, mhCode)
        End Function

        ''' <summary>OPC_SLNO of the OP consolidated bill that holds the OP bill item (null if none).</summary>
        Public Function GetBillGenerateStatusForOP(ByVal bmcslno As String, ByVal pdcode As String, ByVal mhCode As String) As DataTable
            Return Query("SELECT d.opc_slno FROM " & ItemTables("OPR") & " WHERE d.bmc_slno = @p0 AND d.pd_code = @p1 AND m.mh_code = @p2", bmcslno, pdcode, mhCode)
        End Function

        ''' <summary>The open refund request rows of the item.</summary>
        Public Function CheckDuplicateforRefundRequest(ByVal bmcslno As String, ByVal pdcode As String, ByVal mhCode As String) As DataTable
            Return Query("SELECT * FROM refund_request_dtl WHERE bmc_slno = @p0 AND pd_code = @p1 AND mh_code = @p2 AND rfc_cancel = 'N'", bmcslno, pdcode, mhCode)
        End Function

        ''' <summary>RFN_RATE: the amount (rate times qty) requested and not cancelled for the bill and code.</summary>
        Public Function GetTotalQuantityRequested(ByVal bmcslno As String, ByVal pdcode As String, ByVal mhCode As String) As DataTable
            Return Query("SELECT SUM(rfn_rate * rfn_qty) AS rfn_rate FROM refund_request_dtl WHERE bmc_slno = @p0 AND pd_code = @p1 AND mh_code = @p2 AND rfc_cancel = 'N'", bmcslno, pdcode, mhCode)
        End Function

        ''' <summary>Stores the request and its rows in one transaction; returns the request's serial number.</summary>
        Public Function SaveRefundRequest(ByVal head As RefundRequestDto, ByVal items As List(Of RefundRequestDtlDto)) As String
            Using conn As NpgsqlConnection = Connect(), tran As NpgsqlTransaction = conn.BeginTransaction()
                Dim slno As Object
                Using cmd As New NpgsqlCommand("INSERT INTO refund_request (ou_code, rfd_date, rfc_type, pt_no, ip_no, us_code, rfc_cancel, mh_code, rf_module_no, remark, cacr, approved)" &
                        " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11) RETURNING rrc_slno", conn, tran)
                    AddParameters(cmd, head.OuCode, head.RfdDate, head.RfcType, head.PTNo, head.IPNo, head.USCode, head.RfcCancel, head.mhCode, head.RfModuleNo, head.Remark, head.cacr, head.approved)
                    slno = cmd.ExecuteScalar()
                End Using
                For Each item As RefundRequestDtlDto In items
                    Using cmd As New NpgsqlCommand("INSERT INTO refund_request_dtl (rrc_slno, rf_module_slno, rf_module_cnt, pd_code, mh_code, us_code, bmc_slno, rfn_qty, rfn_rate, rfc_cancel)" &
                            " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)", conn, tran)
                        AddParameters(cmd, slno, item.RfModuleslNo, item.RfModulecnt, item.pdcode, item.mhcode, item.UserCode, item.bmcslno, item.qty, item.rate, item.RfcCancel)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
                tran.Commit()
                Return slno.ToString()
            End Using
        End Function

        Private Shared Function IsAdvance(ByVal billtype As String) As Boolean
            Return billtype = "IPA" OrElse billtype = "ADV"
        End Function

        ''' <summary>The items (d) of an OP or IP bill joined to their bill (m).</summary>
        Private Shared Function ItemTables(ByVal billtype As String) As String
            If billtype = "OPR" Then Return "op_bill_detail d JOIN op_bill m ON m.bmc_slno = d.bmc_slno"
            Return "bill_detail d JOIN bill_master m ON m.bmc_slno = d.bmc_slno"
        End Function

        Private Shared Function RefundColumn(ByVal billtype As String) As String
            Return If(billtype = "OPR", "rpn_refundamt", "bdn_refundamt")
        End Function

    End Class
End Namespace
