' Shows the stored details of one record (a conjunto) in text boxes, keyed by the IDConjunto query
' string value. On first load, Page_Load calls InicializaForma to copy query string values into
' the boxes and build the return link. It then calls refreshCampos, which counts current records
' with that key and loads either the current record (Vigente) or the history record (Historico).
' Each loader fills the boxes through its matching Asigna method. The text boxes are the only
' state these methods share, so the order of these calls decides which values end up shown.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class mi_ConjuntoDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        '
        InitializeComponent()
    End Sub

#End Region

#Region "Métodos Acceso a Datos"
    ''' <summary>
    ''' Copies each field of a loaded history record into its text box. Numeric fields such as
    ''' location, capacity and positions are shown blank when they are 0 rather than showing "0";
    ''' for example, a Capacidad of 0 leaves txtCapacidad empty, while 12 shows "12". Fields
    ''' compared with "= Nothing" follow VB rules, so a numeric field equal to 0 or a string that is
    ''' Nothing or "" also ends up blank. IIf evaluates both branches before choosing.
    ''' </summary>
    Private Sub AsignaControlesHistorico(ByVal _HistTransConjunto As HistTransConjunto_Class)
        txtIDConjunto.Text = _HistTransConjunto.IDConjunto
        txtIDBodega.Text = _HistTransConjunto.IDBodega
        txtNombreBodega.Text = _HistTransConjunto.NombreBodega
        txtIDCompania.Text = _HistTransConjunto.IDCompania
        txtNombreCompania.Text = _HistTransConjunto.NombreCompania
        txtIDTipoContenedor.Text = _HistTransConjunto.IDTipoContenedor
        txtNombreTipo.Text = _HistTransConjunto.NombreTipoContenedor
        txtIDContenedor.Text = _HistTransConjunto.IDContenedor
        txtIDDocumentoIngreso.Text = _HistTransConjunto.IDDocumentoIngreso
        txtIDDetalleIngreso.Text = _HistTransConjunto.IDDetalleIngreso
        txtIDEstadoCalidad.Text = _HistTransConjunto.IDEstadoCalidad
        txtNombreEstadoCalidad.Text = _HistTransConjunto.NombreEstadoCalidad
        txtIDProducto.Text = _HistTransConjunto.IDProducto
        txtNombreProducto.Text = _HistTransConjunto.NombreProducto
        txtIDUnidadMedida.Text = _HistTransConjunto.IDUnidadMedida
        txtNombreUnidadMedida.Text = _HistTransConjunto.NombreUnidadMedida
        txtIDUbicacion.Text = IIf(_HistTransConjunto.IDUbicacion = 0, Nothing, _HistTransConjunto.IDUbicacion)
        txtCapacidad.Text = IIf(_HistTransConjunto.Capacidad = 0, Nothing, _HistTransConjunto.Capacidad)
        txtIDNave.Text = IIf(_HistTransConjunto.IDNave = 0, Nothing, _HistTransConjunto.IDNave)
        txtIDArea.Text = IIf(_HistTransConjunto.IDArea = 0, Nothing, _HistTransConjunto.IDArea)
        txtIDSector.Text = IIf(_HistTransConjunto.IDSector = 0, Nothing, _HistTransConjunto.IDSector)
        txtIDPasillo.Text = IIf(_HistTransConjunto.IDPasillo = Nothing, Nothing, _HistTransConjunto.IDPasillo)

        txtIDLado.Text = IIf(_HistTransConjunto.IDLado = 0, Nothing, _HistTransConjunto.IDLado)
        txtPosX.Text = IIf(_HistTransConjunto.PosX = 0, Nothing, _HistTransConjunto.PosX)
        txtPosY.Text = IIf(_HistTransConjunto.PosY = 0, Nothing, _HistTransConjunto.PosY)
        txtIDDestino.Text = IIf(_HistTransConjunto.IDDestino = Nothing, Nothing, _HistTransConjunto.IDDestino)
        txtNombreDestino.Text = IIf(_HistTransConjunto.NombreDestino = Nothing, Nothing, _HistTransConjunto.NombreDestino)
        txtConjuntoOrigen.Text = IIf(_HistTransConjunto.ConjuntoOrigen = Nothing, Nothing, _HistTransConjunto.ConjuntoOrigen)
        txtEtiquetaMaestra.Text = IIf(_HistTransConjunto.EtiquetaMaestra = Nothing, Nothing, _HistTransConjunto.EtiquetaMaestra)

        txtPosicion.Text = IIf(_HistTransConjunto.Posicion = 0, Nothing, _HistTransConjunto.Posicion)
        txtLoteInterno.Text = _HistTransConjunto.LoteInterno
        txtLoteFabricante.Text = _HistTransConjunto.LoteFabricante
        txtLoteProveedor.Text = _HistTransConjunto.LoteProveedor
        txtFacturaOriginal.Text = IIf(_HistTransConjunto.FacturaOriginal = Nothing, Nothing, _HistTransConjunto.FacturaOriginal)
        txtIDRecepcionTransporte.Text = IIf(_HistTransConjunto.IDRecepcionTransporte = Nothing, Nothing, _HistTransConjunto.IDRecepcionTransporte)
        txtCajaXConjunto.Text = _HistTransConjunto.CajaXConjunto
        txtUnidadXCaja.Text = _HistTransConjunto.UnidadXCaja
        txtCajaXConjunto.Text = _HistTransConjunto.CajaXConjunto
        txtCantidad.Text = _HistTransConjunto.Cantidad
        txtFechaReanalisis.Text = _HistTransConjunto.FechaReanalisis
        txtFechaCaducidad.Text = _HistTransConjunto.FechaCaducidad
        txtObservacion.Text = _HistTransConjunto.Observacion
        txtNota1.Text = _HistTransConjunto.Nota1
        txtNota2.Text = _HistTransConjunto.Nota2
        ' This path always clears the manufacturing date box, whereas AsignaControles fills it
        ' from the current record.
        txtFechaFabricacion.Text = ""

    End Sub
    ''' <summary>
    ''' Same box-by-box mapping as AsignaControlesHistorico, but from a current record, and it also
    ''' fills FechaFabricacion, blanking it when it equals its type's default value.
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
        txtIDUbicacion.Text = IIf(_Conjunto.IDUbicacion = 0, Nothing, _Conjunto.IDUbicacion)
        txtCapacidad.Text = IIf(_Conjunto.Capacidad = 0, Nothing, _Conjunto.Capacidad)
        txtIDNave.Text = IIf(_Conjunto.IDNave = 0, Nothing, _Conjunto.IDNave)
        txtIDArea.Text = IIf(_Conjunto.IDArea = 0, Nothing, _Conjunto.IDArea)
        txtIDSector.Text = IIf(_Conjunto.IDSector = 0, Nothing, _Conjunto.IDSector)
        txtIDPasillo.Text = IIf(_Conjunto.IDPasillo = Nothing, Nothing, _Conjunto.IDPasillo)
        txtIDLado.Text = IIf(_Conjunto.IDLado = 0, Nothing, _Conjunto.IDLado)
        txtPosX.Text = IIf(_Conjunto.PosX = 0, Nothing, _Conjunto.PosX)
        txtPosY.Text = IIf(_Conjunto.PosY = 0, Nothing, _Conjunto.PosY)
        txtIDDestino.Text = IIf(_Conjunto.IDDestino = Nothing, Nothing, _Conjunto.IDDestino)
        txtNombreDestino.Text = IIf(_Conjunto.NombreDestino = Nothing, Nothing, _Conjunto.NombreDestino)
        txtConjuntoOrigen.Text = IIf(_Conjunto.ConjuntoOrigen = Nothing, Nothing, _Conjunto.ConjuntoOrigen)
        txtEtiquetaMaestra.Text = IIf(_Conjunto.EtiquetaMaestra = Nothing, Nothing, _Conjunto.EtiquetaMaestra)

        txtPosicion.Text = IIf(_Conjunto.Posicion = 0, Nothing, _Conjunto.Posicion)
        txtLoteInterno.Text = _Conjunto.LoteInterno
        txtLoteFabricante.Text = _Conjunto.LoteFabricante
        txtLoteProveedor.Text = _Conjunto.LoteProveedor
        txtFacturaOriginal.Text = IIf(_Conjunto.FacturaOriginal = Nothing, Nothing, _Conjunto.FacturaOriginal)
        txtIDRecepcionTransporte.Text = IIf(_Conjunto.IDRecepcionTransporte = Nothing, Nothing, _Conjunto.IDRecepcionTransporte)
        txtCajaXConjunto.Text = _Conjunto.CajaXConjunto
        txtUnidadXCaja.Text = _Conjunto.UnidadXCaja
        txtCajaXConjunto.Text = _Conjunto.CajaXConjunto
        txtCantidad.Text = _Conjunto.Cantidad
        txtFechaReanalisis.Text = _Conjunto.FechaReanalisis
        txtFechaCaducidad.Text = _Conjunto.FechaCaducidad
        txtObservacion.Text = _Conjunto.Observacion
        txtNota1.Text = _Conjunto.Nota1
        txtNota2.Text = _Conjunto.Nota2
        txtFechaFabricacion.Text = IIf(_Conjunto.FechaFabricacion = Nothing, Nothing, _Conjunto.FechaFabricacion)

    End Sub

    ''' <summary>
    ''' Loads the history record for the key now in txtIDConjunto, which still holds the query
    ''' string value because InicializaForma ran first. On error it shows the message and leaves the
    ''' boxes as InicializaForma set them.
    ''' </summary>
    Private Sub Historico()
        Dim _HistTransConjunto As New HistTransConjunto_Class

        _HistTransConjunto.IDConjunto = txtIDConjunto.Text.Trim
        ' Runs the CreaConjunto query option against the key set just above; the result fields and
        ' the Err/ErrorStr flags are read from the same object afterwards.
        _HistTransConjunto.SeleccionaProceso(HistTransConjunto_Class.OpcionConsulta.CreaConjunto)
        If _HistTransConjunto.Err Then
            Common_Class.DisplayError(Me, _HistTransConjunto.ErrorStr, False)
        Else
            AsignaControlesHistorico(_HistTransConjunto)
        End If
        _HistTransConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Loads the current record by its key with the SeleccionaLlave option. On error it shows the
    ''' message and changes no boxes; otherwise every box is overwritten from the record.
    ''' </summary>
    Private Sub Vigente()
        Dim _Conjunto As New Conjunto_Class

        _Conjunto.IDConjunto = txtIDConjunto.Text.Trim
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If _Conjunto.Err Then
            Common_Class.DisplayError(Me, _Conjunto.ErrorStr, False)
        Else
            AsignaControles(_Conjunto)
        End If
        _Conjunto = Nothing
    End Sub
    ''' <summary>
    ''' Decides which source to show. A count greater than 0 means a current record exists, so
    ''' Vigente is used; for example, a count of 1 loads the current record and a count of 0 falls
    ''' back to Historico. If the count call reports an error, only the error is shown and neither
    ''' loader runs.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _Conjunto As New Conjunto_Class
        Dim Resultado As Double
        _Conjunto.IDConjunto = txtIDConjunto.Text.Trim
        ' The count is requested by key with the CuentaPallet count type and comes back as a
        ' Double; only its sign relative to 0 is used.
        Resultado = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorLlave, Conjunto_Class.TipoCuenta.CuentaPallet)
        If _Conjunto.Err Then
            Common_Class.DisplayError(Me, _Conjunto.ErrorStr, False)
        ElseIf Resultado > 0 Then
            Vigente()
        Else
            Historico()
        End If
        _Conjunto = Nothing
    End Sub

