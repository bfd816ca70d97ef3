Imports System.Web.UI.WebControls

Namespace controles

    ''' <summary>
    ''' Botón de imagen de la aplicación.
    ''' </summary>
    Public Class BotonImagen
        Inherits ImageButton

        ''' <summary>
        ''' Sin texto propio, el botón toma como ayuda su ID sin el prefijo bti_ (las imágenes son de relleno).
        ''' </summary>
        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            If ToolTip = "" AndAlso ID IsNot Nothing Then ToolTip = ID.Replace("bti_", "")
            If AlternateText = "" Then AlternateText = ToolTip
        End Sub

        ''' <summary>
        ''' Un botón deshabilitado se dibuja con el atributo disabled, para que el navegador no lo pulse.
        ''' El script propio del código (Attributes("onclick")) pasa a OnClientClick, para que el botón
        ''' tenga un solo onclick: ese script primero y luego la validación de su grupo.
        ''' </summary>
        Protected Overrides Sub AddAttributesToRender(ByVal writer As System.Web.UI.HtmlTextWriter)
            If Attributes("onclick") IsNot Nothing Then
                OnClientClick = If(OnClientClick = "", "", OnClientClick.TrimEnd(";"c) & ";") & Attributes("onclick")
                Attributes.Remove("onclick")
            End If
            MyBase.AddAttributesToRender(writer)
            If Not IsEnabled Then writer.AddAttribute(System.Web.UI.HtmlTextWriterAttribute.Disabled, "disabled")
        End Sub

        ''' <summary>
        ''' El script del clic solo valida el grupo: envía el formulario el propio botón, y el onsubmit
        ''' de la página lo detiene si la validación falló.
        ''' </summary>
        Protected Overrides Function GetPostBackOptions() As System.Web.UI.PostBackOptions
            Dim l_obj_opciones As System.Web.UI.PostBackOptions = MyBase.GetPostBackOptions()
            l_obj_opciones.ClientSubmit = False
            Return l_obj_opciones
        End Function

    End Class

End Namespace

''' <summary>
''' Bocadillo (globo de ayuda) que muestran las grillas (controles/general/bocadillo.ascx).
''' </summary>
Public Class controles_general_bocadillo
    Inherits System.Web.UI.UserControl
End Class
