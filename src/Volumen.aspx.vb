' Lists Volumen records in the DGDatos grid with sorting, paging and a single-field text filter,
' and checks the user's permissions on every request. On first load Page_Load fills the search
' dropdown, restores the stored search and paging settings, then binds the grid. Sort, page,
' filter and paging-checkbox events all rebind through one of the two refreshGrid overloads. The
' current sort is shared through ViewState and lblSort, and lblUsuario.Text carries the user name
' passed to every Common_Class settings call.
Imports System
Imports System.Web.UI.WebControls

Public Class Volumen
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
    ''' Keeps the last column sort (IDVolumen ascending until one is chosen) and records IDVolumen
    ''' in lblSort while no column sort was chosen. Paging or filtering therefore keeps any column sort, and the next click on
    ''' IDVolumen gives DESC.
    ''' </summary>
    Private Sub refreshGrid()
        Dim MiSeguridad As New Volumen_Class
        Dim ds As DataSet

        MiSeguridad.CampoOrdena = "IDVolumen"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = MiSeguridad.CampoOrdena
        MiSeguridad.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            MiSeguridad.CampoOrdena = CStr(ViewState("CampoOrdena"))
            MiSeguridad.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' VB treats Nothing as an empty string in this comparison, so text holding only spaces
        ' also counts as no filter and loads all rows through Selecciona.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = MiSeguridad.Selecciona()
        Else
            ' ComboSeleccion maps the selected dropdown index to the field searched, and the
            ' trimmed text is the value searched for.
            MiSeguridad.CampoBusca = MiSeguridad.ComboSeleccion(ddlBusqueda.SelectedIndex)
            MiSeguridad.ValorBusca = Trim(txtBusqueda.Text)
            ds = MiSeguridad.SeleccionaBusca()
        End If
        ' On a data error only the message is shown and the grid is not rebound, so it keeps what
        ' it showed before.
        If MiSeguridad.Err Then
            Common_Class.DisplayError(Me, MiSeguridad.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' DataBind throws when CurrentPageIndex is past the last page, for example page 3 kept
            ' from before a filter that now leaves one page of rows; the Catch goes back to page 0
            ' and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The Finally runs after either bind. With rows, the paging checkbox state is
                ' passed to EscribePaginacion for this user and page path; with none, the grid is
                ' rebound to Nothing.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try

        End If
        MiSeguridad = Nothing
    End Sub
    ''' <summary>
    ''' Handles a header click. Clicking the column named in lblSort sorts it descending and clears
    ''' lblSort; any other column sorts ascending and is stored in lblSort. For example, Altura
    ''' gives ASC, Altura again gives DESC, and a third Altura gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim MiSeguridad As New Volumen_Class

        Dim ds As DataSet
        MiSeguridad.CampoOrdena = _CampoOrdena
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            MiSeguridad.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            MiSeguridad.TipoOrdena = "ASC"
        End If
        ' Storing the chosen sort in ViewState lets the parameterless refreshGrid, used for
        ' paging, filtering and the paging checkbox, reuse it on later postbacks.
        ViewState("CampoOrdena") = MiSeguridad.CampoOrdena
        ViewState("TipoOrdena") = MiSeguridad.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            ds = MiSeguridad.Selecciona()
        Else
            MiSeguridad.CampoBusca = MiSeguridad.ComboSeleccion(ddlBusqueda.SelectedIndex)
            MiSeguridad.ValorBusca = Trim(txtBusqueda.Text)
            ds = MiSeguridad.SeleccionaBusca()
        End If
        If MiSeguridad.Err Then
            Common_Class.DisplayError(Me, MiSeguridad.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try

        End If
        MiSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' Common_Class.IniciaPaginacion gets the checkbox first, so AllowPaging follows whatever state
    ''' the checkbox holds after that call.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' The dropdown is filled before IniciaBusqueda receives it along with the text box. If filling
    ''' fails, neither the search setup nor the paging setup runs.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim MiSeguridad As New Volumen_Class
        MiSeguridad.ComboBusqueda(ddlBusqueda)
        If MiSeguridad.Err Then
            Common_Class.DisplayError(Me, MiSeguridad.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        MiSeguridad = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim MiSeguridad As New Seguridad_Class

        ' On a postback EliminaCookie runs before the permission check.
        If Me.Page.IsPostBack Then
            MiSeguridad.EliminaCookie(Me.Page)
        End If
        ' The first Valida decides access; if it fails, Response.Redirect ends the request, so
        ' Page_Load goes no further. A second call with the extra argument 2 decides whether
        ' cmdAlta is shown.
        If Not MiSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 88) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = MiSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 88, 2)
        End If

        MiSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Permissions are checked on every request, postbacks included. On first load lblUsuario
        ' must be set before IniciaCamposGrid, which passes its text on. The search controls must
        ' also be restored before refreshGrid reads them.
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebound only when EscribeBusqueda returns True, and the rebind keeps the
        ' current sort from ViewState.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before rebinding, since refreshGrid binds whatever page
        ' CurrentPageIndex names.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Paging is turned on for an empty or blank filter and off while filter text is present.
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging mirrors the checkbox. The rebind then passes the new state to
        ' EscribePaginacion when rows are shown.
        If chkPaginacion.Checked Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' The footer is bound after all items, so Items.Count is the number of rows on the
            ' current page, not the total, when paging is on.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
