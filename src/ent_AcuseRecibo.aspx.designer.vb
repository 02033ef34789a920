Partial Public Class ent_AcuseRecibo

    '''<summary>
    '''Control txtIDBodega.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNombreBodega.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtIDAnden.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents txtIDAnden As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNombreAnden.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents txtNombreAnden As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control DGDatos.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''Control lblSort.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control lblDesgloseFactura.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents lblDesgloseFactura As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control lblUsuario.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control cmdBodega.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdAnden.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents cmdAnden As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdRegresar2.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents cmdRegresar2 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdRegresar3.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdAcuse.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents cmdAcuse As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtIDRecepcion.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents txtIDRecepcion As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control cmdAplicaFiltro.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control texbox.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents texbox As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control cmdLiberaAnden.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents cmdLiberaAnden As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtAplicaModuloPatios.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents txtAplicaModuloPatios As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtLibera.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents txtLibera As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtIDCompania.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNombreCompania.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtProyecto.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents txtProyecto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control cmdObservacion.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para que el campo se pueda modificar, cambie la declaración del campo del archivo del diseñador, del modificador "Protected WithEvents" al modificador "Protected".
    '''</remarks>
    Protected WithEvents cmdObservacion As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
