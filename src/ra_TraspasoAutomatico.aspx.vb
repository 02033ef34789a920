' Runs a step-by-step automatic pallet transfer on a mobile form page, keeping the user's progress
' in a per-user variable store (VariablesRF_Class keyed by User.Identity.Name) rather than in the
' page itself. The store's "FormaActual" entry names the screen the user should be on, and
' "IDBodega", "IDConjunto", "IDUbicacionActual" and "IDUbicacionFinal" carry the current task
' between requests. The screens run in this order: sector/location filter, confirm the start
' location, scan the pallet (which reserves it), then confirm the final location (which performs
' the transfer and loads the next task). Page_Load restores the stored screen on a first request,
' and controlDePantallas rejects button presses from a screen that does not match "FormaActual".
' Every error is shown on frmError, and errorResume decides where accepting that error leads.
Imports System.Web.UI.MobileControls

Public Class ra_TraspasoAutomatico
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
    ''' Builds one string by joining every request parameter key that starts with "_ctl" (InStr
    ''' returns 1 only for a prefix match, and 0 for a Nothing key). For example, keys "_ctl0:a",
    ''' "x", "_ctl1:b", "ASP.NET_SessionId" give "_ctl0:a_ctl1:b". The loop checks its condition
    ''' after the body, so it reads key 0 before testing Count. It stops after the session cookie
    ''' key has been examined, or after the last key.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim _counter As Double = 0
        Dim _key As String = Nothing
        Dim _result As String = Nothing
        Do
            _key = Page.Request.Params.Keys(CType(_counter, Integer))
            If InStr(_key, "_ctl") = 1 Then
                _result = _result & _key
            End If
            _counter = _counter + 1
        Loop While _counter < Page.Request.Params.Count And _key <> "ASP.NET_SessionId"
        Return (_result)
    End Function

    ''' <summary>
    ''' Resolves the user's single warehouse and syncs company and role between Session and the
    ''' variable store. Returns False and fills lblErrorMsg on any failure. Each failure also sets
    ''' "FormaActual" to "Menu", so accepting the error (errorResume) clears the user's variables
    ''' and leaves the page.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean

        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim mvarUsuario As String = User.Identity.Name
        Dim mvarIDBodega As Long = 0
        Dim _resultado As Boolean = True
        Dim objBodegaUsuario As New UsuarioBodegaCompania_Class
        Dim objDatasetUBC As DataSet
        Dim objVariable As New VariablesRF_Class

        lblErrorMsg.Text = Nothing

        objBodegaUsuario.IDUsuario = mvarUsuario
        objDatasetUBC = objBodegaUsuario.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not objBodegaUsuario.Err Then
            ' The only accepted result is exactly one row. Zero rows fall into the same branch as
            ' several rows and show the "more than one warehouse" message.
            If objDatasetUBC.Tables(0).Rows.Count = 1 Then
                mvarIDBodega = CLng(objDatasetUBC.Tables(0).Rows(0)("IDBodega"))
                ' The warehouse ID is persisted because ApartaPallet, _ActivaPantalla and
                ' cmdAceptaConfirmacionFin_Click read it back from the store, not from Session.
                objVariable.Escribe(User.Identity.Name, "IDBodega", mvarIDBodega.ToString)
                ' When the session has no company, it is reloaded from the store. Otherwise the
                ' session value is written to the store, so both sides end up holding the same
                ' company. The role block below follows the same rule.
                If Session("Cia") = Nothing Then
                    objVariable.SeleccionaProceso(User.Identity.Name, "IDCia")
                    If Not objVariable.Err Then
                        Session("Cia") = CLng(objVariable.Valor)
                    Else
                        _resultado = False
                    End If
                Else
                    objVariable.Escribe(User.Identity.Name, "IDCia", Session("Cia").ToString)
                End If
                If Session("Rol") = Nothing Then
                    objVariable.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not objVariable.Err Then
                        Session("Rol") = CLng(objVariable.Valor)
                    Else
                        _resultado = False
                    End If
                Else
                    objVariable.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If
                ' Either restore failure (company or role) gives one shared message. The code does
                ' not stop at the first failure, so both lookups always run.
                If Not _resultado Then
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                    objVariable.Escribe(User.Identity.Name, "FormaActual", "Menu")
                End If
            Else
                _resultado = False
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
                objVariable.Escribe(User.Identity.Name, "FormaActual", "Menu")
            End If
        Else
            _resultado = False
            lblErrorMsg.Text = objBodegaUsuario.ErrorStr
            objVariable.Escribe(User.Identity.Name, "FormaActual", "Menu")
        End If

        ' The dataset may be Nothing when Selecciona reported an error, hence the check before
        ' disposing.
        If Not objDatasetUBC Is Nothing Then
            objDatasetUBC.Dispose()
            objDatasetUBC = Nothing
        End If

        Return _resultado

    End Function

    ''' <summary>
    ''' Decides where to go after an error is accepted, and also re-selects the form after Page_Load
    ''' restores state. Unless "HayTarea" is "NO", it switches to the form named by "FormaActual",
    ''' and "Menu" means leave through goBack. Any other stored name matches no case and leaves
    ''' ActiveForm unchanged.
    ''' </summary>
    Private Sub errorResume()
        Dim _Estado As String
        Dim objVariable As New VariablesRF_Class

        objVariable.ObtieneValor(User.Identity.Name, "HayTarea")
        If objVariable.Valor <> "NO" Then
            objVariable.SeleccionaProceso(User.Identity.Name, "FormaActual")
            _Estado = objVariable.Valor
            Select Case _Estado
                Case "frmConfirmacionUbicacionInicio"
                    ActiveForm = frmConfirmacionUbicacionInicio
                Case "frmSeleccionPallet"
                    ActiveForm = frmSeleccionPallet
                Case "frmUbicacionConfirmacion"
                    ActiveForm = frmUbicacionConfirmacion
                Case "Menu"
                    goBack()
            End Select
        Else
            ' No pending tasks: the flag is removed and "FormaActual" is reset to "Menu" before
            ' the message is shown, so this no-task state is not kept for the next request.
            Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

            objVariable.Escribe(User.Identity.Name, "FormaActual", "Menu")
            objVariable.Elimina(User.Identity.Name, "HayTarea")
            lblErrorMsg.Text = "No hay tareas por procesar."
            ActiveForm = frmError
        End If

        objVariable = Nothing
    End Sub

    ''' <summary>
    ''' Removes the user's stored variables (deletion by user) before redirecting to the transfer
    ''' submenu, so the stored screen and task are not resumed later.
    ''' </summary>
    Private Sub goBack()
        Dim _objEliminaVariables As New VariablesRF_Class

        _objEliminaVariables.IDUsuario = User.Identity.Name
        _objEliminaVariables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Traspaso")
    End Sub

    ''' <summary>
    ''' Guards against browser back/refresh. It compares the screen a handler belongs to with the
    ''' stored "FormaActual". On a mismatch it sets the out-of-sequence message, refills the stored
    ''' screen through _ActivaPantalla, and returns False. Callers then set ActiveForm to frmError,
    ''' which overrides the form _ActivaPantalla may have chosen. Example: stored
    ''' "frmUbicacionConfirmacion" and a press from the pallet screen ("frmSeleccionPallet") returns
    ''' False.
    ''' </summary>
    Private Function controlDePantallas(ByVal _pantalla As String) As Boolean
        Dim _FormaActual As String
        Dim objVariable As New VariablesRF_Class

        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        objVariable.SeleccionaProceso(User.Identity.Name, "FormaActual")
        _FormaActual = objVariable.Valor
        If _pantalla <> _FormaActual Then
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _ActivaPantalla(_FormaActual)
            controlDePantallas = False
        Else
            controlDePantallas = True
        End If
    End Function

    ''' <summary>
    ''' Checks module access for the user and the session role (Session("Rol")) through
    ''' Seguridad_Class.Valida, and records the outcome as "PermisoModulo" = "SI"/"NO" in the store.
    ''' When InicioProceso is False, the denial message also adds role and user details.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim objSeguridad As New Seguridad_Class
        Dim lblMsgAcceso As Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
        Dim objVariables As New VariablesRF_Class

        Dim _resultado As Boolean = False

        If Not objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 8, 10, 5) Then
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            'Mostrar mensaje de no acceso
            If Not InicioProceso Then
                lblMsgAcceso.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                lblMsgAcceso.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            objVariables.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            objVariables.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            _resultado = True
        End If

        objVariables = Nothing
        Return _resultado

    End Function

    ''' <summary>
    ''' Reserves the scanned pallet and moves to the final-location confirmation. The typed ID must
    ''' equal lblPallet text exactly (an ordinary string comparison, so spacing and case count).
    ''' lblPallet was filled from the stored "IDConjunto" by cmdAceptaUbicacionInicio_Click or
    ''' _ActivaPantalla. The pallet comparison runs before the screen-sequence check.
    ''' </summary>
    Private Sub ApartaPallet()
        Dim objVariable As New VariablesRF_Class
        Dim objTraspaso As New Traspaso_Class

        Dim txtIDConjunto As TextBox = CType(PanelSeleccionPallet.Content.FindControl("txtIDConjunto"), TextBox)
        Dim lblPallet As Label = CType(PanelSeleccionPallet.Content.FindControl("lblPallet"), Label)

        Dim lblSector As Label = CType(PanelUbicacionConfirmacion.Content.FindControl("lblSector"), Label)
        Dim lblPasillo As Label = CType(PanelUbicacionConfirmacion.Content.FindControl("lblPasillo"), Label)
        Dim lblLado As Label = CType(PanelUbicacionConfirmacion.Content.FindControl("lblLado"), Label)
        Dim lblXY As Label = CType(PanelUbicacionConfirmacion.Content.FindControl("lblXY"), Label)
        Dim lblNombreUbicacion As Label = CType(PanelUbicacionConfirmacion.Content.FindControl("lblNombreUbicacion"), Label)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim objUbicacion As New Ubicacion_Class

        If lblPallet.Text = txtIDConjunto.Text Then
            If Not controlDePantallas("frmSeleccionPallet") Then
                ActiveForm = frmError
            Else
                ' Automatic mode is set before the reservation call.
                ' cmdAceptaConfirmacionFin_Click sets it the same way before TraspasoInterno.
                objTraspaso.EsTraspasoAutomatico = True
                objTraspaso.ApartaConjuntoParaTraspaso(txtIDConjunto.Text, User.Identity.Name)
                If objTraspaso.Err Then
                    lblErrorMsg.Text = objTraspaso.ErrorStr
                    ActiveForm = frmError
                Else
                    ' The final location comes from "IDUbicacionFinal", which _ActivaPantalla
                    ' stored when it loaded the task.
                    objVariable.ObtieneValor(User.Identity.Name, "IDBodega")
                    objUbicacion.IDBodega = CInt(objVariable.Valor)
                    objVariable.ObtieneValor(User.Identity.Name, "IDUbicacionFinal")
                    objUbicacion.IDUbicacion = CLng(objVariable.Valor)

                    objUbicacion.SeleccionaProceso()

                    If Not objUbicacion.Err Then
                        lblSector.Text = objUbicacion.IDSector
                        lblPasillo.Text = objUbicacion.IDPasillo
                        lblLado.Text = objUbicacion.IDLado
                        ' Coordinates are shown as "PosX, PosY". For example, PosX 3 and PosY 7
                        ' display "3, 7".
                        lblXY.Text = objUbicacion.PosX & ", "
                        lblXY.Text &= objUbicacion.PosY
                        lblNombreUbicacion.Text = objUbicacion.NombreUbicacion
                        ' The screen is advanced only after the location loaded. On any failure
                        ' "FormaActual" stays on the pallet screen, so errorResume returns there.
                        objVariable.Escribe(User.Identity.Name, "FormaActual", "frmUbicacionConfirmacion")
                        ActiveForm = frmUbicacionConfirmacion
                    Else
                        lblErrorMsg.Text = objUbicacion.ErrorStr
                        ActiveForm = frmError
                    End If
                End If
            End If
        Else
            lblErrorMsg.Text = "El Pallet no corresponde al indicado."
            ActiveForm = frmError
        End If

        objVariable = Nothing
        objUbicacion = Nothing
    End Sub

