Option Strict On
Option Explicit On


Partial Public Class controles_cnt_inc_pagos
    
    '''<summary>
    '''bti_nuevo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bti_nuevo As Global.controles.BotonImagen
    
    '''<summary>
    '''bti_editar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bti_editar As Global.controles.BotonImagen
    
    '''<summary>
    '''bti_eliminar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bti_eliminar As Global.controles.BotonImagen
    
    '''<summary>
    '''bti_actualizar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bti_actualizar As Global.controles.BotonImagen
    
    '''<summary>
    '''gri_pagos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gri_pagos As Global.samm_controles.controles_grilla
    
    '''<summary>
    '''lbl_mensaje control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_mensaje As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected Shadows ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile,Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property
    
    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected Shadows ReadOnly Property ApplicationInstance() As Global.System.Web.HttpApplication
        Get
            Return CType(Me.Context.ApplicationInstance,Global.System.Web.HttpApplication)
        End Get
    End Property
End Class
