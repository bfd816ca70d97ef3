<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_pop_contratoPagos" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="ajax" Namespace="AjaxControlToolkit" Assembly="AjaxControlToolkit" %>
<%@ Register TagPrefix="uc" TagName="fechaAvanzada" Src="~/controles/general/fechaAvanzada.ascx" %>
<%-- Pago del contrato: los textos de las etiquetas vienen de res_metadata; el valor se muestra en formato de moneda. --%>
<table class="formulario">
    <tr>
        <td><asp:Label ID="lbl_pagosContrato" runat="server" CssClass="lblobligatorio" /></td>
        <td>
            <asp:TextBox ID="txt_pagosContrato" runat="server" MaxLength="200" />
            <asp:RequiredFieldValidator ID="rfv_pagosContrato" runat="server" ControlToValidate="txt_pagosContrato" ErrorMessage="Pago" Text="*" ValidationGroup="contratoPagos" />
        </td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_fecha_ff" runat="server" CssClass="lblobligatorio" /></td>
        <td><uc:fechaAvanzada ID="fec_fecha_ff" runat="server" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_valor" runat="server" CssClass="lblobligatorio" /></td>
        <td>
            <asp:TextBox ID="txt_valor" runat="server" MaxLength="30" />
            <ajax:FilteredTextBoxExtender ID="ftb_valor" runat="server" TargetControlID="txt_valor" FilterType="Custom, Numbers" />
            <asp:RequiredFieldValidator ID="rfv_valor" runat="server" ControlToValidate="txt_valor" ErrorMessage="Valor" Text="*" ValidationGroup="contratoPagos" />
        </td>
    </tr>
</table>
<ctl:BotonImagen ID="bti_aceptar" runat="server" ImageUrl="~/imagenes/aceptar.png" AlternateText="Aceptar" ToolTip="Aceptar" ValidationGroup="contratoPagos" />
<asp:ValidationSummary ID="vlsFormulario" runat="server" ValidationGroup="contratoPagos" />
