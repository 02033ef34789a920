' Runs a handheld-style internal transfer. The user scans pallets or containers that must all
' share one source location, then enters a destination location for each scanned item in turn, and
' can optionally edit lot and observation data on the way. Progress is stored per user through
' VariablesRF_Class under keys such as FormaActual, URL, Pallet, PalletSaved, Ubicacion and
' EdicionTraspaso. Because of that, a fresh page load can resume at the recorded screen through
' errorResume. Every button handler first calls controlDePantallas, which rejects a postback from
' a form other than the one recorded in FormaActual and routes the user to frmError; that form's
' accept button then calls errorResume. The Pallet key holds a comma-terminated list with the
' newest item first, and items move from Pallet to PalletSaved as they are transferred.
Imports System.Data
Imports System.Web.UI.MobileControls

Public Class ra_Traspasos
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


#Region " Controles del web form  que se usarán en el código "

    '-- Controles para manipular eventos
    Protected WithEvents PanelSeleccionaPallet As System.Web.UI.MobileControls.Panel
    ''' <summary>
    ''' These fields are only the forms and panels. Inputs and labels inside the panels are not
    ''' fields; each handler finds them at run time by id through the panel's Content.FindControl.
    ''' </summary>
    Protected WithEvents frmSeleccionaPallet As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelSeleccionaUbicacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents PanelfrmOtra As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmOtra As System.Web.UI.MobileControls.Form
    Protected WithEvents frmDetallePallets As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelDetallePallets As System.Web.UI.MobileControls.Panel
    Protected WithEvents StyleSheet1 As System.Web.UI.MobileControls.StyleSheet
    Protected WithEvents Devicespecific4 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelError As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmError As System.Web.UI.MobileControls.Form
    Protected WithEvents frmSalida As System.Web.UI.MobileControls.Form
    Protected WithEvents frmRewind As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelNoAcceso As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNoAcceso As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific1 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific2 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific3 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific5 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents frmSeleccionaUbicacion As System.Web.UI.MobileControls.Form

#End Region

#Region "Dclaraciones "

    ''' <summary>
    ''' Page_Load creates this object list command again on every request, and addCommand attaches
    ''' it whenever the list shows its commands.
    ''' </summary>
    Public cmdSelConjunto As ObjectListCommand

#End Region

#Region " Procedimientos del web form generados por el Diseñador de Web forms "

#End Region

    '************************************************
    '*                                               
    '*    Aqui inician los procedimientos        
    '*    del web form         
    '*                                             
    '************************************************

