<%@ Page AutoEventWireup="false" Inherits="activecomportvb.WebForm1" %>
<html>
<body>
  <form id="Form1" runat="server">
    <asp:Label id="Label1" runat="server" Text="Query a device" /><br />
    <asp:Label id="Label2" runat="server" Text="Device:" />
    <asp:DropDownList id="_ctlDevice" runat="server" /><br />
    <asp:Label id="Label3" runat="server" Text="Baud rate:" />
    <asp:DropDownList id="_ctlBaudrate" runat="server" /><br />
    <asp:Label id="Label4" runat="server" Text="Command:" />
    <asp:TextBox id="_ctlCommand" runat="server" /><br />
    <asp:Button id="_ctlSubmit" runat="server" Text="Submit" /><br />
    <asp:Label id="Label5" runat="server" Text="Result:" />
    <asp:Label id="_ctlResult" runat="server" /><br />
    <asp:Label id="Label6" runat="server" Text="Response:" /><br />
    <asp:TextBox id="_ctlResponse" runat="server" TextMode="MultiLine" Rows="8" Columns="60" />
  </form>
</body>
</html>
