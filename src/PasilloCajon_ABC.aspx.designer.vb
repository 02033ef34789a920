Partial Public Class PasilloCajon_ABC

    '''<summary>
    '''txtIDBodega control.
    '''</summary>
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreBodega control.
    '''</summary>
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDAreaCajonCajon control.
    '''</summary>
    Protected WithEvents txtIDAreaCajonCajon As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreAreaCajonCajon control.
    '''</summary>
    Protected WithEvents txtNombreAreaCajonCajon As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDPasilloCajon control.
    '''</summary>
    Protected WithEvents txtIDPasilloCajon As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombre control.
    '''</summary>
    Protected WithEvents txtNombre As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblUsuario control.
    '''</summary>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cmdBodega control.
    '''</summary>
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAreaCajonCajon control.
    '''</summary>
    Protected WithEvents cmdAreaCajonCajon As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdAceptar control.
    '''</summary>
    Protected WithEvents cmdAceptar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdBorrar control.
    '''</summary>
    Protected WithEvents cmdBorrar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdRegresar control.
    '''</summary>
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdRegresar3 control.
    '''</summary>
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtIDAreaCajon control.
    '''</summary>
    Protected WithEvents txtIDAreaCajon As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreAreaCajon control.
    '''</summary>
    Protected WithEvents txtNombreAreaCajon As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDPasillo control.
    '''</summary>
    Protected WithEvents txtIDPasillo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdAreaCajon control.
    '''</summary>
    Protected WithEvents cmdAreaCajon As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
