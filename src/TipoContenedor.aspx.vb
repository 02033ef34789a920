Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Partial Public Class TipoContenedor
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    'REFRESCA EL GRID SIN NINGUN PARAMETRO DE ORDENACION, ESTO ES PARA EVITAR EL ESPERAR POR LA ACCION
    'DE ORDENACION AUTOMATICA DEL DATAGRID Y SI SE PUEDE ORDENAR DIRECTAMENTE POR EL USUARIO ENTONCES
    'SE PUEDE MOSTRAR INMEDIATAMENTE
    Private Sub refreshGrid()
        Dim Obj As New TipoContenedor_Class
        Dim Ds As DataSet
        Dim MiError As Boolean
        ' Trim returns an empty string for blank text, and VB treats Nothing as an empty string
        ' here, so the filter applies only when the box holds more than spaces.
        If Trim(txtBusqueda.Text) <> Nothing Then
            If ddlBusqueda.SelectedValue = "IDTipoContenedor" Then
                ' Non-numeric text for the identifier sets no filter, so the query runs with no
                ' identifier filter.
                If IsNumeric(txtBusqueda.Text) AndAlso CDbl(txtBusqueda.Text.Trim()) >= Integer.MinValue AndAlso CDbl(txtBusqueda.Text.Trim()) <= Integer.MaxValue Then
                    Obj.IDTipoContenedor = CInt(txtBusqueda.Text.Trim())
                End If
            ElseIf ddlBusqueda.SelectedValue = "Nombre" Then
                ' Single quotes are removed from the name before it is handed to the query object.
                Obj.Nombre = txtBusqueda.Text.Trim().Replace("'", "")
            End If
        End If
        Ds = Obj.Selecciona()
        If Obj.Err Then
            Call DisplayError(Me, Obj.ErrorStr, MiError)
        Else
            DGDatos.DataSource = Ds
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    ' DataBind fails when the kept page index is past the last page, for example
                    ' on page 4 after a filter leaves one page, so paging restarts at page 0.
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind() 'FORZAMOS A INICIAR EN 0
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' The paging preference is saved only when rows are shown. An empty result is
                ' rebound with no source so no rows remain from an earlier bind.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Obj = Nothing
    End Sub

    'REFRESCA EL GRID, DE ACUERDO A LO QUE CONTENGA EL COMBO Y EL TEXTO DE BUSQUEDA
    'LE PASA UNA COLUMNA DE REFERENCIA PARA ORDENAR
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Obj As New TipoContenedor_Class
        Dim Ds As DataSet
        Dim MiError As Boolean
        If Trim(txtBusqueda.Text) <> Nothing Then
            If ddlBusqueda.SelectedValue = "IDTipoContenedor" Then
                If IsNumeric(txtBusqueda.Text) AndAlso CDbl(txtBusqueda.Text.Trim()) >= Integer.MinValue AndAlso CDbl(txtBusqueda.Text.Trim()) <= Integer.MaxValue Then
                    Obj.IDTipoContenedor = CInt(txtBusqueda.Text.Trim())
                End If
            ElseIf ddlBusqueda.SelectedValue = "Nombre" Then
                Obj.Nombre = txtBusqueda.Text.Trim().Replace("'", "")
            End If
        End If
        Ds = Obj.Selecciona()
        If Obj.Err Then
            Call DisplayError(Me, Obj.ErrorStr, MiError)
        Else
            Ds.Tables(0).DefaultView.Sort = _CampoOrdena
            DGDatos.DataSource = Ds.Tables(0).DefaultView
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind() 'FORZAMOS A INICIAR EN 0
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Obj = Nothing
    End Sub

    '//////////////////////////////////////////////////////////////////
    '//PAGINACION EN EL GRID, VALIDACIONES DE CAMPOS, BUSQUEDAS, ETC///
    '//////////////////////////////////////////////////////////////////

    'SOLO SI EL USUARIO LO SELECCIONA PERMITIMOS PAGINACION
    Private Sub InicializaPaginacion()
        'EVALUAMOS LAS PRFERENCIAS DEL USUARIO DE LA BD
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        'CASO CHKPAGINACION
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    'INICIALIZAMOS VALORES DE LA BD PARA BUSQUEDA Y PAGINACION DEL GRID
    Private Sub IniciaCamposGrid()
        ' Clearing first keeps the two options from doubling on repeated calls. Each option's text
        ' is also its value, which refreshGrid compares.
        ddlBusqueda.Items.Clear()
        ddlBusqueda.Items.Add("IDTipoContenedor")
        ddlBusqueda.Items.Add("Nombre")
        IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
        InicializaPaginacion()
    End Sub

    Private Sub ValidaPermisos()
        Dim obj As New Seguridad_Class
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()
        ' Setup and the first load run only on the first request. Postbacks rely on view state for
        ' the grid and the search fields.
        If Not Page.IsPostBack Then
            ' The user name in this label is the key for the saved search and paging preferences.
            lblUsuario.Text = User.Identity.Name
            Call IniciaCamposGrid()
            Call refreshGrid()
        End If

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when saving the search returns True.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    '"AL REGRESAR" EN EL GRID ORDENAMOS LAS COLUMNAS EN EL ORDEN MOSTRADO YA PREVIAMENTE AL CLIENTE
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding so the right page is drawn.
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
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the rows, so this counts only the rows on the current
                ' page. With a page size of 10 and 25 rows, page 3 shows 5.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
