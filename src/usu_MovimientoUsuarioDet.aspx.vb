''' <summary>
''' An ASP.NET page that shows a grid of detailed movements, filtered by values passed on the query
''' string. Page_Load checks permissions on every request. On the first load, Inicializa copies the
''' query-string values into text boxes, looks up display names and calls refreshGrid. refreshGrid
''' uses txtTipo to pick one of three queries: Transaccion with 1, Transaccion with 2, or Historico.
''' Those routines leave _Err and _ErrorStr for refreshGrid to read. The text boxes keep the filters
''' across postbacks, so paging and the paging toggle rerun the same query.
''' </summary>
Public Class usu_MovimientoUsuarioDet
 Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

 <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

 End Sub
 Protected WithEvents lblTimeStamp As System.Web.UI.WebControls.Label
 Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtIDUsuario As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtNombreUsuario As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtIDTipoTransaccion As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtNombreTipoTransaccion As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtIDEstadoCalidad As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtIDUnidadMedida As System.Web.UI.WebControls.TextBox
 Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
 Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
 Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
 Protected WithEvents cmdCerrar2 As System.Web.UI.HtmlControls.HtmlInputButton
 Protected WithEvents txtIDConjunto As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtIDUsu As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtIDProd As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtIDTpoTransaccion As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtFecha As System.Web.UI.WebControls.TextBox
 Protected WithEvents txtTipo As System.Web.UI.WebControls.TextBox
 Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
 Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
 Protected WithEvents lblSort As System.Web.UI.WebControls.Label

 Private designerPlaceholderDeclaration As System.Object

 Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
  InitializeComponent()
 End Sub

