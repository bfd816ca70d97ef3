<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_pop_temparios" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="uc" TagName="fechaAvanzada" Src="~/controles/general/fechaAvanzada.ascx" %>
<%-- Temparios del equipo: los marcados vuelven a la afiliación. La fecha visible dice el tipo de fila que
     lee el código: fec_ultimo (por días y cíclico), fec_ultimoHora con su horómetro (por horas, sin OT
     con reporte: con fecha crea la OT) o fec_ultimoHora_blo (por horas con su última OT). --%>
<asp:Label ID="lbl_total" runat="server" />
<asp:GridView ID="grd_tempario" runat="server" AutoGenerateColumns="false" CssClass="grilla">
    <Columns>
        <asp:TemplateField HeaderText="Proyectar">
            <ItemTemplate>
                <asp:CheckBox ID="chb_proyectar" runat="server" Checked='<%# Eval("proyectar") %>' />
                <asp:Label ID="lbl_id" runat="server" Text='<%# Eval("id") %>' />
                <asp:Label ID="lbl_esHora" runat="server" Text='<%# Eval("esHora") %>' Visible="false" />
            </ItemTemplate>
        </asp:TemplateField>
        <asp:BoundField DataField="tempario" HeaderText="res_metadata,cat_catalogo_tempario_catalogo_tempario" />
        <asp:BoundField DataField="periodoDias" HeaderText="Periodo (días)" />
        <asp:BoundField DataField="periodoHoras" HeaderText="Periodo (horas)" />
        <asp:TemplateField HeaderText="Último mantenimiento">
            <ItemTemplate>
                <uc:fechaAvanzada ID="fec_ultimo" runat="server" FechaSeleccionada='<%# Eval("fechaman") %>' Visible='<%# CStr(Eval("esHora")) = "false" AndAlso CStr(Eval("ultimo")) = "true" %>' />
                <uc:fechaAvanzada ID="fec_ultimoHora" runat="server" Visible='<%# CStr(Eval("esHora")) = "true" AndAlso CStr(Eval("ot")).StartsWith("|") %>' />
                <asp:TextBox ID="txt_horometro" runat="server" Columns="8" ToolTip="Horómetro" placeholder="horómetro" Visible='<%# CStr(Eval("esHora")) = "true" AndAlso CStr(Eval("ot")).StartsWith("|") %>' />
                <uc:fechaAvanzada ID="fec_ultimoHora_blo" runat="server" FechaSeleccionada='<%# If(CDate(Eval("fechaman")) > #1/1/1900# OrElse CStr(Eval("ot")).EndsWith("|"), Eval("fechaman"), CStr(Eval("ot")).Split("|"c)(3)) %>' Visible='<%# CStr(Eval("esHora")) = "true" AndAlso Not CStr(Eval("ot")).StartsWith("|") %>' />
            </ItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField HeaderText="Última OT">
            <ItemTemplate><asp:Label ID="lbl_ot" runat="server" Text='<%# If(CStr(Eval("ot")).StartsWith("|"), "", CStr(Eval("ot")).Split("|"c)(1) & " (" & CStr(Eval("ot")).Split("|"c)(2) & " h)") %>' /></ItemTemplate>
        </asp:TemplateField>
    </Columns>
</asp:GridView>
<ctl:BotonImagen ID="bti_aceptar" runat="server" ImageUrl="~/imagenes/aceptar.png" AlternateText="Aceptar" ToolTip="Aceptar" />
<asp:Label ID="lbl_mensaje" runat="server" CssClass="mensaje" />
