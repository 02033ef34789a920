''' <summary>
''' Shows one detail line of an ingreso document in read-only text boxes. On first load, Page_Load
''' takes the document and detail keys from the query string and keeps them in txtDocto and
''' txtDetalleIngreso. It also builds a return URL in txtUrl, then calls refreshCampos.
''' refreshCampos reads those two boxes back, loads the record through
''' DetalleIngreso_Class.SeleccionaProceso and passes it to AsignaControles. The key boxes must be
''' filled before refreshCampos runs. On postbacks only the permission check runs, so the loaded
''' values are not refreshed.
''' </summary>
Public Class doc_IngresoDetDetalle
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtDocto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtProductoID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtProductoDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEdoIngresoID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEdoIngresoDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetalleIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblLoteFabricante As System.Web.UI.WebControls.Label
    Protected WithEvents txtLoteFabricante As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblLoteProveedor As System.Web.UI.WebControls.Label
    Protected WithEvents txtLoteProveedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblFacturaOriginal As System.Web.UI.WebControls.Label
    Protected WithEvents txtFacturaOriginal As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNumeroPartidaOriginal As System.Web.UI.WebControls.Label
    Protected WithEvents txtNumeroPartidaOriginal As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblCosto As System.Web.UI.WebControls.Label
    Protected WithEvents txtCosto As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblObservacion As System.Web.UI.WebControls.Label
    Protected WithEvents txtObs As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNota1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtNota1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNota2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtNota2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtUrl As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtBodegaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTipoIngresoID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidadPedida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidadImportada As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidadRecibida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidadAduana As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaCaducidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaFactura As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Copies the loaded record into the text boxes. Zero numbers and default dates are shown as
    ''' blank, so CantidadRecibida 0 shows an empty box and 12 shows "12".
    ''' </summary>
    Private Sub AsignaControles(ByVal _DetalleIngreso As DetalleIngreso_Class)
        ' A new Date holds the default Date value, which serves as the "no date" marker in the
        ' comparisons below.
        Dim dteTempo As New Date

        txtCompaniaID.Text = _DetalleIngreso.IDCompania
        txtCompaniaDesc.Text = _DetalleIngreso.NombreCompania

        txtProductoID.Text = _DetalleIngreso.IDProducto
        txtProductoDesc.Text = _DetalleIngreso.NombreProducto

        txtEdoIngresoID.Text = _DetalleIngreso.IDEstadoIngreso
        txtEdoIngresoDesc.Text = _DetalleIngreso.NombreEstadoIngreso

        txtLoteFabricante.Text = _DetalleIngreso.LoteFabricante
        txtLoteProveedor.Text = _DetalleIngreso.LoteProveedor
        txtFacturaOriginal.Text = _DetalleIngreso.FacturaOriginal
        txtNumeroPartidaOriginal.Text = IIf(_DetalleIngreso.NumeroPartidaOriginal = 0, Nothing, _DetalleIngreso.NumeroPartidaOriginal)

        ' IIf evaluates both branches, so ConvierteFecha is called even when the date equals the
        ' default and the box ends up blank.
        txtFechaFactura.Text = IIf(_DetalleIngreso.FechaFactura = dteTempo, Nothing, ConvierteFecha(_DetalleIngreso.FechaFactura))
        txtFechaCaducidad.Text = IIf(_DetalleIngreso.FechaCaducidad = dteTempo, Nothing, ConvierteFecha(_DetalleIngreso.FechaCaducidad))
        txtCantidadImportada.Text = IIf(_DetalleIngreso.CantidadImportada = 0, Nothing, _DetalleIngreso.CantidadImportada)
        ' Unlike the other quantities, CantidadPedida is shown as stored, so a zero appears as "0"
        ' rather than blank.
        txtCantidadPedida.Text = _DetalleIngreso.CantidadPedida

        txtCantidadRecibida.Text = IIf(_DetalleIngreso.CantidadRecibida = 0, Nothing, _DetalleIngreso.CantidadRecibida)
        txtCantidadAduana.Text = IIf(_DetalleIngreso.CantidadAduana = 0, Nothing, _DetalleIngreso.CantidadAduana)
        txtCosto.Text = IIf(_DetalleIngreso.Costo = 0, Nothing, _DetalleIngreso.Costo)
        txtObs.Text = _DetalleIngreso.Observacion
        txtNota1.Text = _DetalleIngreso.Nota1
        txtNota2.Text = _DetalleIngreso.Nota2

    End Sub

    ''' <summary>
    ''' Takes its keys from the text boxes filled in Page_Load, so it must run after them. A
    ''' non-numeric txtDetalleIngreso makes CLng throw.
    ''' </summary>
    Private Sub refreshCampos()
        Dim ObjIngresoDet As New DetalleIngreso_Class
        'Carga info del detalle a la forma

        ObjIngresoDet.IDDocumentoIngreso = txtDocto.Text.Trim()
        ObjIngresoDet.IDDetalleIngreso = CLng(txtDetalleIngreso.Text)

        ObjIngresoDet.SeleccionaProceso()
        ' On error the message from ErrorStr goes to DisplayError and the controls keep whatever
        ' they held before.
        If ObjIngresoDet.Err Then
            Common_Class.DisplayError(Me, ObjIngresoDet.ErrorStr)
        Else
            AsignaControles(ObjIngresoDet)
        End If
        ObjIngresoDet = Nothing

    End Sub

    ''' <summary>
    ''' Runs on every request, before any other Page_Load work.
    ''' </summary>
    Private Sub ValidaPermisos()
        'Valida permiso de acceso a esta opcion
        Dim objSeg As New Seguridad_Class

        ' On a postback the cookie is removed before access is checked again.
        If Page.IsPostBack Then
            objSeg.EliminaCookie(Page)
        End If
        If Not objSeg.Valida(User.Identity.Name, Session("Rol"), 1, 2, 13) Then

            ' Response.Redirect with only a URL ends the current response, so the rest of
            ' Page_Load does not run for a denied user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        objSeg = Nothing
    End Sub



    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            ' The keys are kept in text boxes so refreshCampos can read them back.
            txtDocto.Text = Page.Request.QueryString.Get("IDDocumentoIngreso").Trim
            ' Passing the value through CInt normalises it before storing it, so "007" is stored
            ' as "7".
            txtDetalleIngreso.Text = CInt(Page.Request.QueryString.Get("DetalleID"))

            ' Builds the URL for going back to the calling page by appending the filter values
            ' from this request to the base Url. Each appended value is URL-encoded and the base
            ' is not, so a document "A 1" becomes "IDDocumentoIngreso=A+1". UrlOrigen is forwarded
            ' under the name Url.
            txtUrl.Text = Page.Request.QueryString.Get("Url") + "?IDDocumentoIngreso=" + Server.UrlEncode(Trim(txtDocto.Text)) + "&FechaInicio=" + Server.UrlEncode(Page.Request.QueryString.Get("FechaInicio")) + "&FechaFin=" + Server.UrlEncode(Page.Request.QueryString.Get("FechaFin")) + "&Opcion=" + Server.UrlEncode(Page.Request.QueryString.Get("Opcion")) + "&Url=" + Server.UrlEncode(Page.Request.QueryString.Get("UrlOrigen"))

            refreshCampos()
            ' Both lot boxes are passed to LongitudTextConjunto with the session's Cia value. This
            ' happens after the record is loaded and only on first load.
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteProveedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteFabricante)
        End If
    End Sub
End Class
