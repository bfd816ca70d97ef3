<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_pop_contratoRepuesto" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="uc" TagName="busquedaAvanzada" Src="~/controles/busquedaAvanzada.ascx" %>
<%-- Repuesto del contrato: el saldo (incluida - consumida) lo calcula calcularSaldo en la página y el código al guardar. --%>
<table class="formulario">
    <tr>
        <td><asp:Label ID="lbl_repuesto" runat="server" CssClass="lblobligatorio" Text="Repuesto" /></td>
        <td><uc:busquedaAvanzada ID="bus_repuesto" runat="server" a_str_tabla="cat_catalogo" a_str_campo="catalogo" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_cantidad" runat="server" CssClass="lblobligatorio" Text="Cantidad incluida" /></td>
        <td>
            <asp:TextBox ID="txt_cantidad" runat="server" MaxLength="15" />
            <asp:RequiredFieldValidator ID="rfv_cantidad" runat="server" ControlToValidate="txt_cantidad" ErrorMessage="Cantidad incluida" Text="*" ValidationGroup="contratoRepuesto" />
        </td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_consumida" runat="server" CssClass="lblobligatorio" Text="Cantidad consumida" /></td>
        <td>
            <asp:TextBox ID="txt_consumida" runat="server" MaxLength="15" />
            <asp:RequiredFieldValidator ID="rfv_consumida" runat="server" ControlToValidate="txt_consumida" ErrorMessage="Cantidad consumida" Text="*" ValidationGroup="contratoRepuesto" />
        </td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_saldo" runat="server" CssClass="lbl" Text="Saldo" /></td>
        <td><asp:TextBox ID="txt_saldo" runat="server" ReadOnly="true" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_precioVenta" runat="server" CssClass="lblobligatorio" Text="Precio de venta" /></td>
        <td>
            <asp:TextBox ID="txt_precioVenta" runat="server" MaxLength="20" />
            <asp:RequiredFieldValidator ID="rfv_precioVenta" runat="server" ControlToValidate="txt_precioVenta" ErrorMessage="Precio de venta" Text="*" ValidationGroup="contratoRepuesto" />
        </td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_notas" runat="server" CssClass="lbl" Text="Notas" /></td>
        <td>
            <asp:TextBox ID="txt_notas" runat="server" MaxLength="1000" Columns="40" />
            <asp:RequiredFieldValidator ID="rfv_notas" runat="server" ControlToValidate="txt_notas" ErrorMessage="Notas" Text="*" ValidationGroup="contratoRepuesto" Enabled="false" />
        </td>
    </tr>
</table>
<ctl:BotonImagen ID="bti_guardar" runat="server" ImageUrl="~/imagenes/guardar.png" AlternateText="Guardar" ToolTip="Guardar" ValidationGroup="contratoRepuesto" />
<asp:ValidationSummary ID="vlsFormulario" runat="server" ValidationGroup="contratoRepuesto" />
<asp:Label ID="lbl_mensaje" runat="server" CssClass="lbl_mensaje" />
