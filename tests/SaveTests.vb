''' <summary>Saving a refund request: what is stored, and each check that Save makes first.</summary>
Public Class SaveTests

    ''' <summary>
    ''' Turns alternating name, value arguments into form changes. A repeated name keeps its last
    ''' value, and an odd count throws on the missing value.
    ''' </summary>
    Private Shared Function Changes(ByVal ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            form(pairs(i)) = pairs(i + 1)
        Next
        Return form
    End Function

    ''' <summary>
    ''' Opens the page again before every save, so each call posts the fields of a freshly loaded
    ''' page rather than those of an earlier response.
    ''' </summary>
    Private Shared Function SaveOn(ByVal site As Site, ByVal url As String, ByVal ParamArray pairs() As String) As String
        Return site.Save(url, site.Open(url), Changes(pairs))
    End Function

    ''' <summary>
    ''' Counts refund_request rows across all bills, so a test can compare totals to prove that
    ''' rejected saves stored nothing.
    ''' </summary>
    Private Shared Function Requests() As Integer
        Return CInt(Site.Query("SELECT COUNT(*) FROM refund_request").Rows(0)(0))
    End Function

    <Fact>
    Public Sub SavesTheCheckedItemsOfAnInPatientBillAndOffersToPrint()
        Dim site As Site = Site.SignedIn()
        ' Rows ctl01 and ctl03 are the first and third items. Every other row keeps its box
        ' unchecked, so only two items are requested.
        Dim saved As String = SaveOn(site, Site.InPatientBill, "rptProcedure$ctl01$chkclose", "on", "rptProcedure$ctl03$chkclose", "on", "txtRemark", "Test's not done")
        Assert.Equal({"Info: Data saved successfully"}, Site.Messages(saved))
        Assert.Contains("ShowPrintDialog();", saved)
        Assert.Contains("id=""btnPrint""", saved)

        Dim head As DataRow = Site.Query("SELECT * FROM refund_request ORDER BY rrc_slno DESC LIMIT 1").Rows(0)
        ' The remark is posted with an apostrophe and expected back without it. rf_module_no is
        ' the URL's bmcslno, and cacr is the URL's payment type.
        Assert.Equal({"BIL", "PT100", "IP100", "U01", "IP1001", "Tests not done", "C", "N"}, {"rfc_type", "pt_no", "ip_no", "us_code", "rf_module_no", "remark", "cacr", "approved"}.Select(Function(c) head(c).ToString()))
        Dim rows As DataTable = Site.Query("SELECT pd_code, rf_module_cnt, rfn_qty, rfn_rate FROM refund_request_dtl WHERE rrc_slno = @p0 ORDER BY rf_module_cnt", head("rrc_slno"))
        ' Rate and quantity are stored apart. GetTotalQuantityRequested later multiplies them, so
        ' the NURS row counts as 2 × 100.00 = 200.00 requested.
        Assert.Equal({"CBC 001 1.00 250.00", "NURS 003 2.00 100.00"}, rows.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)))
    End Sub

    <Fact>
    Public Sub SavesAnAdvanceRefundForTheAmountGiven()
        ' Checking chkSelAll and typing 500.00 requests part of the advance. The stored row uses
        ' pd_code ADV, quantity 1 and the typed amount as its rate.
        Dim saved As String = SaveOn(Site.SignedIn(), Site.Advance, "chkSelAll", "on", "txtRate", "500.00", "txtRemark", "Going home")
        Assert.Equal({"Info: Data saved successfully"}, Site.Messages(saved))
        Dim row As DataRow = Site.Query("SELECT h.rfc_type, d.pd_code, d.rfn_qty, d.rfn_rate FROM refund_request h JOIN refund_request_dtl d ON d.rrc_slno = h.rrc_slno WHERE h.rf_module_no = 'AD7001'").Rows(0)
        Assert.Equal("ADV ADV 1.00 500.00", String.Join(" ", row.ItemArray))
    End Sub

    <Fact>
    Public Sub BillChecksStopTheSave()
        Dim site As Site = Site.SignedIn()
        Dim before As Integer = Requests()
        ' Each save below breaks one more rule than the last. With no row checked, the
        ' approval-status warning comes before the remark warning.
        Assert.Equal({"Warning: Please check the approval status"}, Site.Messages(SaveOn(site, Site.InPatientBill, "txtRemark", "x")))
        Assert.Equal({"Warning: Please enter remarks"}, Site.Messages(SaveOn(site, Site.InPatientBill, "rptProcedure$ctl01$chkclose", "on")))
        Assert.Equal({"Warning: Please enter rate"}, Site.Messages(SaveOn(site, Site.InPatientBill, "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x", "rptProcedure$ctl01$txtRate", "0")))
        Assert.Equal({"Warning: Please enter quantity"}, Site.Messages(SaveOn(site, Site.InPatientBill, "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x", "rptProcedure$ctl01$txtQty", "0")))
        ' The URL marks the bill as cash (cacr=C), so choosing R in cmbcacr is refused.
        Assert.Equal({"Warning: Cash bill can return as cash only"}, Site.Messages(SaveOn(site, Site.InPatientBill, "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x", "cmbcacr", "R")))
        ' The expected text keeps its inner double space exactly, because Messages trims only the
        ' ends.
        Assert.Equal({"Warning: Available amount is  150"}, Site.Messages(SaveOn(site, Site.OutPatientBill, "rptProcedure$ctl02$chkclose", "on", "txtRemark", "x")))
        ' None of the rejected saves above added a request.
        Assert.Equal(before, Requests())
        Assert.Equal({"Info: Data saved successfully"}, Site.Messages(SaveOn(site, Site.OutPatientBill, "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x")))
        ' Saving the same OP row a second time is refused as a duplicate once the first request
        ' exists.
        Assert.Equal({"Warning: The procedure already saved"}, Site.Messages(SaveOn(site, Site.OutPatientBill, "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x")))
        ' A page opened before another request took the rest of the half-refunded X-Ray.
        Dim stale As String = site.Open(Site.InPatientBill)
        ' A fresh page saves what remains of the half-refunded row 2.
        Assert.Equal({"Info: Data saved successfully"}, Site.Messages(SaveOn(site, Site.InPatientBill, "rptProcedure$ctl02$chkclose", "on", "txtRemark", "x")))
        ' Posting the page opened earlier, which still offers the old amount, must also be
        ' refused. This shows that the check is redone against the database when saving.
        Assert.Equal({"Warning: The procedure already saved"}, Site.Messages(site.Save(Site.InPatientBill, stale, Changes("rptProcedure$ctl02$chkclose", "on", "txtRemark", "x"))))
    End Sub

    <Fact>
    Public Sub CreditBillReturnsFollowTheSameBillTypeSetting()
        Dim site As Site = Site.SignedIn()
        ' Under the seeded hospital setting, returning this credit bill as cash (C) is refused.
        Assert.Equal({"Warning: Settled credit bill can return as credit only"}, Site.Messages(SaveOn(site, Site.CreditBill, "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x", "cmbcacr", "C")))
        ' Switching mhc_retassamebilltype off for every hospital brings in the cash-or-credit
        ' rules. The next Site reloads the data, so the change does not reach other tests.
        Site.Query("UPDATE hospital SET mhc_retassamebilltype = @p0", "N")
        Assert.Equal({"Warning: Credit bill can return as cash or credit only"}, Site.Messages(SaveOn(site, Site.CreditBill, "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x", "cmbcacr", "M")))
        Assert.Equal({"Warning: Unsettled credit bill can return as credit only"}, Site.Messages(SaveOn(site, Site.CreditBill, "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x", "cmbcacr", "C")))
        ' Credit (R) is the one choice that passes.
        Assert.Equal({"Info: Data saved successfully"}, Site.Messages(SaveOn(site, Site.CreditBill, "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x", "cmbcacr", "R")))
    End Sub

    <Fact>
    Public Sub RefundTypeRulesFollowTheVisitAndTheAdmission()
        Dim site As Site = Site.SignedIn()
        ' Changing cacr in the URL to O turns the same OP bill into an OP credit bill.
        Dim opCredit As String = Site.OutPatientBill.Replace("cacr=C", "cacr=O")
        Assert.Equal({"Warning: Unsettled OP credit only return as OP credit"}, Site.Messages(SaveOn(site, opCredit, "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x", "cmbcacr", "C")))
        ' Marking every visit's consolidated bill as generated makes the OP credit return fail,
        ' even with no cmbcacr change.
        Site.Query("UPDATE visit SET vsd_billgenerated = @p0", "Y")
        Assert.Equal({"Warning: OP consolidate bill already generated. Bill cannot be return"}, Site.Messages(SaveOn(site, opCredit, "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x")))
        Assert.Equal({"Warning: Complimentary bill can return as complimentary only"}, Site.Messages(SaveOn(site, Site.InPatientBill.Replace("cacr=C", "cacr=M"), "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x", "cmbcacr", "C")))
        ' PT100 is in the ward; PT200, of the credit bill, was discharged on credit.
        Assert.Equal({"Warning: Unsettled inPatient bill only return as inPatient"}, Site.Messages(SaveOn(site, Site.InPatientBill.Replace("cacr=C", "cacr=I"), "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x", "cmbcacr", "C")))
        ' PT200 is discharged, and while the same-type setting is on, the return is refused
        ' outright.
        Assert.Equal({"Warning: Bill Cannot be Return, Patient Discharged"}, Site.Messages(SaveOn(site, Site.CreditBill.Replace("cacr=R", "cacr=I"), "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x")))
        Site.Query("UPDATE hospital SET mhc_retassamebilltype = @p0", "N")
        ' With the setting off, the discharged credit bill may go only as cash or credit, so M is
        ' refused.
        Assert.Equal({"Warning: Credit bill of discharged patient can return as cash or credit only"}, Site.Messages(SaveOn(site, Site.CreditBill.Replace("cacr=R", "cacr=I"), "rptProcedure$ctl01$chkclose", "on", "txtRemark", "x", "cmbcacr", "M")))
        ' The single row comes from the reloaded sample data, so every attempt above was refused.
        Assert.Equal(1, Requests())
    End Sub

    <Fact>
    Public Sub AdvanceChecksStopTheSave()
        Dim site As Site = Site.SignedIn()
        Assert.Equal({"Warning: Amount cannot be zero"}, Site.Messages(SaveOn(site, Site.Advance, "chkSelAll", "on", "txtRate", "0", "txtRemark", "x")))
        ' The seeded advance has 300 settled, so 1000 − 300 leaves 700.00 available and 800 is too
        ' much.
        Assert.Equal({"Warning: Available amount is  700.00"}, Site.Messages(SaveOn(site, Site.Advance, "chkSelAll", "on", "txtRate", "800", "txtRemark", "x")))
        ' Nothing settled, refunded or requested: the amount shown when the page opened is the limit.
        Site.Query("UPDATE advance SET adn_settled = @p0", 0D)
        ' With nothing taken, 1200 is measured against the 1,000.00 amount from the page link.
        Assert.Equal({"Warning: The rate should be less than actual rate  1,000.00."}, Site.Messages(SaveOn(site, Site.Advance, "chkSelAll", "on", "txtRate", "1200", "txtRemark", "x")))
        ' Raising the hidden hdfactualiparate field to 1200 leaves the limit at 1,000.00.
        Assert.Equal({"Warning: The rate should be less than actual rate  1,000.00."}, Site.Messages(SaveOn(site, Site.Advance, "chkSelAll", "on", "txtRate", "1200", "hdfactualiparate", "1200", "txtRemark", "x")))
        Assert.Equal(1, Requests())
    End Sub

    <Fact>
    Public Sub AnErrorThatThePageCatchesIsWrittenToTheLogFile()
        ' Records the log's length first, so only entries written during this test are read.
        Dim before As Long = If(File.Exists(Site.LogFile), New FileInfo(Site.LogFile).Length, 0)
        ' The bill date is given in ISO form instead of the link's day-first form. The page must
        ' catch the failure and render no bill rows.
        Dim page As String = Site.SignedIn().Open(Site.InPatientBill.Replace("billDate=10/12/2026", "billDate=2026-12-10"))
        Assert.DoesNotContain("Complete Blood Count", page)
        ' FileShare.ReadWrite keeps the read from failing if the site has the log open at that
        ' moment.
        Using log As New FileStream(Site.LogFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            log.Seek(before, SeekOrigin.Begin)
            ' Follows AddToLogFile's layout: the method and raw URL on one line, then the
            ' exception text on the next, starting with its type name.
            Assert.Matches("Method : Page_Load , Exception: .*billDate=2026-12-10\r?\nSystem.FormatException", New StreamReader(log).ReadToEnd())
        End Using
    End Sub

End Class
