<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_pop_detalleProgramacion" %>
<%-- Filas de la programación que no quedaron "ok": contrato, serie del equipo, rutina, fecha y motivo. --%>
<asp:GridView ID="grd_programacion" runat="server" AutoGenerateColumns="false" CssClass="grilla">
    <Columns>
        <asp:BoundField DataField="NumeroContrato" HeaderText="res_campoGrilla,cnt_contrato_numero" />
        <asp:BoundField DataField="SerialEquipo" HeaderText="res_campoGrilla,equ_equipo_equipo_serial" />
        <asp:BoundField DataField="CodigoInventarioCatalogo" HeaderText="res_campoGrilla,cnt_visitafija_id_catalogo_tempario" />
        <asp:BoundField DataField="FechaInicial" HeaderText="res_campoGrilla,cnt_visitafija_fecha_ff" />
        <asp:BoundField DataField="motivo" HeaderText="res_campoGrilla,motivo" />
    </Columns>
</asp:GridView>
