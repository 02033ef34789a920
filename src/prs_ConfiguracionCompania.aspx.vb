Option Strict Off
Public Class ConfiguracionCompania
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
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

    ' ******************************************************************
    ' *
    ' *         Funcion que refresca la informacion del grid
    ' *
    ' ******************************************************************
    Private Sub refreshGrid()
        Dim detSvr As New ConfiguracionCompania_Class
        Dim dsTemp As DataSet

        ' lblSort gets the raw sort expression here, so a first click on the IDCompania header
        ' ("IDCompania") matches it and sorts DESC.
        detSvr.CampoOrdena = "CC.IDCompania"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = "IDCompania"

        detSvr.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            detSvr.CampoOrdena = CStr(ViewState("CampoOrdena"))
            detSvr.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        detSvr.IDCompania = Session("Cia")

        ' A blank search text lists everything. Otherwise the selected dropdown index chooses the
        ' search column.
        If Trim(txtBusqueda.Text) = vbNullString Then
            dsTemp = detSvr.Selecciona()
        Else
            detSvr.CampoBusca = detSvr.ComboSeleccion(ddlBusqueda.SelectedIndex)
            detSvr.ValorBusca = Trim(txtBusqueda.Text)
            dsTemp = detSvr.SeleccionaBusca()
        End If

        ' On a query error the grid is not rebound and keeps what it showed before.
        If detSvr.Err Then
            DisplayError(Me, detSvr.ErrorStr)
            GoTo SalirFinal

        End If

        DGDatos.DataSource = dsTemp

        ' PUEDE QUE EL GRID TENGA MENOS PAGINAS
        ' POR LO QUE EL INDEX APUNTEADO TAL VEZ YA NO EXISTA
        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

        Catch exc As Exception
            ' The retry bind sits outside the Try, so an error that is not about the page index is
            ' raised from here.
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

        Finally
            ' This runs after both a normal bind and the retry. With no rows, the grid is rebound
            ' to Nothing so it shows empty. The paging preference is saved only when rows are
            ' shown.
            If DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If

        End Try

SalirFinal:
        detSvr = Nothing

    End Sub
    ' ******************************************************************
    ' *
    ' *         Funcion que refresca la informacion del grid
    ' *
    ' ******************************************************************
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim detSvr As New ConfiguracionCompania_Class
        Dim dsTemp As DataSet

        Select Case _CampoOrdena

            Case "IDCompania"
                detSvr.CampoOrdena = "CC.IDCompania"

            Case "IDTipoCubicacionEmbarque"
                detSvr.CampoOrdena = "CC.IDTipoCubicacionEmbarque"

            Case "IDTipoCubicacionEmpaque"
                detSvr.CampoOrdena = "CC.IDTipoCubicacionEmpaque"

            Case Else

                ' Any other sort expression goes to the query unchanged as the order-by field.
                detSvr.CampoOrdena = _CampoOrdena

        End Select


        ' Clicking the same column twice sorts it DESC and clears lblSort, so a third click sorts
        ' it ASC again. The comparison uses the raw sort expression, not the prefixed column name.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            detSvr.TipoOrdena = "DESC"

        Else
            lblSort.Text = _CampoOrdena
            detSvr.TipoOrdena = "ASC"

        End If
        ViewState("CampoOrdena") = detSvr.CampoOrdena
        ViewState("TipoOrdena") = detSvr.TipoOrdena
        detSvr.IDCompania = Session("Cia")

        If Trim(txtBusqueda.Text) = vbNullString Then
            dsTemp = detSvr.Selecciona()
        Else
            detSvr.CampoBusca = detSvr.ComboSeleccion(ddlBusqueda.SelectedIndex)
            detSvr.ValorBusca = Trim(txtBusqueda.Text)
            dsTemp = detSvr.SeleccionaBusca()
        End If

        If detSvr.Err Then
            DisplayError(Me, detSvr.ErrorStr)
            GoTo SalirFinal

        End If

        DGDatos.DataSource = dsTemp

        ' PUEDE QUE EL GRID TENGA MENOS PAGINAS
        ' POR LO QUE EL INDEX APUNTEADO TAL VEZ YA NO EXISTA
        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

        Catch exc As Exception
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

        Finally
            If DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If

        End Try

SalirFinal:
        detSvr = Nothing

    End Sub
    ' ******************************************************************
    ' *
    ' *           Rutina que inicializa la paginacion
    ' *
    ' ******************************************************************
    Private Sub InicializaPaginacion()

        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False

        Else
            DGDatos.AllowPaging = True
        End If

    End Sub
    ' ******************************************************************
    ' *
    ' *            funcion que inicia los campos del grid
    ' *
    ' ******************************************************************
    Private Sub IniciaCamposGrid()
        Dim detSvr As New ConfiguracionCompania_Class

        detSvr.ComboBusqueda(ddlBusqueda)
        If detSvr.Err Then
            DisplayError(Me, detSvr.ErrorStr)
            GoTo SalirFinal

        End If


        ' This runs after ComboBusqueda so the dropdown already holds its items.
        IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

        InicializaPaginacion()

SalirFinal:
        detSvr = Nothing

    End Sub
    ' ******************************************************************
    ' *
    ' *             Rutina que valida permisos
    ' *
    ' ******************************************************************
    Private Sub ValidaPermisos()
        Dim blnPuedeEditar As Boolean
        Dim classSeguridad As New Seguridad_Class


        If Page.IsPostBack = True Then
            ' The cookie is removed on every postback before Valida runs.
            classSeguridad.EliminaCookie(Page)
        End If

        If classSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 57) = False Then

            ' Response.Redirect with only a URL ends the response, so nothing after it runs for a
            ' denied user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")

        Else

            ' The same check with the extra argument 2 decides whether the add button is shown. It
            ' does not affect access to the page.
            blnPuedeEditar = classSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 57, 2)

            cmdAlta.Visible = blnPuedeEditar

        End If

        classSeguridad = Nothing

    End Sub

    ' ******************************************************************
    ' *
    ' *              Rutina que carga la forma
    ' *
    ' ******************************************************************
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Permissions are checked before the postback test, so every request is validated,
        ' including sort, page and filter postbacks.
        ValidaPermisos()

        If Page.IsPostBack = True Then
            ' On postbacks the grid comes back from view state. The event handlers rebind it when
            ' needed.
            Exit Sub

        End If

        lblUsuario.Text = User.Identity.Name

        IniciaCamposGrid()

        refreshGrid()

    End Sub

    ' ******************************************************************
    ' *
    ' *                   Rutina que Ordena el Grid
    ' *
    ' ******************************************************************
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        refreshGrid(e.SortExpression)

    End Sub
    ' ******************************************************************
    ' *
    ' *               Rutina que busca en el grid
    ' *
    ' ******************************************************************
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is reloaded only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If

    End Sub


    ' ******************************************************************
    ' *
    ' *                   Rutina que pagina el grid
    ' *
    ' ******************************************************************
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding. The last column sort is then applied again, so
        ' any earlier column sort is kept.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()

    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub
    ' ******************************************************************
    ' *
    ' *             Rutina que cambia la paginacion del grid
    ' *
    ' ******************************************************************
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case (e.Item.ItemType)

            Case ListItemType.Footer

                e.Item.Cells(0).Text = "Registros:"
                ' Items.Count counts only the rows on the current page when paging is on, not the
                ' total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select


    End Sub
End Class
