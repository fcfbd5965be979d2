<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="VBKDetail.aspx.vb" Inherits="ClientBank.VBKDetail" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Ведомость банковского контроля</title>
</head>
<body>
<p><a href="PS.aspx">Вернуться к списку паспортов сделок</a> | <a href="javascript:window.print()">Печать</a></p>
<asp:Label id="ErrTxt" runat="server" />
<div id="BrPage1" runat="server" visible="false">
<% With ds.Tables(0).Rows(0) %>
<h3>Ведомость банковского контроля по паспорту сделки № <%= .Item("N_PS") %></h3>
<p>Банк: <%= .Item("NAMEB") %><br>
Резидент: <%= .Item("NAMER") %>, ИНН <%= .Item("INN") %>, ОГРН <%= .Item("OGRN") %><br>
Контракт № <%= .Item("N_KONTR") %> от <%= String.Format("{0:dd.MM.yyyy}", .Item("D_KONTR")) %>,
сумма <%= String.Format("{0:0.00}", .Item("SUMK")) %> <%= .Item("KVALK") %> <%= .Item("NAMEV") %><br>
Дата завершения исполнения обязательств: <%= String.Format("{0:dd.MM.yyyy}", .Item("D_END")) %>;
дата закрытия паспорта сделки: <%= String.Format("{0:dd.MM.yyyy}", .Item("D_CLOSE")) %></p>
<% End With %>
<h4>Сведения о платежах</h4>
<table border="1" cellpadding="3" cellspacing="0">
<tr><th>Дата платежа</th><th>Тип платежа</th><th>Код вида валютной операции</th><th>Валюта платежа</th><th>Сумма платежа</th><th>Валюта контракта</th><th>Сумма в валюте контракта</th></tr>
<% For i = 0 To ds.Tables(2).Rows.Count - 1 %>
<% With ds.Tables(2).Rows(i) %>
<tr><td><%= String.Format("{0:dd.MM.yyyy}", .Item("D_PLAT")) %></td><td><%= .Item("DIRECTION") %></td><td><%= .Item("KODOP") %></td><td><%= .Item("VALP") %></td><td><%= String.Format("{0:0.00}", .Item("SUMP")) %></td><td><%= .Item("VALK") %></td><td><%= String.Format("{0:0.00}", .Item("SUMK")) %></td></tr>
<% End With %>
<% Next %>
</table>
<h4>Сведения о подтверждающих документах</h4>
<table border="1" cellpadding="3" cellspacing="0">
<tr><th>Справка</th><th>№ п/п</th><th>Номер документа</th><th>Дата документа</th><th>Код вида документа</th><th>Валюта документа</th><th>Сумма по документу</th><th>Валюта контракта</th><th>Сумма в валюте контракта</th></tr>
<% For i = 0 To ds.Tables(3).Rows.Count - 1 %>
<% With ds.Tables(3).Rows(i) %>
<tr><td>№ <%= .Item("SPR_ID") %> от <%= String.Format("{0:dd.MM.yyyy}", .Item("D_PRED")) %></td><td><%= .Item("NPP") %></td><td><%= .Item("N_GTD") %></td><td><%= String.Format("{0:dd.MM.yyyy}", .Item("D_DOC")) %></td><td><%= .Item("KODD") %></td><td><%= .Item("VALP") %></td><td><%= String.Format("{0:0.00}", .Item("SUMP")) %></td><td><%= .Item("VALK") %></td><td><%= String.Format("{0:0.00}", .Item("SUMK")) %></td></tr>
<% End With %>
<% Next %>
</table>
<div id="BrPage" runat="server" style="page-break-before: always"></div>
<h4>Итоговые данные</h4>
<p>Сумма платежей в валюте контракта: <%= String.Format("{0:0.00}", ds.Tables(1).Rows(0).Item("SUM_PLAT")) %><br>
Сумма подтверждающих документов в валюте контракта: <%= String.Format("{0:0.00}", ds.Tables(1).Rows(0).Item("SUM_DOC")) %></p>
</div>
</body>
</html>
