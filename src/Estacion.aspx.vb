' Lists records from Estacion_Class in the DataGrid DGDatos, with search, column sorting and
' optional paging, for users who pass a permission check. Page_Load runs ValidaPermisos on every
' request, and on the first request it also loads the saved search and paging settings and binds
' the grid. Later postbacks only rebind through refreshGrid. The current sort is kept in ViewState
' and the lblSort label. The user name held in lblUsuario is the key used to read and write the
' search and paging settings.
Option Explicit On 
Imports System.Web.UI.WebControls

Public Class Estacion
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Rebinds the grid using the sort stored in ViewState, or the default "E.IDBodega, IDEstacion"
    ''' ASC before any column has been clicked.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Datos As New Estacion_Class

        Datos.CampoOrdena = "E.IDBodega, IDEstacion"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Datos.CampoOrdena
        Datos.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Datos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Datos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim myDataSet As DataSet

        ' Comparing a String to Nothing treats Nothing as an empty string, so blank or
        ' whitespace-only text loads every row and skips the search.
        If Trim(txtBusqueda.Text) = Nothing Then
            myDataSet = Datos.Selecciona
        Else
            ' The search field is chosen by the dropdown's position, so ComboSeleccion must list
            ' fields in the same order that ComboBusqueda filled ddlBusqueda.
            Datos.CampoBusca = Datos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Datos.ValorBusca = Trim(txtBusqueda.Text)

            myDataSet = Datos.SeleccionaBusca()
        End If

        ' On a data error the grid keeps its previous binding and the paging state is not saved.
        If Datos.Err Then
            DisplayError(Me, Datos.ErrorStr)
            Exit Sub
        End If


        DGDatos.DataSource = myDataSet

        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' The paging checkbox state is saved only when rows were shown; an empty result
            ' instead clears the grid.
            If DGDatos.Items.Count > 0 Then

                EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, _
              chkPaginacion.Checked, _
              Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
        Datos = Nothing

    End Sub
    ''' <summary>
    ''' Handles a header click. "IDBodega" and "Nombre" are given the table prefix, and any other
    ''' sort expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Datos As New Estacion_Class
        Dim myDataSet As DataSet

        Select Case _CampoOrdena

            Case "IDBodega"
                Datos.CampoOrdena = "E.IDBodega"
            Case "Nombre"
                Datos.CampoOrdena = "E.Nombre"
            Case Else
                Datos.CampoOrdena = _CampoOrdena
        End Select
        ' lblSort holds the last expression sorted ascending. For example, clicking Nombre sorts
        ' ASC and sets lblSort to "Nombre". A second click sorts DESC and clears lblSort, so a
        ' third click sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            'Poner orden descendente
            lblSort.Text = Nothing
            Datos.TipoOrdena = "DESC"
        Else
            'Poner orden ascendente
            lblSort.Text = _CampoOrdena
            Datos.TipoOrdena = "ASC"
        End If
        ' The prefixed field and direction are stored so that paging and filtering through
        ' refreshGrid() keep this sort.
        ViewState("CampoOrdena") = Datos.CampoOrdena
        ViewState("TipoOrdena") = Datos.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            myDataSet = Datos.Selecciona
        Else
            Datos.CampoBusca = Datos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Datos.ValorBusca = Trim(txtBusqueda.Text)

            myDataSet = Datos.SeleccionaBusca()
        End If


        If Datos.Err Then
            DisplayError(Me, Datos.ErrorStr)
            Exit Sub
        End If
        DGDatos.DataSource = myDataSet
        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            If DGDatos.Items.Count > 0 Then

                EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, _
              chkPaginacion.Checked, _
              Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
        Datos = Nothing

    End Sub
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, _
                        chkPaginacion, _
                        Nothing)
        ' AllowPaging follows the checkbox state that IniciaPaginacion restored.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub
    Private Sub IniciaCamposGrid()
        Dim Datos As New Estacion_Class

        ' The dropdown must be filled before IniciaBusqueda restores the saved search into it. On
        ' an error, neither the search nor the paging state is restored.
        Datos.ComboBusqueda(ddlBusqueda)
        If Datos.Err Then
            DisplayError(Me, Datos.ErrorStr)
            Exit Sub
        End If
        IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, _
                       ddlBusqueda, txtBusqueda)

        InicializaPaginacion()
        Datos = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim Datos As New Seguridad_Class

        ' ValidaPermisos runs on every request, but the cookie is removed only on postbacks.
        If Me.Page.IsPostBack Then
            Datos.EliminaCookie(Me.Page)
        End If
        'Validar permisos para acceder a pantalla
        If Datos.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 114) = False Then
            'Redirigir a pantalla de credenciales invalidas
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Checar Permisos para limitar la salida
            cmdAlta.Visible = Datos.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 114, 2)
        End If
        Datos = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            ' lblUsuario must be set before IniciaCamposGrid, whose calls read it. The label keeps
            ' its value across postbacks through view state.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()

            refreshGrid()
        End If
    End Sub
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        refreshGrid((e.SortExpression))
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebound only when EscribeBusqueda returns True, and the current sort is
        ' kept.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, _
                         ddlBusqueda.SelectedValue.ToString, txtBusqueda.Text) Then refreshGrid()
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before rebinding, or the old page is shown.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Blank search text turns paging on, and any search text turns it off.
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        ' AllowPaging changes only what the next bind shows, so the grid is rebound at once.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' The footer is bound after all data rows, so Items.Count here is the number of rows
            ' on the page shown. With paging on, this is the current page's rows and not the full
            ' result.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
