<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_inc_visitas" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="uc" TagName="busquedaAvanzada" Src="~/controles/busquedaAvanzada.ascx" %>
<%@ Register TagPrefix="uc" TagName="fechaAvanzada" Src="~/controles/general/fechaAvanzada.ascx" %>
<%-- Visitas del contrato. El código pone los títulos de las columnas 3 a 10 y los ítems de rbl_modo
     (todas, manuales, generadas); la fila entera selecciona la visita (lbl_id). --%>
<table class="filtros">
    <tr>
        <td><asp:Label ID="lbl_fecha_ff" runat="server" Text="Fecha" /></td>
        <td>
            <asp:Label ID="lbl_fecha_ff_busDesde" runat="server" Text="desde" />
            <uc:fechaAvanzada ID="fec_fecha_ff" runat="server" />
            <asp:Label ID="lbl_fecha_ff_busA" runat="server" Text="hasta" />
            <uc:fechaAvanzada ID="fec_fecha_ff_bus" runat="server" />
        </td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_equipo" runat="server" Text="Equipo" /></td>
        <td>
            <uc:busquedaAvanzada ID="bus_equipo" runat="server" a_str_tabla="equ_equipo" a_str_campo="equipo" />
            <asp:CheckBox ID="chk_desafiliados" runat="server" AutoPostBack="true" />
        </td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_zona" runat="server" Text="Zona" /></td>
        <td><uc:busquedaAvanzada ID="bus_zona" runat="server" a_str_tabla="gen_zona" a_str_campo="zona" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_tempario" runat="server" Text="Tempario" /></td>
        <td><uc:busquedaAvanzada ID="bus_tempario" runat="server" a_str_tabla="cat_catalogo.tempario" a_str_campo="catalogo.tempario" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_modo" runat="server" /></td>
        <td><asp:RadioButtonList ID="rbl_modo" runat="server" RepeatDirection="Horizontal" /></td>
    </tr>
</table>
<div class="botones">
    <ctl:BotonImagen ID="bti_aceptar" runat="server" ImageUrl="~/imagenes/buscar.png" AlternateText="Buscar" ToolTip="Buscar" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_nuevo" runat="server" ImageUrl="~/imagenes/nuevo.png" AlternateText="Nueva visita" ToolTip="Nueva visita" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_editar" runat="server" ImageUrl="~/imagenes/editar.png" AlternateText="Detalle de la visita" ToolTip="Detalle de la visita" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_eliminar" runat="server" ImageUrl="~/imagenes/eliminar.png" AlternateText="Eliminar visita" ToolTip="Eliminar visita" CausesValidation="false" />
</div>
<asp:Label ID="lbl_vista" runat="server" CssClass="lbl_mensaje" />
<asp:GridView ID="grd_visitas" runat="server" AutoGenerateColumns="false" CssClass="grilla" SelectedRowStyle-BackColor="#cde" EmptyDataText="Sin visitas">
    <Columns>
        <asp:TemplateField HeaderText="N.º">
            <ItemTemplate><asp:Label ID="lbl_id" runat="server" Text='<%# Eval("id") %>' /></ItemTemplate>
        </asp:TemplateField>
        <asp:BoundField DataField="id_equipo" Visible="false" />
        <asp:BoundField DataField="id_tempario" Visible="false" />
        <asp:BoundField DataField="fecha_ff" DataFormatString="{0:dd/MM/yyyy}" />
        <asp:BoundField DataField="horometro" />
        <asp:BoundField DataField="equ_equipo_equipo" />
        <asp:BoundField DataField="tempario" />
        <asp:TemplateField>
            <ItemTemplate><%# If(TypeOf Eval("fechaCreacion") Is String, CDate(Eval("fechaCreacion")).ToString("dd/MM/yyyy"), "") %></ItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField>
            <ItemTemplate><%# If(Convert.ToString(Eval("ProveedorConfigContrato")) <> "", Eval("ProveedorConfigContrato"), Eval("ProveedorContrato")) %></ItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField>
            <ItemTemplate><asp:HyperLink ID="lnk_doc" runat="server" Text='<%# Eval("doc_documento_prefijo") & " " & Eval("doc_documento_documento_numero") %>' /></ItemTemplate>
        </asp:TemplateField>
        <asp:BoundField DataField="horometroOT" />
    </Columns>
</asp:GridView>
