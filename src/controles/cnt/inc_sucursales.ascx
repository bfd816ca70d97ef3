<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_inc_sucursales" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%-- Sucursales del contrato. El código indexa las celdas 2 a 4 (clic selecciona la fila) y pone el
     encabezado de la 8 (presupuesto); los precios de visita y servicio y el presupuesto se guardan con bti_aceptar. --%>
<asp:GridView ID="grd_sucursal" runat="server" AutoGenerateColumns="false" CssClass="grilla" SelectedRowStyle-CssClass="seleccionada">
    <Columns>
        <asp:CommandField ShowSelectButton="true" SelectText="&raquo;" />
        <asp:TemplateField HeaderText="Id">
            <ItemTemplate><asp:Label ID="lbl_id" runat="server" Text='<%# Eval("id") %>' /></ItemTemplate>
        </asp:TemplateField>
        <asp:BoundField DataField="codigo" HeaderText="Código" />
        <asp:BoundField DataField="sucursal" HeaderText="Sucursal" />
        <asp:BoundField DataField="tercero" HeaderText="Tercero" />
        <asp:BoundField DataField="numero" HeaderText="Equipos" />
        <asp:TemplateField HeaderText="Precio visita">
            <ItemTemplate><asp:TextBox ID="txt_visita" runat="server" Text='<%# Eval("visita") %>' /><asp:RequiredFieldValidator ID="rfv_visita" runat="server" ControlToValidate="txt_visita" ErrorMessage="Precio visita" Text="*" ValidationGroup="sucursales" /></ItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField HeaderText="Precio servicio">
            <ItemTemplate><asp:TextBox ID="txt_servicio" runat="server" Text='<%# Eval("servicio") %>' /><asp:RequiredFieldValidator ID="rfv_servicio" runat="server" ControlToValidate="txt_servicio" ErrorMessage="Precio servicio" Text="*" ValidationGroup="sucursales" /></ItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField HeaderText="Presupuesto">
            <ItemTemplate><asp:TextBox ID="txt_presupuesto" runat="server" Text='<%# Eval("presupuesto") %>' /><asp:RequiredFieldValidator ID="rfv_presupuesto" runat="server" ControlToValidate="txt_presupuesto" ErrorMessage="Presupuesto" Text="*" ValidationGroup="sucursales" /></ItemTemplate>
        </asp:TemplateField>
    </Columns>
</asp:GridView>
<ctl:BotonImagen ID="bti_aceptar" runat="server" ImageUrl="~/imagenes/aceptar.png" AlternateText="Aceptar" ToolTip="Aceptar" ValidationGroup="sucursales" />
<asp:ValidationSummary ID="vls" runat="server" ValidationGroup="sucursales" />
<asp:Label ID="lbl_mensaje" runat="server" CssClass="lbl_mensaje" EnableViewState="false" />
