<%@ Page Language="C#" Inherits="Unzip" AutoEventWireup="false" %>
<html>
<k:Head id="HEAD1" runat="server" Title="Dekompresija" />
<body>
<form id="Form1" runat="server">
<k:Header id="HEADER1" runat="server" />
<k:Menu id="Menu1" runat="server" />
<asp:Panel id="pnlUnos" runat="server">
<p>Putanja do zip datoteke: <asp:TextBox id="txtFile" runat="server" Columns="50" />
<asp:Button id="btnUnzip" runat="server" Text="Dekomprimiraj" /></p>
</asp:Panel>
<asp:Label id="lblError" runat="server" Visible="False" ForeColor="Red" />
<asp:Panel id="pnlResult" runat="server" Visible="False">
<p><asp:Label id="lblUnziped" runat="server" /></p>
</asp:Panel>
<k:Footer id="FOOTER1" runat="server" />
</form>
</body>
</html>
