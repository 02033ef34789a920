' Shows the BodegaCompaniaAnden records of the session's company in the DGDatos grid, with search,
' column sorting and optional paging. Every request first passes a permission check. The first
' load restores the user's saved search and paging settings and then binds the grid. Both
' refreshGrid overloads query BodegaCompaniaAnden_Class, loading all rows or only those matching
' the chosen field and text. The sort order chosen by a header click is kept in ViewState, so
' later paging, filtering and checkbox refreshes keep that order.
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class BodegaCompaniaAnden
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

    ''' <summary>
    ''' Rebinds the grid using the sort stored in ViewState, or the default three-column ascending
    ''' order when no header sort has been chosen yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oObj As New BodegaCompaniaAnden_Class
        Dim dsDatos As DataSet

        oObj.CampoOrdena = "BC.IDBodega, BC.IDCompania, BC.IDAnden"
        ' lblSort gets the default expression only while no sort is stored, because the other
        ' overload compares against lblSort to toggle direction.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oObj.CampoOrdena

        oObj.TipoOrdena = "ASC"
        ' The other overload always writes both keys together, so TipoOrdena is present whenever
        ' CampoOrdena is.
        If ViewState("CampoOrdena") IsNot Nothing Then
            oObj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oObj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        oObj.IDCompania = CLng(Session("Cia"))
        ' Trim of a blank or whitespace-only box gives an empty string, which equals Nothing in VB
        ' string comparison, so such text means no filter.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = oObj.Selecciona()
        Else
            ' The search column is picked by the combo's index, so ComboSeleccion must use the
            ' same order in which ComboBusqueda filled ddlBusqueda.
            oObj.CampoBusca = oObj.ComboSeleccion(ddlBusqueda.SelectedIndex)
            oObj.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = oObj.SeleccionaBusca()
        End If

        If oObj.Err Then
            DisplayError(Me, oObj.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            ' DataBind throws when CurrentPageIndex is past the last page. For example, page 3 may
            ' be selected when a filter leaves 5 rows at a page size of 10. The catch resets to
            ' the first page and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' With rows, the paging choice is saved for this user and page path. With none,
                ' the grid is bound to Nothing so it shows as empty.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oObj = Nothing
    End Sub

    ''' <summary>
    ''' Runs on a header click. Known column names map to BC-qualified expressions, and any other
    ''' expression passes through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oObj As New BodegaCompaniaAnden_Class
        Dim dsDatos As DataSet

        Select Case _CampoOrdena
            Case "IDBodega"
                oObj.CampoOrdena = " BC.IDBodega"
            Case "IDCompania"
                oObj.CampoOrdena = " BC.IDCompania"
            Case "IDAnden"
                oObj.CampoOrdena = " BC.IDAnden"
            Case Else
                oObj.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the column last sorted ascending. Sorting by IDAnden three times gives
        ' ASC, then DESC (which clears the label), then ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oObj.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oObj.TipoOrdena = "ASC"
        End If
        ' Storing both values lets the parameterless refreshGrid keep this order across paging and
        ' filtering.
        ViewState("CampoOrdena") = oObj.CampoOrdena
        ViewState("TipoOrdena") = oObj.TipoOrdena

        oObj.IDCompania = CLng(Session("Cia"))
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = oObj.Selecciona()
        Else
            oObj.CampoBusca = oObj.ComboSeleccion(ddlBusqueda.SelectedIndex)
            oObj.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = oObj.SeleccionaBusca()
        End If
        If oObj.Err Then
            DisplayError(Me, oObj.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oObj = Nothing
    End Sub

    ''' <summary>
    ''' Restores the saved paging choice into chkPaginacion and then applies it to the grid's
    ''' AllowPaging.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The saved search and paging are restored only after ddlBusqueda has been filled without
    ''' error, since IniciaBusqueda works on that combo.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim oObj As New BodegaCompaniaAnden_Class

        oObj.ComboBusqueda(ddlBusqueda)

        If oObj.Err Then
            DisplayError(Me, oObj.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        oObj = Nothing
    End Sub

    ''' <summary>
    ''' On a postback the cookie is removed before checking. If the role fails the page check, the
    ''' user is redirected. A second check with the extra argument 2 decides whether cmdAlta is
    ''' shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        If IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If
        If Not oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 104) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 104, 2)
        End If
        oSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' lblUsuario is set before IniciaCamposGrid and refreshGrid because both use it as the key for
    ''' the user's saved settings.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before refreshGrid, because the bind pages using
        ' CurrentPageIndex.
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
        ' AllowPaging follows the checkbox before rebinding. refreshGrid then saves the new choice
        ' when rows are present.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after the data items, so Items.Count gives the number of rows on the
    ''' current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
