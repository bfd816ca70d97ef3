' Sustituto del extensor de filtrado de cajas de texto del kit de controles Ajax (el paquete no se
' sirve aquí): solo los miembros que usan los controles. Filtra en el navegador las teclas que no
' pertenecen a los caracteres permitidos de la caja de texto destino.
Imports System.Web.UI

Namespace AjaxControlToolkit

    ''' <summary>
    ''' Clases de caracteres que admite el filtro.
    ''' </summary>
    <Flags()>
    Public Enum FilterTypes
        Custom = 1
        Numbers = 2
        UppercaseLetters = 4
        LowercaseLetters = 8
    End Enum

    ''' <summary>
    ''' Extensor que limita las teclas aceptadas por una caja de texto.
    ''' </summary>
    Public Class FilteredTextBoxExtender
        Inherits Control

        ''' <summary>
        ''' ID de la caja de texto que se filtra.
        ''' </summary>
        Public Property TargetControlID As String = ""

        ''' <summary>
        ''' Clases de caracteres admitidas.
        ''' </summary>
        Public Property FilterType As FilterTypes = FilterTypes.Custom

        ''' <summary>
        ''' Caracteres admitidos además de las clases (con FilterType Custom).
        ''' </summary>
        Public Property ValidChars As String = ""

        ''' <summary>
        ''' Escribe el script que filtra la caja de texto destino.
        ''' </summary>
        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Dim l_ctl_destino As Control = NamingContainer.FindControl(TargetControlID)
            If l_ctl_destino Is Nothing Then Return
            Dim l_str_permitidos As String = ""
            If (FilterType And FilterTypes.Numbers) <> 0 Then l_str_permitidos &= "0123456789"
            If (FilterType And FilterTypes.UppercaseLetters) <> 0 Then l_str_permitidos &= "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            If (FilterType And FilterTypes.LowercaseLetters) <> 0 Then l_str_permitidos &= "abcdefghijklmnopqrstuvwxyz"
            If (FilterType And FilterTypes.Custom) <> 0 Then l_str_permitidos &= ValidChars
            l_str_permitidos = l_str_permitidos.Replace("\", "\\").Replace("'", "\'")
            writer.Write("<script type=""text/javascript"">(function(){var t=document.getElementById('" & l_ctl_destino.ClientID &
                         "');if(t){t.onkeypress=function(e){e=e||window.event;var c=e.charCode||e.keyCode;if(c<32)return true;" &
                         "return '" & l_str_permitidos & "'.indexOf(String.fromCharCode(c))>=0;};}})();</script>")
        End Sub
    End Class

End Namespace
