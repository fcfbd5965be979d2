<%@ Page Language="vb" AutoEventWireup="false" Inherits="ClientBank.Welcome" %>
<%@ Register TagPrefix="cb" TagName="Nav" Src="Nav.ascx" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Клиент-банк: валютный контроль</title>
</head>
<body>
<cb:Nav runat="server" />
<h3>Добро пожаловать!</h3>
<table>
<tr><td>Клиент:</td><td><asp:Label id="Name_Org" runat="server" /></td></tr>
<tr><td>ОГРН:</td><td><asp:Label id="OGRN_Ogr" runat="server" /></td></tr>
<tr><td>ИНН:</td><td><asp:Label id="INN_Ogr" runat="server" /></td></tr>
<tr><td>Последний сеанс:</td><td><asp:Label id="LastDate" runat="server" Text="первый вход" /></td></tr>
</table>
</body>
</html>
