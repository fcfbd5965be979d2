<%@ Control Language="vb" %>
<%-- Site navigation (markup only): the list pages and sign-out. A page registers it
     (Register directive: TagPrefix cb, TagName Nav, Src Nav.ascx) and shows it as cb:Nav with runat server. --%>
<p class="TextN">
<a href="Welcome.aspx">Начало</a> |
<a href="PS.aspx">Паспорта сделок</a> |
<a href="Plat.aspx">Платежи</a> |
<a href="SPD.aspx">Справки о подтверждающих документах</a> |
<a href="SVO.aspx">Справки о валютных операциях</a> |
<a href="SRF.aspx">Справки о поступлении валюты РФ</a> |
<a href="SPDPro.aspx">Проекты СПД</a> |
<a href="SVOPro.aspx">Проекты СВО</a> |
<a href="SRFPro.aspx">Проекты СРФ</a> |
<a href="VBK.aspx">Ведомость банковского контроля</a> |
<a href="EndSession.aspx">Выход</a>
</p>
