Option Strict On
Option Explicit On


Partial Public Class controles_cnt_inc_sucursales

    '''<summary>
    '''grd_sucursal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grd_sucursal As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''bti_aceptar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bti_aceptar As Global.controles.BotonImagen

    '''<summary>
    '''vls control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents vls As Global.System.Web.UI.WebControls.ValidationSummary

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
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(CType(Me.Context.Profile, System.Web.Profile.DefaultProfile), System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.System.Web.HttpApplication
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property
End Class
