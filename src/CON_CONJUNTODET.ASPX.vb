' Shows one Conjunto record in read-only style on a Web Forms page. On the first request only,
' Page_Load reads the record key and the return address from the query string and looks the record
' up through Conjunto_Class. It then copies every property into its text box, or shows the lookup
' error, and finally applies a per-company setting from Session("Cia") to four of the boxes.
' InicializaForma must run before refreshCampos, because the lookup reads its key from
' txtIDConjunto. Postbacks reload nothing, so the boxes keep the values restored from view state.
Imports System.Web.UI.Page

Public Class con_ConjuntoDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents txtUrl As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjuntoFiltro As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDocumentoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDetalleIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUnidadMedida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUnidadMedida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCapacidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosX As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosY As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosicion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteInterno As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteFabricante As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteProveedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCajaXConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUnidadXCaja As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaReanalisis As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaCaducidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtObservacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNota1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNota2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada al método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Copies each Conjunto_Class property into its matching text box. It changes no record data
    ''' and makes no further calls. The text boxes are filled in the same order as the properties
    ''' are listed, and no value is checked before it is shown.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Conjunto As Conjunto_Class)
        txtIDConjunto.Text = _Conjunto.IDConjunto
        txtIDBodega.Text = _Conjunto.IDBodega
        txtNombreBodega.Text = _Conjunto.NombreBodega
        txtIDCompania.Text = _Conjunto.IDCompania
        txtNombreCompania.Text = _Conjunto.NombreCompania

        txtIDTipoContenedor.Text = _Conjunto.IDTipoContenedor
        txtNombreTipo.Text = _Conjunto.NombreTipoContenedor
        txtIDContenedor.Text = _Conjunto.IDContenedor
        txtIDDocumentoIngreso.Text = _Conjunto.IDDocumentoIngreso
        txtIDDetalleIngreso.Text = _Conjunto.IDDetalleIngreso
        txtIDEstadoCalidad.Text = _Conjunto.IDEstadoCalidad
        txtNombreEstadoCalidad.Text = _Conjunto.NombreEstadoCalidad
        txtIDProducto.Text = _Conjunto.IDProducto
        txtNombreProducto.Text = _Conjunto.NombreProducto
        txtIDUnidadMedida.Text = _Conjunto.IDUnidadMedida
        txtNombreUnidadMedida.Text = _Conjunto.NombreUnidadMedida
        ' For the location fields, IIf turns a zero into Nothing, which leaves the box empty
        ' instead of showing "0". For example, IDNave = 0 gives an empty txtIDNave, while IDNave =
        ' 7 gives "7". IIf evaluates both branches and returns an Object, which is converted to
        ' String on assignment.
        txtIDUbicacion.Text = IIf(_Conjunto.IDUbicacion = 0, Nothing, _Conjunto.IDUbicacion)
        txtCapacidad.Text = IIf(_Conjunto.Capacidad = 0, Nothing, _Conjunto.Capacidad)
        txtIDNave.Text = IIf(_Conjunto.IDNave = 0, Nothing, _Conjunto.IDNave)
        txtIDArea.Text = IIf(_Conjunto.IDArea = 0, Nothing, _Conjunto.IDArea)
        txtIDSector.Text = IIf(_Conjunto.IDSector = 0, Nothing, _Conjunto.IDSector)
        ' This field is compared with Nothing rather than 0. For a numeric property that is the
        ' same test as zero. For a String property, VB treats both Nothing and "" as equal to
        ' Nothing, so either leaves the box empty.
        txtIDPasillo.Text = IIf(_Conjunto.IDPasillo = Nothing, Nothing, _Conjunto.IDPasillo)
        txtIDLado.Text = IIf(_Conjunto.IDLado = 0, Nothing, _Conjunto.IDLado)
        txtPosX.Text = IIf(_Conjunto.PosX = 0, Nothing, _Conjunto.PosX)
        txtPosY.Text = IIf(_Conjunto.PosY = 0, Nothing, _Conjunto.PosY)
        txtPosicion.Text = IIf(_Conjunto.Posicion = 0, Nothing, _Conjunto.Posicion)
        txtLoteInterno.Text = _Conjunto.LoteInterno
        txtLoteFabricante.Text = _Conjunto.LoteFabricante
        txtLoteProveedor.Text = _Conjunto.LoteProveedor
        txtCajaXConjunto.Text = _Conjunto.CajaXConjunto
        txtUnidadXCaja.Text = _Conjunto.UnidadXCaja
        txtCajaXConjunto.Text = _Conjunto.CajaXConjunto
        txtCantidad.Text = _Conjunto.Cantidad
        txtFechaReanalisis.Text = _Conjunto.FechaReanalisis
        txtFechaCaducidad.Text = _Conjunto.FechaCaducidad
        txtObservacion.Text = _Conjunto.Observacion
        txtNota1.Text = _Conjunto.Nota1
        txtNota2.Text = _Conjunto.Nota2
    End Sub

    ''' <summary>
    ''' Loads the record whose key is in txtIDConjunto, using the SeleccionaLlave lookup option. The
    ''' key is trimmed first, so " 123 " is searched as "123". The key must already be set by
    ''' InicializaForma.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _Conjunto As New Conjunto_Class
        _Conjunto.IDConjunto = txtIDConjunto.Text.Trim
        _Conjunto.SeleccionaProceso(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        ' On failure the text boxes are left as they were, and ErrorStr is passed to
        ' Common_Class.DisplayError with False. On success AsignaControles fills the form.
        If (_Conjunto.Err) Then
            Common_Class.DisplayError(Me, _Conjunto.ErrorStr, False)
        Else
            AsignaControles(_Conjunto)
        End If
        _Conjunto = Nothing
    End Sub
    ''' <summary>
    ''' Takes the record key and the pieces of the return address from the query string. A missing
    ''' parameter gives Nothing, so a missing IDConjunto leaves an empty key for the lookup.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDConjunto.Text = Page.Request.QueryString.Get("IDConjunto")
        ' Builds the return address by plain concatenation, without re-encoding the values. For
        ' example, Url=lista.aspx, UrlOrigen=menu.aspx and NombreForma=F give
        ' "lista.aspx?UrlOrigen=menu.aspx&NombreForma=F". A missing part becomes an empty string
        ' but keeps its separator.
        txtUrl.Text = Page.Request.QueryString.Get("Url") & "?UrlOrigen=" & Page.Request.QueryString.Get("UrlOrigen") & "&NombreForma=" & Page.Request.QueryString.Get("NombreForma")
    End Sub
    ''' <summary>
    ''' All work happens on the first GET only. The user name is shown first, then the key and
    ''' return address are read, then the record is loaded. The company setting is applied last.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (Not Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            refreshCampos()
            ' Session("Cia") is passed as it stands. The same company value is applied to the key,
            ' container and both lot boxes after they have been filled.
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDContenedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteProveedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteFabricante)
        End If
    End Sub

End Class
