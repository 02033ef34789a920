Option Strict On
Option Explicit On


Partial Public Class ProcesoSubmodulo

    '''<summary>
    '''  Control ddlBusqueda.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents ddlBusqueda As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''  Control txtBusqueda.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtBusqueda As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''  Control DGDatos.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''  Control lblSort.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''  Control lblUsuario.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''  Control cmdAplicaFiltro.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''  Control cmdRegresar.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''  Control cmdRegresar3.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''  Control txtIDSistema.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDSistema As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''  Control txtNombreSistema.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNombreSistema As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''  Control txtIDModulo.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDModulo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''  Control txtNombreModulo.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNombreModulo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''  Control txtIDSubmodulo.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDSubmodulo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''  Control txtNombreSubmodulo.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNombreSubmodulo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''  Control txtIDSubmoduloPadre.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDSubmoduloPadre As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''  Control txtIDModuloPadre.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDModuloPadre As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''  Control txtIDSistemaPadre.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDSistemaPadre As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''  Control txtNodoRaiz.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNodoRaiz As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''  Control txtUrl.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtUrl As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''  Control chkPaginacion.
    '''</summary>
    '''<remarks>
    '''  Campo generado automáticamente.
    '''  Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents chkPaginacion As Global.System.Web.UI.WebControls.CheckBox
End Class
