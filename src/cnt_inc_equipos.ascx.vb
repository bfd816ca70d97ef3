' Shows a contract's equipment lines in a pageable grid where the user can filter by equipment,
' model, branch and zone, edit each line's visit and service prices and save them, or delete the
' selected line. s_enlazar sets the search boxes' filters for the record and fills the grid
' through s_enlazarGrilla. s_enlazarGrilla builds its query from f_str_filtro, adds display
' columns row by row, binds, and then has s_asignarEstrategias attach popup text from
' f_str_estrategia to each row's link. Saving and deleting both end by calling s_enlazar again,
' and every query is scoped by a_int_idRegistro as read after the base s_enlazar runs.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports samm_web.web
Imports capadatos.samm_datos
Imports samm_logica

''' <summary>
''' User control deriving from Componente, whose shared members (a_int_idRegistro,
''' f_str_empresaActual, f_int_usuarioActual, f_str_textoDesdeArchivoRecurso) all queries and texts
''' here depend on.
''' </summary>
Public Class controles_cnt_inc_equipos
    Inherits Componente

    Protected WithEvents lbl_equipo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents bus_equipo As Global.samm_controles.controles_busquedaAvanzada
    Protected WithEvents lbl_modelo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents bus_modelo As Global.samm_controles.controles_busquedaAvanzada
    Protected WithEvents lbl_sucursal As Global.System.Web.UI.WebControls.Label
    Protected WithEvents bus_sucursal As Global.samm_controles.controles_busquedaAvanzada
    Protected WithEvents lbl_zona As Global.System.Web.UI.WebControls.Label
    Protected WithEvents bus_zona As Global.samm_controles.controles_busquedaAvanzada
    Protected WithEvents bti_busqueda As Global.controles.BotonImagen
    Protected WithEvents bti_eliminar As Global.controles.BotonImagen
    Protected WithEvents grd_equipo As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents bti_aceptar As Global.controles.BotonImagen
    Protected WithEvents vls As Global.System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents Bocadillo As Global.controles_general_bocadillo

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    ''' <summary>
    ''' The base call runs first because a_int_idRegistro is read after it. The grid is only filled
    ''' for a positive id, but the four search boxes are reconfigured every time. Equipment choices
    ''' are limited to active lines of this contract, and branch choices to active branches of the
    ''' contract's client.
    ''' </summary>
    Public Overrides Sub s_enlazar(ByVal p_id As Integer)
        Dim dr_contrato As DataRow, dtt_contrato As DataTable, int_cliente As Integer
        MyBase.s_enlazar(p_id)
        If a_int_idRegistro > 0 Then
            ' enlaza detalle
            s_enlazarGrilla()
        End If
        'enlaza busquedaAvanzada buscando solo los modelos de los contratos relacionados al 
        '' modelos que no estan retirados
        bus_equipo.a_str_filtros = "id in (select id_equipo from cnt_contratoEquipo where id_contrato=" & _
        a_int_idRegistro & " and active=1 group by id_equipo) **/**contrato**/**"

        'enlaza el busqueda avanzada de sucursal a partir del tercero(cliente) de cada contrato
        dtt_contrato = cnt_contrato.f_dttcnt_contratos("id=" & a_int_idRegistro & "", "id", "id_tercero", f_str_empresaActual())
        ' The last row of the contract query is used. With no row for this id (a contract not
        ' saved yet), the client stays 0 and no branch is offered.
        If dtt_contrato.Rows.Count > 0 Then
            dr_contrato = dtt_contrato.Rows(dtt_contrato.Rows.Count - 1)
            int_cliente = CInt(dr_contrato.Item("id_tercero"))
        End If
        ' For a contract whose client is 12 the filter becomes "id in (select id from ter_sucursal
        ' where id_tercero=12 and active=1)"; with no contract row the same text is built with 0.
        bus_sucursal.a_str_filtros = "id in (select id from ter_sucursal where id_tercero=" & int_cliente & " and active=1)"
        ' Each search box is bound only after its a_str_filtros is assigned, so the binding uses
        ' the new filter.
        bus_sucursal.s_enlazar()

        bus_equipo.s_enlazar()
        bus_modelo.s_enlazar()
        bus_zona.s_enlazar()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registered on every load, postbacks included, so the client function ocultar_bocadillo
        ' runs each time the page is rendered.
        ScriptManager.RegisterStartupScript(Page, Page.GetType, "borrado", "javascript:ocultar_bocadillo();", True)
    End Sub

    ''' <summary>
    ''' Loads the active equipment lines of the current contract narrowed by the user's filters and
    ''' enriches each row before binding. Each row costs a client load, a branch load, a
    ''' visit-detail load and one fixed-visit query, so the work grows with the number of lines on
    ''' the contract, not the page size.
    ''' </summary>
    Private Sub s_enlazarGrilla()
        Dim dr_det As DataRow, dtt_detalle As DataTable, _
        dtt_visitas As DataTable, det_visita As cnt_contratoDetalleVisita, int_idUsuario As Integer, _
        dpr_tercero As ter_tercero, sucursalActual As ter_sucursal
        Dim str_filtro As String

        'obtiene filtro
        str_filtro = f_str_filtro()

        'innerjoin con equipo necesario para realizar el filtro. ya que id_equipo en t_equipo tiene los campos necesarios para el filtro.
        dtt_detalle = cnt_contratoEquipo.f_dttcnt_contratoEquipos("active =1 and id_contrato=" & a_int_idRegistro & IIf(str_filtro = "", "", " and " & str_filtro), _
            "", "id,promedio,precioVisita as visita,precioServicio as servicio,id_equipo,equ_equipo_equipo as equipo," & _
            "equ_equipo_equipo_serial as serie,equ_equipo_id_tercero,equ_equipo_id_sucursal,id_contratoDetallevisita, " & _
            "fecha_ff as fechaAfiliacion", f_str_empresaActual("cnt_contratoEquipo"))
        'inicializa titulo de columnas.
        For Each dcf_columna As DataControlField In Me.grd_equipo.Columns
            ' A header written as "resource,key" is split at the comma, and the first two parts
            ' become the resource file and key for the localized text; for example
            ' "res_metadata,periodo" is looked up as
            ' f_str_textoDesdeArchivoRecurso("res_metadata","periodo"). Blank headers and headers
            ' without a comma are left as they are.
            If dcf_columna.HeaderText <> "" Then
                If dcf_columna.HeaderText.Contains(",") Then
                    dcf_columna.HeaderText = f_str_textoDesdeArchivoRecurso(dcf_columna.HeaderText.Split(","c)(0), dcf_columna.HeaderText.Split(","c)(1))
                End If
            End If
        Next
        ' Extra columns are added to the query result so computed values can be stored in the same
        ' row the grid binds to.
        dtt_detalle.Columns.Add("equipo_todo")
        dtt_detalle.Columns.Add("tercero")
        dtt_detalle.Columns.Add("sucursal")
        dtt_detalle.Columns.Add("visitasGeneradas")
        dtt_detalle.Columns.Add("estrategia")
        dtt_detalle.Columns.Add("est_muestra")
        ' The user id is read once and reused for every object load in the loop and for
        ' s_asignarEstrategias.
        int_idUsuario = f_int_usuarioActual()
        For Each dr_det In dtt_detalle.Rows
            dpr_tercero = New ter_tercero(CInt(dr_det.Item("equ_equipo_id_tercero")), int_idUsuario)
            dr_det.Item("tercero") = dpr_tercero.a_str_tercero

            sucursalActual = New ter_sucursal(CInt(dr_det.Item("equ_equipo_id_sucursal")), int_idUsuario)
            dr_det.Item("sucursal") = sucursalActual.a_str_sucursal

            'todos los campos numericos no llenos quedaran con cero
            If dr_det.Item("servicio") = Nothing Then
                dr_det.Item("servicio") = 0
            End If
            If dr_det.Item("visita") = Nothing Then
                dr_det.Item("visita") = 0
            End If

            'campo información estrategia
            'obtiene dt de detalle visita

            det_visita = New cnt_contratoDetalleVisita(CInt(dr_det.Item("id_contratoDetallevisita")), int_idUsuario)
            ' The strategy text built from the line's visit detail is kept in the row as well as
            ' used for the popup.
            dr_det.Item("estrategia") = f_str_estrategia(det_visita)

            'campo visitas generadas
            dtt_visitas = cnt_visitaFija.f_dttcnt_visitaFijas("id_contratoEquipo=" & dr_det.Item("id"), "", "id", "")
            'damos formato para que calce en la celda.
            dr_det.Item("visitasGeneradas") = "   " & dtt_visitas.Rows.Count
            'recortar descripción del equiipo.
            Dim equipo As String
            ' Descriptions longer than 50 characters are cut for display while the full text goes
            ' to equipo_todo; a 72-character name keeps characters 0 to 49 in equipo and all 72 in
            ' equipo_todo, and shorter names leave equipo_todo empty.
            equipo = CStr(dr_det.Item("equipo"))
            If equipo.Length > 50 Then
                dr_det.Item("equipo_todo") = equipo
                equipo = equipo.Substring(0, 50)
                dr_det.Item("equipo") = equipo
            End If

        Next

        grd_equipo.DataSource = dtt_detalle
        ' The rows change with each bind, so a selection from before would point at another row.
        grd_equipo.SelectedIndex = -1
        grd_equipo.DataBind()
        ' Must run after DataBind, because it walks grd_equipo.Rows, which only hold the current
        ' page's rows once the grid is bound.
        s_asignarEstrategias(dtt_detalle, int_idUsuario)

    End Sub

    ''' <summary>
    ''' toma cada equipo para generar su respectivo bocadillo que es posteriormente utilizados por el bocadillo global
    ''' </summary>
    ''' <param name="p_dtt_equipos">equipos a los que se les genera bocadillo</param>
    Public Sub s_asignarEstrategias(ByVal p_dtt_equipos As DataTable, ByVal p_int_idUsuario As Integer)
        Dim int_i As Integer, str_estrategias() As String, det_vis As cnt_contratoDetalleVisita

        ReDim str_estrategias(p_dtt_equipos.Rows.Count)
        int_i = 0
        For Each dr_equipos As DataRow In p_dtt_equipos.Rows
            det_vis = New cnt_contratoDetalleVisita(CInt(dr_equipos.Item("id_contratoDetallevisita")), p_int_idUsuario)
            str_estrategias(int_i) = f_str_estrategia(det_vis)
            int_i += 1
        Next

        'agrega los onclick a los hyperlink de cada linea
        int_i = grd_equipo.PageIndex * grd_equipo.PageSize
        For Each grd_linea As GridViewRow In grd_equipo.Rows
            CType(grd_linea.FindControl("lnk_visitas"), System.Web.UI.WebControls.HyperLink).Attributes.Add( _
                                    "onclick", _
                                    "javascript:s_mostrarBocadillo(event,'" & str_estrategias(int_i) & "')")
            CType(grd_linea.FindControl("lnk_visitas"), System.Web.UI.WebControls.HyperLink).Attributes.Add( _
                                    "onfocus", _
                                    "javascript:s_mostrarBocadillo(event,'" & str_estrategias(int_i) & "')")

            int_i += 1
        Next
    End Sub

    ''' <summary>
    ''' arma estrategia a partir de un contartoDetalleVisita
    ''' </summary>
    ''' <param name="p_detalleVis">vista del detalle del contrato</param>
    ''' <returns>string estrategia en html</returns>
    Public Function f_str_estrategia(ByVal p_detalleVis As cnt_contratoDetalleVisita) As String
        Dim str_estrategia As String = ""

        'tempario
        If p_detalleVis.a_bol_porTrabajo Then
            str_estrategia &= "* " & f_str_textoDesdeArchivoRecurso("res_controles", "tempario").ToUpper & "   <BR>"
            If p_detalleVis.a_bol_incluirMenores Then
                str_estrategia &= " - " & f_str_textoDesdeArchivoRecurso("res_controles", "sombrear") & "   <BR>"
            End If
        End If

        ' periodo
        If p_detalleVis.a_int_frecuencia <> 0 Then
            ' periodo
            str_estrategia &= "* " & f_str_textoDesdeArchivoRecurso("res_metadata", "periodo").ToUpper & "    <BR>"

            ' frecuencia
            If p_detalleVis.a_int_frecuencia = enu_frecuenciaGeneracion.semanal Then
                ' Only the weekly frequency takes this branch; every other non-zero frequency goes
                ' to the Else and is labeled with the mensual name. WeekdayName turns a_int_dia
                ' into a day name, counting from the system's first day of the week.
                str_estrategia &= " - " & f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contratodetallevisita_frecuencia") & ": " & enu_frecuenciaGeneracion.semanal.ToString & "   <BR>"
                ' cadaN
                str_estrategia &= " - " & f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contratodetallevisita_cadan") & ": " & p_detalleVis.a_dbl_cadaN & "   <BR>"
                'dia
                str_estrategia &= " - " & Resources.res_metadata.cnt_contratodetallevisita_dia & ": " & WeekdayName(p_detalleVis.a_int_dia, False) & "   <BR>"
                'aproximada
                If p_detalleVis.a_bol_porTrabajo Then
                    str_estrategia &= " - " & f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contratodetallevisita_aproximara") & ": " & p_detalleVis.a_int_aproximarA
                End If
            Else
                ' frecuencia
                str_estrategia &= " - " & f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contratodetallevisita_frecuencia") & ": " & enu_frecuenciaGeneracion.mensual.ToString & "   <BR>"
                ' cada N
                str_estrategia &= " - " & f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contratodetallevisita_cadan") & ": " & p_detalleVis.a_dbl_cadaN & "   <BR>"
                ' estrategia
                If p_detalleVis.a_int_estrategia = enu_estrategiaVisita.numeroDia Then
                    ' With the numeroDia strategy the day is shown as a plain number, for example
                    ' 15. Any other strategy shows it as a weekday name.
                    str_estrategia &= " - " & f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contratodetallevisita_estrategia") & ": " & [Enum].GetName(GetType(enu_estrategiaVisita), p_detalleVis.a_int_estrategia) & "   <BR>"
                    'dia
                    str_estrategia &= " - " & Resources.res_metadata.cnt_contratodetallevisita_dia & ": " & p_detalleVis.a_int_dia & "   <BR>"
                Else
                    str_estrategia &= " - " & f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contratodetallevisita_estrategia") & ": " & [Enum].GetName(GetType(enu_estrategiaVisita), p_detalleVis.a_int_estrategia) & "   <BR>"
                    'dia
                    str_estrategia &= " - " & Resources.res_metadata.cnt_contratodetallevisita_dia & ": " & WeekdayName(p_detalleVis.a_int_dia, False) & "   <BR>"
                End If
                'aproximada
                If p_detalleVis.a_bol_porTrabajo Then
                    str_estrategia &= " - " & f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contratodetallevisita_aproximara") & ": " & p_detalleVis.a_int_aproximarA
                End If

            End If
        End If

        Return str_estrategia
    End Function


    ''' <summary>
    ''' Setting the new page and then rebinding rebuilds the rows and reattaches the popup handlers
    ''' for the page now shown.
    ''' </summary>
    Protected Sub grd_equipo_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grd_equipo.PageIndexChanging
        grd_equipo.PageIndex = e.NewPageIndex
        s_enlazarGrilla()
    End Sub

    Protected Sub grd_equipo_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grd_equipo.RowDataBound
        Dim tbx_text As Web.UI.WebControls.TextBox

        If e.Row.RowType = DataControlRowType.DataRow Then
            ' Clicking cells 2 to 4 posts back "Select$n" with the page-relative row index, which
            ' sets the SelectedIndex that the delete button checks.
            e.Row.Cells(2).Attributes("OnClick") = Page.ClientScript.GetPostBackClientHyperlink(grd_equipo, "Select$" & e.Row.RowIndex)
            e.Row.Cells(3).Attributes("OnClick") = Page.ClientScript.GetPostBackClientHyperlink(grd_equipo, "Select$" & e.Row.RowIndex)
            e.Row.Cells(4).Attributes("OnClick") = Page.ClientScript.GetPostBackClientHyperlink(grd_equipo, "Select$" & e.Row.RowIndex)

            'lista las tarifas
            tbx_text = DirectCast(e.Row.FindControl("txt_visita"), TextBox)
            ' The handler receives the current culture's currency decimal separator, for example
            ' ',' where prices are written as 12,5. This matches CDbl in s_guardar, which parses
            ' with the same culture.
            tbx_text.Attributes("onkeypress") = "javascript:return pulsaNumero(event,this.id,false,false,'" & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator & "');"
            tbx_text = DirectCast(e.Row.FindControl("txt_servicio"), TextBox)
            tbx_text.Attributes("onkeypress") = "javascript:return pulsaNumero(event,this.id,false,false,'" & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator & "');"
        End If

    End Sub

    Protected Sub bti_aceptar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_aceptar.Click
        s_guardar()
    End Sub

    Protected Sub bti_eliminar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_eliminar.Click
        ' Delete runs only when a row has been selected through the clickable cells.
        If grd_equipo.SelectedIndex > -1 Then
            s_eliminar()
        End If
    End Sub
    ''' <summary>
    ''' Saves only the rows on the grid's current page. Each line is reloaded by the id in its
    ''' lbl_id label, and its two prices are replaced with the text box values. Text that CDbl
    ''' cannot convert, such as an empty box, throws and stops the loop, so lines already updated
    ''' stay saved. Afterwards the whole control is rebound from stored data.
    ''' </summary>
    Private Sub s_guardar()
        Dim int_idUsuario As Integer, cnt_equipo As cnt_contratoEquipo, _
        lbl_id As Label, tbx_text As TextBox
        int_idUsuario = f_int_usuarioActual()
        For Each grd_linea As GridViewRow In grd_equipo.Rows
            lbl_id = DirectCast(grd_linea.FindControl("lbl_id"), Label)
            cnt_equipo = New cnt_contratoEquipo(CInt(lbl_id.Text), int_idUsuario)

            tbx_text = DirectCast(grd_linea.FindControl("txt_visita"), TextBox)
            cnt_equipo.a_dbl_precioVisita = CDbl(tbx_text.Text)

            tbx_text = DirectCast(grd_linea.FindControl("txt_servicio"), TextBox)
            cnt_equipo.a_dbl_precioServicio = CDbl(tbx_text.Text)

            cnt_equipo.f_strActualizar(Nothing)
        Next
        s_enlazar(a_int_idRegistro)
    End Sub
    Private Sub s_eliminar()
        Dim lbl_id As Label
        ' SelectedIndex is page-relative, so it indexes the visible grd_equipo.Rows and not the
        ' full data table.
        lbl_id = DirectCast(grd_equipo.Rows(grd_equipo.SelectedIndex).FindControl("lbl_id"), Label)
        ' Removal goes through the Contrato logic with the company scope of cnt_contratoEquipo and
        ' the current user, and then the control is rebound.
        samm_logica.Contrato.f_str_eliminarEquipoContrato(CInt(lbl_id.Text), f_str_empresaActual("cnt_contratoEquipo"), f_int_usuarioActual())

        s_enlazar(a_int_idRegistro)
    End Sub

    ''' <summary>
    ''' Starts from "1=1" so each condition can be appended with "and" and the result is never
    ''' empty, which means s_enlazarGrilla always appends it. A search box with value 0 or less adds
    ''' no condition.
    ''' </summary>
    Private Function f_str_filtro() As String
        Dim str_filtro As String

        str_filtro = "1=1"

        'filtro por equipo independiente de modelo
        If bus_equipo.ValorSeleccionado > 0 Then
            str_filtro &= " and id_equipo=" & bus_equipo.ValorSeleccionado
        End If
        If bus_modelo.ValorSeleccionado > 0 Then
            str_filtro &= " and [equ_equipo_id_catalogo.equipo]=" & bus_modelo.ValorSeleccionado
        End If
        If bus_sucursal.ValorSeleccionado > 0 Then
            str_filtro &= "and equ_equipo_id_sucursal=" & bus_sucursal.ValorSeleccionado
        End If
        If bus_zona.ValorSeleccionado > 0 Then
            ' Matches equipment in the chosen zone or in any zone whose code contains the chosen
            ' zone's code; if the chosen code is "A1", zones coded "A1", "A12" or "XA1" all match.
            str_filtro &= " and ( [equ_equipo_id_zona] =" & bus_zona.ValorSeleccionado & _
                " or [equ_equipo_id_zona] in ( select id from gen_zona where " & _
                " zona_codigo like '%'+(select top 1 zona_codigo from gen_zona where id=" & _
                    bus_zona.ValorSeleccionado & "  ) +'%' ))"
        End If
        Return str_filtro
    End Function

    ''' <summary>
    ''' Rebinds with the current search box values and keeps the grid's current page index.
    ''' </summary>
    Protected Sub bti_busqueda_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_busqueda.Click
        s_enlazarGrilla()
    End Sub
End Class
