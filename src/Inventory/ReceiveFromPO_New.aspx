<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="ReceiveFromPO_New.aspx.vb" Inherits="Inventory_ReceiveFromPO_New" %>
<%@ Register Src="~/UserControl/Menu.ascx" TagName="Menu" TagPrefix="uc" %>
<%@ Register Src="~/UserControl/Footer.ascx" TagName="Footer" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>Receive from PO</title>
    <style type="text/css">
        body { font-family: sans-serif; font-size: 13px; }
        table.list { border-collapse: collapse; width: 100%; }
        table.list th, table.list td { border: 1px solid #bbb; padding: 3px; }
        table.list th { background: #dde; }
        tr.row0 { background: #f4f4f4; }
        .toolbar button, .toolbar input { margin-right: 4px; }
    </style>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Menu ID="menu" runat="server" />
        <h2><asp:Label ID="lt" runat="server" /></h2>
        <div class="toolbar">
            <button id="btnCreateDocument" runat="server" type="button"></button>
            <button id="btnSeachDocument" runat="server" type="button"></button>
            <button id="btnSave" runat="server" type="button" validationgroup="save"></button>
            <button id="btnTemplate" runat="server" type="button" style="display: none;"></button>
            <button id="btnAppove" runat="server" type="button"></button>
            <button id="btnCancelDocment" runat="server" type="button"></button>
            <button id="btnPreview" runat="server" type="button" style="display: none;"></button>
            <button id="btnPrint" runat="server" type="button"></button>
        </div>
        <asp:HiddenField ID="hdfDocumentID" runat="server" />
        <asp:HiddenField ID="hdfDocumentShopID" runat="server" />
        <asp:HiddenField ID="hdfIndexList" runat="server" />
        <h3><asp:Label ID="lbDocumentName" runat="server" /></h3>
        <table>
            <tr>
                <td><asp:Label ID="lb1" runat="server" /></td>
                <td><asp:Label ID="lbDocumentStatus" runat="server" /></td>
                <td><asp:Label ID="lb2" runat="server" /></td>
                <td><asp:Label ID="lbDocumentNumber" runat="server" /></td>
                <td><asp:Label ID="lb11" runat="server" /></td>
                <td><asp:Label ID="lbDocumentRef" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="lb3" runat="server" /></td>
                <td><asp:DropDownList ID="ddlInv" runat="server" /></td>
                <td><asp:Label ID="lb7" runat="server" /></td>
                <td>
                    <asp:DropDownList ID="ddlVendorGroup" runat="server" AutoPostBack="true" />
                    <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="ddlVendorGroup" InitialValue="-1" ValidationGroup="save" ErrorMessage="*" ForeColor="Red" />
                </td>
                <td><asp:Label ID="lbSupplierInvoiceRef" runat="server" /></td>
                <td><asp:TextBox ID="txtSuppliceInvoiceRef" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="lb4" runat="server" /></td>
                <td>
                    <asp:DropDownList ID="RdoDocs_DdlDay" runat="server" />
                    <asp:DropDownList ID="RdoDocs_DdlMonth" runat="server" />
                    <asp:DropDownList ID="RdoDocs_DdlYear" runat="server" />
                </td>
                <td><asp:Label ID="lb8" runat="server" /></td>
                <td>
                    <asp:DropDownList ID="ddlVendor" runat="server" />
                    <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="ddlVendor" InitialValue="-1" ValidationGroup="save" ErrorMessage="*" ForeColor="Red" />
                </td>
                <td><asp:Label ID="lbInvoicVAT" runat="server" /></td>
                <td>
                    <asp:TextBox ID="txtBeforVAT" runat="server" Width="80" />
                    <asp:TextBox ID="txtIncludeVAT" runat="server" Width="80" />
                    <asp:TextBox ID="txtDeliveryOther" runat="server" Width="80" />
                </td>
            </tr>
            <tr>
                <td><asp:Label ID="lb5" runat="server" /></td>
                <td>
                    <asp:TextBox ID="txtInvoice" runat="server" />
                    <asp:Button ID="btnFinishDocument" runat="server" />
                </td>
                <td><asp:Label ID="lb6" runat="server" /><span id="validate" runat="server"></span></td>
                <td><asp:TextBox ID="txtNote" runat="server" TextMode="MultiLine" /></td>
                <td><asp:Label ID="lbInvoiceDate" runat="server" /></td>
                <td>
                    <asp:DropDownList ID="RdoDues_DdlDay" runat="server" />
                    <asp:DropDownList ID="RdoDues_DdlMonth" runat="server" />
                    <asp:DropDownList ID="RdoDues_DdlYear" runat="server" />
                </td>
            </tr>
        </table>
        <div class="toolbar"><button id="btnDelete" runat="server" type="button"></button></div>
        <table class="list">
            <thead>
                <tr>
                    <th>#</th>
                    <th></th>
                    <th><asp:Label ID="lh1" runat="server" /></th>
                    <th><asp:Label ID="lbSupplierCode" runat="server" Text="Supplier Code" /></th>
                    <th><asp:Label ID="lh2" runat="server" /></th>
                    <th><asp:Label ID="lh11" runat="server" /></th>
                    <th id="clh9" runat="server"><asp:Label ID="lh9" runat="server" /></th>
                    <th><asp:Label ID="lh3" runat="server" /></th>
                    <th><asp:Label ID="lh5" runat="server" /></th>
                    <th><asp:Label ID="lh4" runat="server" /></th>
                    <th><asp:Label ID="lh6" runat="server" /></th>
                    <th><asp:Label ID="lh7" runat="server" /></th>
                    <th><asp:Label ID="lh8" runat="server" /></th>
                    <th><asp:Label ID="lh10" runat="server" /></th>
                    <th id="xbutton" runat="server"><span id="chk" runat="server"></span></th>
                </tr>
            </thead>
            <tbody>
                <asp:Label ID="tr1" runat="server" />
                <tr id="trEdit" runat="server">
                    <td runat="server"></td>
                    <td runat="server"></td>
                    <td runat="server">
                        <asp:Label ID="lbCode" runat="server" />
                        <asp:TextBox ID="txtCode" runat="server" AutoPostBack="true" Width="80" />
                        <span id="bts" runat="server"></span>
                    </td>
                    <td runat="server"><asp:Label ID="lbMaterialSupplier" runat="server" /></td>
                    <td runat="server"><asp:Label ID="lbMaterialName" runat="server" /></td>
                    <td runat="server"><asp:Label ID="lbOriginalPOAmount" runat="server" /></td>
                    <td id="tdlbPOAmount" runat="server"><asp:Label ID="lbPOAmount" runat="server" /></td>
                    <td runat="server">
                        <asp:Label ID="lbROAmountValue" runat="server" />
                        <asp:TextBox ID="txtAmount" runat="server" Width="70" />
                        <asp:HiddenField ID="hdfComparePOAmount" runat="server" />
                    </td>
                    <td runat="server">
                        <asp:Label ID="lbUnitNameValue" runat="server" />
                        <asp:DropDownList ID="ddlUnit" runat="server" />
                    </td>
                    <td runat="server">
                        <asp:Label ID="lbPricePerUnitValue" runat="server" />
                        <asp:HiddenField ID="hdfPricePerUnit" runat="server" />
                        <asp:TextBox ID="txtPricePerUnit" runat="server" Width="70" />
                    </td>
                    <td runat="server">
                        <asp:Label ID="lbDiscountValue" runat="server" />
                        <asp:HiddenField ID="hdfDiscountAmount" runat="server" />
                        <asp:HiddenField ID="hdfDiscountPercent" runat="server" />
                        <asp:TextBox ID="txtDiscount" runat="server" Width="60" />
                        <asp:DropDownList ID="ddlDiscount" runat="server">
                            <asp:ListItem Value="1" Text="฿" />
                            <asp:ListItem Value="2" Text="%" />
                        </asp:DropDownList>
                    </td>
                    <td runat="server">
                        <asp:Label ID="lbVATValue" runat="server" />
                        <asp:HiddenField ID="hdfVATType" runat="server" />
                        <asp:DropDownList ID="ddlVAT" runat="server">
                            <asp:ListItem Value="0" Text="N" />
                            <asp:ListItem Value="1" Text="E" />
                            <asp:ListItem Value="2" Text="V" />
                        </asp:DropDownList>
                    </td>
                    <td runat="server"><asp:Label ID="lbTotalPO" runat="server" /></td>
                    <td runat="server"><asp:Label ID="lbTotal" runat="server" /></td>
                    <td id="xbutton2" runat="server">
                        <button id="btnSaveMaterial" runat="server" type="button"></button>
                        <button id="btnCancelMaterial" runat="server" type="button"></button>
                        <asp:HiddenField ID="hdfMaterialID" runat="server" />
                        <asp:HiddenField ID="hdfMaterialUnitID" runat="server" />
                        <asp:HiddenField ID="hdfDocDetailID" runat="server" />
                        <asp:HiddenField ID="hdfCanReceiveAmountUpToPercent" runat="server" />
                    </td>
                </tr>
                <asp:Label ID="tr2" runat="server" />
            </tbody>
            <tbody>
                <tr>
                    <td id="col2" runat="server" colspan="12" style="text-align: right;"><asp:Label ID="lf1" runat="server" /></td>
                    <td style="text-align: right;"><asp:Label ID="lbSubTotal" runat="server" /></td>
                    <td></td>
                </tr>
                <tr>
                    <td id="col3" runat="server" colspan="12" style="text-align: right;"><asp:Label ID="lf2" runat="server" /></td>
                    <td style="text-align: right;"><asp:Label ID="lbDiscount" runat="server" /></td>
                    <td></td>
                </tr>
                <tr>
                    <td id="col4" runat="server" colspan="12" style="text-align: right;"><asp:Label ID="lf3" runat="server" /></td>
                    <td style="text-align: right;"><asp:Label ID="lbNetPrice" runat="server" /></td>
                    <td></td>
                </tr>
                <tr>
                    <td id="col5" runat="server" colspan="12" style="text-align: right;"><asp:Label ID="lf4" runat="server" /></td>
                    <td style="text-align: right;"><asp:Label ID="lbTotalVAT" runat="server" /></td>
                    <td></td>
                </tr>
                <tr>
                    <td id="col1" runat="server" colspan="12" style="text-align: right;"><asp:Label ID="lf5" runat="server" /></td>
                    <td style="text-align: right;"><b><asp:Label ID="lbGrandTotal" runat="server" /></b></td>
                    <td></td>
                </tr>
            </tbody>
            <asp:Label ID="ft" runat="server" />
        </table>
        <div id="responseText" runat="server"><asp:Label ID="msgResponse" runat="server" ForeColor="Red" /></div>
        <asp:HiddenField ID="hfd_action_button" runat="server" />
        <uc:Footer ID="Footer1" runat="server" />
    </form>
    <script type="text/javascript">
        // The header's box ticks or clears every line's box.
        document.addEventListener('change', function (e) {
            if (e.target.id !== 'chks_11') return;
            var boxes = document.getElementsByName('chk');
            for (var i = 0; i < boxes.length; i++) boxes[i].checked = e.target.checked;
        });
    </script>
</body>
</html>
