' Displays the stored detail of one initial-inventory set and builds the link back to the page
' that opened it. On the first request, Page_Load copies the query-string values into text boxes
' and composes the return URL. It then loads the set named by txtIDConjunto through
' InventarioInicial_Class and copies its fields into the controls. InicializaForma must run before
' refreshCampos, because refreshCampos reads the set ID that InicializaForma puts in
' txtIDConjunto. Postbacks skip all of this, so the controls then show whatever they held before.
Imports Wms.Negocios

Public Class inv_InventarioInicialDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Holds the composed return URL; nothing in this class reads it back after it is set.
    ''' </summary>
    Protected WithEvents txtUrl As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCapacidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosX As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosY As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteFabricante As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteProveedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCajaXConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUnidadXCaja As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaReanalisis As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaCaducidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' These three boxes and txtIDBodega are filled from the query string, and their values are
    ''' used to rebuild the return URL's parameters.
    ''' </summary>
    Protected WithEvents txtIDTipoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalUbicaciones As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Web Forms. 
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Copies each property of an already loaded InventarioInicial_Class into the text box of
    ''' matching meaning. NombreTipoContenedor goes into txtNombreTipo, and the boxes receive the
    ''' values as given, with no formatting applied here.
    ''' </summary>
    Private Sub AsignaControles(ByVal _InventarioInicial As InventarioInicial_Class)
        txtIDConjunto.Text = _InventarioInicial.IDConjunto
        txtIDBodega.Text = _InventarioInicial.IDBodega
        txtNombreBodega.Text = _InventarioInicial.NombreBodega
        txtIDCompania.Text = _InventarioInicial.IDCompania
        txtNombreCompania.Text = _InventarioInicial.NombreCompania
        txtIDTipoContenedor.Text = _InventarioInicial.IDTipoContenedor
        txtNombreTipo.Text = _InventarioInicial.NombreTipoContenedor
        txtIDContenedor.Text = _InventarioInicial.IDContenedor
        txtIDEstadoCalidad.Text = _InventarioInicial.IDEstadoCalidad
        txtNombreEstadoCalidad.Text = _InventarioInicial.NombreEstadoCalidad
        txtIDProducto.Text = _InventarioInicial.IDProducto
        txtNombreProducto.Text = _InventarioInicial.NombreProducto
        txtIDUbicacion.Text = _InventarioInicial.IDUbicacion
        txtCapacidad.Text = _InventarioInicial.Capacidad
        txtIDNave.Text = _InventarioInicial.IDNave
        txtIDArea.Text = _InventarioInicial.IDArea
        txtIDSector.Text = _InventarioInicial.IDSector
        txtIDPasillo.Text = _InventarioInicial.IDPasillo
        txtIDLado.Text = _InventarioInicial.IDLado
        txtPosX.Text = _InventarioInicial.PosX
        txtPosY.Text = _InventarioInicial.PosY
        txtLoteFabricante.Text = _InventarioInicial.LoteFabricante
        txtLoteProveedor.Text = _InventarioInicial.LoteProveedor
        txtCajaXConjunto.Text = _InventarioInicial.CajaXConjunto
        txtUnidadXCaja.Text = _InventarioInicial.UnidadXCaja
        txtCajaXConjunto.Text = _InventarioInicial.CajaXConjunto
        txtCantidad.Text = _InventarioInicial.Cantidad
        txtFechaReanalisis.Text = _InventarioInicial.FechaReanalisis
        txtFechaCaducidad.Text = _InventarioInicial.FechaCaducidad
    End Sub

    ''' <summary>
    ''' Builds a fresh business object keyed only by the trimmed set ID and asks it to load itself
    ''' with SeleccionaProceso. If the object reports Err, its ErrorStr is shown and the controls
    ''' keep their query-string values. Otherwise every detail box is overwritten.
    ''' </summary>
    Private Sub refreshCampos()

        Dim _InventaroInicial As New InventarioInicial_Class

        _InventaroInicial.IDConjunto = txtIDConjunto.Text.Trim
        _InventaroInicial.SeleccionaProceso()
        ' The load result is signalled through the object's Err flag, which is checked here; an
        ' error does not stop the rest of Page_Load.
        If _InventaroInicial.Err Then
            Common_Class.DisplayError(Me, _InventaroInicial.ErrorStr, False)
        Else
            AsignaControles(_InventaroInicial)
        End If
        _InventaroInicial = Nothing

    End Sub
    ''' <summary>
    ''' Reads the caller's parameters into controls so that both refreshCampos and the return URL
    ''' can use them.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDConjunto.Text = Me.Page.Request.QueryString.Get("IDConjunto")
        txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        txtIDTipoIngreso.Text = Me.Page.Request.QueryString.Get("IDTipoIngreso")
        txtIDOrigen.Text = Me.Page.Request.QueryString.Get("IDOrigen")
        txtTotalUbicaciones.Text = Me.Page.Request.QueryString.Get("TotalUbicaciones")
        ' The base comes from UrlRetornoLocal applied to the Url parameter, and then the four
        ' values are appended. IDTipoIngreso and TotalUbicaciones pass through CInt, so a value of
        ' "07" is sent back as 7. A missing or non-numeric value makes CInt throw before the page
        ' renders. IDOrigen is trimmed, IDBodega is passed untrimmed, and IDConjunto is not
        ' carried back.
        txtUrl.Text = Common_Class.UrlRetornoLocal(Me.Page.Request.QueryString.Get("Url")) + "?IDBodega=" + txtIDBodega.Text + "&IDTipoIngreso=" + CStr(CInt(txtIDTipoIngreso.Text)) + "&IDOrigen=" + txtIDOrigen.Text.Trim + "&TotalUbicaciones=" + CStr(CInt(txtTotalUbicaciones.Text))
    End Sub
    ''' <summary>
    ''' All setup runs only when the page is first requested; later postbacks rely on view state to
    ''' keep the filled values.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            refreshCampos()
            ' Called with the session's company value for each of the four code boxes, after the
            ' data has been loaded into them.
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDContenedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteProveedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteFabricante)
        End If
    End Sub

End Class
