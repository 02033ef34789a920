' Runs a multi-screen truck-loading check for handheld devices. The operator enters a dock and
' reserves a master label, may scan the product code, then enters counted or weighed quantities
' that are compared with the system quantity before the load is registered. Each form change is
' stored per user as "FormaActual", next to "URL", through VariablesRF_Class. frmError is
' therefore a shared message screen whose accept button reopens the stored form through
' _ActivaForma. Since the page object is rebuilt on every request, handlers reload what they need
' from stored variables. Shortages can be written off and split across outgoing documents, and
' overruns need supervisor approval.
Imports System.Web.UI.MobileControls

Public Class ra_Carga2
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Working copy of the load data for the current request only. Values set here are lost at the
    ''' next postback, so anything a later screen needs is also written with _VariablesRF.Escribe
    ''' and read back with ObtieneValor.
    ''' </summary>
    Dim _DatosCarga As EstructuraDatosCarga
    ''' <summary>
    ''' Groups the dock, label, product, shipment and outgoing-document identifiers with the
    ''' quantities compared during the flow. Several members are passed to CargaCamion_Class calls,
    ''' and their values after those calls are what gets stored.
    ''' </summary>
    Private Structure EstructuraDatosCarga
        Dim URL As String
        Dim IDBodega As Long
        Dim IDAnden As Long
        Dim IDUsuario As String
        Dim IDCompania As Long
        Dim IDProducto As String
        Dim NombreProducto As String
        Dim FormaActual As String
        Dim FormaSiguiente As String
        ''' <summary>
        ''' Quantity the system expects for the product on the label. Quantity checks compare
        ''' against it after rounding it to nDECIMALES places.
        ''' </summary>
        Dim CantidadSistema As Double
        ''' <summary>
        ''' Quantity the operator entered. In the weighed path it is overwritten with the
        ''' accumulated CantidadTotal just before registering, because RegistraCarga is sent this
        ''' member.
        ''' </summary>
        Dim CantidadUsuario As Double
        ''' <summary>
        ''' Second entry typed on frmConfirmaCantidad. It must equal the first entry for the
        ''' count-only flow to continue.
        ''' </summary>
        Dim CantidadUsuario2 As Double
        Dim EtiquetaMaestra As String
        Dim IDRol As Integer
        ''' <summary>
        ''' Set to "SI" once a supervisor approves a count-only product. It is removed after a
        ''' registration, after a declined adjustment and whenever the quantity has to be entered
        ''' again.
        ''' </summary>
        Dim EsSupervisor As String
        ''' <summary>
        ''' "NO" selects the single-entry count path. Any other value selects the accumulating
        ''' weighed path with its own set of buttons.
        ''' </summary>
        Dim ConPeso As String
        Dim CantidadTotal As Double             'Sumatoria de cantidades surtidas para los embarques
        Dim CantidadMerma As Double             'Faltante para completar el producto
        ''' <summary>
        ''' Row count of the last outgoing-document query. It is reset to zero before each query, so
        ''' a failed query reads as zero documents.
        ''' </summary>
        Dim nRegistros As Integer
        Dim IDDocumentoSalida As String
        Dim IDDetalleSalida As String
        Dim IDSubDetalleSalida As String
        Dim CantidadSurtidaDocto As Double
        ''' <summary>
        ''' Part of the shortage charged to one selected document: the smaller of the remaining
        ''' shortage and that document's supplied quantity.
        ''' </summary>
        Dim CantidadFaltanteDocto As Double
        Dim FaltanteDocumento As Double
        Dim IDEmbarque As String
        Dim IDDetalleEmbarque As Long
        Dim IDTipoCargaCamion As Integer
    End Structure

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Devicespecific8 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific7 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific1 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific5 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific4 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific2 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents frmError As System.Web.UI.MobileControls.Form
    Protected WithEvents frmSolicitaAnden As System.Web.UI.MobileControls.Form
    Protected WithEvents frmSolEtiquetaMaestra As System.Web.UI.MobileControls.Form
    Protected WithEvents frmOtra As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelSolicitaAnden As System.Web.UI.MobileControls.Panel
    Protected WithEvents PanelSolEtiquetaMaestra As System.Web.UI.MobileControls.Panel
    Protected WithEvents PanelConfirmaProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents PanelOtra As System.Web.UI.MobileControls.Panel
    Protected WithEvents PanelError As System.Web.UI.MobileControls.Panel
    Protected WithEvents PanelPwdSupervisor As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmPwdSupervisor As System.Web.UI.MobileControls.Form
    Protected WithEvents frmSolCantidadProducto As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelSolCantidadProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents Devicespecific3 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelConfirmaCantidad As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConfirmaCantidad As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific6 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Panel1 As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConfirmaAjuste As System.Web.UI.MobileControls.Form
    Protected WithEvents frmPswSupervisor As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelConfirmaAjuste As System.Web.UI.MobileControls.Panel
    Protected WithEvents PanelPswSupervisor As System.Web.UI.MobileControls.Panel
    Protected WithEvents Devicespecific10 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelValidaProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmValidaProducto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific9 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionaDocto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionaDocto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific11 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents SeleccionCantidadDetalle As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionCantidadDetalle As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelNoAcceso As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNoAcceso As System.Web.UI.MobileControls.Form
    Protected WithEvents StyleSheet1 As System.Web.UI.MobileControls.StyleSheet

    'NOTA: el Diseñador de Web Forms requiere el siguiente método
    'Se puede modificar usando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Stored as the user's "URL" on first load. Page_Load and _errorResume compare the stored
    ''' value with it to choose between resuming a form here and redirecting elsewhere.
    ''' </summary>
    Private Const _URLActual As String = "/LORSANIX/Radio/Carga/ra_Carga2.aspx"
    ''' <summary>
    ''' The "Seleccionar" command offered on the document list. Page_Load recreates it on every
    ''' request so addCommand always has an instance to add.
    ''' </summary>
    Public cmdSelDocto As ObjectListCommand

    ''' <summary>
    ''' Public entry to the same dispatcher used to resume forms. It takes a form key of the kind
    ''' stored in "FormaActual".
    ''' </summary>
    Public Sub ActivaPantalla(ByVal _NombreForma As String)
        _ActivaForma(_NombreForma)
    End Sub

    ''' <summary>
    ''' Shows the dock form with the plate controls hidden and the dock box cleared, so only the
    ''' dock number is asked for.
    ''' </summary>
    Private Sub _ActivafrmSolicitaAnden()
        Dim lblPlacasID As Label = CType(Me.PanelSolicitaAnden.Content.FindControl("lblPlacasID"), Label)
        Dim txtPlacasID As TextBox = CType(Me.PanelSolicitaAnden.Content.FindControl("txtPlacasID"), TextBox)
        Dim txtAndenID As TextBox = CType(Me.PanelSolicitaAnden.Content.FindControl("txtAndenID"), TextBox)

        lblPlacasID.Visible = False
        txtPlacasID.Visible = False
        txtAndenID.Text = Nothing
        Me.ActiveForm = Me.frmSolicitaAnden
    End Sub

    ''' <summary>
    ''' Clears the master-label box before showing its form, so a previous scan is not submitted
    ''' again.
    ''' </summary>
    Private Sub _ActivafrmSolEtiquetaMaestra()
        Dim txtEtiquetaM As TextBox = CType(Me.PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM"), TextBox)

        txtEtiquetaM.Text = Nothing
        Me.ActiveForm = Me.frmSolEtiquetaMaestra
    End Sub

    ''' <summary>
    ''' Clears the second-entry box, so the operator has to retype the quantity instead of
    ''' resubmitting the earlier value.
    ''' </summary>
    Private Sub _ActivafrmConfirmaCantidad()
        Dim txtConfirmaCantidad As TextBox = CType(Me.PanelConfirmaCantidad.Content.FindControl("txtConfirmaCantidad"), TextBox)
        txtConfirmaCantidad.Text = Nothing
        Me.ActiveForm = Me.frmConfirmaCantidad
    End Sub

    ''' <summary>
    ''' Clears both supervisor fields, so credentials from an earlier attempt do not stay on screen.
    ''' </summary>
    Private Sub _ActivafrmPswSupervisor()
        Dim txtIDUsuarioSup As TextBox = CType(Me.PanelPswSupervisor.Content.FindControl("txtIDUsuarioSup"), TextBox)
        Dim txtPasswordSup As TextBox = CType(Me.PanelPswSupervisor.Content.FindControl("txtPasswordSup"), TextBox)

        txtIDUsuarioSup.Text = Nothing
        txtPasswordSup.Text = Nothing
        Me.ActiveForm = Me.frmPswSupervisor
    End Sub

    ''' <summary>
    ''' Maps a stored form key to the routine that rebuilds that screen. A key with no case, such as
    ''' an empty value, leaves the active form unchanged. "OtraEtiqueta" and "OtroProductoCargar"
    ''' are not forms but steps that re-run validation. "frmConfirmaAjuste" recomputes its question
    ''' from stored quantities, and "Menu" clears the user's variables and leaves the page.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSolicitaAnden"
                _ActivafrmSolicitaAnden()
            Case "frmSolEtiquetaMaestra"
                _ActivafrmSolEtiquetaMaestra()
            Case "frmSolCantidadProducto"
                _ActivafrmSolCantidadProducto()
            Case "OtraEtiqueta"
                _OtraEtiqueta()
            Case "OtroProductoCargar"
                _OtroProductoCargar()
            Case "frmConfirmaCantidad"
                _ActivafrmConfirmaCantidad()
            Case "frmPswSupervisor"
                _ActivafrmPswSupervisor()
            Case "frmConfirmaAjuste"
                _DatosConfirmaAjuste()
            Case "frmValidaProducto"
                _ActivafrmValidaProducto()
            Case "Menu"
                _goBack()
        End Select
    End Sub

    ''' <summary>
    ''' Reached after a successful registration is acknowledged. It reloads the reserved label from
    ''' storage and hands over to _ObtieneProductoCargar, which opens a product input form or
    ''' reports that the label is done.
    ''' </summary>
    Private Sub _OtroProductoCargar()
        Dim _VariablesRF As New VariablesRF_Class

        ' The label must be read back because this runs on a new request, where _DatosCarga starts
        ' empty.
        _DatosCarga.EtiquetaMaestra = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")

        _ObtieneProductoCargar()

        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Used once a label is finished: re-runs ValidaCarga with the stored warehouse and dock, then
    ''' asks for another label. If the dock no longer validates, the error is shown and the flow
    ''' returns to dock entry.
    ''' </summary>
    Private Sub _OtraEtiqueta()
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _VariablesRF As New VariablesRF_Class
        Dim _CargaCamion As New CargaCamion_Class

        _DatosCarga.IDBodega = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"), Long)
        _DatosCarga.IDAnden = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDAnden"), Long)

        If _CargaCamion.ValidaCarga(Me.User.Identity.Name, _DatosCarga.IDBodega, _DatosCarga.IDAnden,
                                     _DatosCarga.IDEmbarque, _DatosCarga.IDDetalleEmbarque,
                                     _DatosCarga.IDCompania, _DatosCarga.IDTipoCargaCamion) = True Then
            ' The next form is recorded before it is shown, so an error raised later on that form
            ' comes back here.
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolEtiquetaMaestra")
            _ActivafrmSolEtiquetaMaestra()
        Else
            lblErrorMsg.Text = _CargaCamion.ErrorStr
            ' On failure the resume point goes back to dock entry, so accepting the message asks
            ' for a dock again.
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaAnden")
            Me.ActiveForm = Me.frmError
        End If

        _VariablesRF = Nothing
        _CargaCamion = Nothing
    End Sub

    ' ------------------------------------------------------------------------------------------
    ' Descripción: Se encarga de cargar el procedimiento anterior de la forma de retorno.
    '               En este proceso, se elimina toda las variables que se hayan creado para
    '               este proceso.
    ' ------------------------------------------------------------------------------------------
    ' Modificación: 24-ABR-2009
    ' ------------------------------------------------------------------------------------------
    Private Sub _goBack()
        Dim _VariablesRF As New VariablesRF_Class

        ' Elimina receives only the user name and the PorUsuario mode, so it clears this
        ' operator's stored flow state as a whole. The next visit then finds no "FormaActual" to
        ' resume and starts from the beginning.
        _VariablesRF.IDUsuario = Me.User.Identity.Name
        _VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Carga")
    End Sub

    ' ------------------------------------------------------------------------------------------
    ' Descripción: Se encarga de procesar las peticiones de ocultamiento de formas.
    ' ------------------------------------------------------------------------------------------
    ' Modificación: 23-ABR-2009
    ' ------------------------------------------------------------------------------------------
    Private Sub _errorResume()
        Dim _VariablesRF As New VariablesRF_Class
        ' The stored URL decides whether the resume point belongs to this page. When another page
        ' recorded it, control is handed back to that page instead.
        Dim _URL As String = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")

        If _URL = _URLActual Then
            ' _VariablesRF.Valor is read right after SeleccionaProceso for "FormaActual" and
            ' passed to the dispatcher, which rebuilds that screen.
            _VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(_VariablesRF.Valor)
        Else
            RedirectToMobilePage(_URL)
        End If

        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the adjustment screen when "frmConfirmaAjuste" is resumed, comparing the stored
    ''' CantidadSistema with the stored CantidadUsuario. An overrun shows how many units must go
    ''' back and sets quantity entry as the resume point. A shortage rebuilds the write-off
    ''' question; for example, system 12 and user 9 gives "Faltan 3 unidades". When the two are
    ''' equal neither branch runs and the active form is not changed here.
    ''' </summary>
    Private Sub _DatosConfirmaAjuste()
        Dim lblProductoID As Label = CType(Me.PanelSolCantidadProducto.Content.FindControl("lblProductoID"), Label)
        Dim lblProductoDesc As Label = CType(Me.PanelSolCantidadProducto.Content.FindControl("lblProductoDesc"), Label)
        Dim txtCantidad As TextBox = CType(Me.PanelSolCantidadProducto.Content.FindControl("txtCantidad"), TextBox)
        Dim txtConfirmaCantidad As TextBox = CType(Me.PanelConfirmaCantidad.Content.FindControl("txtConfirmaCantidad"), TextBox)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim lblPreguntaConfirmacion As Label = CType(Me.PanelConfirmaAjuste.Content.FindControl("lblPreguntaConfirmacion"), Label)

        Dim _CargaCamion As New CargaCamion_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _nDiferencia As Double

        '-----------------------------------------------------------------
        ' Se lee las variables donde se almacenan los valores del proceso
        '-----------------------------------------------------------------

        _DatosCarga.CantidadSistema = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadSistema"), Double)
        _DatosCarga.CantidadUsuario = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadUsuario"), Double)

        ' Supplies the product ID and name used in the messages below; it does not touch the two
        ' quantities read just above.
        _ObtieneDatosProceso(_VariablesRF)

        '-----------------------------------------------------------------
        '        Se verifica si son iguales las cantidades
        '-----------------------------------------------------------------

        If _DatosCarga.CantidadUsuario > _DatosCarga.CantidadSistema Then
            _nDiferencia = _DatosCarga.CantidadUsuario - _DatosCarga.CantidadSistema
            lblErrorMsg.Text = "Debe regresar al almacén " & _nDiferencia.ToString & " Unidades del producto "
            lblErrorMsg.Text = lblErrorMsg.Text & _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
            lblErrorMsg.Text = lblErrorMsg.Text & " y realizar la validación nuevamente"

            ' Dropping EsSupervisor means a fresh supervisor approval is needed if the re-entered
            ' count still differs.
            _VariablesRF.Elimina(Me.User.Identity.Name, "EsSupervisor")
            lblProductoID.Text = _DatosCarga.IDProducto
            lblProductoDesc.Text = _DatosCarga.NombreProducto
            txtCantidad.Text = Nothing
            ' Accepting the error message resumes quantity entry, which rebuilds these controls
            ' for the new count.
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolCantidadProducto")

            Me.ActiveForm = Me.frmError
        ElseIf (_DatosCarga.CantidadUsuario < _DatosCarga.CantidadSistema) Then
            _nDiferencia = _DatosCarga.CantidadSistema - _DatosCarga.CantidadUsuario
            lblPreguntaConfirmacion.Text = "Faltan " & _nDiferencia.ToString & " unidades para el producto "
            lblPreguntaConfirmacion.Text = lblPreguntaConfirmacion.Text & _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
            lblPreguntaConfirmacion.Text = lblPreguntaConfirmacion.Text & " ¿Desea realizar el ajuste y registrar la perdida o merma?"

            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaAjuste")
            Me.ActiveForm = Me.frmConfirmaAjuste
        End If

        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Resets the stored "ConPeso" to "NO" and "CantidadTotal" to "0" for the new product before
    ''' querying CriterioSurtido_Class. A failed query therefore leaves the product on the
    ''' count-only path with no accumulated weight. It returns True only when VerificaProductoCarga
    ''' is exactly "SI". On success, ConPeso takes the Pesar value both in storage and in
    ''' _DatosCarga.
    ''' </summary>
    Private Function _VerificaValidacionProducto() As Boolean
        Dim _CriterioSurtido As New CriterioSurtido_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _RegresoValor As Boolean = False

        _VariablesRF.Escribe(Me.User.Identity.Name, "ConPeso", "NO")
        _DatosCarga.ConPeso = "NO"

        _VariablesRF.Escribe(Me.User.Identity.Name, "CantidadTotal", "0")

        _CriterioSurtido.IDCompania = _DatosCarga.IDCompania
        _CriterioSurtido.IDProducto = _DatosCarga.IDProducto
        _CriterioSurtido.SeleccionaProceso()

        If _CriterioSurtido.Err = False Then
            If _CriterioSurtido.VerificaProductoCarga = "SI" Then _RegresoValor = True
            _VariablesRF.Escribe(Me.User.Identity.Name, "ConPeso", _CriterioSurtido.Pesar)
            _DatosCarga.ConPeso = _CriterioSurtido.Pesar
        End If

        _CriterioSurtido = Nothing

        Return _RegresoValor
    End Function

    ''' <summary>
    ''' Asks CargaCamion_Class for the product to check on the reserved label, passing the company,
    ''' product, name and system-quantity members. With no error, those members are stored and the
    ''' product goes to code scanning or straight to quantity entry. On error the text is followed
    ''' by a note that the label is finished, and "OtraEtiqueta" becomes the resume point so
    ''' acknowledging leads to a new label.
    ''' </summary>
    Private Sub _ObtieneProductoCargar()
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _CargaCamion As New CargaCamion_Class
        Dim _VariablesRF As New VariablesRF_Class

        _CargaCamion.ObtienProductoValidar(_DatosCarga.EtiquetaMaestra,
                                           Me.User.Identity.Name,
                                           _DatosCarga.IDCompania,
                                           _DatosCarga.IDProducto,
                                           _DatosCarga.NombreProducto,
                                           _DatosCarga.CantidadSistema)
        If _CargaCamion.Err = False Then
            ' These values are written now because later postbacks rebuild _DatosCarga only from
            ' storage.
            _VariablesRF.Escribe(Me.User.Identity.Name, "IDCompania", _DatosCarga.IDCompania.ToString)
            _VariablesRF.Escribe(Me.User.Identity.Name, "IDProducto", _DatosCarga.IDProducto)
            _VariablesRF.Escribe(Me.User.Identity.Name, "NombreProducto", _DatosCarga.NombreProducto)
            _VariablesRF.Escribe(Me.User.Identity.Name, "CantidadSistema", _DatosCarga.CantidadSistema.ToString)
            ' Scanning is required only when the criteria ask for it; otherwise the operator goes
            ' straight to quantity entry.
            If _VerificaValidacionProducto() = True Then
                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmValidaProducto")
                _ActivafrmValidaProducto()
            Else
                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
                _ActivafrmSolCantidadProducto()
            End If
        Else
            lblErrorMsg.Text = _CargaCamion.ErrorStr & ". La etiqueta ya se termino de validar. Cargar al camión"
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "OtraEtiqueta")
            Me.ActiveForm = Me.frmError
        End If

        _CargaCamion = Nothing
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Reloads label, warehouse, company and product from the given variables, and the user ID from
    ''' the logged-in identity. It then looks up the product name; a failed lookup leaves
    ''' NombreProducto as it was. The role comes from Session("Rol") when set, otherwise from the
    ''' stored "IDRol". Quantities are not touched, so callers set CantidadUsuario themselves.
    ''' </summary>
    Private Sub _ObtieneDatosProceso(ByVal _VariablesRF As VariablesRF_Class)
        Dim _Producto As New Producto_Class

        '-----------------------------------------------------------------------
        '   Parametros 
        '-----------------------------------------------------------------------

        _DatosCarga.EtiquetaMaestra = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
        _DatosCarga.IDUsuario = Me.User.Identity.Name
        _DatosCarga.IDBodega = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"), Long)
        _DatosCarga.IDCompania = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"), Long)
        _DatosCarga.IDProducto = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")

        '-----------------------------------------------------------------------
        '   Selecciona nombre del producto
        '-----------------------------------------------------------------------

        _Producto.IDCompania = _DatosCarga.IDCompania
        _Producto.IDProducto = _DatosCarga.IDProducto
        _Producto.SeleccionaProceso()

        If _Producto.Err = False Then
            _DatosCarga.NombreProducto = _Producto.Nombre
        End If

        '------------------------------------------------------------------------
        '   Obtiene el IDRol del usuario
        '------------------------------------------------------------------------

        If Me.Session("Rol") = Nothing Then
            _DatosCarga.IDRol = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"), Integer)
        Else
            _DatosCarga.IDRol = CType(Me.Session("Rol"), Integer)
        End If

        _Producto = Nothing
    End Sub

    ''' <summary>
    ''' Releases the reserved label and, on success, clears the operator's state and returns to the
    ''' menu. If the release fails, the resume point becomes the caller's form so the operator can
    ''' retry or keep loading.
    ''' </summary>
    Private Sub _CancelaCargaEtiqueta(ByVal _frmSiguiente As String)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _CargaCamion As New CargaCamion_Class
        Dim _VariablesRF As New VariablesRF_Class

        _DatosCarga.EtiquetaMaestra = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")

        _CargaCamion.LiberaEtiqueta(_DatosCarga.EtiquetaMaestra, Me.User.Identity.Name)
        If _CargaCamion.Err = False Then
            _goBack()
        Else
            lblErrorMsg.Text = "No se logro liberar la etiqueta. Intente nuevamente o continue con la carga"
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", _frmSiguiente)
            Me.ActiveForm = Me.frmError
        End If

        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Confirms a scanned code. The trimmed entry, the company and _DatosCarga.IDProducto go to
    ''' Producto_Class.ValidaProducto. After a True result, that member is compared with the product
    ''' stored as "IDProducto", and only a match returns True. Each failure writes its own message
    ''' into lblErrorMsg for the caller to show.
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtValProducto As TextBox = CType(Me.PanelValidaProducto.Content.FindControl("txtValProducto"), TextBox)

        Dim _VariablesRF As New VariablesRF_Class
        Dim _Producto As New Producto_Class
        Dim _IDProductoLeido As String
        Dim _RegresoValor As Boolean = False

        ' Comparing a string with Nothing treats Nothing as the empty string, so a blank or
        ' all-space entry fails here.
        If Not Trim(txtValProducto.Text) = Nothing Then
            _DatosCarga.IDCompania = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"), Long)
            _IDProductoLeido = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")

            ' The match is tested against _DatosCarga.IDProducto as it stands after this call, not
            ' against the raw scanned text.
            If _Producto.ValidaProducto(_DatosCarga.IDCompania, Trim(txtValProducto.Text), _DatosCarga.IDProducto) Then
                If _IDProductoLeido = _DatosCarga.IDProducto Then
                    _RegresoValor = True
                Else
                    lblErrorMsg.Text = "El producto confirmado no es el indicado"
                End If
            Else
                lblErrorMsg.Text = "El producto indicado no existe en el sistema"
            End If
        Else
            lblErrorMsg.Text = "No se ha indicado el producto"
        End If

        _VariablesRF = Nothing

        Return _RegresoValor
    End Function

    ''' <summary>
    ''' Fills the code and description shown for scanning. Company, product and name are reloaded
    ''' from storage or Producto_Class when this request has not set them. frmValidaProducto is set
    ''' last, so it is the form displayed whatever was set before it.
    ''' </summary>
    Private Sub _ActivafrmValidaProducto()
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim lblValProdDesc As Label = CType(Me.PanelValidaProducto.Content.FindControl("lblValProdDesc"), Label)
        Dim lblValProdCod As Label = CType(Me.PanelValidaProducto.Content.FindControl("lblValProdCod"), Label)
        Dim txtValProducto As TextBox = CType(Me.PanelValidaProducto.Content.FindControl("txtValProducto"), TextBox)

        Dim _VariablesRF As New VariablesRF_Class
        Dim _Producto As New Producto_Class

        ' For a Long, "= Nothing" compares with 0, so a zero company is treated as not yet loaded.
        If _DatosCarga.IDCompania = Nothing Then _DatosCarga.IDCompania = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"), Long)
        If _DatosCarga.IDProducto = Nothing Then _DatosCarga.IDProducto = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        If _DatosCarga.NombreProducto = Nothing Then
            _Producto.IDCompania = _DatosCarga.IDCompania
            _Producto.IDProducto = _DatosCarga.IDProducto
            _Producto.SeleccionaProceso()
            If _Producto.Err = False Then
                _DatosCarga.NombreProducto = _Producto.Nombre
            Else
                lblErrorMsg.Text = _Producto.ErrorStr
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        lblValProdCod.Text = _DatosCarga.IDProducto
        lblValProdDesc.Text = _DatosCarga.NombreProducto
        txtValProducto.Text = Nothing
        Me.ActiveForm = Me.frmValidaProducto

        _VariablesRF = Nothing
        _Producto = Nothing
    End Sub

    ''' <summary>
    ''' Prepares quantity entry in one of two layouts. With ConPeso "NO", only the plain accept and
    ''' cancel commands appear. Otherwise the weighed accept and cancel commands, the close command
    ''' and the running total appear. ConPeso, company, product and name are reloaded when this
    ''' request has not set them.
    ''' </summary>
    Private Sub _ActivafrmSolCantidadProducto()
        Dim lblProductoID As Label = CType(Me.PanelSolCantidadProducto.Content.FindControl("lblProductoID"), Label)
        Dim lblProductoDesc As Label = CType(Me.PanelSolCantidadProducto.Content.FindControl("lblProductoDesc"), Label)
        Dim lblCantTot As Label = CType(Me.PanelSolCantidadProducto.Content.FindControl("lblCantTot"), Label)
        Dim lblCantTotDesc As Label = CType(Me.PanelSolCantidadProducto.Content.FindControl("lblCantTotDesc"), Label)
        Dim cmdAceptaCantidadProducto As Command = CType(Me.PanelSolCantidadProducto.Content.FindControl("cmdAceptaCantidadProducto"), Command)
        Dim cmdCancelaCantidadProducto As Command = CType(Me.PanelSolCantidadProducto.Content.FindControl("cmdCancelaCantidadProducto"), Command)
        Dim cmdAceptaCantidadConPeso As Command = CType(Me.PanelSolCantidadProducto.Content.FindControl("cmdAceptaCantidadConPeso"), Command)
        Dim cmdCancelaCantidadConPeso As Command = CType(Me.PanelSolCantidadProducto.Content.FindControl("cmdCancelaCantidadConPeso"), Command)
        Dim cmdCierraCargaProducto As Command = CType(Me.PanelSolCantidadProducto.Content.FindControl("cmdCierraCargaProducto"), Command)
        Dim txtCantidad As TextBox = CType(Me.PanelSolCantidadProducto.Content.FindControl("txtCantidad"), TextBox)

        Dim _VariablesRF As New VariablesRF_Class
        Dim _Producto As New Producto_Class

        If _DatosCarga.IDCompania = Nothing Then _DatosCarga.IDCompania = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"), Long)
        If _DatosCarga.IDProducto = Nothing Then _DatosCarga.IDProducto = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        If _DatosCarga.NombreProducto = Nothing Then
            _Producto.IDCompania = _DatosCarga.IDCompania
            _Producto.IDProducto = _DatosCarga.IDProducto
            _Producto.SeleccionaProceso()
            If _Producto.Err = False Then _DatosCarga.NombreProducto = _Producto.Nombre
        End If

        lblProductoID.Text = _DatosCarga.IDProducto
        lblProductoDesc.Text = _DatosCarga.NombreProducto

        If _DatosCarga.ConPeso = Nothing Then _DatosCarga.ConPeso = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "ConPeso")
        ' The layout must match the handler that will read the entry: plain accept goes to
        ' cmdAceptaCantidadProducto_Click, weighed accept to cmdAceptaCantidadConPeso_Click.
        If _DatosCarga.ConPeso = "NO" Then
            lblCantTot.Visible = False
            lblCantTotDesc.Visible = False
            cmdAceptaCantidadProducto.Visible = True
            cmdCancelaCantidadProducto.Visible = True

            cmdAceptaCantidadConPeso.Visible = False
            cmdCancelaCantidadConPeso.Visible = False
            cmdCierraCargaProducto.Visible = False
        Else
            lblCantTot.Visible = True
            lblCantTotDesc.Visible = True
            cmdAceptaCantidadProducto.Visible = False
            cmdCancelaCantidadProducto.Visible = False
            cmdAceptaCantidadConPeso.Visible = True
            cmdCancelaCantidadConPeso.Visible = True
            cmdCierraCargaProducto.Visible = True
            ' The running total comes from _DatosCarga when a handler already set it. A zero there
            ' is replaced by the stored "CantidadTotUsu" value rounded to nDECIMALES places.
            If _DatosCarga.CantidadTotal = 0 Then
                _DatosCarga.CantidadTotal = Math.Round(CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadTotUsu"), Double), nDECIMALES)
            End If
            lblCantTotDesc.Text = _DatosCarga.CantidadTotal.ToString
        End If

        ' Clearing the box makes each weighing a fresh entry instead of a resubmission of the
        ' previous one.
        txtCantidad.Text = Nothing
        Me.ActiveForm = Me.frmSolCantidadProducto
    End Sub

    ''' <summary>
    ''' Checks that a numeric dock was entered and that CargaCamion_Class.ValidaCarga accepts it for
    ''' the stored warehouse. The dock, plus the shipment, shipment-detail, load-type and company
    ''' members passed into that call, are then stored for later steps. On failure lblErrorMsg holds
    ''' the reason and False is returned.
    ''' </summary>
    Private Function _ValidaAndenPlacas() As Boolean
        Dim txtAndenID As TextBox = CType(Me.PanelSolicitaAnden.Content.FindControl("txtAndenID"), TextBox)
        Dim txtPlacasID As TextBox = CType(Me.PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM"), TextBox)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim _CargaCamion As New CargaCamion_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _RegresoValor As Boolean = False

        '-----------------------------------------------------------------------
        ' Validar la captura del anden
        '-----------------------------------------------------------------------

        If Not Trim(txtAndenID.Text) = Nothing Then
            ' IsNumeric also accepts decimal text, and the Long conversion below rounds it, so
            ' "4.6" becomes dock 5.
            If IsNumeric(Trim(txtAndenID.Text)) Then

                _DatosCarga.IDBodega = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"), Long)
                _DatosCarga.IDAnden = CType(txtAndenID.Text, Long)
                If _CargaCamion.ValidaCarga(Me.User.Identity.Name, _DatosCarga.IDBodega, _DatosCarga.IDAnden,
                                            _DatosCarga.IDEmbarque, _DatosCarga.IDDetalleEmbarque,
                                            _DatosCarga.IDCompania, _DatosCarga.IDTipoCargaCamion) = True Then
                    _VariablesRF.Escribe(Me.User.Identity.Name, "IDAnden", Trim(txtAndenID.Text))
                    _VariablesRF.Escribe(Me.User.Identity.Name, "IDEmbarque", _DatosCarga.IDEmbarque)
                    _VariablesRF.Escribe(Me.User.Identity.Name, "IDDetalleEmbarque", _DatosCarga.IDDetalleEmbarque.ToString)
                    _VariablesRF.Escribe(Me.User.Identity.Name, "IDTipoCargaCamion", _DatosCarga.IDTipoCargaCamion.ToString)
                    _VariablesRF.Escribe(Me.User.Identity.Name, "IDCompania", _DatosCarga.IDCompania.ToString)
                    _RegresoValor = True
                Else
                    lblErrorMsg.Text = _CargaCamion.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "El anden debe ser un valor numérico"
            End If
        Else
            lblErrorMsg.Text = "No ha indicado el anden en donde se realizara la carga"
        End If

        _CargaCamion = Nothing
        _VariablesRF = Nothing

        Return _RegresoValor
    End Function

    ''' <summary>
    ''' Trims the scanned label back into the box and rejects empty values or values longer than 15
    ''' characters. It then asks CargaCamion_Class.ValidaEtiqueta with the stored warehouse and
    ''' dock. _DatosCarga.EtiquetaMaestra is set before that call, and cmdAceptaEtiquetaM_Click
    ''' relies on it when reserving the label in the same request.
    ''' </summary>
    Private Function _ValidaEtiquetaCarga() As Boolean
        Dim txtEtiquetaM As TextBox = CType(Me.PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM"), TextBox)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim _CargaCamion As New CargaCamion_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _RegresoValor As Boolean = False

        '-----------------------------------------------------------------------
        ' Validar la captura de la etiqueta maestra
        '-----------------------------------------------------------------------

        If Not Trim(txtEtiquetaM.Text) = Nothing Then
            txtEtiquetaM.Text = txtEtiquetaM.Text.Trim
            ' Length is checked after trimming, so surrounding spaces do not count toward the
            ' 15-character limit.
            If txtEtiquetaM.Text.Length <= 15 Then

                _DatosCarga.IDBodega = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"), Long)
                _DatosCarga.IDAnden = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDAnden"), Long)
                _DatosCarga.EtiquetaMaestra = txtEtiquetaM.Text

                ' La validación en el sistema que la etiqueta no se encuentre en uso por alguien más

                If _CargaCamion.ValidaEtiqueta(_DatosCarga.IDBodega, _DatosCarga.IDAnden, _DatosCarga.EtiquetaMaestra, Me.User.Identity.Name) Then
                    _RegresoValor = True
                Else
                    lblErrorMsg.Text = _CargaCamion.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "La longitud de la etiqueta maestra no debe exceder los 15 caracteres"
            End If
        Else
            lblErrorMsg.Text = "No ha indicado la etiqueta de carga a validar"
        End If

        _CargaCamion = Nothing
        _VariablesRF = Nothing

        Return _RegresoValor
    End Function

    ''' <summary>
    ''' Writes the load through CargaCamion_Class.RegistraCarga, using identifiers reloaded by
    ''' _ObtieneDatosProceso and the CantidadUsuario the caller set beforehand. Success is reported
    ''' on frmError as "Producto validado" with "OtroProductoCargar" as the resume point, so
    ''' acknowledging moves to the next product on the same label. Failure shows the error and
    ''' leaves the resume point unchanged.
    ''' </summary>
    Private Sub _RegistraCargaProducto()
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _VariablesRF As New VariablesRF_Class
        Dim _CargaCamion As New CargaCamion_Class

        _ObtieneDatosProceso(_VariablesRF)
        _CargaCamion.RegistraCarga(_DatosCarga.EtiquetaMaestra, Me.User.Identity.Name, _DatosCarga.IDBodega, _DatosCarga.IDCompania, _DatosCarga.IDProducto,
                                   _DatosCarga.IDRol, _DatosCarga.CantidadUsuario)
        If _CargaCamion.Err = False Then
            lblErrorMsg.Text = "Producto validado"
            ' Supervisor approval covers one product only, so it is dropped once used.
            _VariablesRF.Elimina(Me.User.Identity.Name, "EsSupervisor")
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "OtroProductoCargar")
            'Importante
            Me.ActiveForm = Me.frmError
            ' La cantidad total del producto se limpia para la siguiente vuelta
            _VariablesRF.Escribe(Me.User.Identity.Name, "CantidadTotal", "0")
        Else
            lblErrorMsg.Text = _CargaCamion.ErrorStr
            Me.ActiveForm = Me.frmError
        End If

        _VariablesRF = Nothing
        _CargaCamion = Nothing
    End Sub

    ''' <summary>
    ''' Binds to olDoctos the outgoing documents that RegistroSurtido_Class returns under
    ''' DocumentosParaMermaCarga for the stored company, product and label, and records the row
    ''' count in nRegistros. On a query error the list is not rebound and the count stays zero.
    ''' </summary>
    Private Sub _CargaDocumentos()
        Dim olDoctos As ObjectList = CType(Me.PanelSeleccionaDocto.Content.FindControl("olDoctos"), ObjectList)
        Dim _regSurtido As New RegistroSurtido_Class
        Dim _DS As Data.DataSet
        Dim _VariablesRF As New VariablesRF_Class

        _DatosCarga.nRegistros = 0

        _DatosCarga.EtiquetaMaestra = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
        _DatosCarga.IDCompania = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"), Long)
        _DatosCarga.IDProducto = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")

        _regSurtido.IDCompania = _DatosCarga.IDCompania
        _regSurtido.IDProducto = _DatosCarga.IDProducto
        _regSurtido.EtiquetaMaestra = _DatosCarga.EtiquetaMaestra
        _DS = _regSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.DocumentosParaMermaCarga)
        If Not _regSurtido.Err = True Then
            _DatosCarga.nRegistros = _DS.Tables(0).Rows.Count
            olDoctos.DataSource = _DS
            olDoctos.DataBind()
        End If

        _VariablesRF = Nothing
        ' Disposal happens only after DataBind has read the DataSet, and is skipped when no
        ' DataSet was returned.
        If (_DS IsNot Nothing) Then _DS.Dispose() : _DS = Nothing

    End Sub

    ''' <summary>
    ''' Reloads the documents and returns -1 when more than one row comes back, otherwise 0.
    ''' cmdAceptaAjuste_Click only tests for non-zero.
    ''' </summary>
    Function _ValidaSeleccionDocto() As Integer

        Dim _RegresoValor As Integer

        ' cargar los documentos de salida del producto
        _CargaDocumentos()
        ' Verificar el numero de documentos 
        If _DatosCarga.nRegistros > 1 Then
            _RegresoValor = -1
        Else
            _RegresoValor = 0
        End If

        Return _RegresoValor

    End Function

    ''' <summary>
    ''' Re-runs the document query before showing the list, so each display after a partial
    ''' write-off uses a fresh result.
    ''' </summary>
    Private Sub _ActivafrmSeleccionaDocto()
        Dim _VariablesRF As New VariablesRF_Class

        _CargaDocumentos()

        Me.ActiveForm = Me.frmSeleccionaDocto

    End Sub

    ''' <summary>
    ''' Concatenates, in order, the request parameter names that begin with "_ctl". It scans
    ''' Request.Params from the first key until every key is read or the key "ASP.NET_SessionId" has
    ''' been processed. InStr returns 1 only for a match at the start, so names that merely contain
    ''' "_ctl" are skipped.
    ''' </summary>
    Private Function _cadenaDeFlujo() As String
        Dim _contFor As Double = 0
        Dim _laCadena As String = Nothing
        Dim _cadenaLocal As String = Nothing

        Do
            _cadenaLocal = Page.Request.Params.Keys(_contFor)
            If InStr(_cadenaLocal, "_ctl") = 1 Then
                _laCadena &= _cadenaLocal
            End If
            _contFor += 1
        Loop While _contFor < Page.Request.Params.Count And _cadenaLocal <> "ASP.NET_SessionId"

        Return _laCadena
    End Function

    ''' <summary>
    ''' Handles the list's show-commands event by adding the "Seleccionar" command created in
    ''' Page_Load to olDoctos.
    ''' </summary>
    Public Sub addCommand(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        Dim olDoctos As ObjectList = CType(Me.PanelSeleccionaDocto.Content.FindControl("olDoctos"), ObjectList)
        olDoctos.Commands.Add(cmdSelDocto)
    End Sub

    ''' <summary>
    ''' Charges part of the stored shortage ("CantidadMerma") to the chosen document. Columns 0, 1
    ''' and 2 go to the document, detail and sub-detail IDs; column 4 is the quantity supplied on
    ''' it. Example: shortage 5 on a document supplying 3 charges 3 and leaves 2, so the list
    ''' appears again. Picking one supplying 4 then charges 2, the shortage reaches 0 and the load
    ''' is registered with the accumulated total.
    ''' </summary>
    Public Sub olDoctos_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim _VariablesRF As New VariablesRF_Class
        Dim _cargaCamion As New CargaCamion_Class

        If e.CommandName = "Seleccionar" Then
            _DatosCarga.IDDocumentoSalida = e.ListItem.Item(0)
            _DatosCarga.IDDetalleSalida = CType(e.ListItem.Item(1), Long)
            _DatosCarga.IDSubDetalleSalida = CType(e.ListItem.Item(2), Long)
            _DatosCarga.CantidadSurtidaDocto = CType(e.ListItem.Item(4), Double)
            _DatosCarga.CantidadMerma = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadMerma"), Double)

            ' Using the smaller amount means a document is never charged more than it supplied,
            ' and never more than is still missing.
            If _DatosCarga.CantidadMerma <= _DatosCarga.CantidadSurtidaDocto Then
                _DatosCarga.CantidadFaltanteDocto = _DatosCarga.CantidadMerma
            Else
                _DatosCarga.CantidadFaltanteDocto = _DatosCarga.CantidadSurtidaDocto
            End If

            _DatosCarga.EtiquetaMaestra = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")

            _cargaCamion.RegistraFaltante(_DatosCarga.IDDocumentoSalida,
                                          _DatosCarga.IDDetalleSalida,
                                          _DatosCarga.IDSubDetalleSalida,
                                          _DatosCarga.EtiquetaMaestra,
                                          _DatosCarga.CantidadFaltanteDocto)
            ' The shortage is reduced only after a successful write, so after a failure the same
            ' amount is still outstanding.
            If Not _cargaCamion.Err Then

                ' Decrementar el faltante dado que ya se hizo la entrada
                _DatosCarga.CantidadMerma = _DatosCarga.CantidadMerma - _DatosCarga.CantidadFaltanteDocto
                ' Validar que faltante, este en o también de la carga total
                ' Validas entonces si el faltante o merma es cero, entonces
                ' ya se puede registrar la carga en el sistema

                If _DatosCarga.CantidadMerma = 0 Then
                    ' This request began from the list, so total, warehouse, company, product and
                    ' role are reloaded, and the total becomes the registered quantity.
                    _DatosCarga.CantidadTotal = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadTotal"), Double)
                    _DatosCarga.IDBodega = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"), Long)
                    _DatosCarga.IDCompania = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"), Long)
                    _DatosCarga.IDProducto = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")
                    _DatosCarga.IDRol = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"), Integer)
                    _DatosCarga.CantidadUsuario = _DatosCarga.CantidadTotal
                    _RegistraCargaProducto()
                Else
                    ' The remaining shortage is stored so the next pick starts from it.
                    _VariablesRF.Escribe(Me.User.Identity.Name, "CantidadMerma", _DatosCarga.CantidadMerma.ToString)
                    _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaDocto")
                    _ActivafrmSeleccionaDocto()
                End If
            Else
                lblErrorMsg.Text = _cargaCamion.ErrorStr
                Me.ActiveForm = Me.frmError
            End If
        End If

        _VariablesRF = Nothing
        _cargaCamion = Nothing

    End Sub

#Region "Botones"

    ''' <summary>
    ''' Adds one positive weighing to the stored running total, rounding each value to nDECIMALES
    ''' places, and compares the sum with the system quantity. Equal registers the load with the
    ''' total. Below stores the total and asks for another weighing. Above stores the total and
    ''' routes through frmError to supervisor approval. Example: with system 10, weighings 4 then 6
    ''' give totals 4 and 10, and the second registers; 4 then 7 gives 11 and needs a supervisor.
    ''' </summary>
    Public Sub cmdAceptaCantidadConPeso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtCantidad As TextBox = CType(Me.PanelSolCantidadProducto.Content.FindControl("txtCantidad"), TextBox)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtPasswordSup As TextBox = CType(Me.PanelPswSupervisor.Content.FindControl("txtPasswordSup"), TextBox)
        Dim txtIDUsuarioSup As TextBox = CType(Me.PanelPswSupervisor.Content.FindControl("txtIDUsuarioSup"), TextBox)

        Dim _CargaCamion As New CargaCamion_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _nDiferencia As Double

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolCantidadProducto", _URLActual, lblErrorMsg.Text) = True Then
            If Not Trim(txtCantidad.Text) = Nothing Then
                If IsNumeric(Trim(txtCantidad.Text)) Then
                    ' Only values above zero pass here; the count-only handler accepts zero.
                    If CType(txtCantidad.Text, Double) > 0 Then

                        _DatosCarga.CantidadSistema = Math.Round(CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadSistema"), Double), nDECIMALES)
                        _DatosCarga.CantidadUsuario = Math.Round(CType(txtCantidad.Text, Double), nDECIMALES)
                        _DatosCarga.CantidadTotal = Math.Round(CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadTotal"), Double), nDECIMALES)

                        _DatosCarga.CantidadTotal += _DatosCarga.CantidadUsuario
                        ' Rounding the sum again keeps floating-point residue, as in 0.1 + 0.2,
                        ' from defeating the equality test below.
                        _DatosCarga.CantidadTotal = Math.Round(_DatosCarga.CantidadTotal, nDECIMALES)

                        'Validar que la cantidad total es menor que la del sistema, si lo es,
                        ' se inserta en un registro
                        '------------------------------------------------------------------------
                        '------------------------------------------------------------------------

                        If _DatosCarga.CantidadSistema = _DatosCarga.CantidadTotal Then
                            _DatosCarga.CantidadUsuario = _DatosCarga.CantidadTotal
                            _RegistraCargaProducto()
                        Else

                            'se valida que si los valores son menores, se le pida igresar otra vez la cantidad
                            ' si son mayores, entonces se le solicita la contraseña del supervisor
                            '--------------------------------------------------------------------
                            '--------------------------------------------------------------------

                            If _DatosCarga.CantidadTotal < _DatosCarga.CantidadSistema Then
                                _VariablesRF.Escribe(Me.User.Identity.Name, "CantidadTotal", _DatosCarga.CantidadTotal.ToString)
                                txtCantidad.Text = Nothing
                                _ActivafrmSolCantidadProducto()
                            Else
                                ' The over-limit total is stored first because cmdAceptarPsw_Click
                                ' reads it to work out how much must go back.
                                _VariablesRF.Escribe(Me.User.Identity.Name, "CantidadTotal", _DatosCarga.CantidadTotal.ToString)
                                lblErrorMsg.Text = "Existen diferencia entre lo surtido y lo que se especifica en la carga para el producto "
                                lblErrorMsg.Text = lblErrorMsg.Text & _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
                                lblErrorMsg.Text = lblErrorMsg.Text & ". Se requiere la presencia del supervisor para confirmar"
                                txtPasswordSup.Text = Nothing
                                txtIDUsuarioSup.Text = Nothing
                                txtCantidad.Text = Nothing
                                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmPswSupervisor")
                                Me.ActiveForm = Me.frmError
                            End If
                        End If
                    Else
                        lblErrorMsg.Text = "La cantidad tiene que ser un valor positivo mayor a cero"
                        Me.ActiveForm = Me.frmError
                    End If
                Else
                    lblErrorMsg.Text = "La cantidad tiene que ser un valor númerico"
                    Me.ActiveForm = Me.frmError
                End If
            Else
                lblErrorMsg.Text = "No ha indicado la cantidad"
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        _VariablesRF = Nothing

    End Sub

    ''' <summary>
    ''' Ends weighing before the total reaches the system quantity by routing to supervisor
    ''' approval. The running total stays in storage for cmdAceptarPsw_Click to compare and turn
    ''' into a write-off question.
    ''' </summary>
    Public Sub cmdCierraCargaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtPasswordSup As TextBox = CType(Me.PanelPswSupervisor.Content.FindControl("txtPasswordSup"), TextBox)
        Dim txtIDUsuarioSup As TextBox = CType(Me.PanelPswSupervisor.Content.FindControl("txtIDUsuarioSup"), TextBox)
        Dim _VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolCantidadProducto", _URLActual, lblErrorMsg.Text) = True Then
            lblErrorMsg.Text = "Existen diferencia entre lo surtido y lo que se especifica en la carga para el producto "
            lblErrorMsg.Text = lblErrorMsg.Text & _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
            lblErrorMsg.Text = lblErrorMsg.Text & ". Se requiere la presencia del supervisor para confirmar"
            txtPasswordSup.Text = Nothing
            txtIDUsuarioSup.Text = Nothing
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmPswSupervisor")
            Me.ActiveForm = Me.frmError
        Else
            Me.ActiveForm = Me.frmError
        End If

    End Sub

    ''' <summary>
    ''' A matching scan moves the resume point to quantity entry; any failure shows the message
    ''' _ValidaProducto wrote.
    ''' </summary>
    Public Sub cmdAceptaValProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmValidaProducto", _URLActual, lblErrorMsg.Text) = True Then
            If _ValidaProducto() Then
                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
                _ActivafrmSolCantidadProducto()
            Else
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling the scan releases the label; if the release fails, the operator returns to the
    ''' scan form.
    ''' </summary>
    Public Sub cmdCancelaValProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(Me.User.Identity.Name, "frmValidaProducto", _URLActual, lblErrorMsg.Text) = True Then
            _CancelaCargaEtiqueta("frmValidaProducto")
        Else
            Me.ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' Declining the write-off drops any supervisor approval and returns to quantity entry for a
    ''' new count.
    ''' </summary>
    Public Sub cmdCancelaAjuste_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmConfirmaAjuste", _URLActual, lblErrorMsg.Text) = True Then
            _VariablesRF.Elimina(Me.User.Identity.Name, "EsSupervisor")
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
            _ActivafrmSolCantidadProducto()
        Else
            Me.ActiveForm = Me.frmError
        End If

        _VariablesRF = Nothing

    End Sub

    ''' <summary>
    ''' Accepts the shortage. Count-only products register the stored CantidadUsuario directly.
    ''' Weighed products register the stored total, first asking which outgoing document to charge
    ''' when the total is positive and more than one document is returned. A total of zero registers
    ''' zero without that step.
    ''' </summary>
    Public Sub cmdAceptaAjuste_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(Me.User.Identity.Name, "frmConfirmaAjuste", _URLActual, lblErrorMsg.Text) = True Then
            _DatosCarga.ConPeso = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "ConPeso")

            'Para los productos que no tienen peso, el aceptar te debe enviar a la siguiente forma

            If _DatosCarga.ConPeso = "NO" Then
                _DatosCarga.CantidadUsuario = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadUsuario"), Double)
                _RegistraCargaProducto()
            Else
                _DatosCarga.CantidadTotal = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadTotal"), Double)
                ' Si cantidad total es mayor que cero, entonces se manda a la forma de seleccion de documentos de salida
                If _DatosCarga.CantidadTotal > 0 Then
                    'Si es multidocto, primero seleccionar de cuales documentos se va a cargar
                    If _ValidaSeleccionDocto() <> 0 Then
                        _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaDocto")
                        _ActivafrmSeleccionaDocto()
                    Else
                        _DatosCarga.CantidadUsuario = _DatosCarga.CantidadTotal
                        _RegistraCargaProducto()
                    End If

                Else
                    _DatosCarga.CantidadUsuario = _DatosCarga.CantidadTotal
                    _RegistraCargaProducto()
                End If

            End If
        Else
            Me.ActiveForm = Me.frmError
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Checks the supervisor ID and password against the stored warehouse and company. For
    ''' count-only products, approval is stored as EsSupervisor "SI" with the supervisor ID and
    ''' quantity entry reopens, so the next confirmed count takes the supervised branch. For weighed
    ''' products, the stored total is compared with the system quantity to report a surplus or ask
    ''' for a write-off.
    ''' </summary>
    Public Sub cmdAceptarPsw_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtPasswordSup As TextBox = CType(Me.PanelPswSupervisor.Content.FindControl("txtPasswordSup"), TextBox)
        Dim txtIDUsuarioSup As TextBox = CType(Me.PanelPswSupervisor.Content.FindControl("txtIDUsuarioSup"), TextBox)
        Dim lblPreguntaConfirmacion As Label = CType(Me.PanelConfirmaAjuste.Content.FindControl("lblPreguntaConfirmacion"), Label)

        Dim _VariablesRF As New VariablesRF_Class
        Dim _UsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim _nDiferencia As Double

        If ValidaFormaRF(Me.User.Identity.Name, "frmPswSupervisor", _URLActual, lblErrorMsg.Text) = True Then
            ' Both fields are trimmed before the emptiness test and before validation, so spaces
            ' alone count as missing.
            If Not Trim(txtIDUsuarioSup.Text) = Nothing Then
                If Not Trim(txtPasswordSup.Text) = Nothing Then
                    _DatosCarga.IDBodega = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"), Long)
                    _DatosCarga.IDCompania = CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"), Long)

                    If _UsuarioBodegaCompania.ValidaSupervisor(Trim(txtIDUsuarioSup.Text), _DatosCarga.IDBodega, _DatosCarga.IDCompania, Trim(txtPasswordSup.Text)) = True Then

                        _DatosCarga.ConPeso = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "ConPeso")

                        If _DatosCarga.ConPeso = "NO" Then
                            _VariablesRF.Escribe(Me.User.Identity.Name, "EsSupervisor", "SI")
                            _VariablesRF.Escribe(Me.User.Identity.Name, "IDUsuarioSup", Trim(txtIDUsuarioSup.Text))
                            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
                            _ActivafrmSolCantidadProducto()
                        Else
                            _DatosCarga.CantidadTotal = Math.Round(CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadTotal"), Double), nDECIMALES)
                            _DatosCarga.CantidadSistema = Math.Round(CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadSistema"), Double), nDECIMALES)

                            ' Example: with system 10, a total of 12 reports 2 units to return and
                            ' restarts weighing from "0". A total of 7 stores 3 as "CantidadMerma"
                            ' for olDoctos_command and asks the write-off question.
                            If _DatosCarga.CantidadTotal > _DatosCarga.CantidadSistema Then
                                _nDiferencia = _DatosCarga.CantidadTotal - _DatosCarga.CantidadSistema
                                lblErrorMsg.Text = "Debe regresar al almacén " & _nDiferencia.ToString & " Unidades del producto "
                                lblErrorMsg.Text = lblErrorMsg.Text & _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
                                lblErrorMsg.Text = lblErrorMsg.Text & " y realizar la validación nuevamente"
                                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
                                _VariablesRF.Escribe(Me.User.Identity.Name, "CantidadTotal", "0")
                                Me.ActiveForm = Me.frmError
                            ElseIf _DatosCarga.CantidadTotal < _DatosCarga.CantidadSistema Then
                                _nDiferencia = _DatosCarga.CantidadSistema - _DatosCarga.CantidadTotal
                                _VariablesRF.Escribe(Me.User.Identity.Name, "CantidadMerma", _nDiferencia.ToString)
                                lblPreguntaConfirmacion.Text = "Faltan " & _nDiferencia.ToString & " unidades para el producto "
                                lblPreguntaConfirmacion.Text = lblPreguntaConfirmacion.Text & _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
                                lblPreguntaConfirmacion.Text = lblPreguntaConfirmacion.Text & " ¿Desea realizar el ajuste y registrar la perdida o merma?"
                                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaAjuste")
                                Me.ActiveForm = Me.frmConfirmaAjuste
                            End If
                        End If
                    Else
                        lblErrorMsg.Text = _UsuarioBodegaCompania.ErrorStr
                        Me.ActiveForm = Me.frmError
                    End If
                Else
                    lblErrorMsg.Text = "No ha indicado el password"
                    Me.ActiveForm = Me.frmError
                End If
            Else
                lblErrorMsg.Text = "No ha indicado el ID del usuario supervisor"
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If
        _UsuarioBodegaCompania = Nothing
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Second count entry for count-only products. The retyped value must equal the first entry
    ''' stored as "CantidadUsuario"; a mismatch clears approval and returns to quantity entry. On a
    ''' match, an unapproved operator is sent to supervisor approval. An approved one gets the
    ''' return-surplus message when over the system quantity, or the write-off question when under.
    ''' </summary>
    Public Sub cmdAceptaConfirmaCantidad_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblProductoID As Label = CType(Me.PanelSolCantidadProducto.Content.FindControl("lblProductoID"), Label)
        Dim lblProductoDesc As Label = CType(Me.PanelSolCantidadProducto.Content.FindControl("lblProductoDesc"), Label)
        Dim txtCantidad As TextBox = CType(Me.PanelSolCantidadProducto.Content.FindControl("txtCantidad"), TextBox)
        Dim txtConfirmaCantidad As TextBox = CType(Me.PanelConfirmaCantidad.Content.FindControl("txtConfirmaCantidad"), TextBox)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim lblPreguntaConfirmacion As Label = CType(Me.PanelConfirmaAjuste.Content.FindControl("lblPreguntaConfirmacion"), Label)
        Dim txtPasswordSup As TextBox = CType(Me.PanelPswSupervisor.Content.FindControl("txtPasswordSup"), TextBox)
        Dim txtIDUsuarioSup As TextBox = CType(Me.PanelPswSupervisor.Content.FindControl("txtIDUsuarioSup"), TextBox)

        Dim _CargaCamion As New CargaCamion_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _nDiferencia As Double


        If ValidaFormaRF(Me.User.Identity.Name, "frmConfirmaCantidad", _URLActual, lblErrorMsg.Text) = True Then
            If Not Trim(txtConfirmaCantidad.Text) = Nothing Then
                If IsNumeric(Trim(txtConfirmaCantidad.Text)) Then
                    ' Zero is allowed, so a product with nothing loaded can be confirmed and then
                    ' written off as a full shortage.
                    If CType(txtConfirmaCantidad.Text, Double) >= 0 Then
                        '---------------------------------------------------------------------------------
                        ' Leer los valores de cantidad del sistema y cantidad de usuario para verificar
                        ' si se debe mandar pedir el password o ingresar mas cantidad o bien
                        ' si hay merma, para que realice la merma
                        '----------------------------------------------------------------------------------
                        _DatosCarga.CantidadSistema = Math.Round(CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadSistema"), Double), nDECIMALES)
                        _DatosCarga.CantidadUsuario = Math.Round(CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadUsuario"), Double), nDECIMALES)
                        _DatosCarga.CantidadUsuario2 = Math.Round(CType(txtConfirmaCantidad.Text, Double), nDECIMALES)

                        ' Both values are rounded to nDECIMALES places before the comparison, so
                        ' "5" and "5.0" count as the same entry.
                        If _DatosCarga.CantidadUsuario = _DatosCarga.CantidadUsuario2 Then
                            _ObtieneDatosProceso(_VariablesRF)

                            _DatosCarga.EsSupervisor = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "EsSupervisor")
                            ' Example: system 10 and two entries of 8. Without approval this goes
                            ' to the supervisor; with approval it asks whether to write off 2
                            ' units.
                            If _DatosCarga.EsSupervisor = "SI" Then
                                If _DatosCarga.CantidadUsuario > _DatosCarga.CantidadSistema Then
                                    _nDiferencia = _DatosCarga.CantidadUsuario - _DatosCarga.CantidadSistema
                                    lblErrorMsg.Text = "Debe regresar al almacén " & _nDiferencia.ToString & " Unidades del producto "
                                    lblErrorMsg.Text = lblErrorMsg.Text & _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
                                    lblErrorMsg.Text = lblErrorMsg.Text & " y realizar la validación nuevamente"

                                    _VariablesRF.Elimina(Me.User.Identity.Name, "EsSupervisor")
                                    lblProductoID.Text = _DatosCarga.IDProducto
                                    lblProductoDesc.Text = _DatosCarga.NombreProducto
                                    txtCantidad.Text = Nothing
                                    _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolCantidadProducto")

                                    Me.ActiveForm = Me.frmError
                                ElseIf _DatosCarga.CantidadUsuario < _DatosCarga.CantidadSistema Then
                                    _nDiferencia = _DatosCarga.CantidadSistema - _DatosCarga.CantidadUsuario
                                    lblPreguntaConfirmacion.Text = "Faltan " & _nDiferencia.ToString & " unidades para el producto "
                                    lblPreguntaConfirmacion.Text = lblPreguntaConfirmacion.Text & _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
                                    lblPreguntaConfirmacion.Text = lblPreguntaConfirmacion.Text & " ¿Desea realizar el ajuste y registrar la perdida o merma?"

                                    _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaAjuste")
                                    Me.ActiveForm = Me.frmConfirmaAjuste
                                End If
                            Else
                                lblErrorMsg.Text = "Existen diferencia entre lo surtido y lo que se especifica en la carga para el producto "
                                lblErrorMsg.Text = lblErrorMsg.Text & _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
                                lblErrorMsg.Text = lblErrorMsg.Text & ". Se requiere la presencia del supervisor para confirmar"
                                txtPasswordSup.Text = Nothing
                                txtIDUsuarioSup.Text = Nothing
                                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmPswSupervisor")
                                Me.ActiveForm = Me.frmError
                            End If
                        Else
                            _ObtieneDatosProceso(_VariablesRF)
                            lblErrorMsg.Text = "Las cantidades no coinciden, verificar nuevamente el producto"
                            _VariablesRF.Elimina(Me.User.Identity.Name, "EsSupervisor")
                            lblProductoID.Text = _DatosCarga.IDProducto
                            lblProductoDesc.Text = _DatosCarga.NombreProducto
                            txtCantidad.Text = Nothing
                            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
                            Me.ActiveForm = Me.frmError
                        End If
                    Else
                        lblErrorMsg.Text = "La cantidad debe ser un valor positivo o cero"
                        Me.ActiveForm = Me.frmError
                    End If
                Else
                    lblErrorMsg.Text = "La cantidad tiene que ser un valor númerico"
                    Me.ActiveForm = Me.frmError
                End If
            Else
                lblErrorMsg.Text = "No ha indicado la cantidad"
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling confirmation releases the label in the same way as cancelling quantity entry.
    ''' </summary>
    Public Sub cmdCancelaConfirmaCantidad_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(Me.User.Identity.Name, "frmConfirmaCantidad", _URLActual, lblErrorMsg.Text) = True Then
            _CancelaCargaEtiqueta("frmConfirmaCantidad")
        Else
            Me.ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' First count entry. A value equal to the system quantity after rounding registers at once.
    ''' Any other value is stored as "CantidadUsuario" and must be retyped on frmConfirmaCantidad
    ''' before the difference is handled.
    ''' </summary>
    Public Sub cmdAceptaCantidadProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtCantidad As TextBox = CType(Me.PanelSolCantidadProducto.Content.FindControl("txtCantidad"), TextBox)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim _CargaCamion As New CargaCamion_Class
        Dim _VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolCantidadProducto", _URLActual, lblErrorMsg.Text) = True Then
            If Not Trim(txtCantidad.Text) = Nothing Then
                If IsNumeric(Trim(txtCantidad.Text)) Then
                    If CType(txtCantidad.Text, Double) >= 0 Then

                        _DatosCarga.CantidadSistema = Math.Round(CType(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadSistema"), Double), nDECIMALES)
                        _DatosCarga.CantidadUsuario = Math.Round(CType(txtCantidad.Text, Double), nDECIMALES)
                        If _DatosCarga.CantidadUsuario = _DatosCarga.CantidadSistema Then
                            _RegistraCargaProducto()
                        Else
                            ' The trimmed text is stored rather than the rounded number; the
                            ' confirmation handler rounds it again when reading.
                            _VariablesRF.Escribe(Me.User.Identity.Name, "CantidadUsuario", Trim(txtCantidad.Text))
                            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaCantidad")
                            _ActivafrmConfirmaCantidad()
                        End If

                    Else
                        lblErrorMsg.Text = "La cantidad tiene que ser un valor positivo o cero"
                        Me.ActiveForm = Me.frmError
                    End If
                Else
                    lblErrorMsg.Text = "La cantidad tiene que ser un valor númerico"
                    Me.ActiveForm = Me.frmError
                End If
            Else
                lblErrorMsg.Text = "No ha indicado la cantidad"
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling quantity entry releases the reserved label and, on success, leaves for the menu.
    ''' </summary>
    Public Sub cmdCancelaCantidadProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolCantidadProducto", _URLActual, lblErrorMsg.Text) = True Then
            _CancelaCargaEtiqueta("frmSolCantidadProducto")
        Else
            Me.ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' Validates the scanned label and refuses it when a stored variable already holds it as
    ''' "EtiquetaMaestra". It then reserves it with ApartaEtiqueta, stores it for this user and
    ''' loads its first product. _IDRenglon marks the last step reached, so an unexpected exception
    ''' reports that step number along with its message.
    ''' </summary>
    Public Sub cmdAceptaEtiquetaM_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtEtiquetaM As TextBox = CType(Me.PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM"), TextBox)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim _CargaCamion As New CargaCamion_Class
        Dim _VariablesRF As New VariablesRF_Class

        Dim _IDRenglon As String = "0"
        Try
            _IDRenglon = "1"
            If ValidaFormaRF(Me.User.Identity.Name, "frmSolEtiquetaMaestra", _URLActual, lblErrorMsg.Text) = True Then
                _IDRenglon = "2"
                If _ValidaEtiquetaCarga() Then
                    _IDRenglon = "3"
                    ' NombreVariable and Valor set the condition that CuentaPorCondicion counts.
                    ' Any non-zero count is reported as the label being in use by another user or
                    ' process.
                    _VariablesRF.NombreVariable = "EtiquetaMaestra"
                    _IDRenglon = "4"
                    _VariablesRF.Valor = Trim(txtEtiquetaM.Text)
                    _IDRenglon = "5"
                    If _VariablesRF.CuentaPorCondicion(VariablesRF_Class.OpcionCuenta.CuentaPorVariableyValor) = 0 Then
                        ' Apartar la etiqueta 
                        _IDRenglon = "6"
                        ' The reservation uses _DatosCarga.EtiquetaMaestra, which
                        ' _ValidaEtiquetaCarga set to the trimmed label earlier in this request.
                        _CargaCamion.ApartaEtiqueta(_DatosCarga.EtiquetaMaestra, Me.User.Identity.Name)
                        _IDRenglon = "7"
                        If Not _CargaCamion.Err Then
                            _IDRenglon = "8"
                            ' The label is stored for this user only after the reservation
                            ' succeeds.
                            _VariablesRF.Escribe(Me.User.Identity.Name, "EtiquetaMaestra", Trim(txtEtiquetaM.Text))
                            _IDRenglon = "9"
                            _ObtieneProductoCargar()
                            _IDRenglon = "10"
                        Else
                            _IDRenglon = "11"
                            ' Carriage returns in the error text become spaces before display.
                            lblErrorMsg.Text = _CargaCamion.ErrorStr.Replace(Chr(13), " ")
                            _IDRenglon = "12"
                            Me.ActiveForm = Me.frmError
                            _IDRenglon = "13"
                        End If
                    Else
                        _IDRenglon = "14"
                        lblErrorMsg.Text = "La etiqueta se encuentra en uso por otro usuario u otro proceso"
                        _IDRenglon = "15"
                        Me.ActiveForm = Me.frmError
                        _IDRenglon = "16"
                    End If
                Else
                    _IDRenglon = "17"
                    Me.ActiveForm = Me.frmError
                End If
            Else
                _IDRenglon = "18"
                Me.ActiveForm = Me.frmError
            End If
        Catch excep As Exception
            lblErrorMsg.Text = "Reglon: " & _IDRenglon & " Error: " & excep.Message
            Me.ActiveForm = Me.frmError
        End Try
        _CargaCamion = Nothing
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling at label entry clears the operator's state through _goBack without calling
    ''' LiberaEtiqueta.
    ''' </summary>
    Public Sub cmdCancelaEtiquetaM_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolEtiquetaMaestra", _URLActual, lblErrorMsg.Text) = True Then
            _goBack()
        Else
            Me.ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' A valid dock moves the resume point to label entry before that form is shown.
    ''' </summary>
    Public Sub cmdAceptaAnden_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolicitaAnden", _URLActual, lblErrorMsg.Text) = True Then
            If _ValidaAndenPlacas() Then
                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolEtiquetaMaestra")
                _ActivafrmSolEtiquetaMaestra()
            Else
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling at dock entry clears the operator's state and returns to the loading menu.
    ''' </summary>
    Public Sub cmdCancelaAnden_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolicitaAnden", _URLActual, lblErrorMsg.Text) = True Then
            _goBack()
        Else
            Me.ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' Accepting on the shared error screen resumes the form that the failing step stored as
    ''' "FormaActual".
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub

    ''' <summary>
    ''' Users without access return to the loading submenu; no stored state is cleared here.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Carga")
    End Sub

#End Region

    ''' <summary>
    ''' On the first request only, it checks access and redirects when the stored URL names another
    ''' page. It then records this page as the URL and resumes the stored form, or starts at dock
    ''' entry when none is stored and usuarioBodegaRF accepts the user. Postbacks skip this block
    ''' and leave screen changes to the command handlers. The style is applied to the active form on
    ''' every request.
    ''' </summary>
    Public Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim lblMsgAcceso As Label = CType(Me.PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)

        Dim _VariablesRF As New VariablesRF_Class

        '---------------------------------------------------------------------------------
        'Creación de elementos
        '---------------------------------------------------------------------------------
        cmdSelDocto = New ObjectListCommand("Seleccionar", "Seleccionar")

        'Forma inicial, la captura del anden

        If Not Page.IsPostBack Then
            '---------------------------------------------------------------------
            ' Validar que el usuario tenga permisos de acceso a la página web
            '---------------------------------------------------------------------
            If ValidaPermisosRF(Me.User.Identity.Name, CType(Me.Session("Rol"), Integer), 1, 8, 26, 5, _URLActual, lblMsgAcceso.Text) = True Then

                Dim sUrl As String

                sUrl = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")

                ' When the stored URL differs from this page, the request is redirected, with the
                ' target read from _VariablesRF.Valor.
                If Not sUrl = Nothing Then
                    If Not sUrl = _URLActual Then
                        RedirectToMobilePage(_VariablesRF.Valor)
                    End If
                End If

                _VariablesRF.Escribe(Me.User.Identity.Name, "URL", _URLActual)
                ' An Err result means no resume point is stored, so the flow starts fresh.
                _VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                If _VariablesRF.Err = False Then
                    _ActivaForma(_VariablesRF.Valor)
                Else
                    If usuarioBodegaRF(Me.User.Identity.Name, Me.Session("Rol"), lblErrorMsg.Text) = False Then
                        ' With "Menu" as the resume point, accepting the error message leaves
                        ' through _goBack.
                        _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        Me.ActiveForm = Me.frmError
                    Else
                        _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaAnden")
                        _ActivafrmSolicitaAnden()
                    End If
                End If
            Else
                Me.ActiveForm = Me.frmNoAcceso
            End If
        End If

        _VariablesRF = Nothing
        ' Styling runs after any form switch, so it applies to whichever form ends up active.
        AsignaEstiloRF(Me.ActiveForm)
    End Sub

    ''' <summary>
    ''' When the posted view state can no longer be restored, the operator is sent to the timeout
    ''' page instead of the postback being processed.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
