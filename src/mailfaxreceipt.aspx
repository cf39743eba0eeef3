<%@ Page Inherits="mobile_Obsalia_user_mailfaxreceipt" %>
<!DOCTYPE html>
<html>
<head runat="server"><title></title></head>
<body>
<form id="form1" runat="server">
<p><asp:Label ID="lnkPrintPage" runat="server" Text="Print this page" /></p>
<p><asp:Image ID="imgBarCode" runat="server" AlternateText="Bar code" /> <asp:Label ID="lblBarCode" runat="server" /></p>
<p><asp:Label ID="Label5" runat="server" Text="Mail this receipt with your documents, or fax them to" /> <asp:Label ID="lblFaxNumber" runat="server" /></p>
<table>
<tr><td>Promotion</td><td><asp:Label ID="lblObsaliaPromoNumber" runat="server" /></td></tr>
<tr><td>Submitted by</td><td><asp:Label ID="lblSubmissionType" runat="server" /></td></tr>
<tr><td>Name</td><td><asp:Label ID="lblFName" runat="server" /> <asp:Label ID="lblLName" runat="server" /></td></tr>
<tr><td>Address</td><td><asp:Label ID="lblAddress" runat="server" />, <asp:Label ID="lblCity" runat="server" />, <asp:Label ID="lblState" runat="server" /> <asp:Label ID="lblZipcode" runat="server" /></td></tr>
<tr><td>PO Box</td><td><asp:Label ID="lblPoBox" runat="server" /></td></tr>
<tr><td>Phone</td><td><asp:Label ID="lblPhone" runat="server" /></td></tr>
<tr><td>Vehicle</td><td><asp:Label ID="lblVehicleYear" runat="server" /> <asp:Label ID="lblVehicleMake" runat="server" /> <asp:Label ID="lblVehicleModel" runat="server" /></td></tr>
<tr><td>Tire</td><td><asp:Label ID="lblTireModel" runat="server" /> <asp:Label ID="lblTireSize" runat="server" /></td></tr>
<tr id="trSoccer1" runat="server" style="display:none"><td runat="server" colspan="2">Soccer rebate</td></tr>
<tr id="trSoccer2" runat="server" style="display:none"><td runat="server" colspan="2"><asp:Label ID="lblSoccerInfo" runat="server" /></td></tr>
<tr id="trSurvey1" runat="server"><td runat="server" colspan="2">Tell us how we did</td></tr>
<tr id="trSurvey2" runat="server"><td runat="server" colspan="2"><asp:Button ID="btnSurvey" runat="server" Text="Take the survey" OnClick="btnSurvey_Click" /></td></tr>
</table>
</form>
</body>
</html>
