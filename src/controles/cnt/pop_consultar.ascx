<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_pop_consultar" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="uc" TagName="busquedaAvanzada" Src="~/controles/busquedaAvanzada.ascx" %>
<%-- Contratos que tienen el equipo elegido, con el enlace a cada uno. --%>
<table class="filtros">
    <tr>
        <td><asp:Label ID="Label2" runat="server" Text="Equipo" /></td>
        <td><uc:busquedaAvanzada ID="bus_equipo" runat="server" a_str_tabla="equ_equipo" a_str_campo="equipo" /></td>
        <td><ctl:BotonImagen ID="bti_guardar" runat="server" ImageUrl="~/imagenes/buscar.png" AlternateText="Consultar" ToolTip="Consultar" CausesValidation="false" /></td>
    </tr>
</table>
<asp:ValidationSummary ID="vlsFormulario" runat="server" />
<asp:Label ID="lbl_mensaje" runat="server" />
<asp:GridView ID="grv_contratos" runat="server" AutoGenerateColumns="false" CssClass="grilla">
    <Columns>
        <asp:BoundField DataField="cnt_contrato_numero" HeaderText="Número" />
        <asp:BoundField DataField="cnt_contrato_contrato" HeaderText="Contrato" />
        <asp:BoundField DataField="cnt_contrato_fechaInicio_ff" HeaderText="Inicio" DataFormatString="{0:dd/MM/yyyy}" />
        <asp:BoundField DataField="cnt_contrato_fechaFin_ff" HeaderText="Fin" DataFormatString="{0:dd/MM/yyyy}" />
        <asp:BoundField DataField="ter_tercero_tercero" HeaderText="Cliente" />
        <asp:BoundField DataField="gen_tipoServicio_tipoServicio" HeaderText="Tipo de servicio" />
        <asp:BoundField DataField="cnt_tipoContrato_tipoContrato" HeaderText="Tipo de contrato" />
        <asp:HyperLinkField DataNavigateUrlFields="lnk" Text="Ver contrato" Target="_blank" />
    </Columns>
</asp:GridView>
