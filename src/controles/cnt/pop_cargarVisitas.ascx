<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_componentes.controles_cnt_pop_cargarVisitas" %>
<%@ Register TagPrefix="ctl" Namespace="controles" Assembly="aplicacion" %>
<%-- Cargue de visitas periódicas desde una hoja de cálculo (.xls o .xlsx): la API web proyecta cada
     fila y txtLog muestra el registro por fila, que queda en plantillas/temp (hprLog). --%>
<script runat="server">
    ''' <summary>
    ''' El enlace al registro del último cargue del usuario, si lo hay (el mismo nombre que le da el código).
    ''' </summary>
    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        hprLog.NavigateUrl = "~/plantillas/temp/logcontrato_catalogo.tempario_" & samm_web.web.f_int_usuarioActual() & ".txt"
        hprLog.Visible = System.IO.File.Exists(Server.MapPath(hprLog.NavigateUrl))
    End Sub
</script>
<table class="formulario">
    <tr>
        <td><asp:Label ID="lbl_archivo" runat="server" Text="Archivo" AssociatedControlID="ful_archivo" /></td>
        <td>
            <asp:FileUpload ID="ful_archivo" runat="server" />
            <asp:RequiredFieldValidator ID="rfv_hoja_2" runat="server" ControlToValidate="ful_archivo" ErrorMessage="Elija el archivo" Text="*" />
        </td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_hoja" runat="server" Text="Hoja" AssociatedControlID="txt_hoja" /></td>
        <td>
            <asp:TextBox ID="txt_hoja" runat="server" />
            <asp:RequiredFieldValidator ID="rfv_hoja_1" runat="server" ControlToValidate="txt_hoja" ErrorMessage="Escriba el nombre de la hoja" Text="*" />
            <ctl:BotonImagen ID="bti_actualizar" runat="server" ImageUrl="~/imagenes/actualizar.png" AlternateText="Cargar" ToolTip="Cargar" />
        </td>
    </tr>
</table>
<p class="ayuda">Columnas de la hoja (la primera fila): Plan (número del contrato), Oficina (serial del equipo),
    Rutina (código de inventario del tempario), Fecha inicial, Tipo Periodo (días, semanas o meses), Periodo,
    Dia (del mes, o de la semana: 1 = domingo ... 7 = sábado o su nombre), Estrategia (0 = número de día,
    1 a 4 = primero a cuarto, 5 = último), Día Habil (Sí / No) y Proveedor (NIT).</p>
<asp:TextBox ID="txtLog" runat="server" TextMode="MultiLine" Rows="12" Columns="80" ReadOnly="true" />
<br />
<asp:HyperLink ID="hprLog" runat="server" Text="Registro del cargue" Target="_blank" />
