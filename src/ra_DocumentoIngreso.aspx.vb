' Drives a step-by-step mobile receiving wizard that registers an inbound document one pallet line
' at a time: choose the ingress type, give or generate the document number, name the origin, scan
' a pallet, confirm its quantity, review, then save the line and loop back for the next pallet.
' Progress lives in a per-user variable store keyed by User.Identity.Name rather than in view
' state. The key "FormaActual" records the current step, and "URL" records the page that owns the
' process. Every button handler first checks those keys with _ValidaForma, and the _Activa*
' methods clear later-step keys before showing their form. The header record is created only once,
' when the first line is accepted, and the "GeneraEncabezado" flag guards that.
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.MobileControls


Public Class ra_DocumentoIngreso
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Each wizard step pairs a Form, which becomes ActiveForm, with a Panel whose controls are
    ''' fetched by name through Content.FindControl. A missing or renamed control in the markup
    ''' makes those lookups return Nothing.
    ''' </summary>
    Protected WithEvents Devicespecific2 As Global.System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSolTipoIngreso As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSolTipoIngreso As Global.System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific7 As Global.System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSolDocumentoIngreso As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSolDocumentoIngreso As Global.System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific3 As Global.System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSolOrigen As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents Devicespecific6 As Global.System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSolProducto As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents Devicespecific8 As Global.System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSolCantidad As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSolCantidad As Global.System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific10 As Global.System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific1 As Global.System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelResumenPartida As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents frmResumenPartida As Global.System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific4 As Global.System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelError As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents frmError As Global.System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific5 As Global.System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelNoAcceso As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNoAcceso As Global.System.Web.UI.MobileControls.Form
    Protected WithEvents StyleSheet1 As Global.System.Web.UI.MobileControls.StyleSheet
    Protected WithEvents PanelSolLote As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents Devicespecific9 As Global.System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Panel1 As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSolOrigen As Global.System.Web.UI.MobileControls.Form
    Protected WithEvents PanelSolConjunto As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSolConjunto As Global.System.Web.UI.MobileControls.Form

    ''' <summary>
    ''' Built again in Page_Load on every request, then attached to the type list by addCommand, so
    ''' the command exists whenever the list shows item commands.
    ''' </summary>
    Public cmdSelTipoIngreso As ObjectListCommand
    ''' <summary>
    ''' _Err and _ErrorStr carry the outcome of SecuenciaDoctoIngreso, _ValidaOrigen and
    ''' _ValoresGenerales back to the caller. Callers must read them right after the call, because
    ''' the next helper overwrites them and the page instance does not outlive the request.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String


#Region " Metodos Generador por WebForm "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs at Init and only calls the designer routine, which is empty here.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    'FUNCION PARA OBTENER EL NUMERO DE DOCUMENTO DE INGRESO
    Private Function SecuenciaDoctoIngreso(ByVal _idBodega As Integer, ByVal _idCompania As Integer) As String
        ' The sequence object is scoped by warehouse and company, so numbers are generated per
        ' warehouse and company pair.
        Dim _objSecuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoIngreso)
        Dim _Secuencia As String

        _objSecuencia.IDBodega = _idBodega
        _objSecuencia.IDCompania = _idCompania
        _Secuencia = _objSecuencia.GeneraSecuencia()

        ' The function can return only the string, so success or failure is reported through the
        ' page fields. _ValidaDocumentoIngreso tests _Err immediately after the call.
        If _objSecuencia.Err Then
            _Err = True
            _ErrorStr = _objSecuencia.ErrorStr
        Else
            _Err = False
            _ErrorStr = Nothing
        End If

        _objSecuencia = Nothing

        Return _Secuencia
    End Function

    ''' <summary>
    ''' Builds the document header from values that earlier steps stored: the type and condition
    ''' from the type step, the number and reference from the document step, the origin from the
    ''' origin step, and the warehouse and company from Page_Load. It returns True only when Agrega
    ''' reports no error; otherwise it puts the ErrorStr on the error label for frmError.
    ''' </summary>
    Private Function _AltaEncabezado() As Boolean
        Dim _msgError As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim _objVariablesRF As New VariablesRF_Class
        Dim _objDocumentoIngreso As New DocumentoIngreso_Class
        Dim _flagAgrega As Boolean = False


        '-------------------------->
        _objDocumentoIngreso.IDDocumentoIngreso = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDDocumentoIngreso")
        _objDocumentoIngreso.DocumentoReferencia = _objVariablesRF.ObtieneValor(User.Identity.Name, "DocumentoReferencia")
        _objDocumentoIngreso.IDBodega = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
        _objDocumentoIngreso.IDCompania = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDCompania")
        _objDocumentoIngreso.IDCondicionIngreso = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDCondicionIngreso")
        _objDocumentoIngreso.IDTipoIngreso = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDTipoIngreso")
        _objDocumentoIngreso.IDOrigen = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDOrigen")

        ' The start and document dates both take the current moment, and the end date takes the
        ' moment one day later. Each value passes through General_Module.ConvierteFecha twice
        ' before assignment.
        _objDocumentoIngreso.FechaDocumento = General_Module.ConvierteFecha(General_Module.ConvierteFecha(Now()))
        _objDocumentoIngreso.FechaInicio = General_Module.ConvierteFecha(General_Module.ConvierteFecha(Now()))
        _objDocumentoIngreso.FechaFin = General_Module.ConvierteFecha(General_Module.ConvierteFecha(Now().AddDays(1)))

        ' Every header created here gets these same two fixed values.
        _objDocumentoIngreso.IDProcedencia = 2
        _objDocumentoIngreso.IDEstadoIngreso = 1

        _objDocumentoIngreso.Agrega()

        If Not _objDocumentoIngreso.Err Then
            _flagAgrega = True
        Else
            _msgError.Text = _objDocumentoIngreso.ErrorStr
        End If

        _objVariablesRF = Nothing
        _objDocumentoIngreso = Nothing

        Return _flagAgrega
    End Function

    Private Function _AltaDetalle() As Boolean
        Dim _msgError As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim _objVariablesRF As New VariablesRF_Class
        Dim _objDetalleIngreso As New DetalleIngreso_Class
        Dim _flagAgrega As Boolean = False

        Dim _idDestino As String = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDDestino")
        ' The destination name is resolved here so that both id and name can be packed into Nota1
        ' below.
        Dim _nombreDestino As String = Destino_Class.readIndex(_idDestino)

        '-------------------------->
        _objDetalleIngreso.IDDocumentoIngreso = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDDocumentoIngreso")
        _objDetalleIngreso.IDCompania = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDCompania")
        _objDetalleIngreso.IDDetalleIngreso = CLng(_objVariablesRF.ObtieneValor(User.Identity.Name, "IDDetalleIngreso")) + 1
        _objDetalleIngreso.IDProducto = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDProducto")
        ' The requested quantity recorded on the line is the amount the user confirmed
        ' (CantidadIngresada), not the pallet's maximum (CantidadRequerida).
        _objDetalleIngreso.CantidadPedida = _objVariablesRF.ObtieneValor(User.Identity.Name, "CantidadIngresada")
        _objDetalleIngreso.LoteProveedor = _objVariablesRF.ObtieneValor(User.Identity.Name, "LoteProveedor")
        _objDetalleIngreso.LoteFabricante = _objVariablesRF.ObtieneValor(User.Identity.Name, "LoteFabricante")
        ' Nota1 stores the destination as "id|name". Nota2 stores the pallet id, and
        ' cmdAceptaConjunto searches DetalleIngreso.Nota2 to refuse a pallet already captured on
        ' the same document.
        _objDetalleIngreso.Nota1 = _idDestino & "|" & _nombreDestino
        _objDetalleIngreso.Nota2 = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto")
        _objDetalleIngreso.IDEstadoIngreso = 1

        _objDetalleIngreso.Agrega()

        If Not _objDetalleIngreso.Err Then
            _flagAgrega = True
            _objVariablesRF.Escribe(User.Identity.Name, "IDDetalleIngreso", CStr(_objDetalleIngreso.IDDetalleIngreso))
        Else
            _msgError.Text = _objDetalleIngreso.ErrorStr
        End If

        _objVariablesRF = Nothing
        _objDetalleIngreso = Nothing

        Return _flagAgrega
    End Function

    ''' <summary>
    ''' Saves one line and creates the header first when "GeneraEncabezado" is not "SI". If the
    ''' header insert fails, no detail is attempted. If the header succeeds but the detail fails,
    ''' the flag is already "SI", so a retry inserts only the detail. _IniciaVariables never clears
    ''' the flag; only the per-user wipe in _goBack or _MenuPrincipal does.
    ''' </summary>
    Private Function _ValidaPartida() As Boolean
        Dim _objVariablesRF As New VariablesRF_Class
        Dim _flagValida As Boolean

        If _objVariablesRF.ObtieneValor(User.Identity.Name, "GeneraEncabezado") <> "SI" Then
            If _AltaEncabezado() Then
                _objVariablesRF.Escribe(User.Identity.Name, "GeneraEncabezado", "SI")
                _flagValida = True
            Else
                _flagValida = False
            End If
        Else
            _flagValida = True
        End If

        If _flagValida Then
            If _AltaDetalle() Then
                _flagValida = True

            Else
                _flagValida = False
            End If
        End If

        Return _flagValida
    End Function

    ''' <summary>
    ''' Accepts the quantity text only when it is non-empty and IsNumeric accepts it, so "12.5"
    ''' passes and "abc" does not. Each failure writes its own message to the error label and
    ''' returns False. The upper bound is checked by the caller, cmdAceptaCantidad.
    ''' </summary>
    Private Function _ValidaCantidad() As Boolean
        Dim _cantidadRequerida As TextBox = Me.PanelSolCantidad.Content.FindControl("txtCantidadRequerida")
        Dim _msgError As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim _flagValida As Boolean = False

        'SE DEBE CUMPLIR LAS SIGUIENTES DOS CONDICIONES PARA CONTINUAR CON EL PROCESO
        '1.- CANTIDAD DEBE DE SER DIFERENTE DE NOTHING
        '2.- CANTIDAD DEBE DE SER NUMERICA

        If _cantidadRequerida.Text <> Nothing Then
            If IsNumeric(_cantidadRequerida.Text) Then
                _flagValida = True

            Else
                _msgError.Text = "La Cantidad Requerida debe de ser numerica."
            End If

        Else
            _msgError.Text = "Debe de proporcionar la cantidad requerida."
        End If

        Return _flagValida
    End Function

    ''' <summary>
    ''' Checks the product code typed in the product panel against the company's catalog. On success
    ''' the textbox is rewritten with the code returned by ValidaProducto.
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim _idProducto As TextBox = Me.PanelSolProducto.Content.FindControl("txtIDProducto")
        Dim _msgError As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim _objProducto As New Producto_Class
        Dim _objVariablesRF As New VariablesRF_Class

        Dim _flagIDProducto As Boolean
        Dim _idProductoStr As String
        Dim _IDCompania As Long
        Dim _flagNombreProducto As Boolean

        _IDCompania = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDCompania")

        If _objProducto.ValidaProducto(_IDCompania, _idProducto.Text, _idProductoStr, _flagNombreProducto) Then
            _flagIDProducto = True
            _idProducto.Text = _idProductoStr
        Else
            _flagIDProducto = False
            _msgError.Text = "El código de producto no exiten dentro del catálogo de productos"
        End If

        _objVariablesRF = Nothing

        Return _flagIDProducto
    End Function

    ''' <summary>
    ''' Same catalog check as the overload above, but on a string argument. The ByRef value is
    ''' replaced with the returned code only when validation succeeds.
    ''' </summary>
    Private Function _ValidaProducto(ByRef _idProducto As String) As Boolean
        Dim _msgError As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim _objProducto As New Producto_Class
        Dim _objVariablesRF As New VariablesRF_Class

        Dim _flagIDProducto As Boolean
        Dim _idProductoStr As String = Nothing
        Dim _IDCompania As Long
        Dim _flagNombreProducto As Boolean

        _IDCompania = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDCompania")

        If _objProducto.ValidaProducto(_IDCompania, _idProducto, _idProductoStr, _flagNombreProducto) Then
            _flagIDProducto = True
            _idProducto = _idProductoStr
        Else
            _flagIDProducto = False
            _msgError.Text = "El código de producto no exiten dentro del catálogo de productos"
        End If

        _objVariablesRF = Nothing

        Return _flagIDProducto
    End Function

    ''' <summary>
    ''' The origin counts as valid when SeleccionaProceso leaves Err unset. On failure the error
    ''' text goes to both _ErrorStr and the error label, and _Err is always refreshed before
    ''' returning.
    ''' </summary>
    Private Function _ValidaOrigen(ByVal _idOrigen As String) As Boolean
        Dim _msgError As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim _objOrigen As New Origen_Class
        Dim _flagValida As Boolean = False

        'ESTO ES PARA VERIFICAR QUE EXITA EL ORIGEN 
        _objOrigen.IDOrigen = _idOrigen
        _objOrigen.SeleccionaProceso()

        If Not _objOrigen.Err Then
            _flagValida = True
        Else
            _flagValida = False
            _ErrorStr = _objOrigen.ErrorStr
            _msgError.Text = _objOrigen.ErrorStr
        End If

        _Err = _objOrigen.Err
        _objOrigen = Nothing

        Return _flagValida
    End Function

    ''' <summary>
    ''' When a number is typed, it is accepted only if no document with that key exists. When the
    ''' field is blank, a number is drawn from the sequence and written into the textbox, so
    ''' cmdAceptaDocumentoIngreso stores the generated number by reading the same textbox.
    ''' </summary>
    Private Function _ValidaDocumentoIngreso() As Boolean
        Dim _DoctoIngreso As TextBox = Me.PanelSolDocumentoIngreso.Content.FindControl("txtIDDocumentoIngreso")
        Dim _msgError As Label = Me.PanelError.Content.FindControl("lblErrorMsg")

        Dim _objVariablesRF As New VariablesRF_Class
        Dim _objDocumentoIngreso As New DocumentoIngreso_Class
        Dim _flagValida As Boolean = False

        'SE DEBEN DE SATISFACER LAS SIGUIENTES CONDICIONES
        '1 DE NO DETECTARSE EL DOCUMENTO EN EL PROCESO ACTTUAL
        '2 DE NO DEJAR NINGUN ESPACIO BLANCO EN CASO QUE SI ESTE EL TXT LIBRE


        If _DoctoIngreso.Text <> Nothing Then
            _objDocumentoIngreso.IDDocumentoIngreso = _DoctoIngreso.Text

            ' A count of zero by key means the typed document number is not yet registered.
            If _objDocumentoIngreso.CuentaPorCondicion(DocumentoIngreso_Class.TipoCuenta.PorLlave) = 0 Then
                _flagValida = True
            Else
                _msgError.Text = "El documento: " & _DoctoIngreso.Text & " ya se encuentra dado de alta en el sistema."
            End If
        Else
            ' The textbox is filled before _Err is checked, so a failed generation can leave
            ' whatever the sequence returned in the field.
            _DoctoIngreso.Text = SecuenciaDoctoIngreso(CLng(_objVariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")), CLng(_objVariablesRF.ObtieneValor(User.Identity.Name, "IDCompania")))
            If Not _Err Then
                _flagValida = True
            Else
                _msgError.Text = _ErrorStr
            End If
        End If

        _objVariablesRF = Nothing
        _objDocumentoIngreso = Nothing

        Return _flagValida
    End Function

    ''' <summary>
    ''' Loads the receiving configuration for the warehouse, company and chosen type. It stores the
    ''' initial condition and the two lot-request flags for later steps. _Err and _ErrorStr are set
    ''' on both paths so that olTipoIngreso_command can branch on _Err.
    ''' </summary>
    Private Sub _ValoresGenerales(ByVal _idTipoIngreso As Long)
        Dim _msgError As Label = Me.PanelError.Content.FindControl("lblErrorMsg")

        Dim _objVariablesRF As New VariablesRF_Class
        Dim _objConfigIngreso As New ConfiguracionIngreso_Class

        _objConfigIngreso.IDBodega = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
        _objConfigIngreso.IDCompania = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDCompania")
        _objConfigIngreso.IDTipoIngreso = _idTipoIngreso
        _objConfigIngreso.SeleccionaProceso()

        'ESTO ES PARA SABER PORQUE ESTADO INICIA EL PROCESO DE INGRESO
        If Not _objConfigIngreso.Err Then
            _objVariablesRF.Escribe(User.Identity.Name, "IDCondicionIngreso", CStr(_objConfigIngreso.IDCondicionIngreso))
            _objVariablesRF.Escribe(User.Identity.Name, "SolicitaLoteFabricante", _objConfigIngreso.SolicitaLoteFabricante)
            _objVariablesRF.Escribe(User.Identity.Name, "SolicitaLoteProveedor", _objConfigIngreso.SolicitaLoteProveedor)
        Else
            _msgError.Text = _objConfigIngreso.ErrorStr
        End If

        _Err = _objConfigIngreso.Err
        _ErrorStr = _objConfigIngreso.ErrorStr
    End Sub

    ''' <summary>
    ''' Resets state in cascade. Each step clears its own keys plus those of every later step, so a
    ''' lower TipoInicia value clears more. For example, Origen clears IDOrigen, all pallet keys and
    ''' CantidadIngresada, but keeps the type and document keys, while Cantidad clears only
    ''' CantidadIngresada. A key added to a step must also go into every broader condition below it.
    ''' IDDetalleIngreso and GeneraEncabezado are not cleared at any level.
    ''' </summary>
    Private Sub _IniciaVariables(ByVal Paso As TipoInicia)
        Dim _objVariablesRF As New VariablesRF_Class

        '-> TIPO DE INGRESO
        If Paso = TipoInicia.TipoDeIngreso Then
            _objVariablesRF.Elimina(User.Identity.Name, "IDCondicionIngreso")

            _objVariablesRF.Elimina(User.Identity.Name, "IDTipoIngreso")
            _objVariablesRF.Elimina(User.Identity.Name, "SolicitaLoteFabricante")
            _objVariablesRF.Elimina(User.Identity.Name, "SolicitaLoteProveedor")
        End If

        '-> INICIO DE PARTIDA, DOCUMENTO DE ENTRADA
        If Paso = TipoInicia.DoctoIngreso Or Paso = TipoInicia.TipoDeIngreso Then
            _objVariablesRF.Elimina(User.Identity.Name, "IDDocumentoIngreso")
            _objVariablesRF.Elimina(User.Identity.Name, "DocumentoReferencia")
        End If

        '-> ORIGEN
        If Paso = TipoInicia.Origen Or Paso = TipoInicia.DoctoIngreso Or Paso = TipoInicia.TipoDeIngreso Then
            _objVariablesRF.Elimina(User.Identity.Name, "IDOrigen")
        End If

        '-> CONJUNTO
        If Paso = TipoInicia.Conjunto Or Paso = TipoInicia.Origen Or Paso = TipoInicia.DoctoIngreso Or Paso = TipoInicia.TipoDeIngreso Then
            _objVariablesRF.Elimina(User.Identity.Name, "IDDestino")
            _objVariablesRF.Elimina(User.Identity.Name, "IDConjunto")
            _objVariablesRF.Elimina(User.Identity.Name, "IDProducto")
            _objVariablesRF.Elimina(User.Identity.Name, "CantidadRequerida")
            _objVariablesRF.Elimina(User.Identity.Name, "LoteProveedor")
            _objVariablesRF.Elimina(User.Identity.Name, "LoteFabricante")
        End If

        '-> PRODUCTO
        If Paso = TipoInicia.Cantidad Or Paso = TipoInicia.Conjunto Or Paso = TipoInicia.Origen Or Paso = TipoInicia.DoctoIngreso Or Paso = TipoInicia.TipoDeIngreso Then
            ' Only the confirmed quantity is dropped at the Cantidad level, so the pallet values
            ' that cmdAceptaConjunto writes just before activating frmSolCantidad survive that
            ' activation.
            _objVariablesRF.Elimina(User.Identity.Name, "CantidadIngresada")
        End If

        _objVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Deletes every stored variable of the user, including URL and FormaActual, so the next entry
    ''' into this page starts from the type step, and then returns to the reception submenu.
    ''' </summary>
    Private Sub _goBack()
        'boorar todas las variables
        Dim _objVariablesRF As New VariablesRF_Class
        Dim _objConfigSistema As New ConfiguracionSistema_Class

        _objVariablesRF.IDUsuario = User.Identity.Name
        _objVariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
    End Sub

    ''' <summary>
    ''' Walks the request parameter keys in order and concatenates those that start with "_ctl". It
    ''' stops after the last key, or after it has processed the "ASP.NET_SessionId" key, because the
    ''' Do…Loop While condition is tested only after each key.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim NomForm As String
        Dim i As Double
        Dim _CadenaFlujo As String

        i = 0
        Do
            NomForm = Page.Request.Params.Keys(CInt(i))
            If InStr(NomForm, "_ctl") = 1 Then
                _CadenaFlujo = _CadenaFlujo & NomForm
            End If
            i = i + 1
        Loop While i < Page.Request.Params.Count And NomForm <> "ASP.NET_SessionId"

        Return _CadenaFlujo
    End Function

    ''' <summary>
    ''' Guards against out-of-sequence posts such as a browser back button followed by a click. The
    ''' check passes only when the stored URL is this page and the stored FormaActual equals the
    ''' name of the form whose button fired. For example, with "frmSolCantidad" stored, clicking
    ''' accept on a cached frmSolOrigen fails here and shows frmError.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim _objVariablesRF As New VariablesRF_Class
        Dim _msgError As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim _flagValida As Boolean
        Const _UrlActual As String = "/LORSANIX/Radio/Ingreso/ra_DocumentoIngreso.aspx"

        If _objVariablesRF.ObtieneValor(User.Identity.Name, "URL") = _UrlActual Then
            _objVariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If _pantalla <> _objVariablesRF.Valor Then
                _msgError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                _flagValida = False
            Else
                _flagValida = True
            End If
        Else
            _msgError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _flagValida = False
        End If

        _objVariablesRF = Nothing

        Return _flagValida
    End Function

    ''' <summary>
    ''' Runs when the user acknowledges an error. If this page owns the process, the stored step is
    ''' re-activated; otherwise the user is sent to the owning page. Re-activation reruns the step's
    ''' resets: resuming frmSolConjunto clears pallet keys, while a stored "frmMenu" wipes
    ''' everything and leaves the module.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim _objVariables As New VariablesRF_Class

        Dim _UrlActual As String = _objVariables.ObtieneValor(User.Identity.Name, "URL")

        If _UrlActual = "/LORSANIX/Radio/Ingreso/ra_DocumentoIngreso.aspx" Then
            'SE DEBE DETERMINAR CUAL FUE LA ULTIMA FORMA ACTIVA
            _objVariables.SeleccionaProceso(User.Identity.Name, "FormaActual")
            _ActivaForma(_objVariables.Valor)
        Else
            'SE REDIRECCIONA A LA URL QUE CORRESPONDA CON SUS VALORES REALES
            RedirectToMobilePage(_UrlActual)
        End If

        _objVariables = Nothing
    End Sub

    ''' <summary>
    ''' Same behavior as _goBack. _ActivaForma reaches it when FormaActual holds "frmMenu", which
    ''' failure paths store so that dismissing the error exits the module.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim _objVariablesRF As New VariablesRF_Class
        Dim _objConfigSistema As New ConfiguracionSistema_Class

        _objVariablesRF.IDUsuario = User.Identity.Name
        _objVariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
    End Sub

    ''' <summary>
    ''' Starts the wizard over. It clears every step's keys, records frmSolTipoIngreso as current,
    ''' and binds the list to the ingress types configured for the stored warehouse and company.
    ''' FormaActual is written before the data load, so if the load fails, acknowledging the error
    ''' retries this same step.
    ''' </summary>
    Private Sub _ActivaTipoIngreso()
        Dim _msgError As Label = Me.PanelError.Content.FindControl("lblErrorMsg")

        Dim _olTipoIngreso As ObjectList = Me.PanelSolTipoIngreso.Content.FindControl("olTipoIngreso")
        Dim _objVariablesRF As New VariablesRF_Class
        Dim _objConfigIngreso As New ConfiguracionIngreso_Class
        Dim _dsTipoIngreso As DataSet

        _IniciaVariables(TipoInicia.TipoDeIngreso)
        _objVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolTipoIngreso")

        _objConfigIngreso.IDBodega = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
        _objConfigIngreso.IDCompania = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDCompania")

        _dsTipoIngreso = _objConfigIngreso.Selecciona()

        If Not _objConfigIngreso.Err Then
            _olTipoIngreso.DataSource = _dsTipoIngreso
            _olTipoIngreso.DataBind()
            ActiveForm = Me.frmSolTipoIngreso
        Else
            _msgError.Text = _objConfigIngreso.ErrorStr
            _ActivaForma("frmError")
        End If

        _objVariablesRF = Nothing
        If Not _dsTipoIngreso Is Nothing Then
            _dsTipoIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Both textboxes are emptied, so submitting without typing a number takes the
    ''' automatic-numbering path in _ValidaDocumentoIngreso.
    ''' </summary>
    Private Sub _ActivaDocumentoIngreso()
        Dim _idDocumentoIngreso As TextBox = Me.PanelSolDocumentoIngreso.Content.FindControl("txtIDDocumentoIngreso")
        Dim _documentoReferencia As TextBox = Me.PanelSolDocumentoIngreso.Content.FindControl("txtDocumentoReferencia")
        Dim _objVariablesRF As New VariablesRF_Class

        _IniciaVariables(TipoInicia.DoctoIngreso)
        _objVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolDocumentoIngreso")

        _idDocumentoIngreso.Text = Nothing
        _documentoReferencia.Text = Nothing

        _objVariablesRF.Elimina(User.Identity.Name, "IDDocumentoIngreso")
        _objVariablesRF.Elimina(User.Identity.Name, "DocumentoReferencia")

        ActiveForm = Me.frmSolDocumentoIngreso

    End Sub

    ''' <summary>
    ''' Shows the document number already chosen and empties the origin input. The reset at the
    ''' Origen level drops any previously stored origin and pallet data.
    ''' </summary>
    Private Sub _ActivaOrigen()
        Dim _idOrigen As TextBox = Me.PanelSolOrigen.Content.FindControl("txtIDOrigen")
        Dim _idDocumentoIngreso As Label = Me.PanelSolOrigen.Content.FindControl("lblIDDocumentoIngresoOrigen")
        Dim _objVariablesRF As New VariablesRF_Class

        _IniciaVariables(TipoInicia.Origen)
        _objVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolOrigen")

        _idDocumentoIngreso.Text = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDDocumentoIngreso")
        _idOrigen.Text = Nothing

        _objVariablesRF.Elimina(User.Identity.Name, "IDOrigen")

        ActiveForm = Me.frmSolOrigen

        _objVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Prepares the scan of the next pallet. The line counter shows the stored IDDetalleIngreso, or
    ''' "0" when none is stored. Lines are numbered consecutively from the stored value, so after
    ''' three saved lines it reads 3.
    ''' </summary>
    Private Sub _ActivaConjunto()
        Dim _idConjunto As TextBox = Me.PanelSolConjunto.Content.FindControl("txtIDConjunto")
        Dim _idDocumentoIngreso As Label = Me.PanelSolConjunto.Content.FindControl("lblIDDocumentoIngresoConjunto")
        Dim _numeroPartidas As Label = Me.PanelSolConjunto.Content.FindControl("lblNumeroPartidasConjunto")
        Dim _cmdAceptaConjunto As Command = Me.PanelSolConjunto.Content.FindControl("cmdAceptaConjunto")

        Dim _objVariablesRF As New VariablesRF_Class
        Dim _IDDetalleIngreso As String

        _IniciaVariables(TipoInicia.Conjunto)
        _objVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolConjunto")

        _idDocumentoIngreso.Text = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDDocumentoIngreso")

        _IDDetalleIngreso = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDDetalleIngreso")
        _numeroPartidas.Text = CStr(IIf(IsNothing(_IDDetalleIngreso), "0", _IDDetalleIngreso))

        _idConjunto.Text = Nothing

        ActiveForm = Me.frmSolConjunto
        _objVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Fills the confirmation screen from the values that cmdAceptaConjunto stored. Both the
    ''' maximum label and the input start at CantidadRequerida, so accepting without editing
    ''' confirms the full pallet quantity, which is the largest value cmdAceptaCantidad allows.
    ''' </summary>
    Private Sub _ActivaCantidad()
        Dim _numeroPartidas As Label = Me.PanelSolCantidad.Content.FindControl("lblNumeroPartidasCantidad")
        Dim _idDocumentoIngreso As Label = Me.PanelSolCantidad.Content.FindControl("lblIDDocumentoIngresoCantidad")
        Dim _idOrigen As Label = Me.PanelSolCantidad.Content.FindControl("lblIDOrigenCantidad")
        Dim _idProducto As Label = Me.PanelSolCantidad.Content.FindControl("lblIDProductoCantidad")
        Dim _loteFabricante As Label = Me.PanelSolCantidad.Content.FindControl("lblLoteFabricante")
        Dim _loteProveedor As Label = Me.PanelSolCantidad.Content.FindControl("lblLoteProveedor")
        Dim _lbltxtcantidadRequerida As Label = Me.PanelSolCantidad.Content.FindControl("lbltxtCantidadRequerida")
        Dim _cantidadRequerida As TextBox = Me.PanelSolCantidad.Content.FindControl("txtCantidadRequerida")

        Dim _objVariables As New VariablesRF_Class

        _IniciaVariables(TipoInicia.Cantidad)
        _objVariables.Escribe(User.Identity.Name, "FormaActual", "frmSolCantidad")

        _idDocumentoIngreso.Text = _objVariables.ObtieneValor(User.Identity.Name, "IDDocumentoIngreso")
        ' The origin is shown as its id followed by the name that Origen_Class.readIndex returns
        ' for that id.
        _idOrigen.Text = _objVariables.ObtieneValor(User.Identity.Name, "IDOrigen") & " " & Origen_Class.readIndex(_objVariables.ObtieneValor(User.Identity.Name, "IDOrigen"))
        _numeroPartidas.Text = CLng(_objVariables.ObtieneValor(User.Identity.Name, "IDDetalleIngreso"))
        _idProducto.Text = _objVariables.ObtieneValor(User.Identity.Name, "IDProducto")
        _loteFabricante.Text = _objVariables.ObtieneValor(User.Identity.Name, "LoteFabricante")
        _loteProveedor.Text = _objVariables.ObtieneValor(User.Identity.Name, "LoteProveedor")
        _lbltxtcantidadRequerida.Text = _objVariables.ObtieneValor(User.Identity.Name, "CantidadRequerida")
        _cantidadRequerida.Text = _objVariables.ObtieneValor(User.Identity.Name, "CantidadRequerida")

        ActiveForm = Me.frmSolCantidad

        _objVariables = Nothing
    End Sub

    ''' <summary>
    ''' Unlike the other steps, this one calls no reset, so every value captured for the pending
    ''' line stays available to _ValidaPartida after the user accepts. Product and origin names are
    ''' looked up again for display.
    ''' </summary>
    Private Sub _ActivaResumenPartida()

        Dim _idDocumentoIngreso As Label = Me.PanelResumenPartida.Content.FindControl("lblIDDocumentoIngreso")
        Dim _idOrigen As Label = Me.PanelResumenPartida.Content.FindControl("lblIDOrigen")
        Dim _nombreOrigen As Label = Me.PanelResumenPartida.Content.FindControl("lblNombreOrigen")
        Dim _idProducto As Label = Me.PanelResumenPartida.Content.FindControl("lblIDProducto")
        Dim _nombreProducto As Label = Me.PanelResumenPartida.Content.FindControl("lblNombreProducto")
        Dim _cantidadIngresada As Label = Me.PanelResumenPartida.Content.FindControl("lblCantidadIngresada")
        Dim _loteProveedor As Label = Me.PanelResumenPartida.Content.FindControl("lblLoteProveedor")
        Dim _loteFabricante As Label = Me.PanelResumenPartida.Content.FindControl("lblLoteFabricante")

        Dim _objVariables As New VariablesRF_Class

        _objVariables.Escribe(User.Identity.Name, "FormaActual", "frmResumenPartida")

        _idDocumentoIngreso.Text = _objVariables.ObtieneValor(User.Identity.Name, "IDDocumentoIngreso")
        _idOrigen.Text = _objVariables.ObtieneValor(User.Identity.Name, "IDOrigen")
        _nombreOrigen.Text = Origen_Class.readIndex(_idOrigen.Text)
        _idProducto.Text = _objVariables.ObtieneValor(User.Identity.Name, "IDProducto")
        _nombreProducto.Text = Producto_Class.readIndex(CLng(_objVariables.ObtieneValor(User.Identity.Name, "IDCompania")), _idProducto.Text)
        ' The quantity passes through CDbl before display, so the text shown is the numeric
        ' conversion of the stored value, not the raw input.
        _cantidadIngresada.Text = CDbl(_objVariables.ObtieneValor(User.Identity.Name, "CantidadIngresada"))
        _loteProveedor.Text = _objVariables.ObtieneValor(User.Identity.Name, "LoteProveedor")
        _loteFabricante.Text = _objVariables.ObtieneValor(User.Identity.Name, "LoteFabricante")

        ActiveForm = Me.frmResumenPartida

        _objVariables = Nothing
    End Sub

    ''' <summary>
    ''' Maps stored step names to their activation routines. Any unknown or empty name falls back to
    ''' the type step. frmError and frmNoAcceso only switch the form and do not write FormaActual,
    ''' so the previously stored step remains the one _ErrorResume returns to.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSolTipoIngreso"
                _ActivaTipoIngreso()

            Case "frmSolDocumentoIngreso"
                _ActivaDocumentoIngreso()

            Case "frmSolOrigen"
                _ActivaOrigen()

            Case "frmSolConjunto"
                _ActivaConjunto()

            Case "frmSolCantidad"
                _ActivaCantidad()

            Case "frmResumenPartida"
                _ActivaResumenPartida()

            Case "frmMenu"
                _MenuPrincipal()

            Case "frmError"
                Me.ActiveForm = Me.frmError

            Case "frmNoAcceso"
                Me.ActiveForm = Me.frmNoAcceso

            Case Else
                _ActivaTipoIngreso()
        End Select
    End Sub

    ''' <summary>
    ''' Requires the user to have exactly one warehouse and stores that warehouse's id. Any other
    ''' row count, including zero, takes the "more than one warehouse" message. It also syncs the
    ''' role: an empty Session("Rol") is filled from the stored IDRol, and a present one is written
    ''' back into the store.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean
        Dim _msgError As Label = Me.PanelError.Content.FindControl("lblErrorMsg")

        Dim _objVariablesRF As New VariablesRF_Class
        Dim _objUsuarioBodega As New UsuarioBodegaCompania_Class
        Dim _idUsuario As String
        Dim _idBodega As Long
        Dim _dsUsuarioBodega As DataSet
        Dim _flagUsuarioBodega As Boolean

        _idUsuario = User.Identity.Name
        _flagUsuarioBodega = True

        'ESTO ES PARA VERIFICAR QUE EL USUARIO SOLO TENGA UNA BODEGA Y COMPANIA
        _msgError.Text = Nothing
        _objUsuarioBodega.IDUsuario = _idUsuario
        _dsUsuarioBodega = _objUsuarioBodega.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not _objUsuarioBodega.Err Then
            If _dsUsuarioBodega.Tables(0).Rows.Count = 1 Then
                ' With exactly one row, row zero is the user's only warehouse.
                _idBodega = _dsUsuarioBodega.Tables(0).Rows(0).Item("IDBodega")
                _objVariablesRF.Escribe(User.Identity.Name, "IDBodega", _idBodega.ToString)

                'SE OBTIENE EN ROL DEL USUARIO Y POR EL MOMENTO NO SE UTILIZA EL COMBO
                If Session("Rol") = Nothing Then
                    _objVariablesRF.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not _objVariablesRF.Err Then
                        Session("Rol") = CLng(_objVariablesRF.Valor)
                    Else
                        _flagUsuarioBodega = False
                    End If
                Else
                    _objVariablesRF.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If

                If Not _flagUsuarioBodega Then
                    _msgError.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                _flagUsuarioBodega = False
                _msgError.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            _flagUsuarioBodega = False
            _msgError.Text = _objUsuarioBodega.ErrorStr
        End If

        _objUsuarioBodega = Nothing
        _objVariablesRF = Nothing

        If Not _dsUsuarioBodega Is Nothing Then
            _dsUsuarioBodega = Nothing
        End If

        Return _flagUsuarioBodega
    End Function

    ''' <summary>
    ''' Asks Seguridad_Class.Valida whether the user's Session("Rol") may use this module, using
    ''' four fixed numeric arguments, and records the outcome as PermisoModulo "SI" or "NO". When
    ''' InicioProceso is False, the denial text adds role and user details. Page_Load passes True.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim _msgError As Label = Me.PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim _objSeguridad As New Seguridad_Class
        Dim _objVariables As New VariablesRF_Class

        Dim _flagPermiso As Boolean = False

        _flagPermiso = _objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 8, 48, 5)

        If Not _flagPermiso Then
            _msgError.Text = "No se tiene permiso para accesar a este modulo. "
            If Not InicioProceso Then
                _msgError.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                _msgError.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                _msgError.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            _objVariables.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            _objVariables.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            _flagPermiso = True
        End If

        _objVariables = Nothing

        Return _flagPermiso
    End Function

    '----- ETIQUETAS DE CODIGO GENERADO
    Public Sub addCommand(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        Dim _olTipoIngreso As ObjectList = Me.PanelSolTipoIngreso.Content.FindControl("olTipoIngreso")
        _olTipoIngreso.Commands.Add(cmdSelTipoIngreso)
    End Sub

    ''' <summary>
    ''' Handles the "Seleccionar" command only. The second field of the chosen row, trimmed, is
    ''' taken as the ingress type id. It is stored first and then used to load the configuration; on
    ''' success the wizard moves to the document step, and on failure frmError is shown while
    ''' FormaActual still names the type step.
    ''' </summary>
    Public Sub olTipoIngreso_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        'ESTE METODO SE DISPARA CUANDO SELECCIONA ALGO DEL LISTOBJECT PARA SELECCIONAR O CONSULTAR
        Dim _objVariables As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            _objVariables.Escribe(User.Identity.Name, "IDTipoIngreso", Trim(e.ListItem(1)))
            _ValoresGenerales(CLng(Trim(e.ListItem(1))))
            If Not _Err Then
                _ActivaForma("frmSolDocumentoIngreso")
            Else
                ActiveForm = Me.frmError
            End If
        End If

        _objVariables = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling at the first step leaves the module and wipes all of the user's variables.
    ''' </summary>
    Public Sub cmdCancelaTipoIngreso_Click(ByVal sender As Object, ByVal e As EventArgs)
        If _ValidaForma("frmSolTipoIngreso") Then
            _goBack()
        Else
            ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' After validation, the textbox may hold either the typed number or the generated one, and
    ''' whichever it holds becomes IDDocumentoIngreso. The reference is stored only when one was
    ''' typed, because the step's activation already deleted any earlier reference.
    ''' </summary>
    Public Sub cmdAceptaDocumentoIngreso_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim _DoctoIngreso As TextBox = Me.PanelSolDocumentoIngreso.Content.FindControl("txtIDDocumentoIngreso")
        Dim _documentoReferencia As TextBox = Me.PanelSolDocumentoIngreso.Content.FindControl("txtDocumentoReferencia")
        Dim _objVariables As New VariablesRF_Class

        If _ValidaForma("frmSolDocumentoIngreso") Then

            If _ValidaDocumentoIngreso() Then
                _objVariables.Escribe(User.Identity.Name, "IDDocumentoIngreso", _DoctoIngreso.Text)
                If _documentoReferencia.Text <> Nothing Then
                    _objVariables.Escribe(User.Identity.Name, "DocumentoReferencia", _documentoReferencia.Text)
                End If
                _ActivaForma("frmSolOrigen")
            Else
                _ActivaForma("frmError")
            End If
        Else
            ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' Going back re-runs the type step, which clears every stored key of the process, including
    ''' any document number chosen so far.
    ''' </summary>
    Public Sub cmdCancelaDocumentoIngreso_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim _objVariables As New VariablesRF_Class

        If _ValidaForma("frmSolDocumentoIngreso") Then
            _ActivaForma("frmSolTipoIngreso")
        Else
            ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' The origin is trimmed before both validation and storage, so " 12 " and "12" are treated
    ''' alike. An empty field gets its own message without querying.
    ''' </summary>
    Public Sub cmdAceptaOrigen_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim _idOrigen As TextBox = Me.PanelSolOrigen.Content.FindControl("txtIDOrigen")
        Dim _msgError As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim _objVariablesRF As New VariablesRF_Class

        If _ValidaForma("frmSolOrigen") Then
            If _idOrigen.Text <> Nothing Then
                If _ValidaOrigen(_idOrigen.Text.Trim()) Then
                    _objVariablesRF.Escribe(User.Identity.Name, "IDOrigen", _idOrigen.Text.Trim())

                    _ActivaForma("frmSolConjunto")
                Else
                    ActiveForm = Me.frmError
                End If
            Else
                _msgError.Text = "Debe de espesificar un origen."
                ActiveForm = Me.frmError
            End If
        Else
            ActiveForm = Me.frmError
        End If

        _objVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Returning to the document step clears the document number and reference along with the
    ''' origin.
    ''' </summary>
    Public Sub cmdCancelaOrigen_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim _objVariables As New VariablesRF_Class

        If _ValidaForma("frmSolOrigen") Then
            _ActivaForma("frmSolDocumentoIngreso")
        Else
            ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' The entered amount must be valid and must not exceed the stored pallet quantity. With a
    ''' maximum of 40, "40" is accepted and "40.5" is rejected. The trimmed text is stored as
    ''' CantidadIngresada, which _AltaDetalle records as the line's quantity.
    ''' </summary>
    Public Sub cmdAceptaCantidad_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim _cantidadIngresada As TextBox = Me.PanelSolCantidad.Content.FindControl("txtCantidadRequerida")
        Dim _msgError As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim _objVariablesRF As New VariablesRF_Class

        If _ValidaForma("frmSolCantidad") Then
            If _ValidaCantidad() Then
                If Double.Parse(_cantidadIngresada.Text) <= Double.Parse(_objVariablesRF.ObtieneValor(User.Identity.Name, "CantidadRequerida")) Then
                    _objVariablesRF.Escribe(User.Identity.Name, "CantidadIngresada", _cantidadIngresada.Text.Trim)

                    _ActivaForma("frmResumenPartida")
                Else
                    _msgError.Text = "La cantidad ingresada debe ser menor o igual a la Cantidad Máxima."
                    ActiveForm = Me.frmError
                End If
            Else
                ActiveForm = Me.frmError
            End If
        Else
            ActiveForm = Me.frmError
        End If

        _objVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Going back to the pallet step clears every pallet key, so the pallet must be scanned again.
    ''' </summary>
    Public Sub cmdCancelaCantidad_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim _objVariables As New VariablesRF_Class

        If _ValidaForma("frmSolCantidad") Then
            _ActivaForma("frmSolConjunto")
        Else
            ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' On success the wizard loops to the pallet step for the next line. On failure before any
    ''' header exists, FormaActual becomes "frmMenu", so acknowledging the error exits and wipes the
    ''' process. Once the header exists, FormaActual stays "frmResumenPartida", so acknowledging
    ''' reopens the summary for a retry of the detail only.
    ''' </summary>
    Public Sub cmdAceptaPartida_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim _objVariables As New VariablesRF_Class

        If _ValidaForma("frmResumenPartida") Then
            If _ValidaPartida() Then
                _ActivaForma("frmSolConjunto")
            Else
                If _objVariables.ObtieneValor(User.Identity.Name, "GeneraEncabezado") <> "SI" Then
                    _objVariables.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                End If
                ActiveForm = Me.frmError
            End If
        Else
            ActiveForm = Me.frmError
        End If

        _objVariables = Nothing
    End Sub

    ''' <summary>
    ''' Returning to the quantity step drops only CantidadIngresada and pre-fills the maximum again.
    ''' </summary>
    Public Sub cmdCancelaPartida_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim _objVariables As New VariablesRF_Class

        If _ValidaForma("frmResumenPartida") Then
            _ActivaForma("frmSolCantidad")
        Else
            ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' Every error screen funnels through _ErrorResume, which decides where the user lands based on
    ''' the stored URL and step.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As EventArgs)
        _ErrorResume()
    End Sub

    ''' <summary>
    ''' Leaves without wiping stored variables, unlike _goBack.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
    End Sub

    ''' <summary>
    ''' Validates a scanned pallet in three stages. First, the pallet must not exist in Conjunto.
    ''' Second, it must not already be a line of this document, matched through Nota2. Third, it
    ''' must have a latest history transaction of type 5 or 7 in this warehouse and company. That
    ''' history row supplies the product, lots and maximum quantity for the line. A non-numeric
    ''' result from ObtienePrimerDato in either count stage is shown as the error text.
    ''' </summary>
    Public Sub cmdAceptaConjunto_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim _idDocumentoIngreso As Label = Me.PanelSolConjunto.Content.FindControl("lblIDDocumentoIngresoConjunto")
        Dim _idConjunto As TextBox = Me.PanelSolConjunto.Content.FindControl("txtIDConjunto")
        Dim _txtIDOrigen As TextBox = Me.PanelSolOrigen.Content.FindControl("txtIDOrigen")
        Dim _cantidadRequerida As TextBox = Me.PanelSolCantidad.Content.FindControl("txtCantidadRequerida")
        Dim _lblError As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim _objVariablesRF As New VariablesRF_Class
        Dim _objDBNew As New DBNew_Class
        Dim _sDataTable As DataTable
        Dim _dRow As DataRow
        Dim _sSql, _sValor As String
        Dim _DevolucionMultipleDestino As String = _objVariablesRF.ObtieneValor(User.Identity.Name, "DevolucionMultipleDestino")
        Dim _IDBodega As String = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
        Dim _IDCia As String = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDCompania")
        Dim _IDOrigen As String = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDOrigen")

        '---- VALIDA QUE EXISTE EL NUMERO DE PALLET/CONJUNTO
        _sSql = "SELECT COUNT(*)" &
                "FROM Conjunto(NOLOCK)" &
                 "WHERE IDConjunto='" & _idConjunto.Text.Trim().Replace("'", "") & "'"

        _sValor = _objDBNew.ObtienePrimerDato(_sSql)

        If IsNumeric(_sValor) Then
            ' A count above zero means the pallet is already present in Conjunto, and the else
            ' branch at the bottom rejects it as already in inventory.
            If CInt(_sValor) = 0 Then
                '---- VALIDA QUE NO ESTE EN OTRO DOCTO DE INGRESO
                _sSql = "SELECT COUNT(*)" &
                        "FROM DetalleIngreso(NOLOCK)" &
                        "WHERE IDDocumentoIngreso='" & _idDocumentoIngreso.Text.Replace("'", "''") & "' AND Nota2='" & _idConjunto.Text.Trim().Replace("'", "") & "'"

                _sValor = _objDBNew.ObtienePrimerDato(_sSql)

                If IsNumeric(_sValor) Then
                    If CInt(_sValor) = 0 Then
                        '---- QUITAR SI NO SE HACE DEVOLUCION EN VARIOS DESTINOS
                        If _DevolucionMultipleDestino = "SI" Then
                            _sSql = "SELECT TOP 1 * FROM HistTransConjunto(NOLOCK) " &
                                    "WHERE IDConjunto='" & _idConjunto.Text.Trim().Replace("'", "") & "' AND IDTipoTransaccion IN (5, 7) AND IdBodega = '" & _IDBodega & "' AND IdCompania = '" & _IDCia & "' " &
                                    "ORDER BY FechaHora DESC"
                        Else
                            _sSql = "SELECT TOP 1 * " &
                                    "FROM HistTransConjunto A (NOLOCK) " &
                                    "LEFT JOIN DocumentoSalida B (NOLOCK) ON A.IDDocumentoSalida = B.IDDocumentoSalida " &
                                    "WHERE IDConjunto='" & _idConjunto.Text.Trim().Replace("'", "") & "' AND B.IDDestino = '" & _IDOrigen.Trim().Replace("'", "") & "' AND IDTipoTransaccion IN (5, 7) AND A.IdBodega = '" & _IDBodega & "' AND A.IdCompania = '" & _IDCia & "' " &
                                    "ORDER BY FechaHora DESC"
                        End If

                        Try
                            _sDataTable = _objDBNew.ObtienConsulta(_sSql).Tables(0)
                            If _sDataTable.Rows.Count > 0 Then
                                ' TOP 1 limits the result to a single row, so this loop body runs
                                ' at most once.
                                For Each _dRow In _sDataTable.Rows
                                    ' The destination comes from the exit document that the
                                    ' history row references, and it becomes the IDDestino that
                                    ' _AltaDetalle packs into Nota1.
                                    _sSql = "SELECT IDDestino FROM DocumentoSalida(NOLOCK)" &
                                            "WHERE IDDocumentoSalida='" & _dRow("IDDocumentoSalida").ToString & "' AND IDCompania=" & _dRow("IDCompania").ToString & " AND IDBodega=" & _dRow("IDBodega").ToString
                                    _sValor = _objDBNew.ObtienePrimerDato(_sSql)
                                    _objVariablesRF.Escribe(User.Identity.Name, "IDDestino", _sValor)
                                    _objVariablesRF.Escribe(User.Identity.Name, "IDConjunto", _idConjunto.Text.Trim().Replace("'", ""))
                                    _objVariablesRF.Escribe(User.Identity.Name, "IDProducto", _dRow("IDProducto").ToString)
                                    _objVariablesRF.Escribe(User.Identity.Name, "LoteProveedor", _dRow("LoteProveedor").ToString)
                                    _objVariablesRF.Escribe(User.Identity.Name, "LoteFabricante", _dRow("LoteFabricante").ToString)
                                    _objVariablesRF.Escribe(User.Identity.Name, "CantidadRequerida", _dRow("Cantidad").ToString)
                                    ' This value is overwritten at once, because activating
                                    ' frmSolCantidad records "frmSolCantidad" as the current step.
                                    ' The pallet values written above must come before that
                                    ' activation, and they survive its Cantidad-level reset.
                                    _objVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolOrigen")
                                    _ActivaForma("frmSolCantidad")
                                Next
                            Else
                                _lblError.Text = "El Pallet " & _idConjunto.Text & " no esta disponible para ser ingresado con la configuración actual."
                                ActiveForm = Me.frmError
                            End If
                        Catch ex As Exception
                            _lblError.Text = "El Pallet " & _idConjunto.Text & " no esta disponible para un ingreso por un error en el sistema."
                            ActiveForm = Me.frmError
                        End Try

                    Else
                        _lblError.Text = "El Pallet " & _idConjunto.Text & " ya esta capturado."
                        ActiveForm = Me.frmError
                    End If
                Else
                    _lblError.Text = _sValor
                    ActiveForm = Me.frmError
                End If
            Else
                _lblError.Text = "El Pallet " & _idConjunto.Text & " ya se encuetra en dentro del inventario de una bodega."
                ActiveForm = Me.frmError
            End If
        Else
            _lblError.Text = _sValor
            ActiveForm = Me.frmError
        End If

        _objVariablesRF = Nothing
        _objDBNew = Nothing
        _sDataTable = Nothing
        _dRow = Nothing
    End Sub

    ''' <summary>
    ''' Before the header exists, cancelling returns to the origin step and clears the origin and
    ''' everything after it. Once the header has been created, cancelling leaves the module and
    ''' wipes all of the user's variables.
    ''' </summary>
    Public Sub cmdCanelaConjunto_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim _objVariables As New VariablesRF_Class
        If _ValidaForma("frmSolConjunto") Then
            If _objVariables.ObtieneValor(User.Identity.Name, "GeneraEncabezado") <> "SI" Then
                _IniciaVariables(TipoInicia.Origen)
                _ActivaForma("frmSolOrigen")
            Else
                _goBack()
            End If
        Else
            ActiveForm = Me.frmError
        End If

        _objVariables = Nothing
    End Sub


    ''' <summary>
    ''' Ends the session of capture by leaving the module and wiping all of the user's variables;
    ''' saved lines and the header are not touched here.
    ''' </summary>
    Public Sub cmdCerrarDocumentoIngreso_Click(ByVal sender As Object, ByVal e As EventArgs)
        _goBack()
    End Sub

    ''' <summary>
    ''' Values are ordered from the earliest step, and _IniciaVariables clears more keys the lower
    ''' the value it receives.
    ''' </summary>
    Public Enum TipoInicia
        TipoDeIngreso = 0
        DoctoIngreso = 1
        Origen = 2
        Conjunto = 3
        Cantidad = 4
    End Enum

    ''' <summary>
    ''' The command object is rebuilt on every request, but setup runs only on the first,
    ''' non-postback load. That setup checks permission, stores the company and warehouse, loads the
    ''' warehouse configuration, and then resumes the pending step or starts at the type step. Each
    ''' failure stores "frmMenu" before showing frmError, so acknowledging it exits the module. The
    ''' style call at the end runs on every request, on whatever form is active at Load, which on
    ''' postbacks precedes the button handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        Dim _objVariablesRF As New VariablesRF_Class
        Dim _objConfigBodega As New ConfiguracionBodegaCompania_Class
        Dim _IDBodega As String
        Dim _objUsuarioBodega As New UsuarioBodegaCompania_Class
        Dim _idUsuario As String

        Dim _dsUsuarioBodega As DataSet

        _idUsuario = User.Identity.Name
        cmdSelTipoIngreso = New ObjectListCommand("Seleccionar", "Seleccionar")

        If Not Page.IsPostBack Then

            If _ValidaPermisos(True) Then
                _objVariablesRF.Escribe(User.Identity.Name, "TipoCaptura", "Estandar")
                ' The company comes from Session("Cia"), and all later company lookups read this
                ' stored copy.
                _objVariablesRF.Escribe(User.Identity.Name, "IDCompania", Session("Cia"))

                'ESTO ES PARA VERIFICAR QUE EL USUARIO SOLO TENGA UNA BODEGA Y COMPANIA
                _objUsuarioBodega.IDUsuario = _idUsuario
                _dsUsuarioBodega = _objUsuarioBodega.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

                If Not _objUsuarioBodega.Err Then
                    If _dsUsuarioBodega.Tables(0).Rows.Count = 1 Then
                        _IDBodega = CLng(_dsUsuarioBodega.Tables(0).Rows(0).Item("IDBodega"))
                        _objVariablesRF.Escribe(User.Identity.Name, "IDBodega", _IDBodega.ToString)
                        _objConfigBodega.IDBodega = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
                        _objConfigBodega.IDCompania = _objVariablesRF.ObtieneValor(User.Identity.Name, "IDCompania")
                        _objConfigBodega.SeleccionaProceso()

                        If Not _objConfigBodega.Err Then
                            _objVariablesRF.Escribe(User.Identity.Name, "DevolucionMultipleDestino", _objConfigBodega.DevolucionMultipleDestino)

                            '-> VALIDA QUE LA URL ACTUAL, SI EXISTA ALGUNA
                            _objVariablesRF.SeleccionaProceso(User.Identity.Name, "URL")
                            ' A process left open on a different page takes priority, and the user
                            ' is redirected there before this page claims the URL key.
                            If Not _objVariablesRF.Err And _objVariablesRF.Valor <> Nothing Then
                                If _objVariablesRF.Valor <> "/LORSANIX/Radio/Ingreso/ra_DocumentoIngreso.aspx" Then
                                    RedirectToMobilePage(_objVariablesRF.Valor)
                                End If
                            End If

                            '-> SE GUARDA LA URL DE LA APLICACION
                            _objVariablesRF.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/Ingreso/ra_DocumentoIngreso.aspx")

                            '-> VALIDA QUE LA FORMA ACTUAL, SI EXISTA ALGUNA
                            _objVariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
                            ' A stored step means an unfinished capture, and it is resumed through
                            ' its activation routine, which also reapplies that step's resets.
                            If Not _objVariablesRF.Err Then
                                '-> REDIRECCIONA A LA FORMA CORRESPONDIENTE SEGUN EL PROCESO QUE HAYA QUEDADO PENDIENTE
                                _ActivaForma(_objVariablesRF.Valor)
                            Else
                                ' A fresh start re-checks the single-warehouse rule and role sync
                                ' before the type list is shown.
                                If Not _UsuarioBodega() Then
                                    _objVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                                    _ActivaForma("frmError")
                                Else
                                    _objVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolTipoIngreso")
                                    _ActivaForma("frmSolTipoIngreso")
                                End If
                            End If
                        Else
                            _objVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                            _ActivaForma("frmError")
                        End If
                    Else
                        _objVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    End If
                Else
                    _objVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                    _ActivaForma("frmError")
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If

        _objVariablesRF = Nothing
        _objConfigBodega = Nothing
        _objUsuarioBodega = Nothing
        _dsUsuarioBodega = Nothing

        Dim frm As Form = ActiveForm
        GeneralRF_Module.AsignaEstiloRF(frm)
        ActiveForm = frm
    End Sub


    ''' <summary>
    ''' When the mobile page's stored state has expired, the request is redirected to the time-out
    ''' page instead of being processed.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub
End Class
