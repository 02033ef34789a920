' Drives a handheld replenishment run that refills low pick locations with a substitute product,
' or with one that converts into it, taken from other locations. Each request rebuilds the page,
' so progress lives in per-user variables: URL and FormaActual mark the current screen,
' ArregloProductoSustituto lists the chosen locations, IDRegistroUbicacionEnCurso points at the
' entry being served, and ArregloPalletSustituto lists the pallets picked up. The operator picks a
' station and scans locations, then confirms a source and a pallet quantity for each entry, and
' finally delivers and confirms each pallet. Handlers first call _ValidaForma to reject
' out-of-sequence postbacks, and accepting frmError resumes through _errorResume.
Imports System.Web.UI.MobileControls
Imports LORSANIX.General_Module

Partial Public Class ra_ResurtidoSustituto
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Page_Load builds both commands on every request, before the object lists raise their
    ''' show-commands events, where addCommand and addCommand2 attach them; both use the command
    ''' name "Seleccionar" that the command handlers test for.
    ''' </summary>
    Public cmdSelProducto As ObjectListCommand
    Public cmdSelProducto2 As ObjectListCommand
    ''' <summary>
    ''' Working values for one request. The page object is recreated on each postback, so methods
    ''' refill any field left at Nothing (0 for the numbers, empty for the strings) from the
    ''' per-user variables.
    ''' </summary>
    Private Structure EstructuraDatosResurtido
        Dim IDBodega As Long
        Dim YaResurtio As String
        Dim TipoResurtido As String
        Dim IDUbicacion As Long
        Dim nRegistros As Integer
        Dim IDCompania As Long
        Dim IDProducto As String
        Dim IDTarea As String
        Dim TipoUbicacion As String
        Dim IDUbicacionOrigen As Long
        Dim IDUbicacionDestino As Long
        Dim IDConjunto As String
        Dim CantidadATomar As Double
        Dim CantidadTomada As Double
        Dim IDTipoReposicion As Integer
        Dim IDRol As Integer
    End Structure
    ''' <summary>
    ''' Shared by most helpers within a single request: for example _ValidaUbicacionAResurtir sets
    ''' IDBodega and IDUbicacion, which _CargaProductos then reuses instead of reading them again.
    ''' </summary>
    Private _DatosResurtido As EstructuraDatosResurtido
    ''' <summary>
    ''' Filled by _ObtieneDatosTarea and read by _MuestraDatosConfirmacion, so the display must
    ''' follow a successful load.
    ''' </summary>
    Private _DatosResurtir As DatosResurtir_Class
    Private resurtido As Resurtido_Class
    ''' <summary>
    ''' Concatenates the names of the posted parameters that begin with "_ctl". It walks the keys in
    ''' order and stops after the session key "ASP.NET_SessionId" or at the end of the collection,
    ''' and returns Nothing when no key matches.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim contador As Double = 0
        Dim flujo As String
        Dim Objeto As String
        Do
            Objeto = Page.Request.Params.Keys(contador)

            ' InStr is one-based, so a result of 1 means the key starts with "_ctl"; a match later
            ' in the key returns a higher position and is skipped.
            If InStr(Objeto, "_ctl") = 1 Then
                flujo += Objeto
            End If
            contador += 1
        Loop While contador < Page.Request.Params.Count And Objeto <> "ASP.NET_SessionId"
        Return flujo

    End Function
    ''' <summary>
    ''' Fills the confirmation panel from _DatosResurtir and shows each caption and value pair only
    ''' when its value is set. A value equal to Nothing, which VB compares as the type's default,
    ''' hides both labels so empty rows do not take space on the small screen.
    ''' </summary>
    Private Sub _MuestraDatosConfirmacion()
        Dim lblProductoPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblProductoPS"), Label)
        Dim lblProductoIDPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblProductoIDPS"), Label)
        Dim lblProductoDescPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblProductoDescPS"), Label)
        Dim lblLotePS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblLotePS"), Label)
        Dim lblLoteDescPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblLoteDescPS"), Label)
        Dim lblCalidadPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblCalidadPS"), Label)
        Dim lblCalidadDescPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblCalidadDescPS"), Label)
        Dim lblCajaXConjuntoPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblCajaXConjuntoPS"), Label)
        Dim lblCajaXConjuntoDescPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblCajaXConjuntoDescPS"), Label)
        Dim lblUnidadXCajaPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblUnidadXCajaPS"), Label)
        Dim lblUnidadXCajaDescPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblUnidadXCajaDescPS"), Label)
        Dim lblCantidadPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblCantidadPS"), Label)
        Dim lblCantidadDescPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblCantidadDescPS"), Label)
        Dim lblCantidadCajasPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblCantidadCajasPS"), Label)
        Dim lblCantidadCajasDescPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblCantidadCajasDescPS"), Label)
        Dim lblUnidadesPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblUnidadesPS"), Label)
        Dim lblUnidadesDescPS As Label = CType(PanelConfirmaResurtido.Content.FindControl("lblUnidadesDescPS"), Label)
        Dim cmdAceptaSurtido As Command = CType(PanelConfirmaResurtido.Content.FindControl("cmdAceptaSurtido"), Command)

        '-- Inicialización del objeto de la clase VariablesRF
        Dim VariablesRF As New VariablesRF_Class

        ' The same show-or-hide pattern repeats for each field below.
        If _DatosResurtir.IDProducto = Nothing Then
            lblProductoPS.Visible = False : lblProductoIDPS.Visible = False : lblProductoDescPS.Visible = False
            lblProductoIDPS.Text = Nothing : lblProductoDescPS.Text = Nothing
        Else
            lblProductoPS.Visible = True : lblProductoIDPS.Visible = True : lblProductoDescPS.Visible = True
            lblProductoIDPS.Text = _DatosResurtir.IDProducto : lblProductoDescPS.Text = _DatosResurtir.NombreProducto
        End If

        If _DatosResurtir.Lote = Nothing Then
            lblLotePS.Visible = False : lblLoteDescPS.Visible = False
            lblLoteDescPS.Text = Nothing
        Else
            lblLotePS.Visible = True : lblLoteDescPS.Visible = True
            ' For the lot, the caption label itself receives IDTipoLote, so the caption text
            ' follows the lot type while the value label shows the lot.
            lblLotePS.Text = _DatosResurtir.IDTipoLote : lblLoteDescPS.Text = _DatosResurtir.Lote
        End If

        If _DatosResurtir.IDEstadoCalidad = Nothing Then
            lblCalidadPS.Visible = False : lblCalidadDescPS.Visible = False
            lblCalidadDescPS.Text = Nothing
        Else
            lblCalidadPS.Visible = True : lblCalidadDescPS.Visible = True
            lblCalidadDescPS.Text = _DatosResurtir.NombreEstadoCalidad
        End If

        If _DatosResurtir.CajaXConjunto = Nothing Then
            lblCajaXConjuntoPS.Visible = False : lblCajaXConjuntoDescPS.Visible = False
            lblCajaXConjuntoDescPS.Text = Nothing
        Else
            lblCajaXConjuntoPS.Visible = True : lblCajaXConjuntoDescPS.Visible = True
            lblCajaXConjuntoDescPS.Text = _DatosResurtir.CajaXConjunto
        End If

        If _DatosResurtir.UnidadXCaja = Nothing Then
            lblUnidadXCajaPS.Visible = False : lblUnidadXCajaDescPS.Visible = False
            lblUnidadXCajaDescPS.Text = Nothing
        Else
            lblUnidadXCajaPS.Visible = True : lblUnidadXCajaDescPS.Visible = True
            lblUnidadXCajaDescPS.Text = _DatosResurtir.UnidadXCaja
        End If

        If _DatosResurtir.CantidadATomar = Nothing Then
            lblCantidadPS.Visible = False : lblCantidadDescPS.Visible = False
            lblCantidadDescPS.Text = Nothing
        Else
            lblCantidadPS.Visible = True : lblCantidadDescPS.Visible = True
            lblCantidadDescPS.Text = _DatosResurtir.CantidadATomar
        End If

        ' Boxes and units are shown or hidden together. Str puts a leading space before
        ' non-negative numbers, so 5 boxes of 12 units reads " 5 ( 12 unidades por caja)", and the
        ' units label shows the piece count.
        If _DatosResurtir.CantidadCajas = Nothing Then
            lblCantidadCajasPS.Visible = False : lblCantidadCajasDescPS.Visible = False
            lblUnidadesPS.Visible = False : lblUnidadesDescPS.Visible = False
        Else
            lblCantidadCajasPS.Visible = True : lblCantidadCajasDescPS.Visible = True
            lblUnidadesPS.Visible = True : lblUnidadesDescPS.Visible = True
            lblCantidadCajasDescPS.Text = Str(_DatosResurtir.CantidadCajas)
            lblCantidadCajasDescPS.Text = lblCantidadCajasDescPS.Text + " (" + Str(_DatosResurtir.UnidadesXCaja)
            lblCantidadCajasDescPS.Text = lblCantidadCajasDescPS.Text + " unidades por caja)"
            lblUnidadesDescPS.Text = Str(_DatosResurtir.CantidadPiezas)
        End If

    End Sub

#Region " Funciones "

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a quoted SQL literal; for example a'b
    ''' becomes a''b. The hand-built queries below pass user names and pallet and product IDs
    ''' through it.
    ''' </summary>
    Private Function _TextoSQL(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Loads the task in _DatosResurtido.IDTarea into a fresh _DatosResurtir. Returns True on
    ''' success; otherwise it copies the error text into the error panel for the caller to show.
    ''' </summary>
    Private Function _ObtieneDatosTarea() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Resurtido As New Resurtido_Class
        Dim Regreso As Boolean = False
        _DatosResurtir = New DatosResurtir_Class

        Resurtido.ObtieneDatosTarea(_DatosResurtido.IDTarea, _DatosResurtir)

        If Not Resurtido.Err Then
            Regreso = True
        Else
            lblErrorMsg.Text = Resurtido.ErrorStr
        End If

        Return Regreso
    End Function
    ''' <summary>
    ''' Opens the confirmation screen for the current task. A load failure shows frmError with the
    ''' message left by _ObtieneDatosTarea.
    ''' </summary>
    Private Sub _ActivafrmConfirmaResurtido()
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        '-- Inicialización del objeto de la clase VariablesRF
        Dim VariablesRF As New VariablesRF_Class

        '-- Cuando se llega al ultimo orden, solo se envían directamente a la opción de capturar la cantidad
        If _DatosResurtido.IDTarea = Nothing Then
            ' The task ID is not yet in memory on this request, so it comes from the stored
            ' IDTarea variable.
            _DatosResurtido.IDTarea = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If

        If _ObtieneDatosTarea() Then
            _MuestraDatosConfirmacion()
            ActiveForm = frmConfirmaResurtido
        Else
            ActiveForm = frmError
        End If

    End Sub
    ''' <summary>
    ''' Reloads the task and role from the per-user variables and asks Resurtido_Class to confirm
    ''' the task for this user. True means no error; otherwise the error panel receives the reason.
    ''' </summary>
    Private Function _ConfirmaProductoEnUbicacion() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim resurtido As New Resurtido_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim Regreso As Boolean = False

        _DatosResurtido.IDTarea = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        _DatosResurtido.IDRol = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol")

        resurtido.ConfirmaResurtido(Me.User.Identity.Name, _DatosResurtido.IDRol, _DatosResurtido.IDTarea)

        If Not resurtido.Err Then
            Regreso = True
        Else
            lblErrorMsg.Text = resurtido.ErrorStr
        End If

        VariablesRF = Nothing
        resurtido = Nothing

        Return Regreso
    End Function
    ''' <summary>
    ''' Registers the quantity taken from the pallet in _DatosResurtido for the current task and
    ''' role. On success it marks YaResurtio as SI and frees the origin location stored in IDBodega
    ''' and IDUbicacionOrigen.
    ''' </summary>
    Private Function _RegistraResurtido() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim resurtido As New Resurtido_Class
        Dim Regreso As Boolean = False

        If _DatosResurtido.IDTarea = Nothing Then
            _DatosResurtido.IDTarea = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If

        _DatosResurtido.IDRol = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol")

        resurtido.RegistraResurtido(Me.User.Identity.Name, _DatosResurtido.IDTarea, _DatosResurtido.IDConjunto, _DatosResurtido.CantidadTomada, _DatosResurtido.IDRol)

        If Not resurtido.Err Then
            Regreso = True
            ' The flag and the release happen only after RegistraResurtido reports no error, so a
            ' failed registration neither sets the flag nor frees the origin location.
            VariablesRF.Escribe(Me.User.Identity.Name, "YaResurtio", "SI")
            '-- Se libera la ubicacion que se ocupo en el movimiento.
            Call LiberaUbicacion(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"), VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionOrigen"))
        Else
            lblErrorMsg.Text = resurtido.ErrorStr
        End If

        resurtido = Nothing
        VariablesRF = Nothing
        Return Regreso

    End Function
    ''' <summary>
    ''' Loads the pallet named in _DatosResurtido.IDConjunto by key into the caller's object so the
    ''' caller can read its quantity. Returns False and sets the error text when the lookup fails.
    ''' </summary>
    Private Function _ObtieneCantidadConjunto(ByRef _Conjunto As Conjunto_Class) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Regreso As Boolean

        _Conjunto.IDConjunto = _DatosResurtido.IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If _Conjunto.Err Then
            lblErrorMsg.Text = _Conjunto.ErrorStr
        End If

        Regreso = Not _Conjunto.Err
        Return Regreso
    End Function
    ''' <summary>
    ''' Accepts the taken quantity only if it does not exceed the requested amount and, when a
    ''' pallet is set, the pallet's stock. For example, with 40 requested and a pallet of 30, taking
    ''' 35 fails on the pallet limit. A failed pallet lookup returns False with the lookup's own
    ''' error text.
    ''' </summary>
    Private Function _ValidaCantidades() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim Conjunto As New Conjunto_Class
        Dim Regreso As Boolean = False

        If _DatosResurtido.IDConjunto <> Nothing Then
            '-- Validando que el cantidad a tomar no sea mayor a lo que se solicito

            If _ObtieneCantidadConjunto(Conjunto) Then
                If _DatosResurtido.CantidadTomada <= _DatosResurtido.CantidadATomar And _DatosResurtido.CantidadTomada <= Conjunto.Cantidad Then
                    Regreso = True
                Else
                    lblErrorMsg.Text = "Se intenta resurtir mas producto del que tiene el conjunto o mas de lo que se solicito"
                End If
            End If
        Else
            If _DatosResurtido.CantidadTomada <= _DatosResurtido.CantidadATomar Then
                Regreso = True
            Else
                lblErrorMsg.Text = "Se intenta resurtir mas producto del que se solicito"
            End If
        End If
        Return Regreso
    End Function
    ''' <summary>
    ''' Checks the pallet and quantity typed on frmSolicitaResurtido, validating only the boxes that
    ''' are visible. The pallet is checked first, and an invalid pallet skips the quantity checks.
    ''' Returns True when all visible inputs pass and leaves the error text otherwise.
    ''' </summary>
    Private Function _ValidaDatosResurtido() As Boolean
        Dim txtCantidadConf As TextBox = CType(PanelSolicitaResurtido.Content.FindControl("txtCantidadConf"), TextBox)
        Dim lblPalletConf As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblPalletConf"), Label)
        Dim txtPalletConf As TextBox = CType(PanelSolicitaResurtido.Content.FindControl("txtPalletConf"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim Resurtido As New Resurtido_Class
        Dim Valido As Boolean = True
        Dim Cantidad As Double
        Dim FactorConversion As Double

        If txtPalletConf.Visible Then
            If Trim(txtPalletConf.Text) <> Nothing Then
                _DatosResurtido.IDTarea = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")

                ' Resurtido_Class decides whether the typed pallet belongs to the stored task, and
                ' only then is the pallet kept as IDConjunto.
                If Resurtido.ValidaConjuntoResurtido(_DatosResurtido.IDTarea, Trim(txtPalletConf.Text)) Then
                    _DatosResurtido.IDConjunto = Trim(txtPalletConf.Text)
                Else
                    Valido = False
                    lblErrorMsg.Text = Resurtido.ErrorStr
                End If
            Else
                Valido = False
                lblErrorMsg.Text = "No ha indicado la tarima a surtir"
            End If
        End If

        If Valido Then
            If txtCantidadConf.Visible Then
                If Trim(txtCantidadConf.Text) <> Nothing Then
                    If IsNumeric(Trim(txtCantidadConf.Text)) Then
                        ' IsNumeric has already passed, so the implicit conversion to Double
                        ' succeeds.
                        Cantidad = Trim(txtCantidadConf.Text)
                        If Cantidad > 0 Then
                            _DatosResurtido.CantidadATomar = VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadATomar")
                            _DatosResurtido.CantidadTomada = Math.Round(Cantidad, 2)

                            FactorConversion = VariablesRF.ObtieneValor(Me.User.Identity.Name, "FactorConversionCantidad")

                            ' Both quantities are scaled by the stored conversion factor so they
                            ' compare in the same unit. A typed 3.456 rounds to 3.46 and, with
                            ' factor 12, becomes 41.52; a requested 5 becomes 60.
                            _DatosResurtido.CantidadATomar = _DatosResurtido.CantidadATomar * FactorConversion
                            _DatosResurtido.CantidadTomada = _DatosResurtido.CantidadTomada * FactorConversion
                        Else
                            Valido = False
                            lblErrorMsg.Text = "La cantidad a resurtir debe ser mayor a cero"
                        End If
                    Else
                        Valido = False
                        lblErrorMsg.Text = "La cantidad a resurtir debe ser un valor numérico"
                    End If
                Else
                    Valido = False
                    lblErrorMsg.Text = "No ha indicado la cantidad a resurtir"
                End If
            End If
        End If
        VariablesRF = Nothing
        Resurtido = Nothing
        Return Valido

    End Function
    Private Function _ExisteProductoResurtir() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim Resurtido As New Resurtido_Class
        Dim Regreso As Boolean = False

        Return Regreso
    End Function
    ''' <summary>
    ''' Checks the location typed on frmSolicitaUbicacion against the expected origin or
    ''' destination, chosen by the stored TipoUbicacion. For an origin match the location is also
    ''' reserved through Ubicacion_Class.Aparta, and a failed reservation turns the result back to
    ''' False with its message.
    ''' </summary>
    Private Function _ValidaUbicacionConfirmada() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtLocalidadConfirma As TextBox = CType(PanelSolicitaUbicacion.Content.FindControl("txtLocalidadConfirma"), TextBox)
        Dim VariablesRF As New VariablesRF_Class
        Dim Ubicacion As New Ubicacion_Class
        Dim Regreso As Boolean = False

        If Trim(txtLocalidadConfirma.Text) <> Nothing Then
            If IsNumeric(Trim(txtLocalidadConfirma.Text)) Then
                _DatosResurtido.TipoUbicacion = VariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoUbicacion")

                If _DatosResurtido.TipoUbicacion = "Origen" Then
                    _DatosResurtido.IDUbicacionOrigen = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionOrigen")

                    ' IsNumeric has passed, so CLng converts the text; leading zeros do not
                    ' matter, so 00123 matches 123.
                    If CLng(Trim(txtLocalidadConfirma.Text)) = _DatosResurtido.IDUbicacionOrigen Then
                        Regreso = True
                    End If
                Else
                    _DatosResurtido.IDUbicacionDestino = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionDestino")

                    If CLng(Trim(txtLocalidadConfirma.Text)) = _DatosResurtido.IDUbicacionDestino Then
                        Regreso = True
                    End If
                End If

                If Regreso Then
                    '-- condicion para que solo apartar la ubicacion en su destino original.
                    If _DatosResurtido.TipoUbicacion = "Origen" Then
                        ' The warehouse comes from the stored IDBodega because the page fields do
                        ' not survive between requests.
                        Ubicacion.IDBodega = CLng(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
                        Ubicacion.IDUbicacion = Trim(txtLocalidadConfirma.Text)

                        If Ubicacion.Aparta Then
                            Regreso = True
                        Else
                            Regreso = False
                            lblErrorMsg.Text = Ubicacion.ErrorStr
                        End If

                    End If
                Else
                    lblErrorMsg.Text = "La ubicación confirmada no es la indicada"
                End If
            Else
                lblErrorMsg.Text = "La ubicación tiene que ser un valor numérico"
            End If

        Else
            lblErrorMsg.Text = "No ha confirmado la clave de la ubicación"
        End If

        VariablesRF = Nothing
        Ubicacion = Nothing

        Return Regreso
    End Function
    Private Sub _CancelaResurtido(ByVal _LiberaUbicacion As String)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Resurtido As New Resurtido_Class
        Dim VariablesRF As New VariablesRF_Class

        Call _goBack()
    End Sub
    ''' <summary>
    ''' Hands the task in _DatosResurtido.IDTarea back through Resurtido_Class.LiberaTarea;
    ''' _ResurteProducto calls it when a step fails.
    ''' </summary>
    Private Sub _LiberaTarea()
        Dim Resurtido As New Resurtido_Class
        Resurtido.LiberaTarea(_DatosResurtido.IDTarea)
    End Sub
    ''' <summary>
    ''' Asks Resurtido_Class to request replenishment for the user, warehouse, location, company,
    ''' product and task held in _DatosResurtido. Returns True on success and sets the error text
    ''' otherwise.
    ''' </summary>
    Private Function _RequiereResurtido() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim resurtido As New Resurtido_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim Regreso As Boolean = False

        If resurtido.SolicitaResurtido(Me.User.Identity.Name, _DatosResurtido.IDBodega, _DatosResurtido.IDUbicacion, _DatosResurtido.IDCompania, _DatosResurtido.IDProducto, _DatosResurtido.IDTarea, "A") Then
            Regreso = True
        Else
            lblErrorMsg.Text = resurtido.ErrorStr
        End If
        resurtido = Nothing
        Return Regreso

    End Function
    ''' <summary>
    ''' Loads the products of the current location into olProductos before showing the selection
    ''' screen.
    ''' </summary>
    Private Sub _ActivafrmSeleccionaProducto()
        Dim cmdCancelaProducto As Command = CType(PanelSolicitaUbicacion.Content.FindControl("cmdCancelaProducto"), Command)
        _CargaProductos()
        ActiveForm = frmSeleccionaProducto
    End Sub
    ''' <summary>
    ''' Resuming at frmConfirmaUbicacion means delivering pallets, so this goes straight to
    ''' confirmaUbicacion, which chooses the next pallet and its destination.
    ''' </summary>
    Private Sub _ActivafrmConfirmaUbicacion()
        Dim cmdCancelaProducto As Command = CType(PanelSolicitaUbicacion.Content.FindControl("cmdCancelaProducto"), Command)

        confirmaUbicacion()
    End Sub
    ''' <summary>
    ''' Picks the next pallet to deliver. Among the pallets listed in ArregloPalletSustituto, it
    ''' takes the one whose pending ConjuntoTarea row for this user has the highest
    ''' CantidadTransito, saves its details in the "F" variables, and shows its destination. When no
    ''' pallet row is left the run is finished; when there is no pallet list at all, the user's
    ''' variables are cleared and the menu opens.
    ''' </summary>
    Private Sub confirmaUbicacion()
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim CantidadTransito As Integer
        Dim VariablesRF As New VariablesRF_Class
        Dim ds As DataSet
        Dim db As New DBNew_Class
        Dim str As String = ""
        Dim arrPallets As String
        Dim IDUbicacionActual, IDUbicacionFinal As Integer
        Dim IDProducto As String
        Dim Cantidad As Double
        Dim IDConjunto As String
        Dim auxPallets As Boolean = False

        Try
            ' Returns the pallets as a quoted list such as 'C1','C2', ready for the IN clause
            ' below.
            arrPallets = obtienePallets()
            If arrPallets <> Nothing Then

                str = str & "Select TOP 1 CT.IDConjunto,CT.IDUbicacionActual,CT.IDUbicacionFinal,convert(int,CT.CantidadTransito) CantidadTransito,C.IDProducto,C.Cantidad,P.Nombre from ConjuntoTarea CT"
                str = str & "  inner join Conjunto C on C.IDConjunto = CT.IDConjunto"
                str = str & "  inner join Producto P on P.IDproducto = C.IDProducto"
                ' Only this user's rows count. Task type 6 and state 4 are the values written when
                ' the pallet was accepted. Ordering by CantidadTransito descending serves the
                ' pallet from the latest list entry first, and TOP 1 keeps a single pallet per
                ' screen.
                str = str & " where CT.IDConjunto in(" & arrPallets & ") and CT.IDUsuario = '" & _TextoSQL(Me.User.Identity.Name) & "'"
                str = str & " and CT.IDTipoTarea = 6 and CT.IDEstadoTarea = 4 order by CT.CantidadTransito desc"
                ds = db.ObtienConsulta(str)

                ' TOP 1 returns at most one row, so the loop runs once and the values after it
                ' belong to that pallet.
                If ds.Tables(0).Rows.Count > 0 Then
                    auxPallets = True
                    For Each r As DataRow In ds.Tables(0).Rows
                        IDUbicacionActual = r.Item("IDUbicacionActual").ToString
                        IDUbicacionFinal = r.Item("IDUbicacionFinal").ToString
                        IDConjunto = r.Item("IDConjunto").ToString
                        IDProducto = r.Item("IDProducto").ToString
                        Cantidad = r.Item("Cantidad").ToString
                        CantidadTransito = If(r.IsNull("CantidadTransito"), 0, r.Item("CantidadTransito"))

                        ' These "F" variables carry the pallet to cmdAceptaUbicacionFinal_Click
                        ' and cmdAConfirmaPalletF_Click. CantidadTransitoF is the index of the
                        ' entry in ArregloProductoSustituto that the pallet serves.
                        VariablesRF.Escribe(Me.User.Identity.Name, "CantidadTransitoF", CStr(CantidadTransito))
                        VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacionActualF", CStr(IDUbicacionActual))
                        VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacionFinalF", CStr(IDUbicacionFinal))
                        VariablesRF.Escribe(Me.User.Identity.Name, "IDConjuntoF", IDConjunto)
                        VariablesRF.Escribe(Me.User.Identity.Name, "IDProductoF", IDProducto)
                        VariablesRF.Escribe(Me.User.Identity.Name, "CantidadF", CStr(Cantidad))
                    Next
                End If

                ' An IDUbicacionFinal of 0 compares equal to Nothing and is reported as unusable.
                If auxPallets Then
                    If IDUbicacionFinal <> Nothing Then
                        cargaDatosUbicacionXconfirmar(IDUbicacionFinal)
                    Else
                        lblErrorMsg.Text = "Imposible cargar datos de la Ubicación final"
                        ActiveForm = frmError
                    End If
                Else
                    ' _errorResume recognizes this exact text, and then clears the user's
                    ' variables and returns to the menu instead of resuming a screen.
                    lblErrorMsg.Text = "Proceso terminado correctamente."
                    ActiveForm = frmError
                End If
            Else
                ' With no pallet list there is nothing to deliver, so all of this user's variables
                ' are deleted before leaving.
                VariablesRF.IDUsuario = Me.User.Identity.Name
                VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
                VariablesRF = Nothing
                RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx")
            End If
        Catch ex As Exception
            lblErrorMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            VariablesRF = Nothing
            ds = Nothing
            db = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Looks the given location up in the warehouse stored for the user, shows its sector, aisle,
    ''' side, coordinates and name, and opens frmConfirmaUbicacion. A missing row or any exception
    ''' lands on frmError with a message.
    ''' </summary>
    Public Sub cargaDatosUbicacionXconfirmar(ByVal IDUbicacion As Integer)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim lblSector2 As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblSector2"), Label)
        Dim lblPasillo2 As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblPasillo2"), Label)
        Dim lblLado2 As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblLado2"), Label)
        Dim lblXY2 As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblXY2"), Label)
        Dim lblNombreUbicacion2 As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblNombreUbicacion2"), Label)
        Dim txtLocalidadConfirma2 As TextBox = CType(PanelConfirmaUbicacion.Content.FindControl("txtLocalidadConfirma2"), TextBox)
        Dim VariablesRF As New VariablesRF_Class
        Dim str As String
        Dim i As Integer
        Dim ds As DataSet
        Dim db As New DBNew_Class

        Try
            ' IDBodega is read straight from the variablesrf table and converted to Integer.
            i = db.ObtienePrimerDato("Select valor from variablesrf where nombrevariable = 'IDBodega' and idusuario = '" & _TextoSQL(Me.User.Identity.Name) & "'")

            str = "select * from Ubicacion where IDUbicacion = " & IDUbicacion & " and idbodega = " & i
            ds = db.ObtienConsulta(str)

            If ds.Tables(0).Rows.Count > 0 Then
                lblSector2.Text = ds.Tables(0).Rows(0)("IDSector").ToString
                lblPasillo2.Text = ds.Tables(0).Rows(0)("IDPasillo").ToString
                lblLado2.Text = ds.Tables(0).Rows(0)("IDLado").ToString
                ' X and Y are joined with a single space, as in "4 7".
                lblXY2.Text = ds.Tables(0).Rows(0)("PosX").ToString & " " & ds.Tables(0).Rows(0)("PosY").ToString
                lblNombreUbicacion2.Text = ds.Tables(0).Rows(0)("NombreUbicacion").ToString

                ActiveForm = frmConfirmaUbicacion
            Else
                lblErrorMsg.Text = "Error al cargar datos de Ubicación."
                ActiveForm = frmError
            End If
        Catch ex As Exception
            lblErrorMsg.Text = ex.Message
            ActiveForm = frmError
        End Try
    End Sub

    '/ obtenemos los arreglos de pallet almacenados en la variablesRF separados por comas y regresados como string
    Private Function obtienePallets() As String
        ' Turns the stored comma list ArregloPalletSustituto into a quoted, escaped list for a SQL
        ' IN clause, or returns Nothing when the user has no such value.
        Dim VariablesRF As New VariablesRF_Class
        Dim db As New DBNew_Class
        Dim arregloPallets As String
        Dim cadenaPallets As String = Nothing
        Dim arrP As Object
        Dim i As Integer
        Dim str As String

        '' obtenemos la cadena del arreglo separada por comas
        str = "select valor from variablesrf where idusuario = '" & _TextoSQL(Me.User.Identity.Name) & "'"
        str = str & " and nombrevariable = 'ArregloPalletSustituto'"
        arregloPallets = db.ObtienePrimerDato(str)

        If arregloPallets <> Nothing Then
            '' separamos el arreglo en un arreglo local separado por comas
            cadenaPallets = "'"
            ' Each pallet is escaped, wrapped in quotes and followed by ",'": for "C1,C2" the text
            ' grows from "'" to "'C1','" to "'C1','C2','".
            arrP = arregloPallets.Split(",")
            For i = 0 To UBound(arrP)
                ' sacamos los pallets del arreglo y los ordenamos en arreglo separado por comas
                cadenaPallets = cadenaPallets & _TextoSQL(arrP(i)) & "','"
            Next
        End If

        If cadenaPallets <> Nothing Then
            ' Dropping the last two characters removes the trailing ",'", so the example ends as
            ' 'C1','C2'.
            cadenaPallets = cadenaPallets.Remove(cadenaPallets.Length - 2)
        End If
        Return cadenaPallets
    End Function

    ''' <summary>
    ''' Lists the PasilloSurtido rows of the current location that this user may serve. With more
    ''' than one row they are bound to olProductos for selection; with exactly one, its product,
    ''' company and replenishment type are copied into _DatosResurtido; with none, only nRegistros
    ''' changes, to 0.
    ''' </summary>
    Private Sub _CargaProductos()
        Dim olProductos As ObjectList = CType(PanelSeleccionaProducto.Content.FindControl("olProductos"), ObjectList)
        Dim PasilloSurtido As New PasilloSurtido_Class
        Dim Datos As DataSet = Nothing
        Dim VariablesRF As New VariablesRF_Class

        _DatosResurtido.nRegistros = 0

        ' Warehouse and location come from the per-user variables only when this request has not
        ' already set them. IDUbicacionAResurtirS is written by cmdAceptaUbicacion_Click.
        If _DatosResurtido.IDBodega = Nothing Then
            _DatosResurtido.IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        End If
        If _DatosResurtido.IDUbicacion = Nothing Then
            _DatosResurtido.IDUbicacion = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionAResurtirS")
        End If
        With PasilloSurtido
            .IDBodega = _DatosResurtido.IDBodega
            .IDUbicacion = _DatosResurtido.IDUbicacion
            .IDUsuario = Me.User.Identity.Name
            'Select All PasilloSurtido Data for PickList
            Datos = .Selecciona(PasilloSurtido_Class.TipoConsulta.ConPermisoUsuario)
            If Not .Err Then
                _DatosResurtido.nRegistros = Datos.Tables(0).Rows.Count
                ' Binding happens only when there is a real choice to make; a single row is taken
                ' without asking.
                If _DatosResurtido.nRegistros > 1 Then
                    olProductos.DataSource = Datos
                    olProductos.DataBind()

                ElseIf _DatosResurtido.nRegistros = 1 Then
                    _DatosResurtido.IDProducto = Datos.Tables(0).Rows(0).Item("IDProducto")
                    _DatosResurtido.IDCompania = Datos.Tables(0).Rows(0).Item("IDCompania")
                    _DatosResurtido.IDTipoReposicion = Datos.Tables(0).Rows(0).Item("IDTipoReposicion")

                End If
            End If
        End With

        VariablesRF = Nothing

        ' The data set is disposed once its rows have been bound or copied.
        If Not Datos Is Nothing Then
            Datos.Dispose()
            Datos = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Reloads the products of the current location. Returns -1 when the operator must choose among
    ''' several, or 0 when there is one or none.
    ''' </summary>
    Public Function _ValidaSeleccionProducto() As Integer
        _CargaProductos()
        If _DatosResurtido.nRegistros > 1 Then
            Return -1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Clears the location box before showing the scan screen so a previous entry is not
    ''' resubmitted.
    ''' </summary>
    Private Sub _ActivafrmSeleccionUbicacion()
        Dim txtUbicacionID As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        txtUbicacionID.Text = Nothing
        ActiveForm = frmSeleccionUbicacion
    End Sub
    ''' <summary>
    ''' Resets the inputs of the named form. Only frmSeleccionUbicacion is handled, and other names
    ''' do nothing.
    ''' </summary>
    Private Sub _LimpiaControles(ByVal NombreForma As String)
        Dim txtUbicacionID As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)

        Select Case NombreForma
            Case "frmSeleccionUbicacion"
                txtUbicacionID.Text = Nothing
        End Select
    End Sub
    ''' <summary>
    ''' Guards each button against out-of-order postbacks, such as a screen reached with the
    ''' browser's back button. It passes only when the stored URL is this page and the stored
    ''' FormaActual equals the screen name the caller expects. On failure it leaves a message saying
    ''' the operator will be sent to the right screen, which _errorResume does when frmError is
    ''' accepted.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim VariablesRF As New VariablesRF_Class
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Regreso As Boolean

        If VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/Traspasos/ra_ResurtidoSustituto.aspx" Then
            VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            ' Each handler updates FormaActual as the run moves on, so an older screen posting
            ' again no longer matches.
            If _pantalla <> VariablesRF.Valor Then
                lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. " & _
                                    "Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                Regreso = False
            Else
                Regreso = True
            End If
        Else
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. " & _
                                "Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            Regreso = False
        End If

        VariablesRF = Nothing
        Return Regreso

    End Function
    ''' <summary>
    ''' Requires the user to be linked to exactly one warehouse and stores it as IDBodega. It also
    ''' keeps the role in step between Session("Rol") and the stored IDRol: an empty session takes
    ''' the stored role, otherwise the session role is written out. Returns False with a message
    ''' when the lookup fails, the warehouse count is not one, or the stored role cannot be read.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _Usuario As String = Me.User.Identity.Name
        Dim Regreso As Boolean = True
        Dim Datos As DataSet
        Dim UsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim VariablesRF As New VariablesRF_Class

        lblErrorMsg.Text = Nothing

        UsuarioBodegaCompania.IDUsuario = _Usuario
        Datos = UsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not UsuarioBodegaCompania.Err Then
            ' Any count other than one, including zero, takes the else branch.
            If Datos.Tables(0).Rows.Count = 1 Then

                _DatosResurtido.IDBodega = Datos.Tables(0).Rows(0).Item("IDBodega")
                VariablesRF.Escribe(Me.User.Identity.Name, "IDBodega", _DatosResurtido.IDBodega.ToString)

                ' When the session has lost its role, the stored IDRol restores it as a Long.
                If Me.Session("Rol") = Nothing Then
                    VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Not VariablesRF.Err Then
                        Me.Session("Rol") = CLng(VariablesRF.Valor)
                    Else
                        Regreso = False
                    End If
                Else
                    VariablesRF.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
                End If
                If Not Regreso Then
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                Regreso = False
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            Regreso = False
            lblErrorMsg.Text = UsuarioBodegaCompania.ErrorStr
        End If
        UsuarioBodegaCompania = Nothing
        VariablesRF = Nothing
        If Not Datos Is Nothing Then
            Datos.Dispose()
            Datos = Nothing
        End If
        Return Regreso

    End Function
    ''' <summary>
    ''' Leaves the replenishment screens. It removes the variables describing the entry in progress,
    ''' sets FormaActual back to frmSeleccionUbicacion so a return resumes at location scanning, and
    ''' redirects to the index page's replenishment submenu. The list of chosen locations and the
    ''' pallet list are not removed here.
    ''' </summary>
    Private Sub _goBack()
        '-- Variables
        Dim VariablesRF As New VariablesRF_Class

        '-- Elimina Variables
        VariablesRF.Elimina(Me.User.Identity.Name, "IDProducto")
        VariablesRF.Elimina(Me.User.Identity.Name, "IDProductoOriginal")
        VariablesRF.Elimina(Me.User.Identity.Name, "IDUbicacionDestino")
        VariablesRF.Elimina(Me.User.Identity.Name, "IDUbicacionOrigen")
        VariablesRF.Elimina(Me.User.Identity.Name, "IDConjunto")
        VariablesRF.Elimina(Me.User.Identity.Name, "ConvertirProducto")
        VariablesRF.Modifica(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
        ActiveForm = frmSeleccionUbicacion
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Resurtido")
    End Sub

    ''' <summary>
    ''' Runs when the operator accepts frmError. A finished run clears all variables and opens the
    ''' menu. Otherwise the stored URL decides whether to reopen this page's saved screen or to
    ''' redirect to the page the user was in.
    ''' </summary>
    Private Sub _errorResume()
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim FormaActual As String

        ' The finished state is recognized only by the exact text set in confirmaUbicacion, so
        ' both strings must stay identical.
        If lblErrorMsg.Text = "Proceso terminado correctamente." Then
            VariablesRF.IDUsuario = Me.User.Identity.Name
            VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
            VariablesRF = Nothing
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx")
            Exit Sub
        End If

        FormaActual = VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")

        If FormaActual = "/LORSANIX/Radio/Traspasos/ra_ResurtidoSustituto.aspx" Then
            VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If VariablesRF.Valor = "Menu" Then
                _goBack()
            Else
                _ActivaForma(VariablesRF.Valor)
            End If
        Else
            ' The stored URL belongs to another page, so the user is sent back there.
            RedirectToMobilePage(FormaActual)
        End If

        VariablesRF = Nothing

    End Sub

    ''' <summary>
    ''' Maps a stored screen name to the routine that prepares and shows it. An unknown name
    ''' activates nothing and leaves the page's current form.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmVistaProductosXestacion"
                _ActivafrmVistaProductosXestacion()
            Case "frmEstacion"
                _ActivafrmEstacion()
            Case "frmSeleccionUbicacion"
                _ActivafrmSeleccionUbicacion()
            Case "frmSolicitaUbicacion"
                _ActivafrmSolicitaUbicacion()
            Case "frmSolicitaResurtido"
                _ActivafrmSolicitaResurtido()
            Case "NoHayProductoEnLocalidad"
                _CancelaResurtido("SI")
            Case "frmConfirmaResurtido"
                _ActivafrmConfirmaResurtido()
            Case "frmSeleccionaProducto"
                _ActivafrmSeleccionaProducto()
            Case "frmConfirmaUbicacion"
                _ActivafrmConfirmaUbicacion()
            Case "Menu"
                _goBack()
        End Select
    End Sub
    ''' <summary>
    ''' Checks the user's access to the module with Seguridad_Class for the session role and records
    ''' the result as PermisoModulo SI or NO. When the call is not at the start of a process, the
    ''' denial message also names the role and the user.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim Seguridad As New Seguridad_Class
        Dim lblMsgAcceso As Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim Valido As Boolean = False

        ' The four numeric arguments are passed unchanged to Seguridad_Class.Valida.
        If Not Seguridad.Valida(Me.User.Identity.Name, CInt(Me.Session("Rol")), 1, 8, 22, 5) Then
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            If Not InicioProceso Then
                lblMsgAcceso.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblMsgAcceso.Text += " porque se quedo el proceso del modulo sin terminar"
            End If
            VariablesRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            VariablesRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            Valido = True
        End If

        VariablesRF = Nothing
        Return Valido
    End Function
#End Region

#Region " Eventos "
    ''' <summary>
    ''' Handles acceptance on frmConfirmaResurtido. After the screen check, the task is confirmed,
    ''' FormaActual moves to frmSeleccionUbicacion, and the location scan screen opens. Any failure
    ''' shows frmError with the message already set.
    ''' </summary>
    Public Sub cmdConfirmaResurtido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class

        If _ValidaForma("frmConfirmaResurtido") Then
            If _ConfirmaProductoEnUbicacion() Then
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                _ActivafrmSeleccionUbicacion()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Accepts the pallet and quantity on frmSolicitaResurtido. The typed pallet must match the one
    ''' shown, and the quantity must be a number not above the pallet stock saved in CantidadPallet.
    ''' A smaller quantity splits the pallet so only the new part travels; an equal one moves the
    ''' whole pallet. Either way a ConjuntoTarea row is created for the travelling pallet, which is
    ''' appended to ArregloPalletSustituto, and the next location entry is served.
    ''' </summary>
    Public Sub cmdAceptaResurtido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtPalletConf As TextBox = CType(PanelSolicitaResurtido.Content.FindControl("txtPalletConf"), TextBox)
        Dim lblConjuntoDesc As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblConjuntoDesc"), Label)
        Dim txtCantidadConf As TextBox = CType(PanelSolicitaResurtido.Content.FindControl("txtCantidadConf"), TextBox)
        Dim VariablesRF As New VariablesRF_Class
        ' _MuestraDatosResurtido writes CantidadPallet when it prepares this screen.
        Dim _CantidadPallet As Double = VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadPallet")
        Dim Conjunto As New ConjuntoTarea_Class
        Dim AceptaSurtido As Boolean = True
        Dim db As New DBNew_Class

        If _ValidaForma("frmSolicitaResurtido") Then
            If (txtPalletConf.Text = Nothing) Or (txtPalletConf.Text <> lblConjuntoDesc.Text) Then
                AceptaSurtido = False
                lblErrorMsg.Text = "El pallet seleccionado no coincide."
                ActiveForm = frmError
            ElseIf (txtCantidadConf.Text = Nothing) Then
                AceptaSurtido = False
                lblErrorMsg.Text = "El cantidad no es válida."
                ActiveForm = frmError
            ElseIf Not IsNumeric(txtCantidadConf.Text) Then
                AceptaSurtido = False
                lblErrorMsg.Text = "El cantidad no es válida."
                ActiveForm = frmError
            ElseIf CInt(txtCantidadConf.Text) > CInt(_CantidadPallet) Then
                AceptaSurtido = False
                lblErrorMsg.Text = "El cantidad no puede ser mayor a " & _CantidadPallet
                ActiveForm = frmError
            Else
                ' Example: with a stock of 24, typing 10 splits off a 10-unit pallet, while typing
                ' 24 moves the original pallet.
                If CInt(txtCantidadConf.Text) < CInt(_CantidadPallet) Then
                    ' 1.- es menor Dividir el conjunto seleccionado 
                    Dim nuevoConjunto As String
                    ' DividirConjunto also creates the task row and the list entry for the new
                    ' pallet, so nothing more is needed in this branch.
                    nuevoConjunto = DividirConjunto(lblConjuntoDesc.Text, txtCantidadConf.Text)
                Else
                    ' 2.- es igual, eliminamos el conjuntotarea y creamos el que resurtira y lo agregamos al arreglo de pallets
                    db.EjecutaQuery("Delete ConjuntoTarea Where IDConjunto = '" & _TextoSQL(lblConjuntoDesc.Text.Trim) & "'")

                    ' The whole pallet's old task row has just been deleted, so it gets a fresh
                    ' one describing this move from the stored origin to the stored destination.
                    Conjunto.IDConjunto = lblConjuntoDesc.Text
                    Conjunto.IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                    Conjunto.IDTipoTarea = 6     ' surtido por pallet
                    Conjunto.IDUbicacionActual = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionOrigen")
                    Conjunto.IDUbicacionFinal = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionDestino")
                    Conjunto.IDEstadoTarea = 4  ' tarea liberada
                    ' CantidadTransito holds the index of the location entry being served.
                    ' confirmaUbicacion orders by it, and cmdAConfirmaPalletF_Click uses it to
                    ' find the original product and destination again.
                    Conjunto.CantidadTransito = ordenResurtido()
                    Conjunto.IDUsuario = Me.User.Identity.Name
                    Conjunto.Agrega()
                    ' Insertamos en el arreglo de pallets el pallet confirmado
                    creaArregloPallets(lblConjuntoDesc.Text)

                End If
                ' Clearing the inputs keeps a later visit to this screen from showing the previous
                ' values.
                txtCantidadConf.Text = Nothing
                txtPalletConf.Text = Nothing
            End If

            ' Without an error, _ActivafrmSolicitaUbicacion serves the next entry of the location
            ' list.
            If AceptaSurtido Then
                _ActivafrmSolicitaUbicacion()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Splits the given quantity off a pallet through DivisionConjunto_Class. It then registers the
    ''' new pallet as a task moving from the stored origin to the stored destination and appends it
    ''' to the pallet list. Returns the new pallet ID, or Nothing after showing the split error.
    ''' </summary>
    Private Function DividirConjunto(ByRef _IDConjunto As String, ByRef _Cantidad As Double) As String
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim Conjunto As String = Nothing
        Dim DivisionConjunto As New DivisionConjunto_Class
        Dim _Usuario As String = Me.User.Identity.Name
        Dim _IDRol As Integer = Me.Session("Rol")
        Dim _Descripcion As String = "Division de pallet, opcion traspaso pieza."
        Dim _IDEntidad As Integer = 1
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim CrearLoteInconcluso As Boolean
        Dim Conjunto2 As New Conjunto_Class
        Dim CTarea As New ConjuntoTarea_Class
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim ConfiguracionIngreso As New ConfiguracionIngreso_Class
        Dim DB As New DBNew_Class

        ' The pallet, its receiving document and the receiving configuration are read only to
        ' decide CrearLoteInconcluso. Any failed lookup leaves it False, and the split still runs.
        Conjunto2.IDConjunto = _IDConjunto
        Conjunto2.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not Conjunto2.Err Then

            DocumentoIngreso.IDDocumentoIngreso = Conjunto2.IDDocumentoIngreso
            DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
            If Not DocumentoIngreso.Err Then

                ConfiguracionIngreso.IDBodega = DocumentoIngreso.IDBodega
                ConfiguracionIngreso.IDCompania = DocumentoIngreso.IDCompania
                ConfiguracionIngreso.IDTipoIngreso = DocumentoIngreso.IDTipoIngreso

                ConfiguracionIngreso.SeleccionaProceso()
                If Not ConfiguracionIngreso.Err Then
                    If ConfiguracionIngreso.NuevoLoteArmadoIncompleto = "SI" Then
                        CrearLoteInconcluso = True
                    End If
                End If
            End If
        End If
        ' The user, the session role, a fixed description and entity 1 accompany the split
        ' request.
        DivisionConjunto.ControlDivisionConjuntoEmpaque(_IDConjunto, _Usuario, _Cantidad, _IDRol, _Descripcion, _IDEntidad, CrearLoteInconcluso)
        If Not DivisionConjunto.Err Then

            Conjunto = DivisionConjunto.IDConjuntoNuevo

            ConjuntoTarea.IDConjunto = Conjunto
            ConjuntoTarea.IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
            ConjuntoTarea.IDTipoTarea = 6     ' surtido por pallet
            ConjuntoTarea.IDUbicacionActual = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionOrigen")
            ConjuntoTarea.IDUbicacionFinal = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionDestino")
            ConjuntoTarea.IDEstadoTarea = 4  ' tarea liberada
            ConjuntoTarea.CantidadTransito = ordenResurtido()
            ConjuntoTarea.IDUsuario = Me.User.Identity.Name
            ConjuntoTarea.Agrega()
            ' Only the new pallet is added to the list; the remainder of the original pallet stays
            ' where it is.
            creaArregloPallets(Conjunto)
        Else
            lblErrorMsg.Text = DivisionConjunto.ErrorStr
            ActiveForm = frmError
        End If

        Return Conjunto
    End Function
    ''' <summary>
    ''' Appends a pallet ID to the comma list ArregloPalletSustituto, creating the variable on first
    ''' use; for example "C1" becomes "C1,C2". Returns the updated list, or Nothing after showing an
    ''' error if reading or writing fails.
    ''' </summary>
    Private Function creaArregloPallets(ByVal pallet As String) As String
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim db As New DBNew_Class
        Dim cadenaPallets As String = Nothing
        Dim VariablesRF As New VariablesRF_Class

        Try

            ' Existence is checked by counting rows in the variablesrf table, because the first
            ' write uses Escribe and later ones use Modifica.
            If CInt(db.ObtienePrimerDato("select count(*) from variablesrf where nombrevariable = 'ArregloPalletSustituto' and idusuario = '" & _TextoSQL(Me.User.Identity.Name) & "'")) > 0 Then
                cadenaPallets = VariablesRF.ObtieneValor(Me.User.Identity.Name, "ArregloPalletSustituto")
                cadenaPallets = cadenaPallets & "," & pallet
                VariablesRF.Modifica(Me.User.Identity.Name, "ArregloPalletSustituto", cadenaPallets)
            Else
                cadenaPallets = pallet
                VariablesRF.Escribe(Me.User.Identity.Name, "ArregloPalletSustituto", cadenaPallets)
            End If

        Catch ex As Exception
            lblErrorMsg.Text = "Imposible obtener arreglo de pallets seleccionados."
            ActiveForm = frmError
        End Try

        Return cadenaPallets
    End Function
    ''' <summary>
    ''' Returns the stored IDRegistroUbicacionEnCurso, the index of the location entry now being
    ''' served, converted to Integer.
    ''' </summary>
    Private Function ordenResurtido() As Integer
        Dim VariablesRF As New VariablesRF_Class
        Dim db As New DBNew_Class

        Return VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRegistroUbicacionEnCurso")

    End Function
    ''' <summary>
    ''' Skips the current entry of the location list. It moves the stored index forward, resets
    ''' FormaActual, removes any conversion flag, and runs the entry search again.
    ''' </summary>
    Public Sub cmdCancelaResurtido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class
        Dim IDRegistroUbicacionEnCurso As Integer

        IDRegistroUbicacionEnCurso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRegistroUbicacionEnCurso")
        ' _ActivafrmSolicitaUbicacion itself adds one to the stored index when it reads it.
        VariablesRF.Modifica(Me.User.Identity.Name, "IDRegistroUbicacionEnCurso", IDRegistroUbicacionEnCurso + 1)
        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")

        VariablesRF.Elimina(Me.User.Identity.Name, "ConvertirProducto")
        '/ cancela y regresa a frmSolicitaUbicacion
        _ActivaForma("frmSolicitaUbicacion")
    End Sub
    ''' <summary>
    ''' Accepts an origin location through _ValidaUbicacionConfirmada, which also reserves it. It
    ''' then either moves to frmSolicitaResurtido or records NoHayProductoEnLocalidad as the screen
    ''' before showing frmError.
    ''' </summary>
    Public Sub cmdAceptaUbicacionOrigen_Click2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class

        If _ValidaForma("frmSolicitaUbicacion") Then
            '-- Valida que la ubicacion confirmada sea la indicada
            If _ValidaUbicacionConfirmada() Then
                '-- Existe Producto a Resurtir?
                If _ExisteProductoResurtir() Then
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaResurtido")

                    _ActivafrmSolicitaResurtido()
                Else
                    '-- Cancela Tarea y libera ubicacion
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")

                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

    End Sub

    ''' <summary>
    ''' Reopens the origin screen for the next entry, provided the stored screen is
    ''' frmSolicitaUbicacion.
    ''' </summary>
    Public Sub cmdCancelaUbicacionOrigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSolicitaUbicacion") Then
            _ActivafrmSolicitaUbicacion()
        Else
            ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Accepts a destination location. When it matches the stored IDUbicacionDestino, FormaActual
    ''' moves to frmConfirmaResurtido and the task confirmation is shown.
    ''' </summary>
    Public Sub cmdAceptaUbicacionDestino_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSolicitaUbicacion") Then
            '-- Valida que la ubicacion confirmada sea la indicada
            If _ValidaUbicacionConfirmada() Then
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaResurtido")

                _ActivafrmConfirmaResurtido()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

    End Sub

    ''' <summary>
    ''' Abandons the run: every variable of this user is deleted before returning to the radio index
    ''' page.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class

        VariablesRF.IDUsuario = Me.User.Identity.Name
        VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx")
    End Sub
    ''' <summary>
    ''' Attaches the selection command to olProductos whenever the list shows an item's commands;
    ''' the command object is the one built in Page_Load for this request.
    ''' </summary>
    Public Sub addCommand(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        With CType(PanelSeleccionaProducto.Content.FindControl("olProductos"), ObjectList)
            '-- Comando de seleccion
            .Commands.Add(cmdSelProducto)
        End With
    End Sub

    ''' <summary>
    ''' Leaves product selection and returns to location scanning after the screen check.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionaProducto") Then
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
            _ActivaForma("frmSeleccionUbicacion")
        Else
            ActiveForm = frmError

        End If
        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Public entry point that opens a screen by its stored name through _ActivaForma.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

    ''' <summary>
    ''' Resumes from frmError through _errorResume.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub

    ''' <summary>
    ''' Redirects to the replenishment submenu of the index page.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Resurtido")
    End Sub
    ''' <summary>
    ''' Clears the station box and shows frmEstacion, the first screen of a new run.
    ''' </summary>
    Private Sub _ActivafrmEstacion()
        Dim txtIDEstacion As TextBox = CType(PanelSeleccionaEstacion.Content.FindControl("txtIDEstacion"), TextBox)
        txtIDEstacion.Text = Nothing
        ActiveForm = frmEstacion

    End Sub

    ''' <summary>
    ''' Accepts the station number. After the screen check, the station must exist in the user's
    ''' warehouse; it is then stored as IDEstacion and location scanning starts. An empty box does
    ''' nothing and leaves the station screen up.
    ''' </summary>
    Public Sub cmdAceptaEstacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtIDEstacion As TextBox = CType(PanelSeleccionaEstacion.Content.FindControl("txtIDEstacion"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim IDBodega As Integer
        IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")

        If _ValidaForma("frmEstacion") Then
            If txtIDEstacion.Text <> Nothing Then
                ' The text is converted to the Integer parameter of validaExisteEstacion.
                If validaExisteEstacion(txtIDEstacion.Text, IDBodega) > 0 Then
                    VariablesRF.Escribe(Me.User.Identity.Name, "IDEstacion", txtIDEstacion.Text)
                    ' Seleccion de la ubicacion
                    ActiveForm = frmSeleccionUbicacion
                    VariablesRF.Modifica(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")

                Else
                    lblErrorMsg.Text = "La Estación no existe."
                    ActiveForm = frmError
                End If
            End If

        End If
        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Ensures the ProductoSustitutoContador variable exists, creating it with "0" when it is
    ''' missing; returns True unless a call throws.
    ''' </summary>
    Private Function cuentaRegistros() As Boolean
        Dim DB As New DBNew_Class
        Dim contador As Integer = 0
        Dim VariablesRF As New VariablesRF_Class

        Try
            contador = DB.ObtienePrimerDato("Select count(*) from variablesrf where idusuario = '" & _TextoSQL(Me.User.Identity.Name) & "' and NombreVariable = 'ProductoSustitutoContador'")

            If contador = 0 Then
                VariablesRF.Escribe(Me.User.Identity.Name, "ProductoSustitutoContador", "0")
            Else
                VariablesRF.Modifica(Me.User.Identity.Name, "", contador + 1)
            End If

            Return True
        Catch ex As Exception
            Return False

        Finally
            DB = Nothing
            VariablesRF = Nothing

        End Try


    End Function

    ''' <summary>
    ''' Handles a scanned location on frmSeleccionUbicacion. The location must belong to the stored
    ''' station and pass Resurtido_Class.ValidaUbicacion. The PasilloSurtido products at the
    ''' location then decide the next step: several go to the product selection list, one is checked
    ''' directly, and none is an error. A single product that needs stock and is not yet listed is
    ''' appended to the location list, and the scan screen returns for the next location.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtUbicacionID As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        Dim VariablesRF As New VariablesRF_Class
        Dim cantidadRegistros As Integer = 0
        Dim Products As New PasilloSurtido_Class
        Dim IDBodega As Integer = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        Dim IDProducto As String = ""

        If _ValidaForma("frmSeleccionUbicacion") Then
            ' validamos si esta en la misma estacion que la vista
            If validaAceptaUbicacion(txtUbicacionID.Text) > 0 Then
                '-- Valida que la ubicacion se pueda resurtir
                If _ValidaUbicacionAResurtir() Then
                    ' Cuenta los productos en pasillosurtido de la ubicacion destino
                    VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacionAResurtirS", _DatosResurtido.IDUbicacion.ToString)
                    ' Obtenemos el IDProducto sustituto de la ubicacion actual, a rebatecer
                    Products.IDUbicacion = txtUbicacionID.Text
                    ' The count uses the scanned location within the stored warehouse.
                    Products.IDBodega = IDBodega
                    cantidadRegistros = Products.cuentaProductosUbicacion
                    If cantidadRegistros > 1 Then
                        ' mas de un producto, se pide selección.
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaProducto")
                        ActiveForm = frmSeleccionaProducto
                        ' The selection form is chosen first, and this call then fills olProductos
                        ' for it.
                        _ValidaSeleccionProducto()

                    ElseIf cantidadRegistros = 1 Then
                        ' unico producto, se procesa

                        'obtenemos el ID de producto sustituto
                        IDProducto = Products.ProductoSustitutoUbicacion()
                        ' The company argument is fixed at 1 for this check; "si" means the stock
                        ' at the location is at or below its minimum.
                        If requiereResurtidoSustituo(1, IDBodega, txtUbicacionID.Text, IDProducto) = "si" Then

                            ' existeProductoEnarreglo returns True when this product and location
                            ' pair is not yet in the list, so True lets it be added.
                            If existeProductoEnarreglo(IDProducto, txtUbicacionID.Text) Then
                                ' vamos a capturar la cantidad
                                guardaArreglo(CLng(txtUbicacionID.Text), IDProducto)
                            Else
                                lblErrorMsg.Text = "Este Producto ya fue seleccionado anteriormente."
                                ActiveForm = frmError
                            End If
                        Else
                            ActiveForm = frmError
                        End If
                    Else
                        lblErrorMsg.Text = "La Ubicación no tiene productos disponibles en PasilloSurtido."
                        ActiveForm = frmError
                    End If
                Else
                    ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = "La Ubicación no pertenece a la Estación."
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        VariablesRF = Nothing
    End Sub


    ''' <summary>
    ''' Validates the typed location: it must be non-empty and numeric, and
    ''' Resurtido_Class.ValidaUbicacion must accept it for this user and warehouse. The warehouse
    ''' and location stay in _DatosResurtido for the steps that follow in the same request.
    ''' </summary>
    Private Function _ValidaUbicacionAResurtir() As Boolean
        Dim txtUbicacionID As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim Resurtido As New Resurtido_Class
        Dim Regreso As Boolean = False

        If Trim(txtUbicacionID.Text) <> Nothing Then
            If IsNumeric(Trim(txtUbicacionID.Text)) Then
                _DatosResurtido.IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                ' IsNumeric has passed, so the trimmed text converts implicitly to the Long field.
                _DatosResurtido.IDUbicacion = Trim(txtUbicacionID.Text)

                '-- Regresa el IDCompania y el IDProducto del ultimo producto intentado
                '-- resurtir y solo puede solicitar resurtido si el cantidad de producto
                '-- en la localidad es menor o igual al minimo de producto
                '-- y mantener el IDProducto y la IDCompania para pedir la cantidad que se desea surtir
                If Resurtido.ValidaUbicacion(Me.User.Identity.Name, _DatosResurtido.IDBodega, _DatosResurtido.IDUbicacion) Then
                    Regreso = True
                Else
                    lblErrorMsg.Text = Resurtido.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "La ubicación debe ser un valor númerico"
            End If
        Else
            lblErrorMsg.Text = "No ha indicado la ubicación a resurtir"
        End If

        VariablesRF = Nothing
        Resurtido = Nothing
        Return Regreso
    End Function
    ''' <summary>
    ''' Fills frmSolicitaResurtido with the pallet and the required quantity for the current entry,
    ''' and shows it.
    ''' </summary>
    Private Sub _ActivafrmSolicitaResurtido()
        Dim VariablesRF As New VariablesRF_Class
        Dim Resurtido As New Resurtido_Class
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        ' procesar la confirmacion
        _MuestraDatosResurtido()
        ActiveForm = frmSolicitaResurtido

    End Sub
    ''' <summary>
    ''' Counts the EstacionUbicacion rows that link the location to the station stored as
    ''' IDEstacion, so a positive count means the location belongs to that station.
    ''' </summary>
    Private Function validaAceptaUbicacion(ByVal IDUbicacion As String) As Integer
        Dim DB As New DBNew_Class
        Dim IDEstacion As Integer = 0
        Dim str As String
        Dim DB2 As New DBNew_Class
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        IDEstacion = DB.ObtienePrimerDato("Select valor from VariablesRF where NombreVariable = 'IDEstacion' and IDUsuario = '" & _TextoSQL(Me.User.Identity.Name) & "'")

        str = "select count(*) from EstacionUbicacion where IDUbicacion = '" & _TextoSQL(IDUbicacion) & "' and IDEstacion = '" & IDEstacion & "'"

        Return DB.ObtienePrimerDato(str)
    End Function
    ''' <summary>
    ''' Returns the number of Estacion rows with this ID in this warehouse; 0 means the station is
    ''' unknown there.
    ''' </summary>
    Private Function validaExisteEstacion(ByVal IDEstacion As Integer, ByVal IDBodega As Integer) As Integer
        Dim db As New DBNew_Class
        Return db.ObtienePrimerDato("select count(IDEstacion) from Estacion Where IDEstacion = '" & IDEstacion & "' and IDBodega = '" & IDBodega & "'")
    End Function

    ''' <summary>
    ''' Abandons the run from the station screen, removing all of this user's variables before the
    ''' redirect.
    ''' </summary>
    Public Sub cmdCancelaEstacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class

        VariablesRF.IDUsuario = Me.User.Identity.Name
        VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx")
    End Sub
    ''' <summary>
    ''' Handles "Seleccionar" on a location's product list. The item's fields 5, 3, 4 and 2 are
    ''' passed as company, warehouse, location and product. A product that needs stock and is not
    ''' yet in the list is appended by guardaArreglo; otherwise frmError shows the reason.
    ''' </summary>
    Public Sub olProductos_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            ' Valida si el producto requiere resurtir
            If requiereResurtidoSustituo(CLng(e.ListItem(5)), CLng(e.ListItem(3)), CLng(e.ListItem(4)), Trim(e.ListItem(2))) = "si" Then
                ' Valida si el producto ya fue seleccionado
                If existeProductoEnarreglo(Trim(e.ListItem(2)), CLng(e.ListItem(4))) Then
                    ' vamos a capturar la cantidad
                    guardaArreglo(CLng(e.ListItem(4)), Trim(e.ListItem(2)))
                Else
                    lblErrorMsg.Text = "Este Producto ya fue seleccionado anteriormente."
                    ActiveForm = frmError
                End If

            Else
                ActiveForm = frmError
            End If

        End If
    End Sub

    ''' <summary>
    ''' Applies the same selection logic to the station-wide list on frmVistaProductosXestacion, so
    ''' entries can be added from that list instead of by scanning locations.
    ''' </summary>
    Public Sub olProductosVistaXEstacion_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            ' Valida si el producto requiere resurtir
            If requiereResurtidoSustituo(CLng(e.ListItem(5)), CLng(e.ListItem(3)), CLng(e.ListItem(4)), Trim(e.ListItem(2))) = "si" Then
                ' Valida si el producto ya fue seleccionado

                If existeProductoEnarreglo(Trim(e.ListItem(2)), CLng(e.ListItem(4))) Then
                    ' vamos a capturar la cantidad
                    guardaArreglo(CLng(e.ListItem(4)), Trim(e.ListItem(2)))
                Else
                    lblErrorMsg.Text = "Este Producto ya fue seleccionado anteriormente."
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scans ArregloProductoSustituto, whose entries read "index,location,product|". Returns False
    ''' when the given product and location pair is already present or the read fails, and True
    ''' otherwise. For "0,101,P1|1,102,P2|" the split gives three elements, the last one empty, so
    ''' UBound is 2 and entries 0 and 1 are checked.
    ''' </summary>
    Private Function existeProductoEnarreglo(ByVal IDProducto As String, ByVal IDUbicacion As String) As Boolean
        Dim Regreso As Boolean = True
        Dim VariablesRF As New VariablesRF_Class
        Dim k, i As Integer
        Dim UbicacionproductoAux As String
        Dim DB As New DBNew_Class
        Dim str As String = Nothing
        Dim ubicacion As Object
        Dim TUbicacionproducto As Object

        Try
            str = "select count(*) from variablesrf where idusuario = '" & _TextoSQL(Me.User.Identity.Name) & "' and NombreVariable = 'ArregloProductoSustituto'"
            If CInt(DB.ObtienePrimerDato(str)) > 0 Then
                str = "select valor from variablesrf where idusuario = '" & _TextoSQL(Me.User.Identity.Name) & "' and NombreVariable = 'ArregloProductoSustituto'"
                ubicacion = DB.ObtienePrimerDato(str).Split("|")
                k = UBound(ubicacion)

                ' A list without any "|" gives UBound 0 and is treated as empty.
                If k > 0 Then
                    k = k - 1
                    For i = 0 To k
                        UbicacionproductoAux = ubicacion(i).ToString
                        If UbicacionproductoAux <> Nothing Then
                            TUbicacionproducto = UbicacionproductoAux.Split(",")

                            ' Location and product are compared as text, so the location must be
                            ' written the same way as when it was stored.
                            If (IDProducto = TUbicacionproducto(2).ToString And IDUbicacion = TUbicacionproducto(1).ToString) Then
                                Regreso = False
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Any failure, for example an entry with fewer than three fields, counts as already
            ' present and blocks the addition.
            Regreso = False
        End Try
        Return Regreso
    End Function
    ''' <summary>
    ''' Appends "index,location,product|" to ArregloProductoSustituto, keeps
    ''' ProductoSustitutoContador equal to the index of the last entry, and returns to the location
    ''' scan screen. The first call writes counter "0" and list "0,101,P1|". The second computes 1 +
    ''' 0 = index 1 and writes "0,101,P1|1,102,P2|".
    ''' </summary>
    Private Sub guardaArreglo(ByVal IDUbicacion As String, ByVal IDProducto As String)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtUbicacionID As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        Dim VariablesRF As New VariablesRF_Class
        Dim DB As New DBNew_Class

        lblErrorMsg.Text = Nothing
        Dim contadorProd As Integer
        Dim arregloUbicaciones As String = Nothing

        Try
            ' The count here is 0 or 1 and tells whether the counter variable exists yet.
            contadorProd = DB.ObtienePrimerDato("Select count(*) from variablesrf where idusuario = '" & _TextoSQL(Me.User.Identity.Name) & "' and NombreVariable = 'ProductoSustitutoContador'")

            If contadorProd = 0 Then
                VariablesRF.Escribe(Me.User.Identity.Name, "ProductoSustitutoContador", "0")
                arregloUbicaciones = ""
            Else
                ' Adding the existence count of 1 to the stored counter gives the next index.
                contadorProd = contadorProd + CInt(DB.ObtienePrimerDato("Select Valor from variablesrf where idusuario = '" & _TextoSQL(Me.User.Identity.Name) & "' and NombreVariable = 'ProductoSustitutoContador'"))
                VariablesRF.Modifica(Me.User.Identity.Name, "ProductoSustitutoContador", contadorProd)
                arregloUbicaciones = VariablesRF.ObtieneValor(Me.User.Identity.Name, "ArregloProductoSustituto")

            End If
            arregloUbicaciones = arregloUbicaciones & contadorProd & "," & IDUbicacion & "," & IDProducto & "|"

            ' Index 0 marks the first entry, which needs Escribe; later entries update the
            ' variable with Modifica.
            If contadorProd = 0 Then
                VariablesRF.Escribe(Me.User.Identity.Name, "ArregloProductoSustituto", arregloUbicaciones)
            Else
                VariablesRF.Modifica(Me.User.Identity.Name, "ArregloProductoSustituto", arregloUbicaciones)

            End If

            ' FormaActual stays at location scanning so more locations can be added before the run
            ' is started.
            VariablesRF.Modifica(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")

            txtUbicacionID.Text = ""
            ActiveForm = frmSeleccionUbicacion

        Catch ex As Exception
            lblErrorMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            DB = Nothing
            VariablesRF = Nothing

        End Try

    End Sub
    ''' <summary>
    ''' Returns "si" when the product's total stock at the location, summed over its pallets, is at
    ''' or below the summed PasilloSurtido minimum for the same warehouse, company and location.
    ''' Otherwise it returns "no" with a message. With 8 on hand and a minimum of 10 the answer is
    ''' "si"; with no rows at all both sums are 0 and the answer is also "si". Errors return "no"
    ''' with the exception text.
    ''' </summary>
    Private Function requiereResurtidoSustituo(ByVal IDCompania As String, ByVal IDBodega As String, ByVal IDUbicacion As String, ByVal IDProducto As String) As String
        Dim regreso As String = "no"
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim db As New DBNew_Class
        Dim str As String = Nothing

        Try
            ' isnull turns an empty sum into 0, so the comparison always has a number.
            str = "select isnull(sum(cantidad),0) cantidad from Conjunto where IDUbicacion = '" & _TextoSQL(IDUbicacion) & "'"
            str = str & " and IDProducto = '" & _TextoSQL(IDProducto) & "' and IDBodega = '" & _TextoSQL(IDBodega) & "' and IDCompania = '" & _TextoSQL(IDCompania) & "'"
            Dim minimo As Double
            Dim cantidad As Double = db.ObtienePrimerDato(str)

            str = "select isnull(sum(Minimo),0) Minimo from PasilloSurtido where IDBodega = '" & _TextoSQL(IDBodega) & "'"
            str = str & " and IDCompania = '" & _TextoSQL(IDCompania) & "' and IDProducto = '" & _TextoSQL(IDProducto) & "' and IDUbicacion = '" & _TextoSQL(IDUbicacion) & "'"
            minimo = db.ObtienePrimerDato(str)

            If cantidad <= minimo Then
                regreso = "si"
            Else
                regreso = "no"
                lblErrorMsg.Text = "El producto no requiere resurtido."
            End If

        Catch ex As Exception
            lblErrorMsg.Text = ex.Message
            regreso = "no"
        Finally
            db = Nothing
        End Try

        Return regreso
    End Function

    ''' <summary>
    ''' Completes and processes the task in _DatosResurtido.IDTarea. On success the flow moves to
    ''' confirming the origin location. If either step fails, the task is released and the operator
    ''' returns to location scanning with the error.
    ''' </summary>
    Private Sub _ResurteProducto()
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim resurtido As New Resurtido_Class
        Dim VariablesRF As New VariablesRF_Class

        resurtido.ComplementaResurtido(_DatosResurtido.IDTarea)

        '-- Obtiene los datos de las ubicaciones
        '-- Verifica si se puede resurtir el producto y actualiza el estado de la Tarea a en Transito
        If Not resurtido.Err Then
            '-- Procesa Tarea
            resurtido.ProcesaTarea(_DatosResurtido.IDTarea, Me.User.Identity.Name)
            If Not resurtido.Err Then
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
                ' TipoUbicacion Origen makes _ValidaUbicacionConfirmada compare the next scan with
                ' the stored origin.
                VariablesRF.Escribe(Me.User.Identity.Name, "TipoUbicacion", "Origen")
                _DatosResurtido.TipoUbicacion = "Origen"
                _ActivafrmSolicitaUbicacion()
            Else
                _LiberaTarea()
                lblErrorMsg.Text = resurtido.ErrorStr
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                _LimpiaControles("frmSeleccionUbicacion")
                ActiveForm = frmError
            End If
        Else
            _LiberaTarea()
            lblErrorMsg.Text = resurtido.ErrorStr
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
            _LimpiaControles("frmSeleccionUbicacion")
            ActiveForm = frmError
        End If
        resurtido = Nothing
        VariablesRF = Nothing
    End Sub
    '/ Se muestra vista de productos para siguiente reabasto
    Public Sub cmdVistaUbicaciones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Opens the station-wide list of products to replenish.
        _ActivafrmVistaProductosXestacion()
    End Sub
    '/ REGRESAR A LA PANTALLA ANTERIOR
    Public Sub cmdSalirVistaProductosXestacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Returns to location scanning from the station-wide list.
        ActiveForm = frmSeleccionUbicacion
    End Sub
    '/ CARGAMOS PASILLOSURTIDO DE LA ESTACION PARA IRMOS REABASTECIENDO DE 1 EN 1
    Private Sub _ActivafrmVistaProductosXestacion()
        ' The list form is shown before it is loaded, so when the load finds nothing, its switch
        ' to frmError takes effect.
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class

        ActiveForm = frmVistaProductosXestacion
        _cargaVistaProductosX()

    End Sub
    ''' <summary>
    ''' Loads the stored station's PasilloSurtido rows with the ProductoSustituo query into
    ''' olProductosVistaXEstacion. Without a station the list stays unbound, and zero rows show an
    ''' error.
    ''' </summary>
    Private Sub _cargaVistaProductosX()
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim olProductos As ObjectList = CType(pnelVistaProductosXestacion.Content.FindControl("olProductosVistaXEstacion"), ObjectList)
        Dim Datos As DataSet
        Dim PasilloSurtido As New PasilloSurtido_Class
        Dim VariablesRF As New VariablesRF_Class

        _DatosResurtido.nRegistros = 0

        If _DatosResurtido.IDBodega = Nothing Then
            _DatosResurtido.IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        End If
        With PasilloSurtido
            .IDBodega = _DatosResurtido.IDBodega
            .IDEstacion = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEstacion")
            .IDUsuario = Me.User.Identity.Name
            'Select All PasilloSurtido Data for PickList
            If .IDEstacion <> Nothing Then
                Datos = .Selecciona(PasilloSurtido_Class.TipoConsulta.ProductoSustituo)
                If Not .Err Then
                    _DatosResurtido.nRegistros = Datos.Tables(0).Rows.Count
                    If _DatosResurtido.nRegistros > 0 Then
                        olProductos.DataSource = Datos
                        olProductos.DataBind()
                    Else
                        lblErrorMsg.Text = "No hay productos para reabastecer en la estación."
                        ActiveForm = frmError
                    End If
                End If
            End If

        End With

        PasilloSurtido = Nothing
        VariablesRF = Nothing

        If Not Datos Is Nothing Then
            Datos.Dispose()
            Datos = Nothing
        End If
    End Sub
    '/ ESTE ES PARA VISTAXESTACION
    Public Sub addCommand2(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        ' Attaches the second selection command to the station-wide list whenever it shows an
        ' item's commands.
        With CType(pnelVistaProductosXestacion.Content.FindControl("olProductosVistaXEstacion"), ObjectList)
            '-- Comando de seleccion
            .Commands.Add(cmdSelProducto2)
        End With
    End Sub
    ''' <summary>
    ''' Starts, or continues, serving the chosen location list with its next entry.
    ''' </summary>
    Public Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        lblErrorMsg.Text = "Pantalla Siguiente"
        _ActivaForma("frmSolicitaUbicacion")
    End Sub
    ''' <summary>
    ''' Serves the next entry of ArregloProductoSustituto. It advances IDRegistroUbicacionEnCurso
    ''' and, from that entry on, looks for a source location of the entry's product, first directly
    ''' and then through ProductoConversion, stopping at the first entry that has one. The chosen
    ''' source, destination, products and conversion flag are stored for the pallet screen, and the
    ''' source is shown on frmSolicitaUbicacion. Once the index passes the last entry, the flow
    ''' moves to delivering pallets through frmConfirmaUbicacion.
    ''' </summary>
    Private Sub _ActivafrmSolicitaUbicacion()
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim cmdAceptaUbicacionOrigen As Command = CType(PanelSolicitaUbicacion.Content.FindControl("cmdAceptaUbicacionOrigen"), Command)
        Dim cmdCancelaUbicacionOrigen As Command = CType(PanelSolicitaUbicacion.Content.FindControl("cmdCancelaUbicacionOrigen"), Command)
        Dim cmdAceptaUbicacionDestino As Command = CType(PanelSolicitaUbicacion.Content.FindControl("cmdAceptaUbicacionDestino"), Command)
        Dim lblSector As Label = CType(PanelSolicitaUbicacion.Content.FindControl("lblSector"), Label)
        Dim lblPasillo As Label = CType(PanelSolicitaUbicacion.Content.FindControl("lblPasillo"), Label)
        Dim lblLado As Label = CType(PanelSolicitaUbicacion.Content.FindControl("lblLado"), Label)
        Dim lblXY As Label = CType(PanelSolicitaUbicacion.Content.FindControl("lblXY"), Label)
        Dim lblNombreUbicacion As Label = CType(PanelSolicitaUbicacion.Content.FindControl("lblNombreUbicacion"), Label)
        Dim txtLocalidadConfirma As TextBox = CType(PanelSolicitaUbicacion.Content.FindControl("txtLocalidadConfirma"), TextBox)

        Dim dsUbicaciones As DataSet
        Dim Producto As New Producto_Class
        Dim db As New DBNew_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim ds As DataSet
        Dim arregloProductoSustituto As String
        Dim contPallet As Integer = 0
        Dim IDRegistroUbicacionEnCurso, IDConfiguracionCompania As String
        Dim IDCompania As Integer
        Dim dsConversion As DataSet
        Dim i As Integer
        Dim contUbicacion As Integer
        Dim condicion As Boolean = False

        IDCompania = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        ' The TipoRotacion of the user's company is passed to the location queries below.
        IDConfiguracionCompania = db.ObtienePrimerDato("select TipoRotacion from ConfiguracionCompania where IDCompania = '" & IDCompania & "'")
        arregloProductoSustituto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "ArregloProductoSustituto")

        If arregloProductoSustituto <> Nothing Then

            ' ProductoSustitutoContador is the index of the last list entry, so with three entries
            ' it is 2.
            contPallet = VariablesRF.ObtieneValor(Me.User.Identity.Name, "ProductoSustitutoContador")

            If contPallet >= 0 Then

                ' The table has one row per entry in list order, so the entry index doubles as the
                ' row number.
                ds = creaDasetArregloProductos(arregloProductoSustituto)

                If ds.Tables(0).Rows.Count > 0 Then
                    'El primero que no esté confirmado
                    IDRegistroUbicacionEnCurso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRegistroUbicacionEnCurso")

                    If IDRegistroUbicacionEnCurso = Nothing Then
                        VariablesRF.Escribe(Me.User.Identity.Name, "IDRegistroUbicacionEnCurso", "0")
                        IDRegistroUbicacionEnCurso = "0"

                    Else
                        'Actualizamos con el siguiente pallet
                        IDRegistroUbicacionEnCurso = IDRegistroUbicacionEnCurso + 1

                    End If

                    ' Example: with three entries (counter 2) and a stored index of 2, this
                    ' becomes 3, which exceeds 2 and ends the entry phase.
                    contUbicacion = IDRegistroUbicacionEnCurso

                    ' The first call writes index 0; every later call serves the entry after the
                    ' stored one, so each accepted pallet moves the run forward by one.
                    If contUbicacion > contPallet Then
                        'Ya confirmaron los pallets
                        condicion = True
                        ActiveForm = frmConfirmaUbicacion
                        VariablesRF.Modifica(Me.User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
                        _ActivafrmConfirmaUbicacion()
                    Else
                        ' The loop runs to the last entry, and contUbicacion moves with it only
                        ' when an entry yields no source.
                        For i = IDRegistroUbicacionEnCurso To contPallet

                            Producto.IDProducto = ds.Tables(0).Rows(contUbicacion)("IDProducto")

                            ' A positive count sends the entry down the direct path; otherwise the
                            ' products that convert into it are tried.
                            If Producto.ObtieneConteoProductoSustituto > 0 Then

                                dsUbicaciones = Producto.ObtieneUbicacionesProductoSustituto(IDConfiguracionCompania)

                                If dsUbicaciones.Tables(0).Rows.Count > 0 Then

                                    ' IDProductoOriginal keeps the product the destination needs,
                                    ' while IDProducto receives the product held by Producto after
                                    ' the lookup, which is the one to be taken.
                                    VariablesRF.Escribe(Me.User.Identity.Name, "IDProductoOriginal", ds.Tables(0).Rows(contUbicacion)("IDProducto")) ' producto a reposicionar
                                    VariablesRF.Escribe(Me.User.Identity.Name, "IDConjunto", dsUbicaciones.Tables(0).Rows(0)("IDConjunto").ToString)
                                    VariablesRF.Escribe(Me.User.Identity.Name, "IDProducto", Producto.IDProducto) ' producto a tomar
                                    VariablesRF.Escribe(Me.User.Identity.Name, "ConvertirProducto", "NO")
                                    ' The destination is the entry's scanned location, and the
                                    ' origin is the first row returned for the source.
                                    VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacionDestino", ds.Tables(0).Rows(contUbicacion)("IDUbicacion"))
                                    VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacionOrigen", dsUbicaciones.Tables(0).Rows(0)("IDUbicacion").ToString)

                                    lblSector.Text = dsUbicaciones.Tables(0).Rows(0)("IDSector").ToString
                                    lblPasillo.Text = dsUbicaciones.Tables(0).Rows(0)("IDPasillo").ToString
                                    lblLado.Text = dsUbicaciones.Tables(0).Rows(0)("IDLado").ToString
                                    lblXY.Text = dsUbicaciones.Tables(0).Rows(0)("PosX").ToString & " - " & dsUbicaciones.Tables(0).Rows(0)("PosY").ToString
                                    lblNombreUbicacion.Text = dsUbicaciones.Tables(0).Rows(0)("NombreUbicacion").ToString

                                    condicion = True
                                    ActiveForm = frmSolicitaUbicacion

                                    ' Storing the index here lets ordenResurtido stamp it on the
                                    ' pallet created from this entry.
                                    VariablesRF.Modifica(Me.User.Identity.Name, "IDRegistroUbicacionEnCurso", contUbicacion)
                                    VariablesRF.Modifica(Me.User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")


                                    Exit For
                                End If
                            Else ' si el producto sustituto no se encuentra en ubicaciones, buscar en conversion

                                ' Candidate source products are those that convert into the
                                ' entry's product, tried in Prioridad order.
                                dsConversion = db.ObtienConsulta("select IDProductoOrigen from ProductoConversion where IDProductoDestino = '" & _TextoSQL(Producto.IDProducto) & "' order by Prioridad")

                                If dsConversion.Tables(0).Rows.Count > 0 Then ' si existe conversion
                                    For Each r As DataRow In dsConversion.Tables(0).Rows
                                        Producto.IDProducto = r.Item("IDProductoOrigen").ToString

                                        ' The first candidate with stock and a returned location
                                        ' is used, with ConvertirProducto set to SI so later
                                        ' screens compute quantities through the conversion.
                                        If Producto.ObtieneConteoProductoSustitutoPicking() > 0 Then

                                            dsUbicaciones = Producto.ObtieneUbicacionesProductoSustituto2(IDConfiguracionCompania)

                                            If dsUbicaciones.Tables(0).Rows.Count > 0 Then

                                                VariablesRF.Escribe(Me.User.Identity.Name, "IDProductoOriginal", ds.Tables(0).Rows(contUbicacion)("IDProducto")) ' producto a reposicionar
                                                VariablesRF.Escribe(Me.User.Identity.Name, "IDConjunto", dsUbicaciones.Tables(0).Rows(0)("IDConjunto").ToString)
                                                VariablesRF.Escribe(Me.User.Identity.Name, "IDProducto", Producto.IDProducto) ' producto a tomar
                                                VariablesRF.Escribe(Me.User.Identity.Name, "ConvertirProducto", "SI")
                                                VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacionDestino", ds.Tables(0).Rows(contUbicacion)("IDUbicacion"))
                                                VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacionOrigen", dsUbicaciones.Tables(0).Rows(0)("IDUbicacion").ToString)

                                                lblSector.Text = dsUbicaciones.Tables(0).Rows(0)("IDSector").ToString
                                                lblPasillo.Text = dsUbicaciones.Tables(0).Rows(0)("IDPasillo").ToString
                                                lblLado.Text = dsUbicaciones.Tables(0).Rows(0)("IDLado").ToString
                                                lblXY.Text = dsUbicaciones.Tables(0).Rows(0)("PosX").ToString & " - " & dsUbicaciones.Tables(0).Rows(0)("PosY").ToString
                                                lblNombreUbicacion.Text = dsUbicaciones.Tables(0).Rows(0)("NombreUbicacion").ToString
                                                condicion = True
                                                ActiveForm = frmSolicitaUbicacion

                                                VariablesRF.Modifica(Me.User.Identity.Name, "IDRegistroUbicacionEnCurso", contUbicacion)
                                                VariablesRF.Modifica(Me.User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
                                                ' This Exit For leaves only the candidate loop; the
                                                ' condicion check below then leaves the entry loop.
                                                Exit For

                                            End If
                                        End If
                                    Next
                                Else ' no existe conversion
                                    ' The entry loop goes on with the next entry, which can still
                                    ' replace frmError with a source location.
                                    lblErrorMsg.Text = "El producto " & Producto.IDProducto & " no se encuentra disponible para reabastecer."
                                    ActiveForm = frmError

                                End If
                            End If

                            ' The index is saved after each entry, so an entry without a source is
                            ' not tried again on the next call.
                            VariablesRF.Modifica(Me.User.Identity.Name, "IDRegistroUbicacionEnCurso", contUbicacion)

                            ' Entries with no source are passed over: both counters advance and
                            ' the next entry is tried.
                            If condicion Then
                                Exit For
                            Else
                                contUbicacion = contUbicacion + 1
                                IDRegistroUbicacionEnCurso = IDRegistroUbicacionEnCurso + 1
                            End If
                        Next
                        condicion = True ' provisional
                    End If
                Else
                    lblErrorMsg.Text = "No se encontraron ubicaciones seleccionadas."
                    ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = "No se puede obtener el orden de ubicaciones seleccionadas."
                ActiveForm = frmError
            End If
        Else
            lblErrorMsg.Text = "No hay ubicaciones seleccionadas."
            ActiveForm = frmError
        End If

        If Not condicion Then
            lblErrorMsg.Text = "No hay producto disponible para reabastecer."
            ActiveForm = frmError

        Else
            ' When every remaining entry lacked a source, contUbicacion ends one past the last
            ' entry, and the flow goes on to deliver the pallets already picked up.
            If contUbicacion > contPallet Then
                'Ya confirmaron los pallets
                condicion = True
                ActiveForm = frmConfirmaUbicacion
                VariablesRF.Modifica(Me.User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
                _ActivafrmConfirmaUbicacion()
            End If


        End If

    End Sub

    ''' <summary>
    ''' Accepts the scanned origin location. When it equals the stored IDUbicacionOrigen,
    ''' FormaActual moves to frmSolicitaResurtido and the pallet screen is prepared and shown.
    ''' </summary>
    Public Sub cmdAceptaUbicacionOrigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim VariablesRF As New VariablesRF_Class

        'Comprobacion de Formas
        If _ValidaForma("frmSolicitaUbicacion") Then
            '-- Valida que la ubicacion confirmada sea la indicada
            If _ValidaUbicacionConfirmada2() Then
                ' The screen is recorded before the pallet screen is prepared, so a postback from
                ' it passes _ValidaForma.
                VariablesRF.Modifica(Me.User.Identity.Name, "FormaActual", "frmSolicitaResurtido")
                _ActivafrmSolicitaResurtido()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

    End Sub

    ''' <summary>
    ''' Checks the scanned destination against IDUbicacionFinalF. On a match, it shows the pallet
    ''' from IDConjuntoF on frmConfirmaPallet with its product, name, output unit and quantity. The
    ''' scan box is cleared in every case, so a wrong value must be typed again.
    ''' </summary>
    Public Sub cmdAceptaUbicacionFinal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtLocalidadConfirma2 As TextBox = CType(PanelConfirmaUbicacion.Content.FindControl("txtLocalidadConfirma2"), TextBox)
        Dim lblIDProductoF As Label = CType(PanelConfirmaPallet.Content.FindControl("lblIDProductoF"), Label)
        Dim lblNombreProductoF As Label = CType(PanelConfirmaPallet.Content.FindControl("lblNombreProductoF"), Label)
        Dim lblUnidadMedidaF As Label = CType(PanelConfirmaPallet.Content.FindControl("lblUnidadMedidaF"), Label)
        Dim lblIDConjuntoF As Label = CType(PanelConfirmaPallet.Content.FindControl("lblIDConjuntoF"), Label)

        Dim lblCantidadF As Label = CType(PanelConfirmaPallet.Content.FindControl("lblCantidadF"), Label)

        Dim val2 As Integer
        Dim conjunto As String
        Dim db As New DBNew_Class
        Dim ds As New DataSet
        Dim str As String = ""

        Try
            ' The stored location is read straight from the variablesrf table and converted to
            ' Integer.
            val2 = db.ObtienePrimerDato("select valor from variablesrf where idusuario = '" & _TextoSQL(Me.User.Identity.Name) & "' and nombrevariable = 'IDUbicacionFinalF'")

            If txtLocalidadConfirma2.Text = Nothing Then
                lblErrorMsg.Text = "Indique la Ubicación."
                ActiveForm = frmError
            ElseIf Not IsNumeric(txtLocalidadConfirma2.Text) Then
                lblErrorMsg.Text = "Ubicación inválida."
                ActiveForm = frmError
            ElseIf val2 <> CInt(txtLocalidadConfirma2.Text) Then
                lblErrorMsg.Text = "Ubicación incorrecta."
                ActiveForm = frmError
            Else
                ' An empty IDConjuntoF leaves the current form unchanged.
                conjunto = db.ObtienePrimerDato("select valor from variablesrf where idusuario = '" & _TextoSQL(Me.User.Identity.Name) & "' and nombrevariable = 'IDConjuntoF'")

                If conjunto <> Nothing Then

                    str = str & "select C.IDConjunto,C.IDProducto,P.Nombre,UM.IDUnidadMedidaSalida,C.Cantidad from conjunto C"
                    str = str & vbTab & " inner join Producto P on C.IDProducto = P.IDProducto"
                    str = str & vbTab & " inner join UnidadProducto UM on UM.IDUnidadProducto = P.IDUnidadProducto"
                    str = str & " where C.IDConjunto = '" & _TextoSQL(conjunto) & "'"
                    ds = db.ObtienConsulta(str)

                    If ds.Tables(0).Rows.Count > 0 Then
                        lblIDProductoF.Text = ds.Tables(0).Rows(0)("IDProducto").ToString
                        lblNombreProductoF.Text = ds.Tables(0).Rows(0)("Nombre").ToString
                        lblUnidadMedidaF.Text = ds.Tables(0).Rows(0)("IDUnidadMedidaSalida").ToString
                        lblIDConjuntoF.Text = ds.Tables(0).Rows(0)("IDConjunto").ToString
                        lblCantidadF.Text = ds.Tables(0).Rows(0)("Cantidad").ToString

                        ActiveForm = frmConfirmaPallet
                    Else
                        lblErrorMsg.Text = "Error al cargar datos de confirmación."
                        ActiveForm = frmError
                    End If
                End If
            End If

        Catch ex As Exception
            lblErrorMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            db = Nothing
            ds = Nothing
            txtLocalidadConfirma2.Text = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Confirms delivery of the pallet on frmConfirmaPallet. CantidadTransitoF points to the entry
    ''' in ArregloProductoSustituto that the pallet serves, which gives the product the destination
    ''' needs and the destination itself. If the pallet holds that product, the transfer is
    ''' confirmed in one database transaction. Otherwise the pallet's stock is converted and entered
    ''' at the destination as the needed product, the old pallet is adjusted to zero, and both
    ''' documents are exported. On success, confirmaUbicacion chooses the next pallet.
    ''' </summary>
    Public Sub cmdAConfirmaPalletF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Resurtido As New Resurtido_Class

        Dim VariablesRF As New VariablesRF_Class
        Dim lblIDConjuntoF As Label = CType(PanelConfirmaPallet.Content.FindControl("lblIDConjuntoF"), Label)
        Dim lblIDProductoF As Label = CType(PanelConfirmaPallet.Content.FindControl("lblIDProductoF"), Label)

        Dim objtran As Object
        Dim IDProductoOriginal As String
        Dim cantidadTransito As Integer
        Dim arregloProductos As String
        Dim dsArregloProductos, dsProductoConversion As DataSet
        Dim AJ As New Ajuste_Class
        Dim CT2 As New ConjuntoTarea_Class
        Dim ubicacionEnCurso As Integer
        Dim conjuntoclass As New Conjunto_Class
        Dim ii As New IngresoUbicacion_Class
        Dim IdRol As Integer
        Dim Interfaz As New Interfaz_Class
        Dim db As New DBNew_Class
        Dim factorConversion As String
        Dim equivalente, Cantidad As Double
        Dim ProductoConversion As Integer = 0
        Dim regresaconjunto As Boolean = True

        Try
            cantidadTransito = VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadTransitoF")
            arregloProductos = VariablesRF.ObtieneValor(Me.User.Identity.Name, "ArregloProductoSustituto")
            IdRol = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol")

            dsArregloProductos = creaDasetArregloProductos(arregloProductos)

            If dsArregloProductos.Tables(0).Rows.Count > 0 Then
                ' The row number equals the entry index because creaDasetArregloProductos adds
                ' rows in list order.
                IDProductoOriginal = dsArregloProductos.Tables(0).Rows(cantidadTransito)("IDProducto").ToString
                ubicacionEnCurso = dsArregloProductos.Tables(0).Rows(cantidadTransito)("IDUbicacion").ToString

            End If

            ' validamos si es el producto recomendado si es correcto confirmamos si es diferente, hacemos conversion
            If IDProductoOriginal <> lblIDProductoF.Text Then
                ' The conversion must run from the pallet's product to the needed one; without
                ' such a row the delivery stops with a configuration message.
                dsProductoConversion = db.ObtienConsulta("select * from productoconversion where idproductodestino = '" & _TextoSQL(IDProductoOriginal) & "' and idproductoorigen = '" & _TextoSQL(lblIDProductoF.Text) & "'")

                If dsProductoConversion.Tables(0).Rows.Count > 0 Then
                    'Factor de conversion
                    factorConversion = dsProductoConversion.Tables(0).Rows(0)("FactorConversion").ToString
                    equivalente = dsProductoConversion.Tables(0).Rows(0)("Cantidad")

                    ' borrar dasetConjuntoTarea
                    CT2.IDConjunto = lblIDConjuntoF.Text
                    ' The pallet's task row is removed first, so confirmaUbicacion no longer
                    ' offers this pallet.
                    CT2.Elimina()
                    If Not CT2.Err Then

                        conjuntoclass.IDConjunto = lblIDConjuntoF.Text
                        conjuntoclass.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

                        If Not conjuntoclass.Err Then
                            ' "*" multiplies the pallet quantity by the conversion amount, and any
                            ' other factor divides. A pallet of 5 with "*" and 12 gives 60 of the
                            ' needed product, the inverse of the required-quantity calculation in
                            ' _MuestraDatosResurtido.
                            If factorConversion = "*" Then
                                Cantidad = conjuntoclass.Cantidad * equivalente
                            Else
                                Cantidad = conjuntoclass.Cantidad / equivalente
                            End If
                            ' pasamos la cantidad convertida
                            conjuntoclass.Cantidad = Cantidad

                            ' The ProductoConversionTipoIngreso of the pallet's warehouse and
                            ' company sets the receiving type of the new entry.
                            ProductoConversion = db.ObtienePrimerDato("select ProductoConversionTipoIngreso from ConfiguracionBodegaCompania where idbodega = " & conjuntoclass.IDBodega & " and idcompania = " & conjuntoclass.IDCompania)

                            ' generar ubicacion de ingreso
                            ii.IngresoProductoUbicacion(conjuntoclass.IDBodega, conjuntoclass.IDCompania, Me.User.Identity.Name, IdRol, ProductoConversion, conjuntoclass.IDOrigen, ubicacionEnCurso, IDProductoOriginal, conjuntoclass.IDTipoContenedor, conjuntoclass.IDEstadoCalidad, -2, conjuntoclass.LoteFabricante, conjuntoclass.LoteProveedor, Nothing, 0, Nothing, conjuntoclass.FechaCaducidad, conjuntoclass.Cantidad, conjuntoclass.Observacion, 1, Nothing, Nothing, 0, 0, 1, -4)
                            ' The receiving document is exported only when the entry was created
                            ' without error, and the old pallet is zeroed only after that.
                            If Not ii.Err Then
                                Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion, ii.IDDocumentoIngreso, Nothing)

                                If Not ii.Err Then
                                    ' export documento de ingreso

                                    ' borrara el conjunto anterior
                                    AJ.AjustaConjunto(lblIDConjuntoF.Text, Me.User.Identity.Name, -4, 1, Ajuste_Class.TipoDeAjuste.AjusteACero, 0, IdRol, Nothing, Nothing, Nothing)
                                    'export movimiento Interno
                                    Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, AJ.IDDocumentoMovimientoInterno, Nothing)
                                End If
                            Else
                                ' When the entry fails, the old pallet is kept as it is and is not
                                ' zeroed.
                                regresaconjunto = False
                                lblErrorMsg.Text = ii.ErrorStr
                                ActiveForm = frmError
                                ' Error al guardar
                            End If
                        End If
                    End If
                Else

                    regresaconjunto = False
                    lblErrorMsg.Text = "Falta configuración ProductoConversion para el IDProducto " & IDProductoOriginal
                    ActiveForm = frmError
                End If

            Else
                ' se confirma el producto recomendado
                objtran = TipoTransaccionDB("strConnSQL")
                ' The transaction object from TipoTransaccionDB is handed to the confirmation,
                ' then committed or rolled back according to its error flag.
                Resurtido.ConfirmaTraspasoConjuntoReabasto(Me.User.Identity.Name, Me.Session("IDRol"), lblIDConjuntoF.Text, objtran)

                If Not Resurtido.Err Then
                    objtran.Commit()
                Else
                    objtran.Rollback()
                End If
            End If
            '-- Confirmación de Tarea ---------------------
            If regresaconjunto Then
                ' Returning to frmConfirmaUbicacion lets confirmaUbicacion pick the next pending
                ' pallet or finish the run.
                ActiveForm = frmConfirmaUbicacion
                VariablesRF.Modifica(Me.User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
                _ActivafrmConfirmaUbicacion()
            Else
                ActiveForm = frmError
            End If

        Catch ex As Exception
            lblErrorMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            dsArregloProductos = Nothing
            VariablesRF = Nothing
            Resurtido = Nothing
            Interfaz = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Abandons the run from the delivery screen, deleting all of this user's variables before the
    ''' redirect.
    ''' </summary>
    Public Sub cmdCancelaUbicacionFinal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class

        VariablesRF.IDUsuario = Me.User.Identity.Name
        VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx")

    End Sub

    ''' <summary>
    ''' Prepares frmSolicitaResurtido for the current entry. It shows the pallet stored in
    ''' IDConjunto with its product, quantity and packing, and saves that quantity as
    ''' CantidadPallet. It then computes what the destination still needs: its minimum plus reorder
    ''' amount, less its free stock. That amount is converted to the pallet's product when
    ''' ConvertirProducto is SI, and capped at the pallet quantity.
    ''' </summary>
    Private Sub _MuestraDatosResurtido()
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim lblProducto As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblProducto"), Label)
        Dim lblProductoID As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblProductoID"), Label)
        Dim lblProductoDesc As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblProductoDesc"), Label)
        Dim lblLote As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblLote"), Label)
        Dim lblLoteDesc As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblLoteDesc"), Label)
        Dim lblCalidad As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblCalidad"), Label)
        Dim lblCalidadDesc As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblCalidadDesc"), Label)
        Dim lblCajaXConjunto As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblCajaXConjunto"), Label)
        Dim lblCajaXConjuntoDesc As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblCajaXConjuntoDesc"), Label)
        Dim lblUnidadXCaja As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblUnidadXCaja"), Label)
        Dim lblUnidadXCajaDesc As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblUnidadXCajaDesc"), Label)
        Dim lblContenedor As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblContenedor"), Label)
        Dim lblContenedorDesc As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblContenedorDesc"), Label)
        Dim lblCantidadRequerida As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblCantidadRequerida"), Label)
        Dim lblCantidadSurtida As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblCantidadSurtida"), Label)
        Dim lblCantidadSurtidaDesc As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblCantidadSurtidaDesc"), Label)
        Dim lblCantidad As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblCantidad"), Label)
        Dim lblCantidadDesc As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblCantidadDesc"), Label)
        Dim lblCantidadCajas As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblCantidadCajas"), Label)
        Dim lblCantidadCajasDesc As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblCantidadCajasDesc"), Label)
        Dim lblUnidades As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblUnidades"), Label)
        Dim lblUnidadesDesc As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblUnidadesDesc"), Label)
        Dim lblConjunto As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblConjunto"), Label)
        Dim lblConjuntoDesc As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblConjuntoDesc"), Label)
        Dim lblCantidadConf As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblCantidadConf"), Label)
        Dim txtCantidadConf As TextBox = CType(PanelSolicitaResurtido.Content.FindControl("txtCantidadConf"), TextBox)
        Dim lblPalletConf As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblPalletConf"), Label)
        Dim txtPalletConf As TextBox = CType(PanelSolicitaResurtido.Content.FindControl("txtPalletConf"), TextBox)
        Dim cmdAceptaSurtido As Command = CType(PanelSolicitaResurtido.Content.FindControl("cmdAceptaSurtido"), Command)
        Dim cmdCancelaSurtido As Command = CType(PanelSolicitaResurtido.Content.FindControl("cmdCancelaSurtido"), Command)

        Dim lblProductoOrigienalDesc As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblProductoOrigienalDesc"), Label)
        Dim lblCantRequeridaDesc As Label = CType(PanelSolicitaResurtido.Content.FindControl("lblCantRequeridaDesc"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim db As New DBNew_Class
        Dim ds As DataSet
        Dim conjunto As New Conjunto_Class
        Dim Inventario As Double
        Dim str As String = Nothing
        Dim IDUbicacionDestino As Integer
        Dim CantidadRequerida As Double
        Dim ds3 As DataSet

        Try
            Dim equivalente As Double
            Dim IDCompania, IDBodega As Integer
            Dim IDConjunto, convertirProducto As String
            Dim factorConversion As String

            IDConjunto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto")
            conjunto.IDConjunto = IDConjunto

            convertirProducto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "ConvertirProducto")
            IDCompania = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania")
            IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
            IDUbicacionDestino = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionDestino")

            ds = conjunto.ObtieneConjuntoProductoSustituto()

            If ds.Tables(0).Rows.Count > 0 Then
                lblProductoOrigienalDesc.Text = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProductoOriginal")
                lblProductoID.Text = ds.Tables(0).Rows(0)("IDProducto").ToString ' producto a tomar
                lblCantidadDesc.Text = ds.Tables(0).Rows(0)("Cantidad").ToString
                lblCajaXConjuntoDesc.Text = ds.Tables(0).Rows(0)("CajaXConjunto").ToString
                lblUnidadXCajaDesc.Text = ds.Tables(0).Rows(0)("UnidadXCaja").ToString
                lblConjuntoDesc.Text = ds.Tables(0).Rows(0)("IDConjunto").ToString
                ' cmdAceptaResurtido_Click later rejects any quantity above this value.
                VariablesRF.Escribe(Me.User.Identity.Name, "CantidadPallet", lblCantidadDesc.Text)
            End If

            ' The required amount is the destination's Minimo plus Reordenar for the original
            ' product.
            str = "select (minimo + Reordenar)CantidadRequerida from pasillosurtido where idubicacion = " & IDUbicacionDestino & " and IDProducto = '" & _TextoSQL(lblProductoOrigienalDesc.Text) & "'"
            CantidadRequerida = db.ObtienePrimerDato(str)


            ' Stock on pallets with task rows of any type other than 5, such as the type 6 rows
            ' this page creates, is left out of the count.
            str = "select isnull(sum(cantidad),0) Cantidad from conjunto where idubicacion = " & IDUbicacionDestino & " and idproducto = '" & _TextoSQL(lblProductoOrigienalDesc.Text) & "' and idconjunto not in"
            str = str & " (select IDConjunto From ConjuntoTarea where IDTipoTarea not in(5))"
            Inventario = db.ObtienePrimerDato(str)

            If convertirProducto = "SI" Then
                str = "select * from productoconversion where IDProductoOrigen = '" & _TextoSQL(lblProductoID.Text) & "' and IDProductoDestino = '" & _TextoSQL(lblProductoOrigienalDesc.Text) & "'"
                ds3 = db.ObtienConsulta(str)

                If ds3.Tables(0).Rows.Count > 0 Then
                    factorConversion = ds3.Tables(0).Rows(0)("FactorConversion").ToString
                    equivalente = ds3.Tables(0).Rows(0)("Cantidad").ToString

                    ' With "*", one unit of the taken product covers equivalente units of the
                    ' needed one, so the gap is divided: 100 needed, 40 present and equivalente 12
                    ' give 60/12 = 5. CInt rounds half to even, so a result of 4.5 shows 4.
                    If factorConversion = "*" Then
                        lblCantRequeridaDesc.Text = CInt((CantidadRequerida - Inventario) / equivalente).ToString
                    Else
                        lblCantRequeridaDesc.Text = CInt((CantidadRequerida - Inventario) * equivalente).ToString
                    End If

                    ' The cap keeps the request within what the pallet holds; with 3 on the
                    ' pallet, the example shows 3.
                    If CInt(lblCantRequeridaDesc.Text) > CInt(lblCantidadDesc.Text) Then
                        lblCantRequeridaDesc.Text = lblCantidadDesc.Text
                    End If
                Else
                    lblErrorMsg.Text = "Falta configuración ProductoConversion para el IDProducto " & lblProductoID.Text
                    ActiveForm = frmError
                End If

            Else
                ' Without conversion the gap is shown as it is: 50 needed and 20 present give 30,
                ' capped to 24 for a pallet of 24.
                lblCantRequeridaDesc.Text = CantidadRequerida - Inventario
                If CInt(lblCantRequeridaDesc.Text) > CInt(lblCantidadDesc.Text) Then
                    lblCantRequeridaDesc.Text = lblCantidadDesc.Text
                End If

            End If

        Catch ex As Exception
            lblErrorMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            ds = Nothing
            conjunto = Nothing
            db = Nothing
            VariablesRF = Nothing
            ds3 = Nothing
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Compares the scanned location with the stored IDUbicacionOrigen. On a match it selects
    ''' frmSolicitaResurtido and clears the scan box; otherwise it leaves a message and returns
    ''' False. No reservation is made here.
    ''' </summary>
    Private Function _ValidaUbicacionConfirmada2() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtLocalidadConfirma As TextBox = CType(PanelSolicitaUbicacion.Content.FindControl("txtLocalidadConfirma"), TextBox)

        Dim VariablesRF As New VariablesRF_Class
        Dim Ubicacion As New Ubicacion_Class
        Dim Regreso As Boolean = False
        Dim UbicacionConfirmar As String

        If Trim(txtLocalidadConfirma.Text) <> Nothing Then
            If IsNumeric(Trim(txtLocalidadConfirma.Text)) Then

                UbicacionConfirmar = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionOrigen")

                ' The stored origin is compared with the converted number, so a typed "00045"
                ' matches a stored "45".
                If CLng(Trim(txtLocalidadConfirma.Text)) = UbicacionConfirmar Then
                    Regreso = True
                End If

                If Regreso Then
                    Ubicacion.IDBodega = CLng(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
                    Ubicacion.IDUbicacion = Trim(txtLocalidadConfirma.Text)

                    ActiveForm = frmSolicitaResurtido
                    txtLocalidadConfirma.Text = Nothing

                Else
                    lblErrorMsg.Text = "La ubicación confirmada no es la indicada"
                End If
            Else
                lblErrorMsg.Text = "La ubicación tiene que ser un valor numérico"
            End If

        Else
            lblErrorMsg.Text = "No ha confirmado la clave de la ubicación"
        End If

        VariablesRF = Nothing
        Ubicacion = Nothing

        Return Regreso
    End Function
    ''' <summary>
    ''' Parses the list "index,location,product|..." into a one-table DataSet with the columns id,
    ''' IDUbicacion and IDProducto, one row per entry in list order. A list without "|" returns a
    ''' DataSet with no table and an error message, and a malformed entry stops parsing and also
    ''' returns no table.
    ''' </summary>
    Private Function creaDasetArregloProductos(ByVal arreglo As String) As DataSet
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim datos As New DataSet

        Try
            Dim tabla As New DataTable
            Dim fila As DataRow
            Dim i, K As Integer
            Dim arr, arregloProductosAux As Object
            Dim idRegistro As New DataColumn("id", Type.GetType("System.Int32"))
            Dim ubicacionID As New DataColumn("IDUbicacion", Type.GetType("System.String"))
            Dim productoID As New DataColumn("IDProducto", Type.GetType("System.String"))

            tabla.Columns.Add(idRegistro)
            tabla.Columns.Add(ubicacionID)
            tabla.Columns.Add(productoID)

            arr = arreglo.Split("|")
            i = UBound(arr)
            ' The trailing "|" leaves an empty last element, so the loop stops one short of
            ' UBound.
            If i > 0 Then
                i = i - 1
                For K = 0 To i
                    arregloProductosAux = arr(K).ToString

                    If arregloProductosAux <> Nothing Then

                        arregloProductosAux = arregloProductosAux.Split(",")

                        fila = tabla.NewRow()
                        ' The id column keeps the stored index, while callers address rows by
                        ' position.
                        fila.Item("id") = CInt(arregloProductosAux(0).ToString)
                        fila.Item("IDUbicacion") = arregloProductosAux(1).ToString
                        fila.Item("IDProducto") = arregloProductosAux(2).ToString
                        tabla.Rows.Add(fila)
                    End If
                Next

                datos.Tables.Add(tabla)
            Else
                lblErrorMsg.Text = "Imposible contar registros de ubicación."
                ActiveForm = frmError

            End If

        Catch ex As Exception
            lblErrorMsg.Text = "No hay ubicaciones seleccionadas."
            ActiveForm = frmError
        End Try

        Return datos
    End Function

    ''' <summary>
    ''' Runs on every request and always rebuilds the two list commands. On the first request only,
    ''' it checks permissions, redirects if the stored URL names another page, and records this page
    ''' and the company. It then either resumes the saved FormaActual or, for a new run, checks the
    ''' user's warehouse and shows the station screen. The active form is styled last, whichever
    ''' branch chose it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim VariablesRF As New VariablesRF_Class

        cmdSelProducto = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdSelProducto2 = New ObjectListCommand("Seleccionar", "Seleccionar")
        If Not Page.IsPostBack Then
            If ValidaPermisos(True) Then
                VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "URL")
                If VariablesRF.Err = False And VariablesRF.Valor <> Nothing Then
                    ' A run left open in another radio page takes precedence over this one.
                    If VariablesRF.Valor <> "/LORSANIX/Radio/Traspasos/ra_ResurtidoSustituto.aspx" Then
                        RedirectToMobilePage(VariablesRF.Valor)
                    End If
                End If

                VariablesRF.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Traspasos/ra_ResurtidoSustituto.aspx")
                ' The company comes from Session("Cia"); the screens that need it read it back as
                ' IDCompania.
                VariablesRF.Escribe(Me.User.Identity.Name, "IDCompania", Me.Session("Cia"))
                VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")

                ' A readable FormaActual means a run is in progress, so the page resumes at that
                ' screen instead of starting over.
                If Not VariablesRF.Err Then
                    _ActivaForma(VariablesRF.Valor)
                Else
                    'Selecciona Pantalla del Proceso?
                    If Not _usuarioBodega() Then
                        ' Without a usable warehouse the saved screen becomes Menu, so accepting
                        ' the error goes back through _goBack.
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        ActiveForm = frmError
                    Else
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmEstacion")
                        _ActivafrmEstacion()
                    End If
                End If
            Else
                ActiveForm = frmNoAcceso
            End If
        End If
        VariablesRF = Nothing
        AsignaEstiloRF(ActiveForm)

    End Sub

    ''' <summary>
    ''' When the view state has expired, the user is sent to the timeout page.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub
End Class
