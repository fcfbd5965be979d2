<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="VBK.aspx.vb" Inherits="ClientBank.VBK" %>
<%@ Register TagPrefix="cb" TagName="Nav" Src="Nav.ascx" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>Ведомость банковского контроля</title>
</head>
<body>
<cb:Nav runat="server" />
<h3>Ведомость банковского контроля</h3>
<p><asp:Label id="ErrTxt" runat="server" /></p>
</body>
</html>
