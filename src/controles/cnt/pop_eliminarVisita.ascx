<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_pop_eliminarVisita" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%-- Confirma la eliminación de la visita recibida como parámetro. --%>
<p><asp:Label ID="lbl_confirmar" runat="server" /></p>
<div class="botones">
    <ctl:BotonImagen ID="bti_eliminar" runat="server" ImageUrl="~/imagenes/eliminar.png" AlternateText="Eliminar" ToolTip="Eliminar" CausesValidation="false" />
</div>
