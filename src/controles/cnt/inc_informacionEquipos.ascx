<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_inc_informacionEquipos" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%@ Register TagPrefix="ajax" Namespace="AjaxControlToolkit" Assembly="AjaxControlToolkit" %>
<%@ Register TagPrefix="uc" TagName="fechaAvanzada" Src="~/controles/general/fechaAvanzada.ascx" %>
<%-- Equipos de una afiliación: por equipo con horómetro la lectura, su fecha y el promedio de horas por
     día (clic en un promedio mostrado lo copia); los temparios se eligen en el popup. Horómetro, fecha
     y promedio solo se muestran si el equipo maneja horómetro: el código lee su visibilidad. --%>
<div class="botones">
    <ctl:BotonImagen ID="bti_atras" runat="server" ImageUrl="~/imagenes/atras.png" AlternateText="Atrás" ToolTip="Atrás" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_actualizar" runat="server" ImageUrl="~/imagenes/actualizar.png" AlternateText="Actualizar" ToolTip="Actualizar" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_guardargrilla" runat="server" ImageUrl="~/imagenes/guardar.png" AlternateText="Guardar lecturas" ToolTip="Guardar lecturas" ValidationGroup="infoEquipos" />
    <ctl:BotonImagen ID="bti_eliminar" runat="server" ImageUrl="~/imagenes/eliminar.png" AlternateText="Quitar equipo" ToolTip="Quitar el equipo seleccionado de la afiliación" CausesValidation="false" />
    <ctl:BotonImagen ID="bti_generar" runat="server" ImageUrl="~/imagenes/generar.png" AlternateText="Generar visitas" ToolTip="Generar las visitas y terminar la afiliación" ValidationGroup="infoEquipos" />
</div>
<asp:Label ID="lbl_mensaje" runat="server" CssClass="mensaje" />
<asp:Label ID="lbl_finalizar" runat="server" />
<asp:ValidationSummary ID="vds_infoEquipos" runat="server" ValidationGroup="infoEquipos" />
<asp:GridView ID="grd_equipos" runat="server" AutoGenerateColumns="false" CssClass="grilla" SelectedRowStyle-CssClass="seleccionada">
    <Columns>
        <asp:CommandField ShowSelectButton="true" SelectText="&raquo;" CausesValidation="false" />
        <asp:TemplateField HeaderText="Id">
            <ItemTemplate><asp:Label ID="lbl_id_equipo" runat="server" Text='<%# Eval("id_equipo") %>' /></ItemTemplate>
        </asp:TemplateField>
        <asp:BoundField DataField="equipo" HeaderText="Equipo" />
        <asp:TemplateField HeaderText="Horómetro">
            <ItemTemplate>
                <asp:TextBox ID="txt_horometro" runat="server" Columns="8" Text='<%# Eval("horometro") %>' Visible='<%# Eval("manejaHorometro") %>' />
                <ajax:FilteredTextBoxExtender ID="ftb_horometro" runat="server" TargetControlID="txt_horometro" FilterType="Custom, Numbers" />
            </ItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField HeaderText="Fecha de lectura">
            <ItemTemplate><uc:fechaAvanzada ID="fec" runat="server" FechaSeleccionada='<%# Eval("fecha") %>' Visible='<%# Eval("manejaHorometro") %>' /></ItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField HeaderText="Promedios: equipo / vida / última lectura">
            <ItemTemplate><asp:PlaceHolder ID="plh_promedios" runat="server" Visible='<%# Eval("manejaHorometro") %>'>
                <asp:Label ID="lbl_equipo" runat="server" ToolTip="Promedio del equipo" Text='<%# Eval("promedio") %>' />
                / <asp:Label ID="lbl_vida" runat="server" ToolTip="Promedio de la vida del equipo" Text='<%# Eval("promedioVida") %>' />
                / <asp:Label ID="lbl_ultima" runat="server" ToolTip="Promedio desde la lectura anterior" Text='<%# Eval("promedioUltima") %>' />
            </asp:PlaceHolder></ItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField HeaderText="Promedio (horas/día)">
            <ItemTemplate>
                <asp:TextBox ID="txt_promedio" runat="server" Columns="6" Text='<%# Eval("promedio") %>' Visible='<%# Eval("manejaHorometro") %>' />
                <ajax:FilteredTextBoxExtender ID="ftb_promedio" runat="server" TargetControlID="txt_promedio" FilterType="Custom, Numbers" />
                <asp:RequiredFieldValidator ID="rfv_promedio" runat="server" ControlToValidate="txt_promedio" Text="*" ErrorMessage='<%# Eval("equipo") %>' ValidationGroup="infoEquipos" Visible='<%# Eval("manejaHorometro") %>' />
                <asp:RangeValidator ID="rng" runat="server" ControlToValidate="txt_promedio" Type="Double" MinimumValue="0" MaximumValue="24" Text="*" ErrorMessage='<%# Eval("equipo") %>' ValidationGroup="infoEquipos" Visible='<%# Eval("manejaHorometro") %>' />
            </ItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField HeaderText="Temparios">
            <ItemTemplate><asp:LinkButton ID="lnk_temparios" runat="server" CausesValidation="false" OnClick="Lnk_grilla_Click" Text='<%# Eval("temparios") %>' CommandArgument='<%# Eval("id_temparios") %>' /></ItemTemplate>
        </asp:TemplateField>
    </Columns>
</asp:GridView>
