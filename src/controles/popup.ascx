<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_web.Componentes.popup" %>
<asp:Panel ID="pnl_popup" runat="server" CssClass="popup" style="border:2px solid #456;background:#fff;padding:6px;margin:6px 0">
    <div class="popup_titulo" style="background:#456;color:#fff;padding:3px">
        <asp:Label ID="lbl_titulo" runat="server" />
        <asp:LinkButton ID="lnk_cerrar" runat="server" Text="[x]" ToolTip="Cerrar" CausesValidation="false" style="float:right;color:#fff" />
    </div>
    <asp:PlaceHolder ID="plh_componente" runat="server" />
</asp:Panel>
