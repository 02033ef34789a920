' Runs a handheld screen that looks up what is stored at a warehouse location: the user enters a
' location number and gets a list of the sets held there, with a row count and a total piece
' count. Per-user values kept through VariablesRF_Class (URL, FormaActual, IDBodega, IDUbicacion,
' IDRol, PermisoModulo) record where the user is in the process, so a new request resumes the
' stored form. Page_Load checks permissions and either resumes or starts the process. Button
' handlers check that the screen is in sequence, validate the input and run the query. Any step
' that leaves text in lblErrorMsg sends the user to the error form, whose accept button returns to
' the stored form.
Option Strict Off
Option Explicit On
Imports System.Web.UI.MobileControls

Public Class ra_ConsultaUbicacionPallet
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Walks the request parameter keys in order and joins those that begin with "_ctl" (InStr
    ''' returning 1 means a prefix match), stopping after the key ASP.NET_SessionId is read or the
    ''' keys run out. For keys "_ctl0", "__VIEWSTATE", "_ctl1", "ASP.NET_SessionId" the result is
    ''' "_ctl0_ctl1". If no key matches, the result stays Nothing.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim i As Double = 0
        Dim strClave As String
        Dim strCadena As String

        Do
            strClave = Page.Request.Params.Keys(CInt(i))
            If InStr(strClave, "_ctl") = 1 Then
                strCadena = strCadena & strClave
            End If
            i = i + 1
        Loop While i < Page.Request.Params.Count And strClave <> "ASP.NET_SessionId"
        Return strCadena
    End Function

    ''' <summary>
    ''' Fills the list form with the sets found at the typed location in the user's stored
    ''' warehouse, and returns True only when at least one row came back. Every failure leaves its
    ''' reason in lblErrorMsg instead of throwing, so callers test both the return value and the
    ''' label.
    ''' </summary>
    Private Function _ConsultaPallet() As Boolean
        Dim txtUbicacionID As TextBox
        Dim olConjuntos As ObjectList
        Dim lblnRegistros As Label
        Dim lblnCantidadPza As Label
        Dim lblErrorMsg As Label

        Dim Variables As VariablesRF_Class
        Dim Conjunto As Conjunto_Class
        Dim Ubicacion As Ubicacion_Class
        Dim Conjuntos As DataSet
        Dim dsUbicacion As DataSet
        Dim IDBodega As Long
        Dim NumRegistros As Double


        Dim conjuntoExiste As Boolean = False


        'Controles de la forma
        txtUbicacionID = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        olConjuntos = CType(PanelConsultaProducto.Content.FindControl("olConjuntos"), ObjectList)
        lblnRegistros = CType(PanelConsultaProducto.Content.FindControl("lblnRegistros"), Label)
        lblnCantidadPza = CType(PanelConsultaProducto.Content.FindControl("lblnCantidadPza"), Label)
        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)


        'Variables y objetos
        Variables = New VariablesRF_Class
        Conjunto = New Conjunto_Class
        Ubicacion = New Ubicacion_Class
        conjuntoExiste = False


        'Obtiene la bodega en la cual esta firmado el usuario
        Variables.SeleccionaProceso(User.Identity.Name, "IDBodega")

        If Not Variables.Err And Variables.Valor <> Nothing Then
            IDBodega = CLng(Variables.Valor)


            ' Obtiene los conjuntos que se encuentran dentro de cierta ubicacion en bodega
            Conjunto.IDBodega = CInt(IDBodega)
            ' The company comes from the session value "Cia", converted through Long before
            ' Integer.
            Conjunto.IDCompania = CInt(CLng(Me.Session.Item("Cia")))
            Conjunto.IDUbicacion = CLng(txtUbicacionID.Text.Trim)
            Try
                Conjuntos = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaBuscaLocalidadConjunto)
                If Not Conjunto.Err Then
                    If Conjuntos.Tables(0).Rows.Count > 0 Then
                        olConjuntos.DataSource = Conjuntos
                        olConjuntos.DataBind()
                        lblnRegistros.Text = "Registros: " & Conjuntos.Tables(0).Rows.Count.ToString
                        Ubicacion.IDBodega = CInt(IDBodega)
                        Ubicacion.IDUbicacion = CLng(txtUbicacionID.Text.Trim)
                        ' The piece total comes from a separate count on the location, not from
                        ' summing the bound rows.
                        lblnCantidadPza.Text = "Cant Total: " & Ubicacion.CuentaPorCondicion(Ubicacion_Class.OpcionCuenta.CuentaPiezasPorUbicacion)
                        conjuntoExiste = True
                    Else
                        lblErrorMsg.Text = "La ubicación no contiene inventario en la bodega"
                    End If
                Else
                    lblErrorMsg.Text = Conjunto.ErrorStr
                End If
            Catch ex As Exception
                lblErrorMsg.Text = ex.Message
                ' Stops in the debugger only when one is attached; otherwise the message in the
                ' label is the only trace.
                If System.Diagnostics.Debugger.IsAttached Then
                    System.Diagnostics.Debugger.Break()
                End If
            End Try
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If

        Ubicacion = Nothing
        Conjunto = Nothing
        Variables = Nothing

        ' Conjuntos is still Nothing when the warehouse value was missing or Selecciona threw,
        ' hence the check before Dispose.
        If Not Conjuntos Is Nothing Then
            Conjuntos.Dispose()
            Conjuntos = Nothing
        End If

        Return conjuntoExiste
    End Function

    ''' <summary>
    ''' Confirms that the location exists in the warehouse before listing its contents. It advances
    ''' the stored FormaActual to the list form only when the listing succeeded and left no error
    ''' text, so the stored step never points to an empty list.
    ''' </summary>
    Private Sub _ConsultaUbicacion()
        Dim txtUbicacionID As TextBox
        Dim lblErrorMsg As Label
        Dim Variables As VariablesRF_Class
        Dim Ubic As Ubicacion_Class
        Dim IDBodega As Long

        'Controles de la forma
        txtUbicacionID = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        'Variables y objetos
        Variables = New VariablesRF_Class
        Ubic = New Ubicacion_Class

        'Obtiene la bodega en la cual esta firmado el usuario
        Variables.SeleccionaProceso(User.Identity.Name, "IDBodega")

        If Not Variables.Err And Variables.Valor <> Nothing Then
            IDBodega = CLng(Variables.Valor)
            Ubic.IDBodega = CInt(IDBodega)
            Ubic.IDUbicacion = CLng(txtUbicacionID.Text.Trim)
            Ubic.SeleccionaProceso()
            If Not Ubic.Err Then
                If _ConsultaPallet() Then
                    ' In Visual Basic an empty string compares equal to Nothing, so this is true
                    ' for both "" and an unset label.
                    If lblErrorMsg.Text = Nothing Then
                        Variables.Escribe(User.Identity.Name, "FormaActual", "frmConsultaConjunto")
                        _ActivaForma("frmConsultaConjunto")
                    End If
                End If
            Else
                lblErrorMsg.Text = Ubic.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If

        Ubic = Nothing
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Checks that the typed location is present and numeric, and stores it as IDUbicacion so that
    ''' Page_Load can rebuild the list on a later request. Returns False with a message in
    ''' lblErrorMsg otherwise.
    ''' </summary>
    Private Function _ValidaUbicacion() As Boolean
        Dim txtUbicacionID As TextBox
        Dim lblErrorMsg As Label
        Dim Variables As VariablesRF_Class
        Dim Correcto As Boolean

        txtUbicacionID = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Variables = New VariablesRF_Class
        Correcto = False

        If Trim(txtUbicacionID.Text) <> Nothing Then
            ' Long.TryParse rejects decimals and values beyond the Long range, so the later CLng
            ' receives a whole number that fits.
            Dim lngUbicacion As Long
            If Long.TryParse(Trim(txtUbicacionID.Text), lngUbicacion) Then
                Correcto = True
                Variables.Escribe(User.Identity.Name, "IDUbicacion", Trim(txtUbicacionID.Text))
            Else
                lblErrorMsg.Text = "La ubicación debe ser un valor numérico"
            End If
        Else
            lblErrorMsg.Text = "Falta la ubicación"
        End If

        Variables = Nothing
        Return Correcto
    End Function

    ''' <summary>
    ''' Guards against out-of-sequence posts, such as those from the browser's back button. It
    ''' passes only when the user's stored URL is this page and the stored FormaActual equals the
    ''' form that posted. Either mismatch gives the same message.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim Variables As VariablesRF_Class
        Dim lblErrorMsg As Label
        Dim Correcto As Boolean

        'Recupera el control de error de la forma
        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        'Instancia a las variables
        Variables = New VariablesRF_Class


        'Valida pagina, sesion, y flujo correcto
        If Variables.ObtieneValor(User.Identity.Name, "URL") = "/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionPallet.aspx" Then
            Variables.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If _pantalla <> Variables.Valor Then
                lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. " & _
                                   "Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                Correcto = False
            Else
                Correcto = True
            End If
        Else
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. " & _
                               "Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            Correcto = False
        End If

        Variables = Nothing
        Return Correcto
    End Function

    ''' <summary>
    ''' After an error is acknowledged, returns to the stored form if the stored URL is this page,
    ''' or redirects to the page of the unfinished process. An empty FormaActual reaches the default
    ''' case of _ActivaForma, which shows the selection form.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim stURL As String
        Dim Variables As VariablesRF_Class

        'Inicializa las variables
        Variables = New VariablesRF_Class
        stURL = Variables.ObtieneValor(User.Identity.Name, "URL")

        If stURL = "/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionPallet.aspx" Then
            Variables.SeleccionaProceso(User.Identity.Name, "FormaActual")
            _ActivaForma(Variables.Valor)
        Else
            RedirectToMobilePage(stURL)
        End If

        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Deletes every stored variable for the user before leaving, so the next visit finds no
    ''' FormaActual and starts over through _UsuarioBodega.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim Variables As VariablesRF_Class


        ' Crea las variables para eliminar las variables del proceso
        Variables = New VariablesRF_Class
        Variables.IDUsuario = User.Identity.Name
        Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Consulta")
    End Sub

    Private Sub _ActivafrmDatosConjunto()
        Dim olConjuntos As ObjectList
        Dim lblErrorMsg As Label

        'Recupera los controles de situacion para el manejo de errores
        olConjuntos = CType(PanelConsultaProducto.Content.FindControl("olConjuntos"), ObjectList)
        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        'Establece el texto de error
        lblErrorMsg.Text = Nothing

        ' olConjuntos is not rebound here; the list shows whatever _ConsultaPallet bound earlier
        ' in the same request.
        ActiveForm = frmConsultaConjunto
    End Sub

    Private Sub _ActivafrmSeleccionUbicacion()
        Dim txtUbicacionID As TextBox
        Dim lblErrorMsg As Label

        'Recupera los controles de la pantalla y limpia los valores
        txtUbicacionID = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        txtUbicacionID.Text = Nothing
        lblErrorMsg.Text = Nothing

        ' The textbox and error text are cleared first, so each return to this form starts with
        ' empty input.
        ActiveForm = frmSeleccionUbicacion
    End Sub
    ''' <summary>
    ''' Maps a stored or requested form name to its activation routine. "frmMenu" leaves the page
    ''' after clearing state, and any unknown or empty name falls back to the location selection
    ''' form.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)

        Select Case NombreForma
            Case "frmSeleccionUbicacion"
                Call _ActivafrmSeleccionUbicacion()
            Case "frmConsultaConjunto"
                Call _ActivafrmDatosConjunto()
            Case "frmMenu"
                Call _MenuPrincipal()
            Case "frmError"
                ActiveForm = frmError
            Case "frmNoAcceso"
                ActiveForm = frmNoAcceso
            Case Else
                Call _ActivafrmSeleccionUbicacion()
        End Select
    End Sub

    ''' <summary>
    ''' Looks up the warehouses assigned to the user and stores the warehouse as IDBodega. It
    ''' accepts only a result of exactly one row; any other count, zero included, takes the
    ''' configuration error branch. It then syncs the role both ways: a missing session role is
    ''' loaded from the stored IDRol, and an existing one is written to the store.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean
        Dim lblErrorMsg As Label
        Dim Variables As VariablesRF_Class
        Dim UsuarioBodega As UsuarioBodegaCompania_Class
        Dim dsUsuarioBodega As DataSet
        Dim stUsuario As String
        Dim Correcto As Boolean
        Dim IDBodega As Long

        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Variables = New VariablesRF_Class
        UsuarioBodega = New UsuarioBodegaCompania_Class
        stUsuario = User.Identity.Name
        Correcto = True

        lblErrorMsg.Text = Nothing
        UsuarioBodega.IDUsuario = stUsuario
        dsUsuarioBodega = UsuarioBodega.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not UsuarioBodega.Err Then
            If dsUsuarioBodega.Tables(0).Rows.Count = 1 Then

                'Extrae el valor de la bodega y valida el rol del usuario para establecerlo en la plataforma LORSANIX
                IDBodega = CLng(dsUsuarioBodega.Tables(0).Rows(0).Item("IDBodega"))
                Variables.Escribe(User.Identity.Name, "IDBodega", IDBodega.ToString)

                'Obtiene el rol del usuario
                If Session.Item("Rol") = Nothing Then
                    Variables.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not Variables.Err Then
                        Session.Item("Rol") = CLng(Variables.Valor)
                    Else
                        Correcto = False
                    End If
                Else
                    Variables.Escribe(User.Identity.Name, "IDRol", Session.Item("Rol").ToString)
                End If

                If Not Correcto Then
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                Correcto = False
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            Correcto = False
            lblErrorMsg.Text = UsuarioBodega.ErrorStr
        End If

        'Destruye las variables creadas
        UsuarioBodega = Nothing
        Variables = Nothing
        If Not dsUsuarioBodega Is Nothing Then
            dsUsuarioBodega.Dispose()
            dsUsuarioBodega = Nothing
        End If

        Return Correcto
    End Function

    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim lblMsgAcceso As Label
        Dim Seguridad As Seguridad_Class
        Dim Variables As VariablesRF_Class
        Dim Permiso As Boolean

        lblMsgAcceso = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)

        Seguridad = New Seguridad_Class
        Variables = New VariablesRF_Class
        Permiso = False

        ' The result is also recorded as PermisoModulo ("SI" or "NO"), and lblMsgAcceso gets the
        ' denial text for the no-access form.
        If Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 8, 31, 1) = False Then
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            ' InicioProceso is True from Page_Load; the longer message is only for a call made
            ' partway through the process.
            If Not InicioProceso Then
                lblMsgAcceso.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Session.Item("IDRol") + " y el usuario " + User.Identity.Name
                lblMsgAcceso.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            Variables.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            Variables.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            Permiso = True
        End If
        Variables = Nothing
        Return Permiso
    End Function

    ''' <summary>
    ''' Public entry point so other code can switch this page's form through the same dispatch.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Returns to the query menu without deleting the stored variables, unlike _MenuPrincipal.
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Consulta")
    End Sub

    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _ErrorResume()
    End Sub

    ''' <summary>
    ''' Moves the stored FormaActual back to the selection form before switching, so the next
    ''' _ValidaForma("frmSeleccionUbicacion") check passes.
    ''' </summary>
    Public Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As VariablesRF_Class

        Variables = New VariablesRF_Class
        Variables.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
        _ActivaForma("frmSeleccionUbicacion")
    End Sub

    Public Sub cmdAceptaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label

        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        ' Runs in order: sequence check, input validation, then lookup. A failed step skips the
        ' rest, and non-empty error text after the lookup switches to the error form.
        If _ValidaForma("frmSeleccionUbicacion") Then
            If _ValidaUbicacion() Then
                _ConsultaUbicacion()
                If lblErrorMsg.Text <> Nothing Then
                    _ActivaForma("frmError")
                End If
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    Public Sub cmdCancelaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If _ValidaForma("frmSeleccionUbicacion") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If

    End Sub

    ''' <summary>
    ''' All routing happens only on the first request; postbacks are handled by the button events.
    ''' The style is still applied to the active form on every request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'El primer panel debe de activarse durante el evento load
        'y si ya tiene un usuario firmado y en que bodega esta
        Dim Variables As VariablesRF_Class

        Variables = New VariablesRF_Class

        If Not Page.IsPostBack Then
            ' If the user's stored URL names another page, an unfinished process there takes
            ' priority and the user is sent back to it.
            If _ValidaPermisos(True) Then
                Variables.SeleccionaProceso(User.Identity.Name, "URL")
                If Not Variables.Err And Variables.Valor <> Nothing Then
                    If Variables.Valor <> "/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionPallet.aspx" Then
                        RedirectToMobilePage(Variables.Valor)
                    End If
                End If
                Variables.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionPallet.aspx")

                ' Llama a las variables necesarias para poder continuar
                Variables.SeleccionaProceso(User.Identity.Name, "FormaActual")
                ' A stored FormaActual means the user is resuming; an error reading it is treated
                ' as the start of a new process.
                If Not Variables.Err Then
                    Dim stForma As String = Variables.Valor
                    ' The list screen is rebuilt from the stored location, since a new request has no bound data.
                    If stForma = "frmConsultaConjunto" Then
                        CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox).Text = Variables.ObtieneValor(User.Identity.Name, "IDUbicacion")
                        _ConsultaPallet()
                    End If
                    _ActivaForma(stForma)
                Else
                    ' A failure stores "frmMenu" as the current form, so acknowledging the error
                    ' leaves the page through _MenuPrincipal and clears the state.
                    If Not _UsuarioBodega() Then
                        'Llena las variables de la pantalla
                        Variables.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    Else
                        'Llena las variables de la pantalla
                        Variables.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                        _ActivaForma("frmSeleccionUbicacion")
                    End If
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If

        Variables = Nothing

        AsignaEstiloRF(ActiveForm)

    End Sub

    ''' <summary>
    ''' An expired view state sends the user to the timeout page instead of continuing the postback.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)

        ' Redirecciona la pagina hacia la pantalla apropiada
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")

    End Sub

End Class
