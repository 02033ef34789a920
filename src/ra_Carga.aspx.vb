' Drives a step-by-step truck-loading flow on a mobile device: the user enters a dock, then a
' master label, then for each product on the label an optional product check and a quantity, with
' confirmation, supervisor sign-in, shortage adjustment and booking of the shortage against
' documents when counts differ. Nothing in the page instance survives a postback, so each step's
' data is kept in per-user variables through VariablesRF_Class, keyed by User.Identity.Name and
' refilled into _DatosCarga by each handler. The stored FormaActual value names the step to
' resume, and both Page_Load and the error form's Accept button replay it through _ActivaForma.
' Each button handler first asks ValidaFormaRF whether the posted form is the expected step for
' this page, and shows frmError when it is not. Handlers that want the user to land on a specific
' step after an error write FormaActual before showing frmError.
Option Strict Off
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.MobileControls
Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' A mobile page holding several forms, of which only the one assigned to ActiveForm is shown per
''' response; the handler that ran last, or the stored FormaActual value, decides which.
''' </summary>
Public Class ra_Carga
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    ''' <summary>
    ''' Working copy of the load step's data for the current request only; being a field of the page
    ''' instance it starts empty on every request, so every handler first reloads the members it
    ''' needs from the per-user variables.
    ''' </summary>
    Private Structure EstructuraDatosCarga
        Public URL As String
        Public IDBodega As Int64
        Public IDAnden As Int64
        Public IDUsuario As String
        Public IDCompania As Int64
        Public IDProducto As String
        Public NombreProducto As String
        Public FormaActual As String
        Public FormaSiguiente As String
        Public CantidadSistema As Double            'Cantidad que Se supone tiene que cargarse
        ''' <summary>
        ''' Quantity typed on the quantity form; for products without weight it is also stored as
        ''' the CantidadUsuario variable so the confirmation form can compare against it.
        ''' </summary>
        Public CantidadUsuario As Double            'Cantidad que Escanea el Pepe
        ''' <summary>
        ''' Second entry typed on the confirmation form; it must equal CantidadUsuario after
        ''' rounding before the difference with the system quantity is acted on.
        ''' </summary>
        Public CantidadUsuario2 As Double            'Cantidad que Escanea el Pepe
        Public EtiquetaMaestra As String            'Etiqueta Maestra con la que se Va A CARGAR
        Public IDRol As Integer
        ''' <summary>
        ''' Holds the text "SI" once a supervisor has signed in; only that exact value counts as
        ''' authorization.
        ''' </summary>
        Public EsSupervisor As String
        ''' <summary>
        ''' The text "NO" selects the single-quantity path; any other value, including an empty one,
        ''' selects the accumulating path with the weight buttons.
        ''' </summary>
        Public ConPeso As String
        Public CantidadTotal As Double              'Cantidad Total Escaneada del mismo producto
        Public CantidadMerma As Double              'Posible Merma a registrar
        ''' <summary>
        ''' Row count of the last document query; it is reset to zero before each query, so a failed
        ''' query reads as no documents.
        ''' </summary>
        Public nRegistros As Integer
        Public IDDocumentoSalida As String
        Public IDDetalleSalida As String
        Public IDSubDetalleSalida As String
        ''' <summary>
        ''' Quantity supplied on the document the user picked, read from the fifth field of the
        ''' chosen list item.
        ''' </summary>
        Public CantidadSurtidaDocto As Double
        Public CantidadFaltanteDocto As Double      'Cantidad que le falta El Documento por surtir
        Public FaltanteDocumento As Double          'En caso de que el documento aun tenga faltantes
        Public IDEmbarque As String
        Public IDDetalleEmbarque As Int64
        Public IDTipoCargaCamion As Integer
    End Structure
    ''' <summary>
    ''' Compared with the stored URL variable to tell whether the user left this page in the middle
    ''' of the flow; also passed to the permission and form checks.
    ''' </summary>
    Private Const _URLActual As String = "/LORSANIX/Radio/Carga/ra_Carga.aspx"
    Private _DatosCarga As EstructuraDatosCarga
    ''' <summary>
    ''' Command offered on each document row; its name "Seleccionar" is the one olDoctos_command
    ''' tests for.
    ''' </summary>
    Public cmdSelDocto As ObjectListCommand

    'Requerido por el Diseñador de Web Forms ASP.NET.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Public entry to the private step dispatcher; it takes the same step names as _ActivaForma.
    ''' </summary>
    Public Sub ActivaPantalla(ByVal _NombreForma As String)
        _ActivaForma(_NombreForma)
    End Sub
