<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="SPD.aspx.vb" Inherits="ClientBank.SPD" %>
<%@ Register TagPrefix="cb" TagName="Nav" Src="Nav.ascx" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Справки о подтверждающих документах</title>
</head>
<body>
<cb:Nav runat="server" />
<form id="Frm" method="post" runat="server">
<h3>Справки о подтверждающих документах</h3>
<table id="TblListSPD" runat="server">
<tr><td><asp:Label id="lbListPS" runat="server" /></td>
<td><asp:DropDownList id="DDListPS" runat="server" AutoPostBack="True" />
<asp:DropDownList id="DDListPSHide" runat="server" Visible="False" />
<asp:HyperLink id="HLDetailPS" runat="server" Text="Паспорт сделки" /></td></tr>
<tr><td><asp:Label id="lbListSPD" runat="server" /></td>
<td><asp:DropDownList id="DDListSPD" runat="server" AutoPostBack="True" />
<asp:HyperLink id="HLDetailSPD" runat="server" Text="Просмотр и печать справки" /></td></tr>
</table>
<div id="pTxt" runat="server"><asp:Label id="Txt" runat="server" />
<asp:HyperLink id="HLHelp" runat="server" NavigateUrl="#1" Text="?" /></div>
<p><asp:Label id="ErrTxt" runat="server" /></p>
<asp:DataGrid id="grdPS" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10" CellPadding="3" BorderWidth="1">
<PagerStyle Mode="NumericPages" />
<HeaderStyle Font-Bold="True" />
<Columns>
<asp:BoundColumn DataField="NPP" HeaderText="№ п/п" />
<asp:BoundColumn DataField="N_GTD" HeaderText="Номер документа" />
<asp:BoundColumn DataField="D_DOC" HeaderText="Дата документа" DataFormatString="{0:dd.MM.yyyy}" />
<asp:BoundColumn DataField="KODD" HeaderText="Код вида документа" />
<asp:BoundColumn DataField="SUMP" HeaderText="Сумма по документу" DataFormatString="{0:0.00}" />
<asp:BoundColumn DataField="VALP" HeaderText="Код валюты документа" />
<asp:BoundColumn DataField="SUMK" HeaderText="Сумма в валюте контракта" DataFormatString="{0:0.00}" />
<asp:BoundColumn DataField="VALK" HeaderText="Код валюты контракта" />
<asp:BoundColumn DataField="TYPE" HeaderText="Признак поставки" />
<asp:BoundColumn DataField="KOR" HeaderText="Корректировка" />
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
