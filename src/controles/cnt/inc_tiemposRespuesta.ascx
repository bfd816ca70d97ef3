<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_inc_tiemposRespuesta" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="uc" TagName="grilla" Src="~/controles/grilla.ascx" %>
<script runat="server">
    ''' <summary>
    ''' ID fijo desde que se construye: inc_configuracion carga este control sin ID y lo vuelve a crear en
    ''' cada carga, y un ID automático cambiaría entre la primera carga y los postbacks (sus botones no responderían).
    ''' </summary>
    Private ReadOnly m_bol_idFijo As Boolean = f_bol_fijarId()

    Private Function f_bol_fijarId() As Boolean
        ID = "tiemposRespuesta"
        Return True
    End Function
</script>
<%-- Tiempos de respuesta del contrato: columnas id, prioridad, tiempo límite, estrategia. --%>
<div class="botones">
    <ctl:BotonImagen ID="bti_nuevo" runat="server" ImageUrl="~/imagenes/nuevo.png" AlternateText="Nuevo" ToolTip="Nuevo" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_editar" runat="server" ImageUrl="~/imagenes/editar.png" AlternateText="Editar" ToolTip="Editar" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_eliminar" runat="server" ImageUrl="~/imagenes/eliminar.png" AlternateText="Eliminar" ToolTip="Eliminar" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_actualizar" runat="server" ImageUrl="~/imagenes/actualizar.png" AlternateText="Actualizar" ToolTip="Actualizar" CausesValidation="false" />
</div>
<uc:grilla ID="gri_repuestos" runat="server" />
