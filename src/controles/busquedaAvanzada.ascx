<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_controles.controles_busquedaAvanzada" %>
<asp:DropDownList ID="ddl_valor" runat="server" CssClass="busqueda" /><asp:RequiredFieldValidator ID="rfv_valor" runat="server" ControlToValidate="ddl_valor" InitialValue="-1" Enabled="false" Display="Dynamic" Text="*" ForeColor="Red" />
