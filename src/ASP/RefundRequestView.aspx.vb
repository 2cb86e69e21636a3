Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
''' <summary>
''' The page class for RefundRequestView.aspx. It builds the form with the procedure repeater,
''' per-row hidden values, the remark, the refund type and the Save and Print buttons, and assigns
''' each named control to the fields it inherits from Billing_RefundRequestView.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class collection_refundrequestview_aspx
    Inherits Global.Billing_RefundRequestView
    Implements System.Web.SessionState.IRequiresSessionState

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Collection/RefundRequestView.aspx"
        ' The shared fields serve every instance. Only the first instance reads the resource and
        ' builds the dependency list; later requests reuse them.
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies(1) As String
            dependencies(0) = "~/Collection/RefundRequestView.aspx"
            dependencies(1) = "~/Collection/RefundRequestView.aspx.vb"
            ' The wrapped list is attached to each response in FrameworkInitialize through
            ' AddWrappedFileDependencies.
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' ScriptTimeout is in seconds, so 30000000 is about 347 days (30000000 / 86400). ASP.NET
        ' applies it only when debug compilation is off.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            ' With auto events off, handlers such as Page_Load are not wired by name; each one
            ' must be attached explicitly.
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlScriptManager1() As ScriptManager
        Dim ctrl As ScriptManager = New ScriptManager()
        Me.ScriptManager1 = ctrl
        ctrl.ID = "ScriptManager1"
        Return ctrl
    End Function

    ''' <summary>
    ''' Template body for updateProgress1. The framework calls it each time the progress template is
    ''' instantiated, passing in the container that receives the markup.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control2(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        ' Only a LiteralControl is added, so the template holds static markup and no server
        ' controls. The 40px top offset is fixed in the inline style.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <div class=""divLoadStatus"" style=""top: 40px"">" & vbCrLf & "                Working...Please Wait...</div>" & vbCrLf & "        "))
    End Sub

    ''' <summary>
    ''' Builds the progress indicator shown while an asynchronous postback is running.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlupdateProgress1() As UpdateProgress
        Dim ctrl As UpdateProgress = New UpdateProgress()
        ' Stored in the inherited updateProgress1 field, like the other named page-level controls.
        Me.updateProgress1 = ctrl
        ' No AssociatedUpdatePanelID is set, so this template shows during any asynchronous
        ' postback on the page.
        ctrl.ProgressTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control2))
        ctrl.ID = "updateProgress1"
        Return ctrl
    End Function

    ''' <summary>
    ''' Page-level hidden field that renders first inside divDrugSchedule, ahead of the procedure
    ''' table. No value is assigned here, so it starts empty.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhidDecimalCount() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hidDecimalCount = ctrl
        ' HtmlInputHidden already renders type="hidden", so this writes the same type again. Every
        ' hidden-field builder on this page repeats the step.
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidDecimalCount"
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the Status column header cell. The header template places it between its two resource
    ''' text ranges.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As HtmlTableCell
        ' The "th" tag name makes this a header cell, because HtmlTableCell renders whatever tag
        ' is passed to its constructor.
        Dim ctrl As HtmlTableCell = New HtmlTableCell("th")
        ctrl.TemplateControl = Me
        ' The header is a RepeaterItem and therefore a naming container. This ID is unique within
        ' the header, so FindControl("headerstatus") works on the header item, not on the page.
        ctrl.ID = "headerstatus"
        ' Width is written as the width attribute of the th, next to the inline style that aligns
        ' the text left with 3% padding.
        ctrl.Width = "15%"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "text-align: left;font-size: 12px; padding-left:3%;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("  " & vbCrLf & "                                                             <b>Status</b>" & vbCrLf & "                                                        "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Header template body for rptProcedure. The repeater calls it once per DataBind to fill the
    ''' header item.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control4(ByVal __ctrl As Control)
        Dim headerCell As HtmlTableCell
        Dim parser As IParserAccessor = __ctrl
        ' The header markup is split around the Status cell. Characters 0 to 2530 of the resource
        ' go before it and the next 602 start at 2531. Each range must begin where the previous
        ' one ends.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 2531, True))
        headerCell = Me.__BuildControl__control5()
        ' The Status cell is added between the two resource reads, so it renders exactly where the
        ' first range stops and before the second begins.
        parser.AddParsedSubObject(headerCell)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2531, 602, True))
    End Sub

    ''' <summary>
    ''' Builds the literal that opens each repeater row and carries the row number, bill number and
    ''' procedure description.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control7() As DataBoundLiteralControl
        ' Four static strings interleave with three bound strings: static 0, bound 0, static 1,
        ' bound 1, static 2, bound 2, static 3. Adding a bound value means raising both counts.
        Dim ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(4, 3)
        ctrl.TemplateControl = Me
        ' Static 0 runs up to the first cell's content, where bound 0, the row number, is written.
        ctrl.SetStaticString(0, vbCrLf & "                                            <body>" & vbCrLf & "                                                <tr>" & vbCrLf & "                                                    <td style=""width: 5%;"">" & vbCrLf & "                                                        ")
        ctrl.SetStaticString(1, vbCrLf & "                                                    </td>" & vbCrLf & "                                                    <td style=""width: 10%; padding-left:0px;"">" & vbCrLf & "                                                        ")
        ctrl.SetStaticString(2, vbCrLf & "                                                    </td>" & vbCrLf & "                                                    <td style=""width: 10%; padding-left:0px;"" class=""container"">" & vbCrLf & "                                                        ")
        ' Static 3 is only whitespace. The hfpdncode field that follows is added by the item
        ' template, not by this literal.
        ctrl.SetStaticString(3, vbCrLf & "                                                         ")
        ' The handler runs when the repeater item is data-bound, which happens only when DataBind
        ' reaches rptProcedure. On a postback without a new DataBind, the bound strings come back
        ' from view state instead.
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control7
        Return ctrl
    End Function

    ''' <summary>
    ''' Sets the three bound slots in order 0, 1, 2. Each SetDataBoundString index must stay below
    ''' the bound count of 3 given to the constructor.
    ''' </summary>
    Public Sub __DataBind__control7(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Typed as RepeaterItem so that DataItem and ItemIndex are reachable. The BindingContainer
        ' of a control in an item template is that item.
        Dim Container As RepeaterItem
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        ' The cast throws InvalidCastException if this control is ever placed outside a Repeater
        ' item.
        Container = CType(target.BindingContainer, RepeaterItem)
        ' ItemIndex is zero-based, so the first row shows 1 and the tenth shows 10.
        target.SetDataBoundString(0, System.Convert.ToString(Container.ItemIndex + 1, CultureInfo.CurrentCulture))
        ' Convert.ToString turns DBNull into an empty string, so a row with no bill number shows a
        ' blank cell.
        target.SetDataBoundString(1, System.Convert.ToString(Container.DataItem("BM_NO"), CultureInfo.CurrentCulture))
        ' DataItem is typed Object, so ("PDC_DESC") is a late-bound lookup on its default member.
        ' A DataRowView, for example, returns the column value, and a column name it lacks throws
        ' at runtime.
        target.SetDataBoundString(2, System.Convert.ToString(Container.DataItem("PDC_DESC"), CultureInfo.CurrentCulture))
    End Sub

    ''' <summary>
    ''' Builds the per-row hidden field that carries the procedure code.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control8() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ' Each RepeaterItem is a naming container. Every row's copy therefore gets its own client
        ' ID, and FindControl on a RepeaterItem returns that row's field.
        ctrl.ID = "hfpdncode"
        ' Attached here at build time, but the handler runs only at data-binding time, after the
        ' field sits in its RepeaterItem.
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control8
        Return ctrl
    End Function

    ''' <summary>
    ''' Fills hfpdncode from the current data item through Eval rather than through
    ''' Container.DataItem.
    ''' </summary>
    Public Sub __DataBinding__control8(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' Eval on the page resolves against the repeater item being bound, and throws if called
        ' outside a data-binding call. The same code goes into both the value and the data-pdcode
        ' attribute, so script can read either.
        target.Value = System.Convert.ToString(Me.Eval("PD_CODE"), CultureInfo.CurrentCulture)
        ' The second Eval reads the same field of the same item, so the value and the data-pdcode
        ' attribute always match after binding.
        CType(target, IAttributeAccessor).SetAttribute("data-pdcode", System.Convert.ToString(Me.Eval("PD_CODE"), CultureInfo.CurrentCulture))
    End Sub

    ''' <summary>
    ''' Builds the per-row hidden field that carries the procedure description.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control9() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ' The ID is used exactly as written, so a row lookup must ask FindControl for
        ' "hfprocedue".
        ctrl.ID = "hfprocedue"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control9
        Return ctrl
    End Function

    ''' <summary>
    ''' Eval("PDC_DESC") and the literal's Container.DataItem("PDC_DESC") read the same column, so
    ''' this field matches the description shown in the row.
    ''' </summary>
    Public Sub __DataBinding__control9(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' The hidden field holds the procedure description shown in the row, for script or
        ' postback use.
        target.Value = System.Convert.ToString(Me.Eval("PDC_DESC"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the literal inside tdItemQty: one bound string between two whitespace strings.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control11() As DataBoundLiteralControl
        ' The counts (2, 1) give the order static 0, bound 0, static 1. The single bound slot is
        ' the quantity.
        Dim ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(2, 1)
        ctrl.SetStaticString(0, vbCrLf & "                                                        ")
        ctrl.SetStaticString(1, vbCrLf & "                                                                                                                 " & vbCrLf & "                                                    ")
        ' Attached at build time and fired when the item binds, like the other row handlers.
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control11
        Return ctrl
    End Function

    ''' <summary>
    ''' Writes PDN_QTY into bound slot 0, the only bound slot this literal has.
    ''' </summary>
    Public Sub __DataBind__control11(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' Shows the quantity as stored, without the two-decimal format that txtQty applies.
        target.SetDataBoundString(0, System.Convert.ToString(Container.DataItem("PDN_QTY"), CultureInfo.CurrentCulture))
    End Sub

    ''' <summary>
    ''' Builds the right-aligned server cell that shows the stored quantity as plain text.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control10() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("td")
        ctrl.TemplateControl = Me
        ' This ID is unique within each RepeaterItem, so every row has its own tdItemQty.
        ctrl.ID = "tdItemQty"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 10%; text-align:right;")
        Dim literal As DataBoundLiteralControl = Me.__BuildControl__control11()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(literal)
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the editable quantity box for a row.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control13() As HtmlInputText
        Dim ctrl As HtmlInputText = New HtmlInputText()
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "txtQty"
        ' The Mandatory class appears on the row's quantity and rate boxes but not on the
        ' read-only discount and net boxes.
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "input_allocate3 Mandatory")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 80%;" & vbCrLf & "                                            text-align: right;")
        CType(ctrl, IAttributeAccessor).SetAttribute("autofill", "off")
        ' An onkeypress handler that returns false stops the key from entering the box, so
        ' numDotOnly decides which characters are accepted.
        CType(ctrl, IAttributeAccessor).SetAttribute("onkeypress", "return numDotOnly(event);")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control13
        Return ctrl
    End Function

    ''' <summary>
    ''' Formats PDN_QTY with "{0:f2}". DBNull takes no format string, so its ToString result, an
    ''' empty string, is used. A value that is already a string, such as "3", also ignores the
    ''' format and stays "3".
    ''' </summary>
    Public Sub __DataBinding__control13(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputText = CType(sender, HtmlInputText)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' "{0:f2}" rounds to two decimals using the current culture's separator, so 3 becomes
        ' "3.00" and 2.456 becomes "2.46". The outer Convert.ToString returns that string
        ' unchanged.
        target.Value = System.Convert.ToString(String.Format("{0:f2}", Container.DataItem("PDN_QTY")), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds a per-row hidden field that holds PDN_QTY without formatting.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control14() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfpdquantity"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control14
        Return ctrl
    End Function

    ''' <summary>
    ''' For a DataRowView item, Eval returns DBNull for a null column, and Convert.ToString turns
    ''' that into an empty value.
    ''' </summary>
    Public Sub __DataBinding__control14(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' Unlike txtQty, this keeps the quantity unformatted, so comparisons against it see the
        ' full stored precision.
        target.Value = System.Convert.ToString(Me.Eval("PDN_QTY"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the per-row hidden field hfqtyactual. Its value is bound in __DataBinding__control15.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control15() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfqtyactual"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control15
        Return ctrl
    End Function

    Public Sub __DataBinding__control15(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' hfqtyactual carries PDN_RATE, the same value bound to hfpdnrate, hfNtrate and
        ' hideditablerate.
        target.Value = System.Convert.ToString(Me.Eval("PDN_RATE"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the cell that holds the editable quantity box and its two hidden companions.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control12() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("td")
        ctrl.TemplateControl = Me
        ctrl.ID = "tdQty"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 10%;text-align:right;")
        Dim qtyText As HtmlInputText
        Dim quantityHidden, actualHidden As HtmlInputHidden
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                      "))
        ' Children render in the order they are added: txtQty, then hfpdquantity, then
        ' hfqtyactual, each preceded by a whitespace literal.
        qtyText = Me.__BuildControl__control13()
        parser.AddParsedSubObject(qtyText)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        quantityHidden = Me.__BuildControl__control14()
        parser.AddParsedSubObject(quantityHidden)
        parser.AddParsedSubObject(New LiteralControl("  " & vbCrLf & "                          "))
        actualHidden = Me.__BuildControl__control15()
        parser.AddParsedSubObject(actualHidden)
        parser.AddParsedSubObject(New LiteralControl("                               " & vbCrLf & "                                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the editable rate box for a row.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control17() As HtmlInputText
        Dim ctrl As HtmlInputText = New HtmlInputText()
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ' This builder never assigns Me.txtRate, so that field always points to the page-level box
        ' in Table1. A row's rate box must be fetched with FindControl("txtRate") on its
        ' RepeaterItem.
        ctrl.ID = "txtRate"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "input_allocate4 Mandatory")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 80%;" & vbCrLf & "                                            text-align: right;")
        CType(ctrl, IAttributeAccessor).SetAttribute("autofill", "off")
        CType(ctrl, IAttributeAccessor).SetAttribute("onkeypress", "return numDotOnly(event);")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control17
        Return ctrl
    End Function

    ''' <summary>
    ''' Rounds PDN_RATE with "{0:f2}". The same DBNull and string cases apply as for the quantity
    ''' box.
    ''' </summary>
    Public Sub __DataBinding__control17(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputText = CType(sender, HtmlInputText)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' Same two-decimal rounding as the quantity box, so 12.345 shows as "12.35" while the
        ' hidden rate fields keep the raw value.
        target.Value = System.Convert.ToString(String.Format("{0:f2}", Container.DataItem("PDN_RATE")), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds one of the per-row hidden fields that all receive PDN_RATE.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control18() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfpdnrate"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control18
        Return ctrl
    End Function

    ''' <summary>
    ''' Kept unformatted, so a rate of 12.345 stays "12.345" here while txtRate shows "12.35".
    ''' </summary>
    Public Sub __DataBinding__control18(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        target.Value = System.Convert.ToString(Me.Eval("PDN_RATE"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds hfNtrate, which is also bound to PDN_RATE.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control19() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfNtrate"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control19
        Return ctrl
    End Function

    ''' <summary>
    ''' Uses the same source column as hfpdnrate. The two hold identical text right after binding
    ''' and can differ only through later changes.
    ''' </summary>
    Public Sub __DataBinding__control19(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        target.Value = System.Convert.ToString(Me.Eval("PDN_RATE"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the rate cell with txtRate, hfpdnrate and hfNtrate, in that render order.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control16() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("td")
        ctrl.TemplateControl = Me
        ctrl.ID = "tdRate"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 10%; text-align:right;")
        Dim rateText As HtmlInputText
        Dim rateHidden, netRateHidden As HtmlInputHidden
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                      "))
        rateText = Me.__BuildControl__control17()
        parser.AddParsedSubObject(rateText)
        parser.AddParsedSubObject(New LiteralControl("                                                     " & vbCrLf & "                                                        "))
        rateHidden = Me.__BuildControl__control18()
        parser.AddParsedSubObject(rateHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                            "))
        netRateHidden = Me.__BuildControl__control19()
        parser.AddParsedSubObject(netRateHidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                        " & vbCrLf & "                                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the read-only discount amount box for a row.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control20() As HtmlInputText
        Dim ctrl As HtmlInputText = New HtmlInputText()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "txtDescAmt"
        ' Uses input_allocate4 like txtRate, but without the Mandatory class.
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "input_allocate4")
        ' Read-only inputs are still submitted, unlike disabled ones, so the discount amount posts
        ' back with the form.
        CType(ctrl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 80%; " & vbCrLf & "                                            text-align: right;")
        CType(ctrl, IAttributeAccessor).SetAttribute("autofill", "off")
        CType(ctrl, IAttributeAccessor).SetAttribute("onkeypress", "return numDotOnly(event);")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control20
        Return ctrl
    End Function

    ''' <summary>
    ''' Uses the same f2 rounding as the other row boxes, so a discount of 5 shows as "5.00".
    ''' </summary>
    Public Sub __DataBinding__control20(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputText = CType(sender, HtmlInputText)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' Shows BMN_DISAMT to two decimals; hdnDiscAmt holds the same value unformatted.
        target.Value = System.Convert.ToString(String.Format("{0:f2}", Container.DataItem("BMN_DISAMT")), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the read-only net amount box for a row. No class attribute is set on it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control21() As HtmlInputText
        Dim ctrl As HtmlInputText = New HtmlInputText()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "txtNetAmt"
        CType(ctrl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 80%;" & vbCrLf & "                                            text-align: right;")
        CType(ctrl, IAttributeAccessor).SetAttribute("autofill", "off")
        CType(ctrl, IAttributeAccessor).SetAttribute("onkeypress", "return numDotOnly(event);")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control21
        Return ctrl
    End Function

    ''' <summary>
    ''' BMN_NETAMT is shown rounded, so 99.999 becomes "100.00", while hfnetamt keeps 99.999.
    ''' </summary>
    Public Sub __DataBinding__control21(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputText = CType(sender, HtmlInputText)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' Shows BMN_NETAMT to two decimals; hfnetamt holds the same value unformatted.
        target.Value = System.Convert.ToString(String.Format("{0:f2}", Container.DataItem("BMN_NETAMT")), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the hidden field that holds the row's unformatted net amount.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control22() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfnetamt"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control22
        Return ctrl
    End Function

    Public Sub __DataBinding__control22(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' Raw net amount of the row, kept beside the formatted read-only box.
        target.Value = System.Convert.ToString(Me.Eval("BMN_NETAMT"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the row's hidden patient number field.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control23() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnPatientNo"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control23
        Return ctrl
    End Function

    ''' <summary>
    ''' PT_NO is read from each row's own data item, so rows bound from different data carry
    ''' different values.
    ''' </summary>
    Public Sub __DataBinding__control23(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' The patient number is bound into every row, so each row carries its own copy.
        target.Value = System.Convert.ToString(Me.Eval("PT_NO"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the status label placed in the row's status cell.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control25() As Label
        Dim ctrl As Label = New Label()
        ' ApplyStyleSheetSkin applies the page's style sheet theme skin first. The ID, style and
        ' Visible set after it therefore take precedence over the skin.
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblstatus"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 80%;")
        ' Bound to no data here, so the status text is empty unless set elsewhere.
        ctrl.Visible = True
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the server td with ID "status" that wraps lblstatus.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control24() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("td")
        ctrl.TemplateControl = Me
        ' This ID is unique within each RepeaterItem, so a row's status cell is found with
        ' FindControl("status") on that item.
        ctrl.ID = "status"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 15%; padding-left:3%")
        Dim statusLabel As Label
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                       " & vbCrLf & "                                                           " & vbCrLf & "                                             "))
        statusLabel = Me.__BuildControl__control25()
        parser.AddParsedSubObject(statusLabel)
        parser.AddParsedSubObject(New LiteralControl("                                    " & vbCrLf & "                                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the per-row CheckBox. It has no data binding, so it starts unchecked, and after that
    ''' its state comes from postback data.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control26() As CheckBox
        Dim ctrl As CheckBox = New CheckBox()
        ctrl.TemplateControl = Me
        ' As with the label, the skin is applied before ID and Enabled are set, so those settings
        ' override the skin.
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "chkclose"
        ctrl.Enabled = True
        ' On an ASP.NET CheckBox, entries in Attributes render on a span wrapping the input, not
        ' on the input. A "chk" class selector therefore matches the span, and the checkbox sits
        ' inside it.
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "chk")
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the hidden field that carries the row's BMC_SLNO.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control27() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdfbmcslno"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control27
        Return ctrl
    End Function

    ''' <summary>
    ''' Writes BMC_SLNO as culture-aware text. Convert.ToString renders a number as digits without
    ''' group separators.
    ''' </summary>
    Public Sub __DataBinding__control27(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        target.Value = System.Convert.ToString(Me.Eval("BMC_SLNO"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the hidden field that carries the row's bill number.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control28() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdfbmno"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control28
        Return ctrl
    End Function

    ''' <summary>
    ''' Reads BM_NO, the same column the row literal shows in its second cell, so the visible bill
    ''' number and this field agree.
    ''' </summary>
    Public Sub __DataBinding__control28(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        target.Value = System.Convert.ToString(Me.Eval("BM_NO"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the hidden field that carries BMC_CNT.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control29() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfbmccount"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control29
        Return ctrl
    End Function

    ''' <summary>
    ''' Stores BMC_CNT unformatted, one copy per row.
    ''' </summary>
    Public Sub __DataBinding__control29(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        target.Value = System.Convert.ToString(Me.Eval("BMC_CNT"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds a second hidden field bound to PD_CODE.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control30() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdpdcode"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control30
        Return ctrl
    End Function

    ''' <summary>
    ''' Reads the same column as hfpdncode, so each row holds the procedure code twice, under the
    ''' IDs hfpdncode and hdpdcode.
    ''' </summary>
    Public Sub __DataBinding__control30(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        target.Value = System.Convert.ToString(Me.Eval("PD_CODE"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the hidden field that carries BMC_APPROVALREQ.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control31() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdapprovalstatus"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control31
        Return ctrl
    End Function

    ''' <summary>
    ''' Stores BMC_APPROVALREQ as its plain text form, without translating its values.
    ''' </summary>
    Public Sub __DataBinding__control31(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        target.Value = System.Convert.ToString(Me.Eval("BMC_APPROVALREQ"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the hidden field that carries bmd_date.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control32() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidbmddate"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control32
        Return ctrl
    End Function

    Public Sub __DataBinding__control32(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' If bmd_date is a date value, its text follows the culture set by InitializeCulture, so
        ' anything parsing it must expect that order.
        target.Value = System.Convert.ToString(Me.Eval("bmd_date"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the hidden field that carries pcc_type.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control33() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidpcctype"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control33
        Return ctrl
    End Function

    Public Sub __DataBinding__control33(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' Raw pcc_type of the row, with no formatting.
        target.Value = System.Convert.ToString(Me.Eval("pcc_type"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the hidden field that carries bmc_scoll.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control34() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdfbmcscoll"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control34
        Return ctrl
    End Function

    ''' <summary>
    ''' Stores bmc_scoll unformatted, one copy per row.
    ''' </summary>
    Public Sub __DataBinding__control34(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        target.Value = System.Convert.ToString(Me.Eval("bmc_scoll"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the hidden field that carries BDC_RADACCEPTED.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control35() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdfradaccepted"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control35
        Return ctrl
    End Function

    Public Sub __DataBinding__control35(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' Raw BDC_RADACCEPTED of the row, with no formatting.
        target.Value = System.Convert.ToString(Me.Eval("BDC_RADACCEPTED"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the hidden field that carries BMN_DISPER.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control36() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdfDisperc"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control36
        Return ctrl
    End Function

    Public Sub __DataBinding__control36(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        ' Raw discount percentage; the discount amount is bound separately into hdnDiscAmt.
        target.Value = System.Convert.ToString(Me.Eval("BMN_DISPER"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds hideditablerate, one more per-row field bound to PDN_RATE.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control37() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hideditablerate"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control37
        Return ctrl
    End Function

    ''' <summary>
    ''' Holds the rate unformatted, like hfpdnrate and hfNtrate.
    ''' </summary>
    Public Sub __DataBinding__control37(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        target.Value = System.Convert.ToString(Me.Eval("PDN_RATE"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the hidden field that carries the unformatted discount amount.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control38() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnDiscAmt"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control38
        Return ctrl
    End Function

    ''' <summary>
    ''' Pairs with txtDescAmt. A discount of 7.126 is "7.126" here and "7.13" in the box.
    ''' </summary>
    Public Sub __DataBinding__control38(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Container As RepeaterItem
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Container = CType(target.BindingContainer, RepeaterItem)
        target.Value = System.Convert.ToString(Me.Eval("BMN_DISAMT"), CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Builds the last per-row hidden field, added just before the resource text that ends the
    ''' item.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control39() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hiddisplayqty"
        ' No value is bound here, so the field starts empty in every row.
        Return ctrl
    End Function

    ''' <summary>
    ''' Item template for rptProcedure, called once per data row to fill that row's RepeaterItem.
    ''' Literals and controls render in the order they are added. The two resource ranges render
    ''' exactly at the points they are added, between the controls around them.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control6(ByVal __ctrl As Control)
        ' The opening literal is added first because its static text starts the row markup that
        ' every later control follows.
        Dim rowLiteral As DataBoundLiteralControl = Me.__BuildControl__control7()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(rowLiteral)
        parser.AddParsedSubObject(Me.__BuildControl__control8())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                         "))
        parser.AddParsedSubObject(Me.__BuildControl__control9())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    </td>" & vbCrLf & "                                                    "))
        ' tdItemQty, tdQty and tdRate are server cells. Unlike the plain markup cells, each row's
        ' copy can be reached with FindControl.
        parser.AddParsedSubObject(Me.__BuildControl__control10())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.__BuildControl__control12())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.__BuildControl__control16())
        ' Starts at 3133, which is 2531 + 602, right after the header text. It sits between the
        ' rate cell and the discount input.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3133, 354, True))
        parser.AddParsedSubObject(Me.__BuildControl__control20())
        ' This literal closes the discount cell and opens the right-aligned cell that receives
        ' txtNetAmt, hfnetamt and hdnPatientNo.
        parser.AddParsedSubObject(New LiteralControl("      " & vbCrLf & "                                                    </td>" & vbCrLf & "                                                      <td style=""width: 10%;text-align:right;"">" & vbCrLf & "                                                        "))
        parser.AddParsedSubObject(Me.__BuildControl__control21())
        parser.AddParsedSubObject(New LiteralControl("                                                  " & vbCrLf & "                                                         "))
        parser.AddParsedSubObject(Me.__BuildControl__control22())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                         "))
        parser.AddParsedSubObject(Me.__BuildControl__control23())
        ' Closes the net amount cell before the server status cell is added.
        parser.AddParsedSubObject(New LiteralControl("  " & vbCrLf & "                                                    </td>" & vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.__BuildControl__control24())
        ' Opens a left-aligned cell for chkclose. None of the literals after it closes a td, so
        ' chkclose and every hidden field below share this cell up to the closing resource text.
        parser.AddParsedSubObject(New LiteralControl("                                                                                             " & vbCrLf & "                                                    <td style =""width: 10%; text-align :left ;""> " & vbCrLf & "                                        "))
        parser.AddParsedSubObject(Me.__BuildControl__control26())
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "                                                                             " & vbCrLf & "                                            "))
        ' From here on, hidden fields alternate with whitespace literals. Their order changes only
        ' the markup order, because each field is reached by its ID.
        parser.AddParsedSubObject(Me.__BuildControl__control27())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
        parser.AddParsedSubObject(Me.__BuildControl__control28())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
        parser.AddParsedSubObject(Me.__BuildControl__control29())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
        parser.AddParsedSubObject(Me.__BuildControl__control30())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
        parser.AddParsedSubObject(Me.__BuildControl__control31())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
        parser.AddParsedSubObject(Me.__BuildControl__control32())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
        parser.AddParsedSubObject(Me.__BuildControl__control33())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
        parser.AddParsedSubObject(Me.__BuildControl__control34())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
        parser.AddParsedSubObject(Me.__BuildControl__control35())
        parser.AddParsedSubObject(New LiteralControl("                                                                           " & vbCrLf & "                                                 "))
        parser.AddParsedSubObject(Me.__BuildControl__control36())
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "                                                   "))
        parser.AddParsedSubObject(Me.__BuildControl__control37())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.__BuildControl__control38())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                   "))
        parser.AddParsedSubObject(Me.__BuildControl__control39())
        ' Starts at 3487, which is 3133 + 354, and closes the row after the last hidden field.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3487, 258, True))
    End Sub

    ''' <summary>
    ''' Footer template body for rptProcedure. Like the header, it is built once per bind, even when
    ''' there are no rows.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control40(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        ' Closes the table whose opening tag comes from the header's resource text.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            </table>" & vbCrLf & "                                        "))
    End Sub

    ''' <summary>
    ''' Builds the procedure repeater and wires its three templates. The rows come from whatever
    ''' data source is bound to it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlrptProcedure() As Repeater
        Dim ctrl As Repeater = New Repeater()
        ' Stored before the templates are assigned, so Me.rptProcedure refers to this repeater
        ' from the start.
        Me.rptProcedure = ctrl
        ' The header and footer templates are built once per bind, and the item template once for
        ' each data row. With no rows only the header and footer render.
        ctrl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control4))
        ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control6))
        ctrl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control40))
        ' Controls inside the items get client IDs and posted names that include this ID plus a
        ' per-item part. This keeps repeated IDs such as txtQty distinct in the page.
        ctrl.ID = "rptProcedure"
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds a page-level hidden field, placed after the repeater inside the same table cell. No
    ''' value is assigned here.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhdgrowscount() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdgrowscount = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdgrowscount"
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the Bill# header cell, the first of six. The cell beneath it holds lblBillNo.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control44() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("th")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "LeftAlign")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:10%;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        Bill#" & vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Procedure header. The cell beneath it holds lblProcedure.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control45() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("th")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "LeftAlign")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:20%; ")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        Procedure" & vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Total Amount header. The cell beneath it holds lblTotalAdvAmount.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control46() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("th")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "RightAlign")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:20%; padding-right:23%;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        Total Amount" & vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Available Amount header. The cell beneath it holds lblAvaAmount.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control47() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("th")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "RightAlign")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:20%; padding-right:23%;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        Available Amount" & vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Ref.Amount header. The cell beneath it holds the page-level txtRate, the only enabled text
    ''' box in Table1.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control48() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("th")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "RightAlign")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:20%; padding-right:23%;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        Ref.Amount" & vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Select header. The cell beneath it holds chkSelAll.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control49() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("th")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "center")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:10%; text-align: center")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        Select" & vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Adds the six header cells in column order. Each one must line up with the cell at the same
    ''' position in __BuildControl__control51, so adding or moving a header means the same change
    ''' there.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control43(ByVal __ctrl As HtmlTableCellCollection)
        Dim billCell As HtmlTableCell = Me.__BuildControl__control44()
        __ctrl.Add(billCell)
        Dim procedureCell As HtmlTableCell = Me.__BuildControl__control45()
        __ctrl.Add(procedureCell)
        Dim totalCell As HtmlTableCell = Me.__BuildControl__control46()
        __ctrl.Add(totalCell)
        Dim availableCell As HtmlTableCell = Me.__BuildControl__control47()
        __ctrl.Add(availableCell)
        Dim refundCell As HtmlTableCell = Me.__BuildControl__control48()
        __ctrl.Add(refundCell)
        Dim selectCell As HtmlTableCell = Me.__BuildControl__control49()
        __ctrl.Add(selectCell)
    End Sub

    ''' <summary>
    ''' Builds the header row of Table1 by filling its Cells collection.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control42() As HtmlTableRow
        Dim ctrl As HtmlTableRow = New HtmlTableRow()
        Me.__BuildControl__control43(ctrl.Cells)
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the disabled text input that shows the bill number in Table1.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblBillNo() As HtmlInputText
        Dim ctrl As HtmlInputText = New HtmlInputText()
        Me.lblBillNo = ctrl
        ' Setting Name on an HtmlInputControl has no effect; the posted name is always the
        ' control's UniqueID.
        ctrl.Name = "lblBillNo"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "lblBillNo"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 40%;")
        ' autocomplete="off" stops the browser from suggesting earlier entries for the box.
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        ' Browsers do not submit disabled inputs, so these fields are display-only and nothing
        ' typed or scripted into them comes back on postback.
        ctrl.Disabled = True
        Return ctrl
    End Function

    ''' <summary>
    ''' Wraps lblBillNo in an unstyled td, the first cell of the value row.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control52() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("td")
        Dim input As HtmlInputText
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                       "))
        input = Me.__BuildControllblBillNo()
        parser.AddParsedSubObject(input)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the disabled procedure input for Table1, with the same settings as lblBillNo but 20%
    ''' wide.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblProcedure() As HtmlInputText
        Dim ctrl As HtmlInputText = New HtmlInputText()
        Me.lblProcedure = ctrl
        ctrl.Name = "lblProcedure"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "lblProcedure"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 20%;")
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        ctrl.Disabled = True
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control53() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("td")
        Dim input As HtmlInputText
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        input = Me.__BuildControllblProcedure()
        parser.AddParsedSubObject(input)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the disabled total amount input for Table1.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblTotalAdvAmount() As HtmlInputText
        Dim ctrl As HtmlInputText = New HtmlInputText()
        Me.lblTotalAdvAmount = ctrl
        ctrl.Name = "lblTotalAdvAmount"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "lblTotalAdvAmount"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 20%;")
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        ctrl.Disabled = True
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control54() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("td")
        Dim input As HtmlInputText
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                          "))
        input = Me.__BuildControllblTotalAdvAmount()
        parser.AddParsedSubObject(input)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the disabled available amount input for Table1.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblAvaAmount() As HtmlInputText
        Dim ctrl As HtmlInputText = New HtmlInputText()
        Me.lblAvaAmount = ctrl
        ctrl.Name = "lblAvaAmount"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "lblAvaAmount"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 20%;")
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        ctrl.Disabled = True
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control55() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("td")
        Dim input As HtmlInputText
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        input = Me.__BuildControllblAvaAmount()
        parser.AddParsedSubObject(input)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the page-level rate box. Unlike the four boxes before it, it is not disabled, so its
    ''' value posts back with the form.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControltxtRate() As HtmlInputText
        Dim ctrl As HtmlInputText = New HtmlInputText()
        Me.txtRate = ctrl
        ctrl.Name = "txtrate"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ' This page-level txtRate does not clash with the txtRate in each row, because every
        ' RepeaterItem is its own naming container.
        ctrl.ID = "txtRate"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 20%;text-align: right")
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control56() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("td")
        Dim input As HtmlInputText
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                         "))
        input = Me.__BuildControltxtRate()
        parser.AddParsedSubObject(input)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the page-level checkbox in the Select column.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlchkSelAll() As HtmlInputCheckBox
        Dim ctrl As HtmlInputCheckBox = New HtmlInputCheckBox()
        Me.chkSelAll = ctrl
        ctrl.Name = "chkSelAll"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "checkbox")
        ' The inherited chkSelAll field is assigned here, so code in Billing_RefundRequestView can
        ' read the posted checked state through it.
        ctrl.ID = "chkSelAll"
        Return ctrl
    End Function

    ''' <summary>
    ''' Centers chkSelAll in a cell 25% wide.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control57() As HtmlTableCell
        Dim ctrl As HtmlTableCell = New HtmlTableCell("td")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 25%; text-align: center")
        Dim checkBox As HtmlInputCheckBox
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        checkBox = Me.__BuildControlchkSelAll()
        parser.AddParsedSubObject(checkBox)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Fills the value row with six cells, in the same column order as the header row.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control51(ByVal __ctrl As HtmlTableCellCollection)
        Dim billCell As HtmlTableCell = Me.__BuildControl__control52()
        __ctrl.Add(billCell)
        Dim procedureCell As HtmlTableCell = Me.__BuildControl__control53()
        __ctrl.Add(procedureCell)
        Dim totalCell As HtmlTableCell = Me.__BuildControl__control54()
        __ctrl.Add(totalCell)
        Dim availableCell As HtmlTableCell = Me.__BuildControl__control55()
        __ctrl.Add(availableCell)
        Dim rateCell As HtmlTableCell = Me.__BuildControl__control56()
        __ctrl.Add(rateCell)
        Dim selectCell As HtmlTableCell = Me.__BuildControl__control57()
        __ctrl.Add(selectCell)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control50() As HtmlTableRow
        Dim ctrl As HtmlTableRow = New HtmlTableRow()
        Me.__BuildControl__control51(ctrl.Cells)
        Return ctrl
    End Function

    ''' <summary>
    ''' The header row goes first, then the value row, because HtmlTable renders rows in collection
    ''' order.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control41(ByVal __ctrl As HtmlTableRowCollection)
        Dim headerRow As HtmlTableRow = Me.__BuildControl__control42()
        __ctrl.Add(headerRow)
        Dim valueRow As HtmlTableRow = Me.__BuildControl__control50()
        __ctrl.Add(valueRow)
    End Sub

    ''' <summary>
    ''' Builds Table1, the only content of AdvanceDiv.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTable1() As HtmlTable
        Dim ctrl As HtmlTable = New HtmlTable()
        Me.Table1 = ctrl
        ctrl.ID = "Table1"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "CommonTable datatable")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 100%; margin-top:0px;padding:0px;")
        ' Zero padding and spacing are written as table attributes, so the CSS classes alone
        ' control cell spacing.
        ctrl.CellPadding = 0
        ctrl.CellSpacing = 0
        ' The rows are built after the table exists, so they can be added straight to ctrl.Rows.
        Me.__BuildControl__control41(ctrl.Rows)
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the popup div that holds Table1.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlAdvanceDiv() As HtmlGenericControl
        Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.AdvanceDiv = ctrl
        ctrl.ID = "AdvanceDiv"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "LGBorder LGShadow Popup")
        ' With Visible False the div and its table are not rendered at all. Client script cannot
        ' reveal it until the server sets Visible True.
        ctrl.Visible = False
        Dim table As HtmlTable
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("  " & vbCrLf & "                            "))
        table = Me.__BuildControlTable1()
        parser.AddParsedSubObject(table)
        parser.AddParsedSubObject(New LiteralControl("                            " & vbCrLf & "                        "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the scrolling region that holds the procedure table and the hidden AdvanceDiv popup.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControldivDrugSchedule() As HtmlGenericControl
        Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.divDrugSchedule = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "divDrugSchedule"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "LGBorder")
        ' The fixed 200px height with vertical scrolling keeps a long procedure list inside the
        ' box instead of pushing the buttons down.
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "margin-top: -35px; max-height: 200px;min-height: 200px;overflow-y:scroll;" & vbCrLf & "                                width: 100%; padding:2px; box-sizing:border-box;border:none;")
        Dim decimalHidden As HtmlInputHidden
        Dim procedureRepeater As Repeater
        Dim rowsHidden As HtmlInputHidden
        Dim advanceDivControl As HtmlGenericControl
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        ' hidDecimalCount is added first, before the procedure table markup opens.
        decimalHidden = Me.__BuildControlhidDecimalCount()
        parser.AddParsedSubObject(decimalHidden)
        ' The drugschedule table is plain markup, not a server control. It has no field and can be
        ' reached only from client script by its id.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "              <table width=""100%""; id=""drugschedule"" border=""0""; cellspacing=""0"" cellpadding=""0""; class="""">" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>    " & vbCrLf & "                    " & vbCrLf & "                    "))
        ' The repeater renders inside the single cell of that table, so the header and footer
        ' markup it emits nests within that cell.
        procedureRepeater = Me.__BuildControlrptProcedure()
        parser.AddParsedSubObject(procedureRepeater)
        parser.AddParsedSubObject(New LiteralControl("                                                 " & vbCrLf & "                                                     " & vbCrLf & "                        "))
        rowsHidden = Me.__BuildControlhdgrowscount()
        parser.AddParsedSubObject(rowsHidden)
        parser.AddParsedSubObject(New LiteralControl("                       " & vbCrLf & "                    </td>" & vbCrLf & "                     </tr>                                 " & vbCrLf & "            </table>  " & vbCrLf & "            "))
        ' AdvanceDiv is added after the table closes. While its Visible is False it adds no markup
        ' at all.
        advanceDivControl = Me.__BuildControlAdvanceDiv()
        parser.AddParsedSubObject(advanceDivControl)
        parser.AddParsedSubObject(New LiteralControl("           " & vbCrLf & "            "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the first page-level hidden field in the TDisplay block. On postback HtmlInputHidden
    ''' takes its Value from the posted form, so a value written by client script reaches the server
    ''' through the inherited field.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhdfpdcode() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdfpdcode = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdfpdcode"
        Return ctrl
    End Function

    ''' <summary>
    ''' Page-level hidden field with no value assigned here. Its posted value is read through the
    ''' inherited hdfcount field.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhdfcount() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdfcount = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdfcount"
        Return ctrl
    End Function

    ''' <summary>
    ''' Page-level hidden field that is empty on first render. Whatever is posted back lands in
    ''' hdfQty.Value.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhdfQty() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdfQty = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdfQty"
        Return ctrl
    End Function

    ''' <summary>
    ''' Page-level hidden field with no value assigned here, read through the inherited hdfrate
    ''' field.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhdfrate() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdfrate = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdfrate"
        Return ctrl
    End Function

    ''' <summary>
    ''' Page-level hidden field that starts empty, read through hidbmcdate.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhidbmcdate() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hidbmcdate = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidbmcdate"
        Return ctrl
    End Function

    ''' <summary>
    ''' Page-level hidden field that starts empty. It is separate from the per-row hdfbmcslno
    ''' fields, which live in each RepeaterItem.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhfbmcslno() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hfbmcslno = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfbmcslno"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhdfactualiparate() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdfactualiparate = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdfactualiparate"
        Return ctrl
    End Function

    ''' <summary>
    ''' Page-level hidden field that starts empty. Each row's hidpcctype is a separate control in
    ''' its own item.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhdpccType() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdpccType = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdpccType"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhdbmcsol() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdbmcsol = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdbmcsol"
        Return ctrl
    End Function

    ''' <summary>
    ''' Page-level hidden field that starts empty. Each row's hdfradaccepted is a separate control
    ''' in its own item.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhdradaccepted() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdradaccepted = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdradaccepted"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhfrate() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hfrate = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfrate"
        Return ctrl
    End Function

    ''' <summary>
    ''' Page-level hidden field that starts empty, read through the inherited hftotRefudedqty field.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhftotRefudedqty() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hftotRefudedqty = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hftotRefudedqty"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhfmhcode() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hfmhcode = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfmhcode"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhfdisqty() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hfdisqty = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfdisqty"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhdfNet() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdfNet = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdfNet"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhfbilltype() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hfbilltype = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfbilltype"
        Return ctrl
    End Function

    ''' <summary>
    ''' Page-level hidden field that starts empty, read through hftotrefundamt.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhftotrefundamt() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hftotrefundamt = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hftotrefundamt"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhfactualqt() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hfactualqt = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfactualqt"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhfrrcslno() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hfrrcslno = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfrrcslno"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhfbillno() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hfbillno = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfbillno"
        Return ctrl
    End Function

    ''' <summary>
    ''' The last hidden field in the TDisplay run. The resource range after it starts right where
    ''' this field ends.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhfAutoApprove() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hfAutoApprove = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfAutoApprove"
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the remark box, placed after the resource text that follows the hidden fields.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControltxtRemark() As HtmlInputText
        Dim ctrl As HtmlInputText = New HtmlInputText()
        Me.txtRemark = ctrl
        ctrl.TemplateControl = Me
        ctrl.Name = "txtRemark"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "txtRemark"
        ' Uses the same Mandatory class as the row quantity and rate boxes.
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "Mandatory")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 40%;height:20px; margin-left:10px; text-indent:inherit;")
        ' Caps typing in the browser at 100 characters; the server does not cut the posted value
        ' to that length here.
        ctrl.MaxLength = 100
        ' The placeholder shows only while the box is empty and is never posted as the value.
        CType(ctrl, IAttributeAccessor).SetAttribute("placeholder", "Remark")
        Return ctrl
    End Function

    ''' <summary>
    ''' The Cash item comes first, so it is the default selection.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control59() As ListItem
        Dim item As ListItem = New ListItem()
        item.Text = "Cash"
        ' The single-letter values are what the server reads as SelectedValue; the texts are for
        ' display only.
        item.Value = "C"
        Return item
    End Function

    ''' <summary>
    ''' Credit item, posted as "R".
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control60() As ListItem
        Dim item As ListItem = New ListItem()
        item.Text = "Credit"
        item.Value = "R"
        Return item
    End Function

    ''' <summary>
    ''' Complimentary item, posted as "M".
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control61() As ListItem
        Dim item As ListItem = New ListItem()
        item.Text = "Complimentary"
        item.Value = "M"
        Return item
    End Function

    ''' <summary>
    ''' OP Credit item, posted as "O".
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control62() As ListItem
        Dim item As ListItem = New ListItem()
        item.Text = "OP Credit"
        item.Value = "O"
        Return item
    End Function

    ''' <summary>
    ''' InPatient item, posted as "I".
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control63() As ListItem
        Dim item As ListItem = New ListItem()
        item.Text = "InPatient"
        item.Value = "I"
        Return item
    End Function

    ''' <summary>
    ''' Cheque item, posted as "Q" and added last.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control64() As ListItem
        Dim item As ListItem = New ListItem()
        item.Text = "Cheque"
        item.Value = "Q"
        Return item
    End Function

    ''' <summary>
    ''' Items appear in the order they are added. With nothing chosen, a DropDownList selects the
    ''' first item, Cash.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control58(ByVal __ctrl As ListItemCollection)
        Dim cashItem As ListItem = Me.__BuildControl__control59()
        __ctrl.Add(cashItem)
        Dim creditItem As ListItem = Me.__BuildControl__control60()
        __ctrl.Add(creditItem)
        Dim complimentaryItem As ListItem = Me.__BuildControl__control61()
        __ctrl.Add(complimentaryItem)
        Dim opCreditItem As ListItem = Me.__BuildControl__control62()
        __ctrl.Add(opCreditItem)
        Dim inPatientItem As ListItem = Me.__BuildControl__control63()
        __ctrl.Add(inPatientItem)
        Dim chequeItem As ListItem = Me.__BuildControl__control64()
        __ctrl.Add(chequeItem)
    End Sub

    ''' <summary>
    ''' Builds the refund type list. AutoPostBack keeps its default of False, so a new selection
    ''' reaches the server only with the next postback.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlcmbcacr() As DropDownList
        Dim ctrl As DropDownList = New DropDownList()
        Me.cmbcacr = ctrl
        ctrl.TemplateControl = Me
        ' The skin is applied before Width is set, so the 12% width overrides any width in the
        ' skin.
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "cmbcacr"
        ' 12.0R is a Double literal, so the list renders at 12% width.
        ctrl.Width = New Unit(12.0R, UnitType.Percentage)
        ' Items are added after the width is set. Each item's text and value are fixed here.
        Me.__BuildControl__control58(ctrl.Items)
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the Save button and stores it in the inherited btSave field.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbtSave() As Button
        Dim ctrl As Button = New Button()
        Me.btSave = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btSave"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        ctrl.ToolTip = "Save"
        CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 100px; height:30px;text-align:center;")
        ctrl.Text = "Save[Alt+S]"
        ' UseSubmitBehavior False renders a type="button" input that posts back through
        ' __doPostBack, so pressing Enter in the form does not click Save.
        ctrl.UseSubmitBehavior = False
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the Print button. UseSubmitBehavior keeps its default of True, so it renders as a
    ''' submit input.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbtnPrint() As Button
        Dim ctrl As Button = New Button()
        Me.btnPrint = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnPrint"
        ctrl.CssClass = "NewButton"
        ctrl.Text = "Print [Alt+P]"
        ctrl.ToolTip = "Print [Alt+P]"
        ' AccessKey P gives the browser shortcut, usually Alt+P.
        ctrl.AccessKey = "P"
        CType(ctrl, IAttributeAccessor).SetAttribute("Style", "margin-right: 5px; width: 100px;  height:30px;")
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds a button that is never shown. The only handler set here is its client onclick.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbtnadvsav() As HtmlInputButton
        Dim ctrl As HtmlInputButton = New HtmlInputButton()
        Me.btnadvsav = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "btnadvsav"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ' An input button's Value is its caption, which is never seen while display is none.
        ctrl.Value = "button"
        ' Kept out of view so the user cannot click it; it is reached only from script.
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
        ' The value returned by btnadvsav_onclick decides whether the click continues.
        CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "return btnadvsav_onclick()")
        Return ctrl
    End Function

    ''' <summary>
    ''' Content template body for UpdatePanel1, called once to create the panel's content.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control3(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        ' Opens SummaryDiv, which wraps divDrugSchedule.
        parser.AddParsedSubObject(New LiteralControl("     " & vbCrLf & "              <div id=""SummaryDiv"" style=""padding: 0px;  border: none; width: 100%;"">" & vbCrLf & "        "))
        parser.AddParsedSubObject(Me.__BuildControldivDrugSchedule())
        ' Closes SummaryDiv and opens the TDisplay div, which holds the run of page-level hidden
        ' fields that follows.
        parser.AddParsedSubObject(New LiteralControl("           " & vbCrLf & "           </div> " & vbCrLf & "            <div class=""TDisplay"">" & vbCrLf & "                   " & vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhdfpdcode())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhdfcount())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhdfQty())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhdfrate())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhidbmcdate())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfbmcslno())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhdfactualiparate())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhdpccType())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhdbmcsol())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhdradaccepted())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfrate())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhftotRefudedqty())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfmhcode())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfdisqty())
        parser.AddParsedSubObject(New LiteralControl("  " & vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhdfNet())
        parser.AddParsedSubObject(New LiteralControl("  " & vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfbilltype())
        parser.AddParsedSubObject(New LiteralControl("  " & vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhftotrefundamt())
        parser.AddParsedSubObject(New LiteralControl("   " & vbCrLf & "                       "))
        parser.AddParsedSubObject(Me.__BuildControlhfactualqt())
        parser.AddParsedSubObject(New LiteralControl("     " & vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfrrcslno())
        parser.AddParsedSubObject(New LiteralControl("  " & vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfbillno())
        parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "                         "))
        parser.AddParsedSubObject(Me.__BuildControlhfAutoApprove())
        ' Starts at 3745, which is 3487 + 258, and carries the markup between the hidden fields
        ' and the remark input.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3745, 555, True))
        ' The remark box follows the resource range. The literal after it then labels the refund
        ' type list.
        parser.AddParsedSubObject(Me.__BuildControltxtRemark())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                  " & vbCrLf & "                      <label for=""txtRemark"" style=""color: black;"">" & vbCrLf & "                       Refund Type" & vbCrLf & "                       </label>" & vbCrLf & vbCrLf & "                       "))
        parser.AddParsedSubObject(Me.__BuildControlcmbcacr())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        ' Save and Print sit next to each other after the refund type list, with Save first.
        parser.AddParsedSubObject(Me.__BuildControlbtSave())
        parser.AddParsedSubObject(New LiteralControl("      " & vbCrLf & "              "))
        parser.AddParsedSubObject(Me.__BuildControlbtnPrint())
        parser.AddParsedSubObject(New LiteralControl("     " & vbCrLf & "            "))
        parser.AddParsedSubObject(Me.__BuildControlbtnadvsav())
        ' Starts at 4300, which is 3745 + 555. The page render continues at 4570, which is 4300 +
        ' 270.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4300, 270, True))
    End Sub

    ''' <summary>
    ''' Builds UpdatePanel1. UpdateMode keeps its default of Always and ChildrenAsTriggers its
    ''' default of True, so any asynchronous postback, including one from a control inside the
    ''' panel, refreshes the whole panel.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlUpdatePanel1() As UpdatePanel
        Dim ctrl As UpdatePanel = New UpdatePanel()
        Me.UpdatePanel1 = ctrl
        ' Everything built by __BuildControl__control3 sits inside UpdatePanel1. Its buttons cause
        ' partial postbacks, and only this region is refreshed.
        ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control3))
        ctrl.ID = "UpdatePanel1"
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds form1, the only server form. It holds the ScriptManager, the progress indicator and
    ''' the panel, in that order.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlform1() As HtmlForm
        Dim ctrl As HtmlForm = New HtmlForm()
        Me.form1 = ctrl
        ctrl.ID = "form1"
        Dim scriptManager As ScriptManager
        Dim progress As UpdateProgress
        Dim panel As UpdatePanel
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        ' The ScriptManager must come before the UpdateProgress and UpdatePanel that depend on it.
        ' Moving it after them raises an error at runtime.
        scriptManager = Me.__BuildControlScriptManager1()
        parser.AddParsedSubObject(scriptManager)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        progress = Me.__BuildControlupdateProgress1()
        parser.AddParsedSubObject(progress)
        parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "  " & vbCrLf & "      "))
        panel = Me.__BuildControlUpdatePanel1()
        parser.AddParsedSubObject(panel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the full control tree into the page passed as __ctrl. FrameworkInitialize passes Me.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As collection_refundrequestview_aspx)
        ' Runs before any control is created, so the CultureInfo.CurrentCulture used by every
        ' data-binding handler already reflects the page culture.
        Me.InitializeCulture()
        ' The form is built completely, with every inherited control field assigned, before it is
        ' added to the page.
        Dim form As HtmlForm = Me.__BuildControlform1()
        Dim parser As IParserAccessor = __ctrl
        ' form1 becomes child 0 of the page, the index __Render__control1 relies on.
        parser.AddParsedSubObject(form)
        ' The page is written by __Render__control1 rather than by default child rendering. That
        ' method emits the surrounding markup and then renders the form.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__Render__control1))
    End Sub

    ''' <summary>
    ''' Receives the writer and the page as parameterContainer. The page's own children render only
    ''' through the explicit call near the end. Me.Request(name) searches QueryString, then Form,
    ''' then Cookies, then ServerVariables, and returns the first match.
    ''' </summary>
    Private Sub __Render__control1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        ' The resource text from offset 4570, 30184 characters long, ends inside a single-quoted
        ' script string, so the next write must be the Cmodule value and the literal after it must
        ' close that quote.
        Me.WriteUTF8ResourceString(__w, 4570, 30184, True)
        ' JavaScriptStringEncode escapes quotes, backslashes and control characters, so a request
        ' value cannot end the script string early. A missing value writes an empty string and the
        ' comparison with "NS" is false.
        __w.Write(System.Web.HttpUtility.JavaScriptStringEncode(Me.Request("Cmodule")))
        ' When Cmodule is NS the script closes the dialog in the outer frame and the current one.
        ' The text then opens the next quoted literal, which receives the module value.
        __w.Write("' == ""NS"") {" & vbCrLf & "                                window.parent.parent.frames.parent.$('#CallingPageDiv').dialog('close');" & vbCrLf & "                                $(this).dialog('close');" & vbCrLf & "                            }" & vbCrLf & "                            if ('")
        ' Encoded for the same reason as Cmodule; the value lands inside the quote opened by the
        ' previous write.
        __w.Write(System.Web.HttpUtility.JavaScriptStringEncode(Me.Request("module")))
        ' Starts at 34754, which is 4570 + 30184, so the two resource reads cover one unbroken
        ' range. Changing either length means shifting the other.
        Me.WriteUTF8ResourceString(__w, 34754, 5726, True)
        ' Index 0 is form1, the only child added in __BuildControlTree. Any control added before
        ' it would be rendered here instead of the form.
        parameterContainer.Controls(0).RenderControl(__w)
        ' Closing tags are written last, so every control in the form ends up inside the body.
        __w.Write(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
    End Sub

    ''' <summary>
    ''' Runs on every request in a fixed order: base setup, resource pointer, control tree, file
    ''' dependencies, then input validation.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        ' The base call runs first, so the page is set up before the resource pointer is set and
        ' the tree is built.
        MyBase.FrameworkInitialize()
        ' Must run before __BuildControlTree, because the resource-based literal controls read
        ' their text through this pointer while the tree is built.
        Me.SetStringResourcePointer(__stringResource, 0)
        ' Every inherited control field is assigned during this call, so all of them are set
        ' before Init runs.
        Me.__BuildControlTree(Me)
        ' Reuses the list the constructor built once, rather than building it again on each
        ' request.
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' Turns on request validation for form, query string and cookie values. Later reads
        ' through Request, such as Cmodule and module in the render method, throw
        ' HttpRequestValidationException on markup-like input.
        Me.Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        ' The page uses this value to tie posted view state to this page type.
        Return 153796484
    End Function

    ''' <summary>
    ''' Delegates to the base, which runs the full page life cycle, FrameworkInitialize included.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
