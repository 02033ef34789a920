' Lists the destination expiry-day configuration records in a DataGrid, with a search filter,
' column sorting and optional paging. Page_Load checks permissions on every request; only on the
' first load does it fill the search combo, restore the user's last search and paging choice, and
' draw the grid. Each later event redraws through one of two refreshGrid overloads. The sort
' overload writes the sort column and direction to ViewState, and the other overload reads them
' back. Both create a fresh ConfiguracionDiasCaducidadDestino_Class and hand it to Grid, which
' queries it and binds the result.
Imports System.Data
Imports System.Web.UI.WebControls

Public Class DiasCaducidadDestino
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Procedimientos Generales"
    ''' <summary>
    ''' Runs either the plain query or the filtered query on the configured object, then binds the
    ''' result to DGDatos, so the caller must set the sort properties first.
    ''' </summary>
    Private Sub Grid(ByVal _DiasCaducidadDestino As ConfiguracionDiasCaducidadDestino_Class)
        Dim dsDatos As DataSet

        ' Text made only of spaces counts as no search, because of Trim.
        If Trim(txtBusqueda.Text) = vbNullString Then      'No existe el valor de búsqueda ==> SELECCIONA
            dsDatos = _DiasCaducidadDestino.Selecciona()
        Else                                            'Existe el valor de búsqueda ==> SELECCIONA BUSCA
            ' The dropdown's SelectedIndex is used as a position into ComboSeleccion, so the
            ' dropdown items and that list are tied by order.
            _DiasCaducidadDestino.CampoBusca = _DiasCaducidadDestino.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _DiasCaducidadDestino.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = _DiasCaducidadDestino.SeleccionaBusca()
        End If

        ' On a query error the message is shown and nothing is bound, so the grid keeps what it
        ' showed before.
        If _DiasCaducidadDestino.Err Then
            Common_Class.DisplayError(Me, _DiasCaducidadDestino.ErrorStr, False)
            Exit Sub
        End If

        DGDatos.DataSource = dsDatos

        ' Re-enables the paging checkbox before binding, so RevisaTamanoGrid can then decide its
        ' final state from the bound grid.
        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            'Si tuvo problemas en cargar dará el error que el índice no existe, eso se reconfigura
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' The paging preference is stored only when rows exist. An empty result clears the
            ' source and binds again, so the grid renders empty.
            If DGDatos.Items.Count > 0 Then
                Common_Class.EscribePaginacion(lblUsuario.Text, _
                    Page.Request.Url.AbsolutePath.ToString(), _
                    chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Default order is destination and then exit type, ascending. lblSort gets the default text
    ''' only while no sort is stored in ViewState, so clicking any other column first still sorts
    ''' ascending.
    ''' </summary>
    Private Sub refreshGrid()
        ' 
        ' Refresca la lista de códigos.
        ' 
        Dim DiasCaducidadDestino As New ConfiguracionDiasCaducidadDestino_Class

        'Campos que se van a presentar y orden en que se muestran
        DiasCaducidadDestino.CampoOrdena = "CDCD.IDDestino, CDCD.IDTipoSalida"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = DiasCaducidadDestino.CampoOrdena

        'Orden ascendente o descendente
        DiasCaducidadDestino.TipoOrdena = "ASC"
        ' Once a header has been clicked, the stored column and direction override the defaults,
        ' so paging and filtering keep the user's order.
        If ViewState("CampoOrdena") IsNot Nothing Then
            DiasCaducidadDestino.CampoOrdena = CStr(ViewState("CampoOrdena"))
            DiasCaducidadDestino.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(DiasCaducidadDestino)
        DiasCaducidadDestino = Nothing

    End Sub

    ''' <summary>
    ''' Maps a grid SortExpression to a qualified column, and an unknown expression falls back to
    ''' the default pair. lblSort remembers the column last sorted ascending. Clicking DiasCaducidad
    ''' gives ASC and sets lblSort. A second click matches it, gives DESC and clears lblSort. A
    ''' third click gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        ' 
        ' Refresca la lista de claves.
        ' 
        Dim DiasCaducidadDestino As New ConfiguracionDiasCaducidadDestino_Class

        Select Case _CampoOrdena
            Case "IDDestino"
                DiasCaducidadDestino.CampoOrdena = "CDCD.IDDestino"
            Case "IDTipoSalida"
                DiasCaducidadDestino.CampoOrdena = "CDCD.IDTipoSalida"
            Case "DiasCaducidad"
                DiasCaducidadDestino.CampoOrdena = "CDCD.DiasCaducidad"
            Case Else
                DiasCaducidadDestino.CampoOrdena = "CDCD.IDDestino, CDCD.IDTipoSalida"
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            DiasCaducidadDestino.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            DiasCaducidadDestino.TipoOrdena = "ASC"
        End If
        ' Persisted so that the parameterless refreshGrid reuses this order on later postbacks.
        ViewState("CampoOrdena") = DiasCaducidadDestino.CampoOrdena
        ViewState("TipoOrdena") = DiasCaducidadDestino.TipoOrdena

        Grid(DiasCaducidadDestino)
        DiasCaducidadDestino = Nothing

    End Sub

    ''' <summary>
    ''' IniciaPaginacion sets the checkbox from the preference saved for this user name and page
    ''' path. AllowPaging is then made to follow the checkbox.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, _
                                Page.Request.Url.AbsolutePath.ToString(), _
                                chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' If the search combo cannot be filled, the method stops before restoring the saved search and
    ''' paging, and the grid keeps its designer defaults.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim DiasCaducidadDestino As New ConfiguracionDiasCaducidadDestino_Class

        'Llena el combo de Búsqueda, con los nombres de los campos
        DiasCaducidadDestino.ComboBusqueda(ddlBusqueda)
        If DiasCaducidadDestino.Err Then
            Common_Class.DisplayError(Me, DiasCaducidadDestino.ErrorStr, False)
            Exit Sub
        End If

        'Inicializamos los valores de pantalla para que tenga lo último que capturó el usuario
        Common_Class.IniciaBusqueda(lblUsuario.Text, _
                                    Page.Request.Url.AbsolutePath.ToString(), _
                                    ddlBusqueda, _
                                    txtBusqueda)
        InicializaPaginacion()
        DiasCaducidadDestino = Nothing
    End Sub

    ''' <summary>
    ''' On postbacks the security cookie is removed before the check. Failing the first Valida
    ''' redirects, which ends the response. Otherwise the create button shows only when the same
    ''' check with the extra argument 2 also passes.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If

        If Not Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 45) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 45, 2)
        End If

        Seguridad = Nothing
    End Sub

#End Region

#Region "Procedimientos de eventos"
    ''' <summary>
    ''' Permissions are checked on every request. On postbacks the grid is not rebuilt here, because
    ''' each event handler calls refreshGrid itself.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            ' The user name must be in lblUsuario before IniciaCamposGrid, because it keys the
            ' saved search and paging values.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Saves the dropdown's SelectedValue and the search text for this user and page, and refreshes
    ''' only when the save reports success. Grid itself reads SelectedIndex, not the value.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Dim result As Boolean

        'Almacena el criterio de búsqueda
        result = Common_Class.EscribeBusqueda(lblUsuario.Text, _
                                    Page.Request.Url.AbsolutePath.ToString(), _
                                    ddlBusqueda.SelectedValue, _
                                    txtBusqueda.Text)

        If result = True Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index is set before refreshing, so the bind shows the requested page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' AllowPaging follows the checkbox. Grid stores the choice again after binding.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Me.chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer row is bound after the data rows, so Items.Count already holds the rows rendered
    ''' on the current page. With paging on, that is the page size or less, not the full total.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub
#End Region

End Class