#Region "Rutinas de visualizacion"
    ''' <summary>
    ''' Resets the dock form so only the dock number is asked: the plates label and box are hidden
    ''' and the dock box is emptied.
    ''' </summary>
    Private Sub _ActivafrmSolicitaAnden()
        Dim lblPlacas As Label, txtAndenID As TextBox, txtPlacas As TextBox
        lblPlacas = PanelSolicitaAnden.Content.FindControl("lblPlacasID")
        txtPlacas = PanelSolicitaAnden.Content.FindControl("txtPlacasID")
        txtAndenID = PanelSolicitaAnden.Content.FindControl("txtAndenID")
        lblPlacas.Visible = False
        txtPlacas.Visible = False
        txtAndenID.Text = Nothing
        ActiveForm = frmSolicitaAnden
    End Sub
    ''' <summary>
    ''' Empties the label box so a previous label is not shown again when the form is reopened for
    ''' another label.
    ''' </summary>
    Private Sub _ActivafrmSolEtiquetaMaestra()
        Dim txtEtiquetaM As TextBox
        txtEtiquetaM = PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        txtEtiquetaM.Text = Nothing
        ActiveForm = frmSolEtiquetaMaestra
    End Sub
    ''' <summary>
    ''' Empties the confirmation box so the second entry must always be typed again.
    ''' </summary>
    Private Sub _ActivafrmConfirmaCantidad()
        Dim txtCantidad As TextBox
        txtCantidad = PanelConfirmaCantidad.Content.FindControl("txtConfirmaCantidad")
        txtCantidad.Text = Nothing
        ActiveForm = frmConfirmaCantidad
    End Sub
    ''' <summary>
    ''' Both supervisor fields are emptied each time, so the last credentials entered are never
    ''' shown again.
    ''' </summary>
    Private Sub _ActivafrmPswSupervisor()
        Dim txtIDUsuarioSup As TextBox, txtPasswordSup As TextBox
        txtIDUsuarioSup = PanelPswSupervisor.Content.FindControl("txtIDUsuarioSup")
        txtPasswordSup = PanelPswSupervisor.Content.FindControl("txtPasswordSup")
        txtIDUsuarioSup.Text = Nothing
        txtPasswordSup.Text = Nothing
        ActiveForm = frmPswSupervisor
    End Sub
#End Region

    'Rutina que activa las formas de la pantalla, para seleccionar la ultima forma activada
    'en el proceso de carga, mediante el control de la variable de usuario FormaActual
    Private Sub _ActivaForma(ByVal NombreForma As String)
        ' A step name not listed here leaves ActiveForm unchanged, so the caller's own form
        ' choice, or the default form, stays in effect.
        Select Case NombreForma
            Case "frmSolicitaAnden"
                _ActivafrmSolicitaAnden()
            Case "frmSolEtiquetaMaestra"
                _ActivafrmSolEtiquetaMaestra()
            Case "frmSolCantidadProducto"
                _ActivafrmSolCantidadProducto()
            ' OtraEtiqueta and OtroProductoCargar are not forms but actions: they re-check the
            ' dock or fetch the next product and then choose the form themselves.
            Case "OtraEtiqueta"
                _OtraEtiqueta()
            Case "OtroProductoCargar"
                _OtroProductoCargar()
            Case "frmConfirmaCantidad"
                _ActivafrmConfirmaCantidad()
            Case "frmPswSupervisor"
                _ActivafrmPswSupervisor()
            ' The adjustment form is rebuilt from the stored quantities rather than just shown,
            ' because its question text depends on their difference.
            Case "frmConfirmaAjuste"
                _DatosConfirmaAjuste()
            Case "frmValidaProducto"
                _ActivafrmValidaProducto()
            ' Menu clears all of this user's stored variables and leaves the page.
            Case "Menu"
                _goBack()
        End Select
    End Sub
#Region "Rutinas de control"
    ''' <summary>
    ''' Continues on the same master label after a product was registered: reloads the label from
    ''' storage and lets _ObtieneProductoCargar fetch the next product and pick the next form or the
    ''' error.
    ''' </summary>
    Private Sub _OtroProductoCargar()
        Dim VarRF As New VariablesRF_Class
        _DatosCarga.EtiquetaMaestra = VarRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")
        'Escribiendo qeu carga un nuevo producto dentro de la misma etiqueta
        _ObtieneProductoCargar()
        VarRF = Nothing
    End Sub
    ''' <summary>
    ''' Runs before asking for a new master label: re-checks the load at the stored warehouse and
    ''' dock. If the load no longer validates, the resume step goes back to the dock form, so Accept
    ''' on the error restarts the flow there.
    ''' </summary>
    Private Sub _OtraEtiqueta()
        Dim lblError As Label
        Dim VarRF As New VariablesRF_Class, CargaCamion As New CargaCamion_Class
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        _DatosCarga.IDBodega = VarRF.ObtieneValor(User.Identity.Name, "IDBodega")
        _DatosCarga.IDAnden = VarRF.ObtieneValor(User.Identity.Name, "IDAnden")
        If CargaCamion.ValidaCarga(User.Identity.Name, _DatosCarga.IDBodega, _DatosCarga.IDAnden,
                                   _DatosCarga.IDEmbarque, _DatosCarga.IDDetalleEmbarque,
                                   _DatosCarga.IDCompania,
                                   _DatosCarga.IDTipoCargaCamion) Then
            VarRF.Escribe(User.Identity.Name, "FormaActual", "frmSolEtiquetaMaestra")
            _ActivafrmSolEtiquetaMaestra()
        Else
            lblError.Text = CargaCamion.ErrorStr
            VarRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaAnden")
            ActiveForm = frmError
        End If
        VarRF = Nothing
        CargaCamion = Nothing
    End Sub
    ''' <summary>
    ''' Deletes every stored variable of this user before redirecting to the load submenu, so no
    ''' stored step, label or quantity from this flow is left for the next visit.
    ''' </summary>
    Private Sub _goBack()
        Dim Variables As New VariablesRF_Class

        Variables.IDUsuario = User.Identity.Name
        Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Carga")

    End Sub
    ''' <summary>
    ''' Called by Accept on the error form. If the stored URL is still this page the stored
    ''' FormaActual is replayed through _ActivaForma; otherwise the user is sent to the stored URL.
    ''' </summary>
    Private Sub _errorResume()
        Dim rVariablesRF As New VariablesRF_Class
        Dim UrlAnterior As String
        UrlAnterior = rVariablesRF.ObtieneValor(User.Identity.Name, "URL")
        If UrlAnterior = _URLActual Then
            ' SeleccionaProceso loads the FormaActual variable, whose text is then read from
            ' Valor, the same pattern Page_Load uses.
            rVariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
            _ActivaForma(rVariablesRF.Valor)
        Else
            RedirectToMobilePage(UrlAnterior)
        End If
        rVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Rebuilds the adjustment step from stored quantities. With 10 expected and 12 entered it
    ''' shows an error asking to return 2 units and resumes at quantity entry; with 10 and 7 it asks
    ''' whether to record 3 as loss. Equal quantities match neither branch and leave ActiveForm as
    ''' it was.
    ''' </summary>
    Private Sub _DatosConfirmaAjuste()
        Dim CargaCamion As New CargaCamion_Class
        Dim VarRF As New VariablesRF_Class
        Dim lblProdCod As Label, lblProdDesc As Label, txtCantidad As TextBox
        Dim txtConfirmaCantidad As TextBox, lblError As Label, lblPreguntaConfirmacion As Label

        lblProdCod = PanelSolCantidadProducto.Content.FindControl("lblProductoID")
        lblProdDesc = PanelSolCantidadProducto.Content.FindControl("lblProductoDesc")
        txtCantidad = PanelSolCantidadProducto.Content.FindControl("txtCantidad")
        txtConfirmaCantidad = PanelConfirmaCantidad.Content.FindControl("txtConfirmaCantidad")
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        lblPreguntaConfirmacion = PanelConfirmaAjuste.Content.FindControl("lblPreguntaConfirmacion")

        _DatosCarga.CantidadSistema = VarRF.ObtieneValor(User.Identity.Name, "CantidadSistema")
        _DatosCarga.CantidadUsuario = VarRF.ObtieneValor(User.Identity.Name, "CantidadUsuario")
        ' Refills label, ids and product name so the messages below can name the product.
        _ObtieneDatosProceso(VarRF)
        If _DatosCarga.CantidadUsuario > _DatosCarga.CantidadSistema Then
            Dim NumRegs As Double
            'En caso de que se haya escrito una cantidad superior a la que se especifico en el sistema
            'solicita nuevamente las piezas que se suponian tenia que cargarse ya que se le paso al cliente
            NumRegs = _DatosCarga.CantidadUsuario - _DatosCarga.CantidadSistema
            lblError.Text = "Debe regresar al almacén " & NumRegs.ToString & " Unidades del producto "
            lblError.Text &= _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
            lblError.Text &= " y realizar la validación nuevamente"
            ' The supervisor flag is removed so the recount needs a new authorization if it also
            ' differs.
            VarRF.Elimina(User.Identity.Name, "EsSupervisor")
            lblProdCod.Text = _DatosCarga.IDProducto
            lblProdDesc.Text = _DatosCarga.NombreProducto
            txtCantidad.Text = Nothing
            VarRF.Escribe(User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
            ActiveForm = frmError
        ElseIf _DatosCarga.CantidadUsuario < _DatosCarga.CantidadSistema Then
            'Sino se especifico la cantidad total antes de realizar el ajuste

            Dim NumRegs As Double
            NumRegs = _DatosCarga.CantidadSistema - _DatosCarga.CantidadUsuario
            lblPreguntaConfirmacion.Text = "Faltan " & NumRegs.ToString & " unidades para el producto "
            lblPreguntaConfirmacion.Text &= _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
            lblPreguntaConfirmacion.Text &= " ¿Desea realizar el ajuste y registrar la perdida o merma?"
            VarRF.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaAjuste")
            ActiveForm = frmConfirmaAjuste
        End If
        VarRF = Nothing
    End Sub
    ''' <summary>
    ''' Decides whether the product must be scanned to confirm it before quantity entry, and as a
    ''' side effect resets the weight flag and the running total. ConPeso is first stored as "NO"
    ''' and CantidadTotal as "0", so a failed criteria lookup still leaves a plain-quantity state
    ''' with an empty total; only a successful lookup overwrites ConPeso with the criteria's Pesar
    ''' value.
    ''' </summary>
    Private Function _VerificaValidacionProducto() As Boolean
        Dim CriterioSurtido As New CriterioSurtido_Class
        Dim VarRF As New VariablesRF_Class
        Dim ValidaCarga As Boolean = False

        'Verificando si el producto se pide con peso
        VarRF.Escribe(User.Identity.Name, "ConPeso", "NO")
        _DatosCarga.ConPeso = "NO"
        'Acumulador de Cantidad
        VarRF.Escribe(User.Identity.Name, "CantidadTotal", "0")

        ' Reads IDCompania and IDProducto from _DatosCarga, so callers must have set both before
        ' calling.
        CriterioSurtido.IDCompania = _DatosCarga.IDCompania
        CriterioSurtido.IDProducto = _DatosCarga.IDProducto
        CriterioSurtido.SeleccionaProceso()
        If Not CriterioSurtido.Err Then
            ' Only the exact text "SI" enables the product check; any other value, or a lookup
            ' error, returns False.
            If CriterioSurtido.VerificaProductoCarga = "SI" Then
                ValidaCarga = True
            End If
            VarRF.Escribe(User.Identity.Name, "ConPeso", CriterioSurtido.Pesar)
            _DatosCarga.ConPeso = CriterioSurtido.Pesar
        End If

        CriterioSurtido = Nothing
        Return ValidaCarga
    End Function
    ''' <summary>
    ''' Asks the load class for the next product on the master label; afterwards the company,
    ''' product, name and system quantity held in _DatosCarga are stored so later postbacks can
    ''' rebuild them.
    ''' </summary>
    Private Sub _ObtieneProductoCargar()
        Dim Producto As New CargaCamion_Class, VarRF As New VariablesRF_Class
        Dim lblError As Label
        lblError = PanelError.Content.FindControl("lblErrorMsg")

        Producto.ObtienProductoValidar(_DatosCarga.EtiquetaMaestra, User.Identity.Name, _
                                       _DatosCarga.IDCompania, _DatosCarga.IDProducto, _DatosCarga.NombreProducto, _
                                       _DatosCarga.CantidadSistema)
        If Not Producto.Err Then
            'Obtener Compañia para verificar si el producto se tiene que validar con etiqueta de producto
            'o simplemente se permite escribirla por teclado
            VarRF.Escribe(User.Identity.Name, "IDCompania", _DatosCarga.IDCompania.ToString)
            VarRF.Escribe(User.Identity.Name, "IDProducto", _DatosCarga.IDProducto)
            VarRF.Escribe(User.Identity.Name, "NombreProducto", _DatosCarga.NombreProducto)
            VarRF.Escribe(User.Identity.Name, "CantidadSistema", _DatosCarga.CantidadSistema.ToString)
            ' The product check runs only after IDCompania and IDProducto are stored and set,
            ' since it reads them from _DatosCarga.
            If _VerificaValidacionProducto() Then
                VarRF.Escribe(User.Identity.Name, "FormaActual", "frmValidaProducto")
                _ActivafrmValidaProducto()
            Else
                VarRF.Escribe(User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
                _ActivafrmSolCantidadProducto()
            End If
        Else
            ' An error here is treated as the label being finished; the resume step becomes
            ' OtraEtiqueta, so Accept on the error re-checks the dock and asks for a new label.
            lblError.Text = Producto.ErrorStr & ". La etiqueta ya se termino de validar. Cargar al camión"
            VarRF.Escribe(User.Identity.Name, "FormaActual", "OtraEtiqueta")
            ActiveForm = frmError
        End If
        Producto = Nothing
        VarRF = Nothing
    End Sub
    ''' <summary>
    ''' Refills label, user, warehouse, company and product from storage and looks up the product
    ''' name. A failed name lookup leaves NombreProducto as it was, which is empty unless this
    ''' request set it earlier.
    ''' </summary>
    Private Sub _ObtieneDatosProceso(ByVal _VariablesRF As VariablesRF_Class)
        Dim Producto As New Producto_Class

        _DatosCarga.EtiquetaMaestra = _VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")
        _DatosCarga.IDUsuario = User.Identity.Name
        _DatosCarga.IDBodega = _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
        _DatosCarga.IDCompania = _VariablesRF.ObtieneValor(User.Identity.Name, "IDCompania")
        _DatosCarga.IDProducto = _VariablesRF.ObtieneValor(User.Identity.Name, "IDProducto")

        Producto.IDCompania = _DatosCarga.IDCompania
        Producto.IDProducto = _DatosCarga.IDProducto
        Producto.SeleccionaProceso()
        If Not Producto.Err Then
            _DatosCarga.NombreProducto = Producto.Nombre
        End If

        ' The rol from the session is preferred; the stored IDRol covers a session that no longer
        ' holds one.
        If Session("Rol") = Nothing Then
            _DatosCarga.IDRol = _VariablesRF.ObtieneValor(User.Identity.Name, "IDRol")
        Else
            _DatosCarga.IDRol = Session("Rol")

        End If
        Producto = Nothing
    End Sub
    ''' <summary>
    ''' Releases the master label held by this user. On success the whole flow is abandoned through
    ''' _goBack; on failure the caller's step name becomes the resume step, so Accept on the error
    ''' returns there and loading can continue.
    ''' </summary>
    Private Sub _CancelaCargaEtiqueta(ByVal _frmSiguiente As String)
        Dim lblError As Label, CargaCamion As New CargaCamion_Class, VarRF As New VariablesRF_Class
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        _DatosCarga.EtiquetaMaestra = VarRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")
        CargaCamion.LiberaEtiqueta(_DatosCarga.EtiquetaMaestra, User.Identity.Name)
        If Not CargaCamion.Err Then
            _goBack()
        Else
            lblError.Text = "No se logro liberar la etiqueta. Intente nuevamente o continue con la carga"
            VarRF.Escribe(User.Identity.Name, "FormaActual", _frmSiguiente)
            ActiveForm = frmError
        End If
        VarRF = Nothing
    End Sub
#Region "registro_carga"
    ''' <summary>
    ''' Confirms the scanned or typed product code. After Producto.ValidaProducto succeeds,
    ''' _DatosCarga.IDProducto must equal the product stored for this step. Each failure only sets
    ''' the error text; the caller shows frmError.
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim lblError As Label, txtValProducto As TextBox
        Dim varRF As New VariablesRF_Class, Producto As New Producto_Class, ProdConfirmar As String
        Dim Valida As Boolean = False
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        txtValProducto = PanelValidaProducto.Content.FindControl("txtValProducto")
        ' Comparing a string with Nothing treats Nothing as an empty string, so an all-blank entry
        ' counts as missing.
        If Trim(txtValProducto.Text) <> Nothing Then
            _DatosCarga.IDCompania = varRF.ObtieneValor(User.Identity.Name, "IDCompania")
            ProdConfirmar = varRF.ObtieneValor(User.Identity.Name, "IDProducto")
            If Producto.ValidaProducto(_DatosCarga.IDCompania, Trim(txtValProducto.Text), _DatosCarga.IDProducto, False) Then
                If ProdConfirmar = _DatosCarga.IDProducto Then
                    Valida = True
                Else
                    lblError.Text = "El producto confirmado no es el indicado"
                End If
            Else
                lblError.Text = "El producto indicado no existe en el sistema"
            End If
        Else
            lblError.Text = "No se ha indicado el producto"
        End If
        varRF = Nothing
        Return Valida
    End Function
    ''' <summary>
    ''' Fills the product check form from _DatosCarga, pulling company and product from storage when
    ''' this request has not set them and looking up the name only when it is missing; whatever
    ''' branch ran, ActiveForm ends as frmValidaProducto.
    ''' </summary>
    Private Sub _ActivafrmValidaProducto()
        Dim lblProdDesc As Label, lblProdCod As Label, txtValProducto As TextBox
        Dim lblError As Label
        Dim varRF As New VariablesRF_Class, Producto As New Producto_Class
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        lblProdCod = PanelValidaProducto.Content.FindControl("lblValProdCod")
        lblProdDesc = PanelValidaProducto.Content.FindControl("lblValProdDesc")
        txtValProducto = PanelValidaProducto.Content.FindControl("txtValProducto")

        ' For an Int64, = Nothing tests for zero, so a company id of 0 also triggers the reload.
        If _DatosCarga.IDCompania = Nothing Then
            _DatosCarga.IDCompania = varRF.ObtieneValor(User.Identity.Name, "IDCompania")
        End If

        If _DatosCarga.IDProducto = Nothing Then
            _DatosCarga.IDProducto = varRF.ObtieneValor(User.Identity.Name, "IDProducto")
        End If

        If _DatosCarga.NombreProducto = Nothing Then
            Producto.IDCompania = _DatosCarga.IDCompania
            Producto.IDProducto = _DatosCarga.IDProducto
            Producto.SeleccionaProceso()
            If Not Producto.Err Then
                _DatosCarga.NombreProducto = Producto.Nombre
            Else
                lblError.Text = Producto.ErrorStr
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        lblProdCod.Text = _DatosCarga.IDProducto
        lblProdDesc.Text = _DatosCarga.NombreProducto
        txtValProducto.Text = Nothing
        ActiveForm = frmValidaProducto
        varRF = Nothing
        Producto = Nothing
    End Sub
    ''' <summary>
    ''' Prepares quantity entry in one of two layouts chosen by ConPeso: with "NO" only the plain
    ''' accept and cancel buttons show; otherwise the running total and the weight accept, cancel
    ''' and close buttons show. Missing company, product, name and ConPeso are restored first.
    ''' </summary>
    Private Sub _ActivafrmSolCantidadProducto()
        Dim lblProdCod As Label, lblProdDesc As Label, lblCantTot As Label
        Dim lblCantTotDesc As Label, cmdAceptar As Command, cmdCancelar As Command
        Dim cmdAceptaPeso As Command, cmdCancelaPeso As Command, cmdCierraCarga As Command
        Dim txtCantidad As TextBox, VarRF As New VariablesRF_Class, ProdObtener As New Producto_Class

        lblProdCod = PanelSolCantidadProducto.Content.FindControl("lblProductoID")
        lblProdDesc = PanelSolCantidadProducto.Content.FindControl("lblProductoDesc")
        lblCantTot = PanelSolCantidadProducto.Content.FindControl("lblCantTot")
        lblCantTotDesc = PanelSolCantidadProducto.Content.FindControl("lblCantTotDesc")
        cmdAceptar = PanelSolCantidadProducto.Content.FindControl("cmdAceptaCantidadProducto")
        cmdCancelar = PanelSolCantidadProducto.Content.FindControl("cmdCancelaCantidadProducto")
        cmdAceptaPeso = PanelSolCantidadProducto.Content.FindControl("cmdAceptaCantidadConPeso")
        cmdCancelaPeso = PanelSolCantidadProducto.Content.FindControl("cmdCancelaCantidadConPeso")
        cmdCierraCarga = PanelSolCantidadProducto.Content.FindControl("cmdCierraCargaProducto")
        txtCantidad = PanelSolCantidadProducto.Content.FindControl("txtCantidad")

        If _DatosCarga.IDCompania = Nothing Then
            _DatosCarga.IDCompania = VarRF.ObtieneValor(User.Identity.Name, "IDCompania")
        End If

        If _DatosCarga.IDProducto = Nothing Then
            _DatosCarga.IDProducto = VarRF.ObtieneValor(User.Identity.Name, "IDProducto")
        End If

        If _DatosCarga.NombreProducto = Nothing Then
            ProdObtener.IDCompania = _DatosCarga.IDCompania
            ProdObtener.IDProducto = _DatosCarga.IDProducto
            ProdObtener.SeleccionaProceso()
            If Not ProdObtener.Err Then
                _DatosCarga.NombreProducto = ProdObtener.Nombre
            End If
        End If

        lblProdCod.Text = _DatosCarga.IDProducto
        lblProdDesc.Text = _DatosCarga.NombreProducto

        'Si le surtido el producto que no tiene la validacion de peso, mando el formulario
        'para pedir solo la canitdad y no el peso
        If _DatosCarga.ConPeso = Nothing Then
            _DatosCarga.ConPeso = VarRF.ObtieneValor(User.Identity.Name, "ConPeso")
        End If
        If _DatosCarga.ConPeso = "NO" Then
            lblCantTot.Visible = False
            lblCantTotDesc.Visible = False

            cmdAceptar.Visible = True
            cmdCancelar.Visible = True

            cmdAceptaPeso.Visible = False
            cmdCancelaPeso.Visible = False
            cmdCierraCarga.Visible = False
        Else
            lblCantTot.Visible = True
            lblCantTotDesc.Visible = True

            cmdAceptar.Visible = False
            cmdCancelar.Visible = False

            cmdAceptaPeso.Visible = True
            cmdCancelaPeso.Visible = True
            cmdCierraCarga.Visible = True
            'Si la cantidad total anteriormente escaneada, muestro el valor en el label
            If _DatosCarga.CantidadTotal = Nothing Then
                ' For a Double, = Nothing tests for zero, so a total of 0 is reread from storage
                ' each time and rounded to nDECIMALES places.
                _DatosCarga.CantidadTotal = Math.Round(CType(VarRF.ObtieneValor(User.Identity.Name, "CantidadTotUsu"), Double), nDECIMALES)
            End If
            lblCantTotDesc.Text = _DatosCarga.CantidadTotal.ToString
        End If
        ' The entry box is always emptied so each accumulated amount is typed fresh.
        txtCantidad.Text = Nothing
        ActiveForm = frmSolCantidadProducto
    End Sub
#End Region
#End Region

#Region "Validaciones de datos"
    ''' <summary>
    ''' Checks that a numeric dock was typed and that the load class accepts a load there for this
    ''' user's warehouse. On success the dock text and the shipment, shipment detail, load type and
    ''' company values held in _DatosCarga are stored for later steps. Failures only set the error
    ''' text; the caller shows frmError.
    ''' </summary>
    Private Function _ValidaAndenPlacas() As Boolean
        Dim txtAndenID As TextBox, txtEtiquetaM As TextBox, lblError As Label
        Dim CargaCamion As New CargaCamion_Class, VarRF As New VariablesRF_Class
        Dim ValidaCarga As Boolean = False
        txtAndenID = PanelSolicitaAnden.Content.FindControl("txtAndenID")
        txtEtiquetaM = PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        If Trim(txtAndenID.Text) <> Nothing Then
            If IsNumeric(Trim(txtAndenID.Text)) Then
                _DatosCarga.IDBodega = VarRF.ObtieneValor(User.Identity.Name, "IDBodega")
                ' The text is converted to the Int64 field implicitly, which Option Strict Off
                ' allows.
                _DatosCarga.IDAnden = txtAndenID.Text
                If CargaCamion.ValidaCarga(User.Identity.Name, _DatosCarga.IDBodega, _DatosCarga.IDAnden,
                                           _DatosCarga.IDEmbarque, _DatosCarga.IDDetalleEmbarque,
                                           _DatosCarga.IDCompania,
                                           _DatosCarga.IDTipoCargaCamion) Then
                    ' The trimmed text is what gets stored, and _OtraEtiqueta later reads it back
                    ' as the dock.
                    VarRF.Escribe(User.Identity.Name, "IDAnden", Trim(txtAndenID.Text))
                    VarRF.Escribe(User.Identity.Name, "IDEmbarque", _DatosCarga.IDEmbarque)
                    VarRF.Escribe(User.Identity.Name, "IDDetalleEmbarque", _DatosCarga.IDDetalleEmbarque.ToString)
                    VarRF.Escribe(User.Identity.Name, "IDTipoCargaCamion", _DatosCarga.IDTipoCargaCamion.ToString)
                    VarRF.Escribe(User.Identity.Name, "IDCompania", _DatosCarga.IDCompania.ToString)

                    ValidaCarga = True
                Else
                    lblError.Text = CargaCamion.ErrorStr
                End If
            Else
                lblError.Text = "El anden debe ser un valor numérico"
            End If
        Else
            lblError.Text = "No ha indicado el anden en donde se realizara la carga"
        End If
        CargaCamion = Nothing
        VarRF = Nothing
        Return ValidaCarga
    End Function
    ''' <summary>
    ''' Accepts a non-blank master label of at most 15 characters and has the load class check it
    ''' against the stored warehouse and dock. The label is left in _DatosCarga.EtiquetaMaestra,
    ''' which cmdAceptaEtiquetaM_Click then reserves.
    ''' </summary>
    Private Function _ValidaEtiquetaCarga() As Boolean
        Dim txtEtiquetaM As TextBox
        Dim lblError As Label, CargaCamion As New CargaCamion_Class, VarRF As New VariablesRF_Class
        Dim ValidaEtiqueta As Boolean = False

        txtEtiquetaM = PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If Trim(txtEtiquetaM.Text) <> Nothing Then
            Dim EtiqLen As Integer
            txtEtiquetaM.Text.Trim()
            EtiqLen = txtEtiquetaM.Text.Length

            If EtiqLen <= 15 Then

                _DatosCarga.IDBodega = VarRF.ObtieneValor(User.Identity.Name, "IDBodega")
                _DatosCarga.IDAnden = VarRF.ObtieneValor(User.Identity.Name, "IDAnden")
                _DatosCarga.EtiquetaMaestra = txtEtiquetaM.Text
                If CargaCamion.ValidaEtiqueta(_DatosCarga.IDBodega, _DatosCarga.IDAnden, _
                                                    _DatosCarga.EtiquetaMaestra, _
                                                    User.Identity.Name) Then
                    ValidaEtiqueta = True
                Else
                    lblError.Text = CargaCamion.ErrorStr
                End If
            Else
                lblError.Text = "La longitud de la etiqueta maestra no debe exceder los 15 caracteres"
            End If

        Else
            lblError.Text = "No ha indicado la etiqueta de carga a validar"
        End If
        CargaCamion = Nothing
        VarRF = Nothing
        Return ValidaEtiqueta
    End Function
