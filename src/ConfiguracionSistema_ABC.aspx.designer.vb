Partial Public Class ConfiguracionSistema_ABC

    '''<summary>
    '''Control lblUsuario.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control cmdAceptar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdAceptar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdBorrar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdBorrar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdRegresar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdRegresar3.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtIDSistema.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDSistema As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNombreSistema.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNombreSistema As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control cmdSistema.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdSistema As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtDiasVigenciaPassword.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtDiasVigenciaPassword As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control ddlMenuAyuda.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents ddlMenuAyuda As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Control txtAnioInicioCalendario.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtAnioInicioCalendario As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtMaxAnioCalendario.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtMaxAnioCalendario As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtPaginacionMinima1.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtPaginacionMinima1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtPaginacionMinima2.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtPaginacionMinima2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNumeroDecimales.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNumeroDecimales As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtPaginacionMaxima.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtPaginacionMaxima As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtTiempoProcesadorAutomatico.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtTiempoProcesadorAutomatico As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtTiempoDepuradorResurtido.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtTiempoDepuradorResurtido As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtSemaforoProcesadorAutomatico.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtSemaforoProcesadorAutomatico As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtTiempoTareasSurtidoAutomatico.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtTiempoTareasSurtidoAutomatico As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtHora.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtHora As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtMinuto.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtMinuto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtSegundo.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtSegundo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtRutaEtiqueta.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtRutaEtiqueta As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtRutaTipoTransporte.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtRutaTipoTransporte As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtArchivoTipoTransporte.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtArchivoTipoTransporte As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtRutaConfigInterfaz.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtRutaConfigInterfaz As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtProyecto.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtProyecto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtServidorSMTP.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtServidorSMTP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtPuertoSMTP.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtPuertoSMTP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtUsuarioSMTP.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtUsuarioSMTP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtPasswordSMTP.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtPasswordSMTP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtCorreoElectronico.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtCorreoElectronico As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control ddlDepuraResurtidoConSurtido.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Modificar para mover la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents ddlDepuraResurtidoConSurtido As Global.System.Web.UI.WebControls.DropDownList
End Class