#End Region
    ''' <summary>
    ''' Fills the key box and the filter boxes from the query string. A parameter that is absent
    ''' gives Nothing, which leaves the box empty, so the later Trim calls in this file operate on
    ''' an empty string.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDConjunto.Text = Page.Request.QueryString.Get("IDConjunto")
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        txtIDConjuntoFiltro.Text = Page.Request.QueryString.Get("IDConjuntoFiltro")
        txtIDDocumentoIngreso.Text = Page.Request.QueryString.Get("DocumentoIngreso")
        txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")
        txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")
        txtLoteInterno.Text = Page.Request.QueryString.Get("LoteInterno")
        txtIDEstadoCalidad.Text = Page.Request.QueryString.Get("IDEstadoCalidad")


        ' The return link is built from the query string values before the record load overwrites
        ' these boxes, so it carries the caller's filters, not the record's. If no relative Url
        ' parameter within this site is given, the link holds only the query part.
        txtUrl.Text = Common_Class.UrlRetornoLocal(Page.Request.QueryString.Get("Url")) + "?IDBodega=" + Server.UrlEncode(txtIDBodega.Text) + "&IDConjuntoFiltro=" + Server.UrlEncode(txtIDConjuntoFiltro.Text.Trim) + "&DocumentoIngreso=" + _
                      Server.UrlEncode(txtIDDocumentoIngreso.Text) + "&IDProducto=" + Server.UrlEncode(txtIDProducto.Text.Trim) + "&IDUbicacion=" + Server.UrlEncode(txtIDUbicacion.Text.Trim) + "&LoteInterno=" + Server.UrlEncode(txtLoteInterno.Text.Trim) + "&IDEstadoCalidad=" + Server.UrlEncode(txtIDEstadoCalidad.Text.Trim)

    End Sub
    ''' <summary>
    ''' The work runs only on the first request; on postback, Page_Load changes nothing and the
    ''' boxes keep whatever state they already have.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Introducir aquí el código de usuario para inicializar la página

        If Not Page.IsPostBack Then
            ' Shows the name of the authenticated user.
            lblUsuario.Text = User.Identity.Name
            ' This must run before refreshCampos, because the record key is read from
            ' txtIDConjunto and the return link must be built before loading replaces the filter
            ' boxes with record values.
            InicializaForma()
            refreshCampos()
            ' After the boxes are loaded, each of five boxes is passed to
            ' Common_Class.LongitudTextConjunto together with the session value stored under
            ' "Cia".
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDContenedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtConjuntoOrigen)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteProveedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteFabricante)
        End If
    End Sub
End Class
