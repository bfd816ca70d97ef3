' Shows the temparios of one piece of equipment in a grid and marks the ones named in an incoming
' list as projected. Each marked one gets a last-maintenance date, taken from the list or worked
' out from the visit date, the equipment's last closed OT or its commissioning date. On accept,
' the checked rows are written back in the same "id#date" list format and raised through
' OnAceptar. For hour-based rows that have a date, a full OT is also created, along with its
' tempario link, technical report and traceability record. The equipment and visit ids are kept in
' ViewState between the two steps, so s_establecerParametro must run before the accept click.
Imports samm_componentes, samcore
Imports samm_logica.Miscelanea
Imports System.Web.UI.WebControls
Imports samm_controles
Imports samm_logica.Equipo
Imports samm_web.web

Partial Class controles_cnt_pop_temparios
    Inherits Componente

#Region "PROPIEDAD"

    ''' <summary>
    ''' Kept in ViewState so that the id set by s_establecerParametro is still there on the accept
    ''' postback. Reading it before it is set gives 0, because CType turns Nothing into 0.
    ''' </summary>
    Private Property a_int_idEquipo As Integer
        Get
            Return CType(ViewState("a_int_idEquipo"), Integer)
        End Get
        Set(value As Integer)
            ViewState("a_int_idEquipo") = value
        End Set
    End Property

    ''' <summary>
    ''' Used only to read the visit's fecha_ff when a listed tempario arrives without a date.
    ''' </summary>
    Private Property a_int_idVisita As Integer
        Get
            Return CType(ViewState("a_int_idVisita"), Integer)
        End Get
        Set(value As Integer)
            ViewState("a_int_idVisita") = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Expects "idEquipo|list|idVisita", and at least three segments are needed because segment 2
    ''' is indexed. The list is comma-separated tokens of the form "id" or "id#date". For example,
    ''' "12|5#&lt;date&gt;,7|3" gives equipment 12, list "5#&lt;date&gt;,7" and visit 3.
    ''' </summary>
    Public Overrides Sub s_establecerParametro(ByVal p_str As String)
        MyBase.s_establecerParametro(p_str)
        If p_str.Contains("|") Then

            a_int_idVisita = CInt(p_str.Split("|")(2))
            a_int_idEquipo = CInt(p_str.Split("|")(0))
            ' From here on p_str holds only the list segment, and every later use of p_str relies
            ' on that.
            p_str = p_str.Split("|")(1)

            Dim dtt_temparios As DataTable
            Dim str_temparios As String = f_str_tempariosXEquipo(a_int_idEquipo, f_str_empresaActual("cat_catalogo.tempario"), f_int_usuarioActual(), True)
            ' An empty id string gives a table with no columns and no rows. The row loop then does
            ' nothing and the grid binds empty.
            If str_temparios = "" Then
                dtt_temparios = New DataTable
            Else
                ' The query derives several columns. ultimo is 'true' only for projected cyclic
                ' temparios with days and no hours. esHora is 'true' for projected cyclic
                ' temparios with hours. fechaman starts as cast(0) and is filled below. ot holds
                ' the latest traceability with a technical report for this equipment as
                ' "otId|prefix - number|horometro|date", or '|||' when there is none, so it always
                ' splits into four parts.
                dtt_temparios = capadatos.samm_datos.cat_catalogo_tempario.f_dttcat_catalogo_temparios("id in (" + str_temparios + ")", "", "id,[catalogo.tempario] as tempario,periodoDias, periodoHoras,proyectar," &
                                                                                                          "case when proyectar=1 and periododias>0 and periodohoras=0 and esciclico=1 then'true' else 'false' end    as  ultimo," &
                                                                                                          "cast (0 as smalldatetime)  as fechaman, " &
                                                                                                          "case when proyectar=1 and periodohoras>0 and esciclico=1 then 'true' else 'false' end esHora, " &
                "ISNULL((select top 1 concat(ot.id, '|', ot.doc_documento_ot_prefijo, ' - ', ot.doc_documento_ot_documento_numero, '|', trz.horometro, '|', cast (trz.fecha_ff as smalldatetime)) ot " &
                    "from [doc_documento_catalogo.tempario] DT " &
                    "inner join [view_doc_documento_ot] ot on ot.id = DT.id_documento and ot.active = DT.active " &
                    "inner join equ_trazabilidad trz on ot.id = trz.id_documento and ot.id_equipo = trz.id_equipo and trz.active = ot.active " &
                    "where [id_catalogo.tempario] = view_cat_catalogo_tempario.id and ot.id_equipo = " + a_int_idEquipo.ToString + " and trz.id_reporteTecnico > 0 order by trz.fecha_ff desc),'|||') ot", f_str_empresaActual("cat_catalogo.tempario"))
            End If
            ' i counts tokens in the list, not matched rows. With "5,7" and 10 temparios, the
            ' label shows 2/10.
            Dim i As Integer = 0
            If Not p_str = "" Then
                i = p_str.Split(","c).Length
            End If
            Dim encontrado As Boolean = False
            ' The equipment row is read once and reused for every tempario, and Rows(0) requires
            ' it to exist.
            Dim dtt_equipos As DataTable = capadatos.samm_datos.equ_equipo.f_dttequ_equipos("id = " + a_int_idEquipo.ToString, "", "id,[cat_catalogo.equipo_manejaHorometro] manejaHorometro, promedioHoras", f_str_empresaActual())
            For Each row As DataRow In dtt_temparios.Rows

                ' When both periods are set, the text left in motivoCambioPeriodo decides which
                ' flag pair applies. Any other text keeps the flags computed by the query, and the
                ' function's return value is not used.
                If row("periodoDias") > 0 And row("periodoHoras") > 0 Then
                    Dim motivoCambioPeriodo As String = ""
                    samm_logica.Contrato.f_dbl_calcularPeriodo(dtt_equipos.Rows(0)("manejaHorometro"), row("periodoDias"), row("periodoHoras"), dtt_equipos.Rows(0)("promedioHoras"), motivoCambioPeriodo)
                    If motivoCambioPeriodo = "periodohoras" Then
                        row("ultimo") = "false"
                        row("esHora") = "true"
                    ElseIf motivoCambioPeriodo = "periodoDias" Then
                        row("ultimo") = "true"
                        row("esHora") = "false"
                    End If
                End If
                ' Reset for each row, so proyectar ends up true only when some token's id part
                ' equals this row's id.
                encontrado = False
                If Not p_str = "" Then
                    For Each str As String In p_str.Split(","c)
                        ' The token is split on "#" first, so "7" and "7#<date>" both match row 7.
                        If row("id") = str.Split("#")(0) Then
                            encontrado = True
                            If str.Contains("#") Then
                                ' A date in the token takes priority. CDate parses it with the
                                ' current culture, while f_str_tempariosChecked writes it as
                                ' dd/MM/yyyy HH:mm.
                                row("fechaman") = CDate(str.Split("#")(1))
                            Else
                                Dim fechaGeneracionContrato As Date = (New capadatos.samm_datos.cnt_contratoDetalleVisita(a_int_idVisita, -1)).a_dat_fecha_ff
                                Dim fechaUltimoMantenimiento As Date
                                Dim fechaPuestaMarcha As Date
                                ' When the visit date equals 1/1/1900, the closing date of the
                                ' equipment's latest active OT linked to a tempario is used.
                                ' Otherwise the commissioning date is used.
                                If fechaGeneracionContrato = #1/1/1900# Then

                                    ' TOP 1 with descending order, so the loop below reads a
                                    ' single row at most.
                                    Dim dtt_ot As DataTable = capadatos.samm_datos.doc_documento_ot.f_dttdoc_documento_otes("active = 1 and id_equipo = " + a_int_idEquipo.ToString + " and id in( select id_documento from [view_doc_documento_catalogo_tempario] )", "doc_Documento_ot_fechaCierre_ff desc", "Top 1 doc_Documento_ot_fechaCierre_ff ", f_str_empresaActual())
                                    Dim dtt_equipos_puesta_marcha As DataTable = capadatos.samm_datos.equ_equipo.f_dttequ_equipos("active = 1 and id = " + a_int_idEquipo.ToString + " and fechaPuestaMarcha_fh is not null ", "", "id,fechaPuestaMarcha_fh", f_str_empresaActual())
                                    If dtt_ot.Rows.Count > 0 Then
                                        For Each r_row As DataRow In dtt_ot.Rows
                                            fechaUltimoMantenimiento = r_row("doc_Documento_ot_fechaCierre_ff")
                                        Next

                                        If Not fechaUltimoMantenimiento = #1/1/1900# Then
                                            row("fechaman") = fechaUltimoMantenimiento
                                        Else
                                            For Each r_row As DataRow In dtt_equipos_puesta_marcha.Rows
                                                fechaPuestaMarcha = r_row("fechaPuestaMarcha_fh")
                                            Next
                                            row("fechaman") = fechaPuestaMarcha
                                        End If
                                    ElseIf dtt_equipos_puesta_marcha.Rows.Count > 0 Then
                                        For Each r_row As DataRow In dtt_equipos_puesta_marcha.Rows
                                            fechaPuestaMarcha = r_row("fechaPuestaMarcha_fh")
                                        Next
                                        row("fechaman") = fechaPuestaMarcha
                                    End If
                                Else
                                    Dim dtt_ot As DataTable = capadatos.samm_datos.doc_documento_ot.f_dttdoc_documento_otes("active = 1 and id_equipo = " + a_int_idEquipo.ToString + " and id in( select id_documento from [view_doc_documento_catalogo_tempario] )", "doc_Documento_ot_fechaCierre_ff desc", "Top 1 doc_Documento_ot_fechaCierre_ff ", f_str_empresaActual())
                                    If dtt_ot.Rows.Count > 0 Then
                                        Dim fechaUltimoMantenimientoCalculada As Date = CDate(dtt_ot.Rows(0)("doc_Documento_ot_fechaCierre_ff"))
                                        ' With close date D and periodoDias 30, D is kept if D+30
                                        ' is after the visit date. Otherwise fechaman becomes the
                                        ' visit date minus 30, so that fechaman plus the period
                                        ' equals the visit date.
                                        If fechaUltimoMantenimientoCalculada.AddDays(row("periodoDias")) > fechaGeneracionContrato Then
                                            row("fechaman") = dtt_ot.Rows(0)("doc_Documento_ot_fechaCierre_ff")
                                        Else
                                            row("fechaman") = fechaGeneracionContrato.AddDays(-row("periodoDias"))
                                        End If
                                    Else
                                        ' With no closed OT, the same back-dating from the visit
                                        ' date applies.
                                        row("fechaman") = fechaGeneracionContrato.AddDays(-row("periodoDias"))
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                ' Written after all tokens have been checked, so a row absent from the list is
                ' stored as not projected.
                row("proyectar") = encontrado
            Next
            lbl_total.Text = Resources.res_metadata.cat_catalogo_tempario_catalogo_tempario + ": " + i.ToString + "/" + dtt_temparios.Rows.Count.ToString
            ' Only headers that still contain a comma are looked up, and a translated header is
            ' not processed again.
            For Each dcf As DataControlField In grd_tempario.Columns
                If dcf.HeaderText.Contains(",") Then
                    dcf.HeaderText = samcore.Aplicacion.f_str_textoRecurso(dcf.HeaderText.Split(","c)(0), dcf.HeaderText.Split(","c)(1))
                End If
            Next
            ' The whole table is bound, including unlisted rows with proyectar false.
            grd_tempario.DataSource = dtt_temparios
            grd_tempario.DataBind()
        End If

    End Sub

    Protected Sub bti_aceptar_Click(sender As Object, e As ImageClickEventArgs) Handles bti_aceptar.Click
        ' Cleared first because f_str_tempariosChecked appends OT creation errors to lbl_mensaje.
        ' Any text left there stops OnAceptar from being raised. The event argument
        ' "idEquipo|list" uses the list format that s_establecerParametro reads.
        lbl_mensaje.Text = ""
        Dim strTempariosChecked As String = f_str_tempariosChecked()
        If lbl_mensaje.Text = "" Then
            MyBase.OnAceptar(Me, New CommandEventArgs("temparios", a_int_idEquipo & "|" & strTempariosChecked))
        End If
    End Sub
    ''' <summary>
    ''' Builds the list from checked rows only. The visible date control decides which date goes
    ''' with each id, and a date is appended only when it is later than 1/1/1900. Rows 5 with a date
    ''' and 7 without give ",5#&lt;date&gt;,7", and the leading comma is removed at the end.
    ''' </summary>
    Private Function f_str_tempariosChecked() As String
        Dim str_id_tempario As String = ""
        Dim chk As CheckBox
        Dim fec_ultimo As fechaAvanzada
        Dim fec_ultimoHora As fechaAvanzada
        Dim fec_ultimoHora_blo As fechaAvanzada
        Dim lbl_id As Label
        Dim lbl_esHora As Label

        For Each row As GridViewRow In grd_tempario.Rows
            chk = row.FindControl("chb_proyectar")
            If chk.Checked Then
                lbl_id = row.FindControl("lbl_id")
                lbl_esHora = row.FindControl("lbl_esHora")
                fec_ultimoHora = row.FindControl("fec_ultimoHora")
                fec_ultimoHora_blo = row.FindControl("fec_ultimoHora_blo")
                fec_ultimo = row.FindControl("fec_ultimo")
                ' Neither hour control is visible, so the plain date control is used.
                If Not fec_ultimoHora.Visible And Not fec_ultimoHora_blo.Visible Then
                    str_id_tempario = str_id_tempario + "," + lbl_id.Text + CStr(IIf(fec_ultimo.FechaSeleccionada > #1/1/1900#, "#" + fec_ultimo.FechaSeleccionada.ToString("dd/MM/yyyy HH:mm"), ""))
                ElseIf fec_ultimoHora.Visible Then
                    ' The horometro text goes through CDbl, so it must be numeric when the hour
                    ' date is later than 1/1/1900.
                    Dim txt_horometro As TextBox = CType(row.FindControl("txt_horometro"), TextBox)
                    str_id_tempario = str_id_tempario + "," + lbl_id.Text + CStr(IIf(fec_ultimoHora.FechaSeleccionada > #1/1/1900#, "#" + fec_ultimoHora.FechaSeleccionada.ToString("dd/MM/yyyy HH:mm"), ""))
                    If fec_ultimoHora.FechaSeleccionada > #1/1/1900# Then
                        ' Error texts from several rows are concatenated into lbl_mensaje.
                        lbl_mensaje.Text += f_str_crearOT(CDbl(txt_horometro.Text), fec_ultimoHora.FechaSeleccionada, CInt(lbl_id.Text))
                    End If
                ElseIf fec_ultimoHora_blo.Visible Then
                    str_id_tempario = str_id_tempario + "," + lbl_id.Text + CStr(IIf(fec_ultimoHora_blo.FechaSeleccionada > #1/1/1900#, "#" + fec_ultimoHora_blo.FechaSeleccionada.ToString("dd/MM/yyyy HH:mm"), ""))
                End If
            End If
        Next
        ' No checked rows gives an empty string. Otherwise the leading comma is dropped.
        If str_id_tempario = "" Then
            Return ""
        Else
            Return str_id_tempario.Substring(1)
        End If
    End Function

    ''' <summary>
    ''' Runs these steps in order. It validates the horometro, stores it on the equipment and
    ''' creates an OT of the first OT subtype. It then links the tempario to that OT, creates a
    ''' technical report with the tempario's detail catalogs, and records a traceability. A
    ''' non-empty result from any step up to the tempario link is returned at once and skips the
    ''' later steps.
    ''' </summary>
    Private Function f_str_crearOT(ByVal p_dbl_horometro As Double, ByVal p_dat_fecha As Date, ByVal p_int_idTempario As Integer) As String
        Dim str As String = ""
        'validar horometro
        str = f_str_horometroValido(p_dbl_horometro, a_int_idEquipo, p_dat_fecha)
        If Not str = "" Then
            Return str
        End If
        Dim obj_equipo As New capadatos.samm_datos.equ_equipo(a_int_idEquipo, f_int_usuarioActual())
        ' The equipment's current horometro is updated before any OT exists.
        obj_equipo.a_dbl_horometroActual = p_dbl_horometro
        str = obj_equipo.f_strActualizar(Nothing)
        If Not str = "" Then
            Return str
        End If
        ' The OT takes the first OT subtype returned and its prefix, and Rows(0) requires one to
        ' exist.
        Dim dtt_subtipo As DataTable = capadatos.samm_datos.doc_subtipoDocumento.f_dttdoc_subtipoDocumentos("id_tipodocumento = " & capadatos.samm_datos.doc_subtipoDocumento.SubtipoDocumento.TipoDocumentoOT, "", "top 1 id, prefijo", f_str_empresaActual)
        Dim obj_ot As New capadatos.samm_datos.doc_documento_ot(f_int_usuarioActual)

        obj_ot.a_int_id_subtipoDocumento = CInt(dtt_subtipo.Rows(0)("id"))
        obj_ot.a_str_prefijo = CStr(dtt_subtipo.Rows(0)("prefijo"))
        obj_ot.a_dat_fecha_fh = p_dat_fecha
        obj_ot.a_int_id_equipo = a_int_idEquipo
        obj_ot.a_int_id_sucursal = obj_equipo.a_int_id_sucursal
        obj_ot.a_int_id_sistema = obj_equipo.a_int_id_sistema
        obj_ot.a_int_id_tercero_cliente = obj_equipo.a_int_id_tercero
        ' After this insert, obj_ot.a_int_id is used as the new OT's id for the document list and
        ' the tempario link.
        str = obj_ot.f_strInsertar(f_str_licencia(True), f_str_empresaActual(), Nothing)

        If Not str = "" Then
            Return str
        End If

        Dim obsEncabezadoOT As String = "Generado desde la planeacion de proyeccion del tempario"
        ' The report receives one document (the new OT), the current user as tercero, and the
        ' catalog ids of the tempario's active details.
        Dim lst_id_tempario As New ArrayList
        Dim lst_id_tercero As New ArrayList
        Dim lst_id_documento As New ArrayList
        lst_id_documento.Add(obj_ot.a_int_id)
        lst_id_tercero.Add(f_int_usuarioActual)
        Dim obj As New capadatos.samm_datos.doc_documento_catalogo_tempario(f_int_usuarioActual)

        obj.a_int_id_catalogo_tempario = p_int_idTempario
        obj.a_int_id_documento = obj_ot.a_int_id

        str = obj.f_strInsertar(f_str_licencia(True), f_str_empresaActual(), Nothing)
        If Not str = "" Then
            Return str
        End If

            Dim dtt_tempario As DataTable = capadatos.samm_datos.cat_detalleTempario.f_dttcat_detalleTemparios("[id_catalogo.tempario] = " + p_int_idTempario.ToString + " and active = 1", "", "id_catalogo", f_str_empresaActual)
            ' f_str_campoToComas joins the id_catalogo values with commas, and f_strV_crearLista
            ' turns that text into the list passed to the report.
            lst_id_tempario = New ArrayList(f_strV_crearLista(samm_logica.Miscelanea.f_str_campoToComas(dtt_tempario, "id_catalogo", ",")))

        Dim diario As IDiarioTecnico = samcore.FabricaDiarioTecnico.f_obj_obtenerDiario(f_int_usuarioActual, f_str_empresaActual, f_str_licencia(True))
        ' A result starting with "ok|" carries the new report id in its second segment. Any other
        ' text is returned unchanged as the error.
        str = diario.f_str_crearReporteTecnico(lst_id_documento, lst_id_tempario, lst_id_tercero, p_dat_fecha, p_dbl_horometro, obsEncabezadoOT, "", "", False, False, "", "", "", "", "")
        'exito el reportetecnico
        If str.StartsWith("ok|") Then

            ' This traceability row, with id_reporteTecnico above 0 and the latest fecha_ff, is
            ' what the ot column of the grid query reads back for the equipment.
            Dim obj_tra As New capadatos.samm_datos.equ_trazabilidad(f_int_usuarioActual)
            obj_tra.a_dat_fecha_ff = p_dat_fecha
            obj_tra.a_dbl_horometro = p_dbl_horometro
            obj_tra.a_int_id_documento = obj_ot.a_int_id
            obj_tra.a_int_id_equipo = a_int_idEquipo
            ' The estado, tercero and sucursal come from the equipment object loaded before the
            ' horometro update.
            obj_tra.a_int_id_estadoEquipo = obj_equipo.a_int_id_estadoEquipo
            obj_tra.a_int_id_reporteTecnico = CInt(str.Split("|"c)(1))
            obj_tra.a_int_id_tercero = obj_equipo.a_int_id_tercero
            obj_tra.a_int_id_sucursal = obj_equipo.a_int_id_sucursal
            obj_tra.a_int_id_tipoTrazabilidad = capadatos.samm_datos.equ_trazabilidad.TipoTrazabilidad.ot
            str = obj_tra.f_strInsertar(f_str_licencia(True), f_str_empresaActual(), Nothing)
        End If
        ' On success this returns the traceability insert result. Otherwise it returns the
        ' report's own text.
        Return str
    End Function

End Class
