' Shows the records returned by Cajon_Class in a sortable, optionally paged DataGrid, with a saved
' search filter and a saved paging preference per user and page. Page_Load checks permissions on
' every request; only the first request fills the search combo, restores the saved search and
' paging state, and binds the grid. Later sort, page, filter and paging events each rebind through
' one of the two refreshGrid overloads. lblSort holds the last sort expression and also acts as
' the ASC/DESC toggle, while ViewState("CampoOrdena") keeps the last column sort so paging can
' reapply it.
Imports LORSANIX.Common_Class
Imports LORSANIX.Seguridad_Class
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Public Class Cajon
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Page Events "

    ''' <summary>
    ''' Default ordering uses the full composite key, ascending. Storing that composite string in
    ''' lblSort means no single column's sort expression will match it, so the next column click
    ''' always starts ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oCatalogo As Cajon_Class
        Dim _ds As DataSet

        oCatalogo = New Cajon_Class

        oCatalogo.CampoOrdena = "C.IDBodega, C.IDAreaCajon, C.IDPasilloCajon, C.IDLadoCajon, IDCajon"
        lblSort.Text = oCatalogo.CampoOrdena

        oCatalogo.TipoOrdena = "ASC"
        ' VB compares a string with Nothing as if it were empty, so a blank or whitespace-only
        ' search box loads every row instead of searching.
        If Trim(txtBusqueda.Text) = Nothing Then 'Vacíos los criterios de búsqueda 
            _ds = oCatalogo.Selecciona(False)
        Else
            ' The search column is resolved from the combo's selected index, not its value.
            oCatalogo.CampoBusca = oCatalogo.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            oCatalogo.ValorBusca = Trim(txtBusqueda.Text)
            _ds = oCatalogo.SeleccionaBusca(False)
        End If

        If oCatalogo.Err Then
            DisplayError(Me, oCatalogo.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = _ds

            ' When DataBind throws, for example because CurrentPageIndex is past the last page
            ' after a filter shrank the data, the grid is reset to page 0 and bound again.
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' The Finally block runs even when the retry fails. With rows, it stores the
                ' current paging choice; with none, it unbinds so the grid renders empty.
                If Me.DGDatos.Items.Count > 0 Then
                    EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If

        oCatalogo = Nothing

    End Sub
    ''' <summary>
    ''' Sorts by a clicked column. The listed grid expressions are mapped to C-qualified column
    ''' names, and any other expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim oCatalogo As Cajon_Class
        Dim _ds As DataSet

        oCatalogo = New Cajon_Class

        Select Case _CampoOrdena
            Case "IDBodega"
                oCatalogo.CampoOrdena = "C.IDBodega"

            Case "IDAreaCajon"
                oCatalogo.CampoOrdena = "C.IDAreaCajon"

            Case "IDPasilloCajon"
                oCatalogo.CampoOrdena = "C.IDPasilloCajon"

            Case "IDLadoCajon"
                oCatalogo.CampoOrdena = "C.IDLadoCajon"

            Case "IDEstadoCajon"
                oCatalogo.CampoOrdena = "C.IDEstadoCajon"

            Case "IDBloqueo"
                oCatalogo.CampoOrdena = "C.IDBloqueo"

            Case Else
                oCatalogo.CampoOrdena = _CampoOrdena
        End Select

        'Alternate ASC - DESC
        If _CampoOrdena = Me.lblSort.Text Then
            ' The toggle compares the raw expression, not the mapped one. Clicking IDBodega sets
            ' lblSort to "IDBodega" with ASC; a second click matches, clears lblSort and sorts
            ' DESC; a third click sorts ASC again.
            Me.lblSort.Text = Nothing
            oCatalogo.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            oCatalogo.TipoOrdena = "ASC"
        End If

        If Trim(txtBusqueda.Text) = Nothing Then 'Vacíos los criterios de búsqueda 
            _ds = oCatalogo.Selecciona(False)
        Else
            oCatalogo.CampoBusca = oCatalogo.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            oCatalogo.ValorBusca = Trim(txtBusqueda.Text)
            _ds = oCatalogo.SeleccionaBusca(False)
        End If

        If oCatalogo.Err Then
            DisplayError(Me, oCatalogo.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = _ds

            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                If Me.DGDatos.Items.Count > 0 Then
                    EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If

        oCatalogo = Nothing

    End Sub
    Private Sub InicializaPaginacion()
        ' IniciaPaginacion sets the checkbox from the stored preference, and AllowPaging is then
        ' made to follow it.
        IniciaPaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)
        If Me.chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If
    End Sub
    Private Sub IniciaCamposGrid()

        Dim oCatalogo As New Cajon_Class

        ' The saved search is restored only after the combo has been filled; if filling fails,
        ' neither the search nor the paging state is restored.
        oCatalogo.ComboBusqueda(Me.ddlBusqueda, False)

        If oCatalogo.Err Then
            DisplayError(Me, oCatalogo.ErrorStr, False)
        Else
            IniciaBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)
            InicializaPaginacion()
        End If

        oCatalogo = Nothing

    End Sub
    Private Sub ValidaPermisos()

        Dim _Seguridad As New Seguridad_Class

        ' On postbacks a cookie is removed before access is validated again.
        If Page.IsPostBack Then _Seguridad.EliminaCookie(Page)

        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 108) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The add button appears only when the extra check with the last argument 2 also
            ' passes. A missing Session("Rol") becomes 0 through CInt.
            cmdAlta.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 108, 2)
        End If

        _Seguridad = Nothing

    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        ' Postbacks skip this block and rely on the event handlers to rebind the grid.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub
    'Implements the source for the DataGrid sorting
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        ' The raw sort expression is kept in ViewState so page changes can reapply the same column
        ' sort.
        ViewState("CampoOrdena") = e.SortExpression
        refreshGrid(e.SortExpression)

    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        'Escribimos la última busqueda
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then

            'Forzamos refresh del grid
            refreshGrid()
        End If

    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) _
       Handles DGDatos.PageIndexChanged

        ' The new page index is set before rebinding so refreshGrid binds that page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Dim _Campo As String = CStr(ViewState("CampoOrdena"))
        If _Campo <> Nothing AndAlso Me.lblSort.Text = Nothing Then
            ' Last column sort was descending: set the label so the rebind keeps DESC.
            Me.lblSort.Text = _Campo
            refreshGrid(_Campo)
        ElseIf _Campo <> Nothing AndAlso Me.lblSort.Text = _Campo Then
            ' Last column sort was ascending: clear the label so the rebind keeps ASC.
            Me.lblSort.Text = Nothing
            refreshGrid(_Campo)
        Else
            ' This branch is also taken when a column sort was followed by a filter or paging
            ' toggle. Those calls leave the composite key in lblSort, so lblSort matches neither
            ' state, and the grid falls back to the default order.
            refreshGrid()
        End If

    End Sub
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Trim(txtBusqueda.Text) = Nothing Then 'Vacíos los criterios de búsqueda 
            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If

    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        If Me.chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If

        ' Rebinding also persists the new checkbox state through EscribePaginacion when rows
        ' exist, and it resets ordering to the default.
        refreshGrid()

    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the item rows, so with paging on this shows the count
                ' of rows on the current page, not the total.
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select

    End Sub

#End Region

End Class
