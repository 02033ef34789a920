' Lists products that had no movement in a warehouse over a date range, with optional filters for
' product, type, division, group, family and sales line. Applying the filter checks both dates,
' looks up a display name for each entered ID, and then builds a Conjunto_Class query whose
' DataSet fills the DataGrid. Turning paging on or off and changing pages run the same query again
' from the text boxes, so the grid shows the filter values on the form at that moment. Permissions
' are checked on every request before any other page logic. Changing the report type clears the
' grid until the filter is applied again.
Option Explicit On

Public Class prod_ProductoSinMovimiento
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblTimeStamp As System.Web.UI.WebControls.Label
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDGrupoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreGrupo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLineaVenta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreLineaVenta As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdGrupo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLinea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents Submit1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreFamilia As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDFamiliaProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdFamilia As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents rblTipoReporte As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents txtNombreDivision As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDivisionProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdDivision As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtFechaInicial As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaFinal As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdFechaInicial As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaFinal As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Fills each name box from its ID box. The warehouse name is looked up with no test because
    ''' the only caller runs this after confirming txtIDBodega is not empty. Every other name is
    ''' blanked when its ID is empty, so an old name does not stay after the ID is cleared.
    ''' </summary>
    Private Sub _RecuperaNombreDatos()
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        If txtIDTipoProducto.Text <> Nothing Then
            txtNombreTipo.Text = TipoProducto_Class.readIndex(txtIDTipoProducto.Text)
        Else
            txtNombreTipo.Text = Nothing
        End If
        If txtIDDivisionProducto.Text <> Nothing Then
            txtNombreDivision.Text = EntidadABC_Class.readIndex(txtIDDivisionProducto.Text, EntidadABC_Class.Entidad.DivisionProducto)
        Else
            txtNombreDivision.Text = Nothing
        End If
        If txtIDGrupoProducto.Text <> Nothing Then
            txtNombreGrupo.Text = EntidadABC_Class.readIndex(txtIDGrupoProducto.Text, EntidadABC_Class.Entidad.GrupoProducto)
        Else
            txtNombreGrupo.Text = Nothing
        End If
        If txtIDFamiliaProducto.Text <> Nothing Then
            txtNombreFamilia.Text = EntidadABC_Class.readIndex(txtIDFamiliaProducto.Text, EntidadABC_Class.Entidad.FamiliaProducto)
        Else
            txtNombreFamilia.Text = Nothing
        End If
        If txtIDLineaVenta.Text <> Nothing Then
            txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(txtIDLineaVenta.Text, EntidadABC_Class.Entidad.LineaVenta)
        Else
            txtNombreLineaVenta.Text = Nothing
        End If
        If txtIDProducto.Text <> Nothing Then
            ' The product lookup is scoped to the company in Session("Cia") and trims the ID,
            ' unlike the other lookups.
            txtNombreProducto.Text = Producto_Class.readIndex(Session("Cia"), txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when both dates are present, pass ValidaFecha, and the start is not after
    ''' the end. Otherwise it shows one error and returns False.
    ''' </summary>
    Private Function _VerificaFecha() As Boolean
        Dim bndInicial = True, bndFinal = True, _
          bndRet As Boolean = False, strMsg As String, _
          doFechaI As Date, doFechaF As Date
        ' The messages are concatenated so one error lists every problem. For example, an empty
        ' start and a malformed end produce both messages together. strMsg starts as Nothing,
        ' which & treats as an empty string.
        If txtFechaInicial.Text <> Nothing Then
            bndInicial = General_Module.ValidaFecha(txtFechaInicial.Text.Trim)
            If Not bndInicial Then strMsg = "El formato de la fecha inicial o la fecha son incorrectos "
        Else
            bndInicial = False
            strMsg = strMsg & " No se ha indicado la fecha inicial "
        End If
        If txtFechaFinal.Text <> Nothing Then
            bndFinal = General_Module.ValidaFecha(txtFechaFinal.Text.Trim)
            If Not bndFinal Then strMsg = strMsg & " El formato de la fecha final o la fecha son incorrectos "
        Else
            bndFinal = False
            strMsg = strMsg & " No se ha indicado la fecha final "
        End If
        ' Conversion runs only when both texts passed validation. Equal dates are accepted, so a
        ' one-day range is valid.
        If bndFinal And bndInicial Then
            doFechaI = General_Module.ConvierteFecha(txtFechaInicial.Text.Trim)
            doFechaF = General_Module.ConvierteFecha(txtFechaFinal.Text.Trim)
            If doFechaI <= doFechaF Then
                bndRet = True
            Else
                bndRet = False
                Common_Class.DisplayError(Me, "La fecha de final debe ser mayor o igual a la fecha inicial", False)
            End If
        Else
            ' At least one flag is False in this branch, so bndRet is False here.
            bndRet = bndFinal And bndInicial
            Common_Class.DisplayError(Me, strMsg, False)
        End If
        Return bndRet
    End Function
    ''' <summary>
    ''' Called by the filter button, the paging checkbox and page changes. The query is rebuilt from
    ''' the form each time instead of being kept between postbacks.
    ''' </summary>
    Private Sub refreshGrid()
        ' Without valid dates and a warehouse the grid is emptied instead of queried.
        If Not _VerificaFecha() OrElse txtIDBodega.Text = Nothing Then
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            Exit Sub
        End If
        Dim cConjunto As New Conjunto_Class, dsTemp As DataSet
        cConjunto.IDBodega = txtIDBodega.Text
        cConjunto.IDCompania = Session("Cia")
        ' Each optional filter is set on the query object only when its box is not blank. Numeric
        ' IDs are trimmed and then converted with CInt.
        If txtIDProducto.Text <> Nothing Then cConjunto.IDProducto = Trim(txtIDProducto.Text)
        If Trim(txtIDTipoProducto.Text) <> Nothing Then cConjunto.IDTipoProducto = CInt(Trim(txtIDTipoProducto.Text))
        If Trim(txtIDGrupoProducto.Text) <> Nothing Then cConjunto.IDGrupoProducto = CInt(Trim(txtIDGrupoProducto.Text))
        If Trim(txtIDLineaVenta.Text) <> Nothing Then cConjunto.IDLineaVenta = CInt(Trim(txtIDLineaVenta.Text))
        If Trim(txtIDDivisionProducto.Text) <> Nothing Then cConjunto.IDDivisionProducto = CInt(Trim(txtIDDivisionProducto.Text))
        If Trim(txtIDFamiliaProducto.Text) <> Nothing Then cConjunto.IDFamiliaProducto = CInt(Trim(txtIDFamiliaProducto.Text))
        cConjunto.FechaInicio = General_Module.ConvierteFecha(txtFechaInicial.Text)
        cConjunto.FechaFin = General_Module.ConvierteFecha(txtFechaFinal.Text)

        ' SelectedValue is a string compared with integer literals through VB conversion. "0" runs
        ' the plain no-movement query and "1" runs the XCad variant. Any other value leaves dsTemp
        ' as Nothing.
        Select Case rblTipoReporte.SelectedValue
            Case 0
                dsTemp = cConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoSinMov)
            Case 1
                dsTemp = cConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoSinMovXCad)
        End Select
        If cConjunto.Err Then
            Common_Class.DisplayError(Me, cConjunto.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = dsTemp
            ' If binding fails, for example when the stored CurrentPageIndex lies beyond the pages
            ' of a smaller result, the index is reset to the first page and the grid is bound
            ' again.
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
            ' Column 3 is shown only for report type 1 and hidden for type 0.
            If rblTipoReporte.SelectedValue = 0 Then
                DGDatos.Columns(3).Visible = False
            Else
                DGDatos.Columns(3).Visible = True
            End If
        End If
        ' The timestamp is refreshed even when the query reported an error.
        lblTimeStamp.Text = Now.ToString
        cConjunto = Nothing
    End Sub
    ''' <summary>
    ''' On postbacks the cookie is removed first. Then the user name and the session role are
    ''' checked against the Productos module, the Informes menu and the products-without-movement
    ''' submenu. Response.Redirect with only a URL ends the response, so a denied user never reaches
    ''' the page handlers.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim cPermiso As New Seguridad_Class
        If (Page.IsPostBack) Then
            cPermiso.EliminaCookie(Page)
        End If
        If Not cPermiso.Valida(User.Identity.Name, Session("Rol"), _
                                       Seguridad_Class.Modulos.Productos, Seguridad_Class.Menu.Informes, _
                                       Seguridad_Class.SubMenu.Prod_ProductosSinMov) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        cPermiso = Nothing
    End Sub
    ''' <summary>
    ''' The user name and the first timestamp are set only on the first request. Later requests keep
    ''' them through view state, apart from the timestamp, which refreshGrid updates.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            Me.lblTimeStamp.Text = Now.ToString
        End If
    End Sub
    ''' <summary>
    ''' These checks repeat refreshGrid's own guard so that the name boxes are refreshed only when
    ''' the dates and the warehouse are valid. When either check fails, the grid is emptied.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If _VerificaFecha() Then
            If txtIDBodega.Text <> Nothing Then
                _RecuperaNombreDatos()
                refreshGrid()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If

    End Sub
    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count is already final here. With paging
    ''' on it counts only the rows on the current page, not the whole result.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub
    ''' <summary>
    ''' A DataGrid does not keep its data source across postbacks. After AllowPaging changes, the
    ''' query must run again before the grid can show rows under the new mode.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
    ''' <summary>
    ''' The new page index must be set before refreshGrid binds, otherwise the old page would be
    ''' shown again.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
    ''' <summary>
    ''' The grid is emptied so rows from the previous report type are not shown under the new one.
    ''' The user must apply the filter again.
    ''' </summary>
    Private Sub rblTipoReporte_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblTipoReporte.SelectedIndexChanged
        DGDatos.DataSource = Nothing
        DGDatos.DataBind()
    End Sub
End Class
