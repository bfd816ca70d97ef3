<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_inc_equipos" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="uc" TagName="busquedaAvanzada" Src="~/controles/busquedaAvanzada.ascx" %>
<%@ Register TagPrefix="uc" TagName="bocadillo" Src="~/controles/general/bocadillo.ascx" %>
<%-- Equipos del contrato. Filtros: equipo, modelo, sucursal y zona (con sus subzonas). Las celdas 2 a 4
     seleccionan la fila; la columna 0 lleva el id del contratoEquipo y el enlace de la estrategia. --%>
<uc:bocadillo ID="Bocadillo" runat="server" />
<table class="filtros">
    <tr>
        <td><asp:Label ID="lbl_equipo" runat="server" Text="Equipo" /></td>
        <td><uc:busquedaAvanzada ID="bus_equipo" runat="server" a_str_tabla="equ_equipo" a_str_campo="equipo" /></td>
        <td><asp:Label ID="lbl_modelo" runat="server" Text="Modelo" /></td>
        <td><uc:busquedaAvanzada ID="bus_modelo" runat="server" a_str_tabla="cat_catalogo.equipo" a_str_campo="catalogo.equipo" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_sucursal" runat="server" Text="Sucursal" /></td>
        <td><uc:busquedaAvanzada ID="bus_sucursal" runat="server" a_str_tabla="ter_sucursal" a_str_campo="sucursal" /></td>
        <td><asp:Label ID="lbl_zona" runat="server" Text="Zona" /></td>
        <td><uc:busquedaAvanzada ID="bus_zona" runat="server" a_str_tabla="gen_zona" a_str_campo="zona" /></td>
    </tr>
</table>
<div class="botones">
    <ctl:BotonImagen ID="bti_busqueda" runat="server" ImageUrl="~/imagenes/buscar.png" AlternateText="Buscar" ToolTip="Buscar" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_aceptar" runat="server" ImageUrl="~/imagenes/guardar.png" AlternateText="Guardar precios" ToolTip="Guardar precios" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_eliminar" runat="server" ImageUrl="~/imagenes/eliminar.png" AlternateText="Quitar del contrato" ToolTip="Quitar del contrato" CausesValidation="false" OnClientClick="return confirm('¿Quitar el equipo seleccionado del contrato?');" />
</div>
<asp:ValidationSummary ID="vls" runat="server" />
<asp:GridView ID="grd_equipo" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" CssClass="grilla" SelectedRowStyle-BackColor="#cde" EmptyDataText="Sin equipos">
    <Columns>
        <asp:TemplateField HeaderText="res_campoGrilla,cnt_contratoequipo_visitasgeneradas">
            <ItemTemplate>
                <asp:Label ID="lbl_id" runat="server" Text='<%# Eval("id") %>' Visible="false" />
                <asp:HyperLink ID="lnk_visitas" runat="server" NavigateUrl="javascript:void(0);" Text='<%# Eval("visitasGeneradas") %>' />
            </ItemTemplate>
        </asp:TemplateField>
        <asp:BoundField DataField="fechaAfiliacion" HeaderText="res_campoGrilla,cnt_fechaCreacion" DataFormatString="{0:dd/MM/yyyy}" />
        <asp:TemplateField HeaderText="res_campoGrilla,equ_equipo_id_equipo">
            <ItemTemplate><span title='<%# Eval("equipo_todo") %>'><%# Eval("equipo") %></span></ItemTemplate>
        </asp:TemplateField>
        <asp:BoundField DataField="serie" HeaderText="res_campoGrilla,equ_equipo_equipo_serial" />
        <asp:BoundField DataField="tercero" HeaderText="res_campoGrilla,ter_tercero_tercero" />
        <asp:BoundField DataField="sucursal" HeaderText="res_campoGrilla,ter_sucursal_sucursal" />
        <asp:TemplateField HeaderText="res_campoGrilla,cnt_contratoequipo_preciovisita">
            <ItemTemplate><asp:TextBox ID="txt_visita" runat="server" Text='<%# Eval("visita") %>' Columns="10" /></ItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField HeaderText="res_campoGrilla,cnt_contratoequipo_precioservicio">
            <ItemTemplate><asp:TextBox ID="txt_servicio" runat="server" Text='<%# Eval("servicio") %>' Columns="10" /></ItemTemplate>
        </asp:TemplateField>
    </Columns>
</asp:GridView>
