' Lists outgoing documents for one warehouse in a DataGrid, with optional search, column sorting
' and switchable paging. Page_Load checks permissions on every request. Only on the first load
' does it store the user name in lblUsuario and prepare the search combo and paging. It then reads
' back the stored warehouse ID and calls AplicaFiltro. AplicaFiltro leads to refreshGrid and then
' Grid, which runs the query and binds the grid. Sort state lives in ViewState plus lblSort.
' Stored values are keyed by lblUsuario and the page path, so lblUsuario must be filled before any
' helper that reads or writes them.
Partial Class sld_EtiquetaSalida
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Declaraciones"

    ''' <summary>
    ''' Saves the warehouse ID under the key "page path + .IDBodega" for the current user.
    ''' ObtieneValores reads that same key, so the two key strings must stay identical.
    ''' </summary>
    Private Sub EscribeValores()

        Dim ObjVariablesPagina As New VariablesPC_Class

        With ObjVariablesPagina

            .Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtBodegaID.Text)

            If .Err Then
                DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
            End If
        End With

    End Sub


    ''' <summary>
    ''' Copies the warehouse, company and any search term into the document object, runs the query,
    ''' and binds the result to DGDatos, recovering from an invalid page index.
    ''' </summary>
    Private Sub Grid(ByVal _DocumentoSalida As DocumentoSalida_Class)

        With _DocumentoSalida
            '******************************************************************
            .IDBodega = txtBodegaID.Text
            .IDCompania = Session("Cia")
            '******************************************************************
            If Trim(txtBusqueda.Text) <> Nothing Then
                ' The search field is chosen by the dropdown's position, so ComboSeleccion must
                ' list fields in the same order ComboBusqueda filled ddlBusqueda.
                .CampoBusca = .ComboSeleccion(ddlBusqueda.SelectedIndex)
                .ValorBusca = Trim(txtBusqueda.Text)
            End If

            '******************************************************************
            'Hace la consulta de acuerdo a los parametros anteriores
            Dim dsDatos As DataSet
            dsDatos = .Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaDocumentosAlMenosCerrado)

            If .Err Then
                DisplayError(Me, .ErrorStr, False)
            Else
                With DGDatos
                    .DataSource = dsDatos

                    ' The kept CurrentPageIndex can exceed the new page count, for example on page
                    ' 5 after a search leaves one page. DataGrid then throws on DataBind, so the
                    ' catch rebinds from page 0.
                    Try
                        chkPaginacion.Enabled = True
                        .DataBind()
                        RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                    Catch ex As Exception
                        .CurrentPageIndex = 0
                        .DataBind()
                        RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                    Finally
                        ' Items.Count counts only the rows on the current page. The warehouse and
                        ' paging choice are saved only when something was found; otherwise the
                        ' grid is emptied.
                        If DGDatos.Items.Count > 0 Then
                            EscribeValores()
                            EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                        Else
                            .DataSource = Nothing
                            .DataBind()
                        End If
                    End Try

                End With
            End If


            If dsDatos IsNot Nothing Then
                dsDatos.Dispose()
                dsDatos = Nothing
            End If
        End With

    End Sub

    ''' <summary>
    ''' Defaults to DS.IDDocumentoSalida ascending when no sort was stored. lblSort is seeded only
    ''' in that case, so a first header click whose sort expression matches lblSort sorts
    ''' descending.
    ''' </summary>
    Private Sub refreshGrid()

        Dim objDocumentoSalida As New DocumentoSalida_Class
        With objDocumentoSalida
            .CampoOrdena = "DS.IDDocumentoSalida"
            If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = .CampoOrdena
            .TipoOrdena = "ASC"
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
            Grid(_DocumentoSalida:=objDocumentoSalida)
        End With

    End Sub

    ''' <summary>
    ''' Maps three grid sort expressions to their DS. columns; any other expression is used as
    ''' given. The resulting order is stored for later refreshes.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim dsDatos As DataSet

        Dim objDocumentoSalida As New DocumentoSalida_Class
        With objDocumentoSalida

            Select Case _CampoOrdena
                Case "IDBodega"
                    .CampoOrdena = "DS.IDBodega"
                Case "IDTipoSalida"
                    .CampoOrdena = "DS.IDTipoSalida"
                Case "IDDestino"
                    .CampoOrdena = "DS.IDDestino"
                Case Else
                    .CampoOrdena = _CampoOrdena
            End Select

            '******************************************************************
            'Esto es para que solo trabaje en modo ascendente/descendente
            'y me elimine la necesidad de eliminar las cookies en esta seccion
            '******************************************************************
            If _CampoOrdena = lblSort.Text Then
                ' Clicking the same column toggles the order. The first click gives ASC and
                ' records the column in lblSort. The second click matches it, so it gives DESC and
                ' clears lblSort, making a third click ASC again.
                lblSort.Text = Nothing
                .TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ' Paging, filter and checkbox postbacks call the parameterless refreshGrid, which
            ' reads these ViewState values so the chosen order survives.
            ViewState("CampoOrdena") = .CampoOrdena
            ViewState("TipoOrdena") = .TipoOrdena
            '******************************************************************
            Grid(_DocumentoSalida:=objDocumentoSalida)
            '******************************************************************
        End With

        If dsDatos IsNot Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Restores the user's saved paging choice into chkPaginacion, then mirrors it onto the grid.
    ''' </summary>
    Private Sub InicializaPaginacion()

        '24/01/2006 Primero se inicializa el control de paginacion
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    ''' <summary>
    ''' The search combo must be filled before IniciaBusqueda restores the last search into it. If
    ''' loading the combo fails, search and paging setup are skipped.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        With New DocumentoSalida_Class
            .ComboBusqueda(ddlBusqueda)
            If .Err Then
                DisplayError(Me, .ErrorStr, False)
            Else
                '******************************************************************
                IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
                InicializaPaginacion()
            End If
        End With

    End Sub

    ''' <summary>
    ''' An empty warehouse ID (Case Nothing matches "") clears the description and runs no query,
    ''' leaving the grid as it was. Otherwise the description is looked up and the grid refreshed,
    ''' with a new sort only when a sort expression is passed.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        Select Case txtBodegaID.Text
            Case Nothing
                txtBodegaDesc.Text = Nothing
            Case Else
                txtBodegaDesc.Text = Bodega_Class.readIndex(txtBodegaID.Text)

                '*************************************************************************
                If _CampoOrdena = Nothing Then
                    refreshGrid()
                Else
                    refreshGrid(_CampoOrdena)
                End If
                '******************************************************************
        End Select

    End Sub
    ''' <summary>
    ''' Reads the warehouse ID that EscribeValores stored on an earlier visit.
    ''' </summary>
    Private Sub ObtieneValores()

        With New VariablesPC_Class
            '******************************************************************
            txtBodegaID.Text = .ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        End With

    End Sub
    ''' <summary>
    ''' The stored warehouse must be loaded before AplicaFiltro, which does nothing without one.
    ''' </summary>
    Private Sub InicializaForma()

        ObtieneValores()
        AplicaFiltro()

    End Sub

    Private Sub ValidaPermisos()
        '******************************************************************
        With New Seguridad_Class

            ' On postbacks the cookie is removed before validation. A failed permission check
            ' redirects away from the page.
            If Page.IsPostBack Then .EliminaCookie(Page)

            If .Valida(User.Identity.Name, Session("Rol"), 1, 2, 58) = False Then
                'Si no tengo permisos no me deja usar la pagina.
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            End If
        End With
    End Sub

#End Region

#Region "Page Load"

    ''' <summary>
    ''' Permissions are checked on every request. Setup runs only on the first load; afterwards the
    ''' controls keep their values between postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            InicializaForma()
        End If

    End Sub

#End Region

#Region "Grids"

    ''' <summary>
    ''' Passes the clicked column's sort expression so refreshGrid can toggle the order.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        AplicaFiltro(_CampoOrdena:=e.SortExpression)

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, since Grid binds whatever page
        ' CurrentPageIndex holds.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

#End Region


#Region "Botones"

    ''' <summary>
    ''' The filter is applied only when the last search could be saved, so the stored search and the
    ''' displayed results match.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        '*******************************************************************
        'Se escribe el codigo del filtro de la ultima busqueda
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            AplicaFiltro()
        End If

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the data rows, so the count shows the rows on the
                ' current page, not the full result.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub

    ''' <summary>
    ''' Switching paging changes how many rows can show, so the grid is requeried and rebound. Grid
    ''' then saves the new choice if rows came back.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        AplicaFiltro()

    End Sub


#End Region


End Class
