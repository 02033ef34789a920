' This page lists route–destination records in a DataGrid with search, sorting and optional
' paging. On the first request it checks permissions, fills the search combo, restores the saved
' search and paging state, and then binds the grid. A header click goes through the overload that
' takes a column and stores the chosen order in ViewState. The parameterless refresh reuses that
' order on later postbacks from the filter, paging and checkbox. Both refreshes query through
' RutaDestino_Class, stop when its error flag is set, and save paging state only when rows came
' back.
Imports System.Web.UI.WebControls

Public Class RutaDestino
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Rebinds the grid using the sort order stored in ViewState, or the default order if none has
    ''' been stored yet.
    ''' </summary>
    Private Sub refreshGrid()

        Dim rd As New RutaDestino_Class
        Dim dsDatos As DataSet

        rd.CampoOrdena = "RD.IDRuta, RD.IDDestino"
        ' lblSort holds the key that was last sorted ascending, so seeding it with the default
        ' order makes the overload's toggle treat that order as already ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = rd.CampoOrdena
        rd.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            rd.CampoOrdena = CStr(ViewState("CampoOrdena"))
            rd.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' Trim gives "" for blank or whitespace text, and VB treats "" = Nothing as True, so an
        ' empty box selects every row.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = rd.Selecciona()
        Else
            ' The search column comes from the combo's position, not from its value.
            rd.CampoBusca = rd.ComboSeleccion(ddlBusqueda.SelectedIndex)
            rd.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = rd.SeleccionaBusca()
        End If
        ' On a query error the grid is not rebound and keeps whatever it showed before.
        If rd.Err Then
            DisplayError(Me, rd.ErrorStr, False)
            GoTo Salir
        End If

        DGDatos.DataSource = dsDatos
        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' Si hay registros, se debe escribir el estado de la paginacion
            If DGDatos.Items.Count > 0 Then
                ' The paging checkbox state is saved per user and page path, and only when there
                ' are rows.
                EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
            Else
                ' No hay registros, se debe borrar el grid
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try

Salir:
        rd = Nothing

    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim rd As New RutaDestino_Class
        Dim dsDatos As DataSet

        ' Known names map to qualified columns. Any other value is used only if some grid column
        ' has that exact SortExpression; otherwise the default order applies.
        Select Case _CampoOrdena
            Case "IDRuta"
                rd.CampoOrdena = "RD.IDRuta"
            Case "IDDestino"
                rd.CampoOrdena = "RD.IDDestino"
            Case Else
                If EsColumnaOrdenable(_CampoOrdena) Then
                    rd.CampoOrdena = _CampoOrdena
                Else
                    rd.CampoOrdena = "RD.IDRuta, RD.IDDestino"
                End If
        End Select
        ' Clicking IDRuta sets lblSort to "IDRuta" with ASC. Clicking it again clears lblSort and
        ' sorts DESC, and a third click sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            rd.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            rd.TipoOrdena = "ASC"
        End If
        ' Stored so that paging, filter and checkbox refreshes keep this order.
        ViewState("CampoOrdena") = rd.CampoOrdena
        ViewState("TipoOrdena") = rd.TipoOrdena
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = rd.Selecciona()
        Else
            rd.CampoBusca = rd.ComboSeleccion(ddlBusqueda.SelectedIndex)
            rd.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = rd.SeleccionaBusca()
        End If
        If rd.Err Then
            DisplayError(Me, rd.ErrorStr, False)
            GoTo Salir
        End If

        DGDatos.DataSource = dsDatos
        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' Si hay registros, se debe escribir el estado de la paginacion
            If DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
            Else
                ' No hay registros, se debe borrar el grid
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try

Salir:
        rd = Nothing

    End Sub

    ''' <summary>
    ''' Matching is ordinal and so case-sensitive. Null or empty input returns False.
    ''' </summary>
    Private Function EsColumnaOrdenable(ByVal campo As String) As Boolean

        If String.IsNullOrEmpty(campo) Then
            Return False
        End If
        For Each col As DataGridColumn In DGDatos.Columns
            If String.Equals(col.SortExpression, campo, StringComparison.Ordinal) Then
                Return True
            End If
        Next
        Return False

    End Function

    Private Sub InicializaPaginacion()

        ' Restores the saved checkbox state; grid paging then follows it.
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    Private Sub IniciaCamposGrid()

        ' The combo must be filled before IniciaBusqueda restores the saved selection into it.
        Dim rd As New RutaDestino_Class

        rd.ComboBusqueda(ddlBusqueda)
        If rd.Err Then
            DisplayError(Me, rd.ErrorStr, False)
            GoTo Salir
        End If

        IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
        InicializaPaginacion()

Salir:
        rd = Nothing

    End Sub

    Private Sub ValidaPermisos()

        ' Runs on every request, postbacks included, before any event handler reaches the grid.
        Dim sc As New Seguridad_Class

        If Page.IsPostBack = True Then
            sc.EliminaCookie(Page)
        End If

        If sc.Valida(User.Identity.Name, Session("Rol"), 1, 5, 181) = False Then
            ' El usuario no cuenta con acceso a esta página. Redireccionar a la página de inicio.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Verificar permiso de alta.
            cmdAlta.Visible = sc.Valida(User.Identity.Name, Session("Rol"), 1, 5, 181, 2)
        End If
        sc = Nothing

    End Sub


    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()
        ' The grid binds here only on the first request; postbacks rebind through their event
        ' handlers.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        refreshGrid(e.SortExpression)

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        ' The grid refreshes only when saving the search reports success.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) = True Then
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        ' The new index is set before the refresh, which recovers if the index is out of range.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()

    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        ' AllowPaging must change before the rebind so that the new mode takes effect.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()

    End Sub

    Private Sub DGDatos_ItemDataBound(sender As Object, e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' Se pone la cantidad de registros que hay en footer del grid
                e.Item.Cells(0).Text = "Registros:"
                ' The footer binds after the data items, so this counts the rows on the current
                ' page, not the total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

End Class
