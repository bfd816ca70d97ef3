<%@ Page Language="VB" AutoEventWireup="false" Inherits="samm_web.FormularioASPX" %>
<%@ Register TagPrefix="uc" TagName="popup" Src="~/controles/popup.ascx" %>
<%@ Register TagPrefix="uc" TagName="inc_configuracion" Src="~/controles/cnt/inc_configuracion.ascx" %>
<%@ Register TagPrefix="uc" TagName="inc_equipos" Src="~/controles/cnt/inc_equipos.ascx" %>
<%@ Register TagPrefix="uc" TagName="inc_sucursales" Src="~/controles/cnt/inc_sucursales.ascx" %>
<%@ Register TagPrefix="uc" TagName="inc_visitas" Src="~/controles/cnt/inc_visitas.ascx" %>
<%@ Register TagPrefix="uc" TagName="inc_pagos" Src="~/controles/cnt/inc_pagos.ascx" %>
<%@ Register TagPrefix="uc" TagName="inc_repuestos" Src="~/controles/cnt/inc_repuestos.ascx" %>
<script runat="server">
    ''' <summary>
    ''' Id del contrato de la dirección (?id=).
    ''' </summary>
    Private ReadOnly Property a_int_idContrato As Integer
        Get
            Dim l_int_id As Integer
            Integer.TryParse(Request.QueryString("id"), l_int_id)
            Return l_int_id
        End Get
    End Property

    ''' <summary>
    ''' Aviso de vida de la sesión (?vivo=1): responde sin dibujar el formulario.
    ''' </summary>
    Protected Overrides Sub OnPreInit(ByVal e As EventArgs)
        If Request.QueryString("vivo") IsNot Nothing Then
            Response.Write("ok")
            Response.End()
        End If
        MyBase.OnPreInit(e)
    End Sub

    ''' <summary>
    ''' En la primera carga enlaza las pestañas al contrato y abre en el popup el control que pida la
    ''' dirección (&amp;control=ruta bajo controles/&amp;parametro=texto).
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If IsPostBack Then Return
        Dim l_dtt_contrato As System.Data.DataTable = capadatos.samm_datos.tablas.f_dtt_ejecutarcomando("SELECT numero FROM cnt_contrato WHERE id = @p0", a_int_idContrato)
        If l_dtt_contrato.Rows.Count > 0 Then lbl_numero.Text = CStr(l_dtt_contrato.Rows(0)("numero"))
        inc_configuracion.s_enlazar(a_int_idContrato)
        inc_equipos.s_enlazar(a_int_idContrato)
        inc_sucursales.s_enlazar(a_int_idContrato)
        inc_visitas.s_enlazar(a_int_idContrato)
        inc_pagos.s_enlazar(a_int_idContrato)
        inc_repuestos.s_enlazar(a_int_idContrato)
        If Request.QueryString("control") <> "" Then
            pop_popup.a_str_control = Request.QueryString("control")
            pop_popup.a_str_parametro = Request.QueryString("parametro") & ""
            pop_popup.a_bol_visible = True
        End If
    End Sub
</script>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>Contrato</title>
    <script type="text/javascript" src="../../scripts/samm.js"></script>
    <style type="text/css">
        body { font-family: sans-serif; font-size: 13px; }
        h2 { background: #dde; padding: 3px; margin: 14px 0 4px; font-size: 15px; }
        .grilla td, .grilla th { padding: 2px 6px; }
        .lblobligatorio { font-weight: bold; }
    </style>
</head>
<body>
    <form id="frm_contrato" runat="server">
        <h1>Contrato <%= a_int_idContrato %> <asp:Label ID="lbl_numero" runat="server" /></h1>
        <p><a href="#configuracion">Configuración</a> | <a href="#equipos">Equipos</a> | <a href="#sucursales">Sucursales</a> |
           <a href="#visitas">Visitas</a> | <a href="#pagos">Pagos</a> | <a href="#repuestos">Repuestos</a></p>
        <uc:popup ID="pop_popup" runat="server" />
        <h2 id="configuracion">Configuración</h2>
        <uc:inc_configuracion ID="inc_configuracion" runat="server" />
        <h2 id="equipos">Equipos</h2>
        <uc:inc_equipos ID="inc_equipos" runat="server" />
        <h2 id="sucursales">Sucursales</h2>
        <uc:inc_sucursales ID="inc_sucursales" runat="server" />
        <h2 id="visitas">Visitas</h2>
        <uc:inc_visitas ID="inc_visitas" runat="server" />
        <h2 id="pagos">Pagos</h2>
        <uc:inc_pagos ID="inc_pagos" runat="server" />
        <h2 id="repuestos">Repuestos</h2>
        <uc:inc_repuestos ID="inc_repuestos" runat="server" />
    </form>
    <script type="text/javascript">
        // Mantiene viva la sesión mientras el formulario está abierto.
        setInterval(function () { var l_obj_aviso = new Image(); l_obj_aviso.src = 'cnt_contrato.aspx?vivo=1&t=' + new Date().getTime(); }, 300000);
    </script>
</body>
</html>