#Region "Funciones y Rutinas"

    ''' <summary>
    ''' Builds a string by joining every request parameter key that starts with "_ctl", in key
    ''' order.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim iIndex As Double
        Dim sObjeto As String
        Dim sCadenaFlujo As String

        iIndex = 0

        Do
            ' The keys are read by position, so the order of the request's Params collection
            ' decides the order of the joined keys.
            sObjeto = Page.Request.Params.Keys(iIndex)

            If InStr(sObjeto, "_ctl") = 1 Then
                sCadenaFlujo = sCadenaFlujo & sObjeto
            End If

            iIndex = iIndex + 1
        Loop While ((iIndex < Page.Request.Params.Count) And sObjeto <> "ASP.NET_SessionId")
        Return sCadenaFlujo
    End Function
    ''' <summary>
    ''' Loads the user's warehouse and, when it is valid, syncs the company and role between the
    ''' session and the stored user variables. Returns False and sets the error label on any
    ''' problem.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        'Historial de cambios
        ' DESCRIPCION				    FECHA
        ' Se separo la validación de la sesio	    11 Abr 2006

        Dim LblErrorMsg As System.Web.UI.MobileControls.Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        ' The identity name is the key for every stored user variable read or written here.
        Dim UsuarioID As String = Me.User.Identity.Name
        Dim iRes As Long = 0
        Dim blnRes As Boolean = True
        Dim UsuarioBodegaCompania1 As New UsuarioBodegaCompania_Class
        Dim dtsBodegas As DataSet
        Dim VariablesRF As New VariablesRF_Class

        lblErrorMsg.Text = Nothing

        UsuarioBodegaCompania1.IDUsuario = UsuarioID
        dtsBodegas = UsuarioBodegaCompania1.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not (UsuarioBodegaCompania1.Err) Then

            ' Only a result of exactly one row counts as a valid setup. Zero rows also falls to
            ' the Else branch and gets the same message.
            If dtsBodegas.Tables(0).Rows.Count = 1 Then
                ' The single warehouse id is stored as IDBodega. cmdAceptaUbicacion later reads it
                ' back and passes it to the transfer.
                iRes = CLng(dtsBodegas.Tables(0).Rows(0).Item("IDBodega"))
                ' FIN SELECCIONA PRIMER BODEGA DEL USUARIO

                VariablesRF.Escribe(Me.User.Identity.Name, "IDBodega", iRes.ToString)

                ' Selecciona Compañía
                If Session("Cia") = Nothing Then
                    ' When the session has lost its company, the value is restored from the stored
                    ' IDCia variable. When the session still has it, the stored copy is
                    ' overwritten instead, so the session value wins.
                    VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDCia")

                    If Not (VariablesRF.Err) Then
                        Session("Cia") = CLng(VariablesRF.Valor)
                    Else
                        blnRes = False
                    End If
                Else
                    VariablesRF.Escribe(Me.User.Identity.Name, "IDCia", Session("Cia").ToString)
                End If
                'FIN

                ' Selecciona Rol
                If Session("Rol") = Nothing Then
                    ' The role follows the same pattern as the company. A session value overwrites
                    ' the stored IDRol, and a missing one is restored from it.
                    VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDRol")

                    If Not (VariablesRF.Err) Then
                        Session("Rol") = CLng(VariablesRF.Valor)
                    Else
                        blnRes = False
                    End If
                Else
                    VariablesRF.Escribe(Me.User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If
                ' Fin Selecciona Rol

                If Not (blnRes) Then
                    LblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                    ' Setting FormaActual to Menu makes the next errorResume call send the user
                    ' back to the submenu through _goBack.
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                End If
            Else
                blnRes = False
                LblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
            End If
        Else
            blnRes = False
            LblErrorMsg.Text = UsuarioBodegaCompania1.ErrorStr
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
        End If

        ' The DataSet is disposed on every path, including the error paths, before the result is
        ' returned.
        If Not dtsBodegas Is Nothing Then
            dtsBodegas.Dispose()
            dtsBodegas = Nothing
        End If

        Return blnRes
        'FIN
    End Function
    ''' <summary>
    ''' Deletes all of the user's stored variables by user and redirects to the transfer submenu.
    ''' This also wipes FormaActual and the pallet lists, so the next visit starts from scratch.
    ''' </summary>
    Private Sub _goBack()
        '-- histoial de cambios
        '-- DESCRIPCION		FECHA
        '-- se separo la logica de vuelta del form	19 Abr 2006

        Dim VariablesRF As New VariablesRF_Class

        VariablesRF.IDUsuario = Me.User.Identity.Name
        VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Traspaso")
    End Sub

    ''' <summary>
    ''' Shows the form recorded in FormaActual. Page_Load calls it on a fresh load, and the error
    ''' form's accept button calls it. Any recorded value not listed below leaves the active form
    ''' unchanged.
    ''' </summary>
    Private Sub errorResume()
        ' DECRIPCION                        FECHA
        ' SE AGREGO FLUJO PARA DETALLES PALLET		    11 ABR 2006
        Dim VariablesRF As New VariablesRF_Class
        Dim _pantalla As String
        Dim _cadParams As Array

        VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")

        _pantalla = VariablesRF.Valor

        Select Case _pantalla
            Case "frmSeleccionaPallet"
                ActiveForm = Me.frmSeleccionaPallet

            ' The pallet detail view is not restored itself. Both values reopen the location form
            ' with the current head of the Pallet list.
            Case "frmSeleccionaUbicacion", "frmDetallePallets"
                Dim LblPallet As System.Web.UI.MobileControls.Label = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("lblPalletVal"), System.Web.UI.MobileControls.Label)
                Dim txtLoteProveedor As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("txtLoteProveedor"), System.Web.UI.MobileControls.TextBox)
                Dim txtLoteFabricante As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("txtLoteFabricante"), System.Web.UI.MobileControls.TextBox)
                Dim txtObservacion As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("txtObservacion"), System.Web.UI.MobileControls.TextBox)
                Dim lblLoteProveedor As System.Web.UI.MobileControls.Label = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("lblLoteProveedor"), System.Web.UI.MobileControls.Label)
                Dim lblLoteFabricante As System.Web.UI.MobileControls.Label = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("lblLoteFabricante"), System.Web.UI.MobileControls.Label)
                Dim lblObservacion As System.Web.UI.MobileControls.Label = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("lblObservacion"), System.Web.UI.MobileControls.Label)

                ' cambia el estado de la pantalla para ir al ingreso de pallets
                If VariablesRF.Valor = "frmDetallePallets" Then
                    ' The stored state is also moved back to frmSeleccionaUbicacion, so that
                    ' controlDePantallas accepts the location form's buttons on the next postback.
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaUbicacion")
                End If

                ' The lot and observation fields are hidden only for the exact value "NO".
                ' inicializaSeleccionaUbicacion shows them only for "SI" or "OB".
                If VariablesRF.ObtieneValor(Me.User.Identity.Name, "EdicionTraspaso") = "NO" Then
                    txtLoteProveedor.Visible = False
                    txtLoteFabricante.Visible = False
                    txtObservacion.Visible = False

                    lblLoteProveedor.Visible = False
                    lblLoteFabricante.Visible = False
                    lblObservacion.Visible = False
                End If

                ' Pallet is newest-first and comma-terminated. For example, "B,A," splits to B, A
                ' and an empty item, so B is the pallet shown as awaiting its destination.
                _cadParams = VariablesRF.ObtieneValor(Me.User.Identity.Name, "Pallet").Split(",")
                LblPallet.Text = _cadParams(0)

                ActiveForm = Me.frmSeleccionaUbicacion

            Case "frmOtra"
                ActiveForm = Me.frmOtra

            Case "Menu"
                _goBack()

        End Select
    End Sub
    ''' <summary>
    ''' Compares the stored FormaActual with the form the caller expects. On a mismatch it sets the
    ''' out-of-sequence message, calls _ActivaPantalla with the stored name and returns False, so
    ''' the caller shows frmError. The error form's accept button then resumes at the recorded
    ''' screen.
    ''' </summary>
    Private Function controlDePantallas(ByVal _pantalla As String) As Boolean
        Dim LblErrorMsg As System.Web.UI.MobileControls.Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim blnRes As Boolean

        VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")

        If VariablesRF.Valor <> _pantalla Then
            LblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _ActivaPantalla(VariablesRF.Valor)
            blnRes = False
        Else
            blnRes = True
        End If

        Return blnRes
    End Function

