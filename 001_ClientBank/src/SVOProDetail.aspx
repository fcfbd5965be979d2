<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="SVOProDetail.aspx.vb" Inherits="ClientBank.SVOProDetail" %>
<%@ Import Namespace="System.Data" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Проект справки о валютных операциях</title>
</head>
<body>
<form id="Frm" method="post" runat="server">
<asp:Label id="ErrTxt" runat="server" />
<% If dt.Rows.Count > 0 Then %>
<h3>Справка о валютных операциях (проект): <%= Server.HtmlEncode(dt.Rows(0)("NAME_SPR").ToString) %></h3>
<table border="1" cellpadding="3" cellspacing="0">
<tr><th>№ п/п</th><th>№ уведомления (расчётного документа)</th><th>Дата</th><th>Номер счёта</th><th>Направление платежа</th>
<th>Код вида валютной операции</th><th>Валюта платежа</th><th>Сумма платежа</th><th>Дата заявления о резервировании</th>
<th>Номер заявления</th><th>Паспорт сделки</th><th>Валюта цены контракта</th><th>Сумма в валюте цены контракта</th><th>Примечание</th></tr>
<% For Each r As DataRow In dt.Rows %>
<tr><td><%= r("NPP") %></td><td><%= Server.HtmlEncode(r("N_UVED").ToString) %></td><td><%= String.Format("{0:dd.MM.yyyy}", r("D_SPR")) %></td>
<td><%= r("N_SCHET") %></td><td><%= r("DIRECTION") %></td><td><%= r("KODOP") %></td><td><%= r("VALP") %></td>
<td><%= String.Format("{0:0.00}", r("SUMP")) %></td><td><%= String.Format("{0:dd.MM.yyyy}", r("D_ZA")) %></td>
<td><%= Server.HtmlEncode(r("N_ZA").ToString) %></td><td><%= r("N_PS") %></td><td><%= r("VALK") %></td>
<td><%= String.Format("{0:0.00}", r("SUMK")) %></td><td><%= Server.HtmlEncode(r("PRIM_CLIENT").ToString) %></td></tr>
<% Next %>
</table>
<% End If %>
</form>
</body>
</html>
