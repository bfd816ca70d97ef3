<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_pop_tiempoRespuesta" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="uc" TagName="busquedaAvanzada" Src="~/controles/busquedaAvanzada.ascx" %>
<%-- Tiempo de respuesta: prioridad de las OT, estrategia y horas. --%>
<table class="formulario">
    <tr>
        <td><asp:Label ID="lbl_prioridad" runat="server" CssClass="lblobligatorio" Text="Prioridad" /></td>
        <td><uc:busquedaAvanzada ID="bus_prioridad" runat="server" a_str_tabla="doc_prioridadDocumento" a_str_campo="prioridadDocumento" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_estrategia" runat="server" CssClass="lblobligatorio" Text="Estrategia" /></td>
        <td><uc:busquedaAvanzada ID="bus_estrategia" runat="server" a_str_tabla="doc_estrategiaPrioridad" a_str_campo="estrategiaPrioridad" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_tiempo" runat="server" CssClass="lblobligatorio" Text="Tiempo límite (horas)" /></td>
        <td>
            <asp:TextBox ID="txt_tiempo" runat="server" MaxLength="10" />
            <asp:RequiredFieldValidator ID="rfv_tiempo" runat="server" ControlToValidate="txt_tiempo" ErrorMessage="Tiempo límite (horas)" Text="*" ValidationGroup="tiempoRespuesta" />
        </td>
    </tr>
</table>
<ctl:BotonImagen ID="bti_guardar" runat="server" ImageUrl="~/imagenes/guardar.png" AlternateText="Guardar" ToolTip="Guardar" ValidationGroup="tiempoRespuesta" />
<asp:ValidationSummary ID="vlsFormulario" runat="server" ValidationGroup="tiempoRespuesta" />
