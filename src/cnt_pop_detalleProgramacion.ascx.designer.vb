Option Strict On
Option Explicit On


Partial Public Class controles_cnt_pop_detalleProgramacion

    '''<summary>
    '''grd_programacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grd_programacion As Global.System.Web.UI.WebControls.GridView
End Class
