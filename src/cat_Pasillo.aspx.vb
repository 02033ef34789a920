Imports System
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.Mail

Public Class Pasillo
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The default refresh keeps the last column sort (ascending by the full location key until
    ''' one is chosen) and stores that whole key list in lblSort while no column sort was chosen. Because of that, the first column
    ''' click after it is never taken as a repeat.
    ''' </summary>
    Private Sub refreshGrid()
        Dim dsDatos As DataSet

        With New Pasillo_Class
            .CampoOrdena = "P.IDBodega, P.IDNave, P.IDArea, P.IDSector, IDPasillo"

            'indica por cual columna se encuentra ordenado el datagrid
            If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = .CampoOrdena

            'define si se va a mostrar ascendente o descendente
            .TipoOrdena = "ASC"
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
            ' Blank or whitespace-only search text loads all rows, because VB compares Nothing as
            ' an empty string.
            If Trim(txtBusqueda.Text) = Nothing Then
                dsDatos = .Selecciona(False)
            Else
                'indica que registros deben aparecer basados en el Filtro
                .CampoBusca = .ComboSeleccion(ddlBusqueda.SelectedIndex, False)
                .ValorBusca = Trim(txtBusqueda.Text)
                dsDatos = .SeleccionaBusca(False)
            End If
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                DGDatos.DataSource = dsDatos
                ' DataBind throws when CurrentPageIndex is past the last page of the new data, for
                ' instance after a filter leaves fewer rows. The Catch then goes back to page 0
                ' and binds again. This second bind has no handler, so any other error still
                ' propagates.
                Try
                    'despliega el grid o los registros encontrados en la base
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    'si el grid ya se está mostrando, entonces siempre indexa a la 0
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Finally
                    'Revisa si el DGdatos tiene elementos y escribe el estado de paginacion
                    If DGDatos.Items.Count > 0 Then
                        Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                    Else
                        'limpia el datagrid
                        DGDatos.DataSource = Nothing
                        DGDatos.DataBind()
                    End If
                End Try
            End If
        End With
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim dsDatos As DataSet

        With New Pasillo_Class
            'indica por cual columna se encuentra ordenado el datagrid
            Select Case _CampoOrdena
                Case "IDBodega"
                    .CampoOrdena = "P.IDBodega"
                Case "IDNave"
                    .CampoOrdena = "P.IDNave"
                Case "IDArea"
                    .CampoOrdena = "P.IDArea"
                Case "IDSector"
                    .CampoOrdena = "P.IDSector"
                Case "Nombre"
                    .CampoOrdena = "P.Nombre"
                Case Else
                    ' Any other expression is used as the sort column exactly as received.
                    .CampoOrdena = _CampoOrdena
            End Select

            ' A second click on the same column sorts descending and clears lblSort, so a third
            ' click sorts ascending again. lblSort holds the raw sort expression, not the prefixed
            ' column.
            If _CampoOrdena = lblSort.Text Then
                'se da clic en el mismo campo del grid, entonces se ordena diferente
                lblSort.Text = Nothing
                .TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ViewState("CampoOrdena") = .CampoOrdena
            ViewState("TipoOrdena") = .TipoOrdena
            If Trim(txtBusqueda.Text) = Nothing Then
                dsDatos = .Selecciona(False)
            Else
                .CampoBusca = .ComboSeleccion(ddlBusqueda.SelectedIndex, False)
                .ValorBusca = Trim(txtBusqueda.Text)
                dsDatos = .SeleccionaBusca(False)
            End If
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                DGDatos.DataSource = dsDatos
                Try
                    'despliega el grid o los registros encontrados en la base
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    'si el grid ya se está mostrando, entonces siempre indexa a la 0
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Finally
                    If DGDatos.Items.Count > 0 Then
                        Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                    Else
                        'limpia el datagrid
                        DGDatos.DataSource = Nothing
                        DGDatos.DataBind()
                    End If
                End Try
            End If
        End With
    End Sub

    ''' <summary>
    ''' This applies the saved paging choice to the grid before the first bind.
    ''' </summary>
    Private Sub InicializaPaginacion()
        'inicializa el objeto
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        'determina si debe aplicar paginacion o no
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()

        With New Pasillo_Class
            'valores de los campos para los combos del Filtro
            .ComboBusqueda(ddlBusqueda, False)
            ' The dropdown has to be filled before IniciaBusqueda restores the saved field. If
            ' filling fails, neither the saved search nor the saved paging is restored.
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                'obtiene y establece el campo, valor y orden guardados en la tabla Busqueda
                Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
                'revisa si este catalogo estaba paginando
                InicializaPaginacion()
            End If
        End With
    End Sub

    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            'elimina el estado diferido del hpl agregar
            Seguridad.EliminaCookie(Page)
        End If

        ' Response.Redirect ends the response here, so the rest of Page_Load does not run for
        ' users without access.
        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 92) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The add button needs an extra permission on top of the base access checked above.
            cmdAlta.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 92, 2)
        End If
        Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()

        ' lblUsuario is set only on the first load and is then kept in view state. Every saved
        ' search and paging setting is keyed by it, so it must be filled before IniciaCamposGrid
        ' runs.
        If Not Page.IsPostBack Then
            'durante la primera carga de la pagina
            'escribe el nombre del usuario
            lblUsuario.Text = User.Identity.Name
            'inicializa los campos 
            IniciaCamposGrid()
            'obtener los registros coincidentes con la búsqueda
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        'revisa si ya aplicó el filtro
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before refreshGrid, because binding reads it.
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
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        'refresca el grid
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' At footer time, Items holds only the rows bound on the current page, so with
                ' paging on this shows the page count, not the total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
