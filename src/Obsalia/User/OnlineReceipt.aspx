<%@ Page Language="C#" AutoEventWireup="false" Inherits="Obsalia_User_OnlineReceipt" %>
<!DOCTYPE html>
<html>
<head runat="server"><title></title></head>
<body>
<form runat="server">
  <asp:Image ID="Image1" runat="server" ImageUrl="~/Images/blank.gif" />
  <h1>Online Submission Receipt</h1>
  <asp:HyperLink ID="lnkPrinter" runat="server" NavigateUrl="#" Text="Print this page" />
  <p>Submission type: <asp:Label ID="lblSubmissionType" runat="server" /></p>
  <p>E-mail: <asp:Label ID="lblEmailAddress" runat="server" /></p>
  <p><asp:Label ID="lblUserInfo" runat="server" /></p>
  <p><asp:Label ID="lblVehicleTireInfo" runat="server" /></p>
  <table id="tblSoccer" runat="server" style="display:none">
    <tr><td><asp:Label ID="lblSoccerInfo" runat="server" /></td></tr>
  </table>
  <p><asp:Image ID="imgBarCode" runat="server" ImageUrl="~/Images/blank.gif" /><br />
    <asp:Label ID="lblBarCode" runat="server" /></p>
  <asp:Image ID="Image2" runat="server" ImageUrl="~/Images/blank.gif" />
  <asp:Image ID="Image3" runat="server" ImageUrl="~/Images/blank.gif" />
  <asp:HyperLink ID="btnPromisePlan" runat="server" Text="Promise Plan" />
  <asp:HyperLink ID="btnTireSelector" runat="server" Text="Tire Selector" />
  <asp:ImageButton ID="btnObsaliaReview" runat="server" ImageUrl="~/Images/ObsaliaReview256x163.jpg" OnClick="btnTrackAd_Click" />
  <asp:HyperLink ID="HyperLink1" runat="server" Text="Home" />
  <asp:HyperLink ID="HyperLink2" runat="server" Text="Contact us" />
  <asp:HyperLink ID="HyperLink3" runat="server" Text="Privacy" />
</form>
</body>
</html>
