<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_pop_detalleVisita" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="ajax" Namespace="AjaxControlToolkit" Assembly="AjaxControlToolkit" %>
<%@ Register TagPrefix="uc" TagName="busquedaAvanzada" Src="~/controles/busquedaAvanzada.ascx" %>
<%@ Register TagPrefix="uc" TagName="fechaAvanzada" Src="~/controles/general/fechaAvanzada.ascx" %>
<%-- Detalle de una visita (o de varias): datos, edición, corrimiento, ajuste del cronograma, repuestos y
     su OT. En grd_catalogo la columna 4 es la de quitar (el código la oculta si la visita tiene OT). --%>
<asp:HiddenField ID="hdi_tipocatalogo" runat="server" />
<div class="botones">
    <asp:HyperLink ID="lnk_nuevaOT" runat="server" />
    <ctl:BotonImagen ID="bti_formatoImpresion" runat="server" ImageUrl="~/imagenes/imprimir.png" AlternateText="Imprimir OT" ToolTip="Imprimir OT" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_agregarOT" runat="server" ImageUrl="~/imagenes/nuevo.png" AlternateText="Generar OT" CausesValidation="false" />
    <asp:CheckBox ID="chb_otrosEquipos" runat="server" Text="Otros equipos" />
    <ctl:BotonImagen ID="bti_eliminar" runat="server" ImageUrl="~/imagenes/eliminar.png" AlternateText="Eliminar visita" ToolTip="Eliminar visita" CausesValidation="false" />
    <asp:Label ID="lbl_mensajecontrato" runat="server" CssClass="mensaje" />
    <asp:Label ID="lbl_mensaje" runat="server" CssClass="mensaje" />
</div>
<asp:GridView ID="grv_reportes" runat="server" AutoGenerateColumns="false" ShowHeader="false" CssClass="grilla">
    <Columns>
        <asp:TemplateField>
            <ItemTemplate>
                <asp:HiddenField ID="hid_idReporte" runat="server" Value='<%# Eval("id_reporteTecnico") %>' />
                <asp:HyperLink ID="lnk_reporte" runat="server" Text='<%# Eval("reporte") %>' />
                <asp:ImageButton ID="btn_imprimirReporte" runat="server" ImageUrl="~/imagenes/imprimir.png" AlternateText="Imprimir reporte" />
            </ItemTemplate>
        </asp:TemplateField>
    </Columns>
</asp:GridView>
<table class="formulario">
    <tr>
        <td><asp:Label ID="lbl_equipo_1" runat="server" Text="Equipo" /></td><td><asp:Label ID="lbl_equipo" runat="server" /></td>
        <td><asp:Label ID="lbl_fecha_1" runat="server" Text="Fecha" /></td><td><asp:Label ID="lbl_fecha" runat="server" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_horometro_1" runat="server" Text="Horómetro" /></td><td><asp:Label ID="lbl_horometro" runat="server" /></td>
        <td><asp:Label ID="lbl_tercero_1" runat="server" Text="Cliente" /></td><td><asp:Label ID="lbl_tercero" runat="server" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_sucursal_1" runat="server" Text="Sucursal" /></td><td><asp:Label ID="lbl_sucursal" runat="server" /></td>
    </tr>
</table>
<asp:Panel ID="pan_editarVisita" runat="server">
    <table id="tbl_editarDatos" runat="server" class="formulario">
        <tr>
            <td><asp:Label ID="lbl_visita" runat="server" /></td>
            <td colspan="2"><asp:TextBox ID="txt_visitafija" runat="server" Columns="50" MaxLength="500" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_tercero_2" runat="server" Text="Tempario" /></td>
            <td><uc:busquedaAvanzada ID="bus_tempario" runat="server" a_str_tabla="cat_catalogo.tempario" a_str_campo="catalogo.tempario" /></td>
            <td id="td_listadoTemparios" runat="server"></td>
        </tr>
        <tr>
            <td colspan="3">
                <asp:CheckBox ID="chb_unicavisita" runat="server" />
                <ctl:BotonImagen ID="bti_editarVisita" runat="server" ImageUrl="~/imagenes/editar.png" AlternateText="Guardar la visita" ToolTip="Guardar la visita" CausesValidation="false" />
                <asp:Label ID="lbl_mensajeEditarVisita" runat="server" CssClass="mensaje" />
            </td>
        </tr>
    </table>
