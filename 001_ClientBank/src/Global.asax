<%@ Application Inherits="ClientBank.Global" %>
