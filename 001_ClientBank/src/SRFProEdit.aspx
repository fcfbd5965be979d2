<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="SRFProEdit.aspx.vb" Inherits="ClientBank.SRFProEdit" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Поступление валюты РФ проекта справки</title>
<script type="text/javascript">
function Delete_Click() {
  document.Frm.Priz_Delete.value = confirm("Удалить поступление валюты РФ из проекта справки?") ? "1" : "0";
}
function Ask_Before_Submit() {
  if (document.Frm.Priz_Changes.value == "1")
    document.Frm.Priz_Delete.value = confirm("Изменения не сохранены. Закрыть без сохранения?") ? "1" : "0";
  else
    document.Frm.Priz_Delete.value = "1";
}
function Dont_Ask_Before_Submit() {
  document.Frm.Priz_Delete.value = "1";
}
function Flag_Changes() {
  document.Frm.Priz_Changes.value = "1";
}
</script>
</head>
<body onload="if (typeof(SetFocus) == 'function') SetFocus();">
<form id="Frm" method="post" runat="server">
<input type="hidden" name="Priz_Delete" value="0">
<input type="hidden" id="Priz_Save" runat="server">
<input type="hidden" id="NPP_SAVE" runat="server">
<input type="hidden" id="SPR_ID_PROJECT_SAVE" runat="server">
<input type="hidden" id="Priz_Changes" runat="server" value="0">
<h3><asp:Label id="LblRegim" runat="server" /></h3>
<p>Проект справки: <asp:Label id="LblSprIdPro" runat="server" /></p>
<p><asp:Label id="ErrTxt" runat="server" /></p>
<table>
<tr><td>Номер счёта в валюте РФ</td><td><asp:DropDownList id="DDSchet" runat="server" /></td></tr>
<tr><td>Номер п/п</td><td><asp:TextBox id="NPP" runat="server" Columns="6" /></td></tr>
<tr><td>Дата зачисления (ДДММГГ)</td><td><asp:TextBox id="Data" runat="server" Columns="10" /></td></tr>
<tr><td>Код вида валютной операции</td><td><asp:DropDownList id="DDKodValOper" runat="server" /></td></tr>
<tr><td>Сумма платежа в рублях</td><td><asp:TextBox id="SumD" runat="server" /></td></tr>
<tr><td>Паспорт сделки</td><td><asp:DropDownList id="DDNPS" runat="server" /></td></tr>
<tr><td>Валюта цены контракта</td><td><asp:TextBox id="KodValK" runat="server" Columns="3" MaxLength="3" /> <asp:Label id="LblNameValK" runat="server" /></td></tr>
<tr><td>Сумма в валюте цены контракта</td><td><asp:TextBox id="SumK" runat="server" /></td></tr>
<tr><td>Примечание операциониста</td><td><asp:TextBox id="PrimOper" runat="server" ReadOnly="True" TextMode="MultiLine" Rows="2" Columns="50" /></td></tr>
<tr><td>Примечание клиента</td><td><asp:TextBox id="PrimCl" runat="server" TextMode="MultiLine" Rows="2" Columns="50" MaxLength="300" /></td></tr>
</table>
<p><asp:Button id="BtSave" runat="server" Text="Сохранить" /><asp:Label id="LblSpaces1" runat="server" /><asp:Button id="BtDelete" runat="server" Text="Удалить" /><asp:Label id="LblSpaces2" runat="server" /><asp:Button id="BtClose" runat="server" Text="Закрыть" /></p>
<p><asp:Label id="ErrFlt" runat="server" CssClass="TextRed" /></p>
</form>
</body>
</html>