</asp:Panel>
<asp:Panel ID="pnl_corrimiento" runat="server" GroupingText="Correr la visita">
    <table id="tbl_fechaOT" runat="server" class="formulario">
        <tr>
            <td><asp:Label ID="lbl_fechaOT" runat="server" Text="Nueva fecha" /></td>
            <td><uc:fechaAvanzada ID="fec_fechaOT" runat="server" /></td>
        </tr>
        <tr>
            <td colspan="2">
                <asp:CheckBox ID="chb_corrimiento" runat="server" Text="Correr esta visita" Checked="true" />
                <asp:CheckBox ID="chb_corrimientoSiguientesVisitas" runat="server" />
                <ctl:BotonImagen ID="bti_corrimiento" runat="server" ImageUrl="~/imagenes/aceptar.png" AlternateText="Correr" ToolTip="Correr" CausesValidation="false" />
            </td>
        </tr>
    </table>
</asp:Panel>
<asp:Panel ID="pnl_ajustarCronograma" runat="server" GroupingText="Ajustar el cronograma">
    <table id="tbl_infoHorometro" runat="server" class="formulario">
        <tr>
            <td><asp:Label ID="lbl_fecha_lectura" runat="server" Text="Fecha de la lectura" /></td>
            <td><uc:fechaAvanzada ID="fec_fecha_lectura" runat="server" /></td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_horometro_h" runat="server" Text="Horómetro" /></td>
            <td>
                <asp:TextBox ID="txt_horometro" runat="server" Columns="10" />
                <ajax:FilteredTextBoxExtender ID="ftb_horometro" runat="server" TargetControlID="txt_horometro" FilterType="Custom, Numbers" />
                <asp:RequiredFieldValidator ID="rfv_horometro" runat="server" ControlToValidate="txt_horometro" Text="*" ValidationGroup="ajustarCronograma" />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="lbl_promedio" runat="server" Text="Promedio (horas/día)" /></td>
            <td>
                <asp:TextBox ID="txt_promedio" runat="server" Columns="10" />
                <ajax:FilteredTextBoxExtender ID="ftb_promedio" runat="server" TargetControlID="txt_promedio" FilterType="Custom, Numbers" ValidChars="," />
                <asp:RequiredFieldValidator ID="rfv_promedio" runat="server" ControlToValidate="txt_promedio" Text="*" ValidationGroup="ajustarCronograma" />
            </td>
        </tr>
    </table>
    <asp:Label ID="lbl_ajustarManuales" runat="server" />
    <asp:RadioButtonList ID="rbl_ajustarManuales" runat="server" RepeatDirection="Horizontal">
        <asp:ListItem Value="0" Selected="True" />
        <asp:ListItem Value="1" />
    </asp:RadioButtonList>
    <ctl:BotonImagen ID="bti_ajustarCronograma" runat="server" ImageUrl="~/imagenes/actualizar.png" AlternateText="Ajustar" ToolTip="Ajustar el cronograma" ValidationGroup="ajustarCronograma" />
</asp:Panel>
<asp:Panel ID="pnl_adiciones" runat="server" GroupingText="Repuestos de la visita">
    <table class="formulario">
        <tr>
            <td><asp:Label ID="lbl_tercero_3" runat="server" Text="Tipo" /></td>
            <td><uc:busquedaAvanzada ID="bus_tipoCatalogo" runat="server" a_str_tabla="cat_tipoCatalogo" /></td>
            <td><asp:Label ID="lbl_tercero_4" runat="server" Text="Repuesto" /></td>
            <td><uc:busquedaAvanzada ID="bus_catalogo" runat="server" a_str_tabla="cat_catalogo" /></td>
        </tr>
    </table>
    <asp:GridView ID="grd_catalogo" runat="server" AutoGenerateColumns="false" CssClass="grilla">
        <Columns>
            <asp:TemplateField HeaderText="Id">
                <ItemTemplate><asp:Label ID="lbl_id" runat="server" Text='<%# Eval("id") %>' /></ItemTemplate>
            </asp:TemplateField>
            <asp:BoundField DataField="catalogo" HeaderText="Repuesto" />
            <asp:TemplateField HeaderText="Cantidad">
                <ItemTemplate><asp:TextBox ID="txt_cantidad" runat="server" Columns="6" Text='<%# Eval("cantidad") %>' /></ItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField HeaderText="Precio">
                <ItemTemplate>
                    <asp:TextBox ID="txt_precio" runat="server" Columns="10" Text='<%# Eval("precio") %>' />
                    <ajax:FilteredTextBoxExtender ID="ftb_precio" runat="server" TargetControlID="txt_precio" FilterType="Custom, Numbers" />
                </ItemTemplate>
            </asp:TemplateField>
            <asp:CommandField ShowDeleteButton="true" DeleteText="Quitar" CausesValidation="false" />
        </Columns>
    </asp:GridView>
    <ctl:BotonImagen ID="bti_aceptar" runat="server" ImageUrl="~/imagenes/guardar.png" AlternateText="Guardar repuestos" ToolTip="Guardar repuestos" CausesValidation="false" />
</asp:Panel>
<asp:LinkButton ID="lnk_crearOT" runat="server" CausesValidation="false" style="display:none" />
