Imports System.Data
Imports System.Web.UI.WebControls

Namespace samm_controles

    ''' <summary>
    ''' Grilla de una tabla cuya primera columna es id (controles/grilla.ascx); la fila elegida da su
    ''' índice y su id. Las filas quedan en el estado de la grilla entre postbacks.
    ''' </summary>
    Public Class controles_grilla
        Inherits Componente

        ''' <summary>Grilla (del marcado): columna de selección, luego las columnas de la tabla.</summary>
        Protected WithEvents grd_datos As GridView

        ''' <summary>
        ''' Índice de la fila elegida (-1 si no hay; -1 quita la selección).
        ''' </summary>
        Public Property a_int_indiceSeleccionado As Integer
            Get
                Return grd_datos.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                grd_datos.SelectedIndex = value
            End Set
        End Property

        ''' <summary>
        ''' Id de la fila elegida (-1 si no hay).
        ''' </summary>
        Public ReadOnly Property a_int_valorSeleccionado As Integer
            Get
                Dim l_int_indice As Integer = grd_datos.SelectedIndex
                If l_int_indice < 0 OrElse l_int_indice >= grd_datos.DataKeys.Count Then Return -1
                Return CInt(grd_datos.DataKeys(l_int_indice).Value)
            End Get
        End Property

        ''' <summary>
        ''' Muestra las filas dadas; con p_bol_seleccionar queda elegida la primera, si no se conserva la
        ''' elegida (inc_configuracion enlaza sus pestañas en cada carga; limpiar es a_int_indiceSeleccionado = -1).
        ''' </summary>
        Public Overloads Sub s_enlazar(ByVal p_dtt_datos As DataTable, ByVal p_bol_seleccionar As Boolean)
            grd_datos.DataSource = p_dtt_datos
            grd_datos.DataBind()
            If p_bol_seleccionar AndAlso grd_datos.Rows.Count > 0 Then grd_datos.SelectedIndex = 0
        End Sub

        ''' <summary>
        ''' La columna id (la segunda, tras la de selección) no se muestra; los encabezados se traducen:
        ''' "archivo,clave", o el nombre de la columna en res_campoGrilla.
        ''' </summary>
        Protected Sub grd_datos_RowCreated(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles grd_datos.RowCreated
            If e.Row.Cells.Count > 1 Then e.Row.Cells(1).Visible = False
            If e.Row.RowType <> DataControlRowType.Header Then Return
            For Each l_cel_encabezado As TableCell In e.Row.Cells
                Dim l_str_partes As String() = If(l_cel_encabezado.Text.Contains(","), l_cel_encabezado.Text.Split(","c), {"res_campoGrilla", l_cel_encabezado.Text})
                If l_str_partes(1) <> "" Then l_cel_encabezado.Text = samm_web.web.f_str_textoDesdeArchivoRecurso(l_str_partes(0), l_str_partes(1))
            Next
        End Sub

        ''' <summary>
        ''' Las fechas se muestran dd/MM/yyyy.
        ''' </summary>
        Protected Sub grd_datos_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles grd_datos.RowDataBound
            If e.Row.RowType <> DataControlRowType.DataRow Then Return
            Dim l_drv_fila As DataRowView = CType(e.Row.DataItem, DataRowView)
            For l_int_i As Integer = 0 To l_drv_fila.Row.Table.Columns.Count - 1
                If TypeOf l_drv_fila(l_int_i) Is Date Then e.Row.Cells(l_int_i + 1).Text = CDate(l_drv_fila(l_int_i)).ToString("dd/MM/yyyy")
            Next
        End Sub

    End Class

End Namespace
