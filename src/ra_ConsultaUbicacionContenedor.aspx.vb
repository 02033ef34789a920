''' <summary>
''' A mobile page where a user enters a warehouse location number, sees the containers stored there,
''' and then picks one to list the sets inside it. Progress is kept per user through
''' VariablesRF_Class keys: "URL" names the page that owns the running process, "FormaActual" the
''' form that should be showing, and "IDBodega", "IDUbicacion" and "IDContenedor" carry the chosen
''' values between postbacks. Page_Load checks permissions and then either resumes the stored form
''' or records the user's single warehouse and opens location entry. Button handlers first confirm
''' with _ValidaForma that the form they belong to is the recorded one, and each failing step writes
''' into the shared lblErrorMsg label. Callers then test that label to decide whether to switch to
''' frmError, and _ActivaForma is the one place that turns a form name into an active form.
''' </summary>
Public Class ra_conusltaUbicacionContenedor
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
    ''' Built again by Page_Load on every request and added to the container list by addCommand; its
    ''' command name "Seleccionar" is the value olContenedores_command tests for.
    ''' </summary>
    Public cmdSelContenedor As System.Web.UI.MobileControls.ObjectListCommand

    ''' <summary>
    ''' Concatenates the names of request parameters that begin with "_ctl", reading keys in order
    ''' until it has handled the key "ASP.NET_SessionId" or has run out of keys; flujo starts as
    ''' Nothing, and VB string + treats Nothing as empty, so the result stays Nothing when no name
    ''' matches.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim index As Double
        Dim clave, flujo As String

        index = 0

        Do
            clave = Page.Request.Params.Keys.Item(index)
            ' InStr is 1-based and returns 1 only when the name starts with "_ctl": "_ctl0:txt" is
            ' appended, while "x_ctl0" gives 2 and is skipped.
            If InStr(clave, "_ctl") = 1 Then
                flujo = flujo + clave
            End If
            ' The loop test runs after this step, so the "ASP.NET_SessionId" key is itself checked
            ' before the loop stops, and keys after it are never read.
            index = index + 1

        Loop While (index < Page.Request.Params.Count) And clave <> "ASP.NET_SessionId"
        Return flujo
    End Function

    ''' <summary>
    ''' Lists the sets for the stored warehouse, the location typed on the selection form and the
    ''' container saved by olContenedores_command, binding them to olConjuntos; returns True only
    ''' when at least one row comes back, and every other path leaves its reason in lblErrorMsg.
    ''' </summary>
    Private Function _ConsultaPallet() As Boolean
        Dim txtUbicacion As System.Web.UI.MobileControls.TextBox
        Dim olConj As System.Web.UI.MobileControls.ObjectList
        Dim lblMsg As System.Web.UI.MobileControls.Label
        Dim lblCantMsg As System.Web.UI.MobileControls.Label
        Dim Variables As New VariablesRF_Class
        Dim Conjunto As New Conjunto_Class
        Dim Bodega As Long
        Dim dsData As DataSet
        Dim Cantidad As Double
        Dim ConsultaPallet As Boolean = False
        txtUbicacion = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        olConj = PanelConsultaProducto.Content.FindControl("olConjuntos")
        lblMsg = PanelError.Content.FindControl("lblErrorMsg")
        lblCantMsg = PanelConsultaProducto.Content.FindControl("lblConjuntos")
        ' Loads the "IDBodega" value that _UsuarioBodega wrote into Variables.Valor; Err or an
        ' empty value means no warehouse was recorded for this user.
        Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If Not Variables.Err And Variables.Valor <> Nothing Then
            Bodega = Variables.Valor
            Conjunto.IDBodega = Bodega
            Conjunto.IDCompania = CLng(Session.Item("Cia"))
            ' This conversion sits outside the Try, so text that is not a number raises out of the
            ' function instead of ending up in lblErrorMsg.
            Conjunto.IDUbicacion = CType(txtUbicacion.Text.Trim, Long)
            ' The first field of the list item the user selected, trimmed and stored by
            ' olContenedores_command.
            Conjunto.IDContenedor = Variables.ObtieneValor(Me.User.Identity.Name, "IDContenedor")
            Try
                dsData = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaBuscaLocalidadConjunto)
                If Not Conjunto.Err Then
                    ' The row count drives both the label and the return value: three rows give
                    ' "Conjuntos : 3" and True, while zero rows give the empty-location message
                    ' and False.
                    Cantidad = dsData.Tables(0).Rows.Count
                    If Cantidad > 0 Then
                        lblCantMsg.Text = "Conjuntos : " & Cantidad
                        olConj.DataSource = dsData
                        olConj.DataBind()
                        ConsultaPallet = True
                    Else
                        lblMsg.Text = "La ubicación no contiene inventario en la bodega"
                    End If
                Else
                    lblMsg.Text = Conjunto.ErrorStr
                End If
            Catch ex As Exception
                lblMsg.Text = ex.Message
            End Try
        Else
            lblMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        Conjunto = Nothing
        Variables = Nothing
        ' dsData stays Nothing when the warehouse lookup failed or Selecciona threw, so it is
        ' disposed only when a query actually returned.
        If Not dsData Is Nothing Then
            dsData.Dispose()
            dsData = Nothing
        End If
        Return ConsultaPallet
    End Function

    ''' <summary>
    ''' Follows the same steps as _ConsultaPallet, but looks up containers by location alone and
    ''' binds them to olContenedores on the container form; True only when rows were found.
    ''' </summary>
    Private Function _ConsultaContenedor() As Boolean
        Dim txtUbicacion As System.Web.UI.MobileControls.TextBox
        Dim olCont As System.Web.UI.MobileControls.ObjectList
        Dim lblCantMsg As System.Web.UI.MobileControls.Label
        Dim lblMsg As System.Web.UI.MobileControls.Label
        Dim Variables As New VariablesRF_Class
        Dim Contenedor As New Contenedor_Class
        Dim Bodega As Long
        Dim dsData As DataSet
        Dim Cantidad As Double
        Dim ConsultaContenedor As Boolean = False
        txtUbicacion = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        olCont = PanelConsultaContenedor.Content.FindControl("olContenedores")
        lblCantMsg = PanelConsultaContenedor.Content.FindControl("lblContenedores")
        lblMsg = PanelError.Content.FindControl("lblErrorMsg")
        Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If Not Variables.Err And Variables.Valor <> Nothing Then
            Bodega = Variables.Valor
            Contenedor.IDBodega = Bodega
            ' Here the session "Cia" value is assigned through implicit conversion, where
            ' _ConsultaPallet applies CLng.
            Contenedor.IDCompania = Session.Item("Cia")
            Contenedor.IDUbicacion = CType(txtUbicacion.Text.Trim, Long)
            Try
                dsData = Contenedor.Selecciona(Contenedor_Class.OpcionConsulta.SeleccionaPorUbicacion)
                If Not Contenedor.Err Then
                    Cantidad = dsData.Tables(0).Rows.Count
                    If Cantidad > 0 Then
                        lblCantMsg.Text = "Contenedores : " & Cantidad
                        olCont.DataSource = dsData
                        olCont.DataBind()
                        ConsultaContenedor = True
                    Else
                        lblMsg.Text = "La ubicación no contiene inventario en la bodega"
                    End If
                Else
                    lblMsg.Text = Contenedor.ErrorStr
                End If
            Catch ex As Exception
                lblMsg.Text = ex.Message
            End Try
        Else
            lblMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        Contenedor = Nothing
        Variables = Nothing
        If Not dsData Is Nothing Then
            dsData.Dispose()
            dsData = Nothing
        End If
        Return ConsultaContenedor
    End Function

    ''' <summary>
    ''' First confirms through Ubicacion_Class that the location exists in the user's warehouse,
    ''' then loads its containers. It records and shows the container form only when containers were
    ''' found and no message is pending. On every other path lblErrorMsg holds text, which
    ''' cmdAceptaUbicacion_Click reads to show frmError.
    ''' </summary>
    Private Sub _ConsultaUbicacion()
        Dim txtUbicacion As System.Web.UI.MobileControls.TextBox
        Dim lblMsg As System.Web.UI.MobileControls.Label
        Dim Variables As New VariablesRF_Class
        Dim Ubicacion As New Ubicacion_Class
        Dim Bodega As Long
        txtUbicacion = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        lblMsg = PanelError.Content.FindControl("lblErrorMsg")
        Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If Not Variables.Err And Variables.Valor <> Nothing Then
            Bodega = Variables.Valor
            Ubicacion.IDBodega = Bodega
            Ubicacion.IDUbicacion = CType(txtUbicacion.Text.Trim, Long)
            Ubicacion.SeleccionaProceso()
            If Not Ubicacion.Err Then
                If _ConsultaContenedor() Then
                    ' Any message still in the shared label keeps the user off the container form,
                    ' so the caller's check sends them to frmError instead.
                    If lblMsg.Text = Nothing Then
                        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConsultaContenedor")
                        _ActivaForma("frmConsultaContenedor")
                    End If
                End If
            Else
                lblMsg.Text = Ubicacion.ErrorStr
            End If
        Else
            lblMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        Ubicacion = Nothing
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when the trimmed textbox text parses as a Long, and then saves that
    ''' trimmed text as "IDUbicacion". For example, " 1205 " stores "1205", blank input gives "Falta
    ''' la ubicación", and "A12" gives the numeric-value message.
    ''' </summary>
    Private Function _ValidaUbicacion() As Boolean
        Dim txtUbicacion As System.Web.UI.MobileControls.TextBox
        Dim lblMsg As System.Web.UI.MobileControls.Label
        Dim ValidaUbic As Boolean = False
        Dim IDUbicacion As Long
        Dim Variables As New VariablesRF_Class
        txtUbicacion = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        lblMsg = PanelError.Content.FindControl("lblErrorMsg")
        ' Trim turns whitespace-only input into "", and VB compares "" equal to Nothing, so spaces
        ' alone take the missing-location branch.
        If Trim(txtUbicacion.Text) <> Nothing Then
            If Long.TryParse(Trim(txtUbicacion.Text), IDUbicacion) Then
                ValidaUbic = True
                Variables.Escribe(Me.User.Identity.Name, "IDUbicacion", Trim(txtUbicacion.Text))
            Else
                lblMsg.Text = "La ubicación debe ser un valor numérico"
            End If
        Else
            lblMsg.Text = "Falta la ubicación"
        End If
        Variables = Nothing
        Return ValidaUbic
    End Function


    ''' <summary>
    ''' Guards against browser back and forward navigation. The stored "URL" must be this page, and
    ''' the form the pressed button belongs to must equal the stored "FormaActual". On a mismatch it
    ''' sets the out-of-sequence message and returns False, and the caller then shows frmError.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim variables As New VariablesRF_Class
        Dim lblMsg As System.Web.UI.MobileControls.Label
        Dim bValidaPantalla As Boolean
        lblMsg = PanelError.Content.FindControl("lblErrorMsg")
        If variables.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionContenedor.aspx" Then
            variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla <> variables.Valor Then
                lblMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                bValidaPantalla = False
            Else
                bValidaPantalla = True
            End If
        Else
            lblMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            bValidaPantalla = False
        End If
        variables = Nothing
        Return bValidaPantalla
    End Function

    ''' <summary>
    ''' Runs when the error form is accepted: it re-activates the recorded form if the process
    ''' belongs to this page, and otherwise redirects to the page named in the stored URL.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim Variables As New VariablesRF_Class
        Dim URL As String

        URL = Variables.ObtieneValor(Me.User.Identity.Name, "URL")
        If URL = "/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionContenedor.aspx" Then
            Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(Variables.Valor)
        Else
            RedirectToMobilePage(URL)
        End If
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Deletes every stored variable for the user, which includes URL, FormaActual and IDBodega, so
    ''' the next visit to this page starts a new process; it then returns to the consultation
    ''' submenu.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim variables As New VariablesRF_Class
        variables.IDUsuario = Me.User.Identity.Name
        variables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Consulta")
    End Sub


    ''' <summary>
    ''' Emptying the shared error label here keeps a message from an earlier postback from being
    ''' shown or from tripping the lblMsg.Text checks made by later handlers.
    ''' </summary>
    Private Sub _ActivafrmDatosConjunto()
        Dim olProd As System.Web.UI.MobileControls.ObjectList
        Dim lblMsg As System.Web.UI.MobileControls.Label
        olProd = PanelConsultaProducto.Content.FindControl("olConjuntos")
        lblMsg = PanelError.Content.FindControl("lblErrorMsg")
        lblMsg.Text = Nothing
        ActiveForm = frmConsultaConjunto
    End Sub

    ''' <summary>
    ''' Clears the shared error label for the same reason as _ActivafrmDatosConjunto before showing
    ''' the container list.
    ''' </summary>
    Private Sub _ActivafrmDatosContenedor()
        Dim olProd As System.Web.UI.MobileControls.ObjectList
        Dim lblMsg As System.Web.UI.MobileControls.Label
        olProd = PanelConsultaProducto.Content.FindControl("olContenedor")
        lblMsg = PanelError.Content.FindControl("lblErrorMsg")
        lblMsg.Text = Nothing
        ActiveForm = frmConsultaContenedor
    End Sub

    ''' <summary>
    ''' Empties both the location textbox and the error label, so each return to location entry
    ''' starts blank.
    ''' </summary>
    Private Sub _ActivafrmSeleccionUbicacion()
        Dim txtUbicacion As System.Web.UI.MobileControls.TextBox
        Dim lblMsg As System.Web.UI.MobileControls.Label
        txtUbicacion = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        lblMsg = PanelError.Content.FindControl("lblErrorMsg")
        txtUbicacion.Text = Nothing
        lblMsg.Text = Nothing
        ActiveForm = frmSeleccionUbicacion
    End Sub

    ''' <summary>
    ''' Maps form names, whether stored or requested, to an activation. "frmMenu" does not show a
    ''' form: it ends the process and redirects. frmError and frmNoAcceso are set directly, so their
    ''' labels keep the text written earlier. Any unknown name, including Nothing, falls back to
    ''' location selection.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSeleccionUbicacion"
                _ActivafrmSeleccionUbicacion()
            Case "frmConsultaConjunto"
                _ActivafrmDatosConjunto()
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmError"
                ActiveForm = frmError
            Case "frmNoAcceso"
                ActiveForm = frmNoAcceso
            Case "frmConsultaContenedor"
                _ActivafrmDatosContenedor()
            Case Else
                _ActivafrmSeleccionUbicacion()
        End Select

    End Sub

    ''' <summary>
    ''' Requires the user to have exactly one warehouse and stores it as "IDBodega". It then syncs
    ''' the role: an empty Session "Rol" is restored from the stored "IDRol", and a present one is
    ''' written out to it. It returns False with a message when the query fails, the row count is
    ''' not 1, or the role cannot be restored.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean
        Dim lblMsg As System.Web.UI.MobileControls.Label
        Dim Variables As New VariablesRF_Class
        Dim UsuarioBod As New UsuarioBodegaCompania_Class
        Dim IDUsuario As String = Me.User.Identity.Name
        Dim dsData As DataSet
        Dim ValidaUsuario As Boolean = True ' Asume que el usuario es correto
        lblMsg = PanelError.Content.FindControl("lblErrorMsg")
        lblMsg.Text = Nothing
        UsuarioBod.IDUsuario = IDUsuario
        dsData = UsuarioBod.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not UsuarioBod.Err Then
            ' Any count other than 1, zero included, goes to the else branch and shows its
            ' multiple-warehouse text.
            If dsData.Tables(0).Rows.Count = 1 Then ' Encontro la bodega
                ' Se envié a la variables de sesión para que los otros procesos no tengan que buscarla
                Dim Bodega As Long
                Bodega = dsData.Tables(0).Rows(0).Item("IDBodega")
                Variables.Escribe(Me.User.Identity.Name, "IDBodega", Bodega.ToString)
                If Session.Item("Rol") = Nothing Then
                    Variables.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Not Variables.Err Then
                        ' The stored role text is converted to Long before going into the session.
                        Session.Item("Rol") = CType(Variables.Valor, Long)
                    Else
                        ValidaUsuario = False
                    End If

                Else
                    Variables.Escribe(Me.User.Identity.Name, "IDRol", Session.Item("Rol").ToString)
                End If
                If ValidaUsuario = False Then
                    lblMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                ValidaUsuario = False
                lblMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            ValidaUsuario = False
            lblMsg.Text = UsuarioBod.ErrorStr
        End If
        UsuarioBod = Nothing
        Variables = Nothing
        If Not dsData Is Nothing Then
            dsData.Dispose()
            dsData = Nothing
        End If
        Return ValidaUsuario
    End Function

    ''' <summary>
    ''' Asks Seguridad_Class.Valida about this module for the user and the Session "Rol", then
    ''' records "PermisoModulo" as "SI" or "NO". The message goes to the no-access form's label. The
    ''' only call, from Page_Load, passes True, so the extended text is not added there.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim lblMsg As System.Web.UI.MobileControls.Label
        Dim Seguridad As New Seguridad_Class
        Dim Variables As New VariablesRF_Class
        Dim validaAcceso As Boolean = False

        lblMsg = PanelNoAcceso.Content.FindControl("lblMsgAcceso")

        If Seguridad.Valida(Me.User.Identity.Name, Session.Item("Rol"), 1, 8, 31, 1) = False Then
            lblMsg.Text = "No se tiene permiso para accesar a este modulo. "
            If InicioProceso = False Then

                lblMsg.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblMsg.Text += Session.Item("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblMsg.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            Variables.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else

            Variables.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            validaAcceso = True
        End If
        Variables = Nothing
        Return validaAcceso
    End Function

    ''' <summary>
    ''' Public entry that routes through _ActivaForma, so callers get the same name handling as the
    ''' page's own code.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

    ''' <summary>
    ''' Returns to the submenu without deleting the user's stored variables, unlike _MenuPrincipal.
    ''' </summary>
    Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Consulta")
    End Sub

    Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _ErrorResume()
    End Sub

    ''' <summary>
    ''' FormaActual is written before activation, so a later _ValidaForma("frmSeleccionUbicacion")
    ''' from this user passes.
    ''' </summary>
    Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
        _ActivaForma("frmSeleccionUbicacion")
    End Sub

    Sub cmdAceptarConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        ' Records the container form as current before switching back to it from the set list.
        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConsultaContenedor")
        _ActivaForma("frmConsultaContenedor")
    End Sub

    ''' <summary>
    ''' Runs three gates in order: form sequence, then location format, then the lookup. A failure
    ''' at any gate, or any message left after _ConsultaUbicacion, ends on frmError; success leaves
    ''' the container form active.
    ''' </summary>
    Sub cmdAceptaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMsg As System.Web.UI.MobileControls.Label
        lblMsg = PanelError.Content.FindControl("lblErrorMsg")
        If _ValidaForma("frmSeleccionUbicacion") Then
            If _ValidaUbicacion() Then
                _ConsultaUbicacion()
                If lblMsg.Text <> Nothing Then
                    _ActivaForma("frmError")
                End If
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    Sub cmdCancelaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' When the sequence check passes, "frmMenu" clears the user's stored variables and
        ' redirects to the submenu.
        If _ValidaForma("frmSeleccionUbicacion") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
    End Sub


    ''' <summary>
    ''' Attaches the select command when the list displays commands for an item; this relies on
    ''' cmdSelContenedor having been built by Page_Load on this request.
    ''' </summary>
    Sub addCommand(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olCont As System.Web.UI.MobileControls.ObjectList
        olCont = PanelConsultaContenedor.Content.FindControl("olContenedores")
        olCont.Commands.Add(cmdSelContenedor)
    End Sub
    ''' <summary>
    ''' Handles "Seleccionar" on a container. It saves the trimmed first field of the chosen item as
    ''' "IDContenedor" and then loads its sets. It moves to the set form and records it when sets
    ''' were found. When _ConsultaPallet returns False, frmError shows the message that function
    ''' left.
    ''' </summary>
    Sub olContenedores_command(ByVal sender As System.Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim Variables As New VariablesRF_Class
        Dim lblMsg As System.Web.UI.MobileControls.Label
        lblMsg = PanelError.Content.FindControl("lblErrorMsg")
        If e.CommandName = "Seleccionar" Then
            Variables.Escribe(Me.User.Identity.Name, "IDContenedor", Trim(e.ListItem.Item(0)))
            If _ConsultaPallet() Then
                If lblMsg.Text = Nothing Then
                    Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConsultaConjunto")
                    _ActivaForma("frmConsultaConjunto")
                End If
            Else
                _ActivaForma("frmError")
            End If
        End If
        Variables = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Variables As New VariablesRF_Class
        Dim Forma As String
        ' Built on postbacks too, not only the first load, because addCommand needs it when the
        ' list shows its commands.
        cmdSelContenedor = New System.Web.UI.MobileControls.ObjectListCommand("Seleccionar", "Seleccionar")

        ' All process logic runs only on the first request; postbacks go straight to the event
        ' handlers with the forms left as they were.
        If Not Page.IsPostBack Then 'si la pagina se carga por primera vez

            If _ValidaPermisos(True) Then


                'Obtiene la URL y actualismente activa la forma, en el caso de que ya esten en algun proceso.
                Variables.SeleccionaProceso(Me.User.Identity.Name, "URL")
                ' A stored URL for another page means the user is inside a different process, so
                ' they are sent there before this page claims it.
                If Not Variables.Err And Variables.Valor <> Nothing Then
                    If Variables.Valor <> "/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionContenedor.aspx" Then
                        RedirectToMobilePage(Variables.Valor)
                    End If
                End If

                ' Claims the process for this page; _ValidaForma and _ErrorResume compare against
                ' this exact path.
                Variables.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionContenedor.aspx")

                'Obtiene el nombre de la forma actual y activa la forma
                Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                ' A readable FormaActual means an unfinished process to resume; Err is treated as
                ' a new start, which triggers the warehouse setup.
                If Not Variables.Err Then
                    Forma = Variables.Valor
                    _ActivaForma(Forma)
                Else
                    'Valida que el usuario que esta firmado contenga una sola bodega y lo manda a llamar.
                    If _UsuarioBodega() = False Then
                        ' FormaActual is set to "frmMenu" so that accepting the error runs
                        ' _ErrorResume, then _ActivaForma("frmMenu"), and so _MenuPrincipal, which
                        ' clears the variables and leaves.
                        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    Else
                        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                        _ActivaForma("frmSeleccionUbicacion")
                    End If
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If

        End If
        Variables = Nothing
        ' The style is applied to whichever form ends up active, on postbacks as well as first
        ' loads.
        GeneralRF_Module.AsignaEstiloRF(ActiveForm)

    End Sub

    ''' <summary>
    ''' Expired view state sends the user to the time-out page instead of replaying the postback.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub


End Class
