Imports System.Web.Services
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports Cylaza.Sysatro.CAS.Core
Imports Cylaza.Sysatro.CAS.Domain

Partial Class PharmacyStore_QuotationManufAndSupplierWise
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' One GenFunction instance per page object, shared by every handler for session checks, client
    ''' script injection, date parsing and error logging. The static web method cannot reach it, so
    ''' it creates its own.
    ''' </summary>
    Dim _genFun As New GenFunction
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The session check runs on every request, postbacks included, before any of the Session
        ' values below are read.
        _genFun.CheckSession()

        ' The setup below runs only on the first request. On postbacks the hidden fields and
        ' inputs it fills keep their values through the posted form and view state, so the
        ' rounding and tax settings stay in force without being read again.
        If Page.IsPostBack = False Then

            ' Request() looks in the query string, form, cookies and server variables. When a
            ' quotation serial number is supplied, FillDefaultValue at the end of this block loads
            ' that quotation for editing. Otherwise hidQuSlno stays empty, which every later step
            ' treats as a new quotation.
            If Not IsNothing(Request("QutSlno")) Then
                hidQuSlno.Value = Request("QutSlno")
            End If
            Dim _StoreBLL As New PharmacyStoreBLL()
            ' Store parameters are keyed by the store counter and HoCode held in the session. They
            ' supply the decimal places used for rates and quantities.
            Dim _StorePar As StoreParameterDto = _StoreBLL.LoadCommonParameters(Session("StoreCounter"), Session("HoCode"))

            ' Val turns a blank or non-numeric setting into 0, so only a positive number of
            ' decimal places replaces the markup default. For example, a setting of "3" makes
            ' every amount format as 12.500 instead of 12.50.
            If CInt(Val(_StorePar.HON_INVENTORYDECIMAL)) > 0 Then
                HidRateRound.Value = CInt(Val(_StorePar.HON_INVENTORYDECIMAL))
            End If
            ' The same rule applies to quantities through HidQtyRound, which QtyRoundFn reads when
            ' rows are bound.
            If CInt(Val(_StorePar.PSN_GRNQTYDECIMAL)) > 0 Then
                HidQtyRound.Value = CInt(Val(_StorePar.PSN_GRNQTYDECIMAL))
            End If
            Dim objStoreBLL As New PharmacyStoreBLL
            Dim storeparams As DataTable = objStoreBLL.GetStoreParams(Session("StoreCounter"))
            If storeparams.Rows.Count > 0 Then
                ' Purchase tax is marked as MRP-based ("M") only when the flag is exactly "Y". Any
                ' other value means purchase-rate based ("P"). With no parameter row,
                ' hidTaxBasedOn keeps whatever the markup gave it.
                If storeparams.Rows(0).Item("PSN_PURCHTAXMRPWISE") = "Y" Then
                    hidTaxBasedOn.Value = "M" 'mrp
                Else
                    hidTaxBasedOn.Value = "P" 'purchase
                End If
            End If

            Dim _BL As New IndentPreparationBLL
            Dim dtpurachseDays As New DataTable
            ' The purchase-days figure shown on the page comes from PSN_PURISSDAYS. When the store
            ' has no parameter row, the fixed fallback of 90 is shown instead.
            dtpurachseDays = _BL.GetStoreParameters(Session("StoreCounter"))
            If dtpurachseDays.Rows.Count > 0 Then
                SpnPurchaseDays.InnerText = dtpurachseDays.Rows(0).Item("PSN_PURISSDAYS")
            Else
                SpnPurchaseDays.InnerText = 90
            End If

            Dim _ParaDt As New DataTable
            _ParaDt = New PharmacyStoreBLL().GetPurchaseOrderParameters(Session("StoreCounter"), Session("HoCode"))
            If _ParaDt.Rows.Count > 0 Then
                ' Both "Y" and "S" switch supplier-based item selection on, and anything else
                ' switches it off. If the purchase order parameters return no row,
                ' HidSupplierBasedItem is left untouched.
                If (_ParaDt.Rows(0).Item("PSC_SUPP_ITEM") = "Y" Or _ParaDt.Rows(0).Item("PSC_SUPP_ITEM") = "S") Then
                    HidSupplierBasedItem.Value = "Y"
                Else

                    HidSupplierBasedItem.Value = "N"
                End If
            End If
            ' The invariant culture keeps "/" as the separator whatever the server culture is.
            ' This matches the dd/MM/yyyy pattern that SaveFunction passes to ConvertToDate when
            ' it reads these fields back.
            txtDtae.Value = Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            txtExpiryDate.Value = Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            Dim StoreParamsDt As DataTable = New PharmacyStoreBLL().GetInventorySettingsForHospital()

            ' The store parameter table is kept in view state under "params" so it travels with
            ' the page across postbacks.
            StoreParams = New PharmacyStoreBLL().GetStoreParams(Session("StoreCounter"))
            ViewState("params") = StoreParams
            Dim strQuotationNo As String = ""

            ' A fresh quotation number is generated for the store. FillDefaultValue generates
            ' another one for a new quotation and replaces it with the saved QU_NO when an
            ' existing quotation is loaded.
            strQuotationNo = New PharmacyStoreBLL().GetQuotationNoSupplierAndManufType(Session("StoreCounter"))

            txtQuotationNo.Value = strQuotationNo.Trim

            ' This call must come after the rounding fields are set, because FillDefaultValue
            ' formats the loaded totals with HidRateRound.
            FillDefaultValue()
        End If
    End Sub
    ''' <summary>
    ''' Reads the user's menu rights for module "PS" and shows or hides the cancel and save buttons
    ''' according to whether the ALLOW_DELETE_QUOTATION and ALLOW_EDIT_QUOTATION entries exist. It
    ''' is called only from FillDefaultValue after an existing quotation loads, so a new quotation
    ''' keeps the buttons' current visibility.
    ''' </summary>
    Private Sub LoadRights()
        Dim _MenuBLL As New MenuBLL
        Dim _dtMenu As New DataTable
        _dtMenu = _MenuBLL.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "PS", "S", "")
        ' The rights table is kept in view state, and both checks below read it from there. Each
        ' DataTable.Select returns the matching rows, so a count above zero means the user holds
        ' that right.
        ViewState("Rights") = _dtMenu
        If DirectCast(ViewState("Rights"), DataTable).Select("CMENU_UNIQUEID='ALLOW_DELETE_QUOTATION'").Count > 0 Then
            BtnCancel.Visible = True
        Else
            BtnCancel.Visible = False
        End If
        If DirectCast(ViewState("Rights"), DataTable).Select("CMENU_UNIQUEID='ALLOW_EDIT_QUOTATION'").Count > 0 Then
            btnSave.Visible = True
        Else
            btnSave.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Page web method behind the autocomplete boxes. paramData("Type") picks the lookup and
    ''' paramData("sFilter") carries the typed text. The result is an HTML list fragment whose links
    ''' call a client function with the chosen row's values. An unknown Type returns an empty
    ''' string. Any exception is logged and the caller receives the plain text "Initializing Error".
    ''' </summary>
    <WebMethod()>
    Public Shared Function LoadAjax(ByVal paramData As Dictionary(Of String, String)) As String
        Dim _LabBLL As New LabResultBLL
        Dim _dt As New DataTable
        Dim strHTML As New StringBuilder
        strHTML.Append("")
        Dim _Str As String = ""
        Try
            ' Len returns 0 for a missing session value as well as for an empty one. In either
            ' case the caller gets a one-item "Session Expired" list and no lookup runs.
            If Len(HttpContext.Current.Session("UserCode")) <= 0 Then
                strHTML.AppendLine("<Ul>")
                strHTML.AppendLine("<li><a><span style='color:red'>Session Expired</span></a><li>")
                strHTML.AppendLine("</Ul>")

                Return strHTML.ToString()

            End If
            ' Each Case appends its own list markup. A Type that matches no Case leaves the
            ' builder empty.
            Select Case paramData("Type")
                Case "Supplier"
                    ' Suppliers are limited to the current store counter (trimmed) and matched
                    ' against the typed filter.
                    _dt = New PharmacyStoreBLL().GetSupplier(Trim(HttpContext.Current.Session("StoreCounter")), paramData("sFilter"), "")

                    If _dt.Rows.Count > 0 Then
                        strHTML.AppendLine("<Ul style='white-space: nowrap;'>")

                        For Each _Dr As DataRow In _dt.Rows
                            ' The supplier name is proper-cased, then JavaScript-string-encoded,
                            ' then attribute-encoded, because it sits in a quoted JS literal
                            ' inside a double-quoted onclick attribute. The visible text goes
                            ' through HighlightFilter instead, which HTML-encodes it and marks the
                            ' typed text in red.
                            strHTML.AppendLine("<li><a href='javascript:void(0)' onclick=""javascript:InsertSupplier('" + HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(StrConv(_Dr.Item("SUC_NAME"), VbStrConv.ProperCase))) + "','" & _Dr.Item("SU_CODE") & "');"">" + HighlightFilter(StrConv(_Dr.Item("SUC_NAME"), VbStrConv.ProperCase), paramData("sFilter")) + "</a></li>")
                        Next
                        strHTML.AppendLine("</Ul>")
                    Else
                        strHTML.AppendLine("<Ul>")
                        strHTML.AppendLine("<li><a><span style='color:red'>No Data Found</span></a><li>")
                        strHTML.AppendLine("</Ul>")
                    End If
                Case "Manufacturer"
                    ' Manufacturers are looked up by filter alone, with no store restriction. The
                    ' list is built the same way as the supplier list, but its links call
                    ' InsertManufacturer.
                    _dt = New PharmacyStoreBLL().GetManufacturer(paramData("sFilter"))

                    If _dt.Rows.Count > 0 Then
                        strHTML.AppendLine("<Ul style='white-space: nowrap;'>")

                        For Each _Dr As DataRow In _dt.Rows
                            strHTML.AppendLine("<li><a href='javascript:void(0)' onclick=""javascript:InsertManufacturer('" + HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(StrConv(_Dr.Item("MFC_DESC"), VbStrConv.ProperCase))) + "','" & _Dr.Item("MF_CODE") & "');"">" + HighlightFilter(StrConv(_Dr.Item("MFC_DESC"), VbStrConv.ProperCase), paramData("sFilter")) + "</a></li>")
                        Next
                        strHTML.AppendLine("</Ul>")
                    Else
                        strHTML.AppendLine("<Ul>")
                        strHTML.AppendLine("<li><a><span style='color:red'>No Data Found</span></a><li>")
                        strHTML.AppendLine("</Ul>")
                    End If
                ' Item search by description. The typed text is uppercased and its single quotes
                ' are doubled before it goes into a LIKE clause, so "o'neil" becomes "
                ' MEDDESC.ITC_DESC like '%O''NEIL%'". When the client sends a supplier code,
                ' GetMedicine also receives it.
                Case "ItemName"
                    Dim SupCode As String = ""
                    ' The SupCode key must be present, since the Dictionary indexer throws for a
                    ' missing key and that exception reaches the Catch. IsNothing only covers a
                    ' key that is present but has no value.
                    If Not IsNothing(paramData("SupCode")) Then
                        SupCode = paramData("SupCode").ToString()
                    End If

                    Dim _objBL As New IndentPreparationBLL
                    Dim strFilter As String = ""
                    strFilter = " MEDDESC.ITC_DESC like '%" & paramData("sFilter").ToUpper.Replace("'", "''") & "%'"
                    _dt = _objBL.GetMedicine(HttpContext.Current.Session("StoreCounter"), strFilter, SupCode, "", "", "")

                    ' Unlike the supplier and manufacturer lookups, an empty result here produces
                    ' no list and no "No Data Found" item, only an empty string.
                    If _dt.Rows.Count > 0 And Not IsNothing(_dt) Then
                        strHTML.AppendLine("<Ul>")
                    End If
                    For Each _Dr As DataRow In _dt.Rows

                        ' The order of these 23 arguments must match SelectMedicine's parameter
                        ' order on the client. The description only has its single quotes
                        ' backslash-escaped, the item and category codes are URL-encoded, and the
                        ' manufacturer name is fully JS- and attribute-encoded. The category alias
                        ' and quantity on hand are shown beside the highlighted name.
                        strHTML.AppendLine("<li><a style=""width:60%; float:left"" href='javascript:void(0)' onclick=""javascript:SelectMedicine('" & _Dr.Item("ITC_DESC").ToString().Replace("'", "\'") & "','" & HttpContext.Current.Server.UrlEncode(_Dr.Item("IT_CODE")) & "', '" & _Dr.Item("ITC_ALIAS") & "', '" & _Dr.Item("MCC_ALIAS") & "','" & HttpContext.Current.Server.UrlEncode(_Dr.Item("MC_CODE")) & "','" & _Dr.Item("ITN_QOH") & "','" & _Dr.Item("itc_purtype") & "','" & _Dr.Item("itn_lprate") & "','" & _Dr.Item("ITN_ORIGINALMRP") & "','" & _Dr.Item("UNC_ALIAS") & "','" & _Dr.Item("UN_CODE") & "','" & HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(_Dr.Item("MFC_DESC"))) & "' ,'" & _Dr.Item("itc_fretype") & "','" & _Dr.Item("MCC_STOCKABLE") & "','" & _Dr.Item("MCC_BATCHRQD") & "','" & _Dr.Item("ITC_MRPTYPE") & "','" & _Dr.Item("ITC_PURTYPE") & "','" & _Dr.Item("ITC_FRETYPE") & "','" & _Dr.Item("ITN_MRP") & "','" & _Dr.Item("ITN_LPRATE") & "','" & _Dr.Item("MFC_ALIAS") & "','" & _Dr.Item("MF_CODE") & "','" & _Dr.Item("ITC_STRENGTH") & "' );"">" + HighlightFilter(_Dr.Item("ITC_DESC").ToString(), paramData("sFilter")) + "</a><i>" & _Dr.Item("MCC_ALIAS").ToString() & "</i> <i style=""padding-left:10px; float:right""> " & _Dr.Item("ITN_QOH").ToString() & "</i><div class=""Clear""></div> </li>")

                    Next
                    If _dt.Rows.Count > 0 Then
                        strHTML.AppendLine("</Ul>")
                    End If

                ' Item search by alias code. SupCode stays empty here, so GetMedicine receives no
                ' supplier code, and the LIKE filter is built the same way as the description
                ' search.
                Case "ItemCode"
                    Dim _objBL As New IndentPreparationBLL
                    Dim strFilter As String = ""
                    strFilter = " MEDDESC.ITC_ALIAS like '%" & paramData("sFilter").ToUpper.Replace("'", "''") & "%'"
                    Dim SupCode As String = ""
                    _dt = _objBL.GetMedicine(HttpContext.Current.Session("StoreCounter"), strFilter, SupCode, "", "", "")

                    If _dt.Rows.Count > 0 And Not IsNothing(_dt) Then
                        strHTML.AppendLine("<Ul>")
                    End If
                    For Each _Dr As DataRow In _dt.Rows

                        ' SelectMedicineCode receives the first 20 of the arguments SelectMedicine
                        ' gets, leaving out the manufacturer alias, manufacturer code and
                        ' strength. The highlight is applied to the alias rather than the
                        ' description.
                        strHTML.AppendLine("<li><a style=""width:60%; float:left"" href='javascript:void(0)' onclick=""javascript:SelectMedicineCode('" & _Dr.Item("ITC_DESC").ToString().Replace("'", "\'") & "','" & HttpContext.Current.Server.UrlEncode(_Dr.Item("IT_CODE")) & "', '" & _Dr.Item("ITC_ALIAS") & "', '" & _Dr.Item("MCC_ALIAS") & "','" & HttpContext.Current.Server.UrlEncode(_Dr.Item("MC_CODE")) & "','" & _Dr.Item("ITN_QOH") & "','" & _Dr.Item("itc_purtype") & "','" & _Dr.Item("itn_lprate") & "','" & _Dr.Item("ITN_ORIGINALMRP") & "','" & _Dr.Item("UNC_ALIAS") & "','" & _Dr.Item("UN_CODE") & "','" & HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(_Dr.Item("MFC_DESC"))) & "' ,'" & _Dr.Item("itc_fretype") & "','" & _Dr.Item("MCC_STOCKABLE") & "','" & _Dr.Item("MCC_BATCHRQD") & "','" & _Dr.Item("ITC_MRPTYPE") & "','" & _Dr.Item("ITC_PURTYPE") & "','" & _Dr.Item("ITC_FRETYPE") & "','" & _Dr.Item("ITN_MRP") & "','" & _Dr.Item("ITN_LPRATE") & "' );"">" + HighlightFilter(_Dr.Item("ITC_ALIAS").ToString(), paramData("sFilter")) + "</a><i>" & _Dr.Item("MCC_ALIAS").ToString() & "</i> <i style=""padding-left:10px; float:right""> " & _Dr.Item("ITN_QOH").ToString() & "</i><div class=""Clear""></div> </li>")

                    Next
                    If _dt.Rows.Count > 0 Then
                        strHTML.AppendLine("</Ul>")
                    End If
                Case "Taxes"
                    ' Tax lookup by filter. paramData("CtrlId") is echoed back into each
                    ' InsertTaxes call so the client knows which input to fill. The purchase
                    ' percent, MRP percent, free-quantity tax flag and sales percent travel with
                    ' each choice.
                    _dt = New PharmacyStoreBLL().GetTaxes(paramData("sFilter"))
                    If _dt.Rows.Count > 0 Then
                        strHTML.AppendLine("<Ul style='white-space: nowrap;'>")
                        For Each _dr As DataRow In _dt.Rows
                            ' The title attribute keeps the full description, while the link text
                            ' is shortened. A description longer than 15 characters shows its
                            ' first 12 trimmed, proper-cased characters plus "...", so "Goods And
                            ' Services Tax" becomes "Goods And Se...".
                            strHTML.AppendLine("<li title='" + StrConv(_dr.Item("TXC_DESC"), VbStrConv.ProperCase) + "'><a href='javascript:void(0)' onclick=""javascript:InsertTaxes('" + StrConv(_dr.Item("TXC_DESC"), VbStrConv.ProperCase) + "','" & _dr.Item("TX_CODE") & "','" & paramData("CtrlId") & "','" & _dr.Item("TXN_PURPER") & "','" & _dr.Item("TXN_MRPPER") & "','" & _dr.Item("TXC_FREEQTYTAX") & "','" & _dr.Item("TXN_SALPER") & "');"">" + HighlightFilter(IIf(Len(_dr.Item("TXC_DESC")) > 15, Left(StrConv(Trim(_dr.Item("TXC_DESC")), VbStrConv.ProperCase), 12) + "...", StrConv(Trim(_dr.Item("TXC_DESC")), VbStrConv.ProperCase)), paramData("sFilter")) + "</a></li>")
                        Next
                        strHTML.AppendLine("</Ul>")
                    Else
                        strHTML.AppendLine("<Ul>")
                        strHTML.AppendLine("<li><a><span style='color:red'>No Data Found</span></a><li>")
                        strHTML.AppendLine("</Ul>")
                    End If
            End Select

            Return strHTML.ToString()
        Catch ex As Exception
            Dim _genFun As New GenFunction
            ' The log entry records the method name, the exception message and the raw URL of the
            ' failing request.
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
            Return "Initializing Error"
        End Try


    End Function

    ''' <summary>
    ''' A single regex pass does both jobs. A case-insensitive match of the escaped filter is
    ''' wrapped in a red span, and any of &lt; &gt; &amp; " ' outside a match is HTML-encoded. The
    ''' span holds the encoded filter as typed, not the matched text. For example, "Paracetamol"
    ''' with filter "CET" becomes "Para&lt;span style='color:red'&gt;CET&lt;/span&gt;amol".
    ''' </summary>
    Private Shared Function HighlightFilter(ByVal text As String, ByVal filter As String) As String
        Return Regex.Replace(text, "(" + Regex.Escape(filter) + ")|[<>&""']", Function(m) If(m.Groups(1).Success, "<span style='color:red'>" + HttpUtility.HtmlEncode(filter) + "</span>", HttpUtility.HtmlEncode(m.Value)), RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' One handler serves both radio buttons. The chosen mode shows its own input and relabels the
    ''' field. Both names and both hidden codes are cleared either way, so a code picked in the
    ''' other mode cannot reach SaveFunction, which sends both codes.
    ''' </summary>
    Protected Sub RadManufWise_CheckedChanged(sender As Object, e As EventArgs) Handles RadManufWise.CheckedChanged, RadSupplierWise.CheckedChanged
        If RadManufWise.Checked = True Then
            labManufSupplier.Text = "Manufacturer"
            txtManufacturer.Visible = True
            txtSupplier.Visible = False
            txtManufacturer.Value = ""
            txtSupplier.Value = ""
            HidManufacturer.Value = ""
            hidSupplier.Value = ""
        Else
            labManufSupplier.Text = "Supplier"
            txtManufacturer.Visible = False
            txtSupplier.Visible = True
            txtManufacturer.Value = ""
            txtSupplier.Value = ""
            HidManufacturer.Value = ""
            hidSupplier.Value = ""
        End If

    End Sub
    ''' <summary>
    ''' Puts the entry form into one of two states. If hidQuSlno holds a serial number, the saved
    ''' master and detail rows are loaded, rights are applied, and the form is locked when the
    ''' quotation is expired, in selection or cancelled. Otherwise the form is reset for a new
    ''' quotation with a fresh number and an empty item grid. The enabling steps come first, so a
    ''' lock left from an earlier quotation never carries over.
    ''' </summary>
    Private Sub FillDefaultValue()
        Try
            btnSave.Disabled = False
            BtnCancel.Disabled = False
            txtExpiryDate.Disabled = False
            txtManufacturer.Disabled = False
            txtRepresentative.Disabled = False
            If hidQuSlno.Value.Trim.Length > 0 Then
                Dim _dtManufAndSupp As New DataTable
                _dtManufAndSupp = New PharmacyStoreBLL().GetManufAndSupplierWiseQutationMasterData(hidQuSlno.Value.Trim)
                ' If the serial number finds no master row, only the enabling above takes effect,
                ' and the form keeps whatever values it already showed.
                If _dtManufAndSupp.Rows.Count > 0 Then
                    ' A non-null SU_CODE marks a supplier-wise quotation. Otherwise it is
                    ' manufacturer-wise and takes its code from QUC_MFCODE. Each branch sets the
                    ' radio buttons and visibility directly, because setting Checked in code does
                    ' not raise the CheckedChanged handler.
                    If Not IsDBNull(_dtManufAndSupp.Rows(0).Item("SU_CODE")) Then
                        RadSupplierWise.Checked = True
                        RadManufWise.Checked = False
                        labManufSupplier.Text = "Supplier"
                        txtManufacturer.Visible = False
                        txtSupplier.Visible = True
                        txtManufacturer.Value = ""
                        txtSupplier.Value = ""
                        HidManufacturer.Value = ""
                        hidSupplier.Value = ""
                        txtSupplier.Value = _dtManufAndSupp.Rows(0).Item("SUC_NAME")
                        hidSupplier.Value = _dtManufAndSupp.Rows(0).Item("SU_CODE")
                    Else
                        RadManufWise.Checked = True
                        RadSupplierWise.Checked = False
                        labManufSupplier.Text = "Manufacturer"
                        txtManufacturer.Visible = True
                        txtSupplier.Visible = False
                        txtManufacturer.Value = ""
                        txtSupplier.Value = ""
                        HidManufacturer.Value = ""
                        hidSupplier.Value = ""
                        txtManufacturer.Value = _dtManufAndSupp.Rows(0).Item("MFC_DESC")
                        HidManufacturer.Value = _dtManufAndSupp.Rows(0).Item("QUC_MFCODE")
                    End If

                    txtQuotationNo.Value = _dtManufAndSupp.Rows(0).Item("QU_NO")
                    ' A null representative shows as blank. IIf evaluates both branches, which is
                    ' harmless here because neither branch can throw.
                    txtRepresentative.Value = IIf(IsDBNull(_dtManufAndSupp.Rows(0).Item("QUC_DESC")), "", _dtManufAndSupp.Rows(0).Item("QUC_DESC"))

                    txtDtae.Value = New GenFunction().GetDateString(_dtManufAndSupp.Rows(0).Item("QUD_DATE"), "dd/MM/yyyy")
                    txtExpiryDate.Value = New GenFunction().GetDateString(_dtManufAndSupp.Rows(0).Item("QUD_EXPIRY"), "dd/MM/yyyy")

                    ' TriState.False turns off digit grouping. That matters because Val reads
                    ' these labels back in SaveFunction, and a grouped "1,234.50" would read as 1.
                    ' With 2 decimal places, an amount of 1234.5 shows as "1234.50".
                    txtTotalAmount.InnerText = FormatNumber(Val(_dtManufAndSupp.Rows(0).Item("QUN_AMOUNT")), Val(HidRateRound.Value.Trim()), , , TriState.False)
                    txtTaxAmount.InnerText = FormatNumber(Val(_dtManufAndSupp.Rows(0).Item("QUN_TAX")), Val(HidRateRound.Value.Trim()), , , TriState.False)
                    txtDiscount.InnerText = FormatNumber(Val(_dtManufAndSupp.Rows(0).Item("QUN_DISCOUNT")), Val(HidRateRound.Value.Trim()), , , TriState.False)
                    ' Net is worked out from the three formatted labels rather than taken from the
                    ' database, so it matches what is shown: 1000.00 + 50.00 - 20.00 gives
                    ' 1030.00.
                    Dim NetAmount As Double = Val(txtTotalAmount.InnerText.Trim()) + Val(txtTaxAmount.InnerText.Trim()) - Val(txtDiscount.InnerText.Trim())
                    txtNetAmount.InnerText = FormatNumber(Val(NetAmount), Val(HidRateRound.Value.Trim()), , , TriState.False)
                    hidNetAmount.Value = txtNetAmount.InnerText
                    BTNprint.Disabled = False

                    'Get Item Details

                    Dim _dtQuotationItems As New DataTable
                    ' Once bound, the detail rows' hidden fields become the working copy. Every
                    ' item command and the save read the grid from them.
                    _dtQuotationItems = New PharmacyStoreBLL().GetManufAndSupplierWiseQutationDetailData(hidQuSlno.Value.Trim)
                    RptQuotationItems.DataSource = _dtQuotationItems
                    RptQuotationItems.DataBind()
                    ' Rights are applied after the data loads, so they can hide save or cancel for
                    ' this existing quotation.
                    LoadRights()
                    ' Only the first matching condition applies, checked in this order: expired,
                    ' then selection process started, then cancelled. Each disables save, print
                    ' and cancel and leaves early. Only the expired case also disables the expiry
                    ' date, manufacturer and representative inputs.
                    If _dtManufAndSupp.Rows(0).Item("Expiry") = "Y" Then
                        _genFun.RunScript(Me, "ShowError('Warning','Quotation already expired, cannot edit');", True)
                        btnSave.Disabled = True
                        BTNprint.Disabled = True
                        BtnCancel.Disabled = True
                        txtExpiryDate.Disabled = True
                        txtManufacturer.Disabled = True
                        txtRepresentative.Disabled = True
                        Exit Sub
                    ElseIf CInt(_dtManufAndSupp.Rows(0).Item("SelectionProcess")) > 0 Then
                        _genFun.RunScript(Me, "ShowError('Warning','Selection process already started, cannot edit');", True)
                        btnSave.Disabled = True
                        BTNprint.Disabled = True
                        BtnCancel.Disabled = True
                        Exit Sub
                    ElseIf _dtManufAndSupp.Rows(0).Item("QUC_CANCEL") = "Y" Then
                        _genFun.RunScript(Me, "ShowError('Warning','Quotation already cancelled, cannot edit');", True)
                        btnSave.Disabled = True
                        BTNprint.Disabled = True
                        BtnCancel.Disabled = True
                        Exit Sub
                    End If
                End If
            Else

                ' New quotation path: both dates default to today in the same invariant dd/MM/yyyy
                ' form used on first load.
                txtDtae.Value = Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                txtExpiryDate.Value = Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)

                Dim strQuotationNo As String = ""
                strQuotationNo = New PharmacyStoreBLL().GetQuotationNoSupplierAndManufType(Session("StoreCounter"))

                txtQuotationNo.Value = strQuotationNo.Trim

                ' A new quotation always starts in manufacturer-wise mode with both names and
                ' codes empty.
                RadManufWise.Checked = True
                RadSupplierWise.Checked = False
                labManufSupplier.Text = "Manufacturer"
                txtManufacturer.Visible = True
                txtSupplier.Visible = False
                txtManufacturer.Value = ""
                txtSupplier.Value = ""
                HidManufacturer.Value = ""
                hidSupplier.Value = ""
                txtRepresentative.Value = ""

                ' Literal zero totals are shown whatever HidRateRound says. Print stays disabled
                ' until a save succeeds.
                txtTotalAmount.InnerText = "0.00"

                txtTaxAmount.InnerText = "0.00"

                txtDiscount.InnerText = "0.00"
                txtNetAmount.InnerText = "0.00"

                BTNprint.Disabled = True

                ' The empty table has the same column set that the item command handler rebuilds.
                ' The repeater therefore binds one shape whether it is empty, rebuilt from the
                ' posted rows or loaded from the database.
                Dim _dtQuotationItems As New DataTable
                _dtQuotationItems.Columns.Add("Slno")
                _dtQuotationItems.Columns.Add("ITC_DESC")
                _dtQuotationItems.Columns.Add("IT_CODE")
                _dtQuotationItems.Columns.Add("MFC_ALIAS")
                _dtQuotationItems.Columns.Add("MF_CODE")
                _dtQuotationItems.Columns.Add("QUN_QTY")
                _dtQuotationItems.Columns.Add("QUN_FREEQTY")
                _dtQuotationItems.Columns.Add("QUN_RATE")
                _dtQuotationItems.Columns.Add("QUN_MRP")
                _dtQuotationItems.Columns.Add("TXC_DESC")
                _dtQuotationItems.Columns.Add("TX_CODE")
                _dtQuotationItems.Columns.Add("QUN_TAXAMT")
                _dtQuotationItems.Columns.Add("QUN_DISPER")
                _dtQuotationItems.Columns.Add("QUN_DISAMT")
                _dtQuotationItems.Columns.Add("QUN_NETUNITRATE")
                _dtQuotationItems.Columns.Add("Value")
                _dtQuotationItems.Columns.Add("ITC_STRENGTH")
                _dtQuotationItems.Columns.Add("SAVED")
                _dtQuotationItems.Columns.Add("REMOVED")
                _dtQuotationItems.Columns.Add("TXN_PURPER")
                _dtQuotationItems.Columns.Add("TXN_MRPPER")
                _dtQuotationItems.Columns.Add("TXC_FREEQTYTAX")

                RptQuotationItems.DataSource = _dtQuotationItems
                RptQuotationItems.DataBind()
            End If
        Catch ex As Exception
            Dim _genFunction As New GenFunction
            _genFunction.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFunction.RunScript(Me, "ShowError('Error','Error on initialization ');", True)
        End Try
    End Sub
    ''' <summary>
    ''' Recomputes the footer totals from the grid's hidden fields. Rows flagged as removed are
    ''' skipped, and the footer entry row is not counted because Repeater.Items holds only data
    ''' rows. For each row, amount is rate times quantity, and tax and discount are taken as stored.
    ''' With rows (rate 10, qty 5, tax 6, discount 2) and (rate 20, qty 1, tax 2, discount 0), total
    ''' is 70, tax 8, discount 2 and net 76.
    ''' </summary>
    Private Sub CalculateTotal()
        Dim _AmountTotal As Double = 0
        Dim _TaxTotal As Double = 0
        Dim _DiscountTotal As Double = 0
        Dim _NetTotal As Double = 0
        For Each _Rpt As RepeaterItem In RptQuotationItems.Items
            ' A soft-deleted row (hidRemoved of 1) stays in the repeater, hidden, but adds nothing
            ' to any total.
            If DirectCast(_Rpt.FindControl("hidRemoved"), HtmlControls.HtmlInputHidden).Value.Trim <> 1 Then

                ' Val gives 0 for a blank or non-numeric hidden value, so such a row adds nothing
                ' to the amount.
                Dim _Rata As Decimal = Val(DirectCast(_Rpt.FindControl("hidRate"), HtmlControls.HtmlInputHidden).Value.Trim)
                Dim _Qty As Decimal = Val(DirectCast(_Rpt.FindControl("hidQty"), HtmlControls.HtmlInputHidden).Value.Trim)
                _AmountTotal += (_Rata * _Qty)
                Dim _TaxAmt As Decimal = Val(DirectCast(_Rpt.FindControl("hidTaxAmount"), HtmlControls.HtmlInputHidden).Value.Trim)
                _TaxTotal += _TaxAmt
                Dim _DiscountAmt As Decimal = Val(DirectCast(_Rpt.FindControl("hidDiscountAmount"), HtmlControls.HtmlInputHidden).Value.Trim)
                _DiscountTotal += _DiscountAmt

            End If
        Next
        ' All four totals use the rate precision without grouping, for the same Val read-back
        ' reason as in FillDefaultValue.
        txtTotalAmount.InnerText = FormatNumber(_AmountTotal, Val(HidRateRound.Value.Trim()), , , TriState.False)
        txtTaxAmount.InnerText = FormatNumber(_TaxTotal, Val(HidRateRound.Value.Trim()), , , TriState.False)
        txtDiscount.InnerText = FormatNumber(_DiscountTotal, Val(HidRateRound.Value.Trim()), , , TriState.False)
        _NetTotal = _AmountTotal + _TaxTotal - _DiscountTotal
        txtNetAmount.InnerText = FormatNumber(_NetTotal, Val(HidRateRound.Value.Trim()), , , TriState.False)
        ' hidNetAmount mirrors the formatted net so that it matches the label.
        hidNetAmount.Value = txtNetAmount.InnerText
    End Sub
    ''' <summary>
    ''' Handles the grid commands AddRow, EditRow, DeleteRow and ClearTxt. No server-side item list
    ''' is kept: AddRow and DeleteRow rebuild a DataTable from the hidden fields of the rendered
    ''' rows and rebind it. The Finally block recalculates totals after every command, even one that
    ''' stops on a validation warning or an error.
    ''' </summary>
    Protected Sub RptQuotationItems_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles RptQuotationItems.ItemCommand
        Try
            Dim _dt As New DataTable
            Dim _Dr As DataRow
            Dim _slno As Integer = 0
            ' These columns must match the repeater's bindings and the empty table in
            ' FillDefaultValue.
            _dt.Columns.Add("Slno")
            _dt.Columns.Add("ITC_DESC")
            _dt.Columns.Add("IT_CODE")
            _dt.Columns.Add("MFC_ALIAS")
            _dt.Columns.Add("MF_CODE")
            _dt.Columns.Add("QUN_QTY")
            _dt.Columns.Add("QUN_FREEQTY")
            _dt.Columns.Add("QUN_RATE")
            _dt.Columns.Add("QUN_MRP")
            _dt.Columns.Add("TXC_DESC")
            _dt.Columns.Add("TX_CODE")
            _dt.Columns.Add("QUN_TAXAMT")
            _dt.Columns.Add("QUN_DISPER")
            _dt.Columns.Add("QUN_DISAMT")
            _dt.Columns.Add("QUN_NETUNITRATE")
            _dt.Columns.Add("Value")
            _dt.Columns.Add("ITC_STRENGTH")
            _dt.Columns.Add("SAVED")
            _dt.Columns.Add("REMOVED")
            _dt.Columns.Add("TXN_PURPER")
            _dt.Columns.Add("TXN_MRPPER")
            _dt.Columns.Add("TXC_FREEQTYTAX")
            If e.CommandName = "AddRow" Then


                ' The footer item is the last control in the repeater and holds the entry inputs
                ' for a new or edited row. The checks below stop at the first failure: item,
                ' quantity, rate, tax, then MRP. Each shows a warning, focuses the field and
                ' leaves.
                Dim ReptItem As Control = RptQuotationItems.Controls(RptQuotationItems.Controls.Count - 1).Controls(0)
                If DirectCast(ReptItem.FindControl("txtItemName"), HtmlControls.HtmlInputText).Value.Trim.Length <= 0 Or DirectCast(ReptItem.FindControl("hidItemCode"), HtmlControls.HtmlInputHidden).Value.Trim.Length <= 0 Then
                    _genFun.RunScript(Me, "ShowError('Warning','Item Name cannot be blank');", False)
                    DirectCast(ReptItem.FindControl("txtItemName"), HtmlControls.HtmlInputText).Focus()
                    Exit Sub
                ElseIf Val(DirectCast(ReptItem.FindControl("txtQuantity"), HtmlControls.HtmlInputText).Value) <= 0 Then
                    _genFun.RunScript(Me, "ShowError('Warning','Quantity must be greater than zero');", False)
                    DirectCast(ReptItem.FindControl("txtQuantity"), HtmlControls.HtmlInputText).Focus()
                    Exit Sub
                ElseIf Val(DirectCast(ReptItem.FindControl("txtRate"), HtmlControls.HtmlInputText).Value) <= 0 Then
                    _genFun.RunScript(Me, "ShowError('Warning','Rate must be greater than zero');", False)
                    DirectCast(ReptItem.FindControl("txtRate"), HtmlControls.HtmlInputText).Focus()
                    Exit Sub
                ElseIf DirectCast(ReptItem.FindControl("txtTax"), HtmlControls.HtmlInputText).Value.Trim.Length <= 0 Or DirectCast(ReptItem.FindControl("hidTaxName"), HtmlControls.HtmlInputHidden).Value.Trim.Length <= 0 Then
                    _genFun.RunScript(Me, "ShowError('Warning','Tax cannot be blank');", False)
                    DirectCast(ReptItem.FindControl("txtTax"), HtmlControls.HtmlInputText).Focus()
                    Exit Sub
                ElseIf Val(DirectCast(ReptItem.FindControl("hidTaxPurPercent"), HtmlControls.HtmlInputHidden).Value.Trim) > 0 Then


                ElseIf Val(DirectCast(ReptItem.FindControl("txtMRP"), HtmlControls.HtmlInputText).Value) <= 0 Then

                    _genFun.RunScript(Me, "ShowError('Warning','MRP must be greater than zero');", False)
                    DirectCast(ReptItem.FindControl("txtMRP"), HtmlControls.HtmlInputText).Focus()
                    Exit Sub
                End If

                ' Discounts above 100 percent are rejected. A non-numeric entry makes the implicit
                ' Double conversion throw, and the Catch then reports a failed add.
                If DirectCast(ReptItem.FindControl("txtDiscPercent"), HtmlControls.HtmlInputText).Value.Trim.Length > 0 Then
                    Dim disc As Double
                    disc = DirectCast(ReptItem.FindControl("txtDiscPercent"), HtmlControls.HtmlInputText).Value
                    If disc > 100 Then
                        _genFun.RunScript(Me, "ShowError('Warning','Discount Percentage Cannot be greater than 100');", False)
                        DirectCast(ReptItem.FindControl("txtDiscPercent"), HtmlControls.HtmlInputText).Focus()
                        Exit Sub
                    End If
                End If

                ReptItem = Nothing
                With RptQuotationItems
                    _dt.Clear()
                    ' Rows are renumbered 1..n in display order as they are rebuilt. Removed rows
                    ' are kept and numbered too, so they still travel to the save.
                    For i As Integer = 0 To .Items.Count - 1
                        _Dr = _dt.NewRow
                        _slno += 1

                        _Dr("Slno") = _slno
                        _Dr("ITC_DESC") = DirectCast(.Items(i).FindControl("hidItemName"), HtmlControls.HtmlInputHidden).Value
                        _Dr("IT_CODE") = DirectCast(.Items(i).FindControl("hidItemCode"), HtmlControls.HtmlInputHidden).Value
                        _Dr("MFC_ALIAS") = DirectCast(.Items(i).FindControl("hidManufName"), HtmlControls.HtmlInputHidden).Value
                        _Dr("MF_CODE") = DirectCast(.Items(i).FindControl("hidmanufCode"), HtmlControls.HtmlInputHidden).Value
                        _Dr("QUN_QTY") = CDec(Val(DirectCast(.Items(i).FindControl("hidQty"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("QUN_FREEQTY") = CDec(Val(DirectCast(.Items(i).FindControl("hidFreeQty"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("QUN_RATE") = CDec(Val(DirectCast(.Items(i).FindControl("hidRate"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("QUN_MRP") = CDec(Val(DirectCast(.Items(i).FindControl("hidMrp"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("TXC_DESC") = DirectCast(.Items(i).FindControl("hidTaxName"), HtmlControls.HtmlInputHidden).Value
                        _Dr("TX_CODE") = DirectCast(.Items(i).FindControl("hidTaxid"), HtmlControls.HtmlInputHidden).Value
                        _Dr("QUN_TAXAMT") = CDec(Val(DirectCast(.Items(i).FindControl("hidTaxAmount"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("QUN_DISPER") = CDec(Val(DirectCast(.Items(i).FindControl("hidDiscPercent"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("QUN_DISAMT") = CDec(Val(DirectCast(.Items(i).FindControl("hidDiscountAmount"), HtmlControls.HtmlInputHidden).Value))
                        _Dr("QUN_NETUNITRATE") = CDec(Val(DirectCast(.Items(i).FindControl("hidUnitRate"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("Value") = CDec(Val(DirectCast(.Items(i).FindControl("HidValue"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("ITC_STRENGTH") = DirectCast(.Items(i).FindControl("hidStrength"), HtmlControls.HtmlInputHidden).Value
                        _Dr("SAVED") = DirectCast(.Items(i).FindControl("HidSaved"), HtmlControls.HtmlInputHidden).Value
                        _Dr("REMOVED") = DirectCast(.Items(i).FindControl("hidRemoved"), HtmlControls.HtmlInputHidden).Value
                        _Dr("TXN_PURPER") = CDec(Val(DirectCast(.Items(i).FindControl("hidTaxPurPercent"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("TXN_MRPPER") = CDec(Val(DirectCast(.Items(i).FindControl("hidTaxMrpPercent"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("TXC_FREEQTYTAX") = DirectCast(.Items(i).FindControl("hidFreeQtyTax"), HtmlControls.HtmlInputHidden).Value.Trim
                        _dt.Rows.Add(_Dr)
                    Next

                End With

                ' The footer is looked up again because the earlier reference was released after
                ' validation.
                Dim Footeritem As Control = RptQuotationItems.Controls(RptQuotationItems.Controls.Count - 1).Controls(0)
                _Dr = _dt.NewRow
                ' In edit mode ("E"), when the footer's serial number matches a rebuilt row, _Dr
                ' becomes that existing row and the assignments below overwrite it in place, with
                ' SAVED set to 1 and its removed flag taken from the footer. Otherwise a new row
                ' is numbered after the last one: with three rows it gets Slno 4, SAVED 0 and
                ' REMOVED 0.
                If _dt.Select("Slno='" & DirectCast(Footeritem.FindControl("HidFooterSlno"), HtmlControls.HtmlInputHidden).Value & "'").Count <> 0 And hdnMode.Value = "E" Then

                    _Dr = _dt.Select("Slno='" & DirectCast(Footeritem.FindControl("HidFooterSlno"), HtmlControls.HtmlInputHidden).Value & "'").FirstOrDefault
                    _Dr("SAVED") = 1
                    _Dr("Removed") = DirectCast(Footeritem.FindControl("hidRemoved"), HtmlControls.HtmlInputHidden).Value
                Else
                    _Dr("Slno") = _slno + 1
                    _Dr("SAVED") = 0
                    _Dr("REMOVED") = 0
                End If
                ' The duplicate check runs only outside edit mode. An item code already present in
                ' a row not flagged as removed blocks the add, while a removed row with the same
                ' code does not, so a deleted item can be added again.
                If _dt.Select("it_code='" & DirectCast(Footeritem.FindControl("hidItemCode"), HtmlControls.HtmlInputHidden).Value & "' and removed<>1").Count <> 0 And hdnMode.Value.Trim <> "E" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Item Duplicate ');", False)
                    DirectCast(Footeritem.FindControl("txtItemName"), HtmlControls.HtmlInputText).Focus()
                    Exit Sub


                End If

                ' The footer's visible item name text is used here, while rebuilt rows take their
                ' name from hidItemName.
                _Dr("ITC_DESC") = DirectCast(Footeritem.FindControl("txtItemName"), HtmlControls.HtmlInputText).Value
                _Dr("IT_CODE") = DirectCast(Footeritem.FindControl("hidItemCode"), HtmlControls.HtmlInputHidden).Value
                _Dr("MFC_ALIAS") = DirectCast(Footeritem.FindControl("hidManufName"), HtmlControls.HtmlInputHidden).Value
                _Dr("MF_CODE") = DirectCast(Footeritem.FindControl("hidmanufCode"), HtmlControls.HtmlInputHidden).Value
                _Dr("QUN_QTY") = CDec(Val(DirectCast(Footeritem.FindControl("txtQuantity"), HtmlControls.HtmlInputText).Value.Trim))
                _Dr("QUN_FREEQTY") = CDec(Val(DirectCast(Footeritem.FindControl("txtFreeQty"), HtmlControls.HtmlInputText).Value.Trim))
                _Dr("QUN_RATE") = CDec(Val(DirectCast(Footeritem.FindControl("txtRate"), HtmlControls.HtmlInputText).Value.Trim))
                _Dr("QUN_MRP") = CDec(Val(DirectCast(Footeritem.FindControl("txtMRP"), HtmlControls.HtmlInputText).Value.Trim))

                _Dr("TXC_DESC") = DirectCast(Footeritem.FindControl("hidTaxName"), HtmlControls.HtmlInputHidden).Value
                _Dr("TX_CODE") = DirectCast(Footeritem.FindControl("hidTaxid"), HtmlControls.HtmlInputHidden).Value
                _Dr("QUN_TAXAMT") = CDec(Val(DirectCast(Footeritem.FindControl("txtTaxAmount"), HtmlControls.HtmlInputText).Value.Trim))
                _Dr("QUN_DISPER") = CDec(Val(DirectCast(Footeritem.FindControl("txtDiscPercent"), HtmlControls.HtmlInputText).Value.Trim))
                _Dr("QUN_DISAMT") = CDec(Val(DirectCast(Footeritem.FindControl("txtDiscountAmount"), HtmlControls.HtmlInputText).Value))
                _Dr("QUN_NETUNITRATE") = CDec(Val(DirectCast(Footeritem.FindControl("txtunitrate"), HtmlControls.HtmlInputText).Value.Trim))
                _Dr("Value") = CDec(Val(DirectCast(Footeritem.FindControl("txtValue"), HtmlControls.HtmlInputText).Value.Trim))
                _Dr("ITC_STRENGTH") = DirectCast(Footeritem.FindControl("txtStrength"), HtmlControls.HtmlInputText).Value
                _Dr("TXN_PURPER") = CDec(Val(DirectCast(Footeritem.FindControl("hidTaxPurPercent"), HtmlControls.HtmlInputHidden).Value.Trim))
                _Dr("TXN_MRPPER") = CDec(Val(DirectCast(Footeritem.FindControl("hidTaxMrpPercent"), HtmlControls.HtmlInputHidden).Value.Trim))
                _Dr("TXC_FREEQTYTAX") = DirectCast(Footeritem.FindControl("hidFreeQtyTax"), HtmlControls.HtmlInputHidden).Value.Trim

                ' Only a new row is appended. An edited row was already changed in place, so edit
                ' mode is ended by setting hdnMode to "0".
                If _dt.Select("Slno='" & DirectCast(Footeritem.FindControl("HidFooterSlno"), HtmlControls.HtmlInputHidden).Value & "'").Count = 0 And hdnMode.Value <> "E" Then
                    _dt.Rows.Add(_Dr)
                Else
                    hdnMode.Value = "0"
                End If
                Footeritem = Nothing
                ' Rebinding recreates the footer from its template. Focus then moves to its item
                ' name box for the next entry.
                _dt.AcceptChanges()
                RptQuotationItems.DataSource = _dt
                RptQuotationItems.DataBind()
                Dim FooteritemUpdated As Control = RptQuotationItems.Controls(RptQuotationItems.Controls.Count - 1).Controls(0)
                DirectCast(FooteritemUpdated.FindControl("txtItemName"), HtmlControls.HtmlInputText).Focus()
            ElseIf e.CommandName = "EditRow" Then
                ' Edit mode copies the clicked row's hidden values into the footer inputs, finding
                ' the row by matching hidSlno to the command argument. HidFooterSlno records which
                ' row the next AddRow will overwrite. The grid is not rebound, so the row stays
                ' visible with its old values until AddRow runs.
                hdnMode.Value = "E"


                With RptQuotationItems
                    _dt.Clear()

                    For i As Integer = 0 To .Items.Count - 1

                        If e.CommandArgument = DirectCast(.Items(i).FindControl("hidSlno"), HtmlControls.HtmlInputHidden).Value Then
                            Dim item As Control = RptQuotationItems.Controls(RptQuotationItems.Controls.Count - 1).Controls(0)
                            DirectCast(item.FindControl("HidFooterSlno"), HtmlControls.HtmlInputHidden).Value = e.CommandArgument
                            DirectCast(item.FindControl("txtItemName"), HtmlControls.HtmlInputText).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidItemName"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("hidItemName"), HtmlControls.HtmlInputHidden).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidItemName"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("hidItemCode"), HtmlControls.HtmlInputHidden).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidItemCode"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("txtmanufacturer"), HtmlControls.HtmlInputText).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidManufName"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("hidManufName"), HtmlControls.HtmlInputHidden).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidManufName"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("hidmanufCode"), HtmlControls.HtmlInputHidden).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidmanufCode"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("txtQuantity"), HtmlControls.HtmlInputText).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidQty"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("txtFreeQty"), HtmlControls.HtmlInputText).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidFreeQty"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("txtRate"), HtmlControls.HtmlInputText).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidRate"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("txtMRP"), HtmlControls.HtmlInputText).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidMrp"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("txtTax"), HtmlControls.HtmlInputText).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidTaxName"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("hidTaxName"), HtmlControls.HtmlInputHidden).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidTaxName"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("hidTaxid"), HtmlControls.HtmlInputHidden).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidTaxid"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("txtTaxAmount"), HtmlControls.HtmlInputText).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidTaxAmount"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("txtDiscPercent"), HtmlControls.HtmlInputText).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidDiscPercent"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("txtDiscountAmount"), HtmlControls.HtmlInputText).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidDiscountAmount"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("txtunitrate"), HtmlControls.HtmlInputText).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidUnitRate"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("txtValue"), HtmlControls.HtmlInputText).Value = DirectCast(RptQuotationItems.Items(i).FindControl("HidValue"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("txtStrength"), HtmlControls.HtmlInputText).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidStrength"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("HidSaved"), HtmlControls.HtmlInputHidden).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidSaved"), HtmlControls.HtmlInputHidden).Value
                            DirectCast(item.FindControl("hidRemoved"), HtmlControls.HtmlInputHidden).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidRemoved"), HtmlControls.HtmlInputHidden).Value
                            ' The tax percents pass through CDec(Val()), so a blank source value
                            ' reaches the footer as "0".
                            DirectCast(item.FindControl("hidTaxPurPercent"), HtmlControls.HtmlInputHidden).Value = CDec(Val(DirectCast(RptQuotationItems.Items(i).FindControl("hidTaxPurPercent"), HtmlControls.HtmlInputHidden).Value))
                            DirectCast(item.FindControl("hidTaxMrpPercent"), HtmlControls.HtmlInputHidden).Value = CDec(Val(DirectCast(RptQuotationItems.Items(i).FindControl("hidTaxMrpPercent"), HtmlControls.HtmlInputHidden).Value))
                            DirectCast(item.FindControl("hidFreeQtyTax"), HtmlControls.HtmlInputHidden).Value = DirectCast(RptQuotationItems.Items(i).FindControl("hidFreeQtyTax"), HtmlControls.HtmlInputHidden).Value.Trim


                            item = Nothing
                        End If
                    Next
                End With

            ElseIf e.CommandName = "DeleteRow" Then
                With RptQuotationItems
                    _dt.Clear()

                    For i As Integer = 0 To .Items.Count - 1
                        _Dr = _dt.NewRow
                        _slno += 1

                        _Dr("Slno") = _slno
                        _Dr("ITC_DESC") = DirectCast(.Items(i).FindControl("hidItemName"), HtmlControls.HtmlInputHidden).Value
                        _Dr("IT_CODE") = DirectCast(.Items(i).FindControl("hidItemCode"), HtmlControls.HtmlInputHidden).Value
                        _Dr("MFC_ALIAS") = DirectCast(.Items(i).FindControl("hidManufName"), HtmlControls.HtmlInputHidden).Value
                        _Dr("MF_CODE") = DirectCast(.Items(i).FindControl("hidmanufCode"), HtmlControls.HtmlInputHidden).Value
                        _Dr("QUN_QTY") = CDec(Val(DirectCast(.Items(i).FindControl("hidQty"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("QUN_FREEQTY") = CDec(Val(DirectCast(.Items(i).FindControl("hidFreeQty"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("QUN_RATE") = CDec(Val(DirectCast(.Items(i).FindControl("hidRate"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("QUN_MRP") = CDec(Val(DirectCast(.Items(i).FindControl("hidMrp"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("TXC_DESC") = DirectCast(.Items(i).FindControl("hidTaxName"), HtmlControls.HtmlInputHidden).Value
                        _Dr("TX_CODE") = DirectCast(.Items(i).FindControl("hidTaxid"), HtmlControls.HtmlInputHidden).Value
                        _Dr("QUN_TAXAMT") = CDec(Val(DirectCast(.Items(i).FindControl("hidTaxAmount"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("QUN_DISPER") = CDec(Val(DirectCast(.Items(i).FindControl("hidDiscPercent"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("QUN_DISAMT") = CDec(Val(DirectCast(.Items(i).FindControl("hidDiscountAmount"), HtmlControls.HtmlInputHidden).Value))
                        _Dr("QUN_NETUNITRATE") = CDec(Val(DirectCast(.Items(i).FindControl("hidUnitRate"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("Value") = CDec(Val(DirectCast(.Items(i).FindControl("HidValue"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("ITC_STRENGTH") = DirectCast(.Items(i).FindControl("hidStrength"), HtmlControls.HtmlInputHidden).Value

                        _Dr("TXN_PURPER") = CDec(Val(DirectCast(.Items(i).FindControl("hidTaxPurPercent"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("TXN_MRPPER") = CDec(Val(DirectCast(.Items(i).FindControl("hidTaxMrpPercent"), HtmlControls.HtmlInputHidden).Value.Trim))
                        _Dr("TXC_FREEQTYTAX") = DirectCast(.Items(i).FindControl("hidFreeQtyTax"), HtmlControls.HtmlInputHidden).Value.Trim
                        _Dr("Saved") = DirectCast(.Items(i).FindControl("HidSaved"), HtmlControls.HtmlInputHidden).Value

                        ' The clicked row is found by comparing the command argument with the
                        ' trimmed hidSlno value.
                        If e.CommandArgument = DirectCast(.Items(i).FindControl("hidSlno"), HtmlControls.HtmlInputHidden).Value.Trim Then
                            _Dr("Removed") = 1
                        Else
                            _Dr("Removed") = DirectCast(.Items(i).FindControl("hidRemoved"), HtmlControls.HtmlInputHidden).Value
                        End If
                        _dt.Rows.Add(_Dr)

                    Next
                End With
                _dt.AcceptChanges()
                RptQuotationItems.DataSource = _dt
                RptQuotationItems.DataBind()
                Dim item As Control = RptQuotationItems.Controls(RptQuotationItems.Controls.Count - 1).Controls(0)
                DirectCast(item.FindControl("txtItemName"), HtmlControls.HtmlInputText).Focus()

            ElseIf e.CommandName = "ClearTxt" Then


                ' Clearing empties every footer input and resets the tax percents to 0. It also
                ' blanks HidFooterSlno and hdnMode, so the next AddRow adds a new row instead of
                ' overwriting one.
                Dim Footeritem As Control = RptQuotationItems.Controls(RptQuotationItems.Controls.Count - 1).Controls(0)

                DirectCast(Footeritem.FindControl("HidFooterSlno"), HtmlControls.HtmlInputHidden).Value = ""
                DirectCast(Footeritem.FindControl("txtItemName"), HtmlControls.HtmlInputText).Value = ""
                DirectCast(Footeritem.FindControl("hidItemName"), HtmlControls.HtmlInputHidden).Value = ""
                DirectCast(Footeritem.FindControl("hidItemCode"), HtmlControls.HtmlInputHidden).Value = ""
                DirectCast(Footeritem.FindControl("txtmanufacturer"), HtmlControls.HtmlInputText).Value = ""
                DirectCast(Footeritem.FindControl("hidManufName"), HtmlControls.HtmlInputHidden).Value = ""
                DirectCast(Footeritem.FindControl("hidmanufCode"), HtmlControls.HtmlInputHidden).Value = ""
                DirectCast(Footeritem.FindControl("txtQuantity"), HtmlControls.HtmlInputText).Value = ""
                DirectCast(Footeritem.FindControl("txtFreeQty"), HtmlControls.HtmlInputText).Value = ""
                DirectCast(Footeritem.FindControl("txtRate"), HtmlControls.HtmlInputText).Value = ""
                DirectCast(Footeritem.FindControl("txtMRP"), HtmlControls.HtmlInputText).Value = ""
                DirectCast(Footeritem.FindControl("txtTax"), HtmlControls.HtmlInputText).Value = ""
                DirectCast(Footeritem.FindControl("hidTaxName"), HtmlControls.HtmlInputHidden).Value = ""
                DirectCast(Footeritem.FindControl("hidTaxid"), HtmlControls.HtmlInputHidden).Value = ""
                DirectCast(Footeritem.FindControl("txtTaxAmount"), HtmlControls.HtmlInputText).Value = ""
                DirectCast(Footeritem.FindControl("txtDiscPercent"), HtmlControls.HtmlInputText).Value = ""
                DirectCast(Footeritem.FindControl("txtDiscountAmount"), HtmlControls.HtmlInputText).Value = ""
                DirectCast(Footeritem.FindControl("txtunitrate"), HtmlControls.HtmlInputText).Value = ""
                DirectCast(Footeritem.FindControl("txtValue"), HtmlControls.HtmlInputText).Value = ""
                DirectCast(Footeritem.FindControl("txtStrength"), HtmlControls.HtmlInputText).Value = ""
                DirectCast(Footeritem.FindControl("HidSaved"), HtmlControls.HtmlInputHidden).Value = ""
                DirectCast(Footeritem.FindControl("hidRemoved"), HtmlControls.HtmlInputHidden).Value = ""
                DirectCast(Footeritem.FindControl("hidTaxPurPercent"), HtmlControls.HtmlInputHidden).Value = 0.0
                DirectCast(Footeritem.FindControl("hidTaxMrpPercent"), HtmlControls.HtmlInputHidden).Value = 0.0

                DirectCast(Footeritem.FindControl("hidFreeQtyTax"), HtmlControls.HtmlInputHidden).Value = ""

                DirectCast(Footeritem.FindControl("txtItemName"), HtmlControls.HtmlInputText).Focus()
                hdnMode.Value = ""
                Footeritem = Nothing
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFun.RunScript(Me, "ShowError('Error','Failed to Add/Edit items ');", True)
        Finally
            ' Totals are recalculated however the command ended: on success, on a validation exit
            ' or after an error.
            CalculateTotal()
        End Try
    End Sub
    ''' <summary>
    ''' Runs as each row is bound. Data rows flagged as removed are hidden, while header and footer
    ''' items are left as they are.
    ''' </summary>
    Protected Sub RptQuotationItems_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles RptQuotationItems.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' The hidden field's string is compared with the number 1, so "1" hides the row.
            If DirectCast(e.Item.FindControl("hidRemoved"), HtmlControls.HtmlInputHidden).Value = 1 Then
                e.Item.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Formatting helper for the grid's rate and amount bindings. A database null shows as zero,
    ''' and other values are converted to Decimal and formatted with the rate decimal places and no
    ''' grouping, so 12.5 with 2 places gives "12.50".
    ''' </summary>
    Protected Function RateRoundFn(ByVal Data As Object) As String
        If IsDBNull(Data) = True Then
            Return FormatNumber(0, Val(HidRateRound.Value.Trim()), , , TriState.False)
        Else
            Return FormatNumber(CType(Data, Decimal), Val(HidRateRound.Value.Trim()), , , TriState.False)
        End If
    End Function
    ''' <summary>
    ''' Same as the rate helper but uses the quantity decimal places, so 3 with 3 places gives
    ''' "3.000".
    ''' </summary>
    Protected Function QtyRoundFn(ByVal Data As Object) As String
        If IsDBNull(Data) = True Then
            Return FormatNumber(0, Val(HidQtyRound.Value.Trim()), , , TriState.False)
        Else
            Return FormatNumber(CType(Data, Decimal), Val(HidQtyRound.Value.Trim()), , , TriState.False)
        End If
    End Function
    ''' <summary>
    ''' Editing a saved quotation needs a reason, so the reason dialog opens and BtnSaveEdit calls
    ''' SaveFunction afterwards. A new quotation saves at once.
    ''' </summary>
    Protected Sub btnSave_ServerClick(sender As Object, e As EventArgs) Handles btnSave.ServerClick
        If hidQuSlno.Value.Trim.Length > 0 Then
            DivReasonDialog.Visible = True
        Else
            SaveFunction()
        End If
    End Sub
    ''' <summary>
    ''' Validates the header, builds the master DTO and one detail DTO per grid row, and hands them
    ''' to the business layer. On success it stores the returned serial number and reloads the
    ''' quotation through FillDefaultValue. Each validation failure shows a warning, focuses the
    ''' field and saves nothing.
    ''' </summary>
    Private Sub SaveFunction()
        Try
            If txtQuotationNo.Value.Trim().Length <= 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','Qutation no cannot be blank');", False)
                txtQuotationNo.Focus()
                Exit Sub
            End If
            Dim _dtQutExpiry As Date
            Dim _dtQutDate As Date
            ' ConvertToDate reports success and writes the parsed value into its output argument.
            ' The expiry date is required to parse, while a bad quotation date below falls back to
            ' now.
            If Not _genFun.ConvertToDate(txtExpiryDate.Value.Trim(), _dtQutExpiry, "dd/MM/yyyy") Then
                _genFun.RunScript(Me, "ShowError('Warning','Expiry date should ne be in valid format ');", False)
                txtExpiryDate.Focus()
                Exit Sub

            End If
            If Not _genFun.ConvertToDate(txtDtae.Value.Trim(), _dtQutDate, "dd/MM/yyyy") Then
                _dtQutDate = Date.Now
            End If
            ' Only the name and code for the selected mode are checked. Both the visible name and
            ' the hidden code chosen from the lookup must be present.
            If (RadSupplierWise.Checked = True AndAlso (txtSupplier.Value.Trim.Length <= 0 Or hidSupplier.Value.Trim.Length <= 0)) Then
                _genFun.RunScript(Me, "ShowError('Warning','Supplier cannot be blank ');", False)
                txtSupplier.Focus()
                Exit Sub
            End If
            If (RadManufWise.Checked = True AndAlso (txtManufacturer.Value.Trim.Length <= 0 Or HidManufacturer.Value.Trim.Length <= 0)) Then
                _genFun.RunScript(Me, "ShowError('Warning','Manufacturer cannot be blank ');", False)
                txtManufacturer.Focus()
                Exit Sub
            End If


            Dim _dto As New QuotationSupplierAndManufTypeMasterDTO
            With _dto
                ' An empty serial number here stands for a new quotation. The returned DTO carries
                ' the number assigned on save.
                .QUC_SLNO = hidQuSlno.Value.Trim()

                .QUC_CANCEL = "N"c
                .QU_NO = txtQuotationNo.Value.Trim
                .QUC_DESC = txtRepresentative.Value.Trim()

                ' The financial year is taken from today's date, not from the quotation date.
                .QUC_FINYEAR = New SettingsBLL().GetFinancialYear(Date.Now.Date)
                ' Both codes are always sent. The radio handler and FillDefaultValue keep the
                ' unused mode's code empty.
                .QUC_MFCODE = HidManufacturer.Value.Trim
                .QUC_MHCODE = Session("HoCode")
                .QUC_STCODE = Session("StoreCounter")
                .QUD_DATE = _dtQutDate
                .QUD_EXPIRY = _dtQutExpiry
                ' Header totals are read back from the displayed labels with Val, which relies on
                ' those labels having no digit grouping.
                .QUN_AMOUNT = Val(txtTotalAmount.InnerText.Trim)
                .QUN_DISCOUNT = Val(txtDiscount.InnerText.Trim)
                .QUN_TAX = Val(txtTaxAmount.InnerText.Trim)
                .SU_CODE = hidSupplier.Value.Trim
                .US_CODE = Session("UserCode")
                .EditReason = txtReason.Value.Trim()

                ' Every repeater data row, hidden removed rows included, becomes a detail entry.
                ' The footer entry row is not part of Items, so a row typed but not added is not
                ' saved.
                For Each _Rpt As RepeaterItem In RptQuotationItems.Items

                    Dim _dtoDetail As New QuotationSupplierAndManufTypeDetailDTO
                    With _dtoDetail
                        .IT_CODE = DirectCast(_Rpt.FindControl("hidItemCode"), HtmlControls.HtmlInputHidden).Value.Trim
                        .MF_CODE = DirectCast(_Rpt.FindControl("hidmanufCode"), HtmlControls.HtmlInputHidden).Value.Trim
                        .QUC_CANCEL = "N"c
                        .QUC_MHCODE = Session("HoCode")
                        .QUC_SLNO = hidQuSlno.Value.Trim

                        .QUN_DISAMT = CDec(Val(DirectCast(_Rpt.FindControl("hidDiscountAmount"), HtmlControls.HtmlInputHidden).Value.Trim))
                        .QUN_DISPER = CDec(Val(DirectCast(_Rpt.FindControl("hidDiscPercent"), HtmlControls.HtmlInputHidden).Value.Trim))
                        .QUN_FREEQTY = CDec(Val(DirectCast(_Rpt.FindControl("hidFreeQty"), HtmlControls.HtmlInputHidden).Value.Trim))
                        .QUN_MRP = CDec(Val(DirectCast(_Rpt.FindControl("hidMrp"), HtmlControls.HtmlInputHidden).Value.Trim))
                        .QUN_NETAMT = CDec(Val(DirectCast(_Rpt.FindControl("HidValue"), HtmlControls.HtmlInputHidden).Value.Trim))
                        .QUN_NETUNITRATE = CDec(Val(DirectCast(_Rpt.FindControl("hidUnitRate"), HtmlControls.HtmlInputHidden).Value.Trim))
                        .QUN_QTY = CDec(Val(DirectCast(_Rpt.FindControl("hidQty"), HtmlControls.HtmlInputHidden).Value.Trim))
                        .QUN_RATE = CDec(Val(DirectCast(_Rpt.FindControl("hidRate"), HtmlControls.HtmlInputHidden).Value.Trim))
                        .QUN_TAXAMT = CDec(Val(DirectCast(_Rpt.FindControl("hidTaxAmount"), HtmlControls.HtmlInputHidden).Value.Trim))

                        ' The tax basis is chosen per row. A positive purchase percent is saved
                        ' with QUC_TAXONMRP "N"; otherwise the MRP percent is saved with "Y".
                        ' Purchase 5 and MRP 12 gives 5 and "N", while purchase 0 and MRP 12 gives
                        ' 12 and "Y".
                        If CDec(Val(DirectCast(_Rpt.FindControl("hidTaxPurPercent"), HtmlControls.HtmlInputHidden).Value.Trim)) > 0 Then
                            .QUN_TAXPER = CDec(Val(DirectCast(_Rpt.FindControl("hidTaxPurPercent"), HtmlControls.HtmlInputHidden).Value.Trim))
                            .QUC_TAXONMRP = "N"
                        Else
                            .QUN_TAXPER = CDec(Val(DirectCast(_Rpt.FindControl("hidTaxMrpPercent"), HtmlControls.HtmlInputHidden).Value.Trim))
                            .QUC_TAXONMRP = "Y"
                        End If


                        .TX_CODE = DirectCast(_Rpt.FindControl("hidTaxid"), HtmlControls.HtmlInputHidden).Value.Trim

                        .SAVED = DirectCast(_Rpt.FindControl("HidSaved"), HtmlControls.HtmlInputHidden).Value.Trim
                        .REMOVED = DirectCast(_Rpt.FindControl("hidRemoved"), HtmlControls.HtmlInputHidden).Value.Trim
                    End With
                    .ListDetail.Add(_dtoDetail)

                Next
            End With
            ' An empty grid blocks the save. Removed rows still count toward this check.
            If _dto.ListDetail.Count <= 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','No item found ');$('#RptQuotationItems_txtItemName').focus();", True)
                Exit Sub
            End If
            ' The business layer returns Nothing when the save fails, which leads to the error
            ' message below.
            _dto = New PharmacyStoreBLL().SaveMnufAndSupplierQuotation(_dto)

            If Not IsNothing(_dto) Then
                ' Keeping the returned serial number makes FillDefaultValue reload the saved
                ' quotation from the database. Later saves of it then go through the reason
                ' dialog.
                hidQuSlno.Value = _dto.QUC_SLNO.Trim()

                _genFun.RunScript(Me, "ShowError('Info','Data saved successfully ');", True)

                BTNprint.Disabled = False
                FillDefaultValue()
            Else
                _genFun.RunScript(Me, "ShowError('Error','Failed to save quotation ');", True)
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFun.RunScript(Me, "ShowError('Error','Failed to save quotation ');", True)
        End Try
    End Sub

    ''' <summary>
    ''' Switches from the entry panel to the search panel and hides save. The criteria reset to
    ''' today's date, and an immediate search lists that day's quotations.
    ''' </summary>
    Protected Sub BtnView_ServerClick(sender As Object, e As EventArgs) Handles BtnView.ServerClick
        Try
            txtDate.Value = New GenFunction().GetDateString(Date.Now.Date, "dd/MM/yyyy")
            divcontent.Visible = False
            DivView.Visible = True
            btnSave.Visible = False
            RptSearch.DataSource = New DataTable
            RptSearch.DataBind()
            txtQuotationNoSearch.Value = ""
            txtSelection.Value = ""
            SearchFunction()
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFun.RunScript(Me, "ShowError('Error','Failed to load previous quotation ');", True)

        End Try
    End Sub
    ''' <summary>
    ''' Builds a SQL condition fragment, one " and ..." clause per filled criterion, and passes it
    ''' to the business layer with the store counter and HoCode. At least one criterion is required.
    ''' Typed text has its single quotes doubled before it goes into a LIKE clause.
    ''' </summary>
    Private Sub SearchFunction()
        Dim _dtFrom As Date
        Dim _dtSrh As New DataTable
        Dim _Conditions As String = ""
        If txtDate.Value.Trim.Length <= 0 And txtQuotationNoSearch.Value.Trim.Length <= 0 And txtSelection.Value.Length <= 0 Then
            _genFun.RunScript(Me, "ShowError('Warning','Please select any search criteria');", True)
            txtDate.Focus()
            Exit Sub
        End If
        If txtDate.Value.Trim.Length > 0 Then
            If Not _genFun.ConvertToDate(txtDate.Value.Trim(), _dtFrom, "dd/MM/yyyy") Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter a valid date');", True)
                txtDate.Focus()
                Exit Sub
            End If
            ' The date criterion covers the whole chosen day, from 00:00:00 to 23:59:59.
            _Conditions += " and quotationmastsupp.QUD_DATE between to_date('" & _genFun.GetDateString(_dtFrom, "dd/MM/yyyy") & " 00:00:00','dd/MM/yyyy') and  to_date('" & _genFun.GetDateString(_dtFrom, "dd/MM/yyyy") & " 23:59:59','dd/MM/yyyy') "
        End If

        If txtQuotationNoSearch.Value.Trim.Length > 0 Then
            _Conditions += " and quotationmastsupp.QU_NO like '%" & txtQuotationNoSearch.Value.Trim.Replace("'", "''") & "%' "

        End If
        If txtSelection.Value.Trim.Length > 0 Then
            ' "B" matches the text against either the manufacturer or the supplier name. "S" and
            ' "M" match only one name and also require that quotation's supplier or manufacturer
            ' code to be set. For example, "abc" with "S" adds upper(SUPPLIER.SUC_NAME) like
            ' '%ABC%' together with su_code IS NOT NULL.
            If CmbSelection.Value = "B" Then
                _Conditions += " and (upper(MEDMANUF.MFC_DESC) like '%" & txtSelection.Value.Trim.ToUpper.Trim.Replace("'", "''") & "%' or upper(SUPPLIER.SUC_NAME) like '%" & txtSelection.Value.Trim.ToUpper.Trim.Replace("'", "''") & "%')  "
            End If
            If CmbSelection.Value = "S" Then
                _Conditions += " and  upper(SUPPLIER.SUC_NAME) like '%" & txtSelection.Value.Trim.ToUpper.Trim.Replace("'", "''") & "%'   AND quotationmastsupp.su_code IS NOT NULL  "
            End If
            If CmbSelection.Value = "M" Then
                _Conditions += " and  upper(MEDMANUF.MFC_DESC) like '%" & txtSelection.Value.Trim.ToUpper.Trim.Replace("'", "''") & "%'   AND quotationmastsupp.QUC_MFCODE IS NOT NULL  "
            End If

        End If


        _dtSrh = New PharmacyStoreBLL().GetSavedManufAndSupplierWiseQuotations(_Conditions, Session("StoreCounter"), Session("HoCode"))
        RptSearch.DataSource = _dtSrh
        RptSearch.DataBind()
        ' With no results, print is disabled and a warning is shown. Whatever the result, the
        ' view-height script registered below runs next.
        If _dtSrh.Rows.Count <= 0 Then
            BTNprint.Disabled = True
            _genFun.RunScript(Me, "ShowError('Warning','No data found');", True)
        End If

        _genFun.RunScript(Me, "setDivViewHeight();", True)
    End Sub

    Protected Sub BtnSearch_ServerClick(sender As Object, e As EventArgs) Handles BtnSearch.ServerClick
        SearchFunction()
    End Sub

    ''' <summary>
    ''' Returns to the entry panel. Clearing the serial number makes FillDefaultValue start a new
    ''' quotation with a fresh number.
    ''' </summary>
    Protected Sub btnClear_ServerClick(sender As Object, e As EventArgs) Handles btnClear.ServerClick
        divcontent.Visible = True
        DivView.Visible = False
        btnSave.Visible = True
        hidQuSlno.Value = ""
        FillDefaultValue()
    End Sub

    ''' <summary>
    ''' Opening a saved quotation from the results loads it through FillDefaultValue, which applies
    ''' its own locks. A further warning comes from the result row's hidden selection and cancel
    ''' flags, so two warnings may appear together.
    ''' </summary>
    Protected Sub RptSearch_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles RptSearch.ItemCommand
        If e.CommandName = "EditRow" Then
            hidQuSlno.Value = e.CommandArgument

            divcontent.Visible = True
            DivView.Visible = False
            btnSave.Visible = True
            FillDefaultValue()
            If CInt(Val(DirectCast(e.Item.FindControl("hidSelectionprocess"), HtmlControls.HtmlInputHidden).Value.Trim)) > 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','Selection process already started, cannot edit');", True)
            ElseIf CInt(Val(DirectCast(e.Item.FindControl("hidCanceled"), HtmlControls.HtmlInputHidden).Value.Trim)) > 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','Already cancelled quotation, cannot edit');", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The edit reason is required and is sent to the save as EditReason. The dialog closes once
    ''' SaveFunction returns, whether or not the save succeeded.
    ''' </summary>
    Protected Sub BtnSaveEdit_ServerClick(sender As Object, e As EventArgs) Handles BtnSaveEdit.ServerClick
        If txtReason.Value.Trim.Length > 0 Then
            SaveFunction()
            DivReasonDialog.Visible = False
            txtReason.InnerText = ""
        Else
            _genFun.RunScript(Me, "ShowError('Warning','Reason cannot be blank ');", True)
            txtReason.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Only opens the cancel-reason dialog. The cancellation itself is done by btnDelete.
    ''' </summary>
    Protected Sub BtnCancel_ServerClick(sender As Object, e As EventArgs) Handles BtnCancel.ServerClick
        Try
            txtDeleteReason.Value = ""
            DivDelete.Visible = True
            txtDeleteReason.Focus()
        Catch ex As Exception
            _genFun.RunScript(Me, "ShowError('Error','Failed to Delete ');", True)
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Cancels the loaded quotation after a reason is given, passing the reason, user code and
    ''' HoCode to the business layer. hidQuSlno is kept, so on success FillDefaultValue reloads the
    ''' same quotation. On failure the dialog stays open.
    ''' </summary>
    Protected Sub btnDelete_ServerClick(sender As Object, e As EventArgs) Handles btnDelete.ServerClick
        Try
            Dim _SlNo As String = hidQuSlno.Value.Trim()


            If txtDeleteReason.Value.Trim.Length <= 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','Enter reason ');", True)
                txtDeleteReason.Focus()
                Exit Sub
            End If
            If _SlNo.Trim.Length > 0 Then
                Dim _isSucess As Boolean = False
                _isSucess = New PharmacyStoreBLL().CancelQuotationManuFacturAndSupplierWise(_SlNo.Trim, txtDeleteReason.Value.Trim, Session("UserCode"), Session("HoCode"))
                If _isSucess = True Then
                    _genFun.RunScript(Me, "ShowError('Info','Data deleted successfully ');", True)
                    DivDelete.Visible = False
                    txtDeleteReason.Value = ""
                    FillDefaultValue()
                Else
                    DivDelete.Visible = True
                    _genFun.RunScript(Me, "ShowError('Error','Failed to Delete ');", True)
                End If
            Else
                _genFun.RunScript(Me, "ShowError('Warning','Quotation Not Found ');", True)
            End If
        Catch ex As Exception
            _genFun.RunScript(Me, "ShowError('Error','Failed to Delete ');", True)
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Closing the dialog drops any reason typed so far.
    ''' </summary>
    Protected Sub BtnDeletClose_Click(sender As Object, e As ImageClickEventArgs) Handles BtnDeletClose.Click
        txtDeleteReason.Value = ""
        DivDelete.Visible = False
    End Sub

    ''' <summary>
    ''' Closing the edit-reason dialog clears the reason and saves nothing.
    ''' </summary>
    Protected Sub btnResonDialogClose_Click(sender As Object, e As ImageClickEventArgs) Handles btnResonDialogClose.Click
        txtReason.Value = ""
        DivReasonDialog.Visible = False
    End Sub


End Class
