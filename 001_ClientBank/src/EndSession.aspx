<%@ Page Language="vb" AutoEventWireup="false" Inherits="ClientBank.EndSession" %>
