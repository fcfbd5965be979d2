<%@ Page Language="vb" AutoEventWireup="false" Inherits="ClientBank.main" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Клиент-банк: валютный контроль</title>
</head>
<body>
<form id="FormMain" method="post" runat="server">
<h3>Клиент-банк: валютный контроль</h3>
<p><asp:Label id="TxtShell" runat="server" /></p>
<table>
<tr><td>Имя пользователя:</td><td><asp:TextBox id="TxLoginName" runat="server" MaxLength="20" /></td></tr>
<tr><td>Пароль:</td><td><asp:TextBox id="TxLoginPsw" runat="server" TextMode="Password" MaxLength="20" /></td></tr>
<tr><td></td><td><asp:Button id="BtLogin" runat="server" Text="Войти" /></td></tr>
</table>
<p><asp:Label id="ErrLogin" runat="server" ForeColor="Red" /></p>
</form>
</body>
</html>
