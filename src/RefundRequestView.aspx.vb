Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.CAS.Core
Imports System.Globalization

Public Class Billing_RefundRequestView
    Inherits System.Web.UI.Page


#Region "Variable"
    ''' <summary>
    ''' Business unit code taken from the query string on every request. It is passed to the status
    ''' and collected-amount lookups and is stored as the OuCode of the saved refund header.
    ''' </summary>
    Dim oucode As String
    ''' <summary>
    ''' Hospital code copied from the session on every request. Nearly every data call on the page
    ''' is scoped by it, and it is also echoed to the hidden field hfmhcode for client script.
    ''' </summary>
    Dim mhCode As String
    Dim counterCode As String
    Dim userCode As String
    ''' <summary>
    ''' Bill date parsed from the "billDate" query value in dd/MM/yyyy form. When that value is
    ''' blank it keeps the Date default. The only reader is the bill-generated lookup made for bills
    ''' with mode "O".
    ''' </summary>
    Dim billDate As Date
    Dim _genfun As New GenFunction
    Dim FinYr As String
    ''' <summary>
    ''' Identifiers of the bill and patient from the query string. bmcslno keys almost every lookup
    ''' and becomes RfModuleNo and bmcslno on the saved records. ptno drives the admission,
    ''' discharge and bill-generated lookups.
    ''' </summary>
    Dim bmcslno, bmno, ptno As String
    ''' <summary>
    ''' Filled during save from today's date parsed back into a Date. It is then joined with the
    ''' current time of day to form the header's RfdDate.
    ''' </summary>
    Dim refundDate As Date
    ''' <summary>
    ''' Bill type code after Page_Load maps the incoming text: "Billing" becomes "BIL", "OP Billing"
    ''' becomes "OPR", and any other value is kept as sent. "IPA" and "ADV" switch the page to the
    ''' single-amount advance panel.
    ''' </summary>
    Dim billtype As String
    Dim cacr As String
    Dim ipno As String
    ''' <summary>
    ''' Becomes 1 once save has added at least one detail row. The page object is rebuilt on each
    ''' request, so it starts at 0 on every postback and a save with nothing selected is caught.
    ''' </summary>
    Dim refflag As Integer = 0
    Dim actualtotamount As String
    ''' <summary>
    ''' Kept as a String but used to hold decimal amounts already refunded. For advances it also
    ''' includes the settled amount. Save and LoadProcedure both overwrite it before each use.
    ''' </summary>
    Dim refundamt As String
    Dim patientcollected As String = ""
    ''' <summary>
    ''' Number of decimal places taken from the hospital settings, defaulting to 2. It is copied
    ''' into hidDecimalCount, and most amount formatting on the page reads that hidden field rather
    ''' than this field.
    ''' </summary>
    Public decimalCount As Decimal
    ''' <summary>
    ''' Holds the first settings record returned by _HospitalBll. It is re-fetched in Page_Load,
    ''' LoadProcedure and for every repeater row, so its value is never carried across requests.
    ''' </summary>
    Private _hospSettingsDto As New HospitalDto
    Dim _HospitalBll As New HospitalBLL
    Private _criteria As New Criteria