#End Region

    ''' <summary>
    ''' Records the loaded quantity held in _DatosCarga.CantidadUsuario; callers must set that field
    ''' first, because _ObtieneDatosProceso refreshes ids and name but not the quantity. On success
    ''' a confirmation is shown on the error form with OtroProductoCargar as the resume step, so
    ''' Accept moves to the label's next product.
    ''' </summary>
    Private Sub _RegistraCargaProducto()
        Dim CargaCamion As New CargaCamion_Class, VarRF As New VariablesRF_Class, lblError As Label
        lblError = PanelError.Content.FindControl("lblErrorMsg")

        _ObtieneDatosProceso(VarRF)
        CargaCamion.RegistraCarga(_DatosCarga.EtiquetaMaestra, User.Identity.Name,
                                  _DatosCarga.IDBodega, _DatosCarga.IDCompania, _DatosCarga.IDProducto,
                                  _DatosCarga.IDRol, _DatosCarga.CantidadUsuario)
        If Not CargaCamion.Err Then
            lblError.Text = "Producto validado"
            ' The supervisor flag and the running total are cleared so the next product starts
            ' without authorization and from zero.
            VarRF.Elimina(User.Identity.Name, "EsSupervisor")
            VarRF.Escribe(User.Identity.Name, "FormaActual", "OtroProductoCargar")
            ActiveForm = frmError
            VarRF.Escribe(User.Identity.Name, "CantidadTotal", "0")
        Else
            lblError.Text = CargaCamion.ErrorStr
            ' On failure the resume step is left unchanged, so Accept returns to the step stored
            ' before.
            ActiveForm = frmError
        End If
        VarRF = Nothing
        CargaCamion = Nothing
    End Sub
    ''' <summary>
    ''' Queries the documents against which a loading shortage can be booked for the stored label,
    ''' company and product, binds them to the list and records the row count in nRegistros.
    ''' </summary>
    Private Sub _CargaDocumentos()
        Dim olDoctos As ObjectList, RegistroSurtido As New RegistroSurtido_Class, DatosDoctos As DataSet
        Dim VarRF As New VariablesRF_Class

        olDoctos = PanelSeleccionaDocto.Content.FindControl("olDoctos")
        _DatosCarga.nRegistros = 0
        _DatosCarga.EtiquetaMaestra = VarRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")
        _DatosCarga.IDCompania = VarRF.ObtieneValor(User.Identity.Name, "IDCompania")
        _DatosCarga.IDProducto = VarRF.ObtieneValor(User.Identity.Name, "IDProducto")

        RegistroSurtido.IDCompania = _DatosCarga.IDCompania
        RegistroSurtido.IDProducto = _DatosCarga.IDProducto
        RegistroSurtido.EtiquetaMaestra = _DatosCarga.EtiquetaMaestra
        DatosDoctos = RegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.DocumentosParaMermaCarga)
        If Not RegistroSurtido.Err Then
            _DatosCarga.nRegistros = DatosDoctos.Tables(0).Rows.Count
            olDoctos.DataSource = DatosDoctos
            olDoctos.DataBind()
        End If
        VarRF = Nothing
        If DatosDoctos IsNot Nothing Then
            DatosDoctos.Dispose()
            DatosDoctos = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Returns -1 when more than one document exists and 0 otherwise; -1 is True in Visual Basic,
    ''' so an If on the result takes the selection path only for two or more documents.
    ''' </summary>
    Public Function _ValidaSeleccionDocto() As Integer
        _CargaDocumentos()
        If _DatosCarga.nRegistros > 1 Then
            Return -1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' The document list is reloaded on every activation, including after each partial booking in
    ''' olDoctos_command.
    ''' </summary>
    Private Sub _ActivafrmSeleccionaDocto()
        Dim VarRF As New VariablesRF_Class
        'Se activa la forma de Registrar Faltantes
        _CargaDocumentos()
        ActiveForm = frmSeleccionaDocto
    End Sub
    ''' <summary>
    ''' Concatenates, in collection order, every request parameter key that starts with "_ctl"
    ''' (InStr returns 1 only for a match at the start), stopping after the ASP.NET_SessionId key or
    ''' at the end of the collection.
    ''' </summary>
    Private Function _cadenaDeFlujo() As String
        Dim i As Double = 0
        Dim key As String = Nothing
        Dim formas As String = Nothing
        Do
            key = Page.Request.Params.Keys(CInt(i))
            If InStr(key, "_ctl") = 1 Then
                formas &= key
            End If
            i += 1
        Loop While i < Page.Request.Params.Count And key <> "ASP.NET_SessionId"
        Return formas
    End Function

    'Botones del Object List
    Public Sub addCommand(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        ' Runs when the list shows a row's commands; adds the command built in Page_Load so the
        ' row can be picked.
        Dim olDoctos As ObjectList
        olDoctos = PanelSeleccionaDocto.Content.FindControl("olDoctos")
        'Agrega comandos
        olDoctos.Commands.Add(cmdSelDocto)
    End Sub
    ''' <summary>
    ''' Books part of the pending loss against the chosen document: the amount is the smaller of the
    ''' stored CantidadMerma and the document's supplied quantity. E.g. merma 5 against a document
    ''' with 3 books 3 and leaves 2, so the list is shown again; merma 2 against 3 books 2, reaches
    ''' zero, and the accumulated total is then registered.
    ''' </summary>
    Public Sub olDoctos_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim lblError As Label, VarRF As New VariablesRF_Class, CargaCamion As New CargaCamion_Class
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        If e.CommandName = "Seleccionar" Then
            ' Row fields are read by position (0 document, 1 detail, 2 sub-detail, 4 supplied
            ' quantity), so the query's column order must match.
            _DatosCarga.IDDocumentoSalida = e.ListItem(0)
            _DatosCarga.IDDetalleSalida = CLng(e.ListItem(1))
            _DatosCarga.IDSubDetalleSalida = CLng(e.ListItem(2))
            _DatosCarga.CantidadSurtidaDocto = e.ListItem(4)

            _DatosCarga.CantidadMerma = VarRF.ObtieneValor(User.Identity.Name, "CantidadMerma")
            If _DatosCarga.CantidadMerma <= _DatosCarga.CantidadSurtidaDocto Then
                _DatosCarga.CantidadFaltanteDocto = _DatosCarga.CantidadMerma
            Else
                _DatosCarga.CantidadFaltanteDocto = _DatosCarga.CantidadSurtidaDocto
            End If

            _DatosCarga.EtiquetaMaestra = VarRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")

            CargaCamion.RegistraFaltante(_DatosCarga.IDDocumentoSalida, _
                                         _DatosCarga.IDDetalleSalida, _
                                         _DatosCarga.IDSubDetalleSalida, _
                                         _DatosCarga.EtiquetaMaestra, _
                                         _DatosCarga.CantidadFaltanteDocto)
            If Not CargaCamion.Err Then
                _DatosCarga.CantidadMerma = _DatosCarga.CantidadMerma - _DatosCarga.CantidadFaltanteDocto
                'Si la Merma Ya Se registro completa, procede a registrarse la cantidad escaneada
                If _DatosCarga.CantidadMerma = 0 Then
                    _DatosCarga.CantidadTotal = VarRF.ObtieneValor(User.Identity.Name, "CantidadTotal")
                    _DatosCarga.IDBodega = VarRF.ObtieneValor(User.Identity.Name, "IDBodega")
                    _DatosCarga.IDCompania = VarRF.ObtieneValor(User.Identity.Name, "IDCompania")
                    _DatosCarga.IDProducto = VarRF.ObtieneValor(User.Identity.Name, "IDProducto")
                    _DatosCarga.IDRol = VarRF.ObtieneValor(User.Identity.Name, "IDRol")
                    ' The accumulated total, not the system quantity, is registered, because
                    ' _RegistraCargaProducto takes the amount from CantidadUsuario.
                    _DatosCarga.CantidadUsuario = _DatosCarga.CantidadTotal
                    _RegistraCargaProducto()
                Else
                    ' The remainder is stored so the next selection continues from it.
                    VarRF.Escribe(User.Identity.Name, "CantidadMerma", _DatosCarga.CantidadMerma.ToString)
                    VarRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionaDocto")
                    _ActivafrmSeleccionaDocto()
                End If
            Else
                lblError.Text = CargaCamion.ErrorStr
                ActiveForm = frmError
            End If
        End If
        VarRF = Nothing
        CargaCamion = Nothing
    End Sub
#Region "Registra seleccion de cantidades"
    ''' <summary>
    ''' Accumulating entry for weighed products: each accepted amount is added to the stored running
    ''' total and compared with the system quantity, all rounded to nDECIMALES places. With 10
    ''' expected, entries 4 then 6 reach 10 and register; 4 alone stores 4 and asks again; 4 then 7
    ''' stores 11 and requires a supervisor.
    ''' </summary>
    Public Sub cmdAceptaCantidadConPeso_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim txtCantidad As TextBox, lblError As Label
        Dim txtPass As TextBox, txtIDUsuarioSup As TextBox

        txtCantidad = PanelSolCantidadProducto.Content.FindControl("txtCantidad")
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        txtPass = PanelPswSupervisor.Content.FindControl("txtPasswordSup")
        txtIDUsuarioSup = PanelPswSupervisor.Content.FindControl("txtIDUsuarioSup")

        Dim CargaCamion As New CargaCamion_Class
        Dim VarRF As New VariablesRF_Class

        ' ValidaFormaRF must accept this step on this page; otherwise frmError is shown and
        ' nothing else is checked.
        If ValidaFormaRF(User.Identity.Name, "frmSolCantidadProducto", _URLActual, lblError.Text) Then
            If Trim(txtCantidad.Text) <> Nothing Then
                If IsNumeric(Trim(txtCantidad.Text)) Then
                    ' The text is compared with 0 through implicit conversion; zero is refused
                    ' here, while plain entry allows it.
                    If txtCantidad.Text > 0 Then
                        _DatosCarga.CantidadSistema = Math.Round(CType(VarRF.ObtieneValor(User.Identity.Name, "CantidadSistema"), Double), nDECIMALES)
                        _DatosCarga.CantidadUsuario = Math.Round(CType(txtCantidad.Text, Double), nDECIMALES)
                        _DatosCarga.CantidadTotal = Math.Round(CType(VarRF.ObtieneValor(User.Identity.Name, "CantidadTotal"), Double), nDECIMALES)
                        _DatosCarga.CantidadTotal += _DatosCarga.CantidadUsuario
                        ' Rounding again after the addition removes floating-point residue that
                        ' could otherwise make the equality test below fail.
                        _DatosCarga.CantidadTotal = Math.Round(_DatosCarga.CantidadTotal, nDECIMALES)

                        If _DatosCarga.CantidadSistema = _DatosCarga.CantidadTotal Then
                            'Registra la cantidad escaneada
                            _DatosCarga.CantidadUsuario = _DatosCarga.CantidadTotal
                            _RegistraCargaProducto()
                        Else
                            If _DatosCarga.CantidadTotal < _DatosCarga.CantidadSistema Then
                                'Regresa a la opcion de seleccion de cantidad  escaneada del producto, para continuarlo introduciendo
                                VarRF.Escribe(User.Identity.Name, "CantidadTotal", _DatosCarga.CantidadTotal.ToString)
                                txtCantidad.Text = Nothing
                                _ActivafrmSolCantidadProducto()
                            Else
                                ' The over-total is stored so the supervisor step can compute how
                                ' much must be returned.
                                VarRF.Escribe(User.Identity.Name, "CantidadTotal", _DatosCarga.CantidadTotal.ToString)
                                lblError.Text = "Existen diferencia entre lo surtido y lo que se especifica en la carga para el producto "
                                lblError.Text &= _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
                                lblError.Text &= ". Se requiere la presencia del supervisor para confirmar"
                                txtPass.Text = Nothing
                                txtIDUsuarioSup.Text = Nothing
                                txtCantidad.Text = Nothing
                                VarRF.Escribe(User.Identity.Name, "FormaActual", "frmPswSupervisor")
                                ActiveForm = frmError
                            End If
                        End If

                    Else
                        lblError.Text = "La cantidad tiene que ser un valor positivo mayor a cero"
                        ActiveForm = frmError
                    End If
                Else
                    lblError.Text = "La cantidad tiene que ser un valor númerico"
                    ActiveForm = frmError
                End If
            Else
                lblError.Text = "No ha indicado la cantidad"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        VarRF = Nothing
    End Sub
    ''' <summary>
    ''' Ends weighed entry early: the stored running total is left as it is and the supervisor step
    ''' then compares it with the system quantity to ask for a return or an adjustment.
    ''' </summary>
    Public Sub cmdCierraCargaProducto_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim lblError As Label
        Dim txtPass As TextBox, txtIDUsuarioSup As TextBox

        lblError = PanelError.Content.FindControl("lblErrorMsg")
        txtPass = PanelPswSupervisor.Content.FindControl("txtPasswordSup")
        txtIDUsuarioSup = PanelPswSupervisor.Content.FindControl("txtIDUsuarioSup")

        Dim VarRF As New VariablesRF_Class

        If ValidaFormaRF(User.Identity.Name, "frmSolCantidadProducto", _URLActual, lblError.Text) Then

            lblError.Text = "Existen diferencia entre lo surtido y lo que se especifica en la carga para el producto "
            lblError.Text &= _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
            lblError.Text &= ". Se requiere la presencia del supervisor para confirmar"
            txtPass.Text = Nothing
            txtIDUsuarioSup.Text = Nothing
            VarRF.Escribe(User.Identity.Name, "FormaActual", "frmPswSupervisor")
            ActiveForm = frmError
        Else
            ActiveForm = frmError
        End If
    End Sub
#End Region
#Region "Registra Validacion Producto"
    ''' <summary>
    ''' After a successful product check the resume step moves to quantity entry before the form is
    ''' shown, so a reload or error Accept lands on quantity entry.
    ''' </summary>
    Public Sub cmdAceptaValProducto_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim lblError As Label, VarRF As New VariablesRF_Class
        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(User.Identity.Name, "frmValidaProducto", _URLActual, lblError.Text) Then
            If _ValidaProducto() Then
                VarRF.Escribe(User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
                _ActivafrmSolCantidadProducto()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        VarRF = Nothing
    End Sub
    ''' <summary>
    ''' Cancelling the product check releases the label; if the release fails the user is returned
    ''' to this check.
    ''' </summary>
    Public Sub cmdCancelaValProducto_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim lblError As Label

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(User.Identity.Name, "frmValidaProducto", _URLActual, lblError.Text) Then
            _CancelaCargaEtiqueta("frmValidaProducto")
        Else
            ActiveForm = frmError
        End If
    End Sub
#End Region
#Region "Registra Ajuste"
    ''' <summary>
    ''' Declining the adjustment drops the supervisor flag and sends the user back to quantity entry
    ''' to count again.
    ''' </summary>
    Public Sub cmdCancelaAjuste_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim lblError As Label, VarRF As New VariablesRF_Class
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(User.Identity.Name, "frmConfirmaAjuste", _URLActual, lblError.Text) Then
            VarRF.Elimina(User.Identity.Name, "EsSupervisor")
            VarRF.Escribe(User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
            _ActivafrmSolCantidadProducto()
        Else
            ActiveForm = frmError
        End If
        VarRF = Nothing
    End Sub
    ''' <summary>
    ''' Accepts the shortage. Plain products register the stored CantidadUsuario as it is. Weighed
    ''' products with a positive total go to document selection when two or more documents exist;
    ''' otherwise the total is registered directly.
    ''' </summary>
    Public Sub cmdAceptaAjuste_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim VarRF As New VariablesRF_Class
        Dim lblError As Label
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(User.Identity.Name, "frmConfirmaAjuste", _URLActual, lblError.Text) Then
            _DatosCarga.ConPeso = VarRF.ObtieneValor(User.Identity.Name, "ConPeso")
            If _DatosCarga.ConPeso = "NO" Then
                _DatosCarga.CantidadUsuario = VarRF.ObtieneValor(User.Identity.Name, "CantidadUsuario")
                _RegistraCargaProducto()
            Else
                'En caso de trabajar con Validaciones en Pares de Peso y Cantidad
                _DatosCarga.CantidadTotal = VarRF.ObtieneValor(User.Identity.Name, "CantidadTotal")
                If _DatosCarga.CantidadTotal > 0 Then
                    If _ValidaSeleccionDocto() Then
                        'Registrar Faltantes
                        VarRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionaDocto")
                        _ActivafrmSeleccionaDocto()
                        'Tiene que activar el control de documentos que van a realizar la mermaza
                    Else
                        _DatosCarga.CantidadUsuario = _DatosCarga.CantidadTotal
                        _RegistraCargaProducto()
                    End If
                Else
                    ' A total of zero or less skips document selection and registers that total.
                    _DatosCarga.CantidadUsuario = _DatosCarga.CantidadTotal
                    _RegistraCargaProducto()
                End If
            End If
        Else
            ActiveForm = frmError
        End If
        VarRF = Nothing
    End Sub