#End Region

 ''' <summary>
 ''' Set by Historico or Transaccion and read by refreshGrid right after the call. A new page
 ''' instance is created per request, so these flags never carry over between requests.
 ''' </summary>
 Private _Err As Boolean
 Private _ErrorStr As String


 ''' <summary>
 ''' Builds the filter from the text boxes and binds the history query. An empty box compares equal
 ''' to Nothing in VB, so its filter is skipped. IDBodega and the session company are always set,
 ''' and CLng fails unless they hold numbers.
 ''' </summary>
 Private Sub Historico()
  Dim oConjunto As New HistTransConjunto_Class

  oConjunto.IDBodega = CLng(txtIDBodega.Text)
  txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
  If txtIDUsuario.Text <> Nothing Then
   oConjunto.IDUsuario = Trim(txtIDUsuario.Text)
  End If
  If txtIDConjunto.Text <> Nothing Then
   oConjunto.IDConjunto = Trim(txtIDConjunto.Text)
  End If
  If txtIDProducto.Text <> Nothing Then
   oConjunto.IDProducto = Trim(txtIDProducto.Text)
  End If
  If txtIDTipoTransaccion.Text <> Nothing Then
   oConjunto.IDTipoTransaccion = txtIDTipoTransaccion.Text
  End If
  If txtIDEstadoCalidad.Text <> Nothing Then
   oConjunto.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper
  End If
  If txtIDUnidadMedida.Text <> Nothing Then
   oConjunto.IDUnidadMedida = CInt(txtIDUnidadMedida.Text)
  End If
  If txtFecha.Text <> Nothing Then
   ' The single date supplies both bounds: 0,0,0 for the initial value and 23,59,59 for the final
   ' one.
   oConjunto.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFecha.Text.Trim), 0, 0, 0)
  End If
  If txtFecha.Text <> Nothing Then
   oConjunto.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFecha.Text.Trim), 23, 59, 59)
  End If
  oConjunto.IDCompania = CLng(Session("Cia"))
  DGDatos.DataSource = oConjunto.Selecciona(HistTransConjunto_Class.OpcionConsulta.MovimientoDetalleHistorico)
  If Not oConjunto.Err Then
   _Err = False
   _ErrorStr = Nothing
   ' DataBind throws if CurrentPageIndex is past the new result's last page (for example, page 5
   ' when the new filter gives two pages). The catch resets to page 0 and binds again.
   Try
    chkPaginacion.Enabled = True
    DGDatos.DataBind()
   Catch ex As Exception
    DGDatos.CurrentPageIndex = 0
    DGDatos.DataBind()
   End Try
  Else
   _Err = True
   _ErrorStr = oConjunto.ErrorStr
  End If
  oConjunto = Nothing
 End Sub
 ''' <summary>
 ''' Same filter building as Historico, but over TransConjunto_Class. Consulta 1 selects the
 ''' transaction query, and any other value selects the transaction/history one.
 ''' </summary>
 Private Sub Transaccion(ByVal Consulta As Integer)
  Dim oConjunto As New TransConjunto_Class

  oConjunto.IDBodega = CLng(txtIDBodega.Text)
  txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
  If txtIDUsuario.Text <> Nothing Then
   oConjunto.IDUsuario = Trim(txtIDUsuario.Text)
  End If
  If txtIDConjunto.Text <> Nothing Then
   oConjunto.IDConjunto = Trim(txtIDConjunto.Text)
  End If
  If txtIDProducto.Text <> Nothing Then
   oConjunto.IDProducto = Trim(txtIDProducto.Text)
  End If
  If txtIDTipoTransaccion.Text <> Nothing Then
   oConjunto.IDTipoTransaccion = txtIDTipoTransaccion.Text
  End If
  If txtIDEstadoCalidad.Text <> Nothing Then
   oConjunto.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper
  End If
  If txtIDUnidadMedida.Text <> Nothing Then
   oConjunto.IDUnidadMedida = CInt(txtIDUnidadMedida.Text)
  End If
  If txtFecha.Text <> Nothing Then
   oConjunto.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFecha.Text.Trim), 0, 0, 0)
  End If
  If txtFecha.Text <> Nothing Then
   oConjunto.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFecha.Text.Trim), 23, 59, 59)
  End If
  oConjunto.IDCompania = CLng(Session("Cia"))
  If Consulta = 1 Then
   DGDatos.DataSource = oConjunto.Selecciona(TransConjunto_Class.OpcionConsulta.MovimientoDetalleTransaccion)
  Else
   DGDatos.DataSource = oConjunto.Selecciona(TransConjunto_Class.OpcionConsulta.MovimientoDetalleTransaccionHistorico)
  End If
  If Not oConjunto.Err Then
   _Err = False
   _ErrorStr = Nothing
   Try
    chkPaginacion.Enabled = True
    DGDatos.DataBind()
   Catch ex As Exception
    DGDatos.CurrentPageIndex = 0
    DGDatos.DataBind()
   End Try
  Else
   _Err = True
   _ErrorStr = oConjunto.ErrorStr
  End If
  oConjunto = Nothing
 End Sub
 Private Sub refreshGrid()

  ' The match is exact, accents included. An empty or unknown Tipo falls through to Historico.
  If txtTipo.Text = "Transacción" Then
   Transaccion(1)
  ElseIf txtTipo.Text = "Transacción/Histórico" Then
   Transaccion(2)
  Else
   Historico()
  End If

  ' On error the message is shown through Common_Class. The timestamp below is updated either way.
  If Not _Err Then
   _Err = False
   _ErrorStr = Nothing
  Else
   Common_Class.DisplayError(Me, _ErrorStr, False)
  End If
  lblTimeStamp.Text = Now.ToString
 End Sub

 ''' <summary>
 ''' Runs only on the first load. Name lookups use the raw query-string values before the grid is
 ''' filled.
 ''' </summary>
 Private Sub Inicializa()
  txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
  txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
  txtIDCompania.Text = Page.Request.QueryString.Get("IDCompania")
  txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)
  txtIDUsuario.Text = Page.Request.QueryString.Get("IDUsuario")


  txtNombreUsuario.Text = Usuario_Class.readIndex(txtIDUsuario.Text.Trim)
  txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")
  ' The product name is looked up with the company from the query string, while the grid queries
  ' use Session("Cia").
  txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
  txtIDTipoTransaccion.Text = Page.Request.QueryString.Get("IDTipoTransaccion")
  txtNombreTipoTransaccion.Text = TipoTransaccion_Class.readIndex(txtIDTipoTransaccion.Text)
  txtIDUsu.Text = Page.Request.QueryString.Get("IDUsu")
  txtIDConjunto.Text = Page.Request.QueryString.Get("IDConjunto")
  txtIDProd.Text = Page.Request.QueryString.Get("IDProd")
  txtIDTpoTransaccion.Text = Page.Request.QueryString.Get("IDTpoTransaccion")
  txtIDEstadoCalidad.Text = Page.Request.QueryString.Get("IDEstadoCalidad")
  txtIDUnidadMedida.Text = Page.Request.QueryString.Get("IDUnidadMedida")
  txtFecha.Text = Page.Request.QueryString.Get("Fecha")
  txtTipo.Text = Page.Request.QueryString.Get("Tipo")

  refreshGrid()
 End Sub

 ''' <summary>
 ''' Runs before any other work on every request. On a postback it first calls EliminaCookie, then
 ''' checks the user name and session role against the fixed arguments 1, 4 and 17.
 ''' </summary>
 Private Sub ValidaPermisos()
  Dim oSeguridad As New Seguridad_Class

  If Page.IsPostBack Then
   oSeguridad.EliminaCookie(Me.Page)
  End If

  If Not oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 17) Then
   ' Response.Redirect ends the response by default, so a failed check stops the page here.
   Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
  End If

  oSeguridad = Nothing
 End Sub

 Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
  ValidaPermisos()
  If Not Page.IsPostBack Then

   lblUsuario.Text = User.Identity.Name
   Inicializa()
   ' Called once, after Inicializa, with the session company and the IDConjunto box.
   Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
  End If
 End Sub

 ''' <summary>
 ''' The grid keeps no data between requests, so changing page means setting the new index and
 ''' querying again.
 ''' </summary>
 Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
  DGDatos.CurrentPageIndex = e.NewPageIndex
  refreshGrid()
 End Sub
 ''' <summary>
 ''' When the footer is bound, Items holds only the rows already bound for this page. With paging
 ''' on, the count is therefore the rows shown on that page, not the total result.
 ''' </summary>
 Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
  Select Case e.Item.ItemType
   Case System.Web.UI.WebControls.ListItemType.Footer
    e.Item.Cells(0).Text = "Registros:"
    e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
  End Select
 End Sub

 ''' <summary>
 ''' Switches paging on or off and re-queries. With paging off, every row of the result appears on a
 ''' single page.
 ''' </summary>
 Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
  If Not chkPaginacion.Checked Then
   DGDatos.AllowPaging = False
  Else
   DGDatos.AllowPaging = True
  End If
  refreshGrid()
 End Sub

End Class
