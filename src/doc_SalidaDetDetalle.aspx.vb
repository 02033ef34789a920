' Shows one outbound document detail line, identified by document, detail and subdetail IDs, as
' read-only text in the page controls. On the first request Page_Load copies those IDs from the
' query string into text boxes and fills the lot type list. It then calls refreshCampos, which
' loads a DetalleSalida_Class from those boxes and passes it to AsignaControles. The lot type list
' has to be filled before that load, because AsignaControles looks up the loaded lot type among
' its items. Permissions are checked on every request, postbacks included.
Imports System.Web.UI.Page
Imports System.Web.HttpRequest
Imports System.Web.UI.WebControls
Public Class doc_SalidaDetDetalle
    Inherits System.Web.UI.Page

#Region "Declaraciones"

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

#Region "Metodos"

#End Region
#Region "Metodo para asignar los que regreso del metodo seleccionar a los controles"
    ''' <summary>
    ''' Copies each loaded field into its control. Most ID and quantity fields pass through IIf, so
    ''' a value equal to its type's default shows as an empty box instead of a value such as 0.
    ''' </summary>
    Private Sub AsignaControles(ByVal _DetalleSalida As DetalleSalida_Class)

        txtCompaniaID.Text = _DetalleSalida.IDCompania
        txtCompaniaDesc.Text = _DetalleSalida.NombreCompania
        txtProductoID.Text = _DetalleSalida.IDProducto
        txtProductoDesc.Text = _DetalleSalida.NombreProducto
        ' IIf evaluates both branches before choosing. For example, an IDTipoContenedor of 0
        ' leaves the box empty, while 5 shows "5".
        txtTipoContenedorID.Text = IIf(_DetalleSalida.IDTipoContenedor = 0, Nothing, _DetalleSalida.IDTipoContenedor)
        txtTipoContenedorDesc.Text = _DetalleSalida.NombreTipoContenedor
        txtLote.Text = _DetalleSalida.Lote
        ' When no lot type is loaded, the first item is selected; otherwise the index comes from
        ' BuscaEnCombo searching the already filled list.
        ddlTipoLote.SelectedIndex = IIf(_DetalleSalida.IDTipoLote = Nothing, 0, Common_Class.BuscaEnCombo(Me.ddlTipoLote, _DetalleSalida.IDTipoLote))
        txtUnidadXCaja.Text = IIf(_DetalleSalida.UnidadXCaja = Nothing, Nothing, _DetalleSalida.UnidadXCaja)
        txtCajaXConjunto.Text = IIf(_DetalleSalida.CajaXConjunto = Nothing, Nothing, _DetalleSalida.CajaXConjunto)
        txtIDMotivoCancelacion.Text = IIf(_DetalleSalida.IDMotivoCancelacion = Nothing, Nothing, _DetalleSalida.IDMotivoCancelacion)
        txtMotivoCancelacionDesc.Text = _DetalleSalida.NombreMotivoCancelacion
        txtEstadoCalidadID.Text = _DetalleSalida.IDEstadoCalidad
        txtEstadoCalidadDesc.Text = _DetalleSalida.NombreEstadoCalidad
        txtEstadoAsignacion.Text = IIf(_DetalleSalida.IDEstadoAsignacion = Nothing, Nothing, _DetalleSalida.IDEstadoAsignacion)
        txtNombreEstadoAsignacion.Text = _DetalleSalida.NombreEstadoAsignacion
        txtEstadoSurtido.Text = IIf(_DetalleSalida.IDEstadoSurtido = Nothing, Nothing, _DetalleSalida.IDEstadoSurtido)
        txtNombreEstadoSurtido.Text = _DetalleSalida.NombreEstadoSurtido
        txtEstadoEmpaque.Text = IIf(_DetalleSalida.IDEstadoEmpaque = Nothing, Nothing, _DetalleSalida.IDEstadoEmpaque)
        txtNombreEstadoEmpaque.Text = _DetalleSalida.NombreEstadoEmpaque
        txtEstadoCarga.Text = IIf(_DetalleSalida.IDEstadoCarga = Nothing, Nothing, _DetalleSalida.IDEstadoCarga)
        txtNombreEstadoCarga.Text = _DetalleSalida.NombreEstadoCarga
        txtIDProcedencia.Text = IIf(_DetalleSalida.IDProcedencia = Nothing, Nothing, _DetalleSalida.IDProcedencia)
        txtEmbarque.Text = IIf(_DetalleSalida.IDEmbarque = Nothing, Nothing, _DetalleSalida.IDEmbarque)
        txtDetalleEmbarque.Text = IIf(_DetalleSalida.IDDetalleEmbarque = Nothing, Nothing, _DetalleSalida.IDDetalleEmbarque)
        txtNombreProcedencia.Text = _DetalleSalida.NombreProcedencia
        txtCantidadImportada.Text = IIf(_DetalleSalida.CantidadImportada = Nothing, Nothing, _DetalleSalida.CantidadImportada)
        ' Unlike its neighbours, this quantity is assigned without the blank-on-default check, so
        ' its default value is displayed as is.
        txtCantidadRequerida.Text = _DetalleSalida.CantidadRequerida
        txtCantidadAsignada.Text = IIf(_DetalleSalida.CantidadAsignada = Nothing, Nothing, _DetalleSalida.CantidadAsignada)
        txtCantidadXPresurtir.Text = IIf(_DetalleSalida.CantidadXPresurtir = Nothing, Nothing, _DetalleSalida.CantidadXPresurtir)
        txtCantidadPresurtida.Text = IIf(_DetalleSalida.CantidadPresurtida = Nothing, Nothing, _DetalleSalida.CantidadPresurtida)
        txtCantidadSurtida.Text = IIf(_DetalleSalida.CantidadSurtida = Nothing, Nothing, _DetalleSalida.CantidadSurtida)
        txtCantidadEmpacada.Text = IIf(_DetalleSalida.CantidadEmpacada = Nothing, Nothing, _DetalleSalida.CantidadEmpacada)
        txtCantidadCargada.Text = IIf(_DetalleSalida.CantidadCargada = Nothing, Nothing, _DetalleSalida.CantidadCargada)
        txtEtiquetaMaestra.Text = IIf(_DetalleSalida.EtiquetaMaestra = Nothing, Nothing, _DetalleSalida.EtiquetaMaestra)
        txtObs.Text = _DetalleSalida.Observacion
        txtNota1.Text = _DetalleSalida.Nota1
        txtNota2.Text = _DetalleSalida.Nota2

    End Sub
