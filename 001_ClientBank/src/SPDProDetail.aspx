<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="SPDProDetail.aspx.vb" Inherits="ClientBank.SPDProDetail" %>
<%@ Import Namespace="System.Data" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Проект справки о подтверждающих документах</title>
</head>
<body>
<form id="Frm" method="post" runat="server">
<asp:Label id="ErrTxt" runat="server" />
<% If dt.Rows.Count > 0 Then %>
<h3>Справка о подтверждающих документах (проект): <%= Server.HtmlEncode(dt.Rows(0)("NAME_SPR").ToString) %></h3>
<p>Паспорт сделки: <%= Server.HtmlEncode(dt.Rows(0)("N_PS").ToString) %></p>
<table border="1" cellpadding="3" cellspacing="0">
<tr><th>№ п/п</th><th>Дата документа</th><th>Код вида документа</th><th>Номер таможенной декларации</th><th>Признак корректировки</th>
<th>Валюта документа</th><th>Сумма документа</th><th>Валюта цены контракта</th><th>Сумма в валюте цены контракта</th>
<th>Детализация смешанного контракта</th><th>Примечание</th></tr>
<% For Each r As DataRow In dt.Rows %>
<tr><td><%= r("NPP") %></td><td><%= String.Format("{0:dd.MM.yyyy}", r("D_DOC")) %></td><td><%= r("KODD") %></td>
<td><%= Server.HtmlEncode(r("N_GTD").ToString) %></td><td><%= r("KOR") %></td><td><%= r("VALP") %></td>
<td><%= String.Format("{0:0.00}", r("SUMP")) %></td><td><%= r("VALK") %></td><td><%= String.Format("{0:0.00}", r("SUMK")) %></td>
<td><%= r("TYPE") %></td><td><%= Server.HtmlEncode(r("PRIM_CLIENT").ToString) %></td></tr>
<% Next %>
</table>
<% End If %>
</form>
</body>
</html>
