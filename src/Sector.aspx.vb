Imports System.Web.UI.WebControls

Public Class Sector
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'Declaración de marcador de posición requerida por el Diseñador de Web Forms.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada al método
        'No la modifique con el editor de código.
        '
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' This reloads in the last column sort (key order until one is chosen), so paging, filtering
    ''' and the paging checkbox all keep the sort.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objs As New Sector_Class
        Dim ds As DataSet


        'Para ordenar obligatoriamente por Llave 
        objs.CampoOrdena = "S.IDBodega, S.IDNave, S.IDArea, IDSector"

        ' The label holds the full key list, which never equals a single column name, so the first
        ' column click after this sorts ascending while no column sort was chosen.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objs.CampoOrdena
        objs.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objs.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objs.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Empty or blank search text compares equal to Nothing, so the full list is loaded.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = objs.Selecciona(False)
        Else
            ' The search field is chosen by the list position, not the item value, so the order of
            ' the ddlBusqueda items matters.
            objs.CampoBusca = objs.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            objs.ValorBusca = Trim(txtBusqueda.Text)
            ds = objs.SeleccionaBusca(False)
        End If

        If objs.Err Then
            Common_Class.DisplayError(Me, objs.ErrorStr, False) 'Display errors
        Else
            DGDatos.DataSource = ds
            Try
                Try
                    'Establece como anterior el Índice de Pagina
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()

                    'Revisa numero de registros despues de recuperada la pagina
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    ' If binding fails, for example because the saved page index is past the last
                    ' page after rows were removed, go back to the first page and bind again.
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()

                    'Revisa numero de registros despues de recuperada la pagina
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                'Escribe en la BD el estado de la paginación
                'al cerrar el Data reader
                If DGDatos.Items.Count > 0 Then
                    ' The paging choice is saved only when the grid has rows. Otherwise the grid
                    ' is bound to nothing so it shows empty.
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    'Vacia el DG si el ultimo registro de la pagina fue borrado
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try 'Try Finally

        End If 'If objs.err Then

        objs = Nothing


    End Sub
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objs As New Sector_Class
        Dim ds As DataSet

        Select Case _CampoOrdena
            Case "IDBodega"
                objs.CampoOrdena = "S.IDBodega"
            Case "IDNave"
                objs.CampoOrdena = "S.IDNave"
            Case "IDArea"
                objs.CampoOrdena = "S.IDArea"
            Case "Nombre"
                objs.CampoOrdena = "S.Nombre"
            Case Else
                ' Any other sort expression is used unchanged as the order field.
                objs.CampoOrdena = _CampoOrdena
        End Select

        ' A second click on the same column sorts it descending and clears the label, so a third
        ' click sorts ascending again. For example, "Nombre" then "Nombre" gives DESC, and a third
        ' "Nombre" gives ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objs.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objs.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = objs.CampoOrdena
        ViewState("TipoOrdena") = objs.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            ds = objs.Selecciona(False)
        Else
            objs.CampoBusca = objs.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            objs.ValorBusca = Trim(txtBusqueda.Text)
            ds = objs.SeleccionaBusca(False)
        End If

        If objs.Err Then
            Common_Class.DisplayError(Me, objs.ErrorStr, False) 'Display errors
        Else
            DGDatos.DataSource = ds
            Try
                Try
                    'Establece como anterior el Índice de Pagina
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()

                    'Revisa numero de registros despues de recuperada la pagina
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()

                    'Revisa numero de registros despues de recuperada la pagina
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

                End Try
            Finally
                'Escribe en la BD el estado de la paginación
                'al cerrar el Data reader
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    'Vacia el DG si el ultimo registro de la pagina fue borrado
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try 'Try Finally

        End If 'If objs.err Then

        objs = Nothing
    End Sub
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub
    Private Sub IniciaCamposGrid()
        Dim objs As New Sector_Class

        'DropDownList y TextBox con el ultimo valor buscado por el usuario
        'es llamada al inicio de la pagina
        objs.ComboBusqueda(ddlBusqueda, False)
        If objs.Err Then
            Common_Class.DisplayError(Me, objs.ErrorStr, False) 'Display errors
        Else

            'Inicializa el CheckBox y guarda si el usuario desea Paginacion
            'Hay que poner el Label con El Usuario
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            ' Paging is set up only after the search list loads without errors.
            InicializaPaginacion()
        End If
        objs = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim objs As New Seguridad_Class

        'Si no es la primera forma que se abre, apaga el Link caduco
        If Page.IsPostBack Then
            objs.EliminaCookie(Page)
        End If

        ' Response.Redirect ends the request, so the rest of the page load never runs for users
        ' without access.
        If objs.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 91) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Only users who pass the extra check see the add button.
            cmdAlta.Visible = objs.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 91, 2)
        End If
        objs = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Permissions are checked on every request, postbacks included, before any data is loaded.
        ValidaPermisos()
        If Not (Page.IsPostBack) Then
            ' This must be set before the initial load, because the saved search and paging are
            ' stored per user under this label's text.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only if the search was saved.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index is set before refreshGrid, because that method binds the data.
        DGDatos.CurrentPageIndex = e.NewPageIndex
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

        ' AllowPaging is set before the rebind so the new choice takes effect on this request.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after all rows, so this counts only the rows on the current
                ' page, not the total. With 25 rows and 10 per page, page 3 shows 5.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select


    End Sub
End Class
