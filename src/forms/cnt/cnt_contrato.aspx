<%@ Page Language="VB" AutoEventWireup="false" Inherits="samm_web.FormularioASPX" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Contrato</title></head>
<body>
    <form id="frm_contrato" runat="server">
        <h1>Contrato <%= CInt(Request.QueryString("id")) %></h1>
    </form>
</body>
</html>
