Option Explicit On
Option Strict On

Partial Public Class controles_cnt_inc_tiemposRespuesta

    '''<summary>
    '''Control bti_nuevo.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents bti_nuevo As Global.controles.BotonImagen

    '''<summary>
    '''Control bti_editar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents bti_editar As Global.controles.BotonImagen

    '''<summary>
    '''Control bti_eliminar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents bti_eliminar As Global.controles.BotonImagen

    '''<summary>
    '''Control bti_actualizar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents bti_actualizar As Global.controles.BotonImagen

    '''<summary>
    '''Control gri_repuestos.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents gri_repuestos As Global.samm_controles.controles_grilla

    '''<summary>
    '''Propiedad Profile.
    '''</summary>
    '''<remarks>
    '''Propiedad generada automáticamente.
    '''</remarks>
    Protected Shadows ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile,Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''Propiedad ApplicationInstance.
    '''</summary>
    '''<remarks>
    '''Propiedad generada automáticamente.
    '''</remarks>
    Protected Shadows ReadOnly Property ApplicationInstance() As Global.System.Web.HttpApplication
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property
End Class
