<%@ Page Language="C#" Inherits="ZipFile" AutoEventWireup="false" %>
<html>
<k:Head id="HEAD1" runat="server" Title="Zipanje" />
<body>
<form id="Form1" runat="server">
<k:Header id="HEADER1" runat="server" />
<k:Menu id="Menu1" runat="server" />
<asp:Panel id="pnlUnos" runat="server">
<p>Datoteka: <asp:TextBox id="txtFile" runat="server" Columns="50" />
<asp:Button id="btnDodajDatoteku" runat="server" Text="Dodaj datoteku" /></p>
<asp:DataGrid id="dgrdDatoteke" runat="server" AutoGenerateColumns="False">
<Columns>
<asp:BoundColumn DataField="Datoteka" HeaderText="Datoteka" />
<asp:BoundColumn DataField="Velicina" HeaderText="Veličina (Kb)" />
<asp:TemplateColumn>
<ItemTemplate><asp:ImageButton id="btnDel" runat="server" CommandName="Del" ImageUrl="images/del.gif" AlternateText="Izbriši" /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<p>Razina kompresije: <asp:DropDownList id="lstLevel" runat="server">
<asp:ListItem>0</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem>
<asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem Selected="True">9</asp:ListItem>
</asp:DropDownList></p>
<p>Komentar: <asp:TextBox id="txtComment" runat="server" Columns="50" /></p>
<p>Naziv arhive: <asp:TextBox id="txtDestFile" runat="server" />
<asp:Button id="btnZip" runat="server" Text="Zipaj" /></p>
</asp:Panel>
<asp:Label id="lblError" runat="server" Visible="False" ForeColor="Red" />
<asp:Panel id="pnlResult" runat="server" Visible="False">
<p><asp:Label id="lblArhivirano" runat="server" /></p>
</asp:Panel>
<k:Footer id="FOOTER1" runat="server" />
</form>
</body>
</html>
