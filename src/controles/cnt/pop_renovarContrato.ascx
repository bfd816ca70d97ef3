<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_pop_renovarContrato" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="uc" TagName="fechaAvanzada" Src="~/controles/general/fechaAvanzada.ascx" %>
<%-- Renovación del contrato: nueva fecha de fin y cómo se ajustan las visitas (valor "0" por horómetro,
     "1" por fecha); los textos vienen de los recursos. --%>
<table class="formulario">
    <tr>
        <td><asp:Label ID="lbl_fecha" runat="server" CssClass="lblobligatorio" /></td>
        <td><uc:fechaAvanzada ID="fec_fecha" runat="server" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_ajustarManuales" runat="server" /></td>
        <td>
            <asp:RadioButtonList ID="rbl_ajustarManuales" runat="server" RepeatDirection="Horizontal">
                <asp:ListItem Value="0" Selected="True" />
                <asp:ListItem Value="1" />
            </asp:RadioButtonList>
        </td>
    </tr>
</table>
<ctl:BotonImagen ID="bti_aceptar" runat="server" ImageUrl="~/imagenes/aceptar.png" AlternateText="Aceptar" ToolTip="Aceptar" />
<asp:Label ID="lbl_mensaje" runat="server" CssClass="mensaje" />
