<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="SRFProDetail.aspx.vb" Inherits="ClientBank.SRFProDetail" %>
<%@ Import Namespace="System.Data" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Проект справки о поступлении валюты РФ</title>
</head>
<body>
<form id="Frm" method="post" runat="server">
<asp:Label id="ErrTxt" runat="server" />
<% If dt.Rows.Count > 0 Then %>
<h3>Справка о поступлении валюты РФ (проект): <%= Server.HtmlEncode(dt.Rows(0)("NAME_SPR").ToString) %></h3>
<table border="1" cellpadding="3" cellspacing="0">
<tr><th>№ п/п</th><th>Дата зачисления</th><th>Номер счёта</th><th>Код вида валютной операции</th><th>Сумма в рублях</th>
<th>Паспорт сделки</th><th>Валюта цены контракта</th><th>Сумма в валюте цены контракта</th><th>Примечание</th></tr>
<% For Each r As DataRow In dt.Rows %>
<tr><td><%= r("NPP") %></td><td><%= String.Format("{0:dd.MM.yyyy}", r("D_ZACH")) %></td><td><%= r("N_SCHET") %></td>
<td><%= r("KODOP") %></td><td><%= String.Format("{0:0.00}", r("SUM_RUB")) %></td><td><%= r("N_PS") %></td><td><%= r("VALK") %></td>
<td><%= String.Format("{0:0.00}", r("SUM_VALK")) %></td><td><%= Server.HtmlEncode(r("PRIM_CLIENT").ToString) %></td></tr>
<% Next %>
</table>
<% End If %>
</form>
</body>
</html>
