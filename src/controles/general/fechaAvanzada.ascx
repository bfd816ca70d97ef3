<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_controles.controles_general_fechaAvanzada" %>
<asp:TextBox ID="txt_fecha" runat="server" MaxLength="10" Columns="10" placeholder="dd/mm/aaaa" CssClass="fecha" /><asp:RequiredFieldValidator ID="rfv_fecha" runat="server" ControlToValidate="txt_fecha" Enabled="false" Display="Dynamic" Text="*" ForeColor="Red" />
