Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class RangoOrigen
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ddlBusqueda As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button1 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    'El Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    'FUNCIONES PRIVADAS
    Private Sub refreshGrid()

        Dim x As New RangoOrigen_Class
        Dim ds As DataSet

        'Asigna campo y tipo de ordenamiento
        x.CampoOrdena = "RO.IDBodega, RO.IDCompania, RO.IDOrigen, RO.IDEstadoCalidad"
        ' lblSort keeps the default composite order, which no single sort expression matches, so
        ' the first column click after a default refresh always sorts ascending while no column sort was chosen.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = x.CampoOrdena
        x.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            x.CampoOrdena = CStr(ViewState("CampoOrdena"))
            x.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        'Asigna campos de búsqueda
        x.IDCompania = CInt(CLng(Session("Cia")))

        ' In VB, a string compared to Nothing is compared to "", so a blank or whitespace-only
        ' search runs the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then
            'Ejecuta el query
            ds = x.Selecciona
        Else
            'Asigna los campos
            x.CampoBusca = x.ComboSeleccion(ddlBusqueda.SelectedIndex)
            x.ValorBusca = Trim(txtBusqueda.Text)

            'Ejecuta la búsqueda
            ds = x.SeleccionaBusca
        End If

        If x.Err Then
            DisplayError(Me, x.ErrorStr, False)
        Else
            DGDatos.DataSource = ds

            ' DataBind throws when CurrentPageIndex is past the last page, for example after a
            ' search returns fewer rows. The catch then goes back to page 0 and binds again.
            Try
                'Hace el bind
                chkPaginacion.Enabled = True
                DGDatos.DataBind()

                'Revisa que el numero de renglones sea suficiente para el paginador
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Catch exc As Exception
                'Error, probablemente de indice
                'Quita paginación
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                'Revisa que el numero de renglones sea suficiente para el paginador
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The paging choice is saved only when rows were bound. With no rows, the grid is
                ' bound to Nothing so it renders empty.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    'No Hay registros
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        'Libera los objetos
        x = Nothing

    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim x As New RangoOrigen_Class
        Dim ds As DataSet

        'Asigna campo y tipo de ordenamiento
        Select Case _CampoOrdena
            Case "IDBodega"
                x.CampoOrdena = "RO.IDBodega"
            Case "IDCompania"
                x.CampoOrdena = "RO.IDCompania"
            Case "IDOrigen"
                x.CampoOrdena = "RO.IDOrigen"
            Case "IDEstadoCalidad"
                x.CampoOrdena = "RO.IDEstadoCalidad"
            Case "IDNave"
                x.CampoOrdena = "RO.IDNave"
            Case "IDArea"
                x.CampoOrdena = "RO.IDArea"
            Case "IDSector"
                x.CampoOrdena = "RO.IDSector"
            Case "IDPasillo"
                x.CampoOrdena = "RO.IDPasillo"
            Case Else
                ' Any other sort expression is passed on unchanged as the order field.
                x.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the column that is already sorted ascending sorts it descending and clears
        ' lblSort, so a third click sorts ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            x.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            x.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = x.CampoOrdena
        ViewState("TipoOrdena") = x.TipoOrdena

        'Asigna campos de búsqueda
        x.IDCompania = CInt(CLng(Session("Cia")))

        If Trim(txtBusqueda.Text) = Nothing Then
            'Ejecuta el query
            ds = x.Selecciona
        Else
            'Asigna los campos
            x.CampoBusca = x.ComboSeleccion(ddlBusqueda.SelectedIndex)
            x.ValorBusca = Trim(txtBusqueda.Text)

            'Ejecuta la búsqueda
            ds = x.SeleccionaBusca
        End If

        If x.Err Then
            DisplayError(Me, x.ErrorStr, False)
        Else
            DGDatos.DataSource = ds

            Try
                'Hace el bind
                chkPaginacion.Enabled = True
                DGDatos.DataBind()

                'Revisa que el numero de renglones sea suficiente para el paginador
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)


            Catch exc As Exception
                'Error, probablemente de indice
                'Quita paginación
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                'Revisa que el numero de renglones sea suficiente para el paginador
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    'No Hay registros
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        'Libera los objetos
        x = Nothing

    End Sub

    Private Sub InicializaPaginacion()

        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        ' AllowPaging follows the checkbox state that IniciaPaginacion set.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    Private Sub IniciaCamposGrid()

        Dim x As New RangoOrigen_Class

        'Llena combo
        x.ComboBusqueda(ddlBusqueda)
        If x.Err Then
            DisplayError(Me, x.ErrorStr, False)
        Else

            'Inicializa
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()

        End If

        'Libera objeto
        x = Nothing

    End Sub

    'PAGE EVENTS
    Private Sub ValidaPermisos()

        Dim x As New Seguridad_Class

        If Page.IsPostBack Then
            x.EliminaCookie(Page)
        End If
        ' Response.Redirect ends the response, so a user who fails this check never reaches the
        ' add-button check or Page_Load's grid setup.
        If x.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 97) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The add button needs the same check plus the extra argument 2.
            cmdAlta.Visible = x.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 97, 2)
        End If

        'Libera objeto
        x = Nothing

    End Sub

    'CONTROL EVENTS
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Revisa seguridad
        ValidaPermisos()

        If Not Page.IsPostBack Then
            ' lblUsuario must be set before IniciaCamposGrid, because the search and paging
            ' helpers use it with the page path. View state keeps it for postbacks.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()

            'Refresca el grid - 1a. vez
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        'Refresca el grid
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            'Refresca el grid
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before the refresh, because binding uses CurrentPageIndex.
        ' Paging, filtering and the paging checkbox all call the overload without arguments, so
        ' they keep any column sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        'Refresca el grid
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        'Refresca el grid
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after all data rows, so this is the row count of the current
                ' page only, not the total when paging is on.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
