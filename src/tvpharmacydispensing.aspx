<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="tvpharmacydispensing.aspx.vb" Inherits="TV_TVPharmacyDispensing" %>

<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Pharmacy Dispensing</title>
    <script type="text/javascript" src="node_modules/jquery/dist/jquery.min.js"></script>
    <style type="text/css">
        #divBackground { display: none; position: fixed; top: 0; left: 0; width: 100%; height: 100%; background: rgba(0, 0, 0, 0.5); z-index: 10; }
        #divDispensing { display: none; position: fixed; top: 10%; left: 10%; width: 80%; min-height: 320px; padding: 10px; background: #fff; z-index: 11; }
        #divOutletList { display: none; position: absolute; background: #fff; border: 1px solid #999; z-index: 5; }
        #divOutletList ul { list-style: none; margin: 0; padding: 4px; }
        #divMessage { display: none; position: relative; z-index: 12; font-weight: bold; margin: 6px 0; background: #fff; }
    </style>
    <script type="text/javascript">
        function ShowError(kind, text) {
            $('#divMessage').text(kind + ': ' + text).css('color', kind == 'Info' ? 'green' : 'red').show();
        }

        function PageMethod(name, paramData, done) {
            $.ajax({ type: 'POST', url: location.pathname + '/' + name, data: JSON.stringify({ paramData: paramData }),
                contentType: 'application/json; charset=utf-8', dataType: 'json', success: function (r) { done(r.d); } });
        }

        function InsertOutlet(description, code) {
            $('#txtOutlet').val(description);
            $('#hdnOutlet').val(code);
            $('#divOutletList').hide();
            $('#btndummy').click();
        }

        function SaveDispense() {
            if ($('#chkDispensed').is(':checked')) $('#btnTempSave').click();
            return false;
        }

        function CloseDispense() {
            $('#divDispensing').hide();
            $('#divBackground').hide();
            return false;
        }

        $(function () {
            $('#txtOutlet').on('keyup', function () {
                PageMethod('LoadAjax', { Type: 'Outlet', sFilter: $(this).val() }, function (list) {
                    $('#divOutletList').html(list).toggle(list != '');
                });
            });
            $(document).on('click', '#btnclptnt', function () {
                PageMethod('CallDispense', { ptno: $('#hdnPTNo').val(), room: $('#ddlRooms').val(), token: $('#hdnTokenNo').val(), bmcslno: $('#hidbmcslno').val() },
                    function (result) { if (result == 'S') ShowError('Info', 'Patient Called'); else ShowError('Error', 'Error on Calling'); });
            });
            $(document).on('click', '#btSave', SaveDispense);
            $(document).on('click', '#btnClose', CloseDispense);
        });
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:UpdateProgress ID="updateProgress1" runat="server">
            <ProgressTemplate>Please wait...</ProgressTemplate>
        </asp:UpdateProgress>
        <input type="hidden" id="hdnOutlet" runat="server" />
        <input type="hidden" id="hidbmcslno" runat="server" />
        <input type="hidden" id="hidBmno" runat="server" />
        <input type="hidden" id="hidbmccacr" runat="server" />
        <input type="hidden" id="Hidden2" runat="server" />
        <input type="hidden" id="hdncounter" runat="server" />
        <input type="hidden" id="hdnPTNo" runat="server" />
        <input type="hidden" id="hdnTokenNo" runat="server" />
        <input type="hidden" id="hdnPtname" runat="server" />
        <input type="button" id="btndummy" runat="server" style="display: none;" />
        <input type="button" id="btnTempSave" runat="server" style="display: none;" />

        <h3>Pharmacy Dispensing</h3>
        <div id="divMessage"></div>
        <table>
            <tr>
                <td>Outlet</td>
                <td><input type="text" id="txtOutlet" runat="server" autocomplete="off" /><div id="divOutletList"></div></td>
                <td>Room</td>
                <td><asp:DropDownList ID="ddlRooms" runat="server" /></td>
            </tr>
            <tr>
                <td>From</td>
                <td><input type="text" id="txtFrom" runat="server" /></td>
                <td>To</td>
                <td><input type="text" id="txtTo" runat="server" /></td>
            </tr>
            <tr>
                <td>Bill#</td>
                <td><input type="text" id="txtBillNO" runat="server" /></td>
                <td>Patient#</td>
                <td><input type="text" id="txtPatientID" runat="server" /></td>
            </tr>
            <tr>
                <td>Name</td>
                <td><input type="text" id="txtPatientName" runat="server" /></td>
                <td colspan="2">
                    <input type="radio" id="ChkPending" name="rbStatus" runat="server" checked="true" /><label for="ChkPending">Pending</label>
                    <input type="radio" id="chkCompleted" name="rbStatus" runat="server" /><label for="chkCompleted">Completed</label>
                    <asp:Button ID="btnSearch" runat="server" Text="Search" />
                </td>
            </tr>
        </table>

        <div id="DivNoContent" runat="server" visible="false">No bills found.</div>
        <div id="divRpt" runat="server">
            <asp:Repeater ID="RptPharmacyDispensing" runat="server">
                <HeaderTemplate>
                    <table>
                        <tr><th>Token</th><th>Bill#</th><th>Date</th><th>Patient#</th><th>Name</th><th>Doctor</th><th>Amount</th><th></th></tr>
                </HeaderTemplate>
                <ItemTemplate>
                    <tr>
                        <td><%# HttpUtility.HtmlEncode(Eval("BMC_TOKENNO")) %></td>
                        <td><%# HttpUtility.HtmlEncode(Eval("BMC_BILLNO")) %></td>
                        <td><%# HttpUtility.HtmlEncode(Eval("BMD_DATE")) %></td>
                        <td><%# HttpUtility.HtmlEncode(Eval("PT_NO")) %></td>
                        <td><%# HttpUtility.HtmlEncode(Eval("PTC_NAME")) %></td>
                        <td><%# HttpUtility.HtmlEncode(Eval("BMC_DOCTOR")) %></td>
                        <td><%# HttpUtility.HtmlEncode(Eval("BMN_AMOUNT")) %></td>
                        <td>
                            <asp:Button ID="btnCall" runat="server" CommandName="CallPt" Text="Call" />
                            <input type="hidden" id="hdnPTno" runat="server" value='<%# Eval("PT_NO") %>' />
                            <input type="hidden" id="hdnPTname" runat="server" value='<%# Eval("PTC_NAME") %>' />
                            <input type="hidden" id="hdnCNCode" runat="server" value='<%# Eval("CN_CODE") %>' />
                            <input type="hidden" id="hdnOUCode" runat="server" value='<%# Eval("OU_CODE") %>' />
                            <input type="hidden" id="hdnTokenNo" runat="server" value='<%# Eval("BMC_TOKENNO") %>' />
                            <input type="hidden" id="hdnbmccacr" runat="server" value='<%# Eval("BMC_CACR") %>' />
                            <input type="hidden" id="hdnbmcslno" runat="server" value='<%# Eval("BMC_SLNO") %>' />
                            <input type="hidden" id="hdnBmno" runat="server" value='<%# Eval("BMC_BILLNO") %>' />
                            <input type="hidden" id="hdnAge" runat="server" value='<%# Eval("PTC_AGE") %>' />
                            <input type="hidden" id="hdnSex" runat="server" value='<%# Eval("PTC_SEX") %>' />
                            <input type="hidden" id="hdnAdd1" runat="server" value='<%# Eval("PTC_ADD1") %>' />
                            <input type="hidden" id="hdnAdd2" runat="server" value='<%# Eval("PTC_ADD2") %>' />
                            <input type="hidden" id="hdnAdd3" runat="server" value='<%# Eval("PTC_ADD3") %>' />
                            <input type="hidden" id="hdnDoctor" runat="server" value='<%# Eval("BMC_DOCTOR") %>' />
                            <input type="hidden" id="hdnAmount" runat="server" value='<%# Eval("BMN_AMOUNT") %>' />
                            <input type="hidden" id="hdnImage" runat="server" value='<%# Eval("PTC_PHOTO") %>' />
                        </td>
                    </tr>
                </ItemTemplate>
                <FooterTemplate></table></FooterTemplate>
            </asp:Repeater>
        </div>

        <div id="divDispensing" runat="server"></div>
        <asp:UpdatePanel ID="UpdatePanel2" runat="server">
            <ContentTemplate>
                <div style="display: none;">
                    <asp:Button ID="btSaveDispense" runat="server" Text="Save" OnClientClick="return SaveDispense();" />
                    <asp:Button ID="CloseButton" runat="server" Text="Close" OnClientClick="return CloseDispense();" />
                </div>
            </ContentTemplate>
        </asp:UpdatePanel>
        <div id="divBackground" runat="server"></div>
    </form>
</body>
</html>
