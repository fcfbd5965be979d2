<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="SPDDetail.aspx.vb" Inherits="ClientBank.SPDDetail" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Справка о подтверждающих документах</title>
</head>
<body>
<p><a href="SPD.aspx">Вернуться к списку справок</a> | <a href="javascript:window.print()">Печать</a></p>
<h3>Справка о подтверждающих документах</h3>
<p>Клиент: <%= Session("NAMER") %></p>
<asp:Label id="ErrTxt" runat="server" />
<% If dt.Rows.Count > 0 Then %>
<p>Справка <%= dt.Rows(0)("NAME_SPR") %>, паспорт сделки <%= dt.Rows(0)("N_PS") %></p>
<table border="1" cellpadding="3" cellspacing="0">
<tr><th>№ п/п</th><th>Номер документа</th><th>Дата документа</th><th>Код вида документа</th><th>Сумма по документу</th><th>Код валюты документа</th><th>Сумма в валюте контракта</th><th>Код валюты контракта</th><th>Признак поставки</th><th>Корректировка</th><th>Примечание</th></tr>
<% For Each r As System.Data.DataRow In dt.Rows %>
<tr><td><%= r("NPP") %></td><td><%= r("N_GTD") %></td><td><%= String.Format("{0:dd.MM.yyyy}", r("D_DOC")) %></td><td><%= r("KODD") %></td><td><%= String.Format("{0:0.00}", r("SUMP")) %></td><td><%= r("VALP") %></td><td><%= String.Format("{0:0.00}", r("SUMK")) %></td><td><%= r("VALK") %></td><td><%= r("TYPE") %></td><td><%= r("KOR") %></td><td><%= r("PRIM_CLIENT") %></td></tr>
<% Next %>
</table>
<% End If %>
</body>
</html>