#End Region



    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The session check runs before the session values below are read. A missing HoCode or
            ' UserCode makes ToString throw, and the Catch at the end only logs it, so the rest of
            ' the load is skipped.
            _genfun.CheckSession()
            oucode = Request("oucode")
            mhCode = Session("HoCode").ToString
            hfmhcode.Value = mhCode
            userCode = Session("UserCode").ToString
            bmcslno = Request("bmcslno")
            hfbmcslno.Value = bmcslno
            bmno = Request("bmno")
            ptno = Request("Pt_No")
            ' The two display names are turned into the internal codes that every later branch
            ' tests. Advance types such as "IPA" or "ADV" pass through unchanged.
            If Request("billtype") = "Billing" Then
                billtype = "BIL"
            ElseIf Request("billtype") = "OP Billing" Then
                billtype = "OPR"
            Else : billtype = Request("billtype")
            End If
            hfbilltype.Value = billtype

            actualtotamount = Request("amount")
            cacr = Request("cacr")
            ipno = Request("ipno")
            patientcollected = Request("patientCollected")
            ' The print button is hidden on every request. Only a successful save, whose click
            ' handler runs after Page_Load, makes it visible again for that response.
            btnPrint.Visible = False
            ' The bill date is parsed only when one is supplied. ConvertToDate writes the result
            ' through its second argument, which is then copied into billDate.
            If Request("billDate") <> "" Then
                Dim bmcdate As Date
                _genfun.ConvertToDate(Request("billDate"), bmcdate, "dd/MM/yyyy")
                billDate = bmcdate
            End If

            ' First-load setup only. The dropdown's item list and selection survive postbacks
            ' through view state, so this block must not run again on a postback or the item
            ' removal below would repeat.
            If Not IsPostBack Then

                Dim _AssambilltypeTable As New DataTable
                Dim _RefundRequestBLL As New RefundRequestBLL
                ' The hospital's flags are read from the first row when one exists.
                ' MHC_REFUNDAUTOAPPROVE is kept in hfAutoApprove and later copied into the
                ' header's approved field when saving.
                _AssambilltypeTable = _RefundRequestBLL.GetAssameBillType(CType(Session("HoCode"), String))
                If _AssambilltypeTable.Rows.Count > 0 Then
                    hfAutoApprove.Value = _AssambilltypeTable.Rows(0)("MHC_REFUNDAUTOAPPROVE").ToString()
                End If


                ' The refund mode list starts on the bill's own payment mode. Any other code
                ' leaves the list's default selection.
                If cacr = "C" Then
                    cmbcacr.SelectedValue = "C"
                ElseIf cacr = "R" Then
                    cmbcacr.SelectedValue = "R"
                ElseIf cacr = "M" Then
                    cmbcacr.SelectedValue = "M"
                ElseIf cacr = "I" Then
                    cmbcacr.SelectedValue = "I"
                ElseIf cacr = "O" Then
                    cmbcacr.SelectedValue = "O"
                ElseIf cacr = "Q" Then
                    cmbcacr.SelectedValue = "Q"
                End If
                ' LoadProcedure binds the item repeater, or fills the advance panel, before the
                ' visibility switches below are applied.
                LoadProcedure(False)

                _hospSettingsDto = _HospitalBll.Retrieve(_criteria)(0)
                If _hospSettingsDto.HospitalDecimal <> "" Then
                    decimalCount = Convert.ToDecimal(_hospSettingsDto.HospitalDecimal)
                Else
                    decimalCount = 2
                End If
                hidDecimalCount.Value = CType(decimalCount, String)
                ' Cash bills have the mode locked to cash. Save re-enables the list whenever it
                ' rejects a selection.
                If cacr = "C" Then
                    cmbcacr.Enabled = False
                Else
                    cmbcacr.Enabled = True
                End If

                ' Advance bills use the single-amount panel instead of the item repeater. All
                ' other types drop the entry at index 5 of the mode list, so that entry is offered
                ' only for advance refunds.
                If billtype = "IPA" Or billtype = "ADV" Then
                    AdvanceDiv.Visible = True
                    rptProcedure.Visible = False
                Else
                    AdvanceDiv.Visible = False
                    rptProcedure.Visible = True
                    cmbcacr.Items.RemoveAt(5)
                End If

            End If

            ' This runs on postbacks as well. decimalCount is a plain field and is not persisted,
            ' and hidDecimalCount must hold a valid integer before btSave_Click formats amounts.
            ' Indexing (0) needs at least one settings row.
            _hospSettingsDto = _HospitalBll.Retrieve(_criteria)(0)
            If _hospSettingsDto.HospitalDecimal <> "" Then
                decimalCount = Convert.ToDecimal(_hospSettingsDto.HospitalDecimal)
            Else
                decimalCount = 2
            End If
            hidDecimalCount.Value = CType(decimalCount, String)

        Catch ex As Exception
            _genfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Validates the chosen refund mode against the bill's original mode and collection state, then
    ''' checks each selected item, or the advance amount, against what is still available. It then
    ''' saves one header with its detail rows and rebinds the page. Every rejection shows a warning
    ''' through ShowError and leaves with Exit Sub, so nothing is saved.
    ''' </summary>
    Protected Sub btSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSave.Click

        Try

            Dim flag As Integer = 0
            Dim pdcode_dup_tbl As New DataTable
            Dim _RefundRequestBLL As New RefundRequestBLL
            Dim refCode As String = ""
            Dim dsbill As New DataTable
            Dim _AssambilltypeTable As New DataTable
            ' Row 0 of this table is read without a count check in the mode rules below.
            ' MHC_RETASSAMEBILLTYPE = "Y" selects the stricter set of rules.
            _AssambilltypeTable = _RefundRequestBLL.GetAssameBillType(CType(Session("HoCode"), String))
            ' The trimmed admission number decides the inpatient rules. An empty value is what the
            ' warnings call a discharged patient, and a non-empty value means the bill belongs to
            ' a current admission.
            Dim IpAdmitNo As String = _RefundRequestBLL.GetAdmitIpNo(ptno)
            Dim IpDischarge As String = ""
            Dim IpCredit As String = ""
            Dim billgeneratedStatus As String = ""
            IpDischarge = IpAdmitNo.Trim
            Dim discharged As String = ""
            Dim BillNotgenerated As String = ""
            Dim billingstatus As New DataTable
            Dim billstatus As New DataTable
            Dim BillClose As String = ""

            Dim refundrequestStatus As String
            Dim refundrequestCount As String
            Dim totalcollected As Decimal
            Dim netamt As String
            Dim netrate As String
            Dim i As Integer
            Dim ret As Decimal
            Dim items As List(Of RefundRequestDtlDto)
            Dim refundDtlDto As RefundRequestDtlDto
            Dim pdquantity As String
            Dim refundindvadmt As Decimal
            Dim ItemRefundamt As Decimal
            Dim newQuantity As Decimal
            Dim newqty As Decimal
            Dim dtBillingAmtStatus As DataTable
            Dim dtBillingAmtStatusOp As DataTable

            billstatus = _RefundRequestBLL.GetBillStatusFromOpParam()
            If billstatus.Rows.Count > 0 Then
                BillClose = billstatus.Rows(0)("OPC_VISITBASEDOPCREDIT").ToString()
            End If

            ' DMC_CACR is the payment mode recorded at discharge. It is read from the first row
            ' and used only by the inpatient rules of the non-strict branch.
            billingstatus = _RefundRequestBLL.GetPaymentTypeWhileDischarge(ptno, mhCode)
            If billingstatus.Rows.Count > 0 Then
                discharged = billingstatus.Rows(0)("DMC_CACR").ToString()
            End If

            ' The mode string returned here is compared with "C" and "R" only in the OP credit
            ' rules of the non-strict branch.
            BillNotgenerated = _RefundRequestBLL.GetPaymentTypeWhileConsolidateBill(ptno, mhCode)

            ' Item-based bills need at least one ticked row. The loop stops at the first ticked
            ' one.
            If billtype = "OPR" Or billtype = "BIL" Then

                Dim count, j As Integer
                count = 0
                For j = 0 To rptProcedure.Items.Count - 1
                    If CType(rptProcedure.Items(j).FindControl("chkclose"), CheckBox).Checked = True Then
                        count = 1
                        Exit For
                    End If
                Next

                If (count = 0) Then
                    _genfun.RunScript(Me, "ShowError('Warning','Please check the approval status');", False)
                    Exit Sub
                End If

            End If


            refundrequestStatus = _RefundRequestBLL.RefundRequestStatus(oucode)


            refundrequestCount = _RefundRequestBLL.RefundRequestCount(bmcslno, mhCode)


            ' Remarks are mandatory for every bill type and are checked before any mode rule.
            If txtRemark.Value = "" Then
                _genfun.RunScript(Me, "ShowError('Warning','Please enter remarks');", False)
                txtRemark.Focus()
                Exit Sub

            End If
            ' Advance bills skip all mode and item checks and go straight to the advance amount
            ' checks further down.
            If (billtype <> "IPA") And (billtype <> "ADV") Then ' Only OP and Billing


                ' Strict rules: apart from the cases handled below, a bill may only be refunded in
                ' its own payment mode.
                If _AssambilltypeTable.Rows(0)("MHC_RETASSAMEBILLTYPE").ToString() = "Y" Then

                    If cacr = "C" And Not cmbcacr.SelectedValue = "C" Then
                        _genfun.RunScript(Me, "ShowError('Warning','Cash bill can return as cash only');", False)
                        cmbcacr.Enabled = True
                        cmbcacr.Focus()
                        Exit Sub
                    End If

                    ' For a credit bill refunded in any mode except credit, the amounts are
                    ' gathered first. This uses the item code in hdfpdcode, which holds whatever
                    ' value the hidden field posted back, usually the last repeater row bound or
                    ' the last item handled.
                    If cacr = "R" And (cmbcacr.SelectedValue = "C" Or cmbcacr.SelectedValue = "M" Or cmbcacr.SelectedValue = "I" Or cmbcacr.SelectedValue = "Q" Or cmbcacr.SelectedValue = "O") Then


                        netamt = "0"
                        totalcollected = 0
                        netrate = "0"

                        dsbill = _RefundRequestBLL.GetProcedurerefundAmount(bmcslno, billtype, hdfpdcode.Value, mhCode)
                        ' DBNull becomes "0". Convert.ToDecimal then returns a decimal, which is
                        ' stored back as text in refundamt. Row 0 is read without a count check.
                        refundamt = Convert.ToDecimal(IIf(IsDBNull(dsbill.Rows(0)("REFUNDAMT")) = True, "0", dsbill.Rows(0)("REFUNDAMT")))
                        If billtype = "BIL" Then
                            dsbill = _RefundRequestBLL.GetCashCollectedStatus(bmcslno, mhCode, oucode)
                            If dsbill.Rows.Count > 0 Then
                                ' The remaining net is the bill's net amount minus what has
                                ' already been refunded. For example, net 1000 with 200 refunded
                                ' gives 800, and 800 collected would equal it.
                                totalcollected = IIf(IsDBNull(dsbill.Rows(0)("BMN_OUTCOLL")) = True, "0", dsbill.Rows(0)("BMN_OUTCOLL"))
                                netrate = IIf(IsDBNull(dsbill.Rows(0)("BMN_NETAMT")) = True, "0", dsbill.Rows(0)("BMN_NETAMT"))
                                netrate = netrate - Convert.ToDecimal(refundamt)
                            End If

                        ElseIf billtype = "OPR" Then
                            dsbill = _RefundRequestBLL.GetCashCollectedStatusBasedOnOp(bmcslno, mhCode)

                            If dsbill.Rows.Count > 0 Then
                                totalcollected = IIf(IsDBNull(dsbill.Rows(0)("RPN_OUTCOLL")) = True, "0", dsbill.Rows(0)("RPN_OUTCOLL"))
                                netrate = IIf(IsDBNull(dsbill.Rows(0)("rpn_netamt")) = True, "0", dsbill.Rows(0)("rpn_netamt"))
                                netrate = netrate - Convert.ToDecimal(refundamt)
                            End If

                        End If

                        ' In strict mode any selection other than credit is rejected here. This
                        ' branch is only entered with such a selection, so a credit bill always
                        ' ends up refunded as credit.
                        If (Not cmbcacr.SelectedValue = "R") Then
                            _genfun.RunScript(Me, "ShowError('Warning','Settled credit bill can return as credit only');", False)
                            cmbcacr.Enabled = True
                            cmbcacr.Focus()
                            Exit Sub
                        End If

                        ' Collected amount different from the remaining net means the bill is not
                        ' fully settled. Both sub-cases still demand credit.
                        If (Not (totalcollected = Convert.ToDecimal(netrate))) Then

                            If (Not totalcollected > 0) Then
                                If Not cmbcacr.SelectedValue = "R" Then
                                    _genfun.RunScript(Me, "ShowError('Warning','Unsettled credit bill can return as credit only');", False)
                                    cmbcacr.Enabled = True
                                    cmbcacr.Focus()
                                    Exit Sub
                                End If
                            Else : If Not cmbcacr.SelectedValue = "R" Then
                                    _genfun.RunScript(Me, "ShowError('Warning','Settled Credit bill can return as credit only');", False)
                                    cmbcacr.Enabled = True
                                    cmbcacr.Focus()
                                    Exit Sub
                                End If
                            End If

                        End If

                    End If
                    If cacr = "M" And Not cmbcacr.SelectedValue = "M" Then
                        _genfun.RunScript(Me, "ShowError('Warning','Complimentary bill can return as complimentary only');", False)

                        cmbcacr.Enabled = True
                        cmbcacr.Focus()
                        Exit Sub
                    End If

                    ' OP credit bills use the bill-generated flag found for the bill date and
                    ' patient. If the flag is "Y", every selection is rejected by one of the next
                    ' two checks. If it is "N", only "O" passes. With no row, the flag stays empty
                    ' and none of the three checks apply.
                    If cacr = "O" Then
                        ' The Date is converted to text by the assignment and kept in a hidden
                        ' field for client script.
                        hidbmcdate.Value = billDate
                        IpCredit = cacr

                        dsbill = _RefundRequestBLL.GetBillGenerateStatus(billDate, ptno, mhCode)

                        If dsbill.Rows.Count > 0 Then
                            If (dsbill.Rows(0)("VSD_BILLGENERATED").ToString()) = "Y" Then
                                billgeneratedStatus = "Y"
                            ElseIf (dsbill.Rows(0)("VSD_BILLGENERATED").ToString()) = "N" Then
                                billgeneratedStatus = "N"
                            End If
                        End If

                        If billgeneratedStatus = "Y" And Not cmbcacr.SelectedValue = "O" Then
                            _genfun.RunScript(Me, "ShowError('Warning','OP credit bill retun as op credit');", False)
                            cmbcacr.Enabled = True
                            cmbcacr.Focus()
                            Exit Sub
                        End If
                        If billgeneratedStatus = "Y" And cmbcacr.SelectedValue = "O" Then
                            _genfun.RunScript(Me, "ShowError('Warning','OP consolidate bill already generated. Bill cannot be return');", False)
                            cmbcacr.Enabled = True
                            cmbcacr.Focus()
                            Exit Sub
                        End If
                        If billgeneratedStatus = "N" And Not cmbcacr.SelectedValue = "O" Then
                            _genfun.RunScript(Me, "ShowError('Warning','Unsettled OP credit only return as OP credit');", False)
                            cmbcacr.Enabled = True
                            cmbcacr.Focus()
                            Exit Sub
                        End If
                    End If
                    ' Inpatient bills are blocked entirely once the admission number is empty.
                    ' While admitted, they must be refunded as "I".
                    If cacr = "I" Then
                        If IpDischarge = "" Then
                            _genfun.RunScript(Me, "ShowError('Warning','Bill Cannot be Return, Patient Discharged');", False)

                            cmbcacr.Enabled = True
                            cmbcacr.Focus()
                            Exit Sub
                        End If

                        If Not IpDischarge = "" And (Not cmbcacr.SelectedValue = "I") Then
                            _genfun.RunScript(Me, "ShowError('Warning','Unsettled inPatient bill only return as inPatient');", False)
                            cmbcacr.Enabled = True
                            cmbcacr.Focus()
                            Exit Sub

                        End If
                    End If



                    ' For OP billing, each ticked row's item code is written to hdfpdcode and
                    ' checked for a consolidated serial. billgeneratedStatus is set only in the
                    ' "O" block above, so for other modes it is empty and neither inner branch
                    ' acts.
                    If (billtype = "OPR") Then

                        For i = 0 To rptProcedure.Items.Count - 1
                            If CType(rptProcedure.Items(i).FindControl("chkclose"), CheckBox).Checked = True Then
                                hdfpdcode.Value = CType(rptProcedure.Items(i).FindControl("hfpdncode"), HtmlInputHidden).Value
                                dsbill = _RefundRequestBLL.GetBillGenerateStatusForOP(bmcslno, hdfpdcode.Value, mhCode)



                                Dim OPConsolidate As String = ""

                                If (billgeneratedStatus = "Y") Then

                                    If (dsbill.Rows.Count > 0) Then
                                        ' A null opc_slno becomes an empty string. Any non-empty
                                        ' serial means the row is already part of a generated
                                        ' consolidated bill.
                                        OPConsolidate = IIf(IsDBNull(dsbill.Rows(0)("opc_slno")) = True, "", dsbill.Rows(0)("opc_slno"))
                                    End If

                                    If (Not OPConsolidate = "") Then
                                        _genfun.RunScript(Me, "ShowError('Warning','OP consolidate bill already generated. Bill cannot be return');", False)
                                        cmbcacr.Focus()
                                        cmbcacr.Enabled = True
                                        Exit Sub

                                    End If

                                ElseIf (billgeneratedStatus = "N") Then
                                    If Not cmbcacr.SelectedValue = "O" Then

                                        _genfun.RunScript(Me, "ShowError('Warning','Unsettled OP credit only return as OP credit');", False)
                                        cmbcacr.Enabled = True
                                        cmbcacr.Focus()
                                        Exit Sub

                                    End If
                                End If


                            End If
                        Next
                    End If
                Else
                    ' Non-strict rules begin here. Cash bills are still refunded only as cash.
                    If cacr = "C" And Not cmbcacr.SelectedValue = "C" Then
                        _genfun.RunScript(Me, "ShowError('Warning','Cash bill can return as cash only');", False)
                        cmbcacr.Enabled = True
                        cmbcacr.Focus()
                        Exit Sub
                    End If

                    ' Amounts are gathered the same way as in the strict branch. The selection
                    ' limits below differ, though: credit bills may be refunded as cash or credit.
                    If cacr = "R" And (cmbcacr.SelectedValue = "C" Or cmbcacr.SelectedValue = "M" Or cmbcacr.SelectedValue = "I" Or cmbcacr.SelectedValue = "Q" Or cmbcacr.SelectedValue = "O") Then


                        netamt = "0"
                        totalcollected = 0
                        netrate = "0"

                        dsbill = _RefundRequestBLL.GetProcedurerefundAmount(bmcslno, billtype, hdfpdcode.Value, mhCode)
                        refundamt = Convert.ToDecimal(IIf(IsDBNull(dsbill.Rows(0)("REFUNDAMT")) = True, "0", dsbill.Rows(0)("REFUNDAMT")))
                        If billtype = "BIL" Then
                            dsbill = _RefundRequestBLL.GetCashCollectedStatus(bmcslno, mhCode, oucode)
                            If dsbill.Rows.Count > 0 Then
                                totalcollected = IIf(IsDBNull(dsbill.Rows(0)("BMN_OUTCOLL")) = True, "0", dsbill.Rows(0)("BMN_OUTCOLL"))
                                netrate = IIf(IsDBNull(dsbill.Rows(0)("BMN_NETAMT")) = True, "0", dsbill.Rows(0)("BMN_NETAMT"))
                                netrate = netrate - Convert.ToDecimal(refundamt)
                            End If

                        ElseIf billtype = "OPR" Then
                            dsbill = _RefundRequestBLL.GetCashCollectedStatusBasedOnOp(bmcslno, mhCode)

                            If dsbill.Rows.Count > 0 Then
                                totalcollected = IIf(IsDBNull(dsbill.Rows(0)("RPN_OUTCOLL")) = True, "0", dsbill.Rows(0)("RPN_OUTCOLL"))
                                netrate = IIf(IsDBNull(dsbill.Rows(0)("rpn_netamt")) = True, "0", dsbill.Rows(0)("rpn_netamt"))
                                netrate = netrate - Convert.ToDecimal(refundamt)
                            End If

                        End If

                        ' Only cash or credit get past this point for a credit bill.
                        If (Not cmbcacr.SelectedValue = "C" And Not cmbcacr.SelectedValue = "R") Then
                            _genfun.RunScript(Me, "ShowError('Warning','Credit bill can return as cash or credit only');", False)
                            cmbcacr.Enabled = True
                            cmbcacr.Focus()
                            Exit Sub
                        End If

                        ' If the collected amount differs from the remaining net, only credit is
                        ' allowed. For example, net 1000, nothing refunded and 600 collected gives
                        ' 600 ≠ 1000, so the selection must be R. When the two are equal the bill
                        ' counts as settled, and cash or credit both pass.
                        If (Not (totalcollected = Convert.ToDecimal(netrate))) Then

                            If (Not totalcollected > 0) Then
                                If Not cmbcacr.SelectedValue = "R" Then
                                    _genfun.RunScript(Me, "ShowError('Warning','Unsettled credit bill can return as credit only');", False)
                                    cmbcacr.Enabled = True
                                    cmbcacr.Focus()
                                    Exit Sub
                                End If

                            ElseIf Not (totalcollected = Convert.ToDecimal(netrate)) Then

                                If Not cmbcacr.SelectedValue = "R" Then
                                    _genfun.RunScript(Me, "ShowError('Warning','Bill amount is not fully collected.Unsettled Credit bill can return as credit only');", False)
                                    cmbcacr.Enabled = True
                                    cmbcacr.Focus()
                                    Exit Sub
                                End If

                            Else

                                If Not cmbcacr.SelectedValue = "R" And Not cmbcacr.SelectedValue = "C" Then
                                    _genfun.RunScript(Me, "ShowError('Warning','Settled Credit bill can return as cash and credit only');", False)
                                    cmbcacr.Enabled = True
                                    cmbcacr.Focus()
                                    Exit Sub
                                End If

                            End If

                        End If

                    End If
                    If cacr = "M" And Not cmbcacr.SelectedValue = "M" Then
                        _genfun.RunScript(Me, "ShowError('Warning','Complimentary bill can return as complimentary only');", False)

                        cmbcacr.Enabled = True
                        cmbcacr.Focus()
                        Exit Sub
                    End If

                    ' OP credit under the non-strict rules. The per-row consolidated check applies
                    ' to OP billing, while other bill types use the mode returned by the
                    ' consolidated lookup earlier.
                    If cacr = "O" Then
                        hidbmcdate.Value = billDate
                        IpCredit = cacr

                        dsbill = _RefundRequestBLL.GetBillGenerateStatus(billDate, ptno, mhCode)

                        If dsbill.Rows.Count > 0 Then
                            If (dsbill.Rows(0)("VSD_BILLGENERATED").ToString()) = "Y" Then
                                billgeneratedStatus = "Y"
                            ElseIf (dsbill.Rows(0)("VSD_BILLGENERATED").ToString()) = "N" Then
                                billgeneratedStatus = "N"
                            End If
                        End If

                        If (billtype = "OPR") Then
                            For i = 0 To rptProcedure.Items.Count - 1
                                If CType(rptProcedure.Items(i).FindControl("chkclose"), CheckBox).Checked = True Then
                                    hdfpdcode.Value = CType(rptProcedure.Items(i).FindControl("hfpdncode"), HtmlInputHidden).Value
                                    dsbill = _RefundRequestBLL.GetBillGenerateStatusForOP(bmcslno, hdfpdcode.Value, mhCode)
                                    Dim OPConsolidate As String = ""

                                    If (billgeneratedStatus = "Y") Then

                                        If (dsbill.Rows.Count > 0) Then
                                            OPConsolidate = IIf(IsDBNull(dsbill.Rows(0)("opc_slno")) = True, "", dsbill.Rows(0)("opc_slno"))
                                        End If

                                        If (Not OPConsolidate = "") Then
                                            _genfun.RunScript(Me, "ShowError('Warning','OP consolidate bill already generated. Bill cannot be return');", False)
                                            cmbcacr.Focus()
                                            cmbcacr.Enabled = True
                                            Exit Sub

                                        End If

                                    ElseIf (billgeneratedStatus = "N") Then
                                        If Not cmbcacr.SelectedValue = "O" Then

                                            _genfun.RunScript(Me, "ShowError('Warning','Unsettled OP credit only return as OP credit');", False)
                                            cmbcacr.Enabled = True
                                            cmbcacr.Focus()
                                            Exit Sub

                                        End If
                                    End If

                                End If
                            Next
                        Else

                            netamt = "0"
                            totalcollected = 0
                            netrate = "0"

                            ' When the consolidated bill exists and was settled in cash, the
                            ' refund must be cash.
                            If (billgeneratedStatus = "Y" And BillNotgenerated = "C" And Not cmbcacr.SelectedValue = "C") Then
                                _genfun.RunScript(Me, "ShowError('Warning','OP bill settled with cash can return as cash only');", False)
                                cmbcacr.Focus()
                                cmbcacr.Enabled = True
                                Exit Sub
                            End If

                            ' For a consolidated bill settled on credit, collected is compared
                            ' with net minus refundamt. Here refundamt is whatever an earlier step
                            ' of this request left in the field.
                            If (billgeneratedStatus = "Y" And BillNotgenerated = "R" And (cmbcacr.SelectedValue = "C" Or cmbcacr.SelectedValue = "M" Or cmbcacr.SelectedValue = "I" Or cmbcacr.SelectedValue = "Q" Or cmbcacr.SelectedValue = "O")) Then
                                dsbill = _RefundRequestBLL.GetCashCollectedStatus(bmcslno, mhCode, oucode)
                                If dsbill.Rows.Count > 0 Then
                                    totalcollected = IIf(IsDBNull(dsbill.Rows(0)("BMN_OUTCOLL")) = True, "0", dsbill.Rows(0)("BMN_OUTCOLL"))
                                    netrate = IIf(IsDBNull(dsbill.Rows(0)("BMN_NETAMT")) = True, "0", dsbill.Rows(0)("BMN_NETAMT"))
                                    netrate = netrate - Convert.ToDecimal(refundamt)
                                End If

                                ' Not fully collected: only credit passes. The message depends on
                                ' whether anything was collected at all. When the amounts match,
                                ' cash or credit is allowed.
                                If (Not (totalcollected = Convert.ToDecimal(netrate))) Then

                                    If (Not cmbcacr.SelectedValue = "R") Then
                                        If (totalcollected > 0) Then
                                            _genfun.RunScript(Me, "ShowError('Warning','Settled credit bill can return as cash and credit only');", False)
                                            cmbcacr.Enabled = True
                                            cmbcacr.Focus()
                                            Exit Sub
                                        Else : _genfun.RunScript(Me, "ShowError('Warning','Unsettled credit bill can return as credit only');", False)
                                            cmbcacr.Enabled = True
                                            cmbcacr.Focus()
                                            Exit Sub
                                        End If
                                    End If

                                Else

                                    If (Not cmbcacr.SelectedValue = "C" And Not cmbcacr.SelectedValue = "R") Then
                                        _genfun.RunScript(Me, "ShowError('Warning','Credit bill can return as cash or credit only');", False)
                                        cmbcacr.Enabled = True
                                        cmbcacr.Focus()
                                        Exit Sub
                                    End If

                                End If

                            Else

                                ' Reached when the credit-settled case above does not apply. With
                                ' the bill generated, only cash or credit pass. With it not
                                ' generated, only "O" passes.
                                If (billgeneratedStatus = "Y" And (cmbcacr.SelectedValue = "M" Or cmbcacr.SelectedValue = "I" Or cmbcacr.SelectedValue = "Q" Or cmbcacr.SelectedValue = "O")) Then
                                    _genfun.RunScript(Me, "ShowError('Warning','OP bill can return as cash or credit only');", False)
                                    cmbcacr.Focus()
                                    cmbcacr.Enabled = True
                                    Exit Sub
                                End If

                                If (billgeneratedStatus = "N" And Not cmbcacr.SelectedValue = "O") Then
                                    _genfun.RunScript(Me, "ShowError('Warning','Unsettled OP credit only return as OP credit');", False)
                                    cmbcacr.Enabled = True
                                    cmbcacr.Focus()
                                    Exit Sub
                                End If

                            End If

                        End If

                    End If

                    ' Inpatient bills under the non-strict rules. After discharge, the mode at
                    ' discharge narrows the choice: cash allows only cash, and credit allows cash
                    ' or credit. Any discharged bill still excludes M, I, Q and O. While admitted,
                    ' only "I" is accepted.
                    If cacr = "I" Then
                        If IpDischarge = "" And discharged = "C" Then
                            If Not cmbcacr.SelectedValue = "C" Then
                                _genfun.RunScript(Me, "ShowError('Warning','Cash bill of discharged patient can return as cash only');", False)

                                cmbcacr.Enabled = True
                                cmbcacr.Focus()
                                Exit Sub
                            End If
                        End If
                        If IpDischarge = "" And discharged = "R" Then
                            If cmbcacr.SelectedValue = "M" Or cmbcacr.SelectedValue = "I" Or cmbcacr.SelectedValue = "Q" Or cmbcacr.SelectedValue = "O" Then
                                _genfun.RunScript(Me, "ShowError('Warning','Credit bill of discharged patient can return as cash or credit only');", False)
                                cmbcacr.Enabled = True
                                cmbcacr.Focus()
                                Exit Sub

                            End If
                        End If
                        If IpDischarge = "" Then
                            If cmbcacr.SelectedValue = "M" Or cmbcacr.SelectedValue = "I" Or cmbcacr.SelectedValue = "Q" Or cmbcacr.SelectedValue = "O" Then
                                _genfun.RunScript(Me, "ShowError('Warning','InPatient bill can return as cash or credit only');", False)
                                cmbcacr.Enabled = True
                                cmbcacr.Focus()
                                Exit Sub
                            End If
                        End If

                        If Not IpDischarge = "" And (Not cmbcacr.SelectedValue = "I") Then
                            _genfun.RunScript(Me, "ShowError('Warning','Unsettled inPatient bill only return as inPatient.');", False)
                            cmbcacr.Enabled = True
                            cmbcacr.Focus()
                            Exit Sub
                        End If
                    End If
                End If
                ' Per-row checks for item bills. Each ticked row is validated, and a failure
                ' unticks that row so the user has to re-select it after fixing the value.
                For i = 0 To rptProcedure.Items.Count - 1
                    If CType(rptProcedure.Items(i).FindControl("chkclose"), CheckBox).Checked = True Then
                        flag = 1

                        ' A blank rate becomes a formatted zero so that Val and later Convert
                        ' calls do not fail.
                        If CType(rptProcedure.Items(i).FindControl("txtRate"), HtmlInputText).Value = "" Then
                            CType(rptProcedure.Items(i).FindControl("txtRate"), HtmlInputText).Value = FormatNumber(0, CType(hidDecimalCount.Value, Integer))
                        End If

                        ' hfqtyactual carries the remaining quantity worked out during binding. A
                        ' net of 0 with no quantity left means the item is already fully
                        ' requested. A zero rate with quantity still left means the rate is
                        ' missing.
                        hfactualqt.Value = CType(rptProcedure.Items(i).FindControl("hfqtyactual"), HtmlInputHidden).Value
                        If (Val(CType(rptProcedure.Items(i).FindControl("txtNetAmt"), HtmlInputText).Value) = 0 And Val(hfactualqt.Value) = 0) Then
                            _genfun.RunScript(Me, "ShowError('Warning','Already refund request is added for this item');", False)
                            CType(rptProcedure.Items(i).FindControl("chkclose"), CheckBox).Checked = False
                            CType(rptProcedure.Items(i).FindControl("txtRate"), HtmlInputText).Focus()
                            Exit Sub

                        ElseIf (Val(CType(rptProcedure.Items(i).FindControl("txtRate"), HtmlInputText).Value) = 0 And Not Val(hfactualqt.Value) = 0) Then
                            _genfun.RunScript(Me, "ShowError('Warning','Please enter rate');", False)
                            CType(rptProcedure.Items(i).FindControl("chkclose"), CheckBox).Checked = False
                            CType(rptProcedure.Items(i).FindControl("txtRate"), HtmlInputText).Focus()
                            Exit Sub
                        End If

                        ' Only "BIL" and "OPR" rows must have a non-zero quantity. Other
                        ' non-advance types skip this check.
                        If billtype = "BIL" Or billtype = "OPR" Then

                            If CType(rptProcedure.Items(i).FindControl("txtQty"), HtmlInputText).Value = "" Then
                                CType(rptProcedure.Items(i).FindControl("txtQty"), HtmlInputText).Value = FormatNumber(0, CType(hidDecimalCount.Value, Integer))
                            End If
                            pdquantity = CType(rptProcedure.Items(i).FindControl("txtQty"), HtmlInputText).Value
                            If (Val(CType(rptProcedure.Items(i).FindControl("txtQty"), HtmlInputText).Value) = 0) Then


                                _genfun.RunScript(Me, "ShowError('Warning','Please enter quantity');", False)
                                CType(rptProcedure.Items(i).FindControl("chkclose"), CheckBox).Checked = False
                                CType(rptProcedure.Items(i).FindControl("txtQty"), HtmlInputText).Focus()
                                Exit Sub


                            End If
                        End If

                        hdfpdcode.Value = CType(rptProcedure.Items(i).FindControl("hfpdncode"), HtmlInputHidden).Value


                        If CType(rptProcedure.Items(i).FindControl("txtQty"), HtmlInputText).Value = "" Then
                            CType(rptProcedure.Items(i).FindControl("txtQty"), HtmlInputText).Value = FormatNumber(0, CType(hidDecimalCount.Value, Integer))
                        End If

                        hdfQty.Value = Convert.ToDecimal(CType(rptProcedure.Items(i).FindControl("txtQty"), HtmlInputText).Value)
                        newQuantity = 0
                        dtBillingAmtStatus = New DataTable
                        dtBillingAmtStatusOp = New DataTable
                        ItemRefundamt = 0
                        newqty = 0
                        ' The item line's count is passed with the item code so the requested
                        ' total is looked up for that exact line.
                        Dim reqty As String = CType(rptProcedure.Items(i).FindControl("hfbmccount"), HtmlInputHidden).Value
                        ' VB converts the string "true" to Boolean True, so this is the same
                        ' ticked test as above, combined with the need for an item code.
                        If (Not hdfpdcode.Value = "" And CType(rptProcedure.Items(i).FindControl("chkclose"), CheckBox).Checked = "true") Then
                            pdcode_dup_tbl = _RefundRequestBLL.CheckDuplicateforRefundRequest(bmcslno, hdfpdcode.Value, mhCode)
                            ' REFUNDAMT is what was already refunded for the item. RFN_RATE from
                            ' the second lookup is the amount already requested but not yet
                            ' refunded.
                            dtBillingAmtStatus = _RefundRequestBLL.GetProcedurerefundAmountForSave(bmcslno, billtype, hdfpdcode.Value, mhCode)
                            Dim _billingEntryBll As New BillingBLL
                            dtBillingAmtStatusOp = _billingEntryBll.GetTotalQuantityRequested(bmcslno, hdfpdcode.Value, reqty, mhCode, "")


                            ' The item's full amount comes from hfnetamt for non-"BIL" types.
                            ' "BIL" uses the unit rate in hfNtrate, which is multiplied by the
                            ' billed quantity further down.
                            If (Not billtype = "BIL") Then
                                hdfNet.Value = CType(rptProcedure.Items(i).FindControl("hfnetamt"), HtmlInputHidden).Value
                            Else
                                hdfNet.Value = CType(rptProcedure.Items(i).FindControl("hfNtrate"), HtmlInputHidden).Value
                            End If

                            If hdfNet.Value = "" Then
                                hdfNet.Value = FormatNumber(0, CType(hidDecimalCount.Value, Integer))
                            End If

                            ' newQuantity holds an amount, not a count: net minus refunded minus
                            ' requested. For example, net 500, refunded 100 and requested 150
                            ' leave 250.
                            If Not billtype = "BIL" Then
                                If (dtBillingAmtStatus.Rows.Count > 0) Then
                                    refundamt = FormatNumber(Convert.ToDecimal(IIf(IsDBNull(dtBillingAmtStatus.Rows(0)("REFUNDAMT")) = True, FormatNumber(0, CType(hidDecimalCount.Value, Integer)), dtBillingAmtStatus.Rows(0)("REFUNDAMT"))), CType(hidDecimalCount.Value, Integer))
                                    ItemRefundamt = (FormatNumber(Convert.ToDecimal(hdfNet.Value), CType(hidDecimalCount.Value, Integer)) - FormatNumber(Convert.ToDecimal(refundamt), CType(hidDecimalCount.Value, Integer)))
                                End If

                                If (dtBillingAmtStatusOp.Rows.Count > 0) Then
                                    newqty = FormatNumber(Convert.ToDecimal(IIf(IsDBNull(dtBillingAmtStatusOp.Rows(0)("RFN_RATE")) = True, FormatNumber(0, CType(hidDecimalCount.Value, Integer)), dtBillingAmtStatusOp.Rows(0)("RFN_RATE"))), CType(hidDecimalCount.Value, Integer))
                                    newQuantity = FormatNumber(ItemRefundamt, CType(hidDecimalCount.Value, Integer)) - FormatNumber(newqty, CType(hidDecimalCount.Value, Integer))
                                End If

                            Else
                                ' For "BIL" the full amount is rate × billed quantity, for example
                                ' 200 × 3 = 600. Refunded and requested amounts are then taken
                                ' off. Row 0 of both tables is read directly, so an empty result
                                ' raises and the outer Catch shows "Data cannot be saved".
                                hdfNet.Value = Convert.ToDecimal(hdfNet.Value) * Convert.ToDecimal(CType(rptProcedure.Items(i).FindControl("hfpdquantity"), HtmlInputHidden).Value)
                                newQuantity = FormatNumber(Convert.ToDecimal(hdfNet.Value) - Convert.ToDecimal(IIf(IsDBNull(dtBillingAmtStatus.Rows(0)("REFUNDAMT")), 0, dtBillingAmtStatus.Rows(0)("REFUNDAMT"))) - Convert.ToDecimal(IIf(IsDBNull(dtBillingAmtStatusOp.Rows(0)("RFN_RATE")), 0, dtBillingAmtStatusOp.Rows(0)("RFN_RATE"))), CType(hidDecimalCount.Value, Integer))
                            End If



                            ' A cap applies only when part of the amount is used up but some
                            ' remains. The typed net amount must not exceed it: with 400 left,
                            ' entering 450 is rejected. When nothing has been used, no cap is
                            ' applied here. When nothing remains, the item is blocked as already
                            ' saved.
                            If (CDec(FormatNumber(Convert.ToDecimal(hdfNet.Value), CType(hidDecimalCount.Value, Integer))) > CDec(FormatNumber(newQuantity, CType(hidDecimalCount.Value, Integer)))) And (newQuantity > 0) Then
                                refundindvadmt = Convert.ToDecimal(CType(rptProcedure.Items(i).FindControl("txtNetAmt"), HtmlInputText).Value)
                                If Convert.ToDecimal(CType(rptProcedure.Items(i).FindControl("txtNetAmt"), HtmlInputText).Value) > newQuantity Then
                                    _genfun.RunScript(Me, "ShowError('Warning','Available amount is  " & newQuantity & " ');", False)
                                    CType(rptProcedure.Items(i).FindControl("chkclose"), CheckBox).Checked = False
                                    CType(rptProcedure.Items(i).FindControl("txtRate"), HtmlInputText).Focus()
                                    Exit Sub

                                End If


                            ElseIf (newQuantity <= 0) Then


                                _genfun.RunScript(Me, "ShowError('Warning','The procedure already saved');", False)
                                CType(rptProcedure.Items(i).FindControl("chkclose"), CheckBox).Checked = False
                                CType(rptProcedure.Items(i).FindControl("txtQty"), HtmlInputText).Focus()
                                Exit Sub

                            End If


                        End If

                    End If
                Next
            End If
            ' Advance refunds are one amount for the whole bill. The net comes from the first row
            ' of the same procedure lookup that LoadProcedure uses, and a missing net counts as
            ' "0".
            If (billtype = "IPA") Or (billtype = "ADV") Then
                Dim dtAdvSettledRefundStatus As New DataTable
                Dim dtTotalA As New DataTable
                Dim totalQty As Decimal = 0
                Dim avlbRate As Decimal = 0

                hdfNet.Value = GetAdvanceNetAmount(_RefundRequestBLL.GetProcedureForrefund(bmcslno, billtype, mhCode))

                ' The available amount is only worked out when LoadProcedure left an item code and
                ' the select-all box is ticked. The code is then replaced by the literal "ADV",
                ' which is used for the lookups and for the saved detail row.
                If (Not hdfpdcode.Value = "") And (chkSelAll.Checked = "true") Then
                    hdfpdcode.Value = "ADV"

                    pdcode_dup_tbl = _RefundRequestBLL.CheckDuplicateforRefundRequest(bmcslno, hdfpdcode.Value, mhCode)

                    dtAdvSettledRefundStatus = _RefundRequestBLL.GetProcedurerefundAmountForSave(bmcslno, billtype, hdfpdcode.Value, mhCode)
                    dtTotalA = _RefundRequestBLL.GetTotalQuantityRequested(bmcslno, hdfpdcode.Value, mhCode)

                    If (dtAdvSettledRefundStatus.Rows.Count > 0) Then


                        ' Refunded and settled amounts are added together and taken off the net.
                        ' For example, net 5000, refunded 1000 and settled 500 leave 3500. If no
                        ' row is found, totalQty stays 0.
                        refundamt = Convert.ToDecimal(If(IsDBNull(dtAdvSettledRefundStatus.Rows(0)("REFUNDAMT")), "0", dtAdvSettledRefundStatus.Rows(0)("REFUNDAMT").ToString())) + Convert.ToDecimal(If(IsDBNull(dtAdvSettledRefundStatus.Rows(0)("Settled")), "0", dtAdvSettledRefundStatus.Rows(0)("Settled").ToString()))
                        totalQty = FormatNumber((Convert.ToDouble(Convert.ToDecimal(hdfNet.Value)) - refundamt), CType(hidDecimalCount.Value, Integer))

                    End If
                    If (dtTotalA.Rows.Count > 0) Then

                        ' Amounts already requested are taken off next. With 1000 requested, 3500
                        ' becomes 2500 available.
                        avlbRate = FormatNumber(Convert.ToDecimal(IIf(IsDBNull(dtTotalA.Rows(0)("RFN_RATE")) = True, FormatNumber(0, CType(hidDecimalCount.Value, Integer)), dtTotalA.Rows(0)("RFN_RATE"))), CType(hidDecimalCount.Value, Integer))
                        avlbRate = FormatNumber(totalQty, CType(hidDecimalCount.Value, Integer)) - FormatNumber(avlbRate, CType(hidDecimalCount.Value, Integer))

                    End If

                    Dim totamt As String
                    Dim actualtotamt As String

                    If (dtAdvSettledRefundStatus.Rows.Count > 0) Then

                        actualtotamt = FormatNumber(Convert.ToDecimal(hdfNet.Value), CType(hidDecimalCount.Value, Integer))
                        totamt = FormatNumber(avlbRate, CType(hidDecimalCount.Value, Integer))


                        ' When refunded plus settled equals the full net, the panel is disabled
                        ' and nothing more can be requested.
                        If (Convert.ToDecimal(refundamt) = Convert.ToDecimal(hdfNet.Value)) Then
                            chkSelAll.Checked = False
                            chkSelAll.Disabled = True
                            txtRate.Disabled = True
                            _genfun.RunScript(Me, "ShowError('Warning',' Advance already refunded or settled. Cannot send refund request');", True)
                            Exit Sub

                        ElseIf ((Convert.ToDecimal(hdfNet.Value) > avlbRate) And (avlbRate > 0)) Then

                            ' With part of the advance still free, the typed amount may not exceed
                            ' what is left.
                            If (Convert.ToDecimal(txtRate.Value) > avlbRate) Then

                                _genfun.RunScript(Me, "ShowError('Warning','Available amount is  " & FormatNumber(avlbRate, CType(hidDecimalCount.Value, Integer)) & " ');", False)
                                chkSelAll.Checked = False
                                txtRate.Focus()
                                Exit Sub
                            End If

                        ElseIf (avlbRate <= 0) Then
                            _genfun.RunScript(Me, "ShowError('Warning','Advance refund request already sent');", False)
                            chkSelAll.Checked = False
                            txtRate.Focus()
                            Exit Sub
                        End If

                    End If



                End If

                ' The advance box must be ticked. This also covers the case where the block above
                ' was skipped.
                If chkSelAll.Checked = False Then


                    _genfun.RunScript(Me, "ShowError('Warning','Please check the approval status');", False)
                    chkSelAll.Focus()
                    Exit Sub

                End If

                ' Zero is rejected only as the exact text "0" or the zero formatted to the
                ' hospital's decimal places. Other spellings of zero are caught by neither test.
                If txtRate.Value = FormatNumber(0, CType(hidDecimalCount.Value, Integer)) Or txtRate.Value = "0" Then
                    _genfun.RunScript(Me, "ShowError('Warning','Amount cannot be zero');", False)
                    txtRate.Focus()
                    Exit Sub

                End If

                ' The cap shown in the message is the available amount worked out above. If that
                ' block was skipped, the cap is zero and any positive amount is rejected.
                hdfactualiparate.Value = FormatNumber(avlbRate, CType(hidDecimalCount.Value, Integer))
                If (hdfactualiparate.Value = "") Then
                    hdfactualiparate.Value = FormatNumber(0, CType(hidDecimalCount.Value, Integer))
                End If

                If Convert.ToDecimal(txtRate.Value) > Convert.ToDecimal(hdfactualiparate.Value) Then

                    _genfun.RunScript(Me, "ShowError('Warning','The rate should be less than actual rate  " & hdfactualiparate.Value & ".');", False)
                    txtRate.Focus()
                    Exit Sub

                End If

            End If


            Dim refhead As New RefundRequestDto
            refhead.OuCode = oucode
            ' Today's date is formatted and parsed back to give a midnight Date. Concatenating it
            ' with the time of day turns it into text for RfdDate.
            Dim systemDate As String = DateTime.Today.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
            _genfun.ConvertToDate(systemDate, refundDate, "dd/MM/yyyy")
            refhead.RfdDate = refundDate & " " & TimeOfDay.ToString("h:mm:ss tt")
            refhead.RfcType = billtype
            refhead.PTNo = ptno
            refhead.IPNo = ipno
            refhead.USCode = userCode
            refhead.RfcCancel = "N"
            refhead.mhCode = mhCode
            refhead.RfModuleNo = bmcslno
            ' Apostrophes are removed from the remark before it is stored.
            refhead.Remark = txtRemark.Value.Replace("'", "")
            ' The header records the mode picked for the refund, not the bill's original mode held
            ' in cacr.
            refhead.cacr = cmbcacr.SelectedValue
            items = New List(Of RefundRequestDtlDto)
            ret = 0
            ' The auto-approve flag read in Page_Load travels with the header to the save call.
            refhead.approved = hfAutoApprove.Value
            ' An advance refund becomes a single detail row with count "001", quantity 1 and the
            ' typed amount as its rate. The item code is whatever hdfpdcode holds, which is "ADV"
            ' when the availability block ran.
            If (billtype = "IPA") Or (billtype = "ADV") Then
                refundDtlDto = New RefundRequestDtlDto
                If chkSelAll.Checked = "true" Then
                    refundDtlDto.RfModuleslNo = bmcslno
                    hdfcount.Value = "001"
                    refundDtlDto.RfModulecnt = hdfcount.Value
                    refundDtlDto.pdcode = hdfpdcode.Value
                    refundDtlDto.mhcode = mhCode
                    refundDtlDto.UserCode = userCode
                    refundDtlDto.bmcslno = bmcslno
                    refundDtlDto.qty = CDec(FormatNumber(1, CType(hidDecimalCount.Value, Integer)))
                    If (txtRate.Value = "") Then
                        txtRate.Value = FormatNumber(0, CType(hidDecimalCount.Value, Integer))
                    End If
                    refundDtlDto.rate = FormatNumber(Convert.ToDecimal(txtRate.Value), CType(hidDecimalCount.Value, Integer))
                    ret = CDec(txtRate.Value)
                    refundDtlDto.RfcCancel = "N"
                    items.Add(refundDtlDto)
                    refflag = 1
                End If
            Else
                ' Item bills get one detail row for each ticked repeater row. Blank rate and
                ' quantity are first replaced by formatted zeros.
                For i = 0 To rptProcedure.Items.Count - 1
                    refundDtlDto = New RefundRequestDtlDto
                    If CType(rptProcedure.Items(i).FindControl("chkclose"), CheckBox).Checked = "true" Then
                        refundDtlDto.RfModuleslNo = bmcslno
                        hdfcount.Value = CType(rptProcedure.Items(i).FindControl("hfbmccount"), HtmlInputHidden).Value
                        refundDtlDto.RfModulecnt = hdfcount.Value
                        hdfpdcode.Value = CType(rptProcedure.Items(i).FindControl("hfpdncode"), HtmlInputHidden).Value
                        refundDtlDto.pdcode = hdfpdcode.Value
                        refundDtlDto.mhcode = mhCode
                        refundDtlDto.UserCode = userCode
                        refundDtlDto.bmcslno = bmcslno
                        If (CType(rptProcedure.Items(i).FindControl("txtRate"), HtmlInputText).Value = "") Then
                            CType(rptProcedure.Items(i).FindControl("txtRate"), HtmlInputText).Value = FormatNumber(0, CType(hidDecimalCount.Value, Integer))
                        End If
                        If (CType(rptProcedure.Items(i).FindControl("txtQty"), HtmlInputText).Value = "") Then
                            CType(rptProcedure.Items(i).FindControl("txtQty"), HtmlInputText).Value = FormatNumber(0, CType(hidDecimalCount.Value, Integer))
                        End If
                        refundDtlDto.rate = FormatNumber(Convert.ToDecimal(CType(rptProcedure.Items(i).FindControl("txtRate"), HtmlInputText).Value), CType(hidDecimalCount.Value, Integer))
                        refundDtlDto.qty = FormatNumber(Convert.ToDecimal(CType(rptProcedure.Items(i).FindControl("txtQty"), HtmlInputText).Value), CType(hidDecimalCount.Value, Integer))
                        ' The line total is quantity × rate, for example 2 × 150 = 300. It is
                        ' written back into the row's net amount box.
                        ret = Convert.ToDecimal(CType(rptProcedure.Items(i).FindControl("txtQty"), HtmlInputText).Value) * Convert.ToDecimal(CType(rptProcedure.Items(i).FindControl("txtRate"), HtmlInputText).Value)
                        CType(rptProcedure.Items(i).FindControl("txtNetAmt"), HtmlInputText).Value = FormatNumber(ret, CType(hidDecimalCount.Value, Integer))
                        refundDtlDto.RfcCancel = "N"
                        items.Add(refundDtlDto)
                        refflag = 1
                    End If
                Next

            End If

            ' No detail row was built, which for advances means the box was not ticked, so nothing
            ' is sent to the save call.
            If refflag = 0 Then
                _genfun.RunScript(Me, "ShowError('Warning','Already refund request is added for this bill');", False)
                rptProcedure.Focus()
                Exit Sub

            End If

            ' The save call returns the new request's serial number. An empty value is treated as
            ' a failed save.
            refCode = _RefundRequestBLL.SaveRefundRequest(refhead, items)
            hfrrcslno.Value = refCode


            ' After a successful save, the print button is shown and the remark is cleared. The
            ' repeater is then emptied by LoadProcedure(True) and the user is asked about
            ' printing.
            If hfrrcslno.Value <> "" Then
                RunScript("ShowError('Info','Data saved successfully')")
                btnPrint.Visible = True


                txtRemark.Value = ""

                ' For OP billing, each ticked row's net box is set to its rate and the row is
                ' unticked before the repeater is cleared.
                If (billtype = "OPR") Then

                    Dim k As Integer
                    For k = 0 To rptProcedure.Items.Count - 1

                        If CType(rptProcedure.Items(k).FindControl("chkclose"), CheckBox).Checked = True Then
                            CType(rptProcedure.Items(k).FindControl("txtNetAmt"), HtmlInputText).Value = CType(rptProcedure.Items(k).FindControl("txtRate"), HtmlInputText).Value
                            CType(rptProcedure.Items(k).FindControl("chkclose"), CheckBox).Checked = False
                        End If

                    Next

                End If

                LoadProcedure(True)
                RunScript(" $('#divconfirmation').text('Do you want to print?'); ShowPrintDialog();")
            Else
                RunScript("ShowError('Info','Data cannot be saved')")
            End If

            ' Only "IPA" clears the advance box after the attempt. "ADV" keeps its state.
            If billtype = "IPA" Then
                chkSelAll.Checked = False

            End If

        Catch ex As Exception
            ' Any unexpected error is logged and the user sees a generic failure message.
            _genfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Error','Data cannot be saved')")
        End Try
    End Sub

    ''' <summary>
    ''' Fills one repeater row. It works out how much of the billed quantity and amount is still
    ''' free after earlier refunds and pending requests, and writes those figures into the row's
    ''' controls that save later reads. It also sets the row's status label.
    ''' </summary>
    Protected Sub rptProcedure_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles rptProcedure.ItemDataBound
        Try

            ' Header, footer and separator items carry no data row and are skipped.
            If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
                Dim _RefundRequestBLL As New RefundRequestBLL

                Dim dssavedAmt As New DataTable
                Dim dsAdvSettledRefundStatus As New DataTable
                Dim checkstatsdata As String = ""
                Dim checknewdtl As String = ""
                Dim newcheckstatus As String = ""
                Dim totalqty As String = "0"
                Dim itemBillType As String = ""
                Dim ratestatus As Decimal = 0
                Dim newQty As Decimal = 0
                Dim repitem As RepeaterItem = e.Item
                Dim disper As String = ""
                Dim cqdisamt As Decimal = 0
                Dim billtotalrate As Decimal = 0
                Dim pdQty As Decimal = 0
                Dim refundQty As Decimal = 0
                Dim cqnetamount As Decimal = 0
                Dim newrate As Decimal = 0
                Dim pdnrate As Decimal = 0
                Dim pdnqty As String = "0"

                ' The settings are fetched again for every bound row so that decimalCount is set
                ' even when binding happens outside Page_Load.
                _hospSettingsDto = _HospitalBll.Retrieve(_criteria)(0)
                If _hospSettingsDto.HospitalDecimal <> "" Then
                    decimalCount = Convert.ToDecimal(_hospSettingsDto.HospitalDecimal)
                Else
                    decimalCount = 2
                End If
                hidDecimalCount.Value = CType(decimalCount, String)

                Dim dvRefundProcedure As DataRowView = e.Item.DataItem

                If dvRefundProcedure.Row("BillType").ToString() = "" Then
                    itemBillType = ""
                Else
                    itemBillType = dvRefundProcedure.Row("BillType").ToString()
                End If
                ' hdfpdcode and the other page-level hidden fields are overwritten for each row.
                ' After binding they hold the last row's values, which save later posts back and
                ' uses.
                If dvRefundProcedure.Row("PD_CODE").ToString() = "" Then
                    hdfpdcode.Value = ""
                Else : hdfpdcode.Value = dvRefundProcedure.Row("PD_CODE").ToString()

                End If
                If dvRefundProcedure.Row("pcc_type").ToString() = "" Then
                    hdpccType.Value = ""
                Else
                    hdpccType.Value = dvRefundProcedure.Row("pcc_type").ToString()
                End If

                If IsDBNull(dvRefundProcedure.Row("bmc_scoll")) Then
                    hdbmcsol.Value = ""
                Else : hdbmcsol.Value = dvRefundProcedure.Row("bmc_scoll").ToString()

                End If
                If IsDBNull(dvRefundProcedure.Row("BDC_RADACCEPTED")) Then
                    hdradaccepted.Value = ""
                Else
                    hdradaccepted.Value = dvRefundProcedure.Row("BDC_RADACCEPTED").ToString()
                End If

                ' pdnqty keeps the originally billed quantity. totalqty starts with the same value
                ' and is then reduced by refunds and requests.
                If IsDBNull(dvRefundProcedure.Row("PDN_QTY")) Then
                    pdnqty = "0"

                Else
                    pdnqty = dvRefundProcedure.Row("PDN_QTY").ToString()
                End If



                If IsDBNull(dvRefundProcedure.Row("PDN_QTY")) Then
                    totalqty = "0"

                Else
                    totalqty = dvRefundProcedure.Row("PDN_QTY").ToString()
                End If

                ' A null or zero rate is stored as a formatted zero. Comparing ToString() with 0
                ' makes VB convert the text to a number.
                If IsDBNull(dvRefundProcedure.Row("PDN_RATE")) OrElse dvRefundProcedure.Row("PDN_RATE").ToString() = 0 Then
                    hdfrate.Value = FormatNumber(0, CType(hidDecimalCount.Value, Integer))
                Else
                    hdfrate.Value = FormatNumber(dvRefundProcedure.Row("PDN_RATE"), CType(hidDecimalCount.Value, Integer))

                End If


                If IsDBNull(dvRefundProcedure.Row("BMN_DISPER")) Then
                    disper = FormatNumber(0, CType(hidDecimalCount.Value, Integer))
                Else
                    disper = FormatNumber(dvRefundProcedure.Row("BMN_DISPER").ToString(), CType(hidDecimalCount.Value, Integer))
                End If

                If IsDBNull(dvRefundProcedure.Row("BMN_NETAMT")) Then
                    cqnetamount = CDec(FormatNumber(0, CType(hidDecimalCount.Value, Integer)))
                Else
                    cqnetamount = CDec(FormatNumber(dvRefundProcedure.Row("BMN_NETAMT").ToString(), CType(hidDecimalCount.Value, Integer)))


                End If
                Dim bmccnt As String = ""


                ' Rows without a line count use "001", the same count that advance details are
                ' saved with.
                If IsDBNull(dvRefundProcedure.Row("BMC_CNT")) Then
                    bmccnt = "001"
                Else
                    bmccnt = dvRefundProcedure.Row("BMC_CNT").ToString()
                End If



                Dim finalbillingamount As Decimal = 0
                Dim totalrefundamount As Decimal = 0
                Dim taxAmount As Decimal = 0
                Dim itemRefundAmount As Decimal = 0
                Dim newrate1 As Decimal = 0
                Dim decrate As Decimal = 0


                Dim _billingBll As New BillingBLL

                If billtype = "BIL" Then ' Billing  


                    If disper <> "" Then
                        ' This is the percentage part of the full line, even though it is named
                        ' taxAmount. For example, rate 100 × quantity 4 × 10 / 100 gives 40.
                        taxAmount = (((Convert.ToDecimal(hdfrate.Value) * Convert.ToDecimal(totalqty)) * Convert.ToDecimal(disper)) / 100)
                    Else
                        taxAmount = 0
                    End If

                    ' BDN_REFUNDAMT is the amount already refunded for this exact item line.
                    dsAdvSettledRefundStatus = _billingBll.GetRefundedQuantityRequested(bmcslno, hdfpdcode.Value, bmccnt, mhCode)

                    If (dsAdvSettledRefundStatus.Rows.Count > 0) Then
                        totalrefundamount = Convert.ToDecimal(IIf(IsDBNull(dsAdvSettledRefundStatus.Rows(0)("BDN_REFUNDAMT")) = True, "0", dsAdvSettledRefundStatus.Rows(0)("BDN_REFUNDAMT")))

                        If (totalrefundamount > 0) Then
                            ' Without a percentage, the refunded amount converts straight to
                            ' units. For example, 200 / rate 100 gives 2, so 4 − 2 leaves 2. A
                            ' zero rate makes the division throw, and the Catch leaves the row
                            ' partly filled.
                            If taxAmount = 0 Then
                                refundQty = totalrefundamount / Convert.ToDecimal(hdfrate.Value)
                                pdQty = Convert.ToDecimal(totalqty) - refundQty

                            Else
                                ' With a percentage, the refunded share of it is removed as well.
                                ' For example, net 360, refunded 90 and percentage part 40 give
                                ' cal 4, decrate 10 and newrate1 = 360 + 40 − 100 = 300, which is
                                ' 3 units at rate 100.
                                If (cqnetamount - totalrefundamount > 0) Then
                                    Dim cal As Decimal = cqnetamount / totalrefundamount
                                    decrate = (taxAmount / cal)
                                    newrate1 = cqnetamount + taxAmount - (totalrefundamount + decrate)
                                Else : newrate1 = cqnetamount - totalrefundamount
                                End If
                                If newrate1 > 0 Then
                                    pdQty = newrate1 / Convert.ToDecimal(hdfrate.Value)


                                End If

                            End If

                        Else : pdQty = Convert.ToDecimal(totalqty)

                        End If


                    End If
                    If pdQty > 0 Then
                        totalqty = pdQty
                    Else : totalqty = 0
                    End If


                    dssavedAmt = _billingBll.GetTotalQuantityRequested(bmcslno, hdfpdcode.Value, bmccnt, mhCode, "")
                    Dim avlbamt As Decimal = 0
                    If (dssavedAmt.Rows.Count > 0) Then
                        ratestatus = Convert.ToDecimal(IIf(IsDBNull(dssavedAmt.Rows(0)("RFN_RATE")) = True, "0", dssavedAmt.Rows(0)("RFN_RATE")))

                        If (ratestatus > 0) Then
                            ' Requested amounts are turned into units and taken off. For example,
                            ' 3 units with 100 requested at rate 100 leave 2. The result is never
                            ' allowed below zero.
                            newQty = totalqty - (ratestatus / Convert.ToDecimal(hdfrate.Value))
                            If newQty < 0 Then
                                newQty = 0
                            End If

                        Else
                            newQty = CType(totalqty, Decimal)
                        End If

                        ' Quantities are shown with two decimals whatever the hospital's decimal
                        ' setting is.
                        totalqty = FormatNumber(totalqty, 2)
                        newQty = FormatNumber(newQty, 2)
                        Dim cqtotal As HtmlTableCell = e.Item.FindControl("tdItemQty")
                        cqtotal.InnerText = FormatNumber(newQty, 2)
                        ' Save reads this hidden value as the remaining quantity when deciding
                        ' whether the row is already fully requested.
                        CType(e.Item.FindControl("hfqtyactual"), HtmlInputHidden).Value = newQty
                        CType(e.Item.FindControl("txtQty"), HtmlInputText).Value = FormatNumber(newQty, 2)
                        ' The free amount is billed quantity × net amount minus requested and
                        ' refunded amounts. Only when both it and the free quantity are positive
                        ' is a reduced per-unit rate worked out.
                        avlbamt = ((Convert.ToDecimal(pdnqty) * cqnetamount) - (ratestatus + totalrefundamount))
                        If (avlbamt > 0) And (newQty > 0) Then

                            ' The per-unit rate for what is left is the billed value minus
                            ' requested, refunded and removed percentage, divided by the remaining
                            ' quantity. It is stored in hfpdnrate. The visible rate and hfNtrate
                            ' keep the original rate.
                            newrate = ((Convert.ToDecimal(pdnqty) * Convert.ToDecimal(hdfrate.Value)) - ((ratestatus + totalrefundamount) + decrate)) / FormatNumber(newQty, 2)

                            CType(e.Item.FindControl("txtRate"), HtmlInputText).Value = FormatNumber(hdfrate.Value, CType(hidDecimalCount.Value, Integer))
                            CType(e.Item.FindControl("hfNtrate"), HtmlInputHidden).Value = hdfrate.Value

                            CType(e.Item.FindControl("hfpdnrate"), HtmlInputHidden).Value = FormatNumber(newrate, CType(decimalCount, Integer))
                            pdnrate = FormatNumber(newrate, CType(decimalCount, Integer))

                        Else
                            CType(e.Item.FindControl("txtRate"), HtmlInputText).Value = FormatNumber(Convert.ToDecimal(hdfrate.Value), CType(decimalCount, Integer))
                            CType(e.Item.FindControl("hfpdnrate"), HtmlInputHidden).Value = FormatNumber(Convert.ToDecimal(hdfrate.Value), CType(decimalCount, Integer))


                            pdnrate = FormatNumber(Convert.ToDecimal(hdfrate.Value), CType(decimalCount, Integer))
                        End If

                        If disper = "" Then
                            disper = 0
                        End If
                        ' If nothing was taken off the row, the figure already in the discount box
                        ' is kept. Otherwise the percentage is applied to the remaining quantity:
                        ' 2 × 100 × 10 / 100 gives 20.
                        If Val(pdnqty) = Val(newQty) And Val(hdfrate.Value) = Val(CType(e.Item.FindControl("txtRate"), HtmlInputText).Value) Then

                            cqdisamt = CType(FormatNumber(Val(CType(e.Item.FindControl("txtDescAmt"), HtmlInputText).Value), CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False), Decimal)
                        Else
                            cqdisamt = CType(FormatNumber(newQty, 2) * Convert.ToDecimal(hdfrate.Value) * Convert.ToDecimal(disper) / 100, Decimal)
                        End If

                        ' The net amount is remaining quantity × rate minus that figure. For
                        ' example, 200 − 20 gives 180.
                        billtotalrate = CType(FormatNumber(newQty, 2) * Convert.ToDecimal(hdfrate.Value), Decimal)
                        finalbillingamount = billtotalrate - cqdisamt
                        cqtotal.Disabled = True
                        CType(e.Item.FindControl("txtDescAmt"), HtmlInputText).Value = FormatNumber(cqdisamt, CType(decimalCount, Integer))
                        CType(e.Item.FindControl("txtNetAmt"), HtmlInputText).Value = FormatNumber(finalbillingamount, CType(decimalCount, Integer))

                    Else
                        ' With no requested-amount row, the quantity left after refunds is shown.
                        ' Both branches compute the percentage over that quantity in the same way.
                        CType(e.Item.FindControl("hfqtyactual"), HtmlInputHidden).Value = FormatNumber(Convert.ToDecimal(totalqty), 2)
                        CType(e.Item.FindControl("txtQty"), HtmlInputText).Value = FormatNumber(Convert.ToDecimal(totalqty), 2)
                        Dim tdcoltotal As HtmlTableCell = e.Item.FindControl("tdItemQty")
                        tdcoltotal.InnerText = Convert.ToDecimal(totalqty)
                        If (Val(CType(e.Item.FindControl("txtQty"), HtmlInputText).Value) = Val(CType(e.Item.FindControl("hfqtyactual"), HtmlInputHidden).Value)) And (Val(hdfrate.Value) = Val(CType(e.Item.FindControl("txtRate"), HtmlInputText).Value)) Then

                            cqdisamt = (Convert.ToDecimal(totalqty) * Convert.ToDecimal(hdfrate.Value) * Convert.ToDecimal(disper)) / 100
                        Else

                            cqdisamt = (Convert.ToDecimal(totalqty) * Convert.ToDecimal(hdfrate.Value) * Convert.ToDecimal(disper)) / 100
                        End If
                        billtotalrate = Convert.ToDecimal(totalqty) * Convert.ToDecimal(hdfrate.Value)
                        finalbillingamount = billtotalrate - cqdisamt
                        tdcoltotal.Disabled = True
                        CType(e.Item.FindControl("txtDescAmt"), HtmlInputText).Value = FormatNumber(cqdisamt, CType(decimalCount, Integer))
                        CType(e.Item.FindControl("txtNetAmt"), HtmlInputText).Value = FormatNumber(finalbillingamount, CType(decimalCount, Integer))
                    End If


                End If

                ' Advance types use the same unit arithmetic without the percentage adjustment.
                ' totalqty takes pdQty even when no refund row exists, in which case it becomes 0.
                If (billtype = "IPA" Or billtype = "ADV") Then

                    dsAdvSettledRefundStatus = _billingBll.GetRefundedQuantityRequested(bmcslno, hdfpdcode.Value, bmccnt, mhCode)


                    If (dsAdvSettledRefundStatus.Rows.Count > 0) Then
                        itemRefundAmount = Convert.ToDecimal(IIf(IsDBNull(dsAdvSettledRefundStatus.Rows(0)("BDN_REFUNDAMT")) = True, "0", dsAdvSettledRefundStatus.Rows(0)("BDN_REFUNDAMT")))
                        If (itemRefundAmount > 0) Then
                            refundQty = itemRefundAmount / Convert.ToDecimal(hdfrate.Value)
                            pdQty = Convert.ToDecimal(totalqty) - refundQty
                        Else : pdQty = Convert.ToDecimal(totalqty)

                        End If
                    End If
                    totalqty = pdQty


                    dssavedAmt = _billingBll.GetTotalQuantityRequested(bmcslno, hdfpdcode.Value, bmccnt, mhCode, "")
                    If (dssavedAmt.Rows.Count > 0) Then
                        ratestatus = Convert.ToDecimal(IIf(IsDBNull(dssavedAmt.Rows(0)("RFN_RATE")) = True, "0", dssavedAmt.Rows(0)("RFN_RATE")))

                        If (ratestatus > 0) Then
                            ' Unlike the "BIL" path, the remaining quantity here is not kept from
                            ' going below zero.
                            newQty = totalqty - (ratestatus / Convert.ToDecimal(hdfrate.Value))
                        Else : newQty = CType(totalqty, Decimal)
                        End If

                        Dim tdcoltotal As HtmlTableCell = e.Item.FindControl("tdItemQty")
                        tdcoltotal.InnerText = newQty

                        CType(e.Item.FindControl("hfqtyactual"), HtmlInputHidden).Value = newQty
                        CType(e.Item.FindControl("txtQty"), HtmlInputText).Value = newQty
                        If disper = "" Then
                            disper = 0
                        End If
                        cqdisamt = (newQty * Convert.ToDecimal(hdfrate.Value) * Convert.ToDecimal(disper)) / 100
                        billtotalrate = newQty * Convert.ToDecimal(hdfrate.Value)
                        finalbillingamount = billtotalrate - cqdisamt
                        tdcoltotal.Disabled = True
                        CType(e.Item.FindControl("txtDescAmt"), HtmlInputText).Value = FormatNumber(cqdisamt, CType(decimalCount, Integer))
                        CType(e.Item.FindControl("txtNetAmt"), HtmlInputText).Value = FormatNumber(finalbillingamount, CType(decimalCount, Integer))
                    Else
                        CType(e.Item.FindControl("hfqtyactual"), HtmlInputHidden).Value = FormatNumber(Convert.ToDecimal(totalqty), 2)
                        CType(e.Item.FindControl("txtQty"), HtmlInputText).Value = FormatNumber(Convert.ToDecimal(totalqty), 2)
                        Dim cqtotal As HtmlTableCell = e.Item.FindControl("tdItemQty")
                        cqtotal.InnerText = Convert.ToDecimal(totalqty)
                        cqdisamt = Convert.ToDecimal(totalqty) * Convert.ToDecimal(hdfrate.Value) * Convert.ToDecimal(disper) / 100
                        billtotalrate = Convert.ToDecimal(totalqty) * Convert.ToDecimal(hdfrate.Value)
                        finalbillingamount = billtotalrate - cqdisamt

                        cqtotal.Disabled = True
                        CType(e.Item.FindControl("txtDescAmt"), HtmlInputText).Value = FormatNumber(cqdisamt, CType(decimalCount, Integer))
                        CType(e.Item.FindControl("txtNetAmt"), HtmlInputText).Value = FormatNumber(finalbillingamount, CType(decimalCount, Integer))
                    End If

                End If

                ' OP billing treats each line as a single unit of its full net amount. Quantity is
                ' fixed at 1 and cannot be edited.
                If (billtype = "OPR") Then

                    CType(e.Item.FindControl("txtQty"), HtmlInputText).Disabled = True

                    ' For rows with a zero rate or quantity, placeholder 1s are set and the cells
                    ' are disabled. The rate is taken from column 8 of the data row, but it is
                    ' replaced by the net amount a few steps later.
                    If ((hdfrate.Value = 0) Or (totalqty = 0)) Then

                        CType(e.Item.FindControl("txtQty"), HtmlInputText).Value = "1"
                        CType(e.Item.FindControl("txtRate"), HtmlInputText).Value = "1"
                        CType(e.Item.FindControl("hfpdquantity"), HtmlInputHidden).Value = "1"
                        CType(e.Item.FindControl("hfpdnrate"), HtmlInputHidden).Value = "1"
                        CType(e.Item.FindControl("txtQty"), HtmlInputText).Disabled = True
                        Dim TemptdQty As HtmlTableCell = e.Item.FindControl("tdQty")
                        TemptdQty.Disabled = True
                        Dim TempRate As HtmlTableCell = e.Item.FindControl("tdRate")
                        TempRate.Disabled = True

                        Dim TItemQty As HtmlTableCell = e.Item.FindControl("tdItemQty")
                        TItemQty.InnerText = "1"
                        TItemQty.Disabled = True
                        CType(e.Item.FindControl("txtRate"), HtmlInputText).Value = FormatNumber(dvRefundProcedure.Row(8).ToString(), CType(decimalCount, Integer))
                        CType(e.Item.FindControl("txtDescAmt"), HtmlInputText).Disabled = True
                    End If

                    CType(e.Item.FindControl("txtQty"), HtmlInputText).Value = "1"
                    Dim cqstatus As HtmlTableCell = e.Item.FindControl("status")
                    cqstatus.InnerText = "Billed"
                    If disper = "" Then
                        disper = 0
                    End If
                    ' The rate box shows the line's net amount. The percentage is applied to it:
                    ' net 500 at 10 gives 50 off and 450 net.
                    CType(e.Item.FindControl("txtRate"), HtmlInputText).Value = CType(cqnetamount, String)
                    cqdisamt = (cqnetamount * Convert.ToDecimal(disper)) / 100
                    finalbillingamount = cqnetamount - cqdisamt

                    Dim totalqtytd As HtmlTableCell = e.Item.FindControl("tdItemQty")
                    totalqtytd.Disabled = True
                    CType(e.Item.FindControl("txtDescAmt"), HtmlInputText).Value = FormatNumber(cqdisamt, CType(decimalCount, Integer))
                    CType(e.Item.FindControl("txtNetAmt"), HtmlInputText).Value = FormatNumber(finalbillingamount, CType(decimalCount, Integer))
                    CType(e.Item.FindControl("txtDescAmt"), HtmlInputText).Disabled = True

                    ' A remaining quantity of 1 keeps these rows from being reported as already
                    ' requested by the save checks.
                    CType(e.Item.FindControl("hfqtyactual"), HtmlInputHidden).Value = "1"

                End If


                If (billtype <> "OPR") Then
                    ' Items of type "L" take their status from the collection flag plus two
                    ' lookups. Collection status "Y" gives "Result Updated" or "Sample Accepted"
                    ' depending on whether a result was entered. Status "N" gives "Sample
                    ' Collected" or "Result updated". Other combinations leave the label as it
                    ' was.
                    If (hdpccType.Value = "L") Then
                        If (hdbmcsol.Value = "Y") Then
                            checkstatsdata = _billingBll.CheckSampleCollectionStatus(hdfpdcode.Value, bmcslno, mhCode, bmccnt)
                            checknewdtl = _billingBll.CheckTestEnteredStatus(bmcslno, hdfpdcode.Value, bmccnt)

                            If (checkstatsdata = "Y") Then
                                If (checknewdtl = "Y") Then
                                    CType(repitem.FindControl("lblstatus"), Label).Text = "Result Updated"
                                Else
                                    CType(repitem.FindControl("lblstatus"), Label).Text = "Sample Accepted"
                                End If
                            ElseIf checkstatsdata = "N" And checknewdtl = "N" Then
                                CType(repitem.FindControl("lblstatus"), Label).Text = "Sample Collected"
                            ElseIf checkstatsdata = "N" And checknewdtl = "Y" Then
                                CType(repitem.FindControl("lblstatus"), Label).Text = "Result updated"
                            End If
                        ElseIf (hdbmcsol.Value = "N") Then
                            CType(repitem.FindControl("lblstatus"), Label).Text = "Sample Collection Pending"
                        End If
                    ElseIf (hdpccType.Value = "R") Then
                        newcheckstatus = _billingBll.CheckScanEnteredStatus(bmcslno, hdfpdcode.Value, bmccnt)
                        If (hdradaccepted.Value = "Y") Then
                            If (newcheckstatus = "Y") Then
                                CType(repitem.FindControl("lblstatus"), Label).Text = "Result updated"
                            Else
                                CType(repitem.FindControl("lblstatus"), Label).Text = "Accepted"
                            End If

                        ElseIf (hdradaccepted.Value = "N") Then
                            If (newcheckstatus = "Y") Then
                                CType(repitem.FindControl("lblstatus"), Label).Text = "Result updated"
                            Else
                                CType(repitem.FindControl("lblstatus"), Label).Text = "Pending"
                            End If
                        End If
                    Else : CType(repitem.FindControl("lblstatus"), Label).Text = "Billed"
                    End If
                End If


            End If

        Catch ex As Exception
            _genfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' With FromSave False it loads the bill's items: item bills are bound to the repeater, and
    ''' advance bills fill the advance panel from the first row. With FromSave True it only empties
    ''' the repeater and hides the advance panel, as save does after success.
    ''' </summary>
    Private Sub LoadProcedure(ByVal FromSave As Boolean)
        Try
            Dim _refundrequestBll As New RefundRequestBLL
            Dim ds As New DataTable

            _hospSettingsDto = _HospitalBll.Retrieve(_criteria)(0)
            If _hospSettingsDto.HospitalDecimal <> "" Then
                decimalCount = Convert.ToDecimal(_hospSettingsDto.HospitalDecimal)
            Else
                decimalCount = 2
            End If
            hidDecimalCount.Value = CType(decimalCount, String)

            Try

                If Not FromSave Then
                    ds = _refundrequestBll.GetProcedureForrefund(bmcslno, billtype, mhCode)

                    ' An empty result, or no table at all, goes to the binding below, so the
                    ' repeater simply shows no rows.
                    If Not ds Is Nothing AndAlso ds.Rows.Count > 0 Then
                        If IsDBNull(ds.Rows(0)("BM_NO")) Then
                            hfbillno.Value = ""
                        Else
                            hfbillno.Value = ds.Rows(0)("BM_NO").ToString()
                        End If

                        ' Advance bills set the data source but never call DataBind here, so the
                        ' repeater's row handler does not run for them.
                        rptProcedure.DataSource = ds


                        If billtype = "IPA" Or billtype = "ADV" Then

                            lblBillNo.Value = ds.Rows(0)("BM_NO").ToString()
                            lblProcedure.Value = ds.Rows(0)("PDC_DESC").ToString()
                            hdfcount.Value = ds.Rows(0)("BMC_CNT").ToString()
                            hdfpdcode.Value = ds.Rows(0)("PD_CODE").ToString()
                            lblTotalAdvAmount.Value = FormatNumber(ds.Rows(0)("BMN_NETAMT").ToString(), CType(hidDecimalCount.Value, Integer))
                            Dim dispalyRefundamt As Decimal = 0
                            Dim TotalAvlAmount As Decimal = 0
                            Dim pdcode_dup_tbl As New DataTable
                            Dim dtDispalyedtotalAvlAmount As DataTable
                            ' The available advance is worked out the same way as in save: net
                            ' minus refunded and settled, then minus amounts already requested.
                            hdfNet.Value = GetAdvanceNetAmount(ds)
                            pdcode_dup_tbl = _refundrequestBll.CheckDuplicateforRefundRequest(bmcslno, hdfpdcode.Value, mhCode)
                            Dim istSettledOrRefundAmount As New DataTable
                            istSettledOrRefundAmount = _refundrequestBll.GetProcedurerefundAmountForSave(bmcslno, billtype, hdfpdcode.Value, mhCode)

                            dtDispalyedtotalAvlAmount = _refundrequestBll.GetTotalQuantityRequested(bmcslno, "ADV", mhCode)

                            If (istSettledOrRefundAmount.Rows.Count > 0) Then


                                ' If no refunded or settled row is found, the displayed remainder
                                ' stays 0 and the available amount becomes minus the requested
                                ' total.
                                refundamt = Convert.ToDecimal(If(IsDBNull(istSettledOrRefundAmount.Rows(0)("REFUNDAMT")), "0", istSettledOrRefundAmount.Rows(0)("REFUNDAMT").ToString())) + Convert.ToDecimal(If(IsDBNull(istSettledOrRefundAmount.Rows(0)("Settled")), "0", istSettledOrRefundAmount.Rows(0)("Settled").ToString()))
                                dispalyRefundamt = FormatNumber((Convert.ToDouble(Convert.ToDecimal(hdfNet.Value)) - refundamt), CType(hidDecimalCount.Value, Integer))

                            End If


                            If dtDispalyedtotalAvlAmount.Rows.Count > 0 Then

                                TotalAvlAmount = FormatNumber(Convert.ToDecimal(IIf(IsDBNull(dtDispalyedtotalAvlAmount.Rows(0)("RFN_RATE")) = True, FormatNumber(0, CType(hidDecimalCount.Value, Integer)), dtDispalyedtotalAvlAmount.Rows(0)("RFN_RATE"))), CType(hidDecimalCount.Value, Integer))
                                TotalAvlAmount = FormatNumber(dispalyRefundamt, CType(hidDecimalCount.Value, Integer)) - FormatNumber(TotalAvlAmount, CType(hidDecimalCount.Value, Integer))
                            End If

                            ' The available amount is shown, used to prefill the amount box, and
                            ' kept in hdfactualiparate as the cap for client-side checks.
                            lblAvaAmount.Value = FormatNumber(TotalAvlAmount, CType(hidDecimalCount.Value, Integer))
                            txtRate.Value = FormatNumber(TotalAvlAmount, CType(hidDecimalCount.Value, Integer))
                            hdfactualiparate.Value = txtRate.Value

                            Dim newActualitemAmts As String
                            Dim newRefunAmt As String

                            If (istSettledOrRefundAmount.Rows.Count > 0) And (Not FromSave) Then


                                newActualitemAmts = FormatNumber(Convert.ToDecimal(hdfNet.Value), CType(hidDecimalCount.Value, Integer))
                                newRefunAmt = FormatNumber(TotalAvlAmount, CType(hidDecimalCount.Value, Integer))

                                ' An advance that is fully refunded or settled has its controls
                                ' disabled on first load, so no request can be entered.
                                If (Convert.ToDecimal(refundamt) = Convert.ToDecimal(hdfNet.Value)) Then
                                    chkSelAll.Checked = False
                                    chkSelAll.Disabled = True
                                    txtRate.Disabled = True
                                    _genfun.RunScript(Me, "ShowError('Warning',' Advance already refunded or settled. Cannot send refund request');", True)
                                    Exit Sub

                                ElseIf ((Convert.ToDecimal(hdfNet.Value) > TotalAvlAmount) And (TotalAvlAmount > 0)) Then


                                    If (Convert.ToDecimal(txtRate.Value) > TotalAvlAmount) Then

                                        _genfun.RunScript(Me, "ShowError('Warning','Available amount is  " & FormatNumber(TotalAvlAmount, CType(hidDecimalCount.Value, Integer)) & " ');", False)
                                        chkSelAll.Checked = False
                                        txtRate.Focus()
                                        Exit Sub
                                    End If

                                ElseIf (TotalAvlAmount <= 0) Then

                                    _genfun.RunScript(Me, "ShowError('Warning','Advance refund request already sent');", True)
                                    chkSelAll.Checked = False
                                    chkSelAll.Disabled = True
                                    txtRate.Disabled = True
                                    Exit Sub
                                End If

                            End If


                        Else

                            ' Binding item bills runs rptProcedure_ItemDataBound once for each
                            ' row, before focus moves to the remarks box.
                            rptProcedure.DataBind()
                            txtRemark.Focus()
                        End If

                    Else
                        rptProcedure.DataSource = ds
                        rptProcedure.DataBind()
                    End If

                Else
                    AdvanceDiv.Visible = False
                    rptProcedure.DataSource = Nothing
                    rptProcedure.DataBind()
                End If
            Catch ex As Exception
                ' Failures while loading are logged and the user is told the results could not be
                ' loaded. The outer Catch only logs, for example when the settings lookup fails.
                _genfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
                RunScript("ShowError('Error','Failed to load results');")
                Exit Sub
            Finally

            End Try
        Catch ex As Exception
            _genfun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first row's BMN_NETAMT as text. It returns "0" when the table is Nothing, has no
    ''' rows or holds DBNull, so callers can always pass the result to Convert.ToDecimal.
    ''' </summary>
    Private Function GetAdvanceNetAmount(ByVal dtAdvance As DataTable) As String
        If dtAdvance IsNot Nothing AndAlso dtAdvance.Rows.Count > 0 AndAlso Not IsDBNull(dtAdvance.Rows(0)("BMN_NETAMT")) Then
            Return dtAdvance.Rows(0)("BMN_NETAMT").ToString()
        End If
        Return "0"
    End Function

    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            ' When asked, the script is wrapped so that it runs once the document is ready.
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ' ScriptManager skips a second block registered with the same type and key. A timestamp
        ' plus a random number gives each call its own key, so several messages sent in the same
        ' request are all emitted.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), Now.ToString("yyyyMMddHHmmss") & CStr(Rnd(1500)), Script, True)
    End Sub


End Class
