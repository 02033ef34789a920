Option Strict On
Option Explicit On

Partial Public Class Zona

    Protected WithEvents ddlBusqueda As Global.System.Web.UI.WebControls.DropDownList

    Protected WithEvents txtBusqueda As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid

    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label

    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents cmdAlta As Global.System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents chkPaginacion As Global.System.Web.UI.WebControls.CheckBox
End Class
