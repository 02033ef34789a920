' Drives a handheld-style receiving flow across several mobile forms on one page. The operator
' enters an inbound document, picks a pending line from a list, then enters container, quantity,
' location and lot data, which are posted through IngresoUbicacion_Class. Progress is kept per
' user in VariablesRF_Class entries keyed by the login name (URL, FormaActual, document and line
' IDs, warehouse, role), not in the page instance, so each postback re-reads what it needs. Each
' button handler first calls _ValidaForma to check that the stored current form matches the form
' that raised the event. Every failure path shows frmError after setting FormaActual to the form
' that cmdErrorAceptar_Click should resume.
Imports System
Imports System.Web.UI
Imports System.Web.UI.MobileControls

Imports System.Data
Imports System.Drawing

Public Class ra_ingreso
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Variables y objetos"

    ''' <summary>
    ''' The page object is rebuilt on each request, so these fields hold values only within one
    ''' request. Methods that need the document or line ID fall back to the per-user stored values
    ''' when the field is still empty or zero.
    ''' </summary>
    Private _IDDocumentoIngreso As String
    Private _IDDetalleIngreso As Int32
    Private _nDetallesIngreso As Int32

    ''' <summary>
    ''' Set by the _Valida* functions called from cmdAceptaDatos_Click, only when their check
    ''' passes, and then passed to the posting call.
    ''' </summary>
    Private _IDContenedor As String
    Private _Cantidad As Double
    Private _IDUbicacion As Int64
    Private _LoteFabricante As String
    Private _LoteProveedor As String

    ''' <summary>
    ''' Created anew in every Page_Load and added to the detail list by addCommand; its name
    ''' "Seleccionar" is what olDetalleIngreso_command matches.
    ''' </summary>
    Public cmdSelDetalleIngreso As ObjectListCommand

#End Region

#Region "Funciones / Procedimientos"
    ''' <summary>
    ''' Checks the user and session role against Seguridad_Class with fixed arguments. On failure it
    ''' puts a denial message on the no-access panel, and either way it records the outcome as "SI"
    ''' or "NO" under PermisoModulo. InicioProceso True gives only the short message; False appends
    ''' advice naming the role and user.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim _Seguridad As Seguridad_Class
        Dim _lblMsgAcceso As Label
        Dim _VariablesRF As VariablesRF_Class

        Dim _Permiso As Boolean = False

        _Seguridad = New Seguridad_Class
        _lblMsgAcceso = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        _VariablesRF = New VariablesRF_Class

        With _Seguridad
            If .Valida(Me.User.Identity.Name, Me.Session("Rol"), 1, 8, 14, 5) = False Then
                _lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
                If Not InicioProceso Then
                    _lblMsgAcceso.Text += " Verifique los permisos con el administrador del sistema para el rol "
                    _lblMsgAcceso.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                    _lblMsgAcceso.Text += " porque se quedo el proceso del modulo sin terminar"
                End If
                _VariablesRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
            Else
                _VariablesRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
                _Permiso = True
            End If

        End With
        _VariablesRF = Nothing
        Return _Permiso

    End Function

    ''' <summary>
    ''' Blanks the text boxes of one form; any other name, including frmDetalleIngreso, leaves
    ''' everything untouched. Called before a form is shown so earlier entries do not reappear.
    ''' </summary>
    Private Sub _LimpiaControles(ByVal NombreForma As String)
        Dim _txtIDDocumentoIngreso As TextBox
        Dim _txtLoteProveedor As TextBox
        Dim _txtLoteFabricante As TextBox
        Dim _txtIDUbicacion As TextBox
        Dim _txtIDContenedor As TextBox
        Dim _txtCantidad As TextBox

        _txtIDDocumentoIngreso = PanelSolDocumentoIngreso.Content.FindControl("txtIDDocumentoIngreso")
        _txtLoteProveedor = PanelSolDatos.Content.FindControl("txtLoteProveedor")
        _txtLoteFabricante = PanelSolDatos.Content.FindControl("txtLoteFabricante")
        _txtIDUbicacion = PanelSolDatos.Content.FindControl("txtIDUbicacion")
        _txtIDContenedor = PanelSolDatos.Content.FindControl("txtIDContenedor")
        _txtCantidad = PanelSolDatos.Content.FindControl("txtCantidad")

        Select Case NombreForma
            Case "frmSolDocumentoIngreso"
                _txtIDDocumentoIngreso.Text = Nothing

            Case "frmSolDatos"
                _txtLoteProveedor.Text = Nothing
                _txtLoteFabricante.Text = Nothing
                _txtIDUbicacion.Text = Nothing
                _txtIDContenedor.Text = Nothing
                _txtCantidad.Text = Nothing

        End Select

    End Sub

    ''' <summary>
    ''' Accepts the typed location only if it is non-blank, numeric, found in the stored warehouse
    ''' (the IDBodega written by _usuarioBodega) and has IDUsoUbicacion 5. On success the loaded
    ''' location ID goes to _IDUbicacion; each failure leaves its own message in the error label for
    ''' frmError.
    ''' </summary>
    Private Function _ValidaUbicacion() As Boolean
        Dim _variablesRF As VariablesRF_Class
        Dim _txtIDUbicacion As TextBox
        Dim _lblMsgError As Label
        Dim _valido As Boolean
        Dim _Ubicacion As Ubicacion_Class

        _variablesRF = New VariablesRF_Class
        _txtIDUbicacion = PanelSolDatos.Content.FindControl("txtIDUbicacion")
        _lblMsgError = PanelError.Content.FindControl("lblErrorMsg")

        _Ubicacion = New Ubicacion_Class
        _valido = False

        ' Comparing a string with Nothing in VB treats Nothing as the empty string, so a blank or
        ' all-space entry takes the else branch.
        If Trim(_txtIDUbicacion.Text) <> Nothing Then
            If IsNumeric(Trim(_txtIDUbicacion.Text)) Then
                With _Ubicacion
                    .IDBodega = _variablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                    .IDUbicacion = Trim(_txtIDUbicacion.Text)
                    .SeleccionaProceso()
                    If Not .Err Then
                        If _Ubicacion.IDUsoUbicacion = 5 Then
                            _IDUbicacion = .IDUbicacion
                            _valido = True
                        Else
                            _lblMsgError.Text = "La ubicación indicada no es de uso almacen patio"
                        End If
                    Else
                        _lblMsgError.Text = .ErrorStr
                    End If

                End With
            Else
                _lblMsgError.Text = "La ubicación tiene que ser un valor numérico"
            End If
        Else
            _lblMsgError.Text = "No ha especificado la ubicación"
        End If
        Return _valido
    End Function

    ''' <summary>
    ''' Accepts the container ID only when it is not already registered. The lookup for a container
    ''' in the yard is expected to fail for a new ID, so .Err True is the success case here, and a
    ''' found record is the rejection.
    ''' </summary>
    Private Function _ValidaContenedor() As Boolean
        Dim _variablesRF As VariablesRF_Class
        Dim _txtIDContenedor As TextBox
        Dim _lblMsgError As Label
        Dim _valido As Boolean
        Dim _Contenedor As Conjunto_Class
        Dim _DetalleIngreso As DetalleIngreso_Class
        Dim _DocumentoIngreso As DocumentoIngreso_Class
        Dim _ConfiguracionIngreso As ConfiguracionIngreso_Class

        _variablesRF = New VariablesRF_Class
        _txtIDContenedor = PanelSolDatos.Content.FindControl("txtIDContenedor")
        _lblMsgError = PanelError.Content.FindControl("lblErrorMsg")

        _DetalleIngreso = New DetalleIngreso_Class
        _DocumentoIngreso = New DocumentoIngreso_Class
        _ConfiguracionIngreso = New ConfiguracionIngreso_Class
        _Contenedor = New Conjunto_Class
        _valido = False

        If Trim(_txtIDContenedor.Text) <> Nothing Then
            With _Contenedor
                .IDContenedor = Trim(_txtIDContenedor.Text)
                .SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaContenedorEnPatio)
                If .Err Then
                    _valido = True
                    _IDContenedor = Trim(_txtIDContenedor.Text)
                Else
                    _lblMsgError.Text = "Existe un contenedor actualmente registrado con la clave indicada"
                End If


            End With
        Else
            _lblMsgError.Text = "No ha especificado el contenedor"
        End If
        _Contenedor = Nothing

        Return _valido
    End Function

    ''' <summary>
    ''' Checks the typed quantity against what the line still admits and, if it fits, keeps the
    ''' rounded value in _Cantidad. It loads the caller's document (from the stored
    ''' IDDocumentoIngreso), its line (from the stored IDDetalleIngreso) and the receiving
    ''' configuration for the document's warehouse, company and receipt type, so after a True result
    ''' the caller can read those loaded values. Any lookup error puts that object's ErrorStr in the
    ''' label.
    ''' </summary>
    Private Function _ValidaCantidad(ByVal _DocumentoIngreso As DocumentoIngreso_Class, ByVal _DetalleIngreso As DetalleIngreso_Class, ByVal _ConfiguracionIngreso As ConfiguracionIngreso_Class) As Boolean
        Dim _variablesRF As VariablesRF_Class
        Dim _txtCantidad As TextBox
        Dim _lblMsgError As Label
        Dim _CantidadAdmitida As Double
        Dim _CantidadIngreso As Double
        Dim _valido As Boolean

        _variablesRF = New VariablesRF_Class
        _txtCantidad = PanelSolDatos.Content.FindControl("txtCantidad")
        _lblMsgError = PanelError.Content.FindControl("lblErrorMsg")

        _valido = False
        If Trim(_txtCantidad.Text) <> Nothing Then
            If IsNumeric(Trim(_txtCantidad.Text)) Then
                ' Rounded to nDECIMALES places before the comparison and before storage, so the
                ' checked and the posted quantity are the same rounded value.
                _CantidadIngreso = Math.Round(CType(Trim(_txtCantidad.Text), Double), nDECIMALES)
                With _DocumentoIngreso
                    .IDDocumentoIngreso = _variablesRF.ObtieneValor(Me.User.Identity.Name, "IDDocumentoIngreso")
                    .SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
                    If Not .Err Then
                        With _DetalleIngreso
                            .IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
                            .IDDetalleIngreso = _variablesRF.ObtieneValor(Me.User.Identity.Name, "IDDetalleIngreso")
                            .SeleccionaProceso()
                            If Not .Err Then
                                With _ConfiguracionIngreso
                                    .IDBodega = _DocumentoIngreso.IDBodega
                                    .IDCompania = _DocumentoIngreso.IDCompania
                                    .IDTipoIngreso = _DocumentoIngreso.IDTipoIngreso
                                    .SeleccionaProceso()
                                    If Not .Err Then
                                        ' The allowed total is the ordered quantity plus
                                        ' PorcentajeReciboAdicional percent of it, and the amount
                                        ' already received plus this entry must not exceed it.
                                        ' Example: ordered 100 with 10 percent gives 110; with 95
                                        ' received, entering 15 reaches 110 and passes, while 16
                                        ' fails.
                                        _CantidadAdmitida = _DetalleIngreso.CantidadPedida
                                        _CantidadAdmitida += _ConfiguracionIngreso.PorcentajeReciboAdicional / 100 * _DetalleIngreso.CantidadPedida
                                        If (_DetalleIngreso.CantidadRecibida + _CantidadIngreso) <= _CantidadAdmitida Then
                                            _Cantidad = _CantidadIngreso
                                            _valido = True
                                        Else
                                            _lblMsgError.Text = "No se puede ingresar mas cantidad de la solicitada"
                                        End If
                                    Else
                                        _lblMsgError.Text = _ConfiguracionIngreso.ErrorStr
                                    End If
                                End With
                            Else
                                _lblMsgError.Text = _DetalleIngreso.ErrorStr
                            End If
                        End With
                    Else
                        _lblMsgError.Text = _DocumentoIngreso.ErrorStr
                    End If
                End With
            Else
                _lblMsgError.Text = "La cantidad debe ser un valor numerico"
            End If
        Else
            _lblMsgError.Text = "No ha especificado la cantidad a ingresar"
        End If
        Return _valido

    End Function

    ''' <summary>
    ''' Loads the selected line and shows the data form only while its IDEstadoIngreso is below 3.
    ''' Otherwise, or on a lookup error, it shows frmError with FormaActual set to
    ''' frmDetalleIngreso, so acknowledging the message returns to the line list.
    ''' </summary>
    Private Sub _ActivafrmSolDatos()
        Dim _lblLoteProveedor As Label
        Dim _txtLoteProveedor As TextBox
        Dim _lblLoteFabricante As Label
        Dim _txtLoteFabricante As TextBox
        Dim _lblErrorMsg As Label
        Dim _VariablesRF As VariablesRF_Class
        Dim _DetalleIngreso As DetalleIngreso_Class

        _lblLoteProveedor = PanelSolDatos.Content.FindControl("lblLoteProveedor")
        _txtLoteProveedor = PanelSolDatos.Content.FindControl("txtLoteProveedor")
        _lblLoteFabricante = PanelSolDatos.Content.FindControl("lblLoteFabricante")
        _txtLoteFabricante = PanelSolDatos.Content.FindControl("txtLoteFabricante")
        _lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")

        _VariablesRF = New VariablesRF_Class
        _DetalleIngreso = New DetalleIngreso_Class

        ' An empty string also equals Nothing, and for the Int32 line ID below, Nothing means 0,
        ' so a zero ID is also read back from storage. Within the same request as
        ' olDetalleIngreso_command the fields are already set and no lookup happens.
        If _IDDocumentoIngreso = Nothing Then
            _IDDocumentoIngreso = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDDocumentoIngreso")
        End If

        If _IDDetalleIngreso = Nothing Then
            _IDDetalleIngreso = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDDetalleIngreso")
        End If

        With _DetalleIngreso
            .IDDocumentoIngreso = _IDDocumentoIngreso
            .IDDetalleIngreso = _IDDetalleIngreso
            .SeleccionaProceso()
            If Not .Err Then

                If _DetalleIngreso.IDEstadoIngreso < 3 Then

                    ' A line that already carries a manufacturer lot hides the supplier-lot
                    ' prompt, and one with a supplier lot hides the manufacturer-lot prompt.
                    If _DetalleIngreso.LoteFabricante <> Nothing Then
                        _lblLoteProveedor.Visible = False
                        _txtLoteProveedor.Visible = False
                    End If
                    If _DetalleIngreso.LoteProveedor <> Nothing Then
                        _lblLoteFabricante.Visible = False
                        _txtLoteFabricante.Visible = False
                    End If

                    ' FormaActual is written before switching so the next postback from this form
                    ' passes _ValidaForma("frmSolDatos").
                    _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolDatos")
                    Me.ActiveForm = frmSolDatos
                Else
                    _lblErrorMsg.Text = "El producto " + _DetalleIngreso.IDProducto + " para el documento "
                    _lblErrorMsg.Text += _DetalleIngreso.IDDocumentoIngreso + " ya fue recibido"
                    _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmDetalleIngreso")
                    Me.ActiveForm = frmError
                End If
            Else
                _lblErrorMsg.Text = _DetalleIngreso.ErrorStr
                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmDetalleIngreso")
                Me.ActiveForm = frmError
            End If
        End With

    End Sub

    ''' <summary>
    ''' Binds the document's still-pending lines (SeleccionaPendientesRF) to the object list and
    ''' leaves their count in _nDetallesIngreso, which _ActivafrmDetalleIngreso reads to pick the
    ''' next form. The count is reset to 0 first, so a lookup error and an empty result both count
    ''' as nothing pending. The first leaves the lookup's ErrorStr in the label, the second a fixed
    ''' message.
    ''' </summary>
    Private Sub _CargaDetalleIngreso()
        Dim _lblErrorMsg As Label
        Dim _olDetallePedido As ObjectList
        Dim _DetallePedido As DetalleIngreso_Class
        Dim _DataSet As DataSet
        Dim _VariablesRF As VariablesRF_Class

        _lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        _olDetallePedido = PanelDetalleIngreso.Content.FindControl("olDetalleIngreso")

        _DetallePedido = New DetalleIngreso_Class
        _VariablesRF = New VariablesRF_Class

        _nDetallesIngreso = 0

        If _IDDocumentoIngreso = Nothing Then
            _IDDocumentoIngreso = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDDocumentoIngreso")
        End If

        With _DetallePedido
            .IDDocumentoIngreso = _IDDocumentoIngreso
            _DataSet = .Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPendientesRF)
            If Not .Err Then
                _nDetallesIngreso = _DataSet.Tables(0).Rows.Count
                If _nDetallesIngreso > 0 Then
                    _olDetallePedido.DataSource = _DataSet
                    _olDetallePedido.DataBind()
                Else
                    _lblErrorMsg.Text = "No existen productos por recibirse para el documento"
                End If
            Else
                _lblErrorMsg.Text = .ErrorStr
            End If

        End With

        _VariablesRF = Nothing
        _DetallePedido = Nothing
        ' Released after binding; the IsNot Nothing check covers a Selecciona call that left no
        ' DataSet.
        If _DataSet IsNot Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If

    End Sub

    Private Sub _ActivafrmDetalleIngreso()
        Dim _VariablesRF As VariablesRF_Class

        ' carga el detalle del ingreso en el Object List
        _CargaDetalleIngreso()

        ' activa la forma
        If _nDetallesIngreso > 0 Then
            _VariablesRF = New VariablesRF_Class
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmDetalleIngreso")
            Me.ActiveForm = frmDetalleIngreso
        Else
            ' With no pending lines, the error form shows the message left by
            ' _CargaDetalleIngreso. FormaActual points back to the document prompt, so
            ' acknowledging it starts over with another document.
            _VariablesRF = New VariablesRF_Class
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolDocumentoIngreso")
            Me.ActiveForm = frmError
        End If

    End Sub

    ''' <summary>
    ''' Accepts the typed document only when it exists, its IDEstadoIngreso is below 3, and the user
    ''' has a UsuarioBodegaCompania record for the document's warehouse and company; a missing
    ''' record is reported as lacking permission. It only validates, and the caller stores the ID.
    ''' </summary>
    Private Function _ValidaDocumentoIngreso() As Boolean
        Dim _VariablesRF As VariablesRF_Class
        Dim _lblErrorMsg As Label
        Dim _txtIDDocumentoIngreso As TextBox
        Dim _DocumentoIngreso As DocumentoIngreso_Class
        Dim _Valido As Boolean
        Dim _UsuarioBodegaCompania As UsuarioBodegaCompania_Class

        _VariablesRF = New VariablesRF_Class
        _lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        _txtIDDocumentoIngreso = PanelSolDocumentoIngreso.Content.FindControl("txtIDDocumentoIngreso")

        _DocumentoIngreso = New DocumentoIngreso_Class
        _UsuarioBodegaCompania = New UsuarioBodegaCompania_Class
        _Valido = False

        If Trim(_txtIDDocumentoIngreso.Text) <> Nothing Then
            With _DocumentoIngreso
                .IDDocumentoIngreso = Trim(_txtIDDocumentoIngreso.Text)
                .SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
                If Not .Err Then

                    If .IDEstadoIngreso < 3 Then
                        ' valida si el usuario tiene permiso a la Bodega y Compañia del documento
                        With _UsuarioBodegaCompania
                            .IDUsuario = Me.User.Identity.Name
                            .IDBodega = _DocumentoIngreso.IDBodega
                            .IDCompania = _DocumentoIngreso.IDCompania
                            .SeleccionaProceso()
                            If Not .Err Then
                                ' tiene acceso a la bodega y compañia
                                _Valido = True
                            Else
                                _lblErrorMsg.Text = "No se tienen permisos para la Bodega o la Compañia  del documento"
                            End If
                        End With
                    Else
                        _lblErrorMsg.Text = "El documento indicado se encuentra recibido"
                    End If
                Else
                    _lblErrorMsg.Text = _DocumentoIngreso.ErrorStr
                End If
            End With
        Else
            _lblErrorMsg.Text = "No ha especificado el documento a ingresar"
        End If

        Return _Valido
    End Function

    Private Sub _ActivafrmSolDocumentoIngreso()
        ' activa la forma
        Me.ActiveForm = frmSolDocumentoIngreso
    End Sub

    ''' <summary>
    ''' Guards against forms reached through the browser's back or forward controls. It passes only
    ''' when the user's stored URL is this page and the stored FormaActual equals the form the event
    ''' came from. On failure the caller shows frmError, and cmdErrorAceptar_Click then resumes from
    ''' the stored state.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim _variablesRF As VariablesRF_Class
        Dim _lblErrorMsg As Label
        Dim _resultado As Boolean

        _variablesRF = New VariablesRF_Class
        _lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")

        If _variablesRF.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/Ingreso/ra_Ingreso.aspx" Then
            _variablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla <> _variablesRF.Valor Then
                _lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                _resultado = False
            Else
                _resultado = True
            End If
        Else
            _lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _resultado = False
        End If
        _variablesRF = Nothing
        Return _resultado
    End Function

    ''' <summary>
    ''' Requires the user to have exactly one warehouse in UsuarioBodegaCompania, and stores it as
    ''' IDBodega for later location checks. It also keeps the role in step between the session and
    ''' the stored IDRol: an empty session role is restored from storage, otherwise the session role
    ''' is written out. A lookup error, any count other than one, or a missing stored role returns
    ''' False with a message in the label, which it clears first.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim _lblErrorMsg As Label
        Dim _IDUsuario As String
        Dim _IDBodega As Int64
        Dim _Resultado As Boolean
        Dim _UsuarioBodegaCompania As UsuarioBodegaCompania_Class
        Dim _VariablesRF As VariablesRF_Class
        Dim _DataSet As DataSet

        _lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        _lblErrorMsg.Text = Nothing
        _IDUsuario = Me.User.Identity.Name
        _IDBodega = 0
        _Resultado = True

        _UsuarioBodegaCompania = New UsuarioBodegaCompania_Class     ' obtiene la bodega y compañia del usuario en el sistema
        _VariablesRF = New VariablesRF_Class

        With _UsuarioBodegaCompania
            .IDUsuario = _IDUsuario
            _DataSet = .Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
            If Not .Err Then
                ' Zero rows also fall to the else branch and get the same message as several rows.
                If _DataSet.Tables(0).Rows.Count = 1 Then
                    _IDBodega = _DataSet.Tables(0).Rows(0)("IDBodega")
                    _VariablesRF.Escribe(Me.User.Identity.Name, "IDBodega", _IDBodega.ToString)
                    If Me.Session("Rol") = Nothing Then
                        _VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                        If Not _VariablesRF.Err Then
                            Me.Session("Rol") = CLng(_VariablesRF.Valor)
                        Else
                            _Resultado = False
                        End If
                    Else
                        _VariablesRF.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
                    End If
                    If _Resultado = False Then
                        _lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                    End If
                Else
                    _Resultado = False
                    _lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
                End If
            Else
                _Resultado = False
                _lblErrorMsg.Text = .ErrorStr
            End If

        End With
        _UsuarioBodegaCompania = Nothing
        _VariablesRF = Nothing
        If _DataSet IsNot Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If
        Return _Resultado
    End Function

    ''' <summary>
    ''' Deletes every stored variable for the user, so the stored URL and form no longer point back
    ''' into this page, then returns to the reception submenu.
    ''' </summary>
    Private Sub _goBack()
        Dim _variablesRF As VariablesRF_Class
        _variablesRF = New VariablesRF_Class
        _variablesRF.IDUsuario = Me.User.Identity.Name
        _variablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
    End Sub

    ''' <summary>
    ''' Maps a stored FormaActual value to the routine that shows it. OtroProducto, written after a
    ''' successful entry, reloads the pending-line list, and Menu leaves the page; unknown values
    ''' activate nothing.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSolDocumentoIngreso"
                _ActivafrmSolDocumentoIngreso()

            Case "frmDetalleIngreso"
                _ActivafrmDetalleIngreso()

            Case "frmSolDatos"
                _ActivafrmSolDatos()

            Case "OtroProducto"
                _ActivafrmDetalleIngreso()

            Case "Menu"
                _goBack()
        End Select
    End Sub

    ''' <summary>
    ''' Run when the operator acknowledges frmError. If the stored URL is this page it shows the
    ''' form recorded in FormaActual; otherwise it redirects to the stored URL. Each error path
    ''' therefore sets FormaActual beforehand to the form it should return to.
    ''' </summary>
    Private Sub _errorResume()
        Dim _VariablesRF As VariablesRF_Class
        Dim _URL As String

        _VariablesRF = New VariablesRF_Class
        _URL = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")
        If _URL = "/LORSANIX/Radio/Ingreso/ra_Ingreso.aspx" Then
            _VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(_VariablesRF.Valor)
        Else
            Me.RedirectToMobilePage(_URL)
        End If
        _VariablesRF = Nothing


    End Sub

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Posts one receipt. After the sequence check it validates container, then quantity, then
    ''' location. Each failure leaves its message in the label and shows frmError with FormaActual
    ''' still frmSolDatos, so acknowledging returns to the data form. Quantity validation must come
    ''' before the post because it loads the document, line and configuration whose values feed the
    ''' call.
    ''' </summary>
    Public Sub cmdAceptaDatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _lblErrorMsg As Label
        Dim _txtLoteProveedor As TextBox
        Dim _txtLoteFabricante As TextBox
        Dim _VariablesRF As VariablesRF_Class
        Dim _DetalleIngreso As DetalleIngreso_Class
        Dim _DocumentoIngreso As DocumentoIngreso_Class
        Dim _ConfiguracionIngreso As ConfiguracionIngreso_Class
        Dim _IngresoUbicacion As IngresoUbicacion_Class

        _lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        _txtLoteProveedor = PanelSolDatos.Content.FindControl("txtLoteProveedor")
        _txtLoteFabricante = PanelSolDatos.Content.FindControl("txtLoteFabricante")

        _VariablesRF = New VariablesRF_Class
        _DetalleIngreso = New DetalleIngreso_Class
        _DocumentoIngreso = New DocumentoIngreso_Class
        _ConfiguracionIngreso = New ConfiguracionIngreso_Class
        _IngresoUbicacion = New IngresoUbicacion_Class


        If _ValidaForma("frmSolDatos") Then

            If _ValidaContenedor() Then
                If _ValidaCantidad(_DocumentoIngreso, _DetalleIngreso, _ConfiguracionIngreso) Then
                    If _ValidaUbicacion() Then
                        _LoteProveedor = _txtLoteProveedor.Text
                        _LoteFabricante = _txtLoteFabricante.Text
                        ' The lots are taken as typed, possibly empty. The warehouse, company,
                        ' document, line, container type and quality state come from the objects
                        ' loaded by _ValidaCantidad, and the role comes from the stored IDRol.
                        With _IngresoUbicacion
                            .IngresoProductoUbicacion(_DocumentoIngreso.IDBodega, _
                                                      _DetalleIngreso.IDCompania, _
                                                      Me.User.Identity.Name, _
                                                      _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"), _
                                                      _DocumentoIngreso.IDDocumentoIngreso, _
                                                      _DetalleIngreso.IDDetalleIngreso, _
                                                      _IDUbicacion, _
                                                      _ConfiguracionIngreso.IDTipoContenedor, _
                                                      _ConfiguracionIngreso.IDEstadoCalidad, _
                                                      -1, _
                                                      _LoteFabricante, _
                                                      _LoteProveedor, _
                                                      Nothing, _
                                                      _Cantidad, _
                                                      Nothing, _
                                                      2, _
                                                      _IDContenedor, _
                                                      Nothing)

                            If Not .Err Then
                                ' OtroProducto makes the acknowledgement reload the pending-line
                                ' list so another product can be received.
                                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "OtroProducto")
                                _lblErrorMsg.Text = "Ingreso realizado con exito"
                                Me.ActiveForm = frmError
                            Else
                                ' On a posting error FormaActual stays frmSolDatos, so
                                ' acknowledging returns to the data form.
                                _lblErrorMsg.Text = .ErrorStr
                                Me.ActiveForm = frmError
                            End If
                        End With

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
        _VariablesRF = Nothing

    End Sub

    ''' <summary>
    ''' Goes back from the data form to the pending-line list, which is reloaded and writes its own
    ''' FormaActual.
    ''' </summary>
    Public Sub cmdCancelaDatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As VariablesRF_Class
        _VariablesRF = New VariablesRF_Class
        If _ValidaForma("frmSolDatos") Then
            _ActivafrmDetalleIngreso()
        Else
            Me.ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Goes back from the line list to the document prompt. FormaActual is written first so the
    ''' next postback from that form passes _ValidaForma.
    ''' </summary>
    Public Sub cmdCancelaDetalleIngreso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As VariablesRF_Class

        _VariablesRF = New VariablesRF_Class
        If _ValidaForma("frmDetalleIngreso") Then
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolDocumentoIngreso")
            _LimpiaControles("frmSolDocumentoIngreso")
            _ActivafrmSolDocumentoIngreso()
        Else
            Me.ActiveForm = frmError
        End If
        _VariablesRF = Nothing

    End Sub

    ''' <summary>
    ''' Adds the selection command when the list shows an item's commands, unless it is already there.
    ''' </summary>
    Public Sub addCommand(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim _olDetalleIngreso As ObjectList

        _olDetalleIngreso = PanelDetalleIngreso.Content.FindControl("olDetalleIngreso")
        If _olDetalleIngreso.Commands.IndexOf(cmdSelDetalleIngreso.Name) < 0 Then
            _olDetalleIngreso.Commands.Add(cmdSelDetalleIngreso)
        End If

    End Sub

    ''' <summary>
    ''' Handles the Seleccionar command, taking the document and line IDs from columns 2 and 3 of
    ''' the chosen item. Only the line ID is written to storage, since the document ID was stored
    ''' when the document was accepted. Both are set in the fields so _ActivafrmSolDatos can use
    ''' them without a lookup.
    ''' </summary>
    Public Sub olDetalleIngreso_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim _VariablesRF As VariablesRF_Class

        _VariablesRF = New VariablesRF_Class
        If e.CommandName = "Seleccionar" Then
            _IDDocumentoIngreso = Trim(e.ListItem.Item(2))
            _VariablesRF.Escribe(Me.User.Identity.Name, "IDDetalleIngreso", Trim(e.ListItem.Item(3)))
            _IDDetalleIngreso = Trim(e.ListItem.Item(3))

            ' activa la forma
            _LimpiaControles("frmSolDatos")
            _ActivafrmSolDatos()
        End If
        _VariablesRF = Nothing

    End Sub

    ''' <summary>
    ''' Stores the validated document ID for later postbacks and also sets the field, then loads and
    ''' shows the document's pending lines.
    ''' </summary>
    Public Sub cmdAceptaDocumentoIngreso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As VariablesRF_Class
        Dim _txtIDDocumentoIngreso As TextBox

        _VariablesRF = New VariablesRF_Class
        _txtIDDocumentoIngreso = PanelSolDocumentoIngreso.Content.FindControl("txtIDDocumentoIngreso")

        ' valida si se tiene acceso a la forma
        If _ValidaForma("frmSolDocumentoIngreso") Then
            ' valida documento ingreso
            If _ValidaDocumentoIngreso() Then
                _VariablesRF.Escribe(Me.User.Identity.Name, "IDDocumentoIngreso", Trim(_txtIDDocumentoIngreso.Text))
                _IDDocumentoIngreso = Trim(_txtIDDocumentoIngreso.Text)
                _ActivafrmDetalleIngreso()
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Leaving from the document prompt clears the user's stored flow through _goBack.
    ''' </summary>
    Public Sub cmdCancelaDocumentoIngreso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _variablesRF As VariablesRF_Class
        _variablesRF = New VariablesRF_Class
        If _ValidaForma("frmSolDocumentoIngreso") Then
            _goBack()
        Else
            Me.ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Public entry to _ActivaForma for a given form name.
    ''' </summary>
    Public Sub ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

    ''' <summary>
    ''' Acknowledging an error resumes the stored step through _errorResume.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub

    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' ir al index de sub menu de recepcion
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
    End Sub

    ''' <summary>
    ''' Rebuilds cmdSelDetalleIngreso on every request, including postbacks; the rest runs only on
    ''' the first request. A user denied by ValidaPermisos sees frmNoAcceso. Otherwise a stored URL
    ''' naming another page redirects there, then this page's URL is stored and the stored
    ''' FormaActual is resumed. With no FormaActual stored, _usuarioBodega decides between the
    ''' document prompt and an error that leads to the menu.
    ''' </summary>
    Public Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _VariablesRF As VariablesRF_Class

        _VariablesRF = New VariablesRF_Class
        cmdSelDetalleIngreso = New ObjectListCommand("Seleccionar", "Seleccionar")

        If Not Me.Page.IsPostBack Then
            If ValidaPermisos(True) Then
                ' obtiene la ultima forma que se activo
                _VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "URL")
                If Not _VariablesRF.Err Then
                    ' A stored URL for a different page takes precedence, so the user is sent back
                    ' to that page.
                    If _VariablesRF.Valor <> Nothing Then
                        If _VariablesRF.Valor <> "/LORSANIX/Radio/Ingreso/ra_Ingreso.aspx" Then
                            Me.RedirectToMobilePage(_VariablesRF.Valor)
                        End If
                    End If
                End If

                _VariablesRF.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Ingreso/ra_Ingreso.aspx")

                _VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                If Not _VariablesRF.Err Then
                    _ActivaForma(_VariablesRF.Valor)
                Else
                    If Not _usuarioBodega() Then
                        ' Menu makes acknowledging this error leave the page through _goBack.
                        _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        Me.ActiveForm = frmError
                    Else
                        _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolDocumentoIngreso")
                        _LimpiaControles("frmSolDocumentoIngreso")
                        _ActivafrmSolDocumentoIngreso()
                    End If
                End If
            Else
                Me.ActiveForm = frmNoAcceso
            End If
        End If
        _VariablesRF = Nothing
        ' Styling is applied to whichever form ended up active, on postbacks as well.
        Call AsignaEstiloRF(Me.ActiveForm)
    End Sub

    ''' <summary>
    ''' When view state has expired the page cannot restore its controls, so the user is sent to the
    ''' timeout page instead.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

#End Region

End Class
