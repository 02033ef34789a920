' Shows zone records in a DataGrid that can be sorted, can be paged, and can be searched on a
' chosen field. Page_Load checks permissions on every request. On the first request it also
' restores the user's last search and paging choice, then loads the grid. The sort, page, filter
' and paging-checkbox events all go through refreshGrid, which builds a Zona_Class with a sort
' field and direction, and then through Grid, which selects and binds. The sort state survives
' postbacks in ViewState.
Imports System.Web.UI.WebControls

Public Class Zona
    Inherits System.Web.UI.Page

#Region "Procedimientos Generales"
    ''' <summary>
    ''' A search box that is blank or holds only spaces runs the plain selection. Otherwise the
    ''' dropdown index is turned into a field name through ComboSeleccion. On error the message is
    ''' shown and binding is skipped, so the grid keeps whatever it last showed.
    ''' </summary>
    Private Sub Grid(ByVal _Zona As Zona_Class)
        Dim dsDatos As DataSet

        If Trim(txtBusqueda.Text) = vbNullString Then      'No existe el valor de búsqueda ==> SELECCIONA
            dsDatos = _Zona.Selecciona(False)
        Else                                            'Existe el valor de búsqueda ==> SELECCIONA BUSCA
            _Zona.CampoBusca = _Zona.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            _Zona.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = _Zona.SeleccionaBusca(False)
        End If

        If _Zona.Err Then
            Common_Class.DisplayError(Me, _Zona.ErrorStr, False)
            Exit Sub
        End If

        DGDatos.DataSource = dsDatos

        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            'Si tuvo problemas en cargar dará el error que el índice no existe, eso se reconfigura
            DGDatos.CurrentPageIndex = 0
            ' Example: the user is on page 3 of 3, and a search leaves only one page. Index 2 is
            ' then invalid, so the retry binds from page 0.
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' This block runs even if the retry above throws. The paging choice is saved only when
            ' rows are shown. An empty result is rebound with no source so the grid is cleared.
            If DGDatos.Items.Count > 0 Then
                Common_Class.EscribePaginacion(lblUsuario.Text, _
                    Page.Request.Url.AbsolutePath.ToString(), _
                    chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
    End Sub

    Private Sub refreshGrid()
        ' 
        ' Refresca la lista de zonas.
        ' 
        Dim Zona As New Zona_Class

        Zona.CampoOrdena = "IDZona"
        ' lblSort is seeded with IDZona only when no sort is stored. The first click on that
        ' column therefore sorts it descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Zona.CampoOrdena
        Zona.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Zona.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Zona.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(Zona)
        Zona = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        ' 
        ' Refresca la lista ordenada por la columna elegida (Zona_Class admite solo sus columnas).
        ' 
        Dim Zona As New Zona_Class

        Zona.CampoOrdena = _CampoOrdena
        ' lblSort holds the column that was last sorted ascending. Clicking a column once sorts it
        ' ascending. Clicking it again clears lblSort and sorts descending, and a third click
        ' sorts ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Zona.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Zona.TipoOrdena = "ASC"
        End If
        ' The sort is stored here so that the parameterless refreshGrid, used by paging and
        ' filtering, keeps it.
        ViewState("CampoOrdena") = Zona.CampoOrdena
        ViewState("TipoOrdena") = Zona.TipoOrdena

        Grid(Zona)
        Zona = Nothing
    End Sub

    Private Sub IniciaCamposGrid()
        Dim Zona As New Zona_Class

        'Llena el combo de Búsqueda, con los nombres de los campos
        Zona.ComboBusqueda(ddlBusqueda, False)
        If Zona.Err Then
            Common_Class.DisplayError(Me, Zona.ErrorStr, False)
            Exit Sub
        End If

        'Inicializamos los valores de pantalla para que tenga lo último que capturó el usuario
        Common_Class.IniciaBusqueda(lblUsuario.Text, _
                                    Page.Request.Url.AbsolutePath.ToString(), _
                                    ddlBusqueda, _
                                    txtBusqueda)
        Common_Class.IniciaPaginacion(lblUsuario.Text, _
                                Page.Request.Url.AbsolutePath.ToString(), _
                                chkPaginacion, Nothing)
        ' AllowPaging must follow the restored checkbox before the first bind, or the grid would
        ' ignore the saved choice.
        DGDatos.AllowPaging = chkPaginacion.Checked
        Zona = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If

        ' A failed check redirects the user away. The second call, with the extra argument, only
        ' decides whether cmdAlta is visible.
        If Not Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 41) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 41, 2)
        End If

        Seguridad = Nothing
    End Sub
#End Region

#Region "Procedimientos de eventos"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Setup runs only on the first request. On postbacks the event handlers refresh the grid.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        'Almacena el criterio de búsqueda
        If Common_Class.EscribeBusqueda(lblUsuario.Text, _
                                    Page.Request.Url.AbsolutePath.ToString(), _
                                    ddlBusqueda.SelectedValue, _
                                    txtBusqueda.Text) Then
            ' The grid is refreshed only when EscribeBusqueda reports success.
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index is set before the refresh because Grid binds at CurrentPageIndex.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        DGDatos.AllowPaging = chkPaginacion.Checked
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        If e.Item.ItemType = ListItemType.Footer Then
            e.Item.Cells(0).Text = "Registros:"
            ' The footer is bound after the data rows. With paging on, Items.Count is therefore
            ' the number of rows on the current page, not the total.
            e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End If
    End Sub
#End Region

End Class
