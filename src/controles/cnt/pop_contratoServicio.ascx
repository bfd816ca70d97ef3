<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_pop_contratoServicio" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="uc" TagName="busquedaAvanzada" Src="~/controles/busquedaAvanzada.ascx" %>
<%-- Tipo de servicio del contrato con su lista de precios (sin lista el código muestra noListaPrecio). --%>
<table class="formulario">
    <tr>
        <td><asp:Label ID="lbl_servicio" runat="server" CssClass="lbl" Text="Tipo de servicio" /></td>
        <td><uc:busquedaAvanzada ID="bus_servicio" runat="server" a_str_tabla="gen_tipoServicio" a_str_campo="tipoServicio" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_lista" runat="server" CssClass="lblobligatorio" Text="Lista de precios" /></td>
        <td><uc:busquedaAvanzada ID="bus_lista" runat="server" a_str_tabla="cat_listaPrecio" a_str_campo="listaPrecio" /></td>
    </tr>
</table>
<ctl:BotonImagen ID="bti_guardar" runat="server" ImageUrl="~/imagenes/guardar.png" AlternateText="Guardar" ToolTip="Guardar" ValidationGroup="contratoServicio" />
<asp:Label ID="lbl_mensaje" runat="server" CssClass="lbl_mensaje" />
<asp:ValidationSummary ID="vlsFormulario" runat="server" ValidationGroup="contratoServicio" />
