<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="PS.aspx.vb" Inherits="ClientBank.PS" %>
<%@ Register TagPrefix="cb" TagName="Nav" Src="Nav.ascx" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Паспорта сделок</title>
</head>
<body>
<cb:Nav runat="server" />
<form id="Frm" method="post" runat="server">
<h3>Паспорта сделок</h3>
<p><asp:Label id="Txt" runat="server" /></p>
<p><asp:Label id="ErrTxt" runat="server" /></p>
<asp:DataGrid id="grdPS" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10" CellPadding="3" BorderWidth="1">
<PagerStyle Mode="NumericPages" />
<HeaderStyle Font-Bold="True" />
<SelectedItemStyle BackColor="#FFFFCC" />
<Columns>
<asp:ButtonColumn ButtonType="LinkButton" CommandName="Select" Text="Выбрать" />
<asp:TemplateColumn><ItemTemplate><asp:HyperLink id="HLDetail" runat="server" Text="Просмотр" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="TYPE" HeaderText="Тип" />
<asp:BoundColumn DataField="NAMEVID" HeaderText="Тип контракта" />
<asp:BoundColumn DataField="N_PS" HeaderText="Номер паспорта сделки" />
<asp:BoundColumn DataField="N_KONTR" HeaderText="Номер контракта" />
<asp:BoundColumn DataField="D_KONTR" HeaderText="Дата контракта" DataFormatString="{0:dd.MM.yyyy}" />
<asp:BoundColumn DataField="KVALK" HeaderText="Валюта контракта" />
<asp:BoundColumn DataField="SUMK" HeaderText="Сумма контракта" DataFormatString="{0:0.00}" />
<asp:BoundColumn DataField="D_END" HeaderText="Дата завершения обязательств" DataFormatString="{0:dd.MM.yyyy}" />
<asp:BoundColumn DataField="PS_ID" Visible="False" />
<asp:BoundColumn DataField="D_CLOSE" HeaderText="Дата закрытия ПС" DataFormatString="{0:dd.MM.yyyy}" />
</Columns>
</asp:DataGrid>
<p>Форма паспорта сделки:
<asp:RadioButton id="Rb117" runat="server" GroupName="Print" AutoPostBack="True" Text="Инструкция 117-И" />
<asp:RadioButton id="Rb11713" runat="server" GroupName="Print" AutoPostBack="True" Text="Инструкция 117-И (с изменениями)" /></p>
<a name="1"></a><h4>Фильтр</h4>
<table>
<tr><td>Тип контракта</td><td><asp:DropDownList id="DDTipKontr" runat="server" /></td></tr>
<tr><td>Номер ПС (первые 8 цифр) с</td><td><asp:TextBox id="NPSS" runat="server" Columns="8" MaxLength="8" />
по <asp:TextBox id="NPSPo" runat="server" Columns="8" MaxLength="8" /></td></tr>
<tr><td>Дата подписания контракта с</td><td><asp:TextBox id="DataKonS" runat="server" Columns="6" MaxLength="6" />
по <asp:TextBox id="DataKonPo" runat="server" Columns="6" MaxLength="6" /> (ДДММГГ)</td></tr>
<tr><td>Дата завершения исполнения обязательств с</td><td><asp:TextBox id="DataObS" runat="server" Columns="6" MaxLength="6" />
по <asp:TextBox id="DataObPo" runat="server" Columns="6" MaxLength="6" /> (ДДММГГ)</td></tr>
<tr><td>Код валюты контракта</td><td><asp:TextBox id="KodVal" runat="server" Columns="3" MaxLength="3" /></td></tr>
<tr><td>Паспорта сделок</td><td><asp:RadioButton id="sO" runat="server" GroupName="Close" Text="открытые" />
<asp:RadioButton id="sZ" runat="server" GroupName="Close" Text="закрытые" />
<asp:RadioButton id="sOZ" runat="server" GroupName="Close" Text="все" /></td></tr>
</table>
<asp:Button id="BtFlt" runat="server" Text="Применить фильтр" /><br>
<asp:Label id="ErrFlt" runat="server" CssClass="TextRed" />
<a name="2"></a><h4>Сортировка</h4>
<table>
<tr><td>Первое поле</td><td><asp:DropDownList id="DDSortName1" runat="server">
<asp:ListItem Value="TYPE">Тип контракта</asp:ListItem>
<asp:ListItem Value="N_PS">Номер паспорта сделки</asp:ListItem>
<asp:ListItem Value="N_KONTR">Номер контракта</asp:ListItem>
<asp:ListItem Value="D_KONTR">Дата контракта</asp:ListItem>
<asp:ListItem Value="KVALK">Валюта контракта</asp:ListItem>
<asp:ListItem Value="SUMK">Сумма контракта</asp:ListItem>
<asp:ListItem Value="D_END">Дата завершения обязательств</asp:ListItem>
<asp:ListItem Value="D_CLOSE">Дата закрытия ПС</asp:ListItem>
</asp:DropDownList></td>
<td><asp:RadioButton id="ASC1" runat="server" GroupName="Dir1" Text="по возрастанию" />
<asp:RadioButton id="DESC1" runat="server" GroupName="Dir1" Text="по убыванию" /></td></tr>
<tr><td>Второе поле</td><td><asp:DropDownList id="DDSortName2" runat="server">
<asp:ListItem Value="TYPE">Тип контракта</asp:ListItem>
<asp:ListItem Value="N_PS">Номер паспорта сделки</asp:ListItem>
<asp:ListItem Value="N_KONTR">Номер контракта</asp:ListItem>
<asp:ListItem Value="D_KONTR">Дата контракта</asp:ListItem>
<asp:ListItem Value="KVALK">Валюта контракта</asp:ListItem>
<asp:ListItem Value="SUMK">Сумма контракта</asp:ListItem>
<asp:ListItem Value="D_END">Дата завершения обязательств</asp:ListItem>
<asp:ListItem Value="D_CLOSE">Дата закрытия ПС</asp:ListItem>
</asp:DropDownList></td>
<td><asp:RadioButton id="ASC2" runat="server" GroupName="Dir2" Text="по возрастанию" />
<asp:RadioButton id="DESC2" runat="server" GroupName="Dir2" Text="по убыванию" /></td></tr>
</table>
<asp:Button id="BtnSrt" runat="server" Text="Сортировать" /><br>
<asp:Label id="ErrSrt" runat="server" CssClass="TextRed" />
</form>
</body>
</html>
