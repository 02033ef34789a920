Partial Public Class ProductoSustituto_ABC

    '''<summary>
    '''txtIDCompania control.
    '''</summary>
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreCompania control.
    '''</summary>
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtPrioridad control.
    '''</summary>
    Protected WithEvents txtPrioridad As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblUsuario control.
    '''</summary>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cmdAceptar control.
    '''</summary>
    Protected WithEvents cmdAceptar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdBorrar control.
    '''</summary>
    Protected WithEvents cmdBorrar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Button1 control.
    '''</summary>
    Protected WithEvents Button1 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdRegresar3 control.
    '''</summary>
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtIDDestino control.
    '''</summary>
    Protected WithEvents txtIDDestino As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreDestino control.
    '''</summary>
    Protected WithEvents txtNombreDestino As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdDestino control.
    '''</summary>
    Protected WithEvents cmdDestino As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtIDProductoBase control.
    '''</summary>
    Protected WithEvents txtIDProductoBase As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreProductoBase control.
    '''</summary>
    Protected WithEvents txtNombreProductoBase As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdProductoBase control.
    '''</summary>
    Protected WithEvents cmdProductoBase As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtIDProductoSustituto control.
    '''</summary>
    Protected WithEvents txtIDProductoSustituto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreProductoSustituto control.
    '''</summary>
    Protected WithEvents txtNombreProductoSustituto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdProductoSustituto control.
    '''</summary>
    Protected WithEvents cmdProductoSustituto As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtFactorSustitucionA control.
    '''</summary>
    Protected WithEvents txtFactorSustitucionA As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFactorSustitucionB control.
    '''</summary>
    Protected WithEvents txtFactorSustitucionB As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFechaInicio control.
    '''</summary>
    Protected WithEvents txtFechaInicio As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdFechaInicio control.
    '''</summary>
    Protected WithEvents cmdFechaInicio As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtFechaFin control.
    '''</summary>
    Protected WithEvents txtFechaFin As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdFechaFin control.
    '''</summary>
    Protected WithEvents cmdFechaFin As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdBorrarBloque control.
    '''</summary>
    Protected WithEvents cmdBorrarBloque As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
