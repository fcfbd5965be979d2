<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="SRFDetail.aspx.vb" Inherits="ClientBank.SRFDetail" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Справка о поступлении валюты РФ</title>
</head>
<body>
<p><a href="SRF.aspx">Вернуться к списку справок</a> | <a href="javascript:window.print()">Печать</a></p>
<h3>Справка о поступлении валюты РФ</h3>
<p>Клиент: <%= Session("NAMER") %></p>
<asp:Label id="ErrTxt" runat="server" />
<% If dt.Rows.Count > 0 Then %>
<p>Справка <%= dt.Rows(0)("NAME_SPR") %></p>
<table border="1" cellpadding="3" cellspacing="0">
<tr><th>№ п/п</th><th>Дата зачисления</th><th>Счёт</th><th>Код вида операции</th><th>Сумма в рублях</th><th>Номер ПС</th><th>Сумма в валюте контракта</th><th>Код валюты контракта</th><th>Примечание</th></tr>
<% For Each r As System.Data.DataRow In dt.Rows %>
<tr><td><%= r("NPP") %></td><td><%= String.Format("{0:dd.MM.yyyy}", r("D_ZACH")) %></td><td><%= r("N_SCHET") %></td><td><%= r("KODOP") %></td><td><%= String.Format("{0:0.00}", r("SUM_RUB")) %></td><td><%= r("N_PS") %></td><td><%= String.Format("{0:0.00}", r("SUM_VALK")) %></td><td><%= r("VALK") %></td><td><%= r("PRIM_CLIENT") %></td></tr>
<% Next %>
</table>
<% End If %>
</body>
</html>