#Region "Opciones de Navegación"
    Sub cmdCancelaUbicacionSector_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        goBack()
    End Sub

    ''' <summary>
    ''' Saves the optional filters and loads the first task. An empty text box is not written:
    ''' comparing a string with Nothing treats Nothing as "", so a value stored earlier stays in
    ''' effect.
    ''' </summary>
    Sub cmdAceptaUbicacionSector_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objVariable As New VariablesRF_Class

        Dim txtIDSector As TextBox = CType(PanelSeleccionFiltroUbicacion.Content.FindControl("txtIDSector"), TextBox)
        Dim txtIDUbicacion As TextBox = CType(PanelSeleccionFiltroUbicacion.Content.FindControl("txtIDUbicacion"), TextBox)
        Dim _name As String = txtIDUbicacion.UniqueID

        If txtIDUbicacion.Text <> Nothing Then
            objVariable.Escribe(User.Identity.Name, "FiltroUbicacionFinal", txtIDUbicacion.Text)
        End If

        If txtIDSector.Text <> Nothing Then
            objVariable.Escribe(User.Identity.Name, "FiltroSector", txtIDSector.Text)
        End If

        ' "FormaActual" is written before _ActivaPantalla because that method overwrites it with
        ' "frmError" when no task or location is found. It sets no form on success, which is why
        ' ActiveForm is assigned here first.
        objVariable.Escribe(User.Identity.Name, "FormaActual", "frmConfirmacionUbicacionInicio")
        ActiveForm = frmConfirmacionUbicacionInicio
        _ActivaPantalla("frmConfirmacionUbicacionInicio")
        txtIDSector.Text = Nothing
        txtIDUbicacion.Text = Nothing

        objVariable = Nothing
    End Sub

    Sub cmdAceptaInicio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ApartaPallet()
    End Sub

    ''' <summary>
    ''' Moves to the final-location confirmation only when the stored screen equals "frmUbicacion".
    ''' Otherwise the out-of-sequence error is shown.
    ''' </summary>
    Sub cmdAceptaUbicacionIni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objVariable As New VariablesRF_Class

        If Not controlDePantallas("frmUbicacion") Then
            ActiveForm = frmError
        Else
            objVariable.Escribe(User.Identity.Name, "FormaActual", "frmUbicacionConfirmacion")
            ActiveForm = frmUbicacionConfirmacion
        End If

        objVariable = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling at the final step restarts this page with cleared variables
    ''' (cmdMenuInicio_Click), unlike goBack, which leaves for the index.
    ''' </summary>
    Sub cmdCancelaConfirmacionFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        cmdMenuInicio_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Finishes the transfer. The typed location must be non-empty, numeric, and textually equal to
    ''' the stored "IDUbicacionFinal". For example, "007" does not match a stored "7", even though
    ''' both are numeric. Pallet, warehouse and role come from the store, where ApartaPallet's
    ''' earlier steps and _usuarioBodega put them.
    ''' </summary>
    Sub cmdAceptaConfirmacionFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objVariable As New VariablesRF_Class
        Dim objTraspaso As New Traspaso_Class

        Dim txtLocalidadConfirma As TextBox = CType(PanelUbicacionConfirmacion.Content.FindControl("txtLocalidadConfirma"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim _conjunto As String
        Dim _IDBodega As String
        Dim _IDRol As String

        If Not controlDePantallas("frmUbicacionConfirmacion") Then
            ActiveForm = frmError
        Else
            If txtLocalidadConfirma.Text <> Nothing Then
                If IsNumeric(txtLocalidadConfirma.Text) Then
                    objVariable.SeleccionaProceso(User.Identity.Name, "IDUbicacionFinal")
                    If txtLocalidadConfirma.Text = objVariable.Valor Then
                        objVariable.SeleccionaProceso(User.Identity.Name, "IDConjunto")
                        _conjunto = objVariable.Valor
                        objVariable.SeleccionaProceso(User.Identity.Name, "IDBodega")
                        _IDBodega = objVariable.Valor
                        objVariable.SeleccionaProceso(User.Identity.Name, "IDRol")
                        _IDRol = objVariable.Valor
                        objTraspaso.EsTraspasoAutomatico = True
                        objTraspaso.TraspasoInterno(_conjunto, User.Identity.Name, CLng(_IDBodega), _
                                                        CLng(txtLocalidadConfirma.Text), CLng(_IDRol))
                        ' LiberaEstadoUbicacion runs before the error check, so it runs whether or
                        ' not the transfer reported an error.
                        LiberaEstadoUbicacion(CLng(_IDBodega), CLng(txtLocalidadConfirma.Text))
                        If objTraspaso.Err Then
                            lblErrorMsg.Text = objTraspaso.ErrorStr
                            objVariable.Escribe(User.Identity.Name, "FormaActual", "frmUbicacionConfirmacion")
                            ActiveForm = frmError
                        Else
                            ' On success the next task is loaded at once through _ActivaPantalla.
                            ' If none remains, that call switches to frmError with the no-task
                            ' message.
                            objVariable.Escribe(User.Identity.Name, "FormaActual", "frmConfirmacionUbicacionInicio")
                            ActiveForm = frmConfirmacionUbicacionInicio
                            _ActivaPantalla("frmConfirmacionUbicacionInicio")
                        End If
                    Else
                        lblErrorMsg.Text = "La ubicacion no corresponde a la indicada."
                        ' Each rejection keeps "FormaActual" on the confirmation screen, so
                        ' accepting the error returns the user there to retype.
                        objVariable.Escribe(User.Identity.Name, "FormaActual", "frmUbicacionConfirmacion")
                        ActiveForm = frmError
                    End If
                Else
                    lblErrorMsg.Text = "Datos invalidos, favor de verificar"
                    objVariable.Escribe(User.Identity.Name, "FormaActual", "frmUbicacionConfirmacion")
                    ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = "Datos invalidos, favor de verificar"
                objVariable.Escribe(User.Identity.Name, "FormaActual", "frmUbicacionConfirmacion")
                ActiveForm = frmError
            End If
        End If

        ' The confirmation box is cleared on every path, including after an out-of-sequence press.
        txtLocalidadConfirma.Text = Nothing
        objVariable = Nothing
        objTraspaso = Nothing
    End Sub
#End Region

#Region "Opciones de Error y No Acceso"
    Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Leaves without clearing the user's stored variables, unlike goBack.
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Traspaso")

    End Sub

    Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        errorResume()
    End Sub

    ''' <summary>
    ''' Clears the user's variables and reloads this page, so Page_Load runs again as a first
    ''' request, without a stored screen.
    ''' </summary>
    Sub cmdMenuInicio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _objEliminaVariables As New VariablesRF_Class

        _objEliminaVariables.IDUsuario = User.Identity.Name
        _objEliminaVariables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/Traspasos/ra_TraspasoAutomatico.aspx")
    End Sub
#End Region

#Region "Ubicación de Inicio"
    Sub cmdCancelaUbicacionInicio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        goBack()
    End Sub

    ''' <summary>
    ''' Checks the typed start location against the stored "IDUbicacionActual". Empty, non-numeric
    ''' and mismatched input all give the same message. On a match it copies "IDConjunto" into
    ''' lblPallet, which ApartaPallet later compares against the scanned pallet. "FormaActual" is
    ''' not changed on failure, so accepting the error returns to this screen.
    ''' </summary>
    Sub cmdAceptaUbicacionInicio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtLocalidadInicial As TextBox = CType(PanelConfirmacionUbicacionInicio.Content.FindControl("txtLocalidadInicial"), TextBox)
        Dim lblPallet As Label = CType(PanelSeleccionPallet.Content.FindControl("lblPallet"), Label)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim objVariable As New VariablesRF_Class

        If txtLocalidadInicial.Text <> Nothing Then
            If IsNumeric(txtLocalidadInicial.Text) Then
                objVariable.SeleccionaProceso(User.Identity.Name, "IDUbicacionActual")
                If txtLocalidadInicial.Text = objVariable.Valor Then
                    objVariable.SeleccionaProceso(User.Identity.Name, "IDConjunto")
                    lblPallet.Text = objVariable.Valor
                    objVariable.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionPallet")
                    ActiveForm = frmSeleccionPallet
                Else
                    lblErrorMsg.Text = "Ubicacion erronea"
                    txtLocalidadInicial.Text = Nothing
                    ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = "Ubicacion erronea"
                txtLocalidadInicial.Text = Nothing
                ActiveForm = frmError
            End If
        Else
            lblErrorMsg.Text = "Ubicacion erronea"
            txtLocalidadInicial.Text = Nothing
            ActiveForm = frmError
        End If

        objVariable = Nothing
    End Sub
#End Region

#Region "Administración de Pantallas"
    ''' <summary>
    ''' Refills the named screen from the variable store; only the "frmSeleccionPallet" and
    ''' "frmUbicacionConfirmacion" branches also set "FormaActual" and ActiveForm themselves. For
    ''' "frmConfirmacionUbicacionInicio" it loads the next task, and callers choose the form on
    ''' success. "Menu" delegates to errorResume, and an unknown name does nothing.
    ''' </summary>
    Sub _ActivaPantalla(ByVal _pantalla As String)
        Dim objVariable As New VariablesRF_Class
        Dim lblErrorMsg As Label

        Select Case _pantalla
            Case "frmSeleccionFiltroUbicacion"
                Dim txtIDSector As TextBox = CType(PanelSeleccionFiltroUbicacion.Content.FindControl("txtIDSector"), TextBox)
                Dim txtIDUbicacion As TextBox = CType(PanelSeleccionFiltroUbicacion.Content.FindControl("txtIDUbicacion"), TextBox)

                txtIDSector.Text = Nothing
                txtIDUbicacion.Text = Nothing

            Case "frmConfirmacionUbicacionInicio"
                Dim lblSector1 As Label = CType(PanelConfirmacionUbicacionInicio.Content.FindControl("lblSector1"), Label)
                Dim lblPasillo1 As Label = CType(PanelConfirmacionUbicacionInicio.Content.FindControl("lblPasillo1"), Label)
                Dim lblLado1 As Label = CType(PanelConfirmacionUbicacionInicio.Content.FindControl("lblLado1"), Label)
                Dim lblXY1 As Label = CType(PanelConfirmacionUbicacionInicio.Content.FindControl("lblXY1"), Label)
                Dim lblNombreUbicacion1 As Label = CType(PanelConfirmacionUbicacionInicio.Content.FindControl("lblNombreUbicacion1"), Label)
                Dim lblPosicion As Label = CType(PanelConfirmacionUbicacionInicio.Content.FindControl("lblPosicion"), Label)
                lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
                Dim txtLocalidadInicial As TextBox = CType(PanelConfirmacionUbicacionInicio.Content.FindControl("txtLocalidadInicial"), TextBox)
                Dim txtIDConjunto As TextBox = CType(PanelSeleccionPallet.Content.FindControl("txtIDConjunto"), TextBox)
                Dim txtLocalidadConfirma As TextBox = CType(PanelUbicacionConfirmacion.Content.FindControl("txtLocalidadConfirma"), TextBox)

                Dim objTareas As New ConjuntoTarea_Class
                Dim objUbicacion As New Ubicacion_Class
                Dim objConjunto As New Conjunto_Class

                ' All three entry boxes are cleared so input from the previous task is not carried
                ' into the new one.
                txtLocalidadInicial.Text = Nothing
                txtIDConjunto.Text = Nothing
                txtLocalidadConfirma.Text = Nothing

                Dim _posicion As Integer

                objVariable.SeleccionaProceso(User.Identity.Name, "IDBodega")
                objTareas.IDBodega = CLng(objVariable.Valor)

                ' A stored location filter narrows the task query. When none is stored,
                ' IDUbicacionFinal is left as the object initialised it.
                objVariable.SeleccionaProceso(User.Identity.Name, "FiltroUbicacionFinal")
                If objVariable.Valor <> Nothing Then
                    objTareas.IDUbicacionFinal = CLng(objVariable.Valor)
                End If

                objVariable.SeleccionaProceso(User.Identity.Name, "FiltroSector")
                Dim mvarFiltroSector As Integer
                ' A missing sector filter is passed as 0 to SeleccionaTraspasoAutomatico.
                If objVariable.Valor <> Nothing Then
                    mvarFiltroSector = CType(objVariable.Valor, Integer)
                Else
                    mvarFiltroSector = 0
                End If
                objTareas.IDUsuario = User.Identity.Name
                objTareas.SeleccionaTraspasoAutomatico(mvarFiltroSector)
                If Not objTareas.Err Then
                    ' The task's start location, final location and position are stored so the
                    ' later screens and the final transfer can read them on their own requests.
                    objVariable.Escribe(User.Identity.Name, "IDUbicacionActual", CStr(objTareas.IDUbicacionActual))
                    objVariable.Escribe(User.Identity.Name, "IDUbicacionFinal", CStr(objTareas.IDUbicacionFinal))
                    objVariable.Escribe(User.Identity.Name, "Posicion", CStr(objTareas.Posicion))
                    _posicion = objTareas.Posicion
                    objUbicacion.IDBodega = CType(objTareas.IDBodega, Integer)
                    objUbicacion.IDUbicacion = objTareas.IDUbicacionActual
                    objUbicacion.SeleccionaProceso()

                    ' For a full container, the task's set ID is replaced by its container ID
                    ' (looked up by company, warehouse and set), so the value stored and scanned
                    ' is the container.
                    If objTareas.ContenedorCompleto Then
                        objConjunto.IDCompania = CType(objTareas.IDCompania, Integer)
                        objConjunto.IDBodega = CType(objTareas.IDBodega, Integer)
                        objConjunto.IDConjunto = objTareas.IDConjunto
                        objConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                        objTareas.IDConjunto = objConjunto.IDContenedor
                    End If
                    ' Stored after the possible container substitution, so
                    ' cmdAceptaUbicacionInicio_Click and cmdAceptaConfirmacionFin_Click both use
                    ' the substituted ID.
                    objVariable.Escribe(User.Identity.Name, "IDConjunto", objTareas.IDConjunto)

                    If Not objUbicacion.Err Then
                        lblSector1.Text = objUbicacion.IDSector
                        lblPasillo1.Text = objUbicacion.IDPasillo
                        lblLado1.Text = objUbicacion.IDLado
                        lblXY1.Text = objUbicacion.PosX & ", "
                        lblXY1.Text &= objUbicacion.PosY
                        lblNombreUbicacion1.Text = objUbicacion.NombreUbicacion
                        lblPosicion.Text = CStr(_posicion)
                    Else
                        lblErrorMsg.Text = objUbicacion.ErrorStr
                        objVariable.Escribe(User.Identity.Name, "FormaActual", "frmError")
                        ActiveForm = frmError
                    End If
                Else
                    lblErrorMsg.Text = "No hay tareas por procesar."
                    ' "HayTarea" = "NO" makes the next errorResume take its no-task branch, which
                    ' resets to "Menu" instead of reopening a screen.
                    objVariable.Escribe(User.Identity.Name, "HayTarea", "NO")
                    objVariable.Escribe(User.Identity.Name, "FormaActual", "frmError")
                    ActiveForm = frmError
                End If
                objUbicacion = Nothing
                objTareas = Nothing
                objUbicacion = Nothing
            Case "frmSeleccionPallet"
                Dim lblPallet As Label = CType(PanelSeleccionPallet.Content.FindControl("lblPallet"), Label)

                objVariable.SeleccionaProceso(User.Identity.Name, "IDConjunto")
                lblPallet.Text = objVariable.Valor
                objVariable.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionPallet")
                ActiveForm = frmSeleccionPallet
            Case "frmUbicacionConfirmacion"
                Dim lblSector As Label = CType(PanelUbicacionConfirmacion.Content.FindControl("lblSector"), Label)
                Dim lblPasillo As Label = CType(PanelUbicacionConfirmacion.Content.FindControl("lblPasillo"), Label)
                Dim lblLado As Label = CType(PanelUbicacionConfirmacion.Content.FindControl("lblLado"), Label)
                Dim lblXY As Label = CType(PanelUbicacionConfirmacion.Content.FindControl("lblXY"), Label)
                Dim lblNombreUbicacion As Label = CType(PanelUbicacionConfirmacion.Content.FindControl("lblNombreUbicacion"), Label)
                lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
                Dim objUbicacion As New Ubicacion_Class

                ' Same location lookup and label fill as ApartaPallet, so a restored or redirected
                ' confirmation screen shows the final location again.
                objVariable.ObtieneValor(User.Identity.Name, "IDBodega")
                objUbicacion.IDBodega = CInt(objVariable.Valor)
                objVariable.ObtieneValor(User.Identity.Name, "IDUbicacionFinal")
                objUbicacion.IDUbicacion = CLng(objVariable.Valor)

                objUbicacion.SeleccionaProceso()

                If Not objUbicacion.Err Then
                    lblSector.Text = objUbicacion.IDSector
                    lblPasillo.Text = objUbicacion.IDPasillo
                    lblLado.Text = objUbicacion.IDLado
                    lblXY.Text = objUbicacion.PosX & ", "
                    lblXY.Text &= objUbicacion.PosY
                    lblNombreUbicacion.Text = objUbicacion.NombreUbicacion
                    objVariable.Escribe(User.Identity.Name, "FormaActual", "frmUbicacionConfirmacion")
                    ActiveForm = frmUbicacionConfirmacion
                Else
                    lblErrorMsg.Text = objUbicacion.ErrorStr
                    objVariable.Escribe(User.Identity.Name, "FormaActual", "frmUbicacionConfirmacion")
                    ActiveForm = frmError
                End If
            Case "Menu"
                errorResume()
        End Select

        objVariable = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Initialisation runs only on the first request; postbacks are handled by the button events.
    ''' It checks permission, redirects to a different stored URL if one is recorded, records this
    ''' page as the current URL, and resolves the warehouse. It then restores the stored screen or
    ''' starts at the filter form.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objVariable As New VariablesRF_Class

        If Not Page.IsPostBack Then
            If ValidaPermisos(True) Then
                objVariable.SeleccionaProceso(User.Identity.Name, "URL")
                If Not objVariable.Err And objVariable.Valor <> Nothing Then
                    ' A stored URL pointing at another page sends the user back to that unfinished
                    ' page. A URL equal to this page falls through.
                    If objVariable.Valor <> "/LORSANIX/Radio/Traspasos/ra_TraspasoAutomatico.aspx" Then
                        RedirectToMobilePage(objVariable.Valor)
                    End If
                End If
                objVariable.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/Traspasos/ra_TraspasoAutomatico.aspx")
                If Not _usuarioBodega() Then
                    objVariable.Escribe(User.Identity.Name, "FormaActual", "Menu")
                    ActiveForm = frmError
                Else
                    ' When "FormaActual" can be read, _ActivaPantalla refills that screen's data
                    ' and errorResume selects its form, because some branches of _ActivaPantalla
                    ' do not set ActiveForm. When it cannot be read, the flow starts at the filter
                    ' screen.
                    objVariable.SeleccionaProceso(User.Identity.Name, "FormaActual")
                    If Not objVariable.Err Then
                        _ActivaPantalla(objVariable.Valor)
                        errorResume()
                    Else
                        objVariable.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionFiltroUbicacion")
                        ActiveForm = frmSeleccionFiltroUbicacion
                    End If
                End If
            Else
                ActiveForm = frmNoAcceso
            End If
        End If

        ' Styling is applied on every request to whichever form is active at this point.
        AsignaEstiloRF(ActiveForm)

    End Sub

    ''' <summary>
    ''' MobilePage calls this when the posted view state can no longer be restored; the user is sent
    ''' to the timeout page instead of continuing with lost page state.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)

        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
