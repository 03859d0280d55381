<%@ Page Language="VB" AutoEventWireup="false" CodeFile="QuotationManufAndSupplierWise.aspx.vb" Inherits="PharmacyStore_QuotationManufAndSupplierWise" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Quotation Supplier&Manufacturer Wise</title>
    <link href="../CSS/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../CSS/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" type="text/css" />
    <link href="../CSS/jquery-DT-pagination.css" rel="stylesheet" type="text/css" />
    <script src="../Script/jquery-1.4.1.min.js" type="text/javascript"></script>
    <script src="../Script/Validation.min.js" type="text/javascript"></script>
    <script src="../Script/jquery-ui.min.js" type="text/javascript"></script>
    <script src="../Script/NewCalendar.min.js" type="text/javascript"></script>
    <script src="../Script/jquery.blockUI.js" type="text/javascript"></script>
    <script src="QuotationManufAndSupplierWise.js?v=1.17" type="text/javascript"></script>
    <style type="text/css">
        .buttonClass {
            margin: 3px 0 0 5px;
            background-color: #397CA8;
            background: -webkit-linear-gradient(#4dc3ff, #005C87);
            filter: progid:DXImageTransform.Microsoft.gradient(startColorstr = '#4dc3ff', endColorstr = '#005C87');
            background: -o-linear-gradient(#4dc3ff, #005C87);
            background: -moz-linear-gradient(#4dc3ff, #005C87);
            background: linear-gradient(#4dc3ff, #005C87);
            color: white;
            border: 1px solid #cccccc;
            width: 68px;
            height: 28px;
            font-size: 14px;
            cursor: pointer;
            text-decoration: none;
        }

            .buttonClass:hover {
                background-image: none;
                color: white;
                box-shadow: none;
            }

        .AutoExtender {
            font-family: Calibri, Candara, Segoe, Segoe UI, Optima, Arial, sans-serif;
            font-size: 15px !important;
            font-weight: normal;
            border: solid 1px #006699;
            line-height: 20px;
            padding: 10px;
            background-color: White;
            z-index: 50000 !important;
        }

        .AutoExtenderList {
            border-bottom: dotted 1px #006699;
            cursor: pointer;
            color: Maroon;
        }

        #divreq {
            background-color: white;
        }

        .AutoExtenderHighlight {
            color: White;
            background-color: #006699;
            cursor: pointer;
        }

        #overlay {
            display: none;
            position: fixed;
            top: 0;
            left: 0;
            width: 100%;
            height: 100%;
            background-color: rgba(0,0,0,0.8); /* show background */
            z-index: 99999999; /* on top of everything */
        }

        .containerOverLay {
            position: absolute;
            top: 50%;
            left: 50%;
            transform: translate(-50%,-50%);
            position: relative;
            width: 100%;
            height: auto;
            text-align: center;
        }
         .ui-menu .ui-menu-item{
           zoom:unset !important;
        }
    </style>
</head>
<body>
    <form id="form1" runat="server" autocomplete="off">
    <div>
        <div id="DivPopUp" title="Detailes" style="margin-top: 9px; color: rgb(55, 77, 97);">
            <div id="DivContent1" style="width: 100%;">
            </div>
        </div>
        <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="True">
        </asp:ScriptManager>
        <asp:UpdateProgress ID="UpdateProgress1" runat="server" AssociatedUpdatePanelID="UpdHome">
            <ProgressTemplate>
                <div style="width: 61%; margin-top: -3%;" class="divNormalMessage">
                    Processing.. Please Wait...</div>
            </ProgressTemplate>
        </asp:UpdateProgress>
        <asp:UpdatePanel ID="UpdHome" runat="server">
            <ContentTemplate>
                <input type="hidden" id="hidtaxCalcBased" runat="server" />
                <input type="hidden" id="HidRateRound" runat="server" />
                <input type="hidden" id="HidQtyRound" runat="server" />
                <input type="hidden" id="hidQuSlno" runat="server" />
                <div id="DivReasonDialog" runat="server" visible="false" class="LGShadow LGBorder" style="width: 32%; position: absolute; top: 50%;left: 50%; transform:translate(-50%,-50%);
                    color: black;z-index:1;">
                    <table style="width: 100%;" class="wrapper">
                        <tr>
                            <td class="GridViewHeaderBackgroundDarkBlue">
                                <asp:ImageButton Style="width: 18px; height: 26px;" ID="btnResonDialogClose" ImageUrl="../Img/whiteclose.png" runat="server" />
                            </td>
                        </tr>
                        <tr class="EHEADER">
                            <td style="text-align: center;">Modify/Remove Reason
                            </td>
                        </tr>
                        <tr class="row-background">
                            <td>
                                <table style="margin: 17px;">
                                    <tr>
                                        <td class="style1">Reason <span style="color: red;">*</span>
                                        </td>
                                        <td>
                                            <textarea class="Mandatory" style="width: 100%;" id="txtReason" runat="server"></textarea>
                                        </td>
                                    </tr>
                                    <tr>

                                        <td align="center" colspan="2" style="padding-top: 14px;">
                                            <input type="button" id="BtnSaveEdit" runat="server" style="width: 14%;" value="Save" class="NewButton" />
                            </td>
                        </tr>
                    </table>
                </div>
                             <div id="DivDelete" runat="server" visible="false" class="LGShadow LGBorder" style="width: 32%; position: absolute; top: 50%; left: 50%;transform:translate(-50%,-50%); color: black;z-index:1;">
                    <table style="width: 100%;" class="wrapper">
                        <tr>
                            <td class="GridViewHeaderBackgroundDarkBlue">
                                <asp:ImageButton Style="width: 18px; height: 26px;" ID="BtnDeletClose" ImageUrl="../Img/whiteclose.png" runat="server" />
                            </td>
                        </tr>
                        <tr class="EHEADER">
                            <td style="text-align: center;">Modify/Remove Reason
                            </td>
                        </tr>
                        <tr class="row-background">
                            <td>
                                <table style="margin: 17px;">
                                    <tr>
                                        <td class="style1">Reason <span style="color: red;">*</span>
                                        </td>
                                        <td>
                                            <textarea class="Mandatory" style="width: 100%;" id="txtDeleteReason" runat="server"></textarea>
                                        </td>
                                    </tr>
                                    <tr>

                                        <td align="center" colspan="2" style="padding-top: 14px;">
                                            <input type="button" id="btnDelete" runat="server" style="width: 14%;" value="Delete" class="NewButton" />
                            </td>
                        </tr>
                    </table>
                </div>
                <div id="divcontent" runat="server" style=" border: 1px solid #ccc;">
            <div class="TabSectionBody">
                <div class="UserControlDiv">
                    <div class="Content">
                        <table style="width: 100%;" cellpadding="4">
                            <tr>
                                <td style="width: 5%;">Quotation #:
                                </td>
                                <td style="width: 4%;">
                                    <input type="text" class="ReadOnly" id="txtQuotationNo" runat="server" readonly="readonly" style="width: 28%;" />
                                </td>
                                <td>Date
                                </td>
                                <td>
                                    <input type="text" style="width: 35%;" class="ReadOnly" id="txtDtae" runat="server" readonly="readonly" />
                                </td>
                                <td>
                                    <asp:RadioButton ID="RadManufWise" runat="server" Checked="true" AutoPostBack="true" GroupName="wise" Text="Manufacturer Wise" />
                                        <asp:RadioButton ID="RadSupplierWise" runat="server" AutoPostBack="true" GroupName="wise" Text="Supplier Wise" />
                                    
                                </td>
                                <td>
                                    <asp:Label ID="labManufSupplier" runat="server">Manufacturer</asp:Label>
                                </td>
                                <td>
                                    <input type="text" autofocus autocomplete="off" style="width: 70%;" class="Mandatory" id="txtManufacturer" runat="server" />
                                    <input type="hidden" id="HidManufacturer" runat="server" />
                                    <input type="text" style="width: 70%;" class="Mandatory" id="txtSupplier" runat="server" visible="false" />
                                    <input type="hidden" id="hidSupplier" runat="server" />
                                </td>
                                <td>Expiry Date
                                </td>
                                <td>
                                    <input type="text" style="width: 28%;" class="Mandatory" autocomplete="off" onclick="javascript: NewCal('txtExpiryDate', 'ddmmyyyy')" id="txtExpiryDate" runat="server" />
                                </td>
                                <td>Representative
                                </td>
                                <td>
                                    <input type="text" style="width: 70%;" autocomplete="off" id="txtRepresentative" runat="server" />
                                </td>
                                <td>Net Amt
                                </td>
                                <td>
                                    <label id="txtNetAmount" runat="server" class="redText-bg" style="font-size:2em;"></label>
                                        <input type="hidden" id="hidNetAmount" runat="server" />
                                </td>
                                <td>Total Amt
                                </td>
                                <td>
                                    <label id="txtTotalAmount" runat="server" class="redText-bg"></label>
                                </td>
                                <td>Tax
                                </td>
                                <td>
                                    <label id="txtTaxAmount" runat="server" class="redText-nr"></label>
                                </td>
                                <td><b>Disc</b>
                                </td>
                                <td>
                                    <label id="txtDiscount" runat="server" class="redText-nr"></label>
                                </td>
                                <td>
                                    <span id="SpnPurchaseDays" runat="server"></span>&nbsp;Days&nbsp;Purchased&nbsp;and&nbsp;Issued&nbsp;Quantity
                                </td>
                            </tr>
                        </table>
                        </div>
                    </div>
                    <div class="DivContent">
                        <input type="hidden" id="hidTaxBasedOn" runat="server" />
                        <input type="hidden" id="hdnMode" runat="server" />
                        <asp:Repeater ID="RptQuotationItems" runat="server">
                        <HeaderTemplate>
                        <table style="width: 100%;">
                            <thead>
                                <tr><th>#</th><th>Item</th><th>Manuf</th><th>Qty</th><th>Free Qty</th><th>Rate</th><th>MRP</th><th>Tax</th><th>Tax Amt</th><th>Disc %</th><th>Disc Amt</th><th>Unit Rate</th><th>Value</th><th>Strength</th><th></th><th></th></tr>
                            </thead>
                            <tbody>
                        </HeaderTemplate>
                        <ItemTemplate>

                                    <tr id="lstrow">
                                        <td style="width: 2%;">
                                            <%#Eval("Slno")%>
                                            <input type="hidden" runat="server" id="hidSlno" value='<%#Eval("Slno")%>' />
                                        </td>
                                        <td style="width: 10%;white-space:normal;">
                                            <%#Eval("ITC_DESC")%>
                                            <input type="hidden" runat="server" id="hidItemName" value='<%#Eval("ITC_DESC")%>' />
                                            <input type="hidden" runat="server" id="hidItemCode" value='<%#Eval("IT_CODE")%>' />
                                        </td>
                                        <td style="width: 4%;">
                                            <%#Eval("MFC_ALIAS")%>
                                            <input type="hidden" runat="server" id="hidManufName" value='<%#Eval("MFC_ALIAS")%>' />
                                            <input type="hidden" runat="server" id="hidmanufCode" value='<%#Eval("MF_CODE")%>' />
                                        </td>
                                        <td style="width: 5%; text-align: right;">
                                            <%#QtyRoundFn(CDec(Val(Eval("QUN_QTY"))))%>
                                            <input type="hidden" runat="server" id="hidQty" value='<%#QtyRoundFn(CDec(Val(Eval("QUN_QTY"))))%>' />
                                        </td>
                                        <td style="width: 5%; text-align: right;">
                                            <%#QtyRoundFn(CDec(Val(Eval("QUN_FREEQTY"))))%>
                                            <input type="hidden" runat="server" id="hidFreeQty" value='<%#QtyRoundFn(CDec(Val(Eval("QUN_FREEQTY"))))%>' />
                                        </td>
                                        <td style="width: 5%; text-align: right;">
                                            <%#RateRoundFn(CDec(Val(Eval("QUN_RATE"))))%>
                                            <input type="hidden" runat="server" id="hidRate" value='<%#RateRoundFn(CDec(Val(Eval("QUN_RATE"))))%>' />
                                        </td>
                                        <td style="width: 5%; text-align: right;">
                                            <%#RateRoundFn(CDec(Val(Eval("QUN_MRP"))))%>
                                            <input type="hidden" runat="server" id="hidMrp" value='<%#RateRoundFn(CDec(Val(Eval("QUN_MRP"))))%>' />
                                        </td>
                                        <td style="width: 5%; padding-left: 8px;">
                                            <%#Eval("TXC_DESC")%>
                                            <input type="hidden" runat="server" id="hidTaxName" value='<%#Eval("TXC_DESC")%>' />
                                            <input type="hidden" runat="server" id="hidTaxid" value='<%#Eval("TX_CODE")%>' />
                                            <input type="hidden" runat="server" id="hidTaxPurPercent" value='<%#CDec(Val(Eval("TXN_PURPER")))%>' />
                                            <input type="hidden" runat="server" id="hidTaxMrpPercent" value='<%#CDec(Val(Eval("TXN_MRPPER")))%>' />
                                            <input type="hidden" runat="server" id="hidFreeQtyTax" value='<%#Eval("TXC_FREEQTYTAX")%>' />
                                        </td>
                                        <td style="width: 5%; text-align: right;">
                                            <%#RateRoundFn(CDec(Val(Eval("QUN_TAXAMT"))))%>
                                            <input type="hidden" runat="server" id="hidTaxAmount" value='<%#RateRoundFn(CDec(Val(Eval("QUN_TAXAMT"))))%>' />
                                        </td>
                                        <td style="width: 5%; text-align: right;">
                                            <%#RateRoundFn(CDec(Val(Eval("QUN_DISPER"))))%>
                                            <input type="hidden" runat="server" id="hidDiscPercent" value='<%#RateRoundFn(CDec(Val(Eval("QUN_DISPER"))))%>' />
                                        </td>
                                        <td style="width: 5%; text-align: right;">
                                            <%#RateRoundFn(CDec(Val(Eval("QUN_DISAMT"))))%>
                                            <input type="hidden" runat="server" id="hidDiscountAmount" value='<%#RateRoundFn(CDec(Val(Eval("QUN_DISAMT"))))%>' />
                                        </td>
                                        <td style="width: 5%; text-align: right;">
                                            <%#RateRoundFn(CDec(Val(Eval("QUN_NETUNITRATE"))))%>
                                            <input type="hidden" runat="server" id="hidUnitRate" value='<%#RateRoundFn(CDec(Val(Eval("QUN_NETUNITRATE"))))%>' />
                                        </td>
                                        <td style="width: 5%; text-align: right;">
                                            <%#RateRoundFn(CDec(Val(Eval("Value"))))%>
                                            <input type="hidden" runat="server" id="HidValue" value='<%#RateRoundFn(CDec(Val(Eval("Value"))))%>' />
                                        </td>
                                        <td style="width: 5%;">
                                            <%#IIf(IsDBNull(Eval("ITC_STRENGTH")),"",Eval("ITC_STRENGTH"))%>
                                            <input type="hidden" runat="server" id="hidStrength" value='<%#IIf(IsDBNull(Eval("ITC_STRENGTH")),"",Eval("ITC_STRENGTH"))%>' />
                                        </td>
                                        <td class='' style="width: 1%; text-align: center;">
                                            <asp:ImageButton ID="ImageButton1" runat="server" ImageUrl="../Img/Edit.png" Style="padding: 1px" CommandName="EditRow" CssClass="NewButton" ToolTip="Edit Item" CommandArgument='<%#Eval("Slno")%>' />
                                            <input type="hidden" runat="server" id="hidSaved" value='<%#Eval("SAVED")%>' />
                                            <input type="hidden" runat="server" id="hidRemoved" value='<%#Eval("REMOVED")%>' />
                                        </td>
                                        <td class='' style="width: 1%; text-align: center;">
                                            <asp:ImageButton ID="imgDelete" title="Clear" Style="padding: 1px;
                                                cursor: pointer;" CssClass="NewButton" runat="server" ImageUrl="../Img/Clear.png"
                                        ToolTip="Delete Row" CommandName="DeleteRow" CommandArgument='<%#Eval("Slno")%>' />
                                        </td>
                                    </tr>
                            </ItemTemplate>
                        <FooterTemplate>
                                <tr id="lstrow">
                                    <td style="width: 2%;">
                                        <input type="hidden" id="HidFooterSlno" runat="server" />
                                    </td>
                                    <td style="width: 10%;">
                                        <input type="text" autocomplete="off" id="txtItemName" runat="server" class="Mandatory" />
                                        <input type="hidden" id="hidItemName" runat="server" />
                                        <input type="hidden" id="hidItemCode" runat="server" />
                                    </td>
                                    <td style="width: 4%;">
                                        <input type="text" autocomplete="off" id="txtmanufacturer" runat="server" style="width: 65px;" readonly class="ReadOnly Mandatory" />
                                        <input type="hidden" id="hidManufName" runat="server" />
                                        <input type="hidden" id="hidmanufCode" runat="server" />
                                    </td>
                                    <td style="width: 5%;">
                                        <input type="text" id="txtQuantity" runat="server" style="text-align: right; width: 50px;" onkeypress="return numDotOnly(event);" class="Mandatory" />
                                    </td>
                                    <td style="width: 5%;">
                                        <input type="text" id="txtFreeQty" runat="server" autocomplete="off" style="text-align: right; width: 62px;" onkeypress="return numOnly(event);" />
                                    </td>
                                    <td style="width: 5%;">
                                        <input type="text" id="txtRate" runat="server" autocomplete="off" style="text-align: right; width: 64px;" onkeypress="return numOnly(event);" class="Mandatory" />
                                    </td>
                                    <td style="width: 5%;">
                                        <input type="text" id="txtMRP" runat="server" autocomplete="off" style="text-align: right; width: 50px;" onkeypress="return numOnly(event);" />
                                    </td>
                                    <td style="width: 5%;">
                                        <input type="text" id="txtTax" runat="server" autocomplete="off" style="width: 107px;" class="Mandatory" />
                                        <input type="hidden" id="hidTaxName" runat="server" />
                                        <input type="hidden" id="hidTaxid" runat="server" />
                                        <input type="hidden" id="hidTaxPurPercent" runat="server" />
                                        <input type="hidden" id="hidTaxMrpPercent" runat="server" />
                                        <input type="hidden" id="hidFreeQtyTax" runat="server" />
                                    </td>
                                    <td style="width: 5%;">
                                        <input type="text" id="txtTaxAmount" runat="server" autocomplete="off" class="ReadOnly" readonly style="text-align: right; width: 73px;" onkeypress="return numOnly(event);" />
                                    </td>
                                    <td style="width: 5%;">
                                        <input type="text" id="txtDiscPercent" runat="server" autocomplete="off" style="text-align: right;
                                            width: 48px;" onkeypress="return numOnly(event);" maxlength="10" />
                                    </td>
                                    <td style="width: 5%;">
                                        <input type="text" id="txtDiscountAmount" runat="server" autocomplete="off" class="ReadOnly" style="text-align: right;
                                            width: 60px;" readonly />
                                    </td>
                                    <td style="width: 5%;">
                                        <input type="text" id="txtunitrate" runat="server" autocomplete="off" class="ReadOnly" style="text-align: right;
                                            width: 50px;" readonly />
                                    </td>
                                    <td style="width: 5%;">
                                        <input type="text" id="txtValue" runat="server" autocomplete="off" class="ReadOnly" style="text-align: right;
                                            width: 76px;" readonly />
                                    </td>
                                    <td style="width: 5%;">
                                        <input type="text" id="txtStrength" runat="server" autocomplete="off" class="ReadOnly" style="text-align: left;
                                            width: 95px;" readonly />
                                    </td>
                                    <td class='' style="width: 1%; text-align: center;">
                                        <asp:ImageButton ID="ImageButton1" runat="server" ImageUrl="../Img/OK.png" Style="padding: 1px" CommandName="AddRow" CssClass="NewButton" ToolTip="Add Item" />
                                        <input type="hidden" runat="server" id="hidSaved" />
                                        <input type="hidden" runat="server" id="hidRemoved" />

                                    </td>
                                    <td class='' style="width: 1%; text-align: center;">&nbsp;
                                        <asp:ImageButton ID="ImageButton2" runat="server" ImageUrl="../Img/Clear.png" Style="padding: 1px" CommandName="ClearTxt" CssClass="NewButton" ToolTip="Clear" />
                                    </td>
                                </tr>
                                </tbody> </table>
                            </FooterTemplate>
                        </asp:Repeater>
                    </div>
                </div>
                <div id="DivView" runat="server" visible="false" style="border: 1px solid #ccc;margin-top:1em;">
            <div class="TabSectionBody">
                <div class="UserControlDiv">
                    <div class="Content">
                        <table style="width: 100%;" cellpadding="4">
                            <tr>
                                <td style="width: 5%;">Date
                                </td>
                                <td style="width: 10%;">
                                    <input type="text" id="txtDate" runat="server" onclick="javascript:NewCal1('txtDate','ddmmyyyy')" style="width: 60%;" placeholder="dd/MM/YYYY" />
                                </td>
                                <td style="width:26%;">
                                    Quotation #:<input type="text" id="txtQuotationNoSearch" runat="server" style="width:40%;" onkeypress="return numOnly(event);" />
                                </td>
                                <td style="width:18%;"> Mode
                                    <select id="CmbSelection" runat="server" style="width: 61px;">
                                        <option value="B">Both</option>
                                        <option value="S">Supplier</option>
                                        <option value="M">Manufacturer</option>
                                    </select>
                                </td>
                                <td>
                                    <label id="lblQutionModeSel">Supplier/Manufacture</label>
                                    <input type="text" id="txtSelection" runat="server" />
                                </td>
                                <td>
                                    <input type="button" id="BtnSearch" runat="server" value="Search" class="NewButton" />
                                </td>
                            </tr>
                        </table>
                    </div>
                    <div style="">
                        <asp:Repeater ID="RptSearch" runat="server">
                        <HeaderTemplate>
                        <table style="width: 100%;">
                            <thead>
                                <tr><th>#</th><th>Quotation #</th><th>Date</th><th>Supplier/Manufacturer</th><th>Representative</th><th>User</th><th>Status</th><th></th></tr>
                            </thead>
                            <tbody>
                        </HeaderTemplate>
                        <ItemTemplate>
                                    <tr id="lstrow">
                                        <td style="width: 2%;text-align:right;">
                                            <%#Eval("Slno")%>
                                        </td>
                                        <td style="width: 10%;text-align:right;padding-right:1em;">
                                            <%#Eval("QU_NO")%>
                                        </td>
                                        <td style="width: 10%;">
                                            <%#New GenFunction().GetDateString(Eval("QUD_DATE"),"dd/MM/yyyy")%>
                                        </td>
                                        <td <%#IIf(Not IsDBNull(Eval("SUC_NAME")),"style='width: 10%;'","style='width: 10%;color: #1F30E4;'")%>>
                                            <%#: IIf(Not IsDBNull(Eval("SUC_NAME")),Eval("SUC_NAME"),Eval("MFC_DESC"))%>
                                        </td>
                                        <td style="width: 10%;">
                                            <%#IIf(Not IsDBNull(Eval("QUC_DESC")),Eval("QUC_DESC"),"")%>
                                        </td>
                                        <td style="width: 10%;">
                                            <%#Eval("USC_NAME")%>
                                        </td>
                                        <td class='' style="width: 10%;">
                                            <div <%#IIf(Eval("Expiry")="Y", "style='border: solid 1px;background-color: #9E4E4E;width: 39%;padding: 2px;color: white;border-radius: 9px;padding-left: 6px;'", "style='display:none;'") %>>
                                                Expired
                                            </div>
                                            <div <%#IIf(Eval("QUC_CANCEL")="Y", "style='border: solid 1px;background-color: #9E4E4E;width: 39%;padding: 2px;color: white;border-radius: 9px;padding-left: 6px;'", "style='display:none;'") %>>
                                                Cancelled</div>
                                        </td>
                                        <td class='' style="width: 10%; text-align: right;">
                                            <asp:ImageButton ID="ImageButton1" runat="server" ImageUrl="../Img/Edit.png" Style="padding: 1px" CommandName="EditRow" CssClass="NewButton" ToolTip="Edit Item" CommandArgument='<%#Eval("QUC_slno")%>' />
                                            <input runat="server" id="hidSelectionprocess" type="hidden" value='<%#Eval("SelectionProcess")%>' />
                                            <input runat="server" id="hidCanceled" type="hidden" value='<%#Eval("QUC_CANCEL")%>' />
                                        </td>
                                    </tr>
                            </ItemTemplate>
                        <FooterTemplate>
                                </tbody> </table>
                            </FooterTemplate>
                        </asp:Repeater>
                    </div>
                </div>
                <div id="divFooterTools" runat="server" class="LGBorder LGShadow" style="position: fixed;
                    bottom: 0; right:0; background-color: #797878; width: 100%; padding: 5px 10px 5px 10px;
                    text-align: right;">
                    <input name="BtnNew" type="button" class="NewButton" id="btnClear" runat="server" value=" New " style="padding: 5px; height: 30px; width: 100px; margin-top: 3px; margin-right: 8px;" />
                    <input name="BTNprint" type="button" class="NewButton" id="BTNprint" runat="server" value=" Print [Alt+P] " style="padding: 5px; height: 30px; width: 100px; margin-top: 3px; margin-right: 8px;" />
                    <input name="btnSave" type="button" class="NewButton" id="btnSave" runat="server" value=" Save [Alt+S] " style="padding: 5px; height: 30px; width: 100px; margin-top: 3px; margin-right: 1%" />
                    <input name="BtnView" type="button" class="NewButton" id="BtnView" runat="server" value=" View " style="padding: 5px; height: 30px; width: 100px; margin-top: 3px; margin-right: 8px;" />
                    <input name="BtnCancel" type="button" class="NewButton" id="BtnCancel" runat="server" value=" Delete " style="padding: 5px; height: 30px; width: 100px; margin-top: 3px; margin-right: 8px;" />
                    <input type="hidden" id="HidSupplierBasedItem" runat="server" />
                    <input name="BTNclose" type="button" class="NewButton" id="CloseButton" runat="server" value=" Close [Alt+C] " style="padding: 5px; height: 30px; width: 100px; margin-top: 3px;" />
                </div>
            </ContentTemplate>
        </asp:UpdatePanel>
        <iframe id="ItemWiseSearch" width="100%" height="100%" style="display: none;"></iframe>
    </div>
    </form>
</body>
</html>
