' Lists the records that ConfiguracionInventarioEtiq_Class returns for the session's company in a
' DataGrid, with search, column sorting and optional paging. Page_Load checks permissions on every
' request, and on the first request only it fills the search list, sets up paging and binds the
' grid. Both refreshGrid overloads read through the data class, filtered by Session("Cia") and,
' when the search box holds text, by the selected field and value. Sort state lives in lblSort and
' ViewState("OrdenDesc"), which the sort and page-change handlers read and rewrite so that a page
' change keeps the last direction. Per-user search and paging choices go through helper calls
' keyed by lblUsuario and the page path.
Option Strict Off
Option Explicit On
Imports LORSANIX.Common_Class
Imports System.Data.SqlClient

Public Class ConfiguracionInventarioEtiq
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Binds with the default three-column ascending order and puts that column list in lblSort, so
    ''' a later page change repeats it through the Case Else branch of the other overload.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oData As ConfiguracionInventarioEtiq_Class = New ConfiguracionInventarioEtiq_Class()
        Dim oDataSet As DataSet

        ' Sets Order variables
        oData.CampoOrdena = "CEI.IDBodega, CEI.IDCompania, CEI.IDTipoInventario"
        Me.lblSort.Text = oData.CampoOrdena
        oData.TipoOrdena = "ASC"

        ' Assigns criteria
        oData.IDCompania = CLng(Session("Cia"))

        ' Fills oDataset
        If Trim(Me.txtBusqueda.Text) = vbNullString Then
            oDataSet = oData.Selecciona()
        Else
            ' ComboSeleccion turns the selected index back into a search field, so the list that
            ' ComboBusqueda builds in IniciaCamposGrid must keep the same order.
            oData.CampoBusca = oData.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            oData.ValorBusca = Trim(Me.txtBusqueda.Text)
            oDataSet = oData.SeleccionaBusca()
        End If

        If oData.Err Then
            Call DisplayError(Me, oData.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = oDataSet
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                Call RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                ' A failing bind, such as a current page index left past the end after the result
                ' shrank, is retried from the first page.
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                Call RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' With rows, the paging choice is written for this user and page; with none, the
                ' source is cleared and the grid is rebound empty.
                If (Me.DGDatos.Items.Count > 0) Then
                    Call EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If

        oData = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by a grid column and toggles direction, so the same expression twice in a row gives
    ''' DESC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oData As ConfiguracionInventarioEtiq_Class = New ConfiguracionInventarioEtiq_Class()
        Dim oDataSet As DataSet

        ' Sets the correct approach for OrderBy SQL clause
        Select Case _CampoOrdena
            ' Known column names get the CEI alias; anything else, such as the default list kept
            ' in lblSort, passes through unchanged.
            Case "IDBodega"
                oData.CampoOrdena = "CEI.IDBodega"
            Case "IDCompania"
                oData.CampoOrdena = "CEI.IDCompania"
            Case "IDTipoInventario"
                oData.CampoOrdena = "CEI.IDTipoInventario"
            Case "IDEtiqueta"
                oData.CampoOrdena = "CEI.IDEtiqueta"
            Case Else
                oData.CampoOrdena = _CampoOrdena
        End Select

        ' Example: lblSort holds the default list and IDBodega is clicked, so lblSort becomes
        ' IDBodega with ASC; a second click matches, clears lblSort, stores IDBodega in ViewState
        ' and gives DESC; a third click no longer matches and returns to ASC.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = vbNullString
            ViewState("OrdenDesc") = _CampoOrdena
            oData.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            oData.TipoOrdena = "ASC"
        End If

        ' Assigns criteria
        oData.IDCompania = CLng(Session("Cia"))

        ' Fills oDataset
        If Trim(Me.txtBusqueda.Text) = vbNullString Then
            oDataSet = oData.Selecciona()
        Else
            oData.CampoBusca = oData.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            oData.ValorBusca = Trim(Me.txtBusqueda.Text)
            oDataSet = oData.SeleccionaBusca()
        End If

        If oData.Err Then
            Call DisplayError(Me, oData.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = oDataSet
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                Call RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                Call RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                If (Me.DGDatos.Items.Count > 0) Then
                    Call EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If

        oData = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        Call IniciaPaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)
        ' AllowPaging follows the checkbox as it stands after IniciaPaginacion, which receives it
        ' along with the user name and page path that EscribePaginacion also uses.
        If (Me.chkPaginacion.Checked = False) Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim oData As ConfiguracionInventarioEtiq_Class = New ConfiguracionInventarioEtiq_Class()

        Call oData.ComboBusqueda(Me.ddlBusqueda)

        If oData.Err() Then
            Call DisplayError(Me, oData.ErrorStr, False)
        Else
            ' Search and paging setup runs only if the dropdown filled without error.
            Call IniciaBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)
            Call InicializaPaginacion()
        End If

        oData = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim oSeguridad As Seguridad_Class = New Seguridad_Class

        ' On postback EliminaCookie runs before the permission check.
        If Page.IsPostBack Then
            Call oSeguridad.EliminaCookie(Page)
        End If

        ' Failing the base check redirects away; passing it, a second check with the extra
        ' argument 2 decides whether cmdAlta is shown.
        If Not oSeguridad.Valida(Page.User.Identity.Name, CInt(Session("Rol")), 1, 5, 204) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            Me.cmdAlta.Visible = oSeguridad.Valida(Page.User.Identity.Name, CInt(Session("Rol")), 1, 5, 204, 2)
        End If

        oSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()

        If Not Page.IsPostBack Then
            ' lblUsuario is set only here, and later postbacks rely on the label keeping this
            ' text, since every search and paging helper uses it as a key.
            Me.lblUsuario.Text = Page.User.Identity.Name
            Call IniciaCamposGrid()
            Call refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Call refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True.
        If (EscribeBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda.SelectedValue, Me.txtBusqueda.Text)) Then Call refreshGrid()
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        Dim campo As String = Me.lblSort.Text
        ' Replays the current sort so the new page keeps its direction. An empty lblSort means the
        ' last sort was DESC, so the field from ViewState goes back into lblSort and
        ' refreshGrid(campo) sees a match and stays DESC. A filled lblSort is cleared, so
        ' refreshGrid(campo) sees no match, stays ASC and writes the field back.
        If campo = vbNullString Then
            campo = CStr(ViewState("OrdenDesc"))
            Me.lblSort.Text = campo
        Else
            Me.lblSort.Text = vbNullString
        End If
        ' Both values are empty only when there is no sort state, and then the default order is
        ' used.
        If campo = vbNullString Then
            Call refreshGrid()
        Else
            Call refreshGrid(campo)
        End If
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Revisa si hay valor para busqueda
        If Trim(Me.txtBusqueda.Text) = vbNullString Then
            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If

    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If (Me.chkPaginacion.Checked = False) Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If

        ' Rebinds so the grid reflects the new paging setting right away.
        Call refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' The footer shows Items.Count, which counts the rows bound on the displayed page, not the
        ' whole result, when paging is on.
        If e.Item.ItemType = ListItemType.Footer Then
            e.Item.Cells(0).Text = "Registros:"
            e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End If
    End Sub
End Class
