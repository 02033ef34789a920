' Lists system configuration records in a DataGrid, with an optional search field and value,
' column sorting and a paging checkbox. Page_Load checks permissions on every request. Only on the
' first request does it fill the search list, apply the saved search and paging setup and bind the
' grid. Every postback handler for sort, filter, page change or checkbox ends in a refreshGrid
' overload, which rebuilds the query each time and shares sort state through ViewState and
' lblSort.
Imports System
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ConfiguracionSistema
    Inherits System.Web.UI.Page

    Protected WithEvents ddlBusqueda As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the column of the last ascending sort; it is cleared after a descending sort, so the
    ''' next click on any column sorts ascending.
    ''' </summary>
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set to the signed-in user's name on first load and passed with the page path to the shared
    ''' search and paging helpers.
    ''' </summary>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As Global.System.Web.UI.WebControls.CheckBox

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: Esta llamada es requerida por el Diseñador de Web Forms ASP.NET.
        '
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Reuses the sort saved in ViewState, or CS.IDSistema ascending when none has been chosen yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objeto As New ConfiguracionSistema_Class
        Dim DS As DataSet

        ' This keeps the last column sort (the default ascending column until one is chosen), so
        ' paging or filtering keeps any column sort.
        objeto.CampoOrdena = "CS.IDSistema" 'Acomodo de --> lblSort.Text
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = "IDSistema"
        objeto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objeto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objeto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' A blank or whitespace-only box uses Selecciona; otherwise the field at the dropdown's
        ' selected position is searched for the trimmed text.
        If Trim(txtBusqueda.Text) = Nothing Then
            DS = objeto.Selecciona
        Else
            objeto.CampoBusca = objeto.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objeto.ValorBusca = Trim(txtBusqueda.Text)
            DS = objeto.SeleccionaBusca
        End If

        If objeto.Err() Then
            Common_Class.DisplayError(Me, objeto.ErrorStr, False)
        Else
            DGDatos.DataSource = DS
            ' DataGrid throws when CurrentPageIndex is past the last page, for example page 3 kept
            ' from before a filter that leaves one page; the catch resets to page 0 and binds
            ' again.
            Try
                'Inhibe paging, si hay menos de 25 registros
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                'Fin del código inhibe paging, si hay menos de 25 registros 
            Finally
                ' The paging choice is saved only when rows are shown; an empty result is rebound
                ' with no source.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        objeto = Nothing
    End Sub
    ''' <summary>
    ''' Handles a header click, toggling direction for a repeated column. Example: with no sort yet
    ''' lblSort is IDSistema, so the first IDSistema click gives CS.IDSistema DESC and clears
    ''' lblSort, and the next click gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objeto As New ConfiguracionSistema_Class
        Dim DS As DataSet

        Select Case _CampoOrdena
            Case "IDSistema"
                objeto.CampoOrdena = "CS.IDSistema"
            Case Else
                objeto.CampoOrdena = _CampoOrdena 'Acomodo de --> lblSort.Text
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objeto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objeto.TipoOrdena = "ASC"
        End If
        ' Saved so the parameterless refreshGrid keeps this sort on later paging, filtering and
        ' checkbox postbacks; the mapped field, not the header expression, is stored.
        ViewState("CampoOrdena") = objeto.CampoOrdena
        ViewState("TipoOrdena") = objeto.TipoOrdena
        If Trim(txtBusqueda.Text) = Nothing Then
            DS = objeto.Selecciona
        Else
            objeto.CampoBusca = objeto.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objeto.ValorBusca = Trim(txtBusqueda.Text)
            DS = objeto.SeleccionaBusca
        End If

        If objeto.Err() Then
            Common_Class.DisplayError(Me, objeto.ErrorStr, False)
        Else
            DGDatos.DataSource = DS
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        objeto = Nothing
    End Sub

    ''' <summary>
    ''' AllowPaging follows the checkbox only after the shared helper has received it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim objeto As New ConfiguracionSistema_Class

        ' If filling the search list fails, the error is shown and the saved search and paging
        ' setup are skipped.
        objeto.ComboBusqueda(ddlBusqueda)
        If objeto.Err() Then
            Common_Class.DisplayError(Me, objeto.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        objeto = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim objeto As New Seguridad_Class

        If Me.Page.IsPostBack Then
            objeto.EliminaCookie(Me.Page)
        End If
        ' Failing the check redirects away; passing it, the same check with an extra argument 2
        ' decides whether the add button shows.
        If Not objeto.Valida(User.Identity.Name, Session("Rol"), 1, 5, 56) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = objeto.Valida(User.Identity.Name, Session("Rol"), 1, 5, 56, 2)
        End If
        objeto = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página

        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(sender As Object, e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when the helper returns True.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before refreshGrid binds; an out-of-range index falls back to
        ' page 0 there.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Only switches paging off while a search value is present; it does not rebind.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(sender As Object, e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkPaginacion.CheckedChanged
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
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the rows, so this counts rows on the current page, not
                ' every record when paging is on; the footer needs at least two cells.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
