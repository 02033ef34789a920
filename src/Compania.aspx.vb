' Shows company records in a DataGrid and checks the user's permissions on every request,
' including postbacks. On first load it fills the search combo and applies the stored search and
' paging settings for this user and page path. It then binds the grid. Sorting, paging, filtering
' and the paging checkbox each post back and rebind through one of the two refreshGrid overloads.
' The sort column and direction persist in ViewState, and lblSort holds the column last sorted
' ascending so a repeated click can reverse it. Compania_Class's Err flag is checked before any
' binding.
Imports System.Web.UI.WebControls

Public Class Compania
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'Llamada requerida por el Diseñador de Web Forms de ASP.NET
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Rebinds using the saved sort. It calls Selecciona when the trimmed search text is empty, and
    ''' otherwise calls SeleccionaBusca filtered on the combo's field.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Obj As New Compania_Class
        Dim ds As DataSet

        ' Every call without a field keeps the last column sort (IDCompania ASC until one is chosen)
        ' and records IDCompania in lblSort while no column sort was chosen. A later click on that column then sorts DESC.
        Obj.CampoOrdena = "IDCompania"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Obj.CampoOrdena
        Obj.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Obj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Obj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        If Trim(txtBusqueda.Text) = vbNullString Then
            ds = Obj.Selecciona(False)
        Else
            ' The search field comes from the combo's position, not its value, so the item order
            ' set by ComboBusqueda must match ComboSeleccion's indexing.
            Obj.CampoBusca = Obj.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            Obj.ValorBusca = Trim(txtBusqueda.Text)
            ds = Obj.SeleccionaBusca(False)
        End If

        If Obj.Err = True Then
            DisplayError(Me, Obj.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds

            ' DataBind throws when CurrentPageIndex is past the new result's last page, for
            ' example page 5 of a list that a filter cut to 2 pages. The catch resets to page 0
            ' and binds again.
            Try
                chkPaginacion.Enabled = True

                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' The paging preference is saved only when rows are shown. An empty result is
                ' rebound with no source so the grid clears. If the retry in the catch also
                ' throws, this block still runs before the exception propagates.
                If Me.DGDatos.Items.Count > 0 Then
                    EscribePaginacion(Me.lblUsuario.Text, _
                          Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Obj = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by a clicked column and toggles direction through lblSort. A first click on Nombre
    ''' gives ASC and lblSort becomes Nombre. A second click gives DESC and clears lblSort. A third
    ''' click gives ASC again. With nothing chosen yet, lblSort is IDCompania, so clicking that
    ''' column first gives DESC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Obj As New Compania_Class
        Dim ds As DataSet

        Obj.CampoOrdena = _CampoOrdena

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            Obj.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Obj.TipoOrdena = "ASC"
        End If
        ' Saved so that later paging, filtering and checkbox postbacks, which call the
        ' parameterless overload, keep this order.
        ViewState("CampoOrdena") = Obj.CampoOrdena
        ViewState("TipoOrdena") = Obj.TipoOrdena

        If Trim(txtBusqueda.Text) = vbNullString Then
            ds = Obj.Selecciona(False)
        Else
            Obj.CampoBusca = Obj.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            Obj.ValorBusca = Trim(txtBusqueda.Text)
            ds = Obj.SeleccionaBusca(False)
        End If

        If Obj.Err = True Then
            DisplayError(Me, Obj.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds

            Try
                chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                If Me.DGDatos.Items.Count > 0 Then
                    EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If

            End Try

        End If
        Obj = Nothing
    End Sub

    ''' <summary>
    ''' Passes the checkbox to IniciaPaginacion under the user name and page path, then copies its
    ''' resulting Checked state into AllowPaging.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(Me.lblUsuario.Text, _
                         Me.Page.Request.Url.AbsolutePath.ToString, _
                         Me.chkPaginacion, Nothing)

        If Me.chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    ''' <summary>
    ''' The combo has to be filled before IniciaBusqueda receives it. If ComboBusqueda sets Err,
    ''' search and paging setup are both skipped.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim DB As New Compania_Class

        DB.ComboBusqueda(Me.ddlBusqueda, False)
        If DB.Err = True Then
            DisplayError(Me, DB.ErrorStr, False)
        Else

            IniciaBusqueda(Me.lblUsuario.Text, _
                           Me.Page.Request.Url.AbsolutePath.ToString, _
                           Me.ddlBusqueda, _
                           Me.txtBusqueda)

            Me.InicializaPaginacion()

        End If

        DB = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request. On postbacks the cookie is removed through EliminaCookie before
    ''' validation. A failed check redirects. The extra trailing argument in the second call decides
    ''' whether cmdAlta is shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Sec As New Seguridad_Class

        If Me.Page.IsPostBack Then
            Sec.EliminaCookie(Me.Page)
        End If

        ' CInt turns a missing Rol session value into 0.
        If Sec.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 39) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = Sec.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 39, 2)
        End If
        Sec = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ValidaPermisos()

        ' lblUsuario is filled first because every later helper keys its stored settings by that
        ' text. The label keeps the text across postbacks through its view state.
        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            Me.IniciaCamposGrid()
            Me.refreshGrid()

        End If


    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Me.refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebound only when EscribeBusqueda returns True. This call passes the combo's
        ' SelectedValue, while refreshGrid uses its SelectedIndex.
        If EscribeBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda.SelectedValue, Me.txtBusqueda.Text) = True Then
            Me.refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding. The last column sort is kept.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Me.refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub

    ''' <summary>
    ''' AllowPaging is set before the refresh so the bind and the saved preference reflect the new
    ''' mode.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        If Me.chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        Me.refreshGrid()

    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count here is the number of rows on the
    ''' current page, not the total. The template needs at least two columns.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
