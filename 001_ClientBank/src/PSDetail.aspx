<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="PSDetail.aspx.vb" Inherits="ClientBank.PSDetail" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Паспорт сделки</title>
</head>
<body>
<p><a href="PS.aspx">Вернуться к списку паспортов сделок</a> | <a href="javascript:window.print()">Печать</a></p>
<h3>Паспорт сделки</h3>
<p>Клиент: <%= Session("NAMER") %></p>
<asp:Label id="ErrTxt" runat="server" />
<% If dt.Rows.Count > 0 Then %>
<% With dt.Rows(0) %>
<table border="1" cellpadding="3" cellspacing="0">
<tr><td>Номер паспорта сделки</td><td><%= .Item("N_PS") %></td></tr>
<tr><td>Тип контракта</td><td><%= .Item("TYPE") %> <%= .Item("NAMEVID") %></td></tr>
<tr><td>Номер контракта</td><td><%= .Item("N_KONTR") %></td></tr>
<tr><td>Дата контракта</td><td><%= String.Format("{0:dd.MM.yyyy}", .Item("D_KONTR")) %></td></tr>
<tr><td>Валюта контракта</td><td><%= .Item("KVALK") %> <%= .Item("NAMEV") %></td></tr>
<tr><td>Сумма контракта</td><td><%= String.Format("{0:0.00}", .Item("SUMK")) %></td></tr>
<tr><td>Дата завершения исполнения обязательств</td><td><%= String.Format("{0:dd.MM.yyyy}", .Item("D_END")) %></td></tr>
<tr><td>Дата закрытия паспорта сделки</td><td><%= String.Format("{0:dd.MM.yyyy}", .Item("D_CLOSE")) %></td></tr>
</table>
<% End With %>
<% End If %>
</body>
</html>
