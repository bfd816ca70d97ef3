<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_inc_pagos" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="uc" TagName="grilla" Src="~/controles/grilla.ascx" %>
<%-- Pagos del contrato por fecha: columnas id, pago, valor, fecha. --%>
<div class="botones">
    <ctl:BotonImagen ID="bti_nuevo" runat="server" ImageUrl="~/imagenes/nuevo.png" AlternateText="Nuevo" ToolTip="Nuevo" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_editar" runat="server" ImageUrl="~/imagenes/editar.png" AlternateText="Editar" ToolTip="Editar" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_eliminar" runat="server" ImageUrl="~/imagenes/eliminar.png" AlternateText="Eliminar" ToolTip="Eliminar" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_actualizar" runat="server" ImageUrl="~/imagenes/actualizar.png" AlternateText="Actualizar" ToolTip="Actualizar" CausesValidation="false" />
</div>
<uc:grilla ID="gri_pagos" runat="server" />
<asp:Label ID="lbl_mensaje" runat="server" CssClass="lbl_mensaje" EnableViewState="false" />
