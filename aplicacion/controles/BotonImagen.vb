Imports System.Web.UI.WebControls

Namespace controles

    ''' <summary>
    ''' Botón de imagen de la aplicación.
    ''' </summary>
    Public Class BotonImagen
        Inherits ImageButton
    End Class

End Namespace

''' <summary>
''' Bocadillo (globo de ayuda) que muestran las grillas (controles/general/bocadillo.ascx).
''' </summary>
Public Class controles_general_bocadillo
    Inherits System.Web.UI.UserControl
End Class
