' Displays the details of one pallet transaction, identified by four key values passed in the
' query string: conjunto, date-time, user and transaction type. On the first request,
' InicializaForma copies these keys into text boxes and builds a return URL. refreshCampos then
' counts rows with that key through TransConjunto_Class. If any rows exist, it loads the record
' from the current transaction data; otherwise it uses HistTransConjunto_Class for the historical
' data. Both loaders rebuild the key from the text boxes, so the keys must be filled first, and
' both copy the result into the same set of text boxes.
Option Strict Off
Option Explicit On

Imports System.Web.HttpContext
Imports System.Data.SqlClient
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports LORSANIX.ModConstantes.ConstWMS

Public Class prod_ProductividadUsuarioTransaccionDet
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Carries the URL built by InicializaForma from the Url, UrlOrigen and NombreForma query
    ''' values plus the user and transaction type.
    ''' </summary>
    Protected WithEvents txtUrl As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' First of the four key boxes. It is filled from the query string, read back by every loader,
    ''' and then overwritten with the value the loaded record holds.
    ''' </summary>
    Protected WithEvents txtIDConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDocumentoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDetalleIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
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
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDDocumentoMovimientoInterno As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDocumentoSalida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDetalleSalida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSubdetalleSalida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDRol As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreRol As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEquipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEquipo As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Key box whose text is passed through CDate before each lookup, so it must hold a date the
    ''' current culture can parse or the lookup throws.
    ''' </summary>
    Protected WithEvents txtFechaHora As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The user recorded on the transaction, taken from the query string; unlike lblUsuario, it is
    ''' not the signed-in user.
    ''' </summary>
    Protected WithEvents txtIDUsuario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoTransaccion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoTransaccion As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Set by refreshCampos to show whether the record came from the current or the historical
    ''' data.
    ''' </summary>
    Protected WithEvents lblTitulo As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Copies every field of a loaded historical record into the text boxes. Numeric ids and
    ''' positions pass through IIf so that a zero value leaves the box empty instead of showing "0";
    ''' for example, IDUbicacion 0 gives an empty box and 15 gives "15". IIf returns Object, and
    ''' Option Strict Off lets that value be assigned to Text.
    ''' </summary>
    Private Sub AsignaControlesTH(ByVal _HistTransConjunto As HistTransConjunto_Class)
        txtIDConjunto.Text = _HistTransConjunto.IDConjunto
        txtFechaHora.Text = _HistTransConjunto.FechaHora
        txtIDUsuario.Text = _HistTransConjunto.IDUsuario
        txtIDTipoTransaccion.Text = _HistTransConjunto.IDTipoTransaccion
        txtNombreTipoTransaccion.Text = _HistTransConjunto.NombreTipoTransaccion
        txtIDBodega.Text = _HistTransConjunto.IDBodega
        txtNombreBodega.Text = _HistTransConjunto.NombreBodega
        txtIDCompania.Text = _HistTransConjunto.IDCompania
        txtNombreCompania.Text = _HistTransConjunto.NombreCompania
        txtIDTipoContenedor.Text = _HistTransConjunto.IDTipoContenedor
        txtNombreTipo.Text = _HistTransConjunto.NombreTipoContenedor
        txtIDContenedor.Text = _HistTransConjunto.IDContenedor
        txtIDDocumentoIngreso.Text = _HistTransConjunto.IDDocumentoIngreso
        txtIDDetalleIngreso.Text = _HistTransConjunto.IDDetalleIngreso
        txtIDDocumentoMovimientoInterno.Text = _HistTransConjunto.IDDocumentoMovimientoInterno
        txtIDDocumentoSalida.Text = _HistTransConjunto.IDDocumentoSalida
        txtIDDetalleSalida.Text = IIf(_HistTransConjunto.IDDetalleSalida = 0, Nothing, _HistTransConjunto.IDDetalleSalida)
        txtIDSubdetalleSalida.Text = IIf(_HistTransConjunto.IDSubdetalleSalida = 0, Nothing, _HistTransConjunto.IDSubdetalleSalida)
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
        ' Comparing with Nothing matches the default value of the property's type, so either a
        ' zero number or an empty string leaves the box blank.
        txtIDPasillo.Text = IIf(_HistTransConjunto.IDPasillo = Nothing, Nothing, _HistTransConjunto.IDPasillo)
        txtIDLado.Text = IIf(_HistTransConjunto.IDLado = 0, Nothing, _HistTransConjunto.IDLado)
        txtPosX.Text = IIf(_HistTransConjunto.PosX = 0, Nothing, _HistTransConjunto.PosX)
        txtPosY.Text = IIf(_HistTransConjunto.PosY = 0, Nothing, _HistTransConjunto.PosY)
        txtIDRol.Text = IIf(_HistTransConjunto.IDRol = 0, Nothing, _HistTransConjunto.IDRol)
        txtNombreRol.Text = _HistTransConjunto.NombreRol
        txtIDEquipo.Text = IIf(_HistTransConjunto.IDEquipo = 0, Nothing, _HistTransConjunto.IDEquipo)
        txtNombreEquipo.Text = _HistTransConjunto.NombreEquipo
        txtPosicion.Text = IIf(_HistTransConjunto.Posicion = 0, Nothing, _HistTransConjunto.Posicion)
        txtLoteInterno.Text = _HistTransConjunto.LoteInterno
        txtLoteFabricante.Text = _HistTransConjunto.LoteFabricante
        txtLoteProveedor.Text = _HistTransConjunto.LoteProveedor
        txtCajaXConjunto.Text = _HistTransConjunto.CajaXConjunto
        txtUnidadXCaja.Text = _HistTransConjunto.UnidadXCaja
        txtCajaXConjunto.Text = _HistTransConjunto.CajaXConjunto
        txtCantidad.Text = _HistTransConjunto.Cantidad
        txtFechaReanalisis.Text = _HistTransConjunto.FechaReanalisis
        txtFechaCaducidad.Text = _HistTransConjunto.FechaCaducidad
        txtObservacion.Text = _HistTransConjunto.Observacion
        txtNota1.Text = _HistTransConjunto.Nota1
        txtNota2.Text = _HistTransConjunto.Nota2
    End Sub
    ''' <summary>
    ''' Loads the historical record for the key held in the four key boxes. It trims the conjunto
    ''' and user but not the transaction type, and parses the date text with CDate before
    ''' ConvierteFechaHora. On success the record fills the form; on failure only the error is shown
    ''' and the form keeps its current contents.
    ''' </summary>
    Private Sub HistTransConjunto()
        Dim _HistTransConjunto As New HistTransConjunto_Class


        _HistTransConjunto.IDConjunto = txtIDConjunto.Text.Trim
        _HistTransConjunto.FechaHora = ConvierteFechaHora(CDate(txtFechaHora.Text))
        _HistTransConjunto.IDUsuario = txtIDUsuario.Text.Trim
        _HistTransConjunto.IDTipoTransaccion = txtIDTipoTransaccion.Text

        ' PorLlave selects a lookup by the key set just above. The result and any error are read
        ' back from the same object's properties, not from a return value.
        Call _HistTransConjunto.SeleccionaProceso(HistTransConjunto_Class.OpcionConsulta.PorLlave)
        ' Err and ErrorStr are checked after the call rather than caught as exceptions, so a
        ' failed lookup still renders the page with the error message.
        If _HistTransConjunto.Err Then
            Common_Class.DisplayError(Me, _HistTransConjunto.ErrorStr, False)
        Else
            AsignaControlesTH(_HistTransConjunto)
        End If

        _HistTransConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Does the same field-to-box mapping as AsignaControlesTH for a current transaction record,
    ''' including the zero-to-blank rule. Because refreshCampos may use either method, a field added
    ''' to one must also be added to the other.
    ''' </summary>
    Private Sub AsignaControlesT(ByVal _TransConjunto As TransConjunto_Class)
        txtIDConjunto.Text = _TransConjunto.IDConjunto
        txtFechaHora.Text = _TransConjunto.FechaHora
        txtIDUsuario.Text = _TransConjunto.IDUsuario
        txtIDTipoTransaccion.Text = _TransConjunto.IDTipoTransaccion
        txtNombreTipoTransaccion.Text = _TransConjunto.NombreTipoTransaccion
        txtIDBodega.Text = _TransConjunto.IDBodega
        txtNombreBodega.Text = _TransConjunto.NombreBodega
        txtIDCompania.Text = _TransConjunto.IDCompania
        txtNombreCompania.Text = _TransConjunto.NombreCompania
        txtIDTipoContenedor.Text = _TransConjunto.IDTipoContenedor
        txtNombreTipo.Text = _TransConjunto.NombreTipoContenedor
        txtIDContenedor.Text = _TransConjunto.IDContenedor
        txtIDDocumentoIngreso.Text = _TransConjunto.IDDocumentoIngreso
        txtIDDetalleIngreso.Text = _TransConjunto.IDDetalleIngreso
        txtIDDocumentoMovimientoInterno.Text = _TransConjunto.IDDocumentoMovimientoInterno
        txtIDDocumentoSalida.Text = _TransConjunto.IDDocumentoSalida
        txtIDDetalleSalida.Text = IIf(_TransConjunto.IDDetalleSalida = 0, Nothing, _TransConjunto.IDDetalleSalida)
        txtIDSubdetalleSalida.Text = IIf(_TransConjunto.IDSubdetalleSalida = 0, Nothing, _TransConjunto.IDSubdetalleSalida)
        txtIDEstadoCalidad.Text = _TransConjunto.IDEstadoCalidad
        txtNombreEstadoCalidad.Text = _TransConjunto.NombreEstadoCalidad
        txtIDProducto.Text = _TransConjunto.IDProducto
        txtNombreProducto.Text = _TransConjunto.NombreProducto
        txtIDUnidadMedida.Text = _TransConjunto.IDUnidadMedida
        txtNombreUnidadMedida.Text = _TransConjunto.NombreUnidadMedida
        txtIDUbicacion.Text = IIf(_TransConjunto.IDUbicacion = 0, Nothing, _TransConjunto.IDUbicacion)
        txtCapacidad.Text = IIf(_TransConjunto.Capacidad = 0, Nothing, _TransConjunto.Capacidad)
        txtIDNave.Text = IIf(_TransConjunto.IDNave = 0, Nothing, _TransConjunto.IDNave)
        txtIDArea.Text = IIf(_TransConjunto.IDArea = 0, Nothing, _TransConjunto.IDArea)
        txtIDSector.Text = IIf(_TransConjunto.IDSector = 0, Nothing, _TransConjunto.IDSector)
        txtIDPasillo.Text = IIf(_TransConjunto.IDPasillo = Nothing, Nothing, _TransConjunto.IDPasillo)
        txtIDLado.Text = IIf(_TransConjunto.IDLado = 0, Nothing, _TransConjunto.IDLado)
        txtPosX.Text = IIf(_TransConjunto.PosX = 0, Nothing, _TransConjunto.PosX)
        txtPosY.Text = IIf(_TransConjunto.PosY = 0, Nothing, _TransConjunto.PosY)
        txtIDRol.Text = IIf(_TransConjunto.IDRol = 0, Nothing, _TransConjunto.IDRol)
        txtNombreRol.Text = _TransConjunto.NombreRol
        txtIDEquipo.Text = IIf(_TransConjunto.IDEquipo = 0, Nothing, _TransConjunto.IDEquipo)
        txtNombreEquipo.Text = _TransConjunto.NombreEquipo
        txtPosicion.Text = IIf(_TransConjunto.Posicion = 0, Nothing, _TransConjunto.Posicion)
        txtLoteInterno.Text = _TransConjunto.LoteInterno
        txtLoteFabricante.Text = _TransConjunto.LoteFabricante
        txtLoteProveedor.Text = _TransConjunto.LoteProveedor
        txtCajaXConjunto.Text = _TransConjunto.CajaXConjunto
        txtUnidadXCaja.Text = _TransConjunto.UnidadXCaja
        txtCajaXConjunto.Text = _TransConjunto.CajaXConjunto
        txtCantidad.Text = _TransConjunto.Cantidad
        txtFechaReanalisis.Text = _TransConjunto.FechaReanalisis
        txtFechaCaducidad.Text = _TransConjunto.FechaCaducidad
        txtObservacion.Text = _TransConjunto.Observacion
        txtNota1.Text = _TransConjunto.Nota1
        txtNota2.Text = _TransConjunto.Nota2
    End Sub
    ''' <summary>
    ''' Loads the current transaction record for the key in the four key boxes. It builds the key
    ''' the same way as HistTransConjunto, but calls SeleccionaProceso with no lookup option, then
    ''' shows the error or fills the form.
    ''' </summary>
    Private Sub TransConjunto()
        Dim _TransConjunto As New TransConjunto_Class

        _TransConjunto.IDConjunto = txtIDConjunto.Text.Trim
        _TransConjunto.FechaHora = ConvierteFechaHora(CDate(txtFechaHora.Text))
        _TransConjunto.IDUsuario = txtIDUsuario.Text.Trim
        _TransConjunto.IDTipoTransaccion = txtIDTipoTransaccion.Text

        Call _TransConjunto.SeleccionaProceso()
        If _TransConjunto.Err Then
            Common_Class.DisplayError(Me, _TransConjunto.ErrorStr, False)
        Else
            AsignaControlesT(_TransConjunto)
        End If

        _TransConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Chooses the data source by counting rows that match the key in the current transaction data.
    ''' For example, a count of 1 sets the title to "Transacción pallet" and loads through
    ''' TransConjunto, while a count of 0 sets the historical title and loads through
    ''' HistTransConjunto. If the count itself fails, neither loader runs and only the key boxes
    ''' hold values.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _TransConjunto As New TransConjunto_Class


        _TransConjunto.IDConjunto = txtIDConjunto.Text.Trim
        ' The date is parsed here and again inside whichever loader runs, so an unparseable
        ' FechaHora throws here before any data is read.
        _TransConjunto.FechaHora = ConvierteFechaHora(CDate(txtFechaHora.Text))
        _TransConjunto.IDUsuario = txtIDUsuario.Text.Trim
        _TransConjunto.IDTipoTransaccion = txtIDTipoTransaccion.Text

        Dim _Cuenta As Long = _TransConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorLlave)

        If _TransConjunto.Err Then
            Common_Class.DisplayError(Me, _TransConjunto.ErrorStr, False)
        Else
            If _Cuenta > 0 Then
                lblTitulo.Text = "Transacción pallet"
                Call TransConjunto()
            Else
                lblTitulo.Text = "Histórico transacción pallet"
                Call HistTransConjunto()
            End If
        End If
        _TransConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Fills the four key boxes from the query string and builds the return URL. A missing query
    ''' key yields Nothing, which &amp; treats as an empty string, so the URL is still built with
    ''' that part empty. With Url=lista.aspx, user u1 and type 3, the result starts
    ''' "lista.aspx?IDUsuario=u1&amp;IDTipoTransaccion=3&amp;UrlOrigen=".
    ''' </summary>
    Private Sub InicializaForma()
        txtIDConjunto.Text = Page.Request.QueryString.Get("IDConjunto")
        txtFechaHora.Text = Page.Request.QueryString.Get("FechaHora")
        txtIDUsuario.Text = Page.Request.QueryString.Get("IDUsuario")
        txtIDTipoTransaccion.Text = Page.Request.QueryString.Get("IDTipoTransaccion")
        txtUrl.Text = Page.Request.QueryString.Get("Url") & "?" &
                            "IDUsuario=" & txtIDUsuario.Text.Trim & "&" &
                            "IDTipoTransaccion=" & txtIDTipoTransaccion.Text.ToString & "&" &
                            "UrlOrigen=" & Page.Request.QueryString.Get("UrlOrigen") & "&" &
                            "NombreForma=" & Page.Request.QueryString.Get("NombreForma")
    End Sub
    ''' <summary>
    ''' All work runs only on the first request; on postbacks the boxes keep their values through
    ''' view state and nothing is reloaded.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            ' Must run before refreshCampos, which reads the key boxes this call fills.
            Call InicializaForma()

            Call refreshCampos()

            ' Runs after the fields are filled, applying the company kept in Session("Cia") to the
            ' four boxes that hold conjunto, container and lot codes.
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDContenedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteProveedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteFabricante)
        End If

    End Sub
End Class