#End Region

#Region " Validaciones "

    ''' <summary>
    ''' Checks the user's permission for this module and records the outcome as PermisoModulo "SI"
    ''' or "NO". The message label is filled only on denial.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        '********************************************************
        '* Valida los permisos del usuario por tarea
        '********************************************************
        Dim Seguridad As New Seguridad_Class
        Dim LblMsgAcceso As System.Web.UI.MobileControls.Label = CType(Me.PanelNoAcceso.Content.FindControl("lblMsgAcceso"), System.Web.UI.MobileControls.Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim blnResult As Boolean = False

        ' Restaura el rol de la sesión desde las variables del usuario
        If Session("Rol") = Nothing Then
            VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
            If Not (VariablesRF.Err) Then
                Session("Rol") = CLng(VariablesRF.Valor)
            End If
        End If

        ' Permisos Aceptacion Mov. Radio
        If Not Seguridad.Valida(Me.User.Identity.Name, CInt(Session("Rol")), 1, 8, 20, 5) Then
            ' When InicioProceso is False, the denial message is extended with the role and user
            ' names and a note that the module process was left unfinished.
            LblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            If Not InicioProceso Then
                LblMsgAcceso.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                LblMsgAcceso.Text += Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                LblMsgAcceso.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If

            VariablesRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            VariablesRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            blnResult = True
        End If

        VariablesRF = Nothing

        Return blnResult
    End Function
    ''' <summary>
    ''' Branches on a form name. Each listed case has an empty body, so the visible form is chosen
    ''' by the code that runs after this call.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal _pantalla As String)
        Select Case _pantalla
            Case "frmSeleccionaPallet"

            Case "frmSeleccionaUbicacion"

            Case "frmOtra"

            Case "frmError"

            Case "frmDetallePallets"

        End Select
    End Sub
    ''' <summary>
    ''' Leaves the access-denied form for the transfer submenu. Unlike _goBack, it does not delete
    ''' the user's stored variables.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Traspaso")
    End Sub

#End Region

#Region " Evemtos del Formulario "

    ''' <summary>
    ''' Startup runs only on the first GET. Postbacks skip straight to styling and then to the event
    ''' handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        Dim LblErrorMsg As System.Web.UI.MobileControls.Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim VariablesRF As New VariablesRF_Class

        ' The command is rebuilt on every request, because addCommand needs the instance during
        ' postbacks as well.
        Me.cmdSelConjunto = New ObjectListCommand("Seleccionar", "Seleccionar")

        If Not Page.IsPostBack Then
            ' Valida que el usuario tenga acceso a esta pantalla
            If ValidaPermisos(True) Then
                VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "URL")
                ' If the stored URL names a different page, the user is sent there to finish that
                ' process first. The stored URL is rewritten to this page only afterwards.
                If Not VariablesRF.Err And VariablesRF.Valor <> Nothing Then
                    If VariablesRF.Valor <> "/LORSANIX/Radio/Traspasos/ra_Traspasos.aspx" Then
                        RedirectToMobilePage(VariablesRF.Valor)
                    End If
                End If

                ' The URL is recorded before the warehouse check, so it is set on every path that
                ' passed the permission check.
                VariablesRF.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Traspasos/ra_Traspasos.aspx")

                ' Busca su bodega activa; si es util selecciona la compañia y el rol
                If _usuarioBodega() Then
                    ' verifica que se encuentra en la última pantalla
                    VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")

                    ' A readable FormaActual means a process is in progress, so errorResume
                    ' reopens it. A read error is treated as a new process that starts at pallet
                    ' selection.
                    If Not VariablesRF.Err Then
                        ' activa pantalla en proceso
                        _ActivaPantalla(VariablesRF.Valor)
                        ' realiza resume de acciones
                        errorResume()
                    Else
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
                        ActiveForm = Me.frmSeleccionaPallet
                    End If
                Else
                    lblErrorMsg.Text = "Error en el perfil del usuario. Consulte a su Administrador."
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                    ' Recording Menu makes the error form's accept button return the user to the
                    ' submenu.
                    ActiveForm = Me.frmError
                End If
            Else
                ActiveForm = Me.frmNoAcceso
            End If
        End If

        ' Runs on every request. Page_Load runs before the postback handlers, so the form passed
        ' here is the one active at load time, not the one a handler chooses later.
        AsignaEstiloRF(ActiveForm)
    End Sub

    ''' <summary>
    ''' Adds a scanned id to the pending list and stays on the pallet form, so more items can be
    ''' scanned. The id is first reserved for the user and then resolved as a pallet or, failing
    ''' that, as a container.
    ''' </summary>
    Public Sub cmdAgregarConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Conf As New ConfiguracionCompania_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim Traspaso1 As New Traspaso_Class
        Dim Conjunto As New Conjunto_Class
        Dim dts As DataSet
        Dim dtt As DataTable
        Dim txtConjuntoID As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaPallet.Content.FindControl("txtConjuntoID"), System.Web.UI.MobileControls.TextBox)
        Dim lblError As System.Web.UI.MobileControls.Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim ubicacionRF As String = ""
        Dim palletsRF As String = ""
        Dim contenedor As New Contenedor_Class

        If Me.controlDePantallas("frmSeleccionaPallet") Then
            ' Aparta conjunto para traspaso
            Traspaso1.ApartaConjuntoParaTraspaso(txtConjuntoID.Text, Me.User.Identity.Name)

            If Not Traspaso1.Err Then
                Conjunto.IDConjunto = txtConjuntoID.Text
                ' Exactly one matching row means the id is a single pallet. Any other count falls
                ' through to the container lookup.
                dts = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendienteSinApartar)

                ubicacionRF = VariablesRF.ObtieneValor(Me.User.Identity.Name, "Ubicacion")
                ' IIf evaluates both of its arguments, so the stored Pallet value is read twice. A
                ' missing value becomes an empty string.
                palletsRF = IIf(VariablesRF.ObtieneValor(Me.User.Identity.Name, "Pallet") = Nothing, "", VariablesRF.ObtieneValor(Me.User.Identity.Name, "Pallet"))

                If Not Conjunto.Err Then
                    dtt = dts.Tables(0)

                    If (dtt.Rows.Count = 1) Then
                        ' In VB a string compared with Nothing is also equal when it is empty. So
                        ' an empty or absent Ubicacion accepts the first item, and later items
                        ' must match its location.
                        If ubicacionRF = Nothing Or ubicacionRF = dtt.Rows(0).Item("IDUbicacion") Then
                            txtConjuntoID.Text = txtConjuntoID.Text.Trim
                            ' Both sides are wrapped in commas so that only whole ids match. For
                            ' example, with a list of "B,A,", scanning A finds ",A," in ",B,A,"
                            ' and the input is blanked, so the list is rewritten unchanged.
                            If ("," & palletsRF).Contains("," & txtConjuntoID.Text & ",") Then
                                txtConjuntoID.Text = ""
                            Else
                                txtConjuntoID.Text = txtConjuntoID.Text & ","
                            End If
                            ' The new id is prefixed, which keeps the list newest-first. For
                            ' example, adding C to "B,A," stores "C,B,A,".
                            VariablesRF.Escribe(Me.User.Identity.Name, "Pallet", txtConjuntoID.Text & palletsRF)
                            ' The first accepted item fixes the source location, and every later
                            ' scan is compared against it.
                            VariablesRF.Escribe(Me.User.Identity.Name, "Ubicacion", dtt.Rows(0).Item("IDUbicacion"))
                            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")

                            txtConjuntoID.Text = Nothing
                            Me.ActiveForm = Me.frmSeleccionaPallet
                        Else
                            ' The id is given a trailing comma before formatting, matching the
                            ' comma-terminated list format that cmdCancelaUbicacion also passes to
                            ' this call.
                            Traspaso1.RechazaConjuntoParaTraspaso(GeneralRF_Module.DarFormatoSQLCadenaConComas(txtConjuntoID.Text.Trim & ","), Me.User.Identity.Name)
                            lblError.Text = "El pallet ingresado tiene una ubicación distinta a la del pallet anterior"
                            ActiveForm = Me.frmError
                        End If
                    Else
                        ' When the id does not resolve to exactly one pallet, it is looked up as a
                        ' container, and the first row's location is used.
                        contenedor.IDContenedor = txtConjuntoID.Text
                        dts = contenedor.Selecciona(Contenedor_Class.OpcionConsulta.SeleccionaPorUbicacionContenedor)

                        If Not contenedor.Err Then
                            dtt = dts.Tables(0)
                            If dtt.Rows.Count > 0 Then
                                If ubicacionRF = Nothing Or ubicacionRF = dtt.Rows(0).Item("IDUbicacion") Then
                                    txtConjuntoID.Text = txtConjuntoID.Text.Trim
                                    ' This duplicate test searches the raw list without
                                    ' surrounding commas, unlike the pallet branch above.
                                    If palletsRF.Contains(txtConjuntoID.Text) Then
                                        txtConjuntoID.Text = ""
                                    Else
                                        txtConjuntoID.Text = txtConjuntoID.Text & ","
                                    End If
                                    VariablesRF.Escribe(Me.User.Identity.Name, "Pallet", txtConjuntoID.Text & palletsRF)
                                    VariablesRF.Escribe(Me.User.Identity.Name, "Ubicacion", dtt.Rows(0).Item("IDUbicacion"))
                                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")

                                    txtConjuntoID.Text = Nothing
                                    Me.ActiveForm = Me.frmSeleccionaPallet
                                Else
                                    lblError.Text = "El pallet ingresado tiene una ubicación distinta a la del pallet anterior"
                                    ActiveForm = Me.frmError
                                End If
                            Else
                                lblError.Text = "El pallet ingresado no es valido"
                                ActiveForm = Me.frmError

                            End If
                        Else
                            lblError.Text = contenedor.ErrorStr
                            ' After a lookup failure the state becomes frmOtra, so accepting the
                            ' error moves the user to that form.
                            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmOtra")
                            ActiveForm = Me.frmError
                        End If
                    End If
                Else
                    lblError.Text = Conjunto.ErrorStr
                    Me.ActiveForm = Me.frmError
                End If
            Else
                lblError.Text = Traspaso1.ErrorStr
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmOtra")
                Me.ActiveForm = Me.frmError
            End If
        Else
            ' controlDePantallas has already set the message, so only the error form needs to be
            ' shown.
            ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Same reservation and pallet-or-container resolution as cmdAgregarConjunto. Here, though, a
    ''' valid id ends the scanning and opens the location form through
    ''' inicializaSeleccionaUbicacion.
    ''' </summary>
    Public Sub cmdAceptaConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class
        Dim Traspaso1 As New Traspaso_Class
        Dim Conjunto As New Conjunto_Class
        Dim dts As DataSet
        Dim dtt As DataTable
        Dim txtConjuntoID As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaPallet.Content.FindControl("txtConjuntoID"), System.Web.UI.MobileControls.TextBox)
        Dim lblError As System.Web.UI.MobileControls.Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim ubicacionRF As String = ""
        Dim palletsRF As String = ""
        Dim contenedor As New Contenedor_Class

        If Me.controlDePantallas("frmSeleccionaPallet") Then
            ' Aparta conjunto para traspaso
            Traspaso1.ApartaConjuntoParaTraspaso(txtConjuntoID.Text, Me.User.Identity.Name)

            If Not Traspaso1.Err Then
                Conjunto.IDConjunto = txtConjuntoID.Text
                dts = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendienteSinApartar)

                ubicacionRF = VariablesRF.ObtieneValor(Me.User.Identity.Name, "Ubicacion")
                palletsRF = IIf(VariablesRF.ObtieneValor(Me.User.Identity.Name, "Pallet") = Nothing, "", VariablesRF.ObtieneValor(Me.User.Identity.Name, "Pallet"))

                If Not Conjunto.Err Then
                    dtt = dts.Tables(0)

                    If (dtt.Rows.Count = 1) Then
                        ' The row value is passed ByRef to a String parameter, so VB converts it
                        ' to a string for the call.
                        inicializaSeleccionaUbicacion(ubicacionRF, dtt.Rows(0).Item("IDUbicacion"), VariablesRF, palletsRF, txtConjuntoID.Text)
                    Else
                        contenedor.IDContenedor = txtConjuntoID.Text
                        dts = contenedor.Selecciona(Contenedor_Class.OpcionConsulta.SeleccionaPorUbicacionContenedor)

                        If Not contenedor.Err Then
                            dtt = dts.Tables(0)
                            If dtt.Rows.Count > 0 Then
                                inicializaSeleccionaUbicacion(ubicacionRF, dtt.Rows(0).Item("IDUbicacion"), VariablesRF, palletsRF, txtConjuntoID.Text)
                            Else
                                lblError.Text = "El pallet ingresado no es valido"
                                ActiveForm = Me.frmError
                            End If
                        Else
                            lblError.Text = contenedor.ErrorStr
                            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmOtra")
                            ActiveForm = Me.frmError
                        End If
                    End If
                Else
                    lblError.Text = Conjunto.ErrorStr
                    ' Unlike the add handler, a pallet lookup error here also records frmOtra as
                    ' the next screen.
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmOtra")
                    Me.ActiveForm = Me.frmError
                End If
            Else
                lblError.Text = Traspaso1.ErrorStr
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmOtra")
                Me.ActiveForm = Me.frmError
            End If
        Else
            ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Checks that the last scanned id shares the stored source location. It then stores the final
    ''' pending list, the company's edit mode and the new state, and opens the location form showing
    ''' the list's first item.
    ''' </summary>
    Private Sub inicializaSeleccionaUbicacion(ByRef _ubicacionRF As String, ByRef _ubicacionPallet As String, ByRef _VariablesRF As VariablesRF_Class, ByRef _palletsRF As String, ByVal txtConjuntoID As String)
        Dim txtUbicacionID As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("txtUbicacionID"), System.Web.UI.MobileControls.TextBox)
        Dim txtLoteProveedor As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("txtLoteProveedor"), System.Web.UI.MobileControls.TextBox)
        Dim txtLoteFabricante As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("txtLoteFabricante"), System.Web.UI.MobileControls.TextBox)
        Dim txtObservacion As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("txtObservacion"), System.Web.UI.MobileControls.TextBox)

        Dim lblLoteProveedor As System.Web.UI.MobileControls.Label = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("lblLoteProveedor"), System.Web.UI.MobileControls.Label)
        Dim lblLoteFabricante As System.Web.UI.MobileControls.Label = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("lblLoteFabricante"), System.Web.UI.MobileControls.Label)
        Dim lblObservacion As System.Web.UI.MobileControls.Label = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("lblObservacion"), System.Web.UI.MobileControls.Label)

        Dim lblPallet As System.Web.UI.MobileControls.Label = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("lblPalletVal"), System.Web.UI.MobileControls.Label)
        Dim lblError As System.Web.UI.MobileControls.Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim conf As New ConfiguracionCompania_Class

        ' validación de la ubicación del pallet con objeto de asegurar que los pallets son de la misma ubicación
        If _ubicacionRF = Nothing Or _ubicacionRF = _ubicacionPallet Then

            '==Lote Pro Lote
            txtLoteProveedor.Visible = False
            txtLoteFabricante.Visible = False
            txtObservacion.Visible = False

            lblLoteProveedor.Visible = False
            lblLoteFabricante.Visible = False
            lblObservacion.Visible = False

            conf.IDCompania = CLng(Session("Cia"))
            conf.SeleccionaProceso()
            If Not conf.Err Then
                ' "SI" and "OB" both show the fields. cmdAceptaUbicacion additionally requires an
                ' observation when the value is "OB".
                If conf.EdicionTraspaso = "SI" Or conf.EdicionTraspaso = "OB" Then
                    txtLoteProveedor.Visible = True
                    txtLoteFabricante.Visible = True
                    txtObservacion.Visible = True

                    lblLoteProveedor.Visible = True
                    lblLoteFabricante.Visible = True
                    lblObservacion.Visible = True
                End If
            End If

            txtUbicacionID.Text = Nothing
            txtObservacion.Text = Nothing
            txtConjuntoID = txtConjuntoID.Trim
            ' This test is a plain substring check on the list. A found id adds nothing, and a new
            ' one gets its trailing comma.
            If _palletsRF.Contains(txtConjuntoID) Then
                txtConjuntoID = ""
            Else
                txtConjuntoID = txtConjuntoID & ","
            End If
            ' The edit mode is stored per user, so that errorResume and cmdAceptaUbicacion can use
            ' it without reading the company configuration again.
            _VariablesRF.Escribe(Me.User.Identity.Name, "EdicionTraspaso", conf.EdicionTraspaso)
            _VariablesRF.Escribe(Me.User.Identity.Name, "Pallet", txtConjuntoID & _palletsRF)
            _VariablesRF.Escribe(Me.User.Identity.Name, "Ubicacion", _ubicacionPallet)
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaUbicacion")

            ' Splitting the newly built list puts the newest id first. For example, "C," prefixed
            ' to "B,A," shows C.
            Dim _cadParams As Array = (txtConjuntoID & _palletsRF).Split(",")
            lblPallet.Text = _cadParams(0)

            Me.ActiveForm = Me.frmSeleccionaUbicacion
        Else
            lblError.Text = "El pallet ingresado tiene una ubicación distinta a la del pallet anterior"
            ActiveForm = Me.frmError
        End If
        conf = Nothing
    End Sub
    ''' <summary>
    ''' Leaves pallet selection for frmOtra and records that form, so a reload resumes there.
    ''' </summary>
    Public Sub cmdCancelaConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class

        If Me.controlDePantallas("frmSeleccionaPallet") Then
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmOtra")
            Me.ActiveForm = Me.frmOtra
        Else
            Me.ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' Transfers the head of the pending list to the typed location. It then either advances to the
    ''' next pending item or, after the last one, clears the process keys and goes to frmOtra.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class
        Dim Traspaso1 As New Traspaso_Class
        Dim txtUbicacionID As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("txtUbicacionID"), System.Web.UI.MobileControls.TextBox)
        Dim txtLoteProveedor As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("txtLoteProveedor"), System.Web.UI.MobileControls.TextBox)
        Dim txtLoteFabricante As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("txtLoteFabricante"), System.Web.UI.MobileControls.TextBox)
        Dim txtObservacion As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("txtObservacion"), System.Web.UI.MobileControls.TextBox)
        Dim lblPallet As System.Web.UI.MobileControls.Label = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("lblPalletVal"), System.Web.UI.MobileControls.Label)
        Dim lblError As System.Web.UI.MobileControls.Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)

        VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "EdicionTraspaso")
        ' The observation check runs before the screen check. Mode "OB" with an empty observation
        ' is rejected without looking at FormaActual.
        If ((VariablesRF.Valor <> "OB") Or ((VariablesRF.Valor = "OB") And (txtObservacion.Text <> Nothing))) Then
            If Me.controlDePantallas("frmSeleccionaUbicacion") Then
                If txtUbicacionID.Text <> Nothing Then
                    If IsNumeric(txtUbicacionID.Text) Then
                        Dim _classVars As Array
                        Dim _pallet As String

                        VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "Pallet")
                        ' The trailing comma is removed before splitting, so "B,A," becomes "B,A",
                        ' which yields B and A. This relies on each add having ended the list with
                        ' a comma.
                        VariablesRF.Valor = VariablesRF.Valor.Substring(0, VariablesRF.Valor.Length - 1)
                        _classVars = Split(VariablesRF.Valor, ",")
                        _pallet = _classVars(0)

                        VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
                        Dim _IDBodega As String = VariablesRF.Valor

                        VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                        Dim _IDRol As String = VariablesRF.Valor

                        Dim _palletSaved As String
                        VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "PalletSaved")
                        ' Already-transferred items are kept separately in PalletSaved, newest
                        ' first, and cmdVista displays them.
                        _palletSaved = IIf(VariablesRF.Valor = Nothing, "", VariablesRF.Valor)

                        VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "EdicionTraspaso")

                        If (VariablesRF.Valor = "SI") Or (VariablesRF.Valor = "OB") Then
                            ' The lot and observation edits are written before the transfer call,
                            ' so they are saved whatever the transfer returns.
                            EdicionDatos(_pallet)
                        End If

                        ' The role is stored as text and is converted through Long to Integer for
                        ' the call.
                        Traspaso1.TraspasoInterno(_pallet, Me.User.Identity.Name, CLng(_IDBodega), CLng(txtUbicacionID.Text), CInt(CLng(_IDRol)))

                        If Traspaso1.Err Then
                            lblError.Text = Traspaso1.ErrorStr
                            ' On failure the list is left untouched and the state stays on the
                            ' location form, so the same head item is retried.
                            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaUbicacion")
                            Me.ActiveForm = Me.frmError
                        Else
                            ' A single item means this was the last one. Every transfer key except
                            ' FormaActual is deleted, so the next process starts with an empty
                            ' list.
                            If _classVars.Length = 1 Then
                                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmOtra")
                                VariablesRF.Elimina(Me.User.Identity.Name, "EdicionTraspaso")
                                VariablesRF.Elimina(Me.User.Identity.Name, "Pallet")
                                VariablesRF.Elimina(Me.User.Identity.Name, "PalletSaved")
                                VariablesRF.Elimina(Me.User.Identity.Name, "Ubicacion")
                                Me.ActiveForm = Me.frmOtra
                                lblPallet.Text = Nothing
                            Else
                                ' The finished item is prefixed to PalletSaved. The remaining
                                ' items are then re-joined with trailing commas. For example, B
                                ' and A give PalletSaved "B,..." and Pallet "A,", and A is shown
                                ' as the next item.
                                VariablesRF.Escribe(Me.User.Identity.Name, "PalletSaved", _pallet & "," & _palletSaved)
                                _pallet = ""
                                Dim i As Integer
                                For i = 2 To _classVars.Length
                                    _pallet &= _classVars(i - 1) + ","
                                Next
                                lblPallet.Text = _classVars(1)
                                VariablesRF.Escribe(Me.User.Identity.Name, "Pallet", _pallet)
                                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaUbicacion")
                                Me.ActiveForm = Me.frmSeleccionaUbicacion
                            End If
                            txtUbicacionID.Text = Nothing
                            txtLoteFabricante.Text = Nothing
                            txtLoteFabricante.Text = Nothing
                            txtObservacion.Text = Nothing
                        End If
                    Else
                        lblError.Text = "Datos invalidos, favor de verificar"
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaUbicacion")
                        Me.ActiveForm = Me.frmError
                    End If
                Else
                    lblError.Text = "Datos invalidos, favor de verificar"
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaUbicacion")
                    Me.ActiveForm = Me.frmError
                End If
            Else
                Me.ActiveForm = Me.frmError
            End If
        Else
            lblError.Text = "Datos invalidos, favor de verificar"
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaUbicacion")
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
        Traspaso1 = Nothing
    End Sub
  
    ''' <summary>
    ''' Releases every item still pending in Pallet by sending the whole list, formatted by
    ''' DarFormatoSQLCadenaConComas, to RechazaConjuntoParaTraspaso. Items already moved to
    ''' PalletSaved are not included.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Traspaso1 As New Traspaso_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim lblError As System.Web.UI.MobileControls.Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)

        If Me.controlDePantallas("frmSeleccionaUbicacion") Then
            Dim _palletSaved As String

            VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "Pallet")
            _palletSaved = GeneralRF_Module.DarFormatoSQLCadenaConComas(VariablesRF.Valor)
            Traspaso1.RechazaConjuntoParaTraspaso(_palletSaved, Me.User.Identity.Name)
            If Traspaso1.Err Then
                lblError.Text = Traspaso1.ErrorStr
                ' If the release fails, FormaActual is set to Menu, so accepting the error leaves
                ' the module through _goBack.
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                Me.ActiveForm = Me.frmError
            Else
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmOtra")
                Me.ActiveForm = Me.frmOtra
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Accepting an error resumes at whatever form FormaActual records at that moment.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        errorResume()
    End Sub

    ''' <summary>
    ''' Activating this form exits the module through _goBack, which also deletes the user's stored
    ''' variables.
    ''' </summary>
    Private Sub frmSalida_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmSalida.Activate
        _goBack()
    End Sub

    ''' <summary>
    ''' Restarts the transfer. It deletes the location, both pallet lists and the edit mode, and
    ''' reopens pallet selection with an empty input.
    ''' </summary>
    Private Sub frmRewind_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmRewind.Activate
        Dim txtConjuntoID As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaPallet.Content.FindControl("txtConjuntoID"), System.Web.UI.MobileControls.TextBox)
        Dim VariablesRF As New VariablesRF_Class

        txtConjuntoID.Text = Nothing
        VariablesRF.Elimina(Me.User.Identity.Name, "Ubicacion")
        VariablesRF.Elimina(Me.User.Identity.Name, "Pallet")
        VariablesRF.Elimina(Me.User.Identity.Name, "PalletSaved")
        VariablesRF.Elimina(Me.User.Identity.Name, "EdicionTraspaso")
        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
        Me.ActiveForm = Me.frmSeleccionaPallet
    End Sub

    ''' <summary>
    ''' An expired view state cannot restore the mobile forms, so the user is redirected to the
    ''' timeout page.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

    ''' <summary>
    ''' Applies the typed lot and observation values to each pallet found for the given id in a
    ''' general search by container. Only non-empty fields are overwritten, and single quotes are
    ''' stripped first.
    ''' </summary>
    Public Sub EdicionDatos(ByVal _IDConjunto As String)
        Dim txtLoteProveedor As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("txtLoteProveedor"), System.Web.UI.MobileControls.TextBox)
        Dim txtLoteFabricante As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("txtLoteFabricante"), System.Web.UI.MobileControls.TextBox)
        Dim txtObservacion As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionaUbicacion.Content.FindControl("txtObservacion"), System.Web.UI.MobileControls.TextBox)

        Dim Conjunto As New Conjunto_Class
        Dim Conjunto2 As New Conjunto_Class
        Dim dts As DataSet
        Dim dtt As DataTable
        Dim contLin As Integer = 0
        Dim reg As DataRow

        ' The id is assigned to IDContenedor and the search is called with False. Each returned
        ' row supplies an IDConjunto to load and modify.
        Conjunto.IDContenedor = _IDConjunto
        dts = Conjunto.SeleccionaBuscaGeneral(False)

        If Not Conjunto.Err Then
            dtt = dts.Tables(0)
            If dtt.Rows.Count > 0 Then

                For Each reg In dtt.Rows
                    ' contLin counts rows alongside the For Each loop and is used to index the
                    ' rows instead of reg.
                    Conjunto2.IDConjunto = dtt.Rows(contLin).Item("IDConjunto")
                    Conjunto2.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

                    ' A row whose key lookup fails is skipped without a message, and the loop
                    ' continues with the next row.
                    If Not Conjunto2.Err Then
                        If txtLoteFabricante.Text <> Nothing Then
                            Conjunto2.LoteFabricante = txtLoteFabricante.Text.Replace("'", "")
                        End If

                        If txtLoteProveedor.Text <> Nothing Then
                            Conjunto2.LoteProveedor = txtLoteProveedor.Text.Replace("'", "")
                        End If

                        If txtObservacion.Text <> Nothing Then
                            Conjunto2.Observacion = txtObservacion.Text.Replace("'", "")
                        End If
                        Conjunto2.Modifica()
                        ' End Modificacion de datos del conjunto
                    End If

                    contLin += 1 'Incrmentamos el indice 
                Next
            End If
        End If

        ' The inputs are cleared afterwards, so the values are not applied again to the next
        ' pending item.
        txtLoteFabricante.Text = Nothing
        txtLoteProveedor.Text = Nothing
        txtObservacion.Text = Nothing

        If Not dts Is Nothing Then
            dts.Dispose()
            dts = Nothing
        End If

        If Not dtt Is Nothing Then
            dtt.Dispose()
            dtt = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Lists the items already transferred in this process, using PalletSaved, and switches to the
    ''' detail form.
    ''' </summary>
    Public Sub cmdVista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' DESCRIPCION                FECHA
        ' SE AGREGO EVENTO PARA LA VISTA DE PALLETS GUARDADOS    21 ABR 2006
        Dim lblError As System.Web.UI.MobileControls.Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim olConjuntos As System.Web.UI.MobileControls.ObjectList = CType(Me.PanelDetallePallets.Content.FindControl("olConjuntos"), System.Web.UI.MobileControls.ObjectList)
        Dim Pallets As New Conjunto_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim dts As DataSet
        Dim palletsRF As String

        palletsRF = VariablesRF.ObtieneValor(Me.User.Identity.Name, "PalletSaved")
        ' A lone comma stands for an empty PalletSaved. It is still formatted into IDConjunto, but
        ' the query runs only when the list is not that marker.
        palletsRF = IIf(palletsRF = Nothing, ",", palletsRF)
        Pallets.IDConjunto = Trim(GeneralRF_Module.DarFormatoSQLCadenaConComas(palletsRF))

        If palletsRF <> "," Then
            dts = Pallets.SeleccionaLlaveContenedor()

            If Not Pallets.Err Then
                olConjuntos.DataSource = dts
                olConjuntos.MoreText = "Ver"
                olConjuntos.DataBind()

                ' VISTA PANTALLA A VISUALIZAR PALLETS ALMACENADOS
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmDetallePallets")
                Me.ActiveForm = Me.frmDetallePallets
            Else
                lblError.Text = Pallets.ErrorStr
                Me.ActiveForm = Me.frmError
            End If
        Else
            lblError.Text = "No se selecciono ningun Contenedor"
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
        Pallets = Nothing
    End Sub

    ''' <summary>
    ''' Choosing a command on a listed item returns to the location form and resets FormaActual to
    ''' match. The chosen item is not used.
    ''' </summary>
    Public Sub olConjuntos_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim VariablesRF As New VariablesRF_Class
        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaUbicacion")
        Me.ActiveForm = Me.frmSeleccionaUbicacion
    End Sub

    ''' <summary>
    ''' Adds the page's Seleccionar command whenever the list shows commands for an item, because
    ''' the command is not declared in the list itself.
    ''' </summary>
    Public Sub addCommand(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olDetallConjuntosList As ObjectList = CType(Me.PanelDetallePallets.Content.FindControl("olConjuntos"), ObjectList)

        olDetallConjuntosList.Commands.Add(cmdSelConjunto)
    End Sub

    ''' <summary>
    ''' Returns to the location form and records it as current, so the next location postback passes
    ''' controlDePantallas.
    ''' </summary>
    Public Sub cmdCancelarTipoSalida_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class

        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaUbicacion")
        Me.ActiveForm = Me.frmSeleccionaUbicacion
    End Sub

#End Region
End Class
