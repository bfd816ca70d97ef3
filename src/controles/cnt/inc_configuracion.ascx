<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_inc_configuracion" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="uc" TagName="busquedaAvanzada" Src="~/controles/busquedaAvanzada.ascx" %>
<%@ Register TagPrefix="uc" TagName="bocadillo" Src="~/controles/general/bocadillo.ascx" %>
<%-- Configuración del contrato: los textos de las etiquetas y su estilo (obligatorio u opcional) los pone el código. --%>
<asp:HiddenField ID="hddEstadoFormulario" runat="server" />
<asp:ValidationSummary ID="vls" runat="server" ShowMessageBox="false" ShowSummary="false" />
<table class="formulario">
    <tr>
        <td><asp:Label ID="lbl_id_subtipoDocumento" runat="server" CssClass="lbl" /></td>
        <td><uc:busquedaAvanzada ID="bus_subtipoDocumento" runat="server" a_str_tabla="doc_subtipoDocumento" a_str_campo="subtipoDocumento" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_id_estadoTipoDocumento" runat="server" CssClass="lbl" /></td>
        <td><uc:busquedaAvanzada ID="bus_estadoTipoDocumento" runat="server" a_str_tabla="doc_estadoTipoDocumento" a_str_campo="estadoTipoDocumento" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_id_tipoServicio" runat="server" CssClass="lbl" /></td>
        <td><uc:busquedaAvanzada ID="bus_tipoServicio" runat="server" a_str_tabla="gen_tipoServicio" a_str_campo="tipoServicio" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_id_departamentoSolicitud" runat="server" CssClass="lbl" /></td>
        <td><uc:busquedaAvanzada ID="bus_departamentoSolicitud" runat="server" a_str_tabla="gen_departamentoSolicitud" a_str_campo="departamentoSolicitud" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_id_usuario_coordinador" runat="server" CssClass="lbl" /></td>
        <td><uc:busquedaAvanzada ID="bus_usuario_coordinador" runat="server" a_str_tabla="seg_usuario" a_str_campo="nombre" /></td>
    </tr>
    <tr id="Tr1" runat="server">
        <td><asp:Label ID="lbl_subtipoDocumentoSolicitud" runat="server" CssClass="lbl" /></td>
        <td><uc:busquedaAvanzada ID="bus_subtipoDocumentoSolicitud" runat="server" a_str_tabla="doc_subtipoDocumento" a_str_campo="subtipoDocumento" /></td>
    </tr>
    <tr>
        <td colspan="2">
            <ctl:BotonImagen ID="bti_aceptar" runat="server" ImageUrl="~/imagenes/aceptar.png" AlternateText="Aceptar" ToolTip="Aceptar" />
            <asp:Label ID="lbl_mensaje" runat="server" CssClass="lbl_mensaje" />
        </td>
    </tr>
</table>
<asp:ValidationSummary ID="vlsFormulario" runat="server" />
<asp:Panel ID="pnl_tiemposRespuesta" runat="server" />
<asp:Panel ID="pnl_tiposServicio" runat="server" />
<uc:bocadillo ID="Bocadillo" runat="server" />
