<%@ Page Language="VB" AutoEventWireup="false" Inherits="samm_web.FormularioASPX" %>
<%@ Register TagPrefix="uc" TagName="informacionEquipos" Src="~/controles/cnt/inc_informacionEquipos.ascx" %>
<%@ Register TagPrefix="uc" TagName="popup" Src="~/controles/popup.ascx" %>
<script runat="server">
    ''' <summary>
    ''' En la primera carga enlaza la afiliación (cnt_contratoDetalleVisita) de la dirección.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If Not IsPostBack Then inf_equipos.s_enlazar(CInt(Request.QueryString("id")))
    End Sub

    ''' <summary>
    ''' Atrás: vuelve al formulario del contrato de la afiliación.
    ''' </summary>
    Protected Sub inf_equipos_atras(ByVal sender As Object, ByVal e As EventArgs)
        Dim l_dtt_detalle As Data.DataTable = capadatos.samm_datos.tablas.f_dtt_ejecutarcomando("SELECT id_contrato FROM cnt_contratoDetalleVisita WHERE id = @p0", CInt(Request.QueryString("id")))
        Response.Redirect("~/forms/cnt/cnt_contrato.aspx?id=" & If(l_dtt_detalle.Rows.Count = 0, 0, CInt(l_dtt_detalle.Rows(0)(0))))
    End Sub
</script>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>Afiliación</title>
    <script type="text/javascript" src="../../scripts/samm.js"></script>
</head>
<body>
    <form id="frm_afiliacion" runat="server">
        <uc:popup ID="pop_popup" runat="server" />
        <uc:informacionEquipos ID="inf_equipos" runat="server" OnAtras="inf_equipos_atras" />
    </form>
</body>
</html>
