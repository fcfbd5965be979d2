<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="Plat.aspx.vb" Inherits="ClientBank.Plat" %>
<%@ Register TagPrefix="cb" TagName="Nav" Src="Nav.ascx" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Платежи</title>
</head>
<body>
<cb:Nav runat="server" />
<form id="Frm" method="post" runat="server">
<h3>Платежи</h3>
<p><asp:Label id="Txt" runat="server" /></p>
<p><asp:Label id="ErrTxt" runat="server" /></p>
<asp:DataGrid id="grdPS" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10" CellPadding="3" BorderWidth="1">
<PagerStyle Mode="NumericPages" />
<HeaderStyle Font-Bold="True" />
<Columns>
<asp:BoundColumn DataField="OPLATA_ID" HeaderText="№" />
<asp:BoundColumn DataField="N_PS" HeaderText="Номер паспорта сделки" />
<asp:BoundColumn DataField="D_PLAT" HeaderText="Дата платежа" DataFormatString="{0:dd.MM.yyyy}" />
<asp:BoundColumn DataField="DIRECTION" HeaderText="Тип платежа" />
<asp:BoundColumn DataField="KODOP" HeaderText="Код вида валютной операции" />
<asp:BoundColumn DataField="VALP" HeaderText="Валюта платежа" />
<asp:BoundColumn DataField="SUMP" HeaderText="Сумма платежа" DataFormatString="{0:0.00}" />
<asp:BoundColumn DataField="VALK" HeaderText="Валюта контракта" />
<asp:BoundColumn DataField="SUMK" HeaderText="Сумма в валюте контракта" DataFormatString="{0:0.00}" />
<asp:BoundColumn DataField="KODS" HeaderText="Код страны" />
</Columns>
</asp:DataGrid>
<a name="1"></a><h4>Фильтр</h4>
<table>
<tr><td>Дата платежа с</td><td><asp:TextBox id="DataPlatS" runat="server" Columns="6" MaxLength="6" />
по <asp:TextBox id="DataPlatPo" runat="server" Columns="6" MaxLength="6" /> (ДДММГГ)</td></tr>
<tr><td>Тип платежа</td><td><asp:DropDownList id="DDTip" runat="server">
<asp:ListItem Value="">Все</asp:ListItem>
<asp:ListItem Value="1">1 - зачисление</asp:ListItem>
<asp:ListItem Value="2">2 - списание</asp:ListItem>
</asp:DropDownList></td></tr>
<tr><td>Код вида валютной операции</td><td><asp:TextBox id="KodVVO" runat="server" Columns="5" MaxLength="5" /></td></tr>
<tr><td>Код валюты платежа</td><td><asp:TextBox id="KodVal" runat="server" Columns="3" MaxLength="3" /></td></tr>
<tr><td>Код страны</td><td><asp:TextBox id="KodStr" runat="server" Columns="3" MaxLength="3" /></td></tr>
<tr><td>Платежи</td><td><asp:RadioButton id="sAll" runat="server" GroupName="Pl" Text="все" />
<asp:RadioButton id="sSel" runat="server" GroupName="Pl" Text="по выбранному ПС" />
<asp:RadioButton id="sPS" runat="server" GroupName="Pl" Text="с паспортом сделки" />
<asp:RadioButton id="sWPS" runat="server" GroupName="Pl" Text="без паспорта сделки" /></td></tr>
</table>
<asp:Button id="BtFlt" runat="server" Text="Применить фильтр" /><br>
<asp:Label id="ErrFlt" runat="server" CssClass="TextRed" />
<a name="2"></a><h4>Сортировка</h4>
<table>
<tr><td>Первое поле</td><td><asp:DropDownList id="DDSortName1" runat="server">
<asp:ListItem Value="N_PS">Номер паспорта сделки</asp:ListItem>
<asp:ListItem Value="D_REFER">Дата платежа</asp:ListItem>
<asp:ListItem Value="DIRECTION">Тип платежа</asp:ListItem>
<asp:ListItem Value="KODOP">Код вида валютной операции</asp:ListItem>
<asp:ListItem Value="VALP">Валюта платежа</asp:ListItem>
<asp:ListItem Value="SUMP">Сумма платежа</asp:ListItem>
<asp:ListItem Value="VALK">Валюта контракта</asp:ListItem>
<asp:ListItem Value="SUMK">Сумма в валюте контракта</asp:ListItem>
<asp:ListItem Value="KODS">Код страны</asp:ListItem>
</asp:DropDownList></td>
<td><asp:RadioButton id="ASC1" runat="server" GroupName="Dir1" Text="по возрастанию" />
<asp:RadioButton id="DESC1" runat="server" GroupName="Dir1" Text="по убыванию" /></td></tr>
<tr><td>Второе поле</td><td><asp:DropDownList id="DDSortName2" runat="server">
<asp:ListItem Value="N_PS">Номер паспорта сделки</asp:ListItem>
<asp:ListItem Value="D_PLAT">Дата платежа</asp:ListItem>
<asp:ListItem Value="DIRECTION">Тип платежа</asp:ListItem>
<asp:ListItem Value="KODOP">Код вида валютной операции</asp:ListItem>
<asp:ListItem Value="VALP">Валюта платежа</asp:ListItem>
<asp:ListItem Value="SUMP">Сумма платежа</asp:ListItem>
<asp:ListItem Value="VALK">Валюта контракта</asp:ListItem>
<asp:ListItem Value="SUMK">Сумма в валюте контракта</asp:ListItem>
<asp:ListItem Value="KODS">Код страны</asp:ListItem>
</asp:DropDownList></td>
<td><asp:RadioButton id="ASC2" runat="server" GroupName="Dir2" Text="по возрастанию" />
<asp:RadioButton id="DESC2" runat="server" GroupName="Dir2" Text="по убыванию" /></td></tr>
</table>
<asp:Button id="BtnSrt" runat="server" Text="Сортировать" /><br>
<asp:Label id="ErrSrt" runat="server" CssClass="TextRed" />
</form>
</body>
</html>
