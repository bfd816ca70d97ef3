Imports System.Globalization
Imports System.Web.UI.WebControls

Namespace samm_controles

    ''' <summary>
    ''' Caja de fecha en dd/MM/yyyy con su validador obligatorio rfv_fecha (apagado; se enciende en el
    ''' cliente por su id, ClientID_rfv_fecha).
    ''' </summary>
    Public Class fechaAvanzada
        Inherits Componente

        ''' <summary>Caja de la fecha (del marcado).</summary>
        Protected txt_fecha As TextBox

        ''' <summary>
        ''' Fecha elegida (1900-01-01 si está vacía o no es una fecha); una fecha hasta 1900-01-01 vacía la caja.
        ''' </summary>
        Public Property FechaSeleccionada As Date
            Get
                Dim l_dat_fecha As Date
                If Date.TryParseExact(txt_fecha.Text.Trim(), {"dd/MM/yyyy", "d/M/yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, l_dat_fecha) Then Return l_dat_fecha
                Return New Date(1900, 1, 1)
            End Get
            Set(ByVal value As Date)
                txt_fecha.Text = If(value <= New Date(1900, 1, 1), "", value.ToString("dd/MM/yyyy"))
            End Set
        End Property

        ''' <summary>
        ''' Texto de la caja.
        ''' </summary>
        Public ReadOnly Property Texto As String
            Get
                Return txt_fecha.Text.Trim()
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Control de usuario de la fecha (controles/general/fechaAvanzada.ascx).
    ''' </summary>
    Public Class controles_general_fechaAvanzada
        Inherits fechaAvanzada
    End Class

End Namespace
