<%@ Page Language="C#" Inherits="SecHandler" AutoEventWireup="false" %>
<html>
<k:Head id="HEAD1" runat="server" Title="Početna" />
<body>
<form id="Form1" runat="server">
<k:Header id="HEADER1" runat="server" />
<k:Menu id="Menu1" runat="server" />
<p>Odaberite radnju u izborniku.</p>
<k:Footer id="FOOTER1" runat="server" />
</form>
</body>
</html>
