' Shows a searchable, sortable and optionally paged grid of exit types paired with transaction
' types. On every request it checks the user's permissions first. On the first load it fills the
' search combo, restores the saved search and paging settings for this user and page path, and
' binds the grid. Later postbacks go through one of the two refreshGrid overloads, which share the
' same search and binding steps. The last column sort is kept in ViewState so paging, filtering
' and toggling paging reuse it.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient

Public Class SalidaTransaccion
    Inherits System.Web.UI.Page

#Region " Windows Form Designer generated code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Page Variables"

#End Region

#Region "Utility Functions"
    ''' <summary>
    ''' Rebinds using the saved ViewState sort if there is one, otherwise the default two-column
    ''' ascending order.
    ''' </summary>
    Private Sub refreshGrid()

        Dim salida As New SalidaTransaccion_Class
        Dim dsDatos As DataSet

        salida.CampoOrdena = "ST.IDTipoSalida, ST.IDTipoTransaccion"
        ' With no saved sort, lblSort takes the default expression, which never equals a grid sort
        ' key, so the first header click always sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = salida.CampoOrdena
        salida.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            salida.CampoOrdena = CStr(ViewState("CampoOrdena"))
            salida.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Trim of blank text gives "", and VB treats Nothing as equal to "", so empty or
        ' whitespace-only input runs the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = salida.Selecciona
        Else
            ' The search column is looked up by the combo's position, so the combo items and
            ' ComboSeleccion must stay in the same order.
            salida.CampoBusca = salida.ComboSeleccion(ddlBusqueda.SelectedIndex)
            salida.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = salida.SeleccionaBusca
        End If
        If salida.Err Then
            DisplayError(Me, salida.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                ' If binding throws, for example when the current page index is past the new page
                ' count, the bind is retried from page 0.
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' Runs even if the retry fails. The paging preference is saved only when rows were
                ' bound; otherwise the grid is bound to nothing so it renders empty.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        salida = Nothing

    End Sub

    ''' <summary>
    ''' Sorts by a header's sort expression. Known keys map to table-qualified columns, and any
    ''' other key is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim salida As New SalidaTransaccion_Class
        Dim dsDatos As DataSet

        Select Case _CampoOrdena
            Case "IDTipoSalida"
                salida.CampoOrdena = "ST.IDTipoSalida"
            Case "NombreTipoSalida"
                salida.CampoOrdena = "TS.Nombre"
            Case "IDTipoTransaccion"
                salida.CampoOrdena = "ST.IDTipoTransaccion"
            Case "NombreTipoTransaccion"
                salida.CampoOrdena = "TT.Nombre"
            Case Else
                salida.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same key twice gives DESC and clears lblSort, so a third click is ASC
        ' again. Example: NombreTipoSalida gives ASC, then DESC, then ASC. lblSort keeps the raw
        ' key while ViewState keeps the mapped column.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            salida.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            salida.TipoOrdena = "ASC"
        End If
        ' Saved so the parameterless refreshGrid reuses this sort on paging, filtering and paging
        ' toggles.
        ViewState("CampoOrdena") = salida.CampoOrdena
        ViewState("TipoOrdena") = salida.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = salida.Selecciona
        Else
            salida.CampoBusca = salida.ComboSeleccion(ddlBusqueda.SelectedIndex)
            salida.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = salida.SeleccionaBusca
        End If
        If salida.Err Then
            DisplayError(Me, salida.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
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

        salida = Nothing

    End Sub

    ''' <summary>
    ''' IniciaPaginacion sets the checkbox from the stored preference for this user and page, and
    ''' AllowPaging follows it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub IniciaCamposGrid()

        ' Llena el combo de busqueda de la parte superior de datagrid
        Dim qry As New SalidaTransaccion_Class

        ' The combo is filled before IniciaBusqueda receives it, so the saved search is applied to
        ' a populated list.
        qry.ComboBusqueda(ddlBusqueda)

        If qry.Err Then
            DisplayError(Me, qry.ErrorStr, False)
        Else
            ' Search and paging settings are only restored when the combo query succeeded.
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        qry = Nothing

    End Sub

    Private Sub ValidaPermisos()

        Dim seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            ' On postbacks the cookie is removed through EliminaCookie before the checks run.
            seguridad.EliminaCookie(Page)
        End If

        ' Failing the check redirects away. Passing it runs the same check with an extra argument
        ' 2 to decide whether cmdAlta is shown.
        If Not seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 190) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 190, 2)
        End If

        seguridad = Nothing

    End Sub

#End Region

#Region " Web Form Designer generated code "

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region " Eventos "

    ' **********************************************************************
    '   Evento: Page_Load
    '   Objetivo: Cargar informacion del grid
    '   Parametros: sender - Origen del llamado a esta funcion.
    '               e - Informacion adicional del evento
    ' **********************************************************************
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Runs on postbacks too, before any control event handler fires.
        ValidaPermisos()    ' Verifica los permisos del usuario

        If Not Page.IsPostBack Then
            ' lblUsuario keeps the user name across postbacks; it is the key for the saved search
            ' and paging settings.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' refreshGrid() keeps the last column sort, so changing page does not drop a column sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Non-blank search text turns paging off and blank text turns it on, without rebinding.
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        ' Checa si se quiere hacer paginación del grid
        If Not chkPaginacion.Checked Then
            ' The grid is rebound right after, and refreshGrid then stores the new checkbox state
            ' when rows exist.
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                ' The footer's first cell gets a label and the second the value of
                ' DGDatos.Items.Count when the footer is bound.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

#End Region

End Class
