<%@ Page Language="C#" Inherits="PassMaker" AutoEventWireup="false" %>
<html>
<k:Head id="HEAD1" runat="server" Title="Lozinka" />
<body>
<form id="Form1" runat="server">
<k:Header id="Header1" runat="server" />
<k:Menu id="Menu1" runat="server" />
<p><asp:Label id="Label1" runat="server" Text="Lozinka:" /> <asp:TextBox id="txtLozinka" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="txtLozinka" ErrorMessage="Upišite lozinku!" /></p>
<p><asp:Button id="btnHash" runat="server" Text="Izračunaj" /></p>
<p><asp:Label id="Label2" runat="server" Text="Lozinka za Web.config:" /> <asp:TextBox id="txtHash" runat="server" ReadOnly="True" Columns="40" /></p>
<k:Footer id="Footer1" runat="server" />
</form>
</body>
</html>
