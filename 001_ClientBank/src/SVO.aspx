<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="SVO.aspx.vb" Inherits="ClientBank.SVO" %>
<%@ Register TagPrefix="cb" TagName="Nav" Src="Nav.ascx" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Справки о валютных операциях</title>
</head>
<body>
<cb:Nav runat="server" />
<form id="Frm" method="post" runat="server">
<h3>Справки о валютных операциях</h3>
<table id="TblListSPD" runat="server">
<tr><td><asp:Label id="lbListSPD" runat="server" /></td>
<td><asp:DropDownList id="DDListSPD" runat="server" AutoPostBack="True" />
<asp:HyperLink id="HLDetailSPD" runat="server" Text="Просмотр и печать справки" /></td></tr>
</table>
<div id="pTxt" runat="server"><asp:Label id="Txt" runat="server" /></div>
<p><asp:Label id="ErrTxt" runat="server" /></p>
<asp:DataGrid id="grdPS" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10" CellPadding="3" BorderWidth="1">
<PagerStyle Mode="NumericPages" />
<HeaderStyle Font-Bold="True" />
<Columns>
<asp:BoundColumn DataField="NPP" HeaderText="№ п/п" />
<asp:BoundColumn DataField="N_UVED" HeaderText="№ уведомления" />
<asp:BoundColumn DataField="D_SPR" HeaderText="Дата операции" DataFormatString="{0:dd.MM.yyyy}" />
<asp:BoundColumn DataField="N_SCHET" HeaderText="Счёт" />
<asp:BoundColumn DataField="DIRECTION" HeaderText="Направление платежа" />
<asp:BoundColumn DataField="KODOP" HeaderText="Код вида операции" />
<asp:BoundColumn DataField="SUMP" HeaderText="Сумма операции" DataFormatString="{0:0.00}" />
<asp:BoundColumn DataField="VALP" HeaderText="Код валюты операции" />
<asp:BoundColumn DataField="N_PS" HeaderText="Номер ПС" />
<asp:BoundColumn DataField="SUMK" HeaderText="Сумма в валюте контракта" DataFormatString="{0:0.00}" />
<asp:BoundColumn DataField="VALK" HeaderText="Код валюты контракта" />
<asp:BoundColumn DataField="PRIM_CLIENT" HeaderText="Примечание" />
</Columns>
</asp:DataGrid>
<div id="pFlt" runat="server"><a name="1"></a>
<h4>Фильтр и сортировка</h4>
Дата представления справки с <asp:TextBox id="DataS" runat="server" Columns="6" MaxLength="6" />
по <asp:TextBox id="DataPo" runat="server" Columns="6" MaxLength="6" /> (ДДММГГ)<br>
<a name="2"></a>Сортировка по дате представления:
<asp:RadioButton id="ASC" runat="server" GroupName="Sort" Text="по возрастанию" />
<asp:RadioButton id="DESC" runat="server" GroupName="Sort" Text="по убыванию" /><br>
<asp:Button id="BtFlt" runat="server" Text="Применить" /><br>
<asp:Label id="ErrFlt" runat="server" CssClass="TextRed" />
</div>
</form>
</body>
</html>
