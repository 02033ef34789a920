''' <summary>
''' Page for one configuration record. A query string IDSistema of "0" means add, any other value
''' means edit that record, and Detalle=SI shows it read-only. Permissions are checked again on
''' every request, postbacks included.
''' </summary>
Public Class ConfiguracionSistema_ABC
    Inherits System.Web.UI.Page

    'Marcador de posición requerido por el Diseñador de Web Forms
    Private designerPlaceholderDeclaration As System.Object

    '''<summary>
    ''' (Métodos Privados) - Inicialización requerida por el Diseñador de Web Forms
    '''</summary>
    '''
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '''<summary>
    ''' (Métodos Privados) - Procedimiento para detectar el evento Init del Formulario
    '''</summary>
    '''
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init

        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()

    End Sub

    'Private (cmdBorrar_ServerClick)
    '''<summary>
    ''' (Métodos Privados) - Elimina la informacion y produce un mensaje en la página
    '''</summary>
    '''
    Private Sub Elimina()

        'Objeto de tipo ConfiguracionSistema
        Dim _ConfiguracionSistema As New ConfiguracionSistema_Class

        'Se asignan los valores
        _ConfiguracionSistema.IDSistema = Page.Request.QueryString.Get("IDSistema")

        'Se elimina
        _ConfiguracionSistema.Elimina()

        'Si hubo un error
        If _ConfiguracionSistema.Err Then

            'Se despliega el error en pantalla
            Common_Class.DisplayError(Me, _ConfiguracionSistema.ErrorStr)

        Else

            'Se despliega el mensaje en pantalla
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")

            'Regresa al Tab de Busqueda
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionSistema.aspx")

        End If

        'Destruye el objeto
        _ConfiguracionSistema = Nothing

    End Sub

    'Private (cmdAceptar_ServerClick)
    '''<summary>
    ''' (Métodos Privados) - Inicializa las cajas de la página
    '''</summary>
    '''
    Private Sub Inicializa()

        'Se limpia la informacion
        txtIDSistema.Text = Nothing
        ' This runs only after a successful add, leaving the form blank for another new record.
        ' The ID box is cleared as well.
        txtNombreSistema.Text = Nothing
        txtDiasVigenciaPassword.Text = Nothing
        txtAnioInicioCalendario.Text = Nothing
        txtMaxAnioCalendario.Text = Nothing
        txtPaginacionMinima1.Text = Nothing
        txtPaginacionMinima2.Text = Nothing
        txtPaginacionMaxima.Text = Nothing
        txtNumeroDecimales.Text = Nothing
        ' Index 1 selects the second entry that LlenaCombos puts in the combo, rather than
        ' clearing the selection. The combo needs at least two items.
        ddlMenuAyuda.SelectedIndex = 1
        txtTiempoProcesadorAutomatico.Text = Nothing
        txtTiempoDepuradorResurtido.Text = Nothing
        txtSemaforoProcesadorAutomatico.Text = Nothing
        txtTiempoTareasSurtidoAutomatico.Text = Nothing
        ' Same rule as the help-menu combo above: index 1, at least two items.
        ddlDepuraResurtidoConSurtido.SelectedIndex = 1
        txtHora.Text = Nothing
        txtMinuto.Text = Nothing
        txtSegundo.Text = Nothing
        txtRutaEtiqueta.Text = Nothing
        txtRutaTipoTransporte.Text = Nothing
        txtArchivoTipoTransporte.Text = Nothing
        txtRutaConfigInterfaz.Text = Nothing
        txtProyecto.Text = Nothing
        txtServidorSMTP.Text = Nothing
        txtPuertoSMTP.Text = Nothing
        txtUsuarioSMTP.Text = Nothing
        txtPasswordSMTP.Text = Nothing
        txtCorreoElectronico.Text = Nothing


    End Sub

    'Private (cmdAceptar_ServerClick)
    '''<summary>
    ''' (Métodos Privados) - Asigna las propiedades del objeto ConfiguracionSistema ala informacion de la página
    '''</summary>
    '''
    Private Sub AsignaPropiedades(ByVal _ConfiguracionSistema As ConfiguracionSistema_Class)

        'Se asignan los valores
        _ConfiguracionSistema.DiasVigenciaPassword = CInt(txtDiasVigenciaPassword.Text)
        ' Every numeric box goes through CInt or CDbl before anything is saved, so one empty or
        ' non-numeric box throws and nothing is stored. CInt rounds half to even, so "2.5" becomes
        ' 2 and "3.5" becomes 4. Parsing follows the current culture.
        _ConfiguracionSistema.AnioInicioCalendario = CInt(txtAnioInicioCalendario.Text)
        _ConfiguracionSistema.MaxAnioCalendario = CInt(txtMaxAnioCalendario.Text)
        _ConfiguracionSistema.PaginacionMinima1 = CInt(txtPaginacionMinima1.Text)
        _ConfiguracionSistema.PaginacionMinima2 = CInt(txtPaginacionMinima2.Text)
        _ConfiguracionSistema.PaginacionMaxima = CInt(txtPaginacionMaxima.Text)
        _ConfiguracionSistema.NumeroDecimales = CInt(txtNumeroDecimales.Text)
        _ConfiguracionSistema.MenuAyuda = Trim(ddlMenuAyuda.SelectedValue)
        ' CDbl keeps fractions, so these timers accept values such as 1.5, while the other numeric
        ' fields are whole numbers.
        _ConfiguracionSistema.TiempoProcesadorAutomatico = CDbl(txtTiempoProcesadorAutomatico.Text)
        _ConfiguracionSistema.TiempoDepuradorResurtido = CDbl(txtTiempoDepuradorResurtido.Text)
        _ConfiguracionSistema.SemaforoProcesadorAutomatico = CInt(txtSemaforoProcesadorAutomatico.Text)
        _ConfiguracionSistema.TiempoTareasSurtidoAutomatico = CDbl(txtTiempoTareasSurtidoAutomatico.Text)
        _ConfiguracionSistema.DepuraResurtidoConSurtido = Trim(ddlDepuraResurtidoConSurtido.SelectedValue)
        ' Only the time of day is kept from the three boxes; the date part is always today's date
        ' when saving. For example, 23, 5 and 0 give today at 23:05:00. Empty or non-numeric text
        ' makes CInt throw, and an hour outside 0-23 or a minute or second outside 0-59 makes the
        ' DateTime constructor throw.
        _ConfiguracionSistema.HoraCancelacionVencidos = New System.DateTime(Now.Year, Now.Month, Now.Day, CInt(txtHora.Text), CInt(txtMinuto.Text), CInt(txtSegundo.Text))
        _ConfiguracionSistema.RutaEtiqueta = txtRutaEtiqueta.Text
        _ConfiguracionSistema.RutaTipoTransporte = txtRutaTipoTransporte.Text
        _ConfiguracionSistema.ArchivoTipoTransporte = txtArchivoTipoTransporte.Text
        _ConfiguracionSistema.RutaInterfazConfig = txtRutaConfigInterfaz.Text
        _ConfiguracionSistema.Proyecto = txtProyecto.Text
        _ConfiguracionSistema.ServidorSMTP = txtServidorSMTP.Text
        ' The port is passed on as text without conversion, so it is not checked here.
        _ConfiguracionSistema.PuertoSMTP = txtPuertoSMTP.Text
        _ConfiguracionSistema.UsuarioSMTP = txtUsuarioSMTP.Text
        ' An empty value here on edit is replaced below with the stored password.
        _ConfiguracionSistema.PasswordSMTP = txtPasswordSMTP.Text
        _ConfiguracionSistema.CorreoElectronico = txtCorreoElectronico.Text
    End Sub

    'Private (cmdAceptar_ServerClick)
    '''<summary>
    ''' (Métodos Privados) - Actualiza o agrega la informacion y produce un mensaje en la página
    '''</summary>
    '''
    Private Sub Actualiza()

        'Objeto de tipo ConfiguracionSistema
        Dim _ConfiguracionSistema As New ConfiguracionSistema_Class

        'Se llama el procedimiento
        AsignaPropiedades(_ConfiguracionSistema)

        'Se determina si se desea Actualizar o Agregar
        If Page.Request.QueryString.Get("IDSistema") = "0" Then

            'Se agrega la informacion
            _ConfiguracionSistema.IDSistema = CInt(txtIDSistema.Text)
            ' When adding, the ID comes from the typed box rather than the query string. CInt
            ' throws on empty or non-numeric text.
            _ConfiguracionSistema.Agrega()

        Else

            'Se actualiza la informacion
            _ConfiguracionSistema.IDSistema = Page.Request.QueryString.Get("IDSistema")

            'Si no se capturó una nueva contraseña SMTP se conserva la registrada
            If String.IsNullOrEmpty(txtPasswordSMTP.Text) Then
                ' The box was left empty, so the record is read again and its stored password is
                ' copied over. If that read reports an error, the property keeps the empty text
                ' from the box and Modifica still runs with it.
                Dim _Registrada As New ConfiguracionSistema_Class
                _Registrada.IDSistema = Page.Request.QueryString.Get("IDSistema")
                _Registrada.SeleccionaProceso()
                If Not _Registrada.Err Then
                    _ConfiguracionSistema.PasswordSMTP = _Registrada.PasswordSMTP
                End If
                _Registrada = Nothing
            End If

            ' The record is identified by the query string ID and not by the ID box, which
            ' InhabilitaModifica makes non-editable.
            _ConfiguracionSistema.Modifica()

        End If

        'Si hubo un error
        If _ConfiguracionSistema.Err Then

            'Se despliega el error en pantalla
            Common_Class.DisplayError(Me, _ConfiguracionSistema.ErrorStr)

        Else

            'Se determina si se desea Actualizar o Agregar
            If Page.Request.QueryString.Get("IDSistema") = "0" Then

                'Se despliega el mensaje en pantalla
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")

                'Se incializan las cajas
                Inicializa()
            Else

                'Se despliega el mensaje en pantalla
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")

                'Regresa al Tab de Busqueda
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionSistema.aspx")

            End If
        End If

        'Destruye el objeto
        _ConfiguracionSistema = Nothing

    End Sub

    'Private (refreshCampos)
    '''<summary>
    ''' (Métodos Privados) - Asigna las propiedades de la informacion ala página
    '''</summary>
    '''
    Private Sub AsignaControles(ByVal _ConfiguracionSistema As ConfiguracionSistema_Class)

        'Asigna los valores a los controles
        txtIDSistema.Text() = _ConfiguracionSistema.IDSistema
        ' Numbers are put into the boxes through implicit conversion to text, which uses the
        ' current culture. They parse back through CInt and CDbl under the same culture.
        txtNombreSistema.Text() = _ConfiguracionSistema.NombreSistema
        txtDiasVigenciaPassword.Text() = _ConfiguracionSistema.DiasVigenciaPassword
        txtAnioInicioCalendario.Text = _ConfiguracionSistema.AnioInicioCalendario
        txtMaxAnioCalendario.Text = _ConfiguracionSistema.MaxAnioCalendario
        txtPaginacionMinima1.Text = _ConfiguracionSistema.PaginacionMinima1
        txtPaginacionMinima2.Text = _ConfiguracionSistema.PaginacionMinima2
        txtPaginacionMaxima.Text = _ConfiguracionSistema.PaginacionMaxima
        txtNumeroDecimales.Text = _ConfiguracionSistema.NumeroDecimales
        ddlMenuAyuda.SelectedIndex = Common_Class.BuscaEnCombo(ddlMenuAyuda, _ConfiguracionSistema.MenuAyuda)
        txtTiempoProcesadorAutomatico.Text = _ConfiguracionSistema.TiempoProcesadorAutomatico
        txtTiempoDepuradorResurtido.Text = _ConfiguracionSistema.TiempoDepuradorResurtido
        txtSemaforoProcesadorAutomatico.Text = _ConfiguracionSistema.SemaforoProcesadorAutomatico
        txtTiempoTareasSurtidoAutomatico.Text = _ConfiguracionSistema.TiempoTareasSurtidoAutomatico
        ddlDepuraResurtidoConSurtido.SelectedIndex = Common_Class.BuscaEnCombo(ddlDepuraResurtidoConSurtido, _ConfiguracionSistema.DepuraResurtidoConSurtido)
        ' Only hour, minute and second are shown, so the stored date part is lost and rebuilt as
        ' today's date on the next save.
        txtHora.Text = _ConfiguracionSistema.HoraCancelacionVencidos.Hour.ToString
        txtMinuto.Text = _ConfiguracionSistema.HoraCancelacionVencidos.Minute.ToString
        txtSegundo.Text = _ConfiguracionSistema.HoraCancelacionVencidos.Second.ToString
        txtRutaEtiqueta.Text = _ConfiguracionSistema.RutaEtiqueta
        txtRutaTipoTransporte.Text = _ConfiguracionSistema.RutaTipoTransporte
        txtArchivoTipoTransporte.Text = _ConfiguracionSistema.ArchivoTipoTransporte
        txtRutaConfigInterfaz.Text = _ConfiguracionSistema.RutaInterfazConfig
        txtProyecto.Text = _ConfiguracionSistema.Proyecto
        txtServidorSMTP.Text = _ConfiguracionSistema.ServidorSMTP
        txtPuertoSMTP.Text = _ConfiguracionSistema.PuertoSMTP
        txtUsuarioSMTP.Text = _ConfiguracionSistema.UsuarioSMTP
        ' The stored SMTP password is never written back into the page. An empty box on save means
        ' keep the one already recorded (see Actualiza), so this line and that check must change
        ' together.
        txtPasswordSMTP.Text = Nothing
        txtCorreoElectronico.Text = _ConfiguracionSistema.CorreoElectronico

    End Sub

    'Private (Page_Load)
    '''<summary>
    ''' (Métodos Privados) - Se llena las cajas con los datos recuperados
    '''</summary>
    '''
    Private Sub refreshCampos()

        'Se crea un objeto de tipo Sistema
        Dim _ConfiguracionSistema As New ConfiguracionSistema_Class

        'Se asignan los valores
        _ConfiguracionSistema.IDSistema = Page.Request.QueryString.Get("IDSistema")

        'Se ejecuta la funcion
        _ConfiguracionSistema.SeleccionaProceso()

        'Si hubo error
        If _ConfiguracionSistema.Err Then

            'Se despliega el error en pantalla
            Common_Class.DisplayError(Me, _ConfiguracionSistema.ErrorStr)
        Else

            'Se asignan los valores a los controles
            AsignaControles(_ConfiguracionSistema)
        End If

        'Se destruye el objeto
        _ConfiguracionSistema = Nothing

    End Sub

    'Private (Page_Load)
    '''<summary>
    ''' (Métodos Privados) - Se llena el combo
    '''</summary>
    '''
    Private Sub LlenaCombos()

        'Se llenan los combos de Si/No
        Common_Class.LlenacomboSN(ddlMenuAyuda, "NO")
        ' Both combos are filled before refreshCampos in Page_Load, so the stored values can be
        ' found and selected in them.
        Common_Class.LlenacomboSN(ddlDepuraResurtidoConSurtido, "NO")

    End Sub

    'Private (Page_Load)
    '''<summary>
    ''' (Métodos Privados) - Procedimiento para deshabilitar los controles del detalle
    '''</summary>
    '''
    Private Sub InhabilitaDetalle()

        'Se deshabilitan los controles
        cmdAceptar.Visible = False
        ' This runs after ValidaPermisos in the same request, so in detail view the buttons stay
        ' hidden whatever the role allows.
        cmdBorrar.Visible = False
        ' Only the help combo and the two buttons are locked here. The text boxes stay as they
        ' are.
        ddlMenuAyuda.Enabled = False
    End Sub

    'Private (Page_Load)
    '''<summary>
    ''' (Métodos Privados) - Procedimiento para deshabilitar los controles de modificar
    '''</summary>
    '''
    Private Sub InhabilitaModifica()

        'Se habilitan los controles
        cmdBorrar.Disabled = False

        'Se inhabilitan los siguientes controles
        Common_Class.NoEditable(txtIDSistema)

        'Si se trata de una consulta entonces
        If Page.Request.QueryString.Get("Detalle") = "SI" Then

            'Se deshabilitan los controles
            InhabilitaDetalle()

        End If

    End Sub

    'Private (Page_Load)
    '''<summary>
    ''' (Métodos Privados) - Procedimiento para validar los permisos del modulo
    '''</summary>
    '''
    Private Sub ValidaPermisos()

        'Objeto de Seguridad
        Dim _Seguridad As New Seguridad_Class

        'hay PostBack?
        If Page.IsPostBack Then

            'Se elimina la cookie
            _Seguridad.EliminaCookie(Page)

        End If

        'Si no tiene permisos de acceso
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 56) Then

            'Se redirecciona a la página de Acceso Invalido
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")

        Else

            'Si la pagina fue accesada desde una nueva entonces
            If Page.Request.QueryString.Get("IDSistema") <> "0" Then

                'Se habilita el botón aceptar según el permiso de modificar
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 56, SECURITY.UPDATE)

            Else

                'Se habilita el botón aceptar según el permiso de agregar
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 56, SECURITY.INSERT)

            End If

            'Se habilita el botón Borrar
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 56, SECURITY.DELETE)

        End If

        'Se destruye del objeto
        _Seguridad = Nothing

    End Sub

    'Private (Page_Load)
    '''<summary>
    ''' (Métodos Privados) - Procedimiento para detectar el evento Load del Formulario
    '''</summary>
    '''
    '''<param name="sender">
    ''' Objeto fuente del evento -  [in] Automático
    ''' [OBJECT-OPCIONAL False]
    ''']
    '''</param>
    '''
    ''' e Argumento del evento
    '''</param>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        'Se llama el procedimiento para validar los permisos del modulo
        ValidaPermisos()

        'Se determina si la página se cargó la primera vez
        If Not Page.IsPostBack Then

            'Se obtiene el usuario de la red
            lblUsuario.Text() = User.Identity.Name

            'Se llaman los procedimientos de apertura
            LlenaCombos()

            'Si la pagina fue accesada desde una nueva entonces
            If Page.Request.QueryString.Get("IDSistema") <> "0" Then

                'Se cambia el texto
                cmdAceptar.Value = "Modificar"

                'Se llama el procedimiento para inhabilitar los campos de modificar
                InhabilitaModifica()

                'Se llenan los campos por default al modificar
                refreshCampos()
            End If

        End If

    End Sub

    'Private (Page.Load Event)
    '''<summary>
    ''' (Métodos Privados) - Procedimiento para el Evento Click del Comando Aceptar
    '''</summary>
    '''
    '''<param name="sender">
    ''' Objeto fuente del evento -  [in] Automático
    ''' [OBJECT-OPCIONAL False]
    ''']
    '''</param>
    '''
    ''' e Argumento del evento
    '''</param>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        ' On postback Page_Load reruns the permission check but does not reload the fields, so the
        ' values posted by the user reach Actualiza unchanged.
        Actualiza()

    End Sub

    'Private (Page.Load Event)
    '''<summary>
    ''' (Métodos Privados) - Procedimiento para el Evento Click del Comando Borrar
    '''</summary>
    '''
    '''<param name="sender">
    ''' Objeto fuente del evento -  [in] Automático
    ''' [OBJECT-OPCIONAL False]
    ''']
    '''</param>
    '''
    ''' e Argumento del evento
    '''</param>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick

        'Se eliminan los datos
        Elimina()

    End Sub

End Class