#End Region

#Region "Metodos para llenar grid ó combo"
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        ' CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        '
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Builds the search keys from the text boxes that Page_Load filled, so it depends on those
    ''' boxes holding the IDs from the query string.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _DetalleSalida As New DetalleSalida_Class

        'Deben venir los campos validados y listos para insertar o persistir
        '***Asignando los parámetros de búsqueda***
        _DetalleSalida.IDDocumentoSalida = txtDocto.Text.Trim()
        _DetalleSalida.IDDetalleSalida = txtDetalleSalida.Text
        _DetalleSalida.IDSubDetalleSalida = txtSubdetalleSalida.Text


        ' Loads the record into the same object; failure is reported through Err and ErrorStr
        ' rather than by an exception reaching this page.
        _DetalleSalida.SeleccionaProceso()

        If _DetalleSalida.Err Then
            ' On error the controls keep whatever they already held.
            Common_Class.DisplayError(Me, _DetalleSalida.ErrorStr, False)
        Else

            AsignaControles(_DetalleSalida)

        End If
        _DetalleSalida = Nothing
    End Sub
    Private Sub ValidaPermisos()
        ' Esta seccion verifica que tenga acceso a este modulo solamente
        Dim objSeg As New Seguridad_Class


        If Page.IsPostBack Then
            ' On a postback the cookie is removed before access is checked again.
            objSeg.EliminaCookie(Page)
        End If
        Dim aut As Boolean = objSeg.Valida(User.Identity.Name, Session("Rol"), 1, 2, 20)
        If Not aut Then
            ' Response.Redirect with only a URL ends the response, so no later code in the request
            ' runs for a user who is refused.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        objSeg = Nothing
    End Sub
#End Region

#Region "Manejo de Eventos"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs before the IsPostBack test, so every request is checked.
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' The IDDocumentoSalida parameter has to be present, since Trim is called on the value
            ' Get returns.
            txtDocto.Text = Page.Request.QueryString.Get("IDDocumentoSalida").Trim
            ' CInt requires both detail IDs to be numeric; the converted numbers are stored back
            ' as text for refreshCampos.
            txtDetalleSalida.Text = CInt(Page.Request.QueryString.Get("DetalleID"))
            txtSubdetalleSalida.Text = CInt(Page.Request.QueryString.Get("SubDetalleID"))
            ' Builds the return address from the Url parameter plus the trimmed document ID. For
            ' example, a Url of "list.aspx" and a document ID "D1" give
            ' "list.aspx?IDDocumentoSalida=D1".
            txtUrl.Text = Page.Request.QueryString.Get("Url") + "?IDDocumentoSalida=" + Trim(txtDocto.Text)
            Common_Class.LlenacomboIDTipoLoteSA(Me.ddlTipoLote)


            Me.refreshCampos()

        End If

    End Sub
#End Region

End Class
