<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The site as a browser sees it, started by start.sh on 127.0.0.1:8088: one session, the page's
''' sample links and its Save postback; and the database behind it, reloaded from db/ for each test.
''' </summary>
Public Class Site
    Public Const Base As String = "http://127.0.0.1:8088"
    ''' <summary>
    ''' Every sample link starts from this page address with its fixed unit and module parameters.
    ''' </summary>
    Public Const Page As String = "/Collection/RefundRequestView.aspx?oucode=OU1&Cmodule=NS&module=Billing"
    ''' <summary>
    ''' Each link carries the bill's serial, number, patient, type, amount, payment type (cacr) and
    ''' date. Tests change a link with Replace, for example cacr=C to cacr=I.
    ''' </summary>
    Public Const InPatientBill As String = Page & "&bmcslno=IP1001&bmno=BL/1001&Pt_No=PT100&billtype=Billing&amount=1320&cacr=C&ipno=IP100&patientCollected=1320&billDate=10/12/2026"
    Public Const CreditBill As String = Page & "&bmcslno=IP1002&bmno=BL/1002&Pt_No=PT200&billtype=Billing&amount=500&cacr=R&ipno=IP090&patientCollected=0&billDate=24/11/2026"
    Public Const OutPatientBill As String = Page & "&bmcslno=OP5001&bmno=OP/5001&Pt_No=PT300&billtype=OP%20Billing&amount=350&cacr=C&ipno=&patientCollected=350&billDate=12/12/2026"
    Public Const Advance As String = Page & "&bmcslno=AD7001&bmno=AD/7001&Pt_No=PT100&billtype=ADV&amount=1000&cacr=C&ipno=IP100&patientCollected=1000&billDate=08/12/2026"
    ''' <summary>
    ''' The folder two levels above the test binaries is taken as the root that holds db/ and site/.
    ''' </summary>
    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", ".."))
    ''' <summary>
    ''' The site's log. The error test reads only what was appended after it started.
    ''' </summary>
    Public Shared ReadOnly LogFile As String = Path.Combine(Root, "site", "App_Data", "RefundRequest.log")
    Private Const Database As String = "Host=127.0.0.1;Database=cas;Username=cas;Password=cas"

    ''' <summary>
    ''' One cookie container per Site keeps the session cookie across requests, so each Site acts as
    ''' one browser session.
    ''' </summary>
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})

    ''' <summary>The address the last request ended at, after redirects.</summary>
    Public Property LastUrl As String

    ''' <summary>
    ''' Every new Site runs schema.sql and then sample.sql as a single command, resetting the
    ''' database. That shared reset is why the assembly turns off parallel tests.
    ''' </summary>
    Public Sub New()
        Using conn As New NpgsqlConnection(Database), cmd As New NpgsqlCommand(File.ReadAllText(Path.Combine(Root, "db", "schema.sql")) & File.ReadAllText(Path.Combine(Root, "db", "sample.sql")), conn)
            conn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Posts the sign-in form directly without a ReturnUrl. The handler therefore answers with its
    ''' form page, leaving U01 and hoCode in the session.
    ''' </summary>
    Public Shared Function SignedIn(Optional ByVal hoCode As String = "H01") As Site
        Dim site As New Site
        site.Post("/SignIn.aspx", New Dictionary(Of String, String) From {{"UserCode", "U01"}, {"HoCode", hoCode}})
        Return site
    End Function

    Public Function Open(ByVal url As String) As String
        ' .Result blocks on the call. HttpClient follows redirects by default, so the text
        ' returned is that of the final page.
        Return Read(client.GetAsync(Base & url).Result)
    End Function

    Public Function Post(ByVal url As String, ByVal form As Dictionary(Of String, String)) As String
        Return Read(client.PostAsync(Base & url, New FormUrlEncodedContent(form)).Result)
    End Function

    ''' <summary>Presses Save on the page opened from url, with the changes made to its form first; Nothing unchecks a box.</summary>
    Public Function Save(ByVal url As String, ByVal page As String, ByVal changes As Dictionary(Of String, String)) As String
        ' Starts from every field the page would post, so hidden state travels back. Each change
        ' replaces its field, and Nothing only removes it, which is how an unchecked box posts.
        Dim form As Dictionary(Of String, String) = Fields(page)
        For Each change In changes
            form.Remove(change.Key)
            If change.Value IsNot Nothing Then form.Add(change.Key, change.Value)
        Next
        ' Naming btSave in __EVENTTARGET makes ASP.NET handle the postback as a click on that
        ' control.
        form("__EVENTTARGET") = "btSave"
        Return Post(url, form)
    End Function

    Private Function Read(ByVal response As HttpResponseMessage) As String
        ' The URI of the final request after redirects, which is how tests see where a redirect
        ' ended.
        LastUrl = response.RequestMessage.RequestUri.PathAndQuery
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>What the browser would post: enabled inputs, checked boxes and selected options.</summary>
    Public Shared Function Fields(ByVal page As String) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        ' Input tags are scanned by regex, so attributes must be double-quoted. Tags without a
        ' name, or marked disabled, are skipped the way a browser skips them.
        For Each input As Match In Regex.Matches(page, "<input([^>]*)>")
            Dim attributes As Dictionary(Of String, String) = Attrs(input.Groups(1).Value)
            If Not attributes.ContainsKey("name") OrElse attributes.ContainsKey("disabled") Then Continue For
            Dim type As String = If(attributes.ContainsKey("type"), attributes("type"), "text")
            ' Buttons are left out, so only Save's __EVENTTARGET says what posted. An unchecked
            ' checkbox sends nothing.
            If type = "button" OrElse type = "submit" OrElse (type = "checkbox" AndAlso Not attributes.ContainsKey("checked")) Then Continue For
            ' A checked box without a value posts "on", as browsers do. Other inputs without a
            ' value post an empty string.
            form(attributes("name")) = If(attributes.ContainsKey("value"), attributes("value"), If(type = "checkbox", "on", ""))
        Next
        ' Singleline lets .*? run across the lines between a select's tags.
        For Each list As Match In Regex.Matches(page, "<select([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            Dim attributes As Dictionary(Of String, String) = Attrs(list.Groups(1).Value)
            ' Only an option written exactly as selected="selected" value="..." counts. With none,
            ' the group is empty and the field posts empty text.
            Dim selected As Match = Regex.Match(list.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not attributes.ContainsKey("disabled") Then form(attributes("name")) = selected.Groups(1).Value
        Next
        Return form
    End Function

    Private Shared Function Attrs(ByVal tag As String) As Dictionary(Of String, String)
        Dim attributes As New Dictionary(Of String, String)
        ' Reads only double-quoted name="value" pairs. Values are HTML-decoded, so &amp; becomes
        ' &.
        For Each attribute As Match In Regex.Matches(tag, "([\w-]+)=""([^""]*)""")
            attributes(attribute.Groups(1).Value) = WebUtility.HtmlDecode(attribute.Groups(2).Value)
        Next
        Return attributes
    End Function

    ''' <summary>The value that the page shows in the named input, disabled or not.</summary>
    Public Shared Function Value(ByVal page As String, ByVal name As String) As String
        ' The name must be the tag's first attribute. With no match, the value is empty and the
        ' result is empty.
        Dim input As Match = Regex.Match(page, "<input name=""" & Regex.Escape(name) & """[^>]*>")
        Dim attributes As Dictionary(Of String, String) = Attrs(input.Value)
        Return If(attributes.ContainsKey("value"), attributes("value"), "")
    End Function

    ''' <summary>The value of a row's field (rows count from 1).</summary>
    Public Shared Function RowValue(ByVal page As String, ByVal row As Integer, ByVal field As String) As String
        ' Row 1 becomes rptProcedure$ctl01$field, following the two-digit control numbering.
        Return Value(page, "rptProcedure$ctl" & row.ToString("00") & "$" & field)
    End Function

    ''' <summary>The text of a row's cell (tdItemQty, status), tags left out.</summary>
    Public Shared Function RowCell(ByVal page As String, ByVal row As Integer, ByVal cell As String) As String
        ' Matches ids of the form rptProcedure_ctlNN_cell_ plus digits, taking the cell's inner
        ' HTML up to its first </td>.
        Dim td As Match = Regex.Match(page, "id=""rptProcedure_ctl" & row.ToString("00") & "_" & cell & "_\d+""[^>]*>(.*?)</td>", RegexOptions.Singleline)
        Return Regex.Replace(td.Groups(1).Value, "<[^>]*>", "").Trim()
    End Function

    ''' <summary>The messages that the response shows with ShowError, as "Kind: text".</summary>
    Public Shared Function Messages(ByVal page As String) As List(Of String)
        ' Reads every ShowError('Kind','text') call. A text that contains a quote would not match.
        Return Regex.Matches(page, "ShowError\('(\w+)','([^']*)'\)").Cast(Of Match).Select(Function(m) m.Groups(1).Value & ": " & m.Groups(2).Value.Trim()).ToList()
    End Function

    ''' <summary>The rows of sql, whose @p0, @p1, ... take values in order.</summary>
    Public Shared Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Dim table As New DataTable
        ' A new connection on every call; Fill opens and closes it.
        Using conn As New NpgsqlConnection(Database), cmd As New NpgsqlCommand(sql, conn), adapter As New NpgsqlDataAdapter(cmd)
            For i As Integer = 0 To values.Length - 1
                ' Parameters are named p0, p1, ... in the values' order, the same naming the
                ' site's DataAccess uses.
                cmd.Parameters.AddWithValue("p" & i, values(i))
            Next
            adapter.Fill(table)
        End Using
        Return table
    End Function
End Class
