<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="SVODetail.aspx.vb" Inherits="ClientBank.SVODetail" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Справка о валютных операциях</title>
</head>
<body>
<p><a href="SVO.aspx">Вернуться к списку справок</a> | <a href="javascript:window.print()">Печать</a></p>
<h3>Справка о валютных операциях</h3>
<p>Клиент: <%= Session("NAMER") %></p>
<asp:Label id="ErrTxt" runat="server" />
<% If dt.Rows.Count > 0 Then %>
<p>Справка <%= dt.Rows(0)("NAME_SPR") %></p>
<table border="1" cellpadding="3" cellspacing="0">
<tr><th>№ п/п</th><th>№ уведомления</th><th>Дата операции</th><th>Счёт</th><th>Направление платежа</th><th>Код вида операции</th><th>Сумма операции</th><th>Код валюты операции</th><th>Номер ПС</th><th>Сумма в валюте контракта</th><th>Код валюты контракта</th><th>Примечание</th></tr>
<% For Each r As System.Data.DataRow In dt.Rows %>
<tr><td><%= r("NPP") %></td><td><%= r("N_UVED") %></td><td><%= String.Format("{0:dd.MM.yyyy}", r("D_SPR")) %></td><td><%= r("N_SCHET") %></td><td><%= r("DIRECTION") %></td><td><%= r("KODOP") %></td><td><%= String.Format("{0:0.00}", r("SUMP")) %></td><td><%= r("VALP") %></td><td><%= r("N_PS") %></td><td><%= String.Format("{0:0.00}", r("SUMK")) %></td><td><%= r("VALK") %></td><td><%= r("PRIM_CLIENT") %></td></tr>
<% Next %>
</table>
<% End If %>
</body>
</html>
