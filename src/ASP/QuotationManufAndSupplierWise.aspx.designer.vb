Option Explicit On

Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    Public Class pharmacystore_quotationmanufandsupplierwise_aspx
        Inherits Global.PharmacyStore_QuotationManufAndSupplierWise
        Implements Global.System.Web.SessionState.IRequiresSessionState

        Private Const ItemBreak As String = vbCrLf & "                                            "
        Private Const FooterBreak As String = vbCrLf & "                                        "
        Private Const FieldBreak As String = vbCrLf & "                                    "
        Private Const TopBreak As String = vbCrLf & "                "
        Private Const FieldNext As String = vbCrLf & "                                </td>" & vbCrLf & "                                <td>" & FieldBreak
        Private Const RightCell As String = "width: 5%; text-align: right;"
        Private Const BadgeStyle As String = "style='border: solid 1px;background-color: #9E4E4E;width: 39%;padding: 2px;color: white;border-radius: 9px;padding-left: 6px;'"
        Private Const HiddenBadgeStyle As String = "style='display:none;'"

        Private Const PanelTableStart As String = vbCrLf & "            <div class=""TabSectionBody"">" &
            vbCrLf & "                <div class=""UserControlDiv"">" &
            vbCrLf & "                    <div class=""Content"">" &
            vbCrLf & "                        <table style=""width: 100%;"" cellpadding=""4"">" &
            vbCrLf & "                            <tr>"

        Private Const DialogTop As String = vbCrLf & "                    <table style=""width: 100%;"" class=""wrapper"">" &
            vbCrLf & "                        <tr>" &
            vbCrLf & "                            <td class=""GridViewHeaderBackgroundDarkBlue"">" &
            vbCrLf & "                                "

        Private Const DialogMiddle As String = vbCrLf & "                            </td>" &
            vbCrLf & "                        </tr>" &
            vbCrLf & "                        <tr class=""EHEADER"">" &
            vbCrLf & "                            <td style=""text-align: center;"">Modify/Remove Reason" &
            vbCrLf & "                            </td>" &
            vbCrLf & "                        </tr>" &
            vbCrLf & "                        <tr class=""row-background"">" &
            vbCrLf & "                            <td>" &
            vbCrLf & "                                <table style=""margin: 17px;"">" &
            vbCrLf & "                                    <tr>" &
            vbCrLf & "                                        <td class=""style1"">Reason <span style=""color: red;"">*</span>" &
            vbCrLf & "                                        </td>" &
            vbCrLf & "                                        <td>" &
            vbCrLf & "                                            "

        Private Const DialogBottom As String = vbCrLf & "                                        </td>" &
            vbCrLf & "                                    </tr>" &
            vbCrLf & "                                    <tr>" &
            vbCrLf &
            vbCrLf & "                                        <td align=""center"" colspan=""2"" style=""padding-top: 14px;"">" &
            vbCrLf & "                                            "

        Private Const DialogEnd As String = vbCrLf & "                            </td>" &
            vbCrLf & "                        </tr>" &
            vbCrLf & "                    </table>" &
            vbCrLf & "                "

        Private Const HeadScriptsAndStyles As String = vbCrLf & "    <script src=""../Script/jquery-1.4.1.min.js"" type=""text/javascript""></script>" &
            vbCrLf & "    <script src=""../Script/Validation.min.js"" type=""text/javascript""></script>" &
            vbCrLf & "    <script src=""../Script/jquery-ui.min.js"" type=""text/javascript""></script>" &
            vbCrLf & "    <script src=""../Script/NewCalendar.min.js"" type=""text/javascript""></script>" &
            vbCrLf & "    <script src=""../Script/jquery.blockUI.js"" type=""text/javascript""></script>" &
            vbCrLf & "    <script src=""QuotationManufAndSupplierWise.js?v=1.17"" type=""text/javascript""></script>" &
            vbCrLf & "    <style type=""text/css"">" &
            vbCrLf & "        .buttonClass {" &
            vbCrLf & "            margin: 3px 0 0 5px;" &
            vbCrLf & "            background-color: #397CA8;" &
            vbCrLf & "            background: -webkit-linear-gradient(#4dc3ff, #005C87);" &
            vbCrLf & "            filter: progid:DXImageTransform.Microsoft.gradient(startColorstr = '#4dc3ff', endColorstr = '#005C87');" &
            vbCrLf & "            background: -o-linear-gradient(#4dc3ff, #005C87);" &
            vbCrLf & "            background: -moz-linear-gradient(#4dc3ff, #005C87);" &
            vbCrLf & "            background: linear-gradient(#4dc3ff, #005C87);" &
            vbCrLf & "            color: white;" &
            vbCrLf & "            border: 1px solid #cccccc;" &
            vbCrLf & "            width: 68px;" &
            vbCrLf & "            height: 28px;" &
            vbCrLf & "            font-size: 14px;" &
            vbCrLf & "            cursor: pointer;" &
            vbCrLf & "            text-decoration: none;" &
            vbCrLf & "        }" &
            vbCrLf &
            vbCrLf & "            .buttonClass:hover {" &
            vbCrLf & "                background-image: none;" &
            vbCrLf & "                color: white;" &
            vbCrLf & "                box-shadow: none;" &
            vbCrLf & "            }" &
            vbCrLf &
            vbCrLf & "        .AutoExtender {" &
            vbCrLf & "            font-family: Calibri, Candara, Segoe, Segoe UI, Optima, Arial, sans-serif;" &
            vbCrLf & "            font-size: 15px !important;" &
            vbCrLf & "            font-weight: normal;" &
            vbCrLf & "            border: solid 1px #006699;" &
            vbCrLf & "            line-height: 20px;" &
            vbCrLf & "            padding: 10px;" &
            vbCrLf & "            background-color: White;" &
            vbCrLf & "            z-index: 50000 !important;" &
            vbCrLf & "        }" &
            vbCrLf &
            vbCrLf & "        .AutoExtenderList {" &
            vbCrLf & "            border-bottom: dotted 1px #006699;" &
            vbCrLf & "            cursor: pointer;" &
            vbCrLf & "            color: Maroon;" &
            vbCrLf & "        }" &
            vbCrLf &
            vbCrLf & "        #divreq {" &
            vbCrLf & "            background-color: white;" &
            vbCrLf & "        }" &
            vbCrLf &
            vbCrLf & "        .AutoExtenderHighlight {" &
            vbCrLf & "            color: White;" &
            vbCrLf & "            background-color: #006699;" &
            vbCrLf & "            cursor: pointer;" &
            vbCrLf & "        }" &
            vbCrLf &
            vbCrLf & "        #overlay {" &
            vbCrLf & "            display: none;" &
            vbCrLf & "            position: fixed;" &
            vbCrLf & "            top: 0;" &
            vbCrLf & "            left: 0;" &
            vbCrLf & "            width: 100%;" &
            vbCrLf & "            height: 100%;" &
            vbCrLf & "            background-color: rgba(0,0,0,0.8); /* show background */" &
            vbCrLf & "            z-index: 99999999; /* on top of everything */" &
            vbCrLf & "        }" &
            vbCrLf &
            vbCrLf & "        .containerOverLay {" &
            vbCrLf & "            position: absolute;" &
            vbCrLf & "            top: 50%;" &
            vbCrLf & "            left: 50%;" &
            vbCrLf & "            transform: translate(-50%,-50%);" &
            vbCrLf & "            position: relative;" &
            vbCrLf & "            width: 100%;" &
            vbCrLf & "            height: auto;" &
            vbCrLf & "            text-align: center;" &
            vbCrLf & "        }" &
            vbCrLf & "         .ui-menu .ui-menu-item{" &
            vbCrLf & "           zoom:unset !important;" &
            vbCrLf & "        }" &
            vbCrLf & "    </style>" &
            vbCrLf

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/PharmacyStore/QuotationManufAndSupplierWise.aspx"
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        Private Shared Sub AddParsed(ByVal parent As IParserAccessor, ByVal ParamArray children As Object())
            For Each child As Object In children
                If TypeOf child Is String Then
                    parent.AddParsedSubObject(New LiteralControl(CStr(child)))
                Else
                    parent.AddParsedSubObject(child)
                End If
            Next
        End Sub

        Private Shared Function ItemCell(ByVal style As String) As String
            Return vbCrLf & "                                        </td>" & vbCrLf & "                                        <td style=""" & style & """>" & ItemBreak
        End Function

        Private Shared Function FooterCell(ByVal style As String) As String
            Return vbCrLf & "                                    </td>" & vbCrLf & "                                    <td style=""" & style & """>" & FooterBreak
        End Function

        Private Shared Function GridHeader(ByVal headings As String) As String
            Return vbCrLf & "                        <table style=""width: 100%;"">" & vbCrLf & "                            <thead>" & vbCrLf & "                                <tr>" & headings & "</tr>" & vbCrLf & "                            </thead>" & vbCrLf & "                            <tbody>" & vbCrLf & "                        "
        End Function

        Private Shared Function FieldCell(ByVal caption As String) As String
            Return vbCrLf & "                                </td>" & vbCrLf & "                                <td>" & caption & vbCrLf & "                                </td>" & vbCrLf & "                                <td>" & FieldBreak
        End Function

        Private Function CreateHidden(ByVal id As String) As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            hidden.TemplateControl = Me
            hidden.Attributes("type") = "hidden"
            hidden.ID = id
            Return hidden
        End Function

        Private Function CreateBoundHidden(ByVal id As String, ByVal getValue As Func(Of Object)) As HtmlInputHidden
            Dim hidden As HtmlInputHidden = CreateHidden(id)
            AddHandler hidden.DataBinding, Sub(sender As Object, e As EventArgs) hidden.Value = Convert.ToString(getValue(), CultureInfo.CurrentCulture)
            Return hidden
        End Function

        Private Function CreateBoundLiteral(ByVal before As String, ByVal after As String, ByVal getValue As Func(Of Object)) As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(2, 1)
            literal.TemplateControl = Me
            literal.SetStaticString(0, before)
            literal.SetStaticString(1, after)
            AddHandler literal.DataBinding, Sub(sender As Object, e As EventArgs) literal.SetDataBoundString(0, Convert.ToString(getValue(), CultureInfo.CurrentCulture))
            Return literal
        End Function

        Private Function CreateText(ByVal id As String, ByVal ParamArray attributes As String()) As HtmlInputText
            Dim text As New HtmlInputText()
            text.TemplateControl = Me
            text.Attributes("type") = "text"
            For index As Integer = 0 To attributes.Length - 2 Step 2
                text.Attributes(attributes(index)) = attributes(index + 1)
            Next
            text.ID = id
            Return text
        End Function

        Private Function CreateRowButton(ByVal id As String, ByVal imageUrl As String, ByVal commandName As String, ByVal toolTip As String, ByVal getArgument As Func(Of Object)) As ImageButton
            Dim button As New ImageButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = id
            button.ImageUrl = imageUrl
            button.Attributes("Style") = "padding: 1px"
            button.CommandName = commandName
            button.CssClass = "NewButton"
            button.ToolTip = toolTip
            If getArgument IsNot Nothing Then
                AddHandler button.DataBinding, Sub(sender As Object, e As EventArgs) button.CommandArgument = Convert.ToString(getArgument(), CultureInfo.CurrentCulture)
            End If
            Return button
        End Function

        Private Function BuildTitle() As HtmlTitle
            Dim pageTitle As New HtmlTitle()
            AddParsed(pageTitle, "Quotation Supplier&Manufacturer Wise")
            Return pageTitle
        End Function

        Private Shared Function CreateStyleLink(ByVal href As String) As HtmlLink
            Dim link As New HtmlLink()
            link.Href = href
            link.Attributes("rel") = "stylesheet"
            link.Attributes("type") = "text/css"
            Return link
        End Function

        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            AddParsed(head,
                BuildTitle(),
                CreateStyleLink("../CSS/EMRStyle.css"),
                CreateStyleLink("../CSS/EMRPatientRecord.css"),
                vbCrLf & "    ",
                CreateStyleLink("../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"),
                vbCrLf & "    ",
                CreateStyleLink("../CSS/jquery-DT-pagination.css"),
                HeadScriptsAndStyles)
            Return head
        End Function

        Private Function BuildScriptManager1() As ScriptManager
            Dim manager As New ScriptManager()
            ScriptManager1 = manager
            manager.ID = "ScriptManager1"
            manager.EnablePageMethods = True
            Return manager
        End Function

        Private Sub BuildProgressTemplate(ByVal container As Control)
            AddParsed(container, vbCrLf & "                <div style=""width: 61%; margin-top: -3%;"" class=""divNormalMessage"">" & vbCrLf & "                    Processing.. Please Wait...</div>" & vbCrLf & "            ")
        End Sub

        Private Function BuildUpdateProgress1() As UpdateProgress
            Dim progress As New UpdateProgress()
            UpdateProgress1 = progress
            progress.ProgressTemplate = New CompiledTemplateBuilder(AddressOf BuildProgressTemplate)
            progress.ID = "UpdateProgress1"
            progress.AssociatedUpdatePanelID = "UpdHome"
            Return progress
        End Function

        Private Function CreateCloseButton(ByVal id As String) As ImageButton
            Dim button As New ImageButton()
            button.ApplyStyleSheetSkin(Me)
            button.Attributes("Style") = "width: 18px; height: 26px;"
            button.ID = id
            button.ImageUrl = "../Img/whiteclose.png"
            Return button
        End Function

        Private Shared Function CreateReasonArea(ByVal id As String) As HtmlTextArea
            Dim area As New HtmlTextArea()
            area.Attributes("class") = "Mandatory"
            area.Attributes("style") = "width: 100%;"
            area.ID = id
            Return area
        End Function

        Private Shared Function CreateDialogButton(ByVal id As String, ByVal value As String) As HtmlInputButton
            Dim button As New HtmlInputButton()
            button.Attributes("type") = "button"
            button.ID = id
            button.Attributes("style") = "width: 14%;"
            button.Value = value
            button.Attributes("class") = "NewButton"
            Return button
        End Function

        Private Function BuildReasonDialog() As HtmlGenericControl
            Dim dialog As New HtmlGenericControl("div")
            DivReasonDialog = dialog
            dialog.TemplateControl = Me
            dialog.ID = "DivReasonDialog"
            dialog.Visible = False
            dialog.Attributes("class") = "LGShadow LGBorder"
            dialog.Attributes("style") = "width: 32%; position: absolute; top: 50%;left: 50%; transform:translate(-50%,-50%);" & vbCrLf & "                    color: black;z-index:1;"
            btnResonDialogClose = CreateCloseButton("btnResonDialogClose")
            txtReason = CreateReasonArea("txtReason")
            BtnSaveEdit = CreateDialogButton("BtnSaveEdit", "Save")
            AddParsed(dialog, DialogTop, btnResonDialogClose, DialogMiddle, txtReason, DialogBottom, BtnSaveEdit, DialogEnd)
            Return dialog
        End Function

        Private Function BuildDeleteDialog() As HtmlGenericControl
            Dim dialog As New HtmlGenericControl("div")
            DivDelete = dialog
            dialog.TemplateControl = Me
            dialog.ID = "DivDelete"
            dialog.Visible = False
            dialog.Attributes("class") = "LGShadow LGBorder"
            dialog.Attributes("style") = "width: 32%; position: absolute; top: 50%; left: 50%;transform:translate(-50%,-50%); color: black;z-index:1;"
            BtnDeletClose = CreateCloseButton("BtnDeletClose")
            txtDeleteReason = CreateReasonArea("txtDeleteReason")
            btnDelete = CreateDialogButton("btnDelete", "Delete")
            AddParsed(dialog, DialogTop, BtnDeletClose, DialogMiddle, txtDeleteReason, DialogBottom, btnDelete, DialogEnd)
            Return dialog
        End Function

        Private Function CreateWiseRadio(ByVal id As String, ByVal text As String, ByVal isChecked As Boolean) As RadioButton
            Dim radio As New RadioButton()
            radio.ApplyStyleSheetSkin(Me)
            radio.ID = id
            If isChecked Then
                radio.Checked = True
            End If
            radio.AutoPostBack = True
            radio.GroupName = "wise"
            radio.Text = text
            Return radio
        End Function

        Private Function BuildManufSupplierLabel() As Label
            Dim label As New Label()
            labManufSupplier = label
            label.ApplyStyleSheetSkin(Me)
            label.ID = "labManufSupplier"
            AddParsed(label, "Manufacturer")
            Return label
        End Function

        Private Shared Function CreateAmountLabel(ByVal id As String, ByVal cssClass As String) As HtmlGenericControl
            Dim label As New HtmlGenericControl("label")
            label.ID = id
            label.Attributes("class") = cssClass
            Return label
        End Function

        Private Function BuildContent() As HtmlGenericControl
            Dim content As New HtmlGenericControl("div")
            divcontent = content
            content.TemplateControl = Me
            content.ID = "divcontent"
            content.Attributes("style") = " border: 1px solid #ccc;"

            txtQuotationNo = CreateText("txtQuotationNo", "class", "ReadOnly", "readonly", "readonly", "style", "width: 28%;")
            txtDtae = CreateText("txtDtae", "style", "width: 35%;", "class", "ReadOnly", "readonly", "readonly")
            RadManufWise = CreateWiseRadio("RadManufWise", "Manufacturer Wise", True)
            RadSupplierWise = CreateWiseRadio("RadSupplierWise", "Supplier Wise", False)
            txtManufacturer = CreateText("txtManufacturer", "autofocus", "", "autocomplete", "off", "style", "width: 70%;", "class", "Mandatory")
            HidManufacturer = CreateHidden("HidManufacturer")
            txtSupplier = CreateText("txtSupplier", "style", "width: 70%;", "class", "Mandatory")
            txtSupplier.Visible = False
            hidSupplier = CreateHidden("hidSupplier")
            txtExpiryDate = CreateText("txtExpiryDate", "style", "width: 28%;", "class", "Mandatory", "autocomplete", "off", "onclick", "javascript: NewCal('txtExpiryDate', 'ddmmyyyy')")
            txtRepresentative = CreateText("txtRepresentative", "style", "width: 70%;", "autocomplete", "off")
            txtNetAmount = CreateAmountLabel("txtNetAmount", "redText-bg")
            txtNetAmount.Attributes("style") = "font-size:2em;"
            hidNetAmount = CreateHidden("hidNetAmount")
            txtTotalAmount = CreateAmountLabel("txtTotalAmount", "redText-bg")
            txtTaxAmount = CreateAmountLabel("txtTaxAmount", "redText-nr")
            txtDiscount = CreateAmountLabel("txtDiscount", "redText-nr")
            SpnPurchaseDays = New HtmlGenericControl("span")
            SpnPurchaseDays.ID = "SpnPurchaseDays"
            hidTaxBasedOn = CreateHidden("hidTaxBasedOn")
            hdnMode = CreateHidden("hdnMode")

            AddParsed(content,
                PanelTableStart & vbCrLf & "                                <td style=""width: 5%;"">Quotation #:" & vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width: 4%;"">" & FieldBreak,
                txtQuotationNo,
                FieldCell("Date"),
                txtDtae,
                FieldNext,
                RadManufWise,
                FooterBreak,
                RadSupplierWise,
                FieldBreak & FieldNext,
                BuildManufSupplierLabel(),
                FieldNext,
                txtManufacturer,
                FieldBreak,
                HidManufacturer,
                FieldBreak,
                txtSupplier,
                FieldBreak,
                hidSupplier,
                FieldCell("Expiry Date"),
                txtExpiryDate,
                FieldCell("Representative"),
                txtRepresentative,
                FieldCell("Net Amt"),
                txtNetAmount,
                FooterBreak,
                hidNetAmount,
                FieldCell("Total Amt"),
                txtTotalAmount,
                FieldCell("Tax"),
                txtTaxAmount,
                FieldCell("<b>Disc</b>"),
                txtDiscount,
                FieldNext,
                SpnPurchaseDays,
                "&nbsp;Days&nbsp;Purchased&nbsp;and&nbsp;Issued&nbsp;Quantity" & vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        </table>" & vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & "                    <div class=""DivContent"">" & vbCrLf & "                        ",
                hidTaxBasedOn,
                vbCrLf & "                        ",
                hdnMode,
                vbCrLf & "                        ",
                BuildQuotationItems(),
                vbCrLf & "                    </div>" & TopBreak)
            Return content
        End Function

        Private Sub BuildQuotationItemsHeader(ByVal container As Control)
            AddParsed(container, GridHeader("<th>#</th><th>Item</th><th>Manuf</th><th>Qty</th><th>Free Qty</th><th>Rate</th><th>MRP</th><th>Tax</th><th>Tax Amt</th><th>Disc %</th><th>Disc Amt</th><th>Unit Rate</th><th>Value</th><th>Strength</th><th></th><th></th>"))
        End Sub

        Private Function BuildDeleteRowButton() As ImageButton
            Dim button As New ImageButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "imgDelete"
            button.Attributes("title") = "Clear"
            button.Attributes("Style") = "padding: 1px;" & vbCrLf & "                                                cursor: pointer;"
            button.CssClass = "NewButton"
            button.ImageUrl = "../Img/Clear.png"
            button.ToolTip = "Delete Row"
            button.CommandName = "DeleteRow"
            AddHandler button.DataBinding, Sub(sender As Object, e As EventArgs) button.CommandArgument = Convert.ToString(Eval("Slno"), CultureInfo.CurrentCulture)
            Return button
        End Function

        Private Sub BuildQuotationItemTemplate(ByVal container As Control)
            Dim centerCell As String = vbCrLf & "                                        </td>" & vbCrLf & "                                        <td class='' style=""width: 1%; text-align: center;"">" & ItemBreak
            AddParsed(container,
                CreateBoundLiteral(vbCrLf & vbCrLf & "                                    <tr id=""lstrow"">" & vbCrLf & "                                        <td style=""width: 2%;"">" & ItemBreak, ItemBreak, Function() Eval("Slno")),
                CreateBoundHidden("hidSlno", Function() Eval("Slno")),
                CreateBoundLiteral(ItemCell("width: 10%;white-space:normal;"), ItemBreak, Function() Eval("ITC_DESC")),
                CreateBoundHidden("hidItemName", Function() Eval("ITC_DESC")),
                ItemBreak,
                CreateBoundHidden("hidItemCode", Function() Eval("IT_CODE")),
                CreateBoundLiteral(ItemCell("width: 4%;"), ItemBreak, Function() Eval("MFC_ALIAS")),
                CreateBoundHidden("hidManufName", Function() Eval("MFC_ALIAS")),
                ItemBreak,
                CreateBoundHidden("hidmanufCode", Function() Eval("MF_CODE")),
                CreateBoundLiteral(ItemCell(RightCell), ItemBreak, Function() QtyRoundFn(CDec(Val(Eval("QUN_QTY"))))),
                CreateBoundHidden("hidQty", Function() QtyRoundFn(CDec(Val(Eval("QUN_QTY"))))),
                CreateBoundLiteral(ItemCell(RightCell), ItemBreak, Function() QtyRoundFn(CDec(Val(Eval("QUN_FREEQTY"))))),
                CreateBoundHidden("hidFreeQty", Function() QtyRoundFn(CDec(Val(Eval("QUN_FREEQTY"))))),
                CreateBoundLiteral(ItemCell(RightCell), ItemBreak, Function() RateRoundFn(CDec(Val(Eval("QUN_RATE"))))),
                CreateBoundHidden("hidRate", Function() RateRoundFn(CDec(Val(Eval("QUN_RATE"))))),
                CreateBoundLiteral(ItemCell(RightCell), ItemBreak, Function() RateRoundFn(CDec(Val(Eval("QUN_MRP"))))),
                CreateBoundHidden("hidMrp", Function() RateRoundFn(CDec(Val(Eval("QUN_MRP"))))),
                CreateBoundLiteral(ItemCell("width: 5%; padding-left: 8px;"), ItemBreak, Function() Eval("TXC_DESC")),
                CreateBoundHidden("hidTaxName", Function() Eval("TXC_DESC")),
                ItemBreak,
                CreateBoundHidden("hidTaxid", Function() Eval("TX_CODE")),
                ItemBreak,
                CreateBoundHidden("hidTaxPurPercent", Function() CDec(Val(Eval("TXN_PURPER")))),
                ItemBreak,
                CreateBoundHidden("hidTaxMrpPercent", Function() CDec(Val(Eval("TXN_MRPPER")))),
                ItemBreak,
                CreateBoundHidden("hidFreeQtyTax", Function() Eval("TXC_FREEQTYTAX")),
                CreateBoundLiteral(ItemCell(RightCell), ItemBreak, Function() RateRoundFn(CDec(Val(Eval("QUN_TAXAMT"))))),
                CreateBoundHidden("hidTaxAmount", Function() RateRoundFn(CDec(Val(Eval("QUN_TAXAMT"))))),
                CreateBoundLiteral(ItemCell(RightCell), ItemBreak, Function() RateRoundFn(CDec(Val(Eval("QUN_DISPER"))))),
                CreateBoundHidden("hidDiscPercent", Function() RateRoundFn(CDec(Val(Eval("QUN_DISPER"))))),
                CreateBoundLiteral(ItemCell(RightCell), ItemBreak, Function() RateRoundFn(CDec(Val(Eval("QUN_DISAMT"))))),
                CreateBoundHidden("hidDiscountAmount", Function() RateRoundFn(CDec(Val(Eval("QUN_DISAMT"))))),
                CreateBoundLiteral(ItemCell(RightCell), ItemBreak, Function() RateRoundFn(CDec(Val(Eval("QUN_NETUNITRATE"))))),
                CreateBoundHidden("hidUnitRate", Function() RateRoundFn(CDec(Val(Eval("QUN_NETUNITRATE"))))),
                CreateBoundLiteral(ItemCell(RightCell), ItemBreak, Function() RateRoundFn(CDec(Val(Eval("Value"))))),
                CreateBoundHidden("HidValue", Function() RateRoundFn(CDec(Val(Eval("Value"))))),
                CreateBoundLiteral(ItemCell("width: 5%;"), ItemBreak, Function() IIf(IsDBNull(Eval("ITC_STRENGTH")), "", Eval("ITC_STRENGTH"))),
                CreateBoundHidden("hidStrength", Function() IIf(IsDBNull(Eval("ITC_STRENGTH")), "", Eval("ITC_STRENGTH"))),
                centerCell,
                CreateRowButton("ImageButton1", "../Img/Edit.png", "EditRow", "Edit Item", Function() Eval("Slno")),
                ItemBreak,
                CreateBoundHidden("hidSaved", Function() Eval("SAVED")),
                ItemBreak,
                CreateBoundHidden("hidRemoved", Function() Eval("REMOVED")),
                centerCell,
                BuildDeleteRowButton(),
                vbCrLf & "                                        </td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                            ")
        End Sub

        Private Sub BuildQuotationFooterTemplate(ByVal container As Control)
            Dim discPercent As HtmlInputText = CreateText("txtDiscPercent", "autocomplete", "off", "style", "text-align: right;" & vbCrLf & "                                            width: 48px;", "onkeypress", "return numOnly(event);")
            discPercent.MaxLength = 10
            AddParsed(container,
                vbCrLf & "                                <tr id=""lstrow"">" & vbCrLf & "                                    <td style=""width: 2%;"">" & FooterBreak,
                CreateHidden("HidFooterSlno"),
                FooterCell("width: 10%;"),
                CreateText("txtItemName", "autocomplete", "off", "class", "Mandatory"),
                FooterBreak,
                CreateHidden("hidItemName"),
                FooterBreak,
                CreateHidden("hidItemCode"),
                FooterCell("width: 4%;"),
                CreateText("txtmanufacturer", "autocomplete", "off", "style", "width: 65px;", "readonly", "", "class", "ReadOnly Mandatory"),
                FooterBreak,
                CreateHidden("hidManufName"),
                FooterBreak,
                CreateHidden("hidmanufCode"),
                FooterCell("width: 5%;"),
                CreateText("txtQuantity", "style", "text-align: right; width: 50px;", "onkeypress", "return numDotOnly(event);", "class", "Mandatory"),
                FooterCell("width: 5%;"),
                CreateText("txtFreeQty", "autocomplete", "off", "style", "text-align: right; width: 62px;", "onkeypress", "return numOnly(event);"),
                FooterCell("width: 5%;"),
                CreateText("txtRate", "autocomplete", "off", "style", "text-align: right; width: 64px;", "onkeypress", "return numOnly(event);", "class", "Mandatory"),
                FooterCell("width: 5%;"),
                CreateText("txtMRP", "autocomplete", "off", "style", "text-align: right; width: 50px;", "onkeypress", "return numOnly(event);"),
                FooterCell("width: 5%;"),
                CreateText("txtTax", "autocomplete", "off", "style", "width: 107px;", "class", "Mandatory"),
                FooterBreak,
                CreateHidden("hidTaxName"),
                FooterBreak,
                CreateHidden("hidTaxid"),
                FooterBreak,
                CreateHidden("hidTaxPurPercent"),
                FooterBreak,
                CreateHidden("hidTaxMrpPercent"),
                FooterBreak,
                CreateHidden("hidFreeQtyTax"),
                FooterCell("width: 5%;"),
                CreateText("txtTaxAmount", "autocomplete", "off", "class", "ReadOnly", "readonly", "", "style", "text-align: right; width: 73px;", "onkeypress", "return numOnly(event);"),
                FooterCell("width: 5%;"),
                discPercent,
                FooterCell("width: 5%;"),
                CreateText("txtDiscountAmount", "autocomplete", "off", "class", "ReadOnly", "style", "text-align: right;" & vbCrLf & "                                            width: 60px;", "readonly", ""),
                FooterCell("width: 5%;"),
                CreateText("txtunitrate", "autocomplete", "off", "class", "ReadOnly", "style", "text-align: right;" & vbCrLf & "                                            width: 50px;", "readonly", ""),
                FooterCell("width: 5%;"),
                CreateText("txtValue", "autocomplete", "off", "class", "ReadOnly", "style", "text-align: right;" & vbCrLf & "                                            width: 76px;", "readonly", ""),
                FooterCell("width: 5%;"),
                CreateText("txtStrength", "autocomplete", "off", "class", "ReadOnly", "style", "text-align: left;" & vbCrLf & "                                            width: 95px;", "readonly", ""),
                vbCrLf & "                                    </td>" & vbCrLf & "                                    <td class='' style=""width: 1%; text-align: center;"">" & FooterBreak,
                CreateRowButton("ImageButton1", "../Img/OK.png", "AddRow", "Add Item", Nothing),
                FooterBreak,
                CreateHidden("hidSaved"),
                FooterBreak,
                CreateHidden("hidRemoved"),
                vbCrLf & vbCrLf & "                                    </td>" & vbCrLf & "                                    <td class='' style=""width: 1%; text-align: center;"">&nbsp;" & FooterBreak,
                CreateRowButton("ImageButton2", "../Img/Clear.png", "ClearTxt", "Clear", Nothing),
                vbCrLf & "                                    </td>" & vbCrLf & "                                </tr>" & vbCrLf & "                                </tbody> </table>" & vbCrLf & "                            ")
        End Sub

        Private Function BuildQuotationItems() As Repeater
            Dim items As New Repeater()
            RptQuotationItems = items
            items.HeaderTemplate = New CompiledTemplateBuilder(AddressOf BuildQuotationItemsHeader)
            items.ItemTemplate = New CompiledTemplateBuilder(AddressOf BuildQuotationItemTemplate)
            items.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildQuotationFooterTemplate)
            items.ID = "RptQuotationItems"
            Return items
        End Function

        Private Shared Function CreateListItem(ByVal value As String, ByVal text As String) As ListItem
            Dim item As New ListItem()
            item.Value = value
            item.Text = text
            Return item
        End Function

        Private Function BuildCmbSelection() As HtmlSelect
            Dim selection As New HtmlSelect()
            CmbSelection = selection
            selection.ID = "CmbSelection"
            selection.Attributes("style") = "width: 61px;"
            AddParsed(selection, CreateListItem("B", "Both"), CreateListItem("S", "Supplier"), CreateListItem("M", "Manufacturer"))
            Return selection
        End Function

        Private Sub BuildSearchHeader(ByVal container As Control)
            AddParsed(container, GridHeader("<th>#</th><th>Quotation #</th><th>Date</th><th>Supplier/Manufacturer</th><th>Representative</th><th>User</th><th>Status</th><th></th>"))
        End Sub

        Private Function BuildSearchRowLiteral() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(10, 9)
            literal.TemplateControl = Me
            literal.SetStaticString(0, vbCrLf & "                                    <tr id=""lstrow"">" & vbCrLf & "                                        <td style=""width: 2%;text-align:right;"">" & ItemBreak)
            literal.SetStaticString(1, ItemCell("width: 10%;text-align:right;padding-right:1em;"))
            literal.SetStaticString(2, ItemCell("width: 10%;"))
            literal.SetStaticString(3, vbCrLf & "                                        </td>" & vbCrLf & "                                        <td ")
            literal.SetStaticString(4, ">" & ItemBreak)
            literal.SetStaticString(5, ItemCell("width: 10%;"))
            literal.SetStaticString(6, ItemCell("width: 10%;"))
            literal.SetStaticString(7, vbCrLf & "                                        </td>" & vbCrLf & "                                        <td class='' style=""width: 10%;"">" & ItemBreak & "<div ")
            literal.SetStaticString(8, ">" & vbCrLf & "                                                Expired" & vbCrLf & "                                            </div>" & ItemBreak & "<div ")
            literal.SetStaticString(9, ">" & vbCrLf & "                                                Cancelled</div>" & vbCrLf & "                                        </td>" & vbCrLf & "                                        <td class='' style=""width: 10%; text-align: right;"">" & ItemBreak)
            AddHandler literal.DataBinding, AddressOf BindSearchRowLiteral
            Return literal
        End Function

        Private Sub BindSearchRowLiteral(ByVal sender As Object, ByVal e As EventArgs)
            Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            literal.SetDataBoundString(0, Convert.ToString(Eval("Slno"), CultureInfo.CurrentCulture))
            literal.SetDataBoundString(1, Convert.ToString(Eval("QU_NO"), CultureInfo.CurrentCulture))
            literal.SetDataBoundString(2, New GenFunction().GetDateString(CDate(Eval("QUD_DATE")), "dd/MM/yyyy"))
            literal.SetDataBoundString(3, Convert.ToString(IIf(Not IsDBNull(Eval("SUC_NAME")), "style='width: 10%;'", "style='width: 10%;color: #1F30E4;'"), CultureInfo.CurrentCulture))
            literal.SetDataBoundString(4, HttpUtility.HtmlEncode(Convert.ToString(IIf(Not IsDBNull(Eval("SUC_NAME")), Eval("SUC_NAME"), Eval("MFC_DESC")), CultureInfo.CurrentCulture)))
            literal.SetDataBoundString(5, Convert.ToString(IIf(Not IsDBNull(Eval("QUC_DESC")), Eval("QUC_DESC"), ""), CultureInfo.CurrentCulture))
            literal.SetDataBoundString(6, Convert.ToString(Eval("USC_NAME"), CultureInfo.CurrentCulture))
            literal.SetDataBoundString(7, Convert.ToString(IIf(Eval("Expiry") = "Y", BadgeStyle, HiddenBadgeStyle), CultureInfo.CurrentCulture))
            literal.SetDataBoundString(8, Convert.ToString(IIf(Eval("QUC_CANCEL") = "Y", BadgeStyle, HiddenBadgeStyle), CultureInfo.CurrentCulture))
        End Sub

        Private Sub BuildSearchItemTemplate(ByVal container As Control)
            AddParsed(container,
                BuildSearchRowLiteral(),
                CreateRowButton("ImageButton1", "../Img/Edit.png", "EditRow", "Edit Item", Function() Eval("QUC_slno")),
                ItemBreak,
                CreateBoundHidden("hidSelectionprocess", Function() Eval("SelectionProcess")),
                ItemBreak,
                CreateBoundHidden("hidCanceled", Function() Eval("QUC_CANCEL")),
                vbCrLf & "                                        </td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                            ")
        End Sub

        Private Sub BuildSearchFooter(ByVal container As Control)
            AddParsed(container, vbCrLf & "                                </tbody> </table>" & vbCrLf & "                            ")
        End Sub

        Private Function BuildRptSearch() As Repeater
            Dim search As New Repeater()
            RptSearch = search
            search.HeaderTemplate = New CompiledTemplateBuilder(AddressOf BuildSearchHeader)
            search.ItemTemplate = New CompiledTemplateBuilder(AddressOf BuildSearchItemTemplate)
            search.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildSearchFooter)
            search.ID = "RptSearch"
            Return search
        End Function

        Private Function BuildView() As HtmlGenericControl
            Dim view As New HtmlGenericControl("div")
            DivView = view
            view.TemplateControl = Me
            view.ID = "DivView"
            view.Visible = False
            view.Attributes("style") = "border: 1px solid #ccc;margin-top:1em;"

            txtDate = CreateText("txtDate", "onclick", "javascript:NewCal1('txtDate','ddmmyyyy')", "style", "width: 60%;", "placeholder", "dd/MM/YYYY")
            txtQuotationNoSearch = CreateText("txtQuotationNoSearch", "style", "width:40%;", "onkeypress", "return numOnly(event);")
            txtSelection = CreateText("txtSelection")
            BtnSearch = New HtmlInputButton()
            BtnSearch.Attributes("type") = "button"
            BtnSearch.ID = "BtnSearch"
            BtnSearch.Value = "Search"
            BtnSearch.Attributes("class") = "NewButton"

            AddParsed(view,
                PanelTableStart & vbCrLf & "                                <td style=""width: 5%;"">Date" & vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width: 10%;"">" & FieldBreak,
                txtDate,
                vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width:26%;"">" & FieldBreak & "Quotation #:",
                txtQuotationNoSearch,
                vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width:18%;""> Mode" & FieldBreak,
                BuildCmbSelection(),
                FieldNext & "<label id=""lblQutionModeSel"">Supplier/Manufacture</label>" & FieldBreak,
                txtSelection,
                FieldNext,
                BtnSearch,
                vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        </table>" & vbCrLf & "                    </div>" & vbCrLf & "                    <div style="""">" & vbCrLf & "                        ",
                BuildRptSearch(),
                vbCrLf & "                    </div>" & TopBreak)
            Return view
        End Function

        Private Shared Function CreateToolButton(ByVal name As String, ByVal id As String, ByVal value As String, ByVal style As String) As HtmlInputButton
            Dim button As New HtmlInputButton()
            button.Name = name
            button.Attributes("type") = "button"
            button.Attributes("class") = "NewButton"
            button.ID = id
            button.Value = value
            button.Attributes("style") = style
            Return button
        End Function

        Private Function BuildFooterTools() As HtmlGenericControl
            Const ButtonStyle As String = "padding: 5px; height: 30px; width: 100px; margin-top: 3px; margin-right: 8px;"
            Const ToolBreak As String = vbCrLf & "                    "
            Dim tools As New HtmlGenericControl("div")
            divFooterTools = tools
            tools.TemplateControl = Me
            tools.ID = "divFooterTools"
            tools.Attributes("class") = "LGBorder LGShadow"
            tools.Attributes("style") = "position: fixed;" & vbCrLf & "                    bottom: 0; right:0; background-color: #797878; width: 100%; padding: 5px 10px 5px 10px;" & vbCrLf & "                    text-align: right;"

            btnClear = CreateToolButton("BtnNew", "btnClear", " New ", ButtonStyle)
            BTNprint = CreateToolButton("BTNprint", "BTNprint", " Print [Alt+P] ", ButtonStyle)
            btnSave = CreateToolButton("btnSave", "btnSave", " Save [Alt+S] ", "padding: 5px; height: 30px; width: 100px; margin-top: 3px; margin-right: 1%")
            BtnView = CreateToolButton("BtnView", "BtnView", " View ", ButtonStyle)
            BtnCancel = CreateToolButton("BtnCancel", "BtnCancel", " Delete ", ButtonStyle)
            HidSupplierBasedItem = CreateHidden("HidSupplierBasedItem")
            CloseButton = CreateToolButton("BTNclose", "CloseButton", " Close [Alt+C] ", "padding: 5px; height: 30px; width: 100px; margin-top: 3px;")

            AddParsed(tools,
                ToolBreak, btnClear,
                ToolBreak, BTNprint,
                ToolBreak, btnSave,
                ToolBreak, BtnView,
                ToolBreak, BtnCancel,
                ToolBreak, HidSupplierBasedItem,
                ToolBreak, CloseButton,
                TopBreak)
            Return tools
        End Function

        Private Sub BuildHomeContent(ByVal container As Control)
            hidtaxCalcBased = CreateHidden("hidtaxCalcBased")
            HidRateRound = CreateHidden("HidRateRound")
            HidQtyRound = CreateHidden("HidQtyRound")
            hidQuSlno = CreateHidden("hidQuSlno")
            AddParsed(container,
                TopBreak, hidtaxCalcBased,
                TopBreak, HidRateRound,
                TopBreak, HidQtyRound,
                TopBreak, hidQuSlno,
                TopBreak, BuildReasonDialog(),
                vbCrLf & "                             ", BuildDeleteDialog(),
                TopBreak, BuildContent(),
                TopBreak, BuildView(),
                TopBreak, BuildFooterTools(),
                vbCrLf & "            ")
        End Sub

        Private Function BuildUpdHome() As UpdatePanel
            Dim panel As New UpdatePanel()
            UpdHome = panel
            panel.ContentTemplate = New CompiledTemplateBuilder(AddressOf BuildHomeContent)
            panel.ID = "UpdHome"
            Return panel
        End Function

        Private Function BuildForm1() As HtmlForm
            Dim pageForm As New HtmlForm()
            form1 = pageForm
            pageForm.ID = "form1"
            pageForm.Attributes("autocomplete") = "off"
            AddParsed(pageForm,
                vbCrLf & "    <div>" & vbCrLf & "        <div id=""DivPopUp"" title=""Detailes"" style=""margin-top: 9px; color: rgb(55, 77, 97);"">" & vbCrLf & "            <div id=""DivContent1"" style=""width: 100%;"">" & vbCrLf & "            </div>" & vbCrLf & "        </div>" & vbCrLf & "        ",
                BuildScriptManager1(),
                vbCrLf & "        ",
                BuildUpdateProgress1(),
                vbCrLf & "        ",
                BuildUpdHome(),
                vbCrLf & "        <iframe id=""ItemWiseSearch"" width=""100%"" height=""100%"" style=""display: none;""></iframe>" & vbCrLf & "    </div>" & vbCrLf & "    ")
            Return pageForm
        End Function

        Private Sub BuildControlTree(ByVal target As pharmacystore_quotationmanufandsupplierwise_aspx)
            InitializeCulture()
            AddParsed(target,
                vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf,
                BuildHead(),
                vbCrLf & "<body>" & vbCrLf & "    ",
                BuildForm1(),
                vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Request.ValidateInput()
        End Sub

    End Class

End Namespace
