<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="SVOPro.aspx.vb" Inherits="ClientBank.SVOPro" %>
<%@ Register TagPrefix="cb" TagName="Nav" Src="Nav.ascx" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Проекты справок о валютных операциях</title>
<script type="text/javascript">
function Delete_Click() {
  document.Frm.Priz_Delete.value = confirm("Удалить проект справки?") ? "1" : "0";
}
</script>
</head>
<body>
<cb:Nav runat="server" />
<form id="Frm" method="post" runat="server">
<input type="hidden" name="Priz_Delete" value="0">
<h3>Проекты справок о валютных операциях</h3>
<table>
<tr><td><asp:Label id="lbListSPD" runat="server" /></td>
<td><asp:DropDownList id="DDListSPD" runat="server" AutoPostBack="True" />
<asp:HyperLink id="HLDetailSPD" runat="server" NavigateUrl="SVOProDetail.aspx" Target="_blank" Text="Просмотр и печать проекта справки" /></td></tr>
</table>
<asp:Label id="Txt" runat="server" />
<p><asp:Button id="BtAddPro" runat="server" Text="Новый проект справки" />
<asp:Button id="BtAddSpr" runat="server" Text="Добавить операцию" />
<asp:Button id="BtEndVvod" runat="server" Text="Передать в банк" />
<asp:Button id="BtDelete" runat="server" Text="Удалить проект" /></p>
<div id="tblStatusPro" runat="server">
Статус проекта: <asp:Label id="LblStatus" runat="server" /><br>
Отметки операциониста: <asp:Label id="LblZamech" runat="server" /><br>
Операционист: <asp:Label id="LblStatusOper" runat="server" /> <asp:Label id="LblStatusOperDol" runat="server" /><br>
Дата рассмотрения: <asp:Label id="LblStatusDate" runat="server" /><br>
Номер справки: <asp:Label id="LblNewNSpr" runat="server" />
</div>
<p><asp:Label id="ErrTxt" runat="server" /></p>
<asp:Label id="txtHit" runat="server" />
<asp:DataGrid id="grdPS" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10" CellPadding="3" BorderWidth="1">
<PagerStyle Mode="NumericPages" />
<HeaderStyle Font-Bold="True" />
<Columns>
<asp:BoundColumn DataField="STATUS" Visible="False" />
<asp:BoundColumn DataField="PRIM_OPER" Visible="False" />
<asp:TemplateColumn><ItemTemplate><asp:HyperLink id="HLDetail" runat="server" Text="Открыть" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="NPP" HeaderText="№ п/п" />
<asp:BoundColumn DataField="N_UVED" HeaderText="№ уведомления (расчётного документа)" />
<asp:BoundColumn DataField="D_SPR" HeaderText="Дата" DataFormatString="{0:dd.MM.yyyy}" />
<asp:BoundColumn DataField="N_SCHET" HeaderText="Номер счёта" />
<asp:BoundColumn DataField="DIRECTION" HeaderText="Направление платежа" />
<asp:BoundColumn DataField="KODOP" HeaderText="Код вида валютной операции" />
<asp:BoundColumn DataField="VALP" HeaderText="Валюта платежа" />
<asp:BoundColumn DataField="SUMP" HeaderText="Сумма платежа" DataFormatString="{0:0.00}" />
<asp:BoundColumn DataField="N_PS" HeaderText="Паспорт сделки" />
<asp:BoundColumn DataField="VALK" HeaderText="Валюта цены контракта" />
<asp:BoundColumn DataField="SUMK" HeaderText="Сумма в валюте цены контракта" DataFormatString="{0:0.00}" />
<asp:BoundColumn DataField="PRIM_CLIENT" HeaderText="Примечание" />
</Columns>
</asp:DataGrid>
<a name="1"></a>
<h4>Фильтр и сортировка</h4>
Дата создания проекта с <asp:TextBox id="DataS" runat="server" Columns="6" MaxLength="6" />
по <asp:TextBox id="DataPo" runat="server" Columns="6" MaxLength="6" /> (ДДММГГ)<br>
Статус проекта:
<asp:DropDownList id="DDStatusPro" runat="server">
<asp:ListItem Value="">Все</asp:ListItem>
<asp:ListItem Value="WF">В работе (первичный)</asp:ListItem>
<asp:ListItem Value="WS">В работе (повторный)</asp:ListItem>
<asp:ListItem Value="F">Первичный</asp:ListItem>
<asp:ListItem Value="S">Повторный</asp:ListItem>
<asp:ListItem Value="N">Отклонён</asp:ListItem>
<asp:ListItem Value="A">Принят</asp:ListItem>
</asp:DropDownList><br>
<a name="2"></a>Сортировка по дате создания:
<asp:RadioButton id="ASC" runat="server" GroupName="Sort" Text="по возрастанию" />
<asp:RadioButton id="DESC" runat="server" GroupName="Sort" Text="по убыванию" /><br>
<asp:Button id="BtFlt" runat="server" Text="Применить" /><br>
<asp:Label id="ErrFlt" runat="server" CssClass="TextRed" />
</form>
</body>
</html>
