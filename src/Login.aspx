<%@ Page Language="C#" Inherits="Login" AutoEventWireup="false" %>
<html>
<k:Head id="HEAD1" runat="server" Title="Prijava" />
<body>
<form id="Form1" runat="server">
<k:Header id="Header1" runat="server" />
<p>Korisničko ime: <asp:TextBox id="txtUsername" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="txtUsername" ErrorMessage="Upišite korisničko ime!" /></p>
<p>Lozinka: <asp:TextBox id="txtLozinka" runat="server" TextMode="Password" />
<asp:RequiredFieldValidator id="RequiredFieldValidator2" runat="server" ControlToValidate="txtLozinka" ErrorMessage="Upišite lozinku!" /></p>
<p><asp:Button id="btnPrijava" runat="server" Text="Prijava" /></p>
<asp:Label id="lblInfo" runat="server" Visible="False" Text="Prijava je uspjela." />
<asp:Label id="lblError" runat="server" Visible="False" ForeColor="Red" Text="Pogrešno korisničko ime ili lozinka!" />
<asp:Literal id="ltlRefresh" runat="server" />
<k:Footer id="Footer1" runat="server" />
</form>
</body>
</html>
