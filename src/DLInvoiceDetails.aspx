<%@ Page AutoEventWireup="false" Inherits="Insurance_DLInvoiceDetails" %>
<!DOCTYPE html>
<html>
<head>
    <title>Invoice Details</title>
    <script type="text/javascript" src="node_modules/jquery/dist/jquery.min.js"></script>
    <script type="text/javascript">
        // Called from the code-behind's script blocks, which run before divErrorMsg exists.
        function ShowError(title, message) {
            $(function () {
                $('#divErrorMsg').text(title + ': ' + message).show();
            });
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager2" runat="server" />
        <div id="divErrorMsg" runat="server" style="display:none; color:red;"></div>
        <div id="DivCeil" style="display:none;">
            <span id="spnCeil" runat="server">OP Co-Pay Ceiling :</span>
            <span id="lblCeil" runat="server"></span>
        </div>
        <input type="hidden" id="hdnDecimal" runat="server" />
        <asp:UpdatePanel ID="UpdatePanelDiagno" runat="server">
            <ContentTemplate>
                <div id="divItemSelection" runat="server"></div>
            </ContentTemplate>
        </asp:UpdatePanel>
        <asp:UpdateProgress ID="updateProgress1" runat="server" AssociatedUpdatePanelID="UpdatePanelDiagno">
            <ProgressTemplate>Loading...</ProgressTemplate>
        </asp:UpdateProgress>
    </form>
</body>
</html>
