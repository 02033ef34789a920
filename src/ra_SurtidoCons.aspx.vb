' Drives a handheld consolidated-picking wizard: the operator picks equipment, optionally a
' station and a master label, confirms a start location, optionally confirms the product, enters
' the quantity and pallet taken, and finally drops the goods at a staging location. Progress lives
' in per-user variables read and written through VariablesRF_Class, chiefly "FormaActual" and
' "URL", so Page_Load and the error screen's accept button resume at the recorded step through
' _ActivaForma. Each button handler first calls ValidaFormaRF with its form name and shows
' frmError when that fails; helpers report problems by setting lblErrorMsg and returning False.
' _DatosSurtir collects the identifiers and quantities passed to SurtidoConsolidado_Class or
' ColaTarea_Class; which one is used depends on whether the stored TipoPaquete is "Tarea". After
' each pick _SurtePaquetes reserves the next package at the same location, and when none remain
' _SurteOtroPaquete asks for the next tasks.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.MobileControls
Imports System.Web.Mail
Imports System


''' <summary>
''' Each request builds a new page instance, so values needed from one postback to the next are
''' written to the user variables rather than kept in fields. Moving between steps means assigning
''' ActiveForm, or clearing the variables and redirecting, or redirecting to another stored page.
''' </summary>
Public Class ra_SurtidoCons
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Each step is a Form with a Panel, and the code reaches that step's text boxes and labels by
    ''' ID through Panel.Content.FindControl, so a control ID renamed in the markup comes back as
    ''' Nothing there. frmError, with PanelError's lblErrorMsg, is the shared error screen for every
    ''' step.
    ''' </summary>
    Protected WithEvents Devicespecific4 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelError As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmError As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific17 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelNoAcceso As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNoAcceso As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific6 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionEquipo As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionEquipo As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific9 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionEstacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionEstacion As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific7 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelEtiquetaMaestra As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmEtiquetaMaestra As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific2 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelLocalidadInicial As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmLocalidadInicial As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific15 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelConfirmaSalirSurtido As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConfirmaSalirSurtido As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific10 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelValidaProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmValidaProducto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific1 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionProducto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific3 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelUbicacionFinal As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmUbicacionFinal As System.Web.UI.MobileControls.Form
    Protected WithEvents StyleSheet1 As System.Web.UI.MobileControls.StyleSheet

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Se puede modificar utilizando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Passed to ValidaPermisosRF and ValidaFormaRF and stored as the user's "URL" variable;
    ''' Page_Load and _errorResume compare the stored value with this one to tell whether the user's
    ''' unfinished work belongs to this page or to another.
    ''' </summary>
    Private Const _URLActual As String = "/LORSANIX/Radio/TareaAutomatica/ra_SurtidoCons.aspx"
    ''' <summary>
    ''' Starts empty on each request. Many methods load a field from the user variables only when it
    ''' is still zero or empty, so a value set earlier in the same request, for example IDConjunto
    ''' from _ValidaDatosConjunto, wins over the stored one.
    ''' </summary>
    Private _DatosSurtir As New DatosSurtir_Class 'Almacena datos capturados para realizar el surtido
    ''' <summary>
    ''' Stays Nothing until _ExisteProductoParaSurtir fills it. _ActivafrmSeleccionProducto tests Is
    ''' Nothing to avoid asking the back end twice in one request, and _MuestraDatosSurtido reads it
    ''' without a null check, so it must be set before that call.
    ''' </summary>
    Private _DatosSurtido As DatosSurtido_Class  'Objeto donde se almacenaran los datos de Surtido.

    ''' <summary>
    ''' Final registration of the picked goods in staging. It depends on _DatosSurtir.IDUbicacion
    ''' having been set by _ValidaUbicacionFinal in the same request, which is why
    ''' cmdAceptaUbicacionFinal_Click calls the two in that order. Success resets "YaSurtio" to
    ''' "NO", so a later cancel or "NoHayTareas" resume releases the equipment instead of sending
    ''' the operator back to frmUbicacionFinal.
    ''' </summary>
    Private Function _RegistraProductoEnStaging() As Boolean
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim osurtido As New SurtidoConsolidado_Class
        _RegistraProductoEnStaging = False

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        'Leemos las variables de sesion que se tienen para surtido
        _DatosSurtir.IDEquipo = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEquipo"))
        _DatosSurtir.IDBodega = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        _DatosSurtir.EtiquetaMaestra = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
        _DatosSurtir.IDUsuario = Me.User.Identity.Name

        ' The call's own return is not used; success is read afterwards from osurtido.Err and, on
        ' failure, ErrorStr becomes the text of the error screen the caller shows.
        osurtido.UbicaSurtidoEnAreaStaging(_DatosSurtir)

        If osurtido.Err = False Then
            _RegistraProductoEnStaging = True
            oVariablesRF.Escribe(Me.User.Identity.Name, "YaSurtio", "NO")
        Else
            lblError.Text = osurtido.ErrorStr
        End If

        oVariablesRF = Nothing
        osurtido = Nothing
        Return _RegistraProductoEnStaging

    End Function

    ''' <summary>
    ''' Checks the typed destination in order: not blank, numeric, known in the user's warehouse,
    ''' and with IDUsoUbicacion 6. Only when all pass is the location stored in
    ''' _DatosSurtir.IDUbicacion; each failure leaves its own message. For example "A12" stops at
    ''' the numeric check, while an existing location with another use code gets the not-staging
    ''' message.
    ''' </summary>
    Private Function _ValidaUbicacionFinal() As Boolean

        Dim lblError As Label
        Dim txtUbicacionFinal As TextBox
        Dim oVariablesRF As New VariablesRF_Class()
        Dim oUbicacion As New Ubicacion_Class()
        _ValidaUbicacionFinal = False

        lblError = PanelError.Content.FindControl("lblErrorMsg")
        txtUbicacionFinal = PanelUbicacionFinal.Content.FindControl("txtUbicacionFinal")

        ' For a String, comparing with Nothing is the same as comparing with "", so an empty or
        ' all-space entry takes the final Else branch.
        If Trim(txtUbicacionFinal.Text) <> Nothing Then
            If IsNumeric(Trim(txtUbicacionFinal.Text)) Then

                oUbicacion.IDBodega = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
                oUbicacion.IDUbicacion = CLng(Trim(txtUbicacionFinal.Text))
                oUbicacion.SeleccionaProceso()

                If oUbicacion.Err = False Then
                    If oUbicacion.IDUsoUbicacion = 6 Then 'Staging
                        _DatosSurtir.IDUbicacion = oUbicacion.IDUbicacion
                        _ValidaUbicacionFinal = True
                    Else
                        lblError.Text = "La ubicacion indicada no es de staging"
                    End If
                Else
                    ' The back end's ErrorStr is appended to the not-found text, so the operator
                    ' sees both.
                    lblError.Text = "No existe la ubicación indicada en el sistema. " & oUbicacion.ErrorStr
                End If
            Else
                lblError.Text = "La ubicación destino debe ser un valor numerico"
            End If

            'Se requiere se indique la ubicacion final
        Else
            lblError.Text = "No se ha indicado la ubicacion destino"
        End If
        oUbicacion = Nothing
        oVariablesRF = Nothing
        Return _ValidaUbicacionFinal
    End Function

    ''' <summary>
    ''' Registers the pick for a non-"Tarea" package through SurtidoConsolidado_Class. IDConjunto
    ''' and CantidadTomada are not read here; they come from _ValidaDatosConjunto and
    ''' _ValidaDatosSurtido earlier in cmdAceptaSurtido_Click. Writing "YaSurtio" = "SI" on success
    ''' is what later routes a cancel to frmUbicacionFinal, since goods are now in hand.
    ''' </summary>
    Private Function _RegistraSurtidoPaquete() As Boolean
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim osurtido As New SurtidoConsolidado_Class
        _RegistraSurtidoPaquete = False

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        'Realizamos el registro del surtido por paquete
        _DatosSurtir.IDUsuario = Me.User.Identity.Name
        _DatosSurtir.IDEquipo = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEquipo"))
        _DatosSurtir.IDRol = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol")
        _DatosSurtir.EtiquetaMaestra = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
        _DatosSurtir.NumeroPaquete = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "NumeroPaquete"))
        osurtido.RegistraSurtido(_DatosSurtir)

        If osurtido.Err = False Then
            _RegistraSurtidoPaquete = True
            oVariablesRF.Escribe(Me.User.Identity.Name, "IDTareaAnterior", _DatosSurtir.IDTarea)
            oVariablesRF.Escribe(Me.User.Identity.Name, "YaSurtio", "SI")
        Else
            lblError.Text = osurtido.ErrorStr
        End If

        osurtido = Nothing
        oVariablesRF = Nothing
        Return _RegistraSurtidoPaquete
    End Function
    ''' <summary>
    ''' Chooses the registration path by package kind: exactly "Tarea" uses the task queue, any
    ''' other value the consolidated-picking class. By the time cmdAceptaSurtido_Click calls this,
    ''' _ValidaCantidades has already loaded TipoPaquete, so the guarded load below normally does
    ''' not run.
    ''' </summary>
    Private Function _RegistraSurtido() As Boolean
        Dim oVariablesRF As New VariablesRF_Class

        If _DatosSurtir.TipoPaquete = Nothing Then _DatosSurtir.TipoPaquete = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoPaquete"))

        If _DatosSurtir.TipoPaquete = "Tarea" Then
            _RegistraSurtido = _RegistraSurtidoTarea() 'Se realiza el surtido
        Else
            _RegistraSurtido = _RegistraSurtidoPaquete()
        End If

        oVariablesRF = Nothing

        Return _RegistraSurtido
    End Function
    ''' <summary>
    ''' Registers the pick against a queued task. IDTarea is read from the variables only when still
    ''' empty, because _ValidaDatosConjunto may already have set it while checking the pallet. An
    ''' empty IDConjunto is passed when no pallet confirmation was shown. On success the task ID is
    ''' kept both as the "IDTareaAnterior" variable and in _DatosSurtir, and "YaSurtio" becomes
    ''' "SI".
    ''' </summary>
    Private Function _RegistraSurtidoTarea() As Boolean
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim oColaT As New ColaTarea_Class
        _RegistraSurtidoTarea = False

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        'Leemos las variables de sesion que se tienen para surtido
        _DatosSurtir.IDEquipo = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEquipo"))
        If _DatosSurtir.IDTarea = Nothing Then _DatosSurtir.IDTarea = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        _DatosSurtir.IDRol = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol")
        _DatosSurtir.EtiquetaMaestra = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")

        ' The quantity passed is the operator's confirmed CantidadTomada, already rounded and
        ' checked to be above zero by _ValidaDatosSurtido; the last two arguments are left as
        ' Nothing.
        oColaT.RegistraSurtido(Me.User.Identity.Name, _DatosSurtir.IDTarea, _DatosSurtir.IDEquipo, _DatosSurtir.IDConjunto, _DatosSurtir.CantidadTomada, _DatosSurtir.EtiquetaMaestra, _DatosSurtir.IDRol, Nothing, Nothing)
        If oColaT.Err = False Then
            _RegistraSurtidoTarea = True
            oVariablesRF.Escribe(Me.User.Identity.Name, "IDTareaAnterior", _DatosSurtir.IDTarea)
            oVariablesRF.Escribe(Me.User.Identity.Name, "YaSurtio", "SI")
            _DatosSurtir.IDTareaAnterior = _DatosSurtir.IDTarea
        Else
            lblError.Text = oColaT.ErrorStr
        End If

        oVariablesRF = Nothing
        oColaT = Nothing

        Return _RegistraSurtidoTarea

    End Function

    ''' <summary>
    ''' Works out how much of the package's product is still available at the current location.
    ''' Package data is loaded into a separate DatosSurtir_Class, oStaging, so _DatosSurtir keeps
    ''' the operator's values; its product, lot, quality, container and packing fields then become
    ''' Conjunto_Class search conditions, and DisponibleLocalidad returns the quantity through the
    ''' ByRef argument. False comes back either when the package data cannot be loaded or when the
    ''' quantity is zero.
    ''' </summary>
    Private Function _ObtieneCantidadUbicacion(ByRef _CantidadUbicacion As Double) As Boolean

        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim oSurtidoC As New SurtidoConsolidado_Class
        Dim oCriterioS As New CriterioSurtido_Class
        Dim oConjunto As New Conjunto_Class
        Dim oStaging As DatosSurtir_Class
        Dim CaducidadDias As TimeSpan

        lblError = PanelError.Content.FindControl("lblErrorMsg")
        _ObtieneCantidadUbicacion = False

        oStaging = New DatosSurtir_Class

        oStaging.IDUsuario = Me.User.Identity.Name
        oStaging.IDEquipo = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEquipo"))
        oStaging.IDEquipo = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEquipo"))
        oStaging.IDUbicacion = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))

        ' Only when this call leaves Err False are oStaging's product fields copied into the
        ' search conditions below; otherwise its ErrorStr is shown.
        oSurtidoC.ObtieneDatosSurtidoPaquete(oStaging)
        If oSurtidoC.Err = False Then

            oConjunto.IDBodega = oStaging.IDBodega
            oConjunto.IDCompania = oStaging.IDCompania
            oConjunto.IDProducto = oStaging.IDProducto
            oConjunto.IDEstadoCalidad = oStaging.IDEstadoCalidad
            oConjunto.CondicionesBusqueda.Lote = oStaging.Lote
            oConjunto.CondicionesBusqueda.IDTipoLote = oStaging.IDTipoLote
            oConjunto.IDTipoContenedor = oStaging.IDTipoContenedor
            oConjunto.UnidadXCaja = oStaging.UnidadXCaja
            oConjunto.IDUbicacion = oStaging.IDUbicacion
            oConjunto.CajaXConjunto = CInt(oStaging.CajaXConjunto)

            oCriterioS.IDCompania = oStaging.IDCompania
            oCriterioS.IDProducto = oStaging.IDProducto
            oCriterioS.SeleccionaProceso()

            ' If the picking criteria for the company and product cannot be read, no message is
            ' set and the availability search runs without the expiry conditions.
            If oCriterioS.Err = False Then
                oConjunto.CondicionesBusqueda.IndicaCaducidad = oCriterioS.AplicaCaducidad
                oConjunto.CondicionesBusqueda.DiasCaducidad = oCriterioS.DiasCaducidad
                ' The expiry limit is the current moment plus the configured days: with
                ' DiasCaducidad 15, a request on a Monday morning gets a FechaCaducidad on the
                ' Tuesday two weeks later at the same time of day.
                CaducidadDias = New TimeSpan(oCriterioS.DiasCaducidad, 0, 0, 0)
                oConjunto.CondicionesBusqueda.FechaCaducidad = Now.Add(CaducidadDias)
            End If

            _CantidadUbicacion = oConjunto.DisponibleLocalidad()

            ' Only an exact zero is treated as an empty location; any other result counts as
            ' success.
            If _CantidadUbicacion <> 0 Then
                _ObtieneCantidadUbicacion = True
            Else
                lblError.Text = "Ya no hay producto en la ubicación"
            End If

        Else
            lblError.Text = oSurtidoC.ErrorStr
        End If
        oVariablesRF = Nothing
        oSurtidoC = Nothing
        oCriterioS = Nothing
        oConjunto = Nothing
        oStaging = Nothing
        Return _ObtieneCantidadUbicacion

    End Function


    ''' <summary>
    ''' Gives the quantity the package still needs: CantidadRequerida minus CantidadSurtida from the
    ''' package data, so 120 required and 80 already picked leaves 40. The ByRef result is written
    ''' only on success, so on failure the caller's variable keeps its earlier value.
    ''' </summary>
    Private Function _ObtieneCantidadPaquete(ByRef _CantidadRequerida As Double) As Boolean
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim oSurtidoC As New SurtidoConsolidado_Class
        Dim oStaging As DatosSurtir_Class
        _ObtieneCantidadPaquete = False


        lblError = PanelError.Content.FindControl("lblErrorMsg")
        oStaging = New DatosSurtir_Class

        If oStaging.IDUsuario = Nothing Then oStaging.IDUsuario = Me.User.Identity.Name
        If oStaging.IDEquipo = Nothing Then oStaging.IDEquipo = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEquipo"))
        If oStaging.NumeroPaquete = Nothing Then oStaging.NumeroPaquete = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "NumeroPaquete"))

        oSurtidoC.ObtieneDatosSurtidoPaquete(oStaging)

        If oSurtidoC.Err = False Then

            _CantidadRequerida = oStaging.CantidadRequerida - oStaging.CantidadSurtida
            _ObtieneCantidadPaquete = True

        Else
            lblError.Text = oSurtidoC.ErrorStr
        End If

        oSurtidoC = Nothing
        oStaging = Nothing
        oVariablesRF = Nothing

        Return _ObtieneCantidadPaquete
    End Function

    ''' <summary>
    ''' Applies the quantity rules before anything is registered. A "Tarea" package passes without
    ''' checks here. For other packages the confirmed quantity may reach the suggested
    ''' CantidadATomar freely, but going above it needs the extra amount to fit what is physically
    ''' there and what the package still needs. Depends on _ValidaDatosSurtido having set
    ''' CantidadTomada, CantidadATomar and, when a pallet was confirmed, IDConjunto.
    ''' </summary>
    Private Function _ValidaCantidades() As Boolean
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        _ValidaCantidades = False
        Dim _CantidadUbicacion As Double
        Dim _CantidadPaquete As Double
        Dim _CantidadConjunto As Double

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If _DatosSurtir.TipoPaquete = Nothing Then _DatosSurtir.TipoPaquete = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoPaquete")

        If _DatosSurtir.TipoPaquete <> "Tarea" Then

            ' A non-empty IDConjunto means a pallet was confirmed on the selection form, so the
            ' pallet's own quantity is the physical limit instead of the location's.
            If _DatosSurtir.IDConjunto <> Nothing Then  'Surtido de pallet

                If ObtieneCantidadConjuntoRF(_DatosSurtir.IDConjunto, _CantidadConjunto, lblError.Text) Then
                    If _ObtieneCantidadPaquete(_CantidadPaquete) Then
                        ' Worked case: suggested 10, pallet holds 50, package still needs 30.
                        ' Taking 8 passes the first test, 25 passes the second, 35 fails because
                        ' it exceeds the package's need, and 60 fails because it exceeds the
                        ' pallet.
                        If _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= _CantidadConjunto Then
                            _ValidaCantidades = True
                        ElseIf _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= _CantidadConjunto And _DatosSurtir.CantidadTomada <= _CantidadPaquete Then
                            _ValidaCantidades = True
                        Else
                            lblError.Text = "Se intenta surtir mas producto del que tiene el conjunto o mas de lo que se requiere para la tarea"
                        End If
                    End If
                End If
            Else
                ' Without a pallet, any amount up to the suggestion is accepted without querying
                ' the location or the package at all.
                If _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadATomar Then
                    _ValidaCantidades = True
                Else
                    If _ObtieneCantidadUbicacion(_CantidadUbicacion) Then

                        If _ObtieneCantidadPaquete(_CantidadPaquete) Then
                            ' Worked case: suggested 10, location holds 12, package needs 20.
                            ' Taking 12 passes; 13 fails because it exceeds what the location
                            ' holds.
                            If _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= _CantidadUbicacion And _DatosSurtir.CantidadTomada <= _CantidadPaquete Then
                                _ValidaCantidades = True
                            End If
                        End If
                    End If
                End If
                ' Every False result in the no-pallet branch, a failed lookup included, ends with
                ' this message, replacing any text the lookup helpers wrote.
                If _ValidaCantidades = False Then
                    lblError.Text = "Se intenta surtir mas producto del que tiene la ubicación o mas de lo que se requiere para la tarea"
                End If
            End If
        Else
            _ValidaCantidades = True
        End If
        oVariablesRF = Nothing

        Return _ValidaCantidades
    End Function

    ''' <summary>
    ''' Checks the pallet ID the operator typed. The package kind is always reloaded from the
    ''' variables here. For "Tarea" the task queue decides whether the pallet belongs to the stored
    ''' task; otherwise SurtidoConsolidado_Class checks it against the user, equipment, package
    ''' number and location. Only a valid pallet is stored, trimmed, in _DatosSurtir.IDConjunto,
    ''' which then sends _ValidaCantidades into its pallet branch.
    ''' </summary>
    Private Function _ValidaDatosConjunto(ByVal IDConjunto As String)
        Dim lblError As Label
        Dim _ConjuntoValido As Boolean
        Dim oColaT As New ColaTarea_Class
        Dim osurtidoC As New SurtidoConsolidado_Class
        Dim oVariablesRF As New VariablesRF_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        _ConjuntoValido = True
        If Trim(IDConjunto) <> Nothing Then

            _DatosSurtir.TipoPaquete = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoPaquete")

            If _DatosSurtir.TipoPaquete = "Tarea" Then

                _DatosSurtir.IDTarea = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")
                If oColaT.ValidaConjuntoSurtido(_DatosSurtir.IDTarea, Trim(IDConjunto)) = True Then
                    _DatosSurtir.IDConjunto = Trim(IDConjunto)
                Else
                    _ConjuntoValido = False
                    lblError.Text = oColaT.ErrorStr
                End If
            Else
                _DatosSurtir.IDUsuario = Me.User.Identity.Name
                _DatosSurtir.IDEquipo = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEquipo")
                _DatosSurtir.NumeroPaquete = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "NumeroPaquete")
                _DatosSurtir.IDUbicacion = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))

                If osurtidoC.ValidaConjuntoSurtido(_DatosSurtir, Trim(IDConjunto)) Then
                    _DatosSurtir.IDConjunto = Trim(IDConjunto)
                Else
                    _ConjuntoValido = False
                    lblError.Text = osurtidoC.ErrorStr
                End If

            End If

            'No se indico pallet
        Else
            _ConjuntoValido = False
            lblError.Text = "No ha indicado el pallet a surtir"
        End If

        oColaT = Nothing
        osurtidoC = Nothing
        oVariablesRF = Nothing

        Return _ConjuntoValido
    End Function

    ''' <summary>
    ''' Validates what the operator typed on frmSeleccionProducto, checking only the inputs
    ''' _MuestraDatosSurtido made visible when the form was shown: the pallet first, then the
    ''' quantity, which is skipped if the pallet failed. On success it leaves IDConjunto (when
    ''' shown), CantidadTomada and CantidadATomar in _DatosSurtir for _ValidaCantidades and the
    ''' registration methods.
    ''' </summary>
    Private Function _ValidaDatosSurtido() As Boolean
        Dim txtCantidadConf As TextBox
        Dim lblPalletConf As Label
        Dim txtPalletConf As TextBox
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim oColaT As New ColaTarea_Class
        Dim osurtidoC As New SurtidoConsolidado_Class
        Dim _CantidadTomada As Double
        Dim _ConjuntoValido As Boolean

        lblError = PanelError.Content.FindControl("lblErrorMsg")
        txtCantidadConf = PanelSeleccionProducto.Content.FindControl("txtCantidadConf")
        lblPalletConf = PanelSeleccionProducto.Content.FindControl("lblPalletConf")
        txtPalletConf = PanelSeleccionProducto.Content.FindControl("txtPalletConf")

        _ValidaDatosSurtido = True

        If txtPalletConf.Visible = True Then
            _ConjuntoValido = _ValidaDatosConjunto(txtPalletConf.Text)
            _ValidaDatosSurtido = _ConjuntoValido
        End If

        If _ValidaDatosSurtido = True Then
            If txtCantidadConf.Visible = True Then

                ' The quantity checks run in order: present, numeric, no comma, greater than zero
                ' after rounding; the first to fail sets the message and stops the rest.
                If Trim(txtCantidadConf.Text) <> "" Then
                    If IsNumeric(Trim(txtCantidadConf.Text)) Then

                        ' IsNumeric can accept a comma depending on the culture, so the comma is
                        ' refused explicitly: "12.5" continues, "12,5" gets the digits-and-point
                        ' message.
                        If Trim(txtCantidadConf.Text).IndexOf(",") = -1 Then 'El usuario no ocupo la coma para separar los decimales

                            ' Rounding happens before the zero test, so an entry that rounds away
                            ' entirely is refused; with two decimal places 0.004 becomes 0 and
                            ' fails.
                            _CantidadTomada = Math.Round(CDbl(Trim(txtCantidadConf.Text)), nDECIMALES)
                            If _CantidadTomada > 0 Then

                                ' The suggested amount comes from the "CantidadATomar" variable
                                ' written by _MuestraDatosSurtido, not from the label on the form.
                                _DatosSurtir.CantidadATomar = CDbl(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadATomar"))
                                _DatosSurtir.CantidadTomada = Math.Round(CDbl(_CantidadTomada), nDECIMALES)

                            Else
                                _ValidaDatosSurtido = False
                                lblError.Text = "La cantidad a surtir debe ser mayor a cero"
                            End If
                        Else
                            _ValidaDatosSurtido = False
                            lblError.Text = "La cantidad a surtir debe ser un valor numérico. Solo se permite numeros y punto"
                        End If
                    Else
                        _ValidaDatosSurtido = False
                        lblError.Text = "La cantidad a surtir debe ser un valor numérico"
                    End If
                Else
                    _ValidaDatosSurtido = False
                    lblError.Text = "No ha indicado la cantidad a surtir"
                End If
            End If
        End If

        oVariablesRF = Nothing

        Return _ValidaDatosSurtido

    End Function

    ''' <summary>
    ''' Fills frmSeleccionProducto from _DatosSurtido. For each attribute, a zero or empty value
    ''' hides both the caption and its value, so only the data the assignment carries appears. When
    ''' sVerificaSurtido is "SI" the quantity and pallet boxes are left empty so the operator must
    ''' type them; any other value pre-fills them with the expected values. The Visible state set
    ''' here decides what _ValidaDatosSurtido checks on the next postback.
    ''' </summary>
    Private Sub _MuestraDatosSurtido(ByVal sVerificaSurtido As String)
        Dim lblProducto As Label
        Dim lblProductoID As Label
        Dim lblProductoDesc As Label
        Dim lblLote As Label
        Dim lblLoteDesc As Label
        Dim lblCalidad As Label
        Dim lblCalidadDesc As Label
        Dim lblCajaXConjunto As Label
        Dim lblCajaXConjuntoDesc As Label
        Dim lblUnidadXCaja As Label
        Dim lblUnidadXCajaDesc As Label
        Dim lblContenedor As Label
        Dim lblContenedorDesc As Label
        Dim lblCantidad As Label
        Dim lblCantidadDesc As Label
        Dim lblCantidadCajas As Label
        Dim lblCantidadCajasDesc As Label
        Dim lblUnidades As Label
        Dim lblUnidadesDesc As Label
        Dim lblConjunto As Label
        Dim lblConjuntoDesc As Label
        Dim lblCantidadConf As Label
        Dim txtCantidadConf As TextBox
        Dim lblPalletConf As Label
        Dim txtPalletConf As TextBox
        Dim cmdAceptaSurtido As Command
        Dim cmdCancelaSurtido As Command
        Dim oVariablesRF As New VariablesRF_Class

        lblProducto = PanelSeleccionProducto.Content.FindControl("lblProducto")
        lblProductoID = PanelSeleccionProducto.Content.FindControl("lblProductoID")
        lblProductoDesc = PanelSeleccionProducto.Content.FindControl("lblProductoDesc")
        lblLote = PanelSeleccionProducto.Content.FindControl("lblLote")
        lblLoteDesc = PanelSeleccionProducto.Content.FindControl("lblLoteDesc")
        lblCalidad = PanelSeleccionProducto.Content.FindControl("lblCalidad")
        lblCalidadDesc = PanelSeleccionProducto.Content.FindControl("lblCalidadDesc")
        lblCajaXConjunto = PanelSeleccionProducto.Content.FindControl("lblCajaXConjunto")
        lblCajaXConjuntoDesc = PanelSeleccionProducto.Content.FindControl("lblCajaXConjuntoDesc")
        lblUnidadXCaja = PanelSeleccionProducto.Content.FindControl("lblUnidadXCaja")
        lblUnidadXCajaDesc = PanelSeleccionProducto.Content.FindControl("lblUnidadXCajaDesc")
        lblContenedor = PanelSeleccionProducto.Content.FindControl("lblContenedor")
        lblContenedorDesc = PanelSeleccionProducto.Content.FindControl("lblContenedorDesc")
        lblCantidad = PanelSeleccionProducto.Content.FindControl("lblCantidad")
        lblCantidadDesc = PanelSeleccionProducto.Content.FindControl("lblCantidadDesc")
        lblCantidadCajas = PanelSeleccionProducto.Content.FindControl("lblCantidadCajas")
        lblCantidadCajasDesc = PanelSeleccionProducto.Content.FindControl("lblCantidadCajasDesc")
        lblUnidades = PanelSeleccionProducto.Content.FindControl("lblUnidades")
        lblUnidadesDesc = PanelSeleccionProducto.Content.FindControl("lblUnidadesDesc")
        lblConjunto = PanelSeleccionProducto.Content.FindControl("lblConjunto")
        lblConjuntoDesc = PanelSeleccionProducto.Content.FindControl("lblConjuntoDesc")
        lblCantidadConf = PanelSeleccionProducto.Content.FindControl("lblCantidadConf")
        txtCantidadConf = PanelSeleccionProducto.Content.FindControl("txtCantidadConf")
        lblPalletConf = PanelSeleccionProducto.Content.FindControl("lblPalletConf")
        txtPalletConf = PanelSeleccionProducto.Content.FindControl("txtPalletConf")
        cmdAceptaSurtido = PanelSeleccionProducto.Content.FindControl("cmdAceptaSurtido")
        cmdCancelaSurtido = PanelSeleccionProducto.Content.FindControl("cmdCancelaSurtido")

        If _DatosSurtido.IDProducto = Nothing Then
            lblProducto.Visible = False
            lblProductoID.Visible = False
            lblProductoDesc.Visible = False
            lblProductoID.Text = Nothing
            lblProductoDesc.Text = Nothing
        Else
            lblProducto.Visible = True
            lblProductoID.Visible = True
            lblProductoDesc.Visible = True
            lblProductoID.Text = _DatosSurtido.IDProducto
            lblProductoDesc.Text = _DatosSurtido.NombreProducto
        End If
        If _DatosSurtido.Lote = Nothing Then
            lblLote.Visible = False
            lblLoteDesc.Visible = False
            lblLoteDesc.Text = Nothing
        Else
            lblLote.Visible = True
            lblLoteDesc.Visible = True
            ' The caption label itself is overwritten with IDTipoLote, so the lot type appears
            ' where the caption was.
            lblLote.Text = _DatosSurtido.IDTipoLote
            lblLoteDesc.Text = _DatosSurtido.Lote
        End If
        If _DatosSurtido.IDEstadoCalidad = Nothing Then
            lblCalidad.Visible = False
            lblCalidadDesc.Visible = False
            lblCalidadDesc.Text = Nothing
        Else
            lblCalidad.Visible = True
            lblCalidadDesc.Visible = True
            lblCalidadDesc.Text = _DatosSurtido.NombreEstadoCalidad
        End If
        If _DatosSurtido.CajaXConjunto = Nothing Then
            lblCajaXConjunto.Visible = False
            lblCajaXConjuntoDesc.Visible = False
            lblCajaXConjuntoDesc.Text = Nothing
        Else
            lblCajaXConjunto.Visible = True
            lblCajaXConjuntoDesc.Visible = True
            lblCajaXConjuntoDesc.Text = _DatosSurtido.CajaXConjunto
        End If
        If _DatosSurtido.UnidadXCaja = Nothing Then
            lblUnidadXCaja.Visible = False
            lblUnidadXCajaDesc.Visible = False
            lblUnidadXCajaDesc.Text = Nothing
        Else
            lblUnidadXCaja.Visible = True
            lblUnidadXCajaDesc.Visible = True
            lblUnidadXCajaDesc.Text = _DatosSurtido.UnidadXCaja
        End If
        If _DatosSurtido.IDTipoContenedor = Nothing Then
            lblContenedor.Visible = False
            lblContenedorDesc.Visible = False
            lblContenedorDesc.Text = Nothing
        Else
            lblContenedor.Visible = True
            lblContenedorDesc.Visible = True
            lblContenedorDesc.Text = _DatosSurtido.NombreTipoContenedor
        End If
        ' With no suggested quantity the input is hidden, _ValidaDatosSurtido then skips the
        ' quantity, and the "CantidadATomar" variable is not rewritten.
        If _DatosSurtido.CantidadATomar = Nothing Then
            lblCantidad.Visible = False
            lblCantidadDesc.Visible = False
            lblCantidadConf.Visible = False
            txtCantidadConf.Visible = False
            lblCantidadDesc.Text = Nothing
            txtCantidadConf.Text = Nothing
        Else
            lblCantidad.Visible = True
            lblCantidadDesc.Visible = True
            lblCantidadConf.Visible = True
            txtCantidadConf.Visible = True

            lblCantidadDesc.Text = _DatosSurtido.CantidadATomar

            If sVerificaSurtido = "SI" Then
                txtCantidadConf.Text = Nothing
            Else
                txtCantidadConf.Text = _DatosSurtido.CantidadATomar
            End If

            ' Saved so the postback that validates the confirmation compares against the same
            ' suggested amount that was displayed.
            oVariablesRF.Escribe(Me.User.Identity.Name, "CantidadATomar", _DatosSurtido.CantidadATomar.ToString)
        End If
        If _DatosSurtido.CantidadCajas = Nothing Then
            lblCantidadCajas.Visible = False
            lblCantidadCajasDesc.Visible = False
            lblUnidades.Visible = False
            lblUnidadesDesc.Visible = False
        Else
            lblCantidadCajas.Visible = True
            lblCantidadCajasDesc.Visible = True
            lblUnidades.Visible = True
            lblUnidadesDesc.Visible = True

            ' Str puts a leading space before non-negative numbers: 5 boxes of 12 units shows " 5
            ' ( 12 unidades por caja)".
            lblCantidadCajasDesc.Text = Str(_DatosSurtido.CantidadCajas)
            lblCantidadCajasDesc.Text &= " (" & Str(_DatosSurtido.UnidadesXCaja)
            lblCantidadCajasDesc.Text &= " unidades por caja)"
            lblUnidadesDesc.Text = Str(_DatosSurtido.CantidadPiezas)

        End If

        ' Whether the pallet box shows here decides whether _ValidaDatosSurtido validates a pallet
        ' and, through IDConjunto, which quantity rule _ValidaCantidades applies.
        If _DatosSurtido.IDConjunto = Nothing Then
            lblConjunto.Visible = False
            lblConjuntoDesc.Visible = False
            lblPalletConf.Visible = False
            txtPalletConf.Visible = False
            lblConjuntoDesc.Text = Nothing
            txtPalletConf.Text = Nothing
        Else
            lblConjunto.Visible = True
            lblConjuntoDesc.Visible = True
            lblPalletConf.Visible = True
            txtPalletConf.Visible = True

            lblConjuntoDesc.Text = _DatosSurtido.IDConjunto

            If sVerificaSurtido = "SI" Then
                txtPalletConf.Text = Nothing
            Else
                txtPalletConf.Text = _DatosSurtido.IDConjunto
            End If

        End If

        cmdAceptaSurtido.Visible = True
        cmdCancelaSurtido.Visible = True

        oVariablesRF = Nothing

    End Sub

    ''' <summary>
    ''' Asks for the next set of tasks once a location is finished. When some are assigned it
    ''' records frmLocalidadInicial and shows it; otherwise it records "NoHayTareas" and shows the
    ''' error screen with the message _ObtieneTareasASurtir left, so accepting it goes through the
    ''' "NoHayTareas" branch of _ActivaForma.
    ''' </summary>
    Private Sub _SurteOtroPaquete()
        Dim oVariablesRF As New VariablesRF_Class

        'Buscamos el siguiente paquete a surtir si existe se indica que no fue surtido el paquete anterior
        If _ObtieneTareasASurtir() = True Then

            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmLocalidadInicial")
            _ActivafrmLocalidadInicial()
        Else
            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayTareas")
            Me.ActiveForm = frmError
        End If

        oVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Frees the current location; warehouse and location are loaded from the variables only when
    ''' _DatosSurtir does not already hold them in this request.
    ''' </summary>
    Private Sub _LiberaUbicacionSC()

        Dim oVariablesRF As New VariablesRF_Class

        If _DatosSurtir.IDBodega = Nothing Then _DatosSurtir.IDBodega = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        If _DatosSurtir.IDUbicacion = Nothing Then _DatosSurtir.IDUbicacion = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))

        LiberaUbicacion(_DatosSurtir.IDBodega, _DatosSurtir.IDUbicacion)

        oVariablesRF = Nothing
    End Sub


    ''' <summary>
    ''' Used when the operator finds no product at the location: it loads the task ID or package
    ''' number according to the stored kind, plus user, equipment, warehouse, location, company and
    ''' product, and asks the back end to release the package for reprocessing. Its caller then
    ''' moves on to the next package with _SurtePaquetes.
    ''' </summary>
    Private Function _LiberaPaqueteParaReproceso() As Boolean
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim osurtido As New SurtidoConsolidado_Class
        _LiberaPaqueteParaReproceso = False

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        'Leemos las variables de sesion que se tienen para surtido
        _DatosSurtir.TipoPaquete = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoPaquete")
        If _DatosSurtir.TipoPaquete = "Tarea" Then
            _DatosSurtir.IDTarea = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        Else
            _DatosSurtir.NumeroPaquete = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "NumeroPaquete"))
        End If

        _DatosSurtir.IDUsuario = Me.User.Identity.Name
        _DatosSurtir.IDEquipo = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEquipo"))
        _DatosSurtir.IDBodega = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        _DatosSurtir.IDUbicacion = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        _DatosSurtir.IDCompania = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        _DatosSurtir.IDProducto = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")

        osurtido.LiberaPaqueteParaReproceso(_DatosSurtir)

        If osurtido.Err = False Then
            _LiberaPaqueteParaReproceso = True
        Else
            lblError.Text = osurtido.ErrorStr
        End If

        osurtido = Nothing
        oVariablesRF = Nothing
        Return _LiberaPaqueteParaReproceso
    End Function

    ''' <summary>
    ''' Gets the product details to show for the reserved task or package into _DatosSurtido. For a
    ''' "Tarea" the task queue assigns the product; for a package the package data is loaded first
    ''' when no package number is known yet in this request, the stored location is applied, and
    ''' SurtidoConsolidado_Class assigns the product. Any error is shown with a note that the work
    ''' will be reassigned.
    ''' </summary>
    Private Function _ExisteProductoParaSurtir() As Boolean
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        _ExisteProductoParaSurtir = False
        Dim osurtido As New SurtidoConsolidado_Class
        Dim oColaT As New ColaTarea_Class


        lblError = PanelError.Content.FindControl("lblErrorMsg") 'Se muestran los errores

        If _DatosSurtir.TipoPaquete = Nothing Then _DatosSurtir.TipoPaquete = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoPaquete")

        If _DatosSurtir.TipoPaquete = "Tarea" Then  'Es por tarea

            If _DatosSurtir.IDTarea = Nothing Then _DatosSurtir.IDTarea = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")

            oColaT.AsignaProductoSurtido(Me.User.Identity.Name, _DatosSurtir.IDTarea)
            If oColaT.Err = False Then
                _DatosSurtido = oColaT.DatosSurtido
                _ExisteProductoParaSurtir = True
            Else
                lblError.Text = oColaT.ErrorStr & " La tarea se reasignara"
            End If

        Else 'Se surtira por pallet

            ' When _SurtePaquetes has just reserved a package, NumeroPaquete is already in
            ' _DatosSurtir and this load is skipped; on a resume it is empty and is loaded here.
            If _DatosSurtir.NumeroPaquete = Nothing Then
                _DatosSurtir.NumeroPaquete = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "NumeroPaquete"))
                _DatosSurtir.IDUsuario = Me.User.Identity.Name
                _DatosSurtir.IDEquipo = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEquipo"))
                osurtido.ObtieneDatosSurtidoPaquete(_DatosSurtir)
            End If
            _DatosSurtir.IDUbicacion = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))

            'Buscamos si hay producto para surtir en la ubicacion
            If osurtido.Err = False Then

                ' A fresh object is handed to the back end before AsignaProductoSurtido runs;
                ' _DatosSurtido holds the same reference, and it is what _MuestraDatosSurtido
                ' later displays.
                _DatosSurtido = New DatosSurtido_Class
                osurtido.DatosSurtido = _DatosSurtido
                osurtido.AsignaProductoSurtido(_DatosSurtir)
                If osurtido.Err = False Then
                    _ExisteProductoParaSurtir = True
                Else
                    lblError.Text = osurtido.ErrorStr & " La tareas se reasignaran"
                End If
            Else
                lblError.Text = osurtido.ErrorStr & " La tarea se reasignara"
            End If

        End If

        oVariablesRF = Nothing
        osurtido = Nothing
        oColaT = Nothing

        Return _ExisteProductoParaSurtir

    End Function

    ''' <summary>
    ''' Central step after a location, product or pick is confirmed. ObtienePaqueteSurtido reserves
    ''' the next task or package for this operator at the current location; on success its kind, ID
    ''' and movement type are stored and the product form is shown, or "NoHayProductoEnLocalidad" is
    ''' recorded when no product is found. When nothing more is reserved, the location is released
    ''' and remembered as the previous one before moving to the next tasks.
    ''' </summary>
    Private Sub _SurtePaquetes()

        Dim lblError As Label
        Dim osurtido As New SurtidoConsolidado_Class
        Dim oVariablesRF As New VariablesRF_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg") 'Se muestran los errores

        'Leemos los parámetros para traer los paquetes a surtir y ponerlos en la cola tarea
        _DatosSurtir.IDEquipo = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEquipo"))
        _DatosSurtir.IDUsuario = Me.User.Identity.Name
        _DatosSurtir.IDBodega = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        _DatosSurtir.IDUbicacion = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))


        'Asigna tarea/pallet a surtir. Este pallet queda apartado para la persona
        'y no puede ser tomado por otras personas
        If osurtido.ObtienePaqueteSurtido(_DatosSurtir) = True Then
            ' These variables let later requests, such as _ValidaDatosConjunto and
            ' _LiberaPaqueteParaReproceso, know which task or package is in progress.
            oVariablesRF.Escribe(Me.User.Identity.Name, "IDTipoMovimiento", _DatosSurtir.IDTipoMovimiento)
            oVariablesRF.Escribe(Me.User.Identity.Name, "TipoPaquete", _DatosSurtir.TipoPaquete)
            If _DatosSurtir.TipoPaquete = "Tarea" Then
                oVariablesRF.Escribe(Me.User.Identity.Name, "IDTarea", _DatosSurtir.IDTarea)
            Else
                oVariablesRF.Escribe(Me.User.Identity.Name, "NumeroPaquete", _DatosSurtir.NumeroPaquete)
            End If

            If _ExisteProductoParaSurtir() = True Then
                oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                _ActivafrmSeleccionProducto()
            Else
                ' Accepting the error screen resumes through "NoHayProductoEnLocalidad", which
                ' releases the package for reprocessing and calls this method again, so the
                ' operator keeps working through the location's packages.
                oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
                Me.ActiveForm = frmError
            End If
        Else

            _LiberaUbicacionSC()

            _DatosSurtir.IDCompania = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
            _DatosSurtir.IDProducto = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")
            ' The previous location, company and product feed the next _ObtieneTareasASurtir and
            ' the shortcuts in _ActivafrmLocalidadInicial and _ActivafrmValidaProducto. For
            ' example, if the next tasks are again at location 1500, the location form is
            ' confirmed automatically instead of asking again.
            oVariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacionSurtidoAnterior", _DatosSurtir.IDUbicacion.ToString)
            oVariablesRF.Escribe(Me.User.Identity.Name, "IDCompaniaSurtidoAnterior", _DatosSurtir.IDCompania.ToString)
            oVariablesRF.Escribe(Me.User.Identity.Name, "IDProductoSurtidoAnterior", _DatosSurtir.IDProducto)

            ' Err tells a failure apart from a plain lack of further packages: a failure is shown
            ' with "SurteOtroPaquete" as the resume step, while no more packages goes straight on
            ' to the next tasks.
            If osurtido.Err = True Then
                lblError.Text = osurtido.ErrorStr
                oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "SurteOtroPaquete")
                Me.ActiveForm = frmError
            Else
                _SurteOtroPaquete()
            End If
        End If
        osurtido = Nothing
        oVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' True only when the picking criteria for the stored company and product load and
    ''' VerificaProductoSurtido is "SI"; a failed lookup gives False, so the product confirmation
    ''' step is skipped rather than blocking the flow.
    ''' </summary>
    Private Function _VerificarProducto() As Boolean
        Dim oCriterioS As New CriterioSurtido_Class
        Dim oVariablesRF As New VariablesRF_Class

        _VerificarProducto = False
        oCriterioS.IDCompania = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
        oCriterioS.IDProducto = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        oCriterioS.SeleccionaProceso()

        If oCriterioS.Err = False Then
            If oCriterioS.VerificaProductoSurtido = "SI" Then
                _VerificarProducto = True
            End If
        End If

        oCriterioS = Nothing
        oVariablesRF = Nothing

        Return _VerificarProducto

    End Function

    ''' <summary>
    ''' Undoes the operator's reservations after they confirm leaving. _LiberaUbicacion is "SI" when
    ''' the exit came after the location was confirmed (product validation or product selection) and
    ''' "NO" from the location step. If something was already picked ("YaSurtio" is "SI") the
    ''' operator is sent to frmUbicacionFinal to drop it; otherwise the equipment is released and
    ''' _goBack clears the user's variables.
    ''' </summary>
    Private Sub _CancelaSurtido(ByVal _LiberaUbicacion As String)
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim oColaT As New ColaTarea_Class
        Dim osurtidoC As New SurtidoConsolidado_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        _DatosSurtir.IDEquipo = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEquipo"))

        osurtidoC.DesApartaTareas(Me.User.Identity.Name, _DatosSurtir.IDEquipo)
        If osurtidoC.Err = False Then
            If _LiberaUbicacion = "SI" Then
                _LiberaUbicacionSC()
            End If

            _DatosSurtir.YaSurtio = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "YaSurtio")

            If _DatosSurtir.YaSurtio = "SI" Then
                oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmUbicacionFinal")
                _ActivafrmUbicacionFinal()

            Else
                LiberaEquipoRF(Me.User.Identity.Name)
                _goBack()  'Despues de desaparcar la tarea/paquete sals a el menu anterior
            End If
        Else
            lblError.Text = osurtidoC.ErrorStr
            Me.ActiveForm = frmError
        End If
        osurtidoC = Nothing
        oVariablesRF = Nothing

    End Sub

    ''' <summary>
    ''' Accepts a master label only when it is not blank, ColaTarea_Class accepts it, and
    ''' CuentaPorVariableyValor finds no stored "EtiquetaMaestra" variable with that value. Only
    ''' then is it written for this user, for use by the registration calls and the staging
    ''' instructions.
    ''' </summary>
    Private Function _ValidaEtiqueta() As Boolean
        Dim lblError As Label
        Dim txtEtiquetaM As TextBox
        _ValidaEtiqueta = False
        Dim oVariablesRF As New VariablesRF_Class
        Dim oColaT As New ColaTarea_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")
        txtEtiquetaM = PanelEtiquetaMaestra.Content.FindControl("txtEtiquetaM")

        If Trim(txtEtiquetaM.Text) <> Nothing Then
            If oColaT.ValidaEtiquetaMaestra(Trim(txtEtiquetaM.Text)) Then

                oVariablesRF.NombreVariable = "EtiquetaMaestra"
                oVariablesRF.Valor = Trim(txtEtiquetaM.Text)
                oVariablesRF.IDUsuario = Me.User.Identity.Name
                If oVariablesRF.CuentaPorCondicion(VariablesRF_Class.OpcionCuenta.CuentaPorVariableyValor) = 0 Then
                    _ValidaEtiqueta = True
                    oVariablesRF.Escribe(Me.User.Identity.Name, "EtiquetaMaestra", Trim(txtEtiquetaM.Text))
                Else
                    lblError.Text = "La etiqueta se encuentra en uso por otro usuario u otro proceso"
                End If

            Else
                lblError.Text = oColaT.ErrorStr

            End If
        Else
            lblError.Text = "No ha indicado la etiqueta maestra"
        End If
        oVariablesRF = Nothing
        oColaT = Nothing
        Return _ValidaEtiqueta
    End Function

    Private Function _LeeConfiguracionEstacion() As Boolean
        Dim lblError As Label
        Dim oConfEstacion As New ConfiguracionEstacion_Class
        Dim oVariablesRF As New VariablesRF_Class
        Dim oPrioridad As New PrioridadSurtido_Class
        _LeeConfiguracionEstacion = False

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        oConfEstacion.IDBodega = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        oConfEstacion.IDEstacion = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEstacion"))

        If oConfEstacion.IDEstacion <> Nothing Then

            oConfEstacion.SeleccionaProceso()

            If oConfEstacion.Err = True Then
                lblError.Text = "Falta Configuración del proceso. " & oConfEstacion.ErrorStr
            Else
                oVariablesRF.Escribe(Me.User.Identity.Name, "SurtidoConsConEtiqMtra", oConfEstacion.SurtidoConsConEtiqMtra)
                If oConfEstacion.IDPrioridadSurtidoConsolidado <> Nothing Then
                    oPrioridad.IDPrioridadSurtido = oConfEstacion.IDPrioridadSurtidoConsolidado
                    oPrioridad.SeleccionaProceso()
                    If oPrioridad.Err = False Then
                        oVariablesRF.Escribe(Me.User.Identity.Name, "CadenaPrioridad", oPrioridad.CadenaPrioridad)
                    Else
                        lblError.Text = "Falta Configuración del proceso. " & oPrioridad.ErrorStr
                    End If
                End If
                If oPrioridad.Err = False Then
                    _LeeConfiguracionEstacion = True
                End If
            End If
        Else
            _LeeConfiguracionEstacion = True
        End If

        oConfEstacion = Nothing
        oVariablesRF = Nothing
        oPrioridad = Nothing
        Return _LeeConfiguracionEstacion
    End Function
    ''' <summary>
    ''' Reads the warehouse configuration and passes SurtirPorEstacion back to
    ''' cmdAceptaEquipo_Click, also storing it along with "SurtidoConsConEtiqMtra", which decides
    ''' whether the master-label step appears. When the configuration names a picking priority, its
    ''' CadenaPrioridad is stored too. The result is True when the configuration loads and
    ''' oPrioridad reports no error.
    ''' </summary>
    Private Function _LeeConfiguracionBodega(ByRef SurtirPorEstacion As String) As Boolean
        Dim lblError As Label
        Dim oConfBodega As New ConfiguracionBodega_Class
        Dim oVariablesRF As New VariablesRF_Class
        Dim oPrioridad As New PrioridadSurtido_Class
        _LeeConfiguracionBodega = False

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        oConfBodega.IDBodega = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        oConfBodega.SeleccionaProceso()

        If oConfBodega.Err = True Then
            lblError.Text = "Falta Configuración del proceso. " & oConfBodega.ErrorStr
        Else
            SurtirPorEstacion = oConfBodega.SurtirPorEstacion
            oVariablesRF.Escribe(Me.User.Identity.Name, "SurtirPorEstacion", SurtirPorEstacion)
            oVariablesRF.Escribe(Me.User.Identity.Name, "SurtidoConsConEtiqMtra", oConfBodega.SurtidoConsConEtiqMtra)
            If oConfBodega.IDPrioridadSurtidoConsolidado <> Nothing Then
                oPrioridad.IDPrioridadSurtido = oConfBodega.IDPrioridadSurtidoConsolidado
                oPrioridad.SeleccionaProceso()
                If oPrioridad.Err = False Then
                    oVariablesRF.Escribe(Me.User.Identity.Name, "CadenaPrioridad", oPrioridad.CadenaPrioridad)
                Else
                    lblError.Text = "Falta Configuración del proceso. " & oPrioridad.ErrorStr
                End If
            End If
            If oPrioridad.Err = False Then
                _LeeConfiguracionBodega = True
            End If
        End If
        oVariablesRF = Nothing
        oConfBodega = Nothing
        oPrioridad = Nothing
        Return _LeeConfiguracionBodega
    End Function
    ''' <summary>
    ''' Asks SurtidoConsolidado_Class to assign tasks for this equipment, passing warehouse,
    ''' station, the previous company, product and location, and a priority string from the
    ''' variables. On success the assigned location, company and product are stored, and the next
    ''' step, frmLocalidadInicial or frmValidaProducto, reads them back. On failure its ErrorStr is
    ''' left on the error label for the caller.
    ''' </summary>
    Private Function _ObtieneTareasASurtir() As Boolean

        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim osurtidoC As New SurtidoConsolidado_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        _DatosSurtir.IDBodega = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        _DatosSurtir.IDEquipo = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEquipo"))
        _DatosSurtir.IDEstacion = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEstacion"))
        _DatosSurtir.IDCompaniaSurtidoAnterior = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompaniaSurtidoAnterior"))
        _DatosSurtir.IDProductoSurtidoAnterior = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProductoSurtidoAnterior")
        _DatosSurtir.IDUbicacionSurtidoAnterior = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionSurtidoAnterior"))
        _DatosSurtir.CadenaPrioridadSurtido = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "CadenaPrioridadSurtido")
        _DatosSurtir.IDUsuario = Me.User.Identity.Name

        _ObtieneTareasASurtir = osurtidoC.AsignaTareasASurtir(_DatosSurtir)
        If _ObtieneTareasASurtir = True Then
            oVariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacion", _DatosSurtir.IDUbicacion)
            oVariablesRF.Escribe(Me.User.Identity.Name, "IDCompania", _DatosSurtir.IDCompania.ToString)
            oVariablesRF.Escribe(Me.User.Identity.Name, "IDProducto", _DatosSurtir.IDProducto)
        Else
            lblError.Text = osurtidoC.ErrorStr
        End If

        osurtidoC = Nothing
        oVariablesRF = Nothing

        Return _ObtieneTareasASurtir
    End Function

    Private Function _cadenaDeFlujo() As String

        Dim icont As Double = 0
        Dim skey As String = Nothing
        Dim _ClaveControl As String = Nothing

        Do
            skey = Me.Page.Request.Params.Keys(icont)
            If InStr(skey, "_ctl") = 1 Then
                _ClaveControl = _ClaveControl & skey
            End If
            icont = icont + 1
        Loop Until icont >= Me.Page.Request.Params.Count Or skey = "ASP.NET_SessionId"
        Return _ClaveControl

    End Function

    ''' <summary>
    ''' Clears the inputs of one step before it is shown so values from a previous pass do not
    ''' linger; a name not listed, such as frmSeleccionProducto, clears nothing.
    ''' </summary>
    Private Sub _LimpiaControles(ByVal NombreForma As String)
        Dim txtEquipoID As TextBox
        Dim txtEstacion As TextBox
        Dim txtEtiquetaM As TextBox
        Dim lblSector As Label
        Dim lblPasillo As Label
        Dim lblLado As Label
        Dim lblXY As Label
        Dim txtLocalidadConfirma As TextBox
        Dim lblValProdDesc As Label
        Dim lblValProdCod As Label
        Dim txtValProducto As TextBox

        txtEquipoID = PanelSeleccionEquipo.Content.FindControl("txtEquipoID")
        txtEstacion = PanelSeleccionEstacion.Content.FindControl("txtEstacion")
        txtEtiquetaM = PanelEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        lblSector = PanelLocalidadInicial.Content.FindControl("lblSector")
        lblPasillo = PanelLocalidadInicial.Content.FindControl("lblPasillo")
        lblLado = PanelLocalidadInicial.Content.FindControl("lblLado")
        lblXY = PanelLocalidadInicial.Content.FindControl("lblXY")
        txtLocalidadConfirma = PanelLocalidadInicial.Content.FindControl("txtLocalidadConfirma")
        lblValProdDesc = PanelValidaProducto.Content.FindControl("lblValProdDesc")
        lblValProdCod = PanelValidaProducto.Content.FindControl("lblValProdCod")
        txtValProducto = PanelValidaProducto.Content.FindControl("txtValProducto")
        Select Case NombreForma

            Case "frmSeleccionEquipo"
                txtEquipoID.Text = Nothing
            Case "frmSeleccionEstacion"
                txtEstacion.Text = Nothing
            Case "frmEtiquetaMaestra"
                txtEtiquetaM.Text = Nothing
            Case "frmLocalidadInicial"
                lblSector.Text = Nothing
                lblPasillo.Text = Nothing
                lblLado.Text = Nothing
                lblXY.Text = Nothing
                txtLocalidadConfirma.Text = Nothing
            Case "frmValidaProducto"
                lblValProdDesc.Text = Nothing
                lblValProdCod.Text = Nothing
                txtValProducto.Text = Nothing
        End Select

    End Sub

    ''' <summary>
    ''' Shows the staging drop-off step with instructions that depend on whether a master label is
    ''' in use, and clears the destination box.
    ''' </summary>
    Private Sub _ActivafrmUbicacionFinal()
        Dim lblError As Label
        Dim txtUbicacionFinal As TextBox
        Dim lblmsgConfUbiFinal As Label
        Dim oVariablesRF As New VariablesRF_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        txtUbicacionFinal = PanelUbicacionFinal.Content.FindControl("txtUbicacionFinal")

        lblmsgConfUbiFinal = PanelUbicacionFinal.Content.FindControl("lblmsgConfUbiFinal")

        If _DatosSurtir.EtiquetaMaestra = Nothing Then _DatosSurtir.EtiquetaMaestra = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
        If _DatosSurtir.EtiquetaMaestra <> Nothing Then
            ' With label M1 the text reads "Agrupe el producto surtido con la etiqueta maestra M1
            ' para ubicarlo el area de staging".
            lblmsgConfUbiFinal.Text = "Agrupe el producto surtido con la etiqueta maestra " & _DatosSurtir.EtiquetaMaestra
            lblmsgConfUbiFinal.Text = lblmsgConfUbiFinal.Text & " para ubicarlo el area de staging"
        Else
            ' Without a label the instruction is appended to whatever the label already holds
            ' rather than replacing it.
            lblmsgConfUbiFinal.Text = lblmsgConfUbiFinal.Text & " Llevar el producto al area de staging"
        End If

        txtUbicacionFinal.Text = Nothing
        Me.ActiveForm = frmUbicacionFinal

        oVariablesRF = Nothing

    End Sub

    ''' <summary>
    ''' Shows the product selection step. When _SurtePaquetes has already run
    ''' _ExisteProductoParaSurtir in this request, _DatosSurtido is set and the back end is not
    ''' asked again; on a resume from the variables it is Nothing and the product is fetched here.
    ''' The form opens with empty confirmation boxes because "SI" is passed.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProducto()
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        Dim ExisteProductoParaSurtir


        If _DatosSurtido Is Nothing Then
            ExisteProductoParaSurtir = _ExisteProductoParaSurtir()
        Else
            ExisteProductoParaSurtir = True
        End If

        If ExisteProductoParaSurtir = True Then
            _MuestraDatosSurtido("SI")
            Me.ActiveForm = frmSeleccionProducto
        Else
            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
            Me.ActiveForm = frmError
        End If

        oVariablesRF = Nothing

    End Sub

    ''' <summary>
    ''' Shows the product confirmation step, or skips it when the company and product equal the
    ''' previous pick's: the product ID is placed in the input box and cmdAceptaValProducto_Click is
    ''' called directly. That handler still runs ValidaFormaRF for frmValidaProducto, the value
    ''' cmdAceptaUbicacion_Click writes to "FormaActual" just before calling here. Otherwise the
    ''' product code and name are loaded for display.
    ''' </summary>
    Private Sub _ActivafrmValidaProducto()
        Dim lblError As Label
        Dim lblValProdDesc As Label
        Dim lblValProdCod As Label
        Dim txtValProducto As TextBox
        Dim oVariablesRF As New VariablesRF_Class
        Dim oProducto As New Producto_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")
        lblValProdDesc = PanelValidaProducto.Content.FindControl("lblValProdDesc")
        lblValProdCod = PanelValidaProducto.Content.FindControl("lblValProdCod")
        txtValProducto = PanelValidaProducto.Content.FindControl("txtValProducto")

        _LimpiaControles("frmValidaProducto")

        If _DatosSurtir.IDCompania = Nothing Then _DatosSurtir.IDCompania = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        If _DatosSurtir.IDProducto = Nothing Then _DatosSurtir.IDProducto = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        If _DatosSurtir.IDCompaniaSurtidoAnterior = Nothing Then _DatosSurtir.IDCompaniaSurtidoAnterior = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompaniaSurtidoAnterior")
        If _DatosSurtir.IDProductoSurtidoAnterior = Nothing Then _DatosSurtir.IDProductoSurtidoAnterior = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProductoSurtidoAnterior")

        If _DatosSurtir.IDCompania = _DatosSurtir.IDCompaniaSurtidoAnterior And _DatosSurtir.IDProducto = _DatosSurtir.IDProductoSurtidoAnterior Then
            txtValProducto.Text = _DatosSurtir.IDProducto
            cmdAceptaValProducto_Click(Nothing, Nothing)

        Else

            oProducto.IDCompania = _DatosSurtir.IDCompania
            oProducto.IDProducto = _DatosSurtir.IDProducto
            oProducto.SeleccionaProceso()
            If oProducto.Err = False Then
                lblValProdCod.Text = oProducto.IDProducto
                lblValProdDesc.Text = oProducto.Nombre


                Me.ActiveForm = frmValidaProducto
            Else
                lblError.Text = oProducto.ErrorStr
                Me.ActiveForm = frmError
            End If

        End If


        oVariablesRF = Nothing
        oProducto = Nothing
    End Sub

    ''' <summary>
    ''' Shows where to start picking. When the assigned location equals the previous one, the ID is
    ''' placed in the confirmation box and cmdAceptaUbicacion_Click is called directly, which is why
    ''' callers write "FormaActual" as frmLocalidadInicial before calling. Otherwise sector, aisle,
    ''' side and coordinates are loaded; PosX 3 and PosY 7 display as "3, 7".
    ''' </summary>
    Private Sub _ActivafrmLocalidadInicial()

        Dim lblError As Label
        Dim lblSector As Label
        Dim lblPasillo As Label
        Dim lblLado As Label
        Dim lblXY As Label
        Dim txtLocalidadConfirma As TextBox
        Dim oVariablesRF As New VariablesRF_Class
        Dim oUbicacion As New Ubicacion_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        lblSector = PanelLocalidadInicial.Content.FindControl("lblSector")
        lblPasillo = PanelLocalidadInicial.Content.FindControl("lblPasillo")
        lblLado = PanelLocalidadInicial.Content.FindControl("lblLado")
        lblXY = PanelLocalidadInicial.Content.FindControl("lblXY")
        txtLocalidadConfirma = PanelLocalidadInicial.Content.FindControl("txtLocalidadConfirma")

        _LimpiaControles("frmLocalidadInicial")

        _DatosSurtir.IDUbicacion = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        _DatosSurtir.IDBodega = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        _DatosSurtir.IDUbicacionSurtidoAnterior = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionSurtidoAnterior"))

        If _DatosSurtir.IDUbicacion = _DatosSurtir.IDUbicacionSurtidoAnterior Then

            txtLocalidadConfirma.Text = _DatosSurtir.IDUbicacion
            cmdAceptaUbicacion_Click(Nothing, Nothing)
        Else

            oUbicacion.IDBodega = _DatosSurtir.IDBodega
            oUbicacion.IDUbicacion = _DatosSurtir.IDUbicacion
            oUbicacion.SeleccionaProceso()
            If oUbicacion.Err = False Then

                lblSector.Text = oUbicacion.IDSector.ToString
                lblPasillo.Text = oUbicacion.IDPasillo
                lblLado.Text = oUbicacion.IDLado.ToString
                lblXY.Text = oUbicacion.PosX.ToString & ", " & oUbicacion.PosY.ToString
                oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmLocalidadInicial")
                txtLocalidadConfirma.Text = _DatosSurtir.IDUbicacion
                Me.ActiveForm = frmLocalidadInicial
            Else
                lblError.Text = oUbicacion.ErrorStr
                Me.ActiveForm = frmError
            End If
        End If

        oVariablesRF = Nothing
        oUbicacion = Nothing
    End Sub

    Private Sub _ActivafrmEtiquetaMaestra()
        _LimpiaControles("frmEtiquetaMaestra")
        Me.ActiveForm = frmEtiquetaMaestra
    End Sub

    Private Sub _ActivafrmSeleccionEstacion()
        _LimpiaControles("frmSeleccionEstacion")
        Me.ActiveForm = frmSeleccionEstacion
    End Sub
    Private Sub _ActivafrmSeleccionEquipo()
        _LimpiaControles("frmSeleccionEquipo")
        Me.ActiveForm = frmSeleccionEquipo
    End Sub

    ''' <summary>
    ''' Public entry to _ActivaForma, taking the same step names.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma) 'Por el momento no realiza otra acción
    End Sub

    ''' <summary>
    ''' Resumes the step named by a stored "FormaActual" value. Besides form names it accepts
    ''' pending actions recorded before the error screen was shown: "NoHayTareas",
    ''' "SurteOtroPaquete", "NoHayProductoEnLocalidad" and "Menu". A name not listed changes
    ''' nothing, leaving ActiveForm as it was.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Dim oVariablesRF As New VariablesRF_Class


        Select Case NombreForma

            Case "frmSeleccionEquipo"
                _ActivafrmSeleccionEquipo()

            Case "frmSeleccionEstacion"
                _ActivafrmSeleccionEstacion()

            Case "frmEtiquetaMaestra"
                _ActivafrmEtiquetaMaestra()

            Case "frmLocalidadInicial"
                _ActivafrmLocalidadInicial()

            Case "frmValidaProducto"
                _ActivafrmValidaProducto()

            Case "NoHayTareas"
                'Obtiene la ultima localidad donde se surtio 
                'si esta libre se regresa a buscar mas tareas
                'si esta apartada se regresa a poner producto
                _DatosSurtir.YaSurtio = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "YaSurtio")
                If _DatosSurtir.YaSurtio = "SI" Then
                    oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmUbicacionFinal")
                    _ActivafrmUbicacionFinal()

                Else
                    LiberaEquipoRF(Me.User.Identity.Name)
                    _goBack()  'Despues de desaparcar la tarea/paquete sals a el menu anterior

                End If
            Case "SurteOtroPaquete"
                _SurteOtroPaquete()

            Case "frmSeleccionProducto"
                _ActivafrmSeleccionProducto()

            Case "frmUbicacionFinal"
                _ActivafrmUbicacionFinal()

            Case "NoHayProductoEnLocalidad"
                ' A failed release shows the error screen while "FormaActual" stays
                ' "NoHayProductoEnLocalidad", so accepting the error retries the release.
                If _LiberaPaqueteParaReproceso() = True Then
                    _SurtePaquetes()
                Else
                    Me.ActiveForm = frmError
                End If

            Case "frmConfirmaSalirSurtido"
                ' FormaAnterior is left as stored, so the confirmation buttons still know which
                ' step the exit came from.
                Me.ActiveForm = frmConfirmaSalirSurtido
            Case "Menu"
                _goBack()
        End Select

        oVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Deletes every variable of this user, which removes "FormaActual" and "URL", so the next
    ''' visit to this page starts again at frmSeleccionEquipo; then redirects to the menu.
    ''' </summary>
    Private Sub _goBack()
        Dim oVariablesRf As New VariablesRF_Class

        oVariablesRf.IDUsuario = Me.User.Identity.Name
        oVariablesRf.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub

    ''' <summary>
    ''' Runs when the operator accepts the error screen. If the stored "URL" is this page, it
    ''' resumes at "FormaActual", with "Menu" meaning leave; if the stored URL is another page, the
    ''' operator is sent there.
    ''' </summary>
    Private Sub _errorResume() 'Reanuda ejecución interrumpida por error
        Dim oVariablesRf As New VariablesRF_Class
        Dim URLError As String
        Dim Formaa As String

        URLError = oVariablesRf.ObtieneValor(Me.User.Identity.Name, "URL")

        If URLError = _URLActual Then
            oVariablesRf.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            Formaa = oVariablesRf.Valor

            'Se verifica si había avanzado
            If Formaa = "Menu" Then

                _goBack() 'Nos regresarmos a la forma anterior
            Else
                _ActivaForma(Formaa) 'Reanudamos de acuerdo al último formulario
            End If
        Else
            RedirectToMobilePage(URLError)
        End If

        oVariablesRf = Nothing
    End Sub

    ''' <summary>
    ''' Final step: validate the staging location, register the goods there, then ask for the next
    ''' tasks. The order matters because _RegistraProductoEnStaging uses the location that
    ''' _ValidaUbicacionFinal stores.
    ''' </summary>
    Public Sub cmdAceptaUbicacionFinal_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As Label

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(Me.User.Identity.Name, "frmUbicacionFinal", _URLActual, lblError.Text) = True Then
            If _ValidaUbicacionFinal() = True Then 'Validamos la ubicacion final q sea de tipo staging

                If _RegistraProductoEnStaging() = True Then 'Se realiza el surtido

                    _SurteOtroPaquete()
                Else
                    Me.ActiveForm = frmError
                End If
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If


    End Sub
    ''' <summary>
    ''' _ValidaDatosSurtido must run first because it stores the pallet and the quantities that
    ''' _ValidaCantidades and _RegistraSurtido read. After a successful pick _SurtePaquetes looks
    ''' for the next package at the same location.
    ''' </summary>
    Public Sub cmdAceptaSurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionProducto", _URLActual, lblError.Text) = True Then
            If _ValidaDatosSurtido() = True Then

                If _ValidaCantidades() = True Then 'Se validan las cantidades de la confirmacion

                    If _RegistraSurtido() = True Then 'Se realiza el surtido

                        _SurtePaquetes()
                    Else
                        Me.ActiveForm = frmError
                    End If
                Else
                    Me.ActiveForm = frmError
                End If
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If

    End Sub
    ''' <summary>
    ''' Records where the exit was requested so cmdAceptaSalirSurtido_Click knows what to release
    ''' and cmdCancelaSalirSurtido_Click knows where to return.
    ''' </summary>
    Public Sub cmdCancelaSurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionProducto", _URLActual, lblError.Text) = True Then
            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaAnterior", "frmSeleccionProducto")
            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaSalirSurtido")
            Me.ActiveForm = frmConfirmaSalirSurtido
        Else
            Me.ActiveForm = frmError
        End If
        oVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Also called directly with Nothing arguments by _ActivafrmValidaProducto when the product
    ''' matches the previous pick. A product accepted by ValidaProductoRF moves on to reserving
    ''' packages.
    ''' </summary>
    Public Sub cmdAceptaValProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As Label
        Dim txtValProducto As TextBox
        Dim oVariablesRF As New VariablesRF_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")
        txtValProducto = PanelValidaProducto.Content.FindControl("txtValProducto")

        If ValidaFormaRF(Me.User.Identity.Name, "frmValidaProducto", _URLActual, lblError.Text) = True Then
            If ValidaProductoRF(Me.User.Identity.Name, txtValProducto.Text, lblError.Text) = True Then

                _SurtePaquetes()
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If

    End Sub

    ''' <summary>
    ''' Same exit pattern as cmdCancelaSurtido_Click, recording frmValidaProducto as the step to
    ''' return to.
    ''' </summary>
    Public Sub cmdCancelaValProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim osurtidoC As New ColaTarea_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(Me.User.Identity.Name, "frmValidaProducto", _URLActual, lblError.Text) = True Then
            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaAnterior", "frmValidaProducto")
            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaSalirSurtido")
            Me.ActiveForm = frmConfirmaSalirSurtido
        Else
            Me.ActiveForm = frmError
        End If
        oVariablesRF = Nothing

    End Sub
    ''' <summary>
    ''' Maps the step the exit came from to a cancel: from the location step the location is not
    ''' released, from product validation or selection it is. Any other FormaAnterior does nothing
    ''' and the confirmation form stays active.
    ''' </summary>
    Public Sub cmdAceptaSalirSurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim FormaAnterior As String

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(Me.User.Identity.Name, "frmConfirmaSalirSurtido", _URLActual, lblError.Text) = True Then
            FormaAnterior = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "FormaAnterior")
            Select Case FormaAnterior
                Case "frmLocalidadInicial"
                    _CancelaSurtido("NO")

                Case "frmValidaProducto"
                    _CancelaSurtido("SI")

                Case "frmSeleccionProducto"
                    _CancelaSurtido("SI")

            End Select
        Else
            Me.ActiveForm = frmError
        End If

        oVariablesRF = Nothing

    End Sub

    ''' <summary>
    ''' Returns to the step the exit came from by re-running its activation; for
    ''' frmSeleccionProducto that fetches the product again, since _DatosSurtido is Nothing in this
    ''' new request.
    ''' </summary>
    Public Sub cmdCancelaSalirSurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim FormaAnterior As String

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(Me.User.Identity.Name, "frmConfirmaSalirSurtido", _URLActual, lblError.Text) = True Then

            FormaAnterior = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "FormaAnterior")
            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", FormaAnterior)
            _ActivaForma(FormaAnterior)
        Else
            Me.ActiveForm = frmError
        End If
        oVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Confirms the start location with ValidaUbicacionApartaRF, then goes to product confirmation
    ''' when _VerificarProducto asks for it, or straight to reserving packages. Also called directly
    ''' with Nothing arguments by _ActivafrmLocalidadInicial when the location repeats.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim txtLocalidadConfirma As TextBox

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        txtLocalidadConfirma = PanelLocalidadInicial.Content.FindControl("txtLocalidadConfirma")

        If ValidaFormaRF(Me.User.Identity.Name, "frmLocalidadInicial", _URLActual, lblError.Text) = True Then
            If ValidaUbicacionApartaRF(Me.User.Identity.Name, txtLocalidadConfirma.Text, lblError.Text) = True Then
                If _VerificarProducto() Then
                    oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmValidaProducto")
                    _ActivafrmValidaProducto()
                Else
                    _SurtePaquetes()
                End If
            Else
                ' Typing -1 instead of the location takes the "NoHayProductoEnLocalidad" path, so
                ' accepting the error releases the package for reprocessing and moves on.
                If txtLocalidadConfirma.Text = "-1" Then
                    oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
                    Me.ActiveForm = frmError
                Else
                    ' Any other rejected entry removes the stored "IDUbicacion" variable before
                    ' the error is shown.
                    oVariablesRF.Elimina(Me.User.Identity.Name, "IDUbicacion") 'Si había una ubicación seleccionada la eliminamos, ya que no es válida
                    Me.ActiveForm = frmError
                End If
            End If
        Else
            Me.ActiveForm = frmError
        End If
        oVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Records frmLocalidadInicial so the later exit is cancelled without releasing the location.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim osurtidoC As New ColaTarea_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(Me.User.Identity.Name, "frmLocalidadInicial", _URLActual, lblError.Text) = True Then

            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaAnterior", "frmLocalidadInicial")
            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaSalirSurtido")
            Me.ActiveForm = frmConfirmaSalirSurtido
        Else
            Me.ActiveForm = frmError
        End If
        oVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' A valid master label, already stored by _ValidaEtiqueta, leads on to the start location.
    ''' </summary>
    Public Sub cmdAceptaEtiquetaM_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(Me.User.Identity.Name, "frmEtiquetaMaestra", _URLActual, lblError.Text) = True Then

            If _ValidaEtiqueta() = True Then
                'Si la etiqueta es buena avanzamos al siguiente formulario
                oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmLocalidadInicial")
                _ActivafrmLocalidadInicial()
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If
        oVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Leaving at the label step un-reserves the tasks for the equipment, releases the equipment
    ''' and clears the user's variables. No "YaSurtio" check is made here, unlike _CancelaSurtido.
    ''' </summary>
    Public Sub cmdCancelaEtiquetaM_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim osurtidoC As New SurtidoConsolidado_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(Me.User.Identity.Name, "frmEtiquetaMaestra", _URLActual, lblError.Text) = True Then
            _DatosSurtir.IDEquipo = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEquipo"))
            osurtidoC.DesApartaTareas(Me.User.Identity.Name, _DatosSurtir.IDEquipo)
            If osurtidoC.Err = False Then
                LiberaEquipoRF(Me.User.Identity.Name)
                _goBack()  'Despues de desaparcar la tarea/paquete sals a el menu anterior
            Else
                lblError.Text = osurtidoC.ErrorStr
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If
        oVariablesRF = Nothing
        osurtidoC = Nothing
    End Sub
    ''' <summary>
    ''' After a valid station, tasks are assigned at once; the stored "SurtidoConsConEtiqMtra" value
    ''' then decides whether the master-label step comes before the start location. With no tasks,
    ''' "NoHayTareas" is recorded so accepting the error resolves it.
    ''' </summary>
    Public Sub cmdAceptaEstacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtEstacion As TextBox
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class

        txtEstacion = PanelSeleccionEstacion.Content.FindControl("txtEstacion")
        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionEstacion", _URLActual, lblError.Text) = True Then
            If ValidaEstacionRF(Me.User.Identity.Name, txtEstacion.Text, lblError.Text) = True Then
                If _ObtieneTareasASurtir() = True Then

                    If oVariablesRF.ObtieneValor(Me.User.Identity.Name, "SurtidoConsConEtiqMtra") = "SI" Then
                        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmEtiquetaMaestra")
                        _ActivafrmEtiquetaMaestra()

                    Else
                        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmLocalidadInicial")
                        _ActivafrmLocalidadInicial()
                    End If

                Else
                    oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayTareas")
                    Me.ActiveForm = frmError
                End If
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If

        oVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Releases the equipment taken at the equipment step, then leaves through _goBack.
    ''' </summary>
    Public Sub cmdCancelaEstacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionEstacion", _URLActual, lblError.Text) = True Then

            'Debemos liberar el equipo
            LiberaEquipoRF(Me.User.Identity.Name)
            _goBack()  'Despues de desaparcar la tarea/paquete sals a el menu anterior

        Else
            Me.ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' First step of the flow. ValidaEquipoApartaRF checks the equipment ID, and the warehouse
    ''' configuration then decides whether the operator must choose a station. Without stations,
    ''' tasks are assigned right away and the flow continues as in cmdAceptaEstacion_Click.
    ''' </summary>
    Public Sub cmdAceptaEquipo_Click(ByVal sender As Object, ByVal e As System.EventArgs)


        Dim txtEquipoID As TextBox
        Dim lblError As Label
        Dim oVariablesRF As New VariablesRF_Class
        Dim SurtirPorEstacion As String

        txtEquipoID = PanelSeleccionEquipo.Content.FindControl("txtEquipoID")
        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionEquipo", _URLActual, lblError.Text) = True Then
            If ValidaEquipoApartaRF(Me.User.Identity.Name, txtEquipoID.Text, lblError.Text) = True Then
                If _LeeConfiguracionBodega(SurtirPorEstacion) = True Then
                    If SurtirPorEstacion = "SI" Then
                        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEstacion")
                        _ActivafrmSeleccionEstacion()
                    Else

                        If _ObtieneTareasASurtir() = True Then

                            If oVariablesRF.ObtieneValor(Me.User.Identity.Name, "SurtidoConsConEtiqMtra") = "SI" Then
                                oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmEtiquetaMaestra")
                                _ActivafrmEtiquetaMaestra()
                            Else
                                oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmLocalidadInicial")
                                _ActivafrmLocalidadInicial()
                            End If
                        Else
                            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayTareas")
                            Me.ActiveForm = frmError
                        End If
                    End If

                Else
                    Me.ActiveForm = frmError
                End If
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If

        oVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Calls only _goBack, clearing the user's variables without releasing any equipment.
    ''' </summary>
    Public Sub cmdCancelaEquipo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As Label

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionEquipo", _URLActual, lblError.Text) = True Then

            _goBack()  'Despues de desaparcar la tarea/paquete sals a el menu anterior
        Else
            Me.ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' The error screen's accept button; where it leads depends on the "URL" and "FormaActual"
    ''' variables left by the step that failed.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub

    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub

    ''' <summary>
    ''' Runs the entry checks only on the first request, not on postbacks, where the button handlers
    ''' take over. After the permission check it redirects if the user has unfinished work on
    ''' another page, records this page as the user's "URL", then resumes the stored "FormaActual"
    ''' or, for a warehouse user without one, starts fresh at frmSeleccionEquipo with "YaSurtio" =
    ''' "NO".
    ''' </summary>
    Public Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lblError As Label
        Dim lblMsgAcceso As Label
        Dim oVariablesRF As New VariablesRF_Class

        lblError = PanelError.Content.FindControl("lblErrorMsg")
        lblMsgAcceso = PanelNoAcceso.Content.FindControl("lblMsgAcceso")

        If Not Page.IsPostBack Then

            ' A False result shows frmNoAcceso instead of any step.
            If ValidaPermisosRF(Me.User.Identity.Name, Me.Session("Rol"), 1, 8, 38, 5, _URLActual, lblMsgAcceso.Text) = True Then

                Dim FormaActual As String
                FormaActual = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")
                If FormaActual <> Nothing AndAlso FormaActual <> _URLActual Then

                    RedirectToMobilePage(oVariablesRF.Valor)
                End If

                'Guardamos el URL, para saber si cambio la página
                oVariablesRF.Escribe(Me.User.Identity.Name, "URL", _URLActual)

                oVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                ' Err False means a "FormaActual" was found, so the user is returning to
                ' unfinished work.
                If oVariablesRF.Err = False Then
                    'Reanudamos el formulario
                    _ActivaForma(oVariablesRF.Valor)
                Else
                    'Buscamos si el usuario es un usuario de bodega
                    If usuarioBodegaRF(Me.User.Identity.Name, Me.Session("Rol"), lblError.Text) = False Then
                        ' A user who is not a warehouse user gets the error screen with "Menu"
                        ' recorded, so accepting it leaves through _goBack.
                        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        Me.ActiveForm = frmError
                    Else
                        oVariablesRF.Escribe(Me.User.Identity.Name, "YaSurtio", "NO")
                        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEquipo")
                        _ActivafrmSeleccionEquipo()
                    End If
                End If
            Else
                Me.ActiveForm = frmNoAcceso
            End If
        End If

        oVariablesRF = Nothing
        ' Styling is applied to whichever form ended up active, on postbacks too.
        AsignaEstiloRF(Me.ActiveForm)
    End Sub

    ''' <summary>
    ''' When the page's view state has expired, the operator is sent to the time-out page.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