#End Region
#Region "Registra la validación del Supervisor"
    ''' <summary>
    ''' Supervisor sign-in, checked against the stored warehouse and company. For plain products it
    ''' stores EsSupervisor "SI" and the supervisor id and reopens quantity entry, so the next
    ''' confirmed mismatch goes to the adjustment question instead of back here. For weighed
    ''' products the stored total is compared with the system quantity.
    ''' </summary>
    Public Sub cmdAceptarPsw_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim lblError As Label
        Dim txtPass As TextBox, txtIDUsuarioSup As TextBox
        Dim lblPreguntaConfirmacion As Label

        lblError = PanelError.Content.FindControl("lblErrorMsg")
        txtPass = PanelPswSupervisor.Content.FindControl("txtPasswordSup")
        txtIDUsuarioSup = PanelPswSupervisor.Content.FindControl("txtIDUsuarioSup")
        lblPreguntaConfirmacion = PanelConfirmaAjuste.Content.FindControl("lblPreguntaConfirmacion")

        Dim VarRF As New VariablesRF_Class
        Dim Supervisor As New UsuarioBodegaCompania_Class

        If ValidaFormaRF(User.Identity.Name, "frmPswSupervisor", _URLActual, lblError.Text) Then
            If Trim(txtIDUsuarioSup.Text) <> Nothing Then
                If Trim(txtPass.Text) <> Nothing Then
                    _DatosCarga.IDBodega = VarRF.ObtieneValor(User.Identity.Name, "IDBodega")
                    _DatosCarga.IDCompania = VarRF.ObtieneValor(User.Identity.Name, "IDCompania")

                    If Supervisor.ValidaSupervisor(Trim(txtIDUsuarioSup.Text), _DatosCarga.IDBodega, _
                                                   _DatosCarga.IDCompania, Trim(txtPass.Text)) Then
                        _DatosCarga.ConPeso = VarRF.ObtieneValor(User.Identity.Name, "ConPeso")
                        If _DatosCarga.ConPeso = "NO" Then
                            'Si fue autorizada la salida del producto, entonces puede cargar el pallet
                            'Registra Cantidad Total del Producto
                            VarRF.Escribe(User.Identity.Name, "EsSupervisor", "SI")
                            VarRF.Escribe(User.Identity.Name, "IDUsuarioSup", Trim(txtIDUsuarioSup.Text))
                            VarRF.Escribe(User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
                            _ActivafrmSolCantidadProducto()
                        Else
                            'Se registra de forma diferente la carga del producto
                            _DatosCarga.CantidadTotal = Math.Round(CType(VarRF.ObtieneValor(User.Identity.Name, "CantidadTotal"), Double), nDECIMALES)
                            _DatosCarga.CantidadSistema = Math.Round(CType(VarRF.ObtieneValor(User.Identity.Name, "CantidadSistema"), Double), nDECIMALES)
                            If _DatosCarga.CantidadTotal > _DatosCarga.CantidadSistema Then
                                Dim NumRegs As Double
                                'En caso de que se haya escrito una cantidad superior a la que se especifico en el sistema
                                'solicita nuevamente las piezas que se suponian tenia que cargarse ya que se le paso al cliente
                                NumRegs = _DatosCarga.CantidadTotal - _DatosCarga.CantidadSistema
                                lblError.Text = "Debe regresar al almacén " & NumRegs.ToString & " Unidades del producto "
                                lblError.Text &= _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
                                lblError.Text &= " y realizar la validación nuevamente"
                                VarRF.Escribe(User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
                                ' The total is reset to 0 so the recount starts fresh.
                                VarRF.Escribe(User.Identity.Name, "CantidadTotal", "0")
                                ActiveForm = frmError
                            Else
                                ' An equal total matches neither branch, and ActiveForm stays as
                                ' it was.
                                If _DatosCarga.CantidadTotal < _DatosCarga.CantidadSistema Then
                                    'En caso de que la Cantidad Capturada sea Menor a la Que hay en Sistema del Producto
                                    Dim NumRegs As Double
                                    'El usuario tiene que contestar si va a tomar la diferencia como merma
                                    'Cargar la cantidad que decidio pasarle y el faltante a regsitrar como merma
                                    NumRegs = _DatosCarga.CantidadSistema - _DatosCarga.CantidadTotal
                                    ' This is the amount olDoctos_command later books against
                                    ' documents; e.g. 10 expected and 7 totaled stores 3.
                                    VarRF.Escribe(User.Identity.Name, "CantidadMerma", NumRegs.ToString)
                                    lblPreguntaConfirmacion.Text = "Faltan " & NumRegs.ToString & " unidades para el producto "
                                    lblPreguntaConfirmacion.Text &= _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
                                    lblPreguntaConfirmacion.Text &= " ¿Desea realizar el ajuste y registrar la perdida o merma?"
                                    VarRF.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaAjuste")
                                    ActiveForm = frmConfirmaAjuste
                                End If
                            End If
                        End If
                    Else
                        'No se pudo validar al supervisor
                        lblError.Text = Supervisor.ErrorStr
                        ActiveForm = frmError
                    End If
                Else
                    lblError.Text = "No ha indicado el password"
                    ActiveForm = frmError
                End If
            Else
                lblError.Text = "No ha indicado el ID del usuario supervisor"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        Supervisor = Nothing
        VarRF = Nothing
    End Sub
#End Region
#Region "Registra Validación de Cantidades"
    ''' <summary>
    ''' Second entry of a quantity that differed from the system quantity. Both entries must match
    ''' after rounding. Without authorization the user is sent to supervisor sign-in; with it, a
    ''' surplus asks for units to be returned and a shortage asks the adjustment question. E.g.
    ''' system 10, entered 8 twice, authorized: asks about 2 missing units.
    ''' </summary>
    Public Sub cmdAceptaConfirmaCantidad_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim txtCantidad As TextBox, lblError As Label
        Dim lblPreguntaConfirmacion As Label
        Dim txtPass As TextBox, txtIDUsuarioSup As TextBox

        Dim lblProdCod As Label, lblProdDesc As Label, txtCantidadPieza As TextBox
        Dim txtConfirmaCantidad As TextBox

        lblProdCod = PanelSolCantidadProducto.Content.FindControl("lblProductoID")
        lblProdDesc = PanelSolCantidadProducto.Content.FindControl("lblProductoDesc")
        txtCantidadPieza = PanelSolCantidadProducto.Content.FindControl("txtCantidad")
        txtConfirmaCantidad = PanelConfirmaCantidad.Content.FindControl("txtConfirmaCantidad")
        lblError = PanelError.Content.FindControl("lblErrorMsg")

        lblPreguntaConfirmacion = PanelConfirmaAjuste.Content.FindControl("lblPreguntaConfirmacion")
        txtPass = PanelPswSupervisor.Content.FindControl("txtPasswordSup")
        txtIDUsuarioSup = PanelPswSupervisor.Content.FindControl("txtIDUsuarioSup")

        Dim CargaCamion As New CargaCamion_Class
        Dim VarRF As New VariablesRF_Class

        If ValidaFormaRF(User.Identity.Name, "frmConfirmaCantidad", _URLActual, lblError.Text) Then
            If Trim(txtConfirmaCantidad.Text) <> Nothing Then
                If IsNumeric(Trim(txtConfirmaCantidad.Text)) Then
                    ' Zero is allowed here, so a full shortage can be confirmed.
                    If txtConfirmaCantidad.Text >= 0 Then
                        _DatosCarga.CantidadSistema = Math.Round(CType(VarRF.ObtieneValor(User.Identity.Name, "CantidadSistema"), Double), nDECIMALES)
                        _DatosCarga.CantidadUsuario = Math.Round(CType(VarRF.ObtieneValor(User.Identity.Name, "CantidadUsuario"), Double), nDECIMALES)
                        _DatosCarga.CantidadUsuario2 = Math.Round(CType(txtConfirmaCantidad.Text, Double), nDECIMALES)
                        If _DatosCarga.CantidadUsuario = _DatosCarga.CantidadUsuario2 Then
                            _ObtieneDatosProceso(VarRF)

                            _DatosCarga.EsSupervisor = VarRF.ObtieneValor(User.Identity.Name, "EsSupervisor")
                            If _DatosCarga.EsSupervisor = "SI" Then
                                If _DatosCarga.CantidadUsuario > _DatosCarga.CantidadSistema Then
                                    Dim NumRegs As Double
                                    'En caso de que se haya escrito una cantidad superior a la que se especifico en el sistema
                                    'solicita nuevamente las piezas que se suponian tenia que cargarse ya que se le paso al cliente
                                    NumRegs = _DatosCarga.CantidadUsuario - _DatosCarga.CantidadSistema
                                    lblError.Text = "Debe regresar al almacén " & NumRegs.ToString & " Unidades del producto "
                                    lblError.Text &= _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
                                    lblError.Text &= " y realizar la validación nuevamente"
                                    VarRF.Elimina(User.Identity.Name, "EsSupervisor")
                                    lblProdCod.Text = _DatosCarga.IDProducto
                                    lblProdDesc.Text = _DatosCarga.NombreProducto
                                    txtCantidadPieza.Text = Nothing
                                    VarRF.Escribe(User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
                                    ActiveForm = frmError
                                ElseIf _DatosCarga.CantidadUsuario < _DatosCarga.CantidadSistema Then
                                    Dim NumRegs As Double
                                    NumRegs = _DatosCarga.CantidadSistema - _DatosCarga.CantidadUsuario
                                    lblPreguntaConfirmacion.Text = "Faltan " & NumRegs.ToString & " unidades para el producto "
                                    lblPreguntaConfirmacion.Text &= _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
                                    lblPreguntaConfirmacion.Text &= " ¿Desea realizar el ajuste y registrar la perdida o merma?"
                                    VarRF.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaAjuste")
                                    ActiveForm = frmConfirmaAjuste
                                End If
                            Else
                                lblError.Text = "Existen diferencia entre lo surtido y lo que se especifica en la carga para el producto "
                                lblError.Text &= _DatosCarga.IDProducto & " " & _DatosCarga.NombreProducto
                                lblError.Text &= ". Se requiere la presencia del supervisor para confirmar"
                                txtPass.Text = Nothing
                                txtIDUsuarioSup.Text = Nothing
                                VarRF.Escribe(User.Identity.Name, "FormaActual", "frmPswSupervisor")
                                ActiveForm = frmError
                            End If
                        Else
                            ' The product is reloaded only so its code and name can be shown again
                            ' on the quantity form.
                            _ObtieneDatosProceso(VarRF)
                            lblError.Text = "Las cantidades no coinciden, verificar nuevamente el producto"
                            VarRF.Elimina(User.Identity.Name, "EsSupervisor")
                            lblProdCod.Text = _DatosCarga.IDProducto
                            lblProdDesc.Text = _DatosCarga.NombreProducto
                            txtCantidadPieza.Text = Nothing
                            VarRF.Escribe(User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
                            ActiveForm = frmError
                        End If
                    Else
                        lblError.Text = "La cantidad debe ser un valor positivo o cero"
                        ActiveForm = frmError
                    End If
                Else
                    lblError.Text = "La cantidad tiene que ser un valor númerico"
                    ActiveForm = frmError
                End If
            Else
                lblError.Text = "No ha indicado la cantidad"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        VarRF = Nothing
    End Sub
    ''' <summary>
    ''' Cancelling the confirmation releases the label; a failed release returns the user to the
    ''' confirmation.
    ''' </summary>
    Public Sub cmdCancelaConfirmaCantidad_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim lblError As Label
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(User.Identity.Name, "frmConfirmaCantidad", _URLActual, lblError.Text) Then
            _CancelaCargaEtiqueta("frmConfirmaCantidad")
        Else
            ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Plain entry: a quantity equal to the rounded system quantity is registered at once. Any
    ''' other value, zero included, is stored as CantidadUsuario and must be typed again on the
    ''' confirmation form. E.g. system 12: typing 12 registers, typing 11 asks for confirmation.
    ''' </summary>
    Public Sub cmdAceptaCantidadProducto_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim txtCantidad As TextBox, lblError As Label

        txtCantidad = PanelSolCantidadProducto.Content.FindControl("txtCantidad")
        lblError = PanelError.Content.FindControl("lblErrorMsg")

        Dim CargaCamion As New CargaCamion_Class
        Dim VarRF As New VariablesRF_Class

        If ValidaFormaRF(User.Identity.Name, "frmSolCantidadProducto", _URLActual, lblError.Text) Then
            If Trim(txtCantidad.Text) <> Nothing Then
                If IsNumeric(Trim(txtCantidad.Text)) Then
                    If txtCantidad.Text >= 0 Then
                        _DatosCarga.CantidadSistema = Math.Round(CType(VarRF.ObtieneValor(User.Identity.Name, "CantidadSistema"), Double), nDECIMALES)
                        _DatosCarga.CantidadUsuario = Math.Round(CType(txtCantidad.Text, Double), nDECIMALES)
                        If _DatosCarga.CantidadUsuario = _DatosCarga.CantidadSistema Then
                            _RegistraCargaProducto()
                        Else
                            ' The trimmed text is stored rather than the rounded number; the
                            ' confirmation handler rounds it again when reading.
                            VarRF.Escribe(User.Identity.Name, "CantidadUsuario", Trim(txtCantidad.Text))
                            VarRF.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaCantidad")
                            _ActivafrmConfirmaCantidad()
                        End If
                    Else
                        lblError.Text = "La cantidad tiene que ser un valor positivo o cero"
                        ActiveForm = frmError
                    End If
                Else
                    lblError.Text = "La cantidad tiene que ser un valor númerico"
                    ActiveForm = frmError
                End If
            Else
                lblError.Text = "No ha indicado la cantidad"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        VarRF = Nothing
    End Sub
    Public Sub cmdCancelaCantidadProducto_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim lblError As Label
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(User.Identity.Name, "frmSolCantidadProducto", _URLActual, lblError.Text) Then
            ' Cancelling quantity entry releases the label; a failed release returns here.
            _CancelaCargaEtiqueta("frmSolCantidadProducto")
        Else
            ActiveForm = frmError
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Takes a master label, validates it, and reserves it for this user unless a stored
    ''' EtiquetaMaestra variable already holds the same value. Once reserved, the label is stored
    ''' and the first product is fetched. Regl records the last step reached so an exception message
    ''' can name it.
    ''' </summary>
    Public Sub cmdAceptaEtiquetaM_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim txtEtiquetaM As TextBox, lblError As Label

        txtEtiquetaM = PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        lblError = PanelError.Content.FindControl("lblErrorMsg")

        Dim CargaCamion As New CargaCamion_Class
        Dim VarRF As New VariablesRF_Class
        Dim Regl As String = "0"
        Try

            Regl = "1"
            If ValidaFormaRF(User.Identity.Name, "frmSolEtiquetaMaestra", _URLActual, lblError.Text) Then
                Regl = "2"
                If _ValidaEtiquetaCarga() Then
                    Regl = "3"
                    VarRF.NombreVariable = "EtiquetaMaestra"
                    Regl = "4"
                    VarRF.Valor = Trim(txtEtiquetaM.Text)
                    Regl = "5"
                    ' A count of zero means no stored EtiquetaMaestra variable has this value; any
                    ' other count refuses the label.
                    If VarRF.CuentaPorCondicion(VariablesRF_Class.OpcionCuenta.CuentaPorVariableyValor) = 0 Then
                        Regl = "6"

                        'se puso aqui en cargaCamion
                        CargaCamion.ApartaEtiqueta(_DatosCarga.EtiquetaMaestra, User.Identity.Name)
                        Regl = "7"
                        If Not CargaCamion.Err Then
                            Regl = "8"
                            ' The label is stored only after a successful reservation, so a failed
                            ' attempt leaves no stored value that would block the next one.
                            VarRF.Escribe(User.Identity.Name, "EtiquetaMaestra", Trim(txtEtiquetaM.Text))
                            Regl = "9"
                            _ObtieneProductoCargar()
                            Regl = "10"
                        Else
                            Regl = "11"
                            ' Carriage returns in the message are replaced with spaces before it
                            ' is shown.
                            lblError.Text = CargaCamion.ErrorStr.Replace(vbCr, " ")
                            Regl = "12"
                            ActiveForm = frmError
                            Regl = "13"
                        End If
                    Else
                        Regl = "14"
                        lblError.Text = "La etiqueta se encuentra en uso por otro usuario u otro proceso"
                        Regl = "15"
                        ActiveForm = frmError
                        Regl = "16"
                    End If
                Else
                    Regl = "17"
                    ActiveForm = frmError
                End If
            Else
                Regl = "18"
                ActiveForm = frmError
            End If
        Catch ex As Exception
            ' The message carries the step number and the exception text.
            lblError.Text = "Reglon: " & Regl & " Error: " & ex.Message
            ActiveForm = frmError
        End Try
        CargaCamion = Nothing
        VarRF = Nothing
    End Sub
    Public Sub cmdCancelaEtiquetaM_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim lblError As Label
        lblError = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(User.Identity.Name, "frmSolEtiquetaMaestra", _URLActual, lblError.Text) Then
            ' Nothing is reserved yet at this step, so cancelling just clears the user's variables
            ' and leaves.
            _goBack()
        Else
            ActiveForm = frmError
        End If
    End Sub
    Public Sub cmdAceptaAnden_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim lblError As Label, VarRF As New VariablesRF_Class
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        ' A valid dock moves the resume step to the label form before showing it.
        If ValidaFormaRF(User.Identity.Name, "frmSolicitaAnden", _URLActual, lblError.Text) Then
            If _ValidaAndenPlacas() Then
                VarRF.Escribe(User.Identity.Name, "FormaActual", "frmSolEtiquetaMaestra")
                _ActivafrmSolEtiquetaMaestra()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        VarRF = Nothing
    End Sub
    Public Sub cmdCancelaAnden_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim lblError As Label
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        ' Cancelling at the dock step clears the user's variables and leaves.
        If ValidaFormaRF(User.Identity.Name, "frmSolicitaAnden", _URLActual, lblError.Text) Then
            _goBack()
        Else
            ActiveForm = frmError
        End If
    End Sub
    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Accept on the error form resumes at the stored step; see _errorResume.
        _errorResume()
    End Sub
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' From the no-access form the user is sent to the load submenu; stored variables are not
        ' cleared here.
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Carga")
    End Sub

    ''' <summary>
    ''' On the first request only: checks permissions, redirects when the stored URL names another
    ''' page, records this page as the current URL, then resumes the stored step or, when none can
    ''' be read, checks the user's warehouse registration and starts at the dock form. Postbacks
    ''' skip this and leave form choice to the event handlers.
    ''' </summary>
    Public Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _URLAnterior As String
        Dim lblError As Label, lblAcceso As Label
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        lblAcceso = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim varRF As New VariablesRF_Class
        ' Rebuilt on every request, postbacks included, because page fields do not survive between
        ' requests and addCommand adds it to the list.
        cmdSelDocto = New ObjectListCommand("Seleccionar", "Seleccionar")

        If Page.IsPostBack = False Then
            ' On a failed check the no-access form is shown with the message set into lblAcceso.
            If ValidaPermisosRF(User.Identity.Name, Session("Rol"), 1, _
                                8, 26, _
                                5, _URLActual, lblAcceso.Text) Then

                'En este bloque deben de buscar de que forma redireccionarme
                _URLAnterior = varRF.ObtieneValor(User.Identity.Name, "URL")
                'Si el flujo actual indica que vengo de una pagina externa al de carga (Por efecto del boton Back)
                If _URLAnterior <> Nothing AndAlso _URLAnterior <> _URLActual Then
                    RedirectToMobilePage(varRF.Valor)
                End If

                'Guardar Url Actual
                varRF.Escribe(User.Identity.Name, "URL", _URLActual)
                varRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
                If Not varRF.Err Then
                    _ActivaForma(varRF.Valor)
                Else
                    'Revisamos si se guardo el ID del Rol
                    If Not usuarioBodegaRF(User.Identity.Name, Session("Rol"), lblError.Text) Then
                        ' Without a valid warehouse registration the resume step is Menu, so
                        ' Accept on the error clears the variables and leaves.
                        varRF.Escribe(User.Identity.Name, "FormaActual", "Menu")
                        ActiveForm = frmError
                    Else
                        'Lo llevo a teclar la primera Etiqueta Maestra
                        varRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaAnden")
                        _ActivafrmSolicitaAnden()
                    End If
                End If
            Else
                ActiveForm = frmNoAcceso

            End If


        End If
        varRF = Nothing
        ' The style is applied to whichever form is active at the end of loading.
        AsignaEstiloRF(ActiveForm)

    End Sub

    ''' <summary>
    ''' When the page's view state has expired the user is sent to the time-out page.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub
End Class
