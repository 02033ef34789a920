' Lists the records of the Caducidad catalogue, keyed by IDCaducidad, in a data grid that can be
' sorted, paged and filtered by one search field. Page_Load checks permissions on every request.
' On the first load it fills the search combo, restores this user's saved search and paging
' choice, and binds the grid. The sort field and direction survive postbacks through ViewState
' ("CampoOrdena", "TipoOrdena") and lblSort. A header click goes through refreshGrid(field), which
' toggles the direction, while paging, filtering and the paging checkbox rebind through the
' parameterless refreshGrid, which reuses the stored order. The user name held in lblUsuario,
' together with the page path, keys the saved search and paging preferences.
Imports System.Data.SqlClient
Public Class Caducidad
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Keeps the last column sort (IDCaducidad ascending until one is chosen) and stores IDCaducidad
    ''' in lblSort while no column sort was chosen, so a later header click on IDCaducidad switches it to descending.
    ''' </summary>
    Private Sub refreshGrid()
        ' Despliega todos los renglones
        Dim MyTable As DataSet
        ' A new instance is built on each refresh, and its sort and search settings are set before
        ' the select call.
        Dim Campos As New Caducidad_Class

        Campos.CampoOrdena = "IDCaducidad"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Campos.CampoOrdena
        Campos.TipoOrdena = "ASC"
        ' Once a column sort has been chosen, the ViewState values replace the default, so paging
        ' or filtering keeps the user's order.
        If ViewState("CampoOrdena") IsNot Nothing Then
            Campos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Campos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Trim of a blank box gives "", which compares equal to Nothing in VB, so an empty or
        ' whitespace-only search lists every row.
        If Trim(txtBusqueda.Text) = Nothing Then
            MyTable = Campos.Selecciona()
        Else
            ' The search field is taken from ComboSeleccion using the combo's selected index, not
            ' its value.
            Campos.CampoBusca = Campos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Campos.ValorBusca = Trim(txtBusqueda.Text)
            MyTable = Campos.SeleccionaBusca()
        End If

        ' On a data error the message is shown and all binding is skipped, so the grid is left as
        ' it was.
        If Campos.Err = True Then
            Call DisplayError(Me, Campos.ErrorStr)
            GoTo Salta
        End If

        DGDatos.DataSource = MyTable

        ' DataBind throws when CurrentPageIndex lies beyond the pages of the new result, for
        ' example page 5 kept after a search that returns one page. The catch resets to the first
        ' page and binds again.
        Try

            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

        Catch ex As Exception
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

        Finally
            ' The paging choice is saved for this user and page only when rows are shown. An empty
            ' result is rebound with no source, which clears the grid.
            If DGDatos.Items.Count > 0 Then
                Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
Salta:
        Campos = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim MyTable As DataSet
        Dim Campos As New Caducidad_Class

        Campos.CampoOrdena = _CampoOrdena
        ' Clicking the column held in lblSort sorts it descending and clears lblSort, and clicking
        ' any other column sorts ascending. Example: after the first load lblSort is
        ' "IDCaducidad", so one click gives DESC with lblSort empty, and a second click gives ASC
        ' with lblSort back to "IDCaducidad".
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Campos.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Campos.TipoOrdena = "ASC"
        End If
        ' These values are stored so that the parameterless refreshGrid keeps this order on later
        ' postbacks.
        ViewState("CampoOrdena") = Campos.CampoOrdena
        ViewState("TipoOrdena") = Campos.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            MyTable = Campos.Selecciona()
        Else
            Campos.CampoBusca = Campos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Campos.ValorBusca = Trim(txtBusqueda.Text)
            MyTable = Campos.SeleccionaBusca()
        End If

        If Campos.Err = True Then
            Call DisplayError(Me, Campos.ErrorStr)
            GoTo Salta
        End If

        DGDatos.DataSource = MyTable

        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

        Catch ex As Exception
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

        Finally
            If DGDatos.Items.Count > 0 Then
                Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
Salta:
        Campos = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        ' IniciaPaginacion sets chkPaginacion from the preference saved for this user and page,
        ' and AllowPaging then follows the checkbox.
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion)
        If chkPaginacion.Checked = False Then
            'Forzar tamaño máximo de página
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        ' Inicia los campos de búsqueda
        Dim Campos As New Caducidad_Class
        ' The combo is filled first, and IniciaBusqueda then receives it together with the search
        ' box for this user and page.
        Campos.ComboBusqueda(ddlBusqueda)
        If Campos.Err = True Then
            Call DisplayError(Me, Campos.ErrorStr)
            GoTo Salta
        End If

        Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
        InicializaPaginacion()
Salta:
        Campos = Nothing
    End Sub

    ''' <summary>
    ''' On a postback the cookie is removed first. A user without access to option 78 is redirected,
    ''' and the button for new records is shown only with the Guardar permission.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class
        ' Validar si ya tiene cookiews generados
        If Me.Page.IsPostBack = True Then
            ' Ya tiene cookies generados
            Seguridad.EliminaCookie(Me.Page)
        End If

        ' Validar si el usuario tiene acceso a esta opcion
        If Seguridad.Valida(User.Identity.Name, Session("Rol"), TipoSistema.TMS, TipoMenu.CATMUNICIPIOS, 78) = False Then
            ' No tiene acceso
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), TipoSistema.TMS, TipoMenu.CATMUNICIPIOS, 78, Acciones.Guardar)
        End If
        Seguridad = Nothing
    End Sub

    Private Sub Page_Load( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles MyBase.Load
        ' This runs on every request, postbacks included, before any event handler.
        ValidaPermisos()
        If Not (Page.IsPostBack) Then
            ' This must be set before IniciaCamposGrid, because the preference calls read the user
            ' name from lblUsuario.Text.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1( _
    ByVal source As Object, _
    ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) _
    Handles DGDatos.SortCommand
        ' e.SortExpression is the clicked column's sort field, and refreshGrid decides the
        ' direction from it.
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles cmdAplicaFiltro.ServerClick

        ' The grid is rebound only when EscribeBusqueda returns True after saving the chosen field
        ' and text.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) = True Then refreshGrid()
    End Sub

    Private Sub DGDatos_PageIndexChanged( _
    ByVal source As Object, _
    ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) _
    Handles DGDatos.PageIndexChanged

        ' The new page index must be set before rebinding, and the stored sort order is kept.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' A blank search allows paging, and a non-empty search turns paging off.
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Unchecking turns paging off. refreshGrid then rebinds the grid and saves the checkbox
        ' state.
        If chkPaginacion.Checked = False Then
            'Forzar tamaño máximo de página
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the rows, so Items holds only the rows of the
                ' displayed page and the count is per page.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
