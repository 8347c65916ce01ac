<%@ Page Language="C#" Inherits="ZipInfo" AutoEventWireup="false" %>
<html>
<k:Head id="HEAD1" runat="server" Title="Informacije" />
<body>
<form id="Form1" runat="server">
<k:Header id="HEADER1" runat="server" />
<k:Menu id="Menu1" runat="server" />
<p>Putanja do zip datoteke: <asp:TextBox id="txtFile" runat="server" Columns="50" />
<asp:Button id="btnInfo" runat="server" Text="Informacije" /></p>
<asp:Label id="lblError" runat="server" Visible="False" ForeColor="Red" />
<p><asp:Label id="lblInfo" runat="server" /></p>
<asp:DataGrid id="dgrdInfo" runat="server" AutoGenerateColumns="False">
<Columns>
<asp:BoundColumn DataField="Naziv" HeaderText="Naziv" />
<asp:BoundColumn DataField="Csize" HeaderText="Komprimirano (Kb)" />
<asp:BoundColumn DataField="Usize" HeaderText="Veličina (Kb)" />
<asp:BoundColumn DataField="Pcomp" HeaderText="Omjer" />
<asp:BoundColumn DataField="Komentar" HeaderText="Komentar" />
<asp:BoundColumn DataField="CRC" HeaderText="CRC" />
<asp:BoundColumn DataField="Datum" HeaderText="Datum" />
<asp:BoundColumn DataField="IsDir" HeaderText="Direktorij" />
</Columns>
</asp:DataGrid>
<k:Footer id="FOOTER1" runat="server" />
</form>
</body>
</html>
