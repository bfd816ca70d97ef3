<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_pop_crearVisita" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="ajax" Namespace="AjaxControlToolkit" Assembly="AjaxControlToolkit" %>
<%@ Register TagPrefix="uc" TagName="busquedaAvanzada" Src="~/controles/busquedaAvanzada.ascx" %>
<%@ Register TagPrefix="uc" TagName="fechaAvanzada" Src="~/controles/general/fechaAvanzada.ascx" %>
<%-- Nueva visita manual. Un equipo con horómetro se programa por horómetro (ítem "0") o por fecha
     (ítem "1"); el código muestra tblhorometro o tblFecha según el equipo y la opción. --%>
<table class="formulario">
    <tr>
        <td><asp:Label ID="Label1" runat="server" Text="Equipo" /></td>
        <td><uc:busquedaAvanzada ID="bus_equipo" runat="server" a_str_tabla="equ_equipo" a_str_campo="equipo" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="Label2" runat="server" Text="Tempario" /></td>
        <td>
            <uc:busquedaAvanzada ID="bus_tempario" runat="server" a_str_tabla="cat_catalogo.tempario" a_str_campo="catalogo.tempario" />
            <asp:CheckBox ID="chb_mostrarTodo" runat="server" AutoPostBack="true" />
            <asp:Label ID="Label4" runat="server" AssociatedControlID="chb_mostrarTodo" />
        </td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_ajustarManuales" runat="server" /></td>
        <td>
            <asp:RadioButtonList ID="rbl_ajustarManuales" runat="server" RepeatDirection="Horizontal">
                <asp:ListItem Value="0" />
                <asp:ListItem Value="1" />
            </asp:RadioButtonList>
            <asp:RequiredFieldValidator ID="rfv_ajustarManuales" runat="server" ControlToValidate="rbl_ajustarManuales" ErrorMessage="Elija cómo programar la visita" Text="*" />
        </td>
    </tr>
</table>
<table id="tblhorometro" runat="server" class="formulario">
    <tr>
        <td><asp:Label ID="lbl_horometro_h" runat="server" Text="Horómetro" /></td>
        <td>
            <asp:TextBox ID="txt_horometro" runat="server" Columns="10" />
            <ajax:FilteredTextBoxExtender ID="ftb_horometro" runat="server" TargetControlID="txt_horometro" FilterType="Numbers, Custom" ValidChars="," />
        </td>
    </tr>
</table>
<table id="tblFecha" runat="server" class="formulario">
    <tr>
        <td><asp:Label ID="Label3" runat="server" Text="Fecha" /></td>
        <td><uc:fechaAvanzada ID="fec_fecha" runat="server" /></td>
    </tr>
</table>
<div class="botones">
    <ctl:BotonImagen ID="bti_guardar" runat="server" ImageUrl="~/imagenes/guardar.png" AlternateText="Guardar" ToolTip="Guardar" />
</div>
<asp:ValidationSummary ID="vlsFormulario" runat="server" />
<asp:Label ID="lbl_mensaje" runat="server" CssClass="lbl_mensaje" />
<script type="text/javascript">
    // Tras una vuelta al servidor, muestra otra vez la tabla de la opción marcada.
    (function () { var r = document.getElementById('<%= rbl_ajustarManuales.ClientID %>'); if (r && r.onclick) r.onclick(); })();
</script>
