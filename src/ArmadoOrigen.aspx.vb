' Shows a company's records in a grid that can be sorted, searched and optionally paged. Page_Load
' checks permissions on every request; on the first request it loads the search combo and the
' saved search and paging settings, then fills the grid. Both refreshGrid overloads build the
' query object, pick an unfiltered or a filtered query, and bind the result, retrying on page 0 if
' binding fails. The current sort survives postbacks in ViewState, and lblSort holds the last
' clicked column so that a second click reverses the order. The saved search and paging settings
' are keyed by the user name in lblUsuario and the page path.
Imports System.Web.UI.WebControls

Public Class ArmadoOrigen
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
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
    ''' Its Checked state is copied into DGDatos.AllowPaging and saved per user and page.
    ''' </summary>
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    ''' <summary>
    ''' Rebinds with whatever sort ViewState holds, so paging, filtering and the paging checkbox
    ''' keep the order chosen by the last header click.
    ''' </summary>
    Private Sub refreshGrid()

        Dim mydata As New ArmadoOrigen_Class
        mydata.CampoOrdena = "AO.IDArmado, AO.IDOrigen"
        ' On the first load lblSort gets the default composite order, so the first header click
        ' never matches it and sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = mydata.CampoOrdena
        mydata.TipoOrdena = "ASC"
        ' refreshGrid(String) writes both ViewState keys together, so a stored field always has a
        ' stored direction.
        If ViewState("CampoOrdena") IsNot Nothing Then
            mydata.CampoOrdena = CStr(ViewState("CampoOrdena"))
            mydata.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        mydata.IDCompania = CLng(Session("Cia"))

        'Selecciona y llena la tabla
        Dim ds As DataSet
        ' In VB a string compared with Nothing is treated as empty, so blank or whitespace-only
        ' text runs the unfiltered query.
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            ds = mydata.Selecciona
        Else
            ' The search column comes from the dropdown's position, not its value, so the combo
            ' order must match what ComboSeleccion expects.
            mydata.CampoBusca = mydata.ComboSeleccion(Me.ddlBusqueda.SelectedIndex, False)
            mydata.ValorBusca = Trim(Me.txtBusqueda.Text)
            ds = mydata.SeleccionaBusca
        End If

        ' On a query error the grid is not rebound and keeps its previous contents.
        If mydata.Err Then
            Common_Class.DisplayError(Me.Page, mydata.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' A DataGrid throws when CurrentPageIndex is past the last page, for example page 4
            ' kept after a search leaves only 2 pages; the catch resets to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The paging choice is saved only when rows are shown; with no rows the grid is
                ' bound to Nothing instead.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        mydata = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click: maps the two known sort expressions to qualified columns and passes
    ''' any other expression through unchanged. Clicking IDArmado stores it in lblSort and sorts
    ''' ASC; clicking it again matches, clears lblSort and sorts DESC; a third click sorts ASC
    ''' again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim mydata As New ArmadoOrigen_Class
        Select Case _CampoOrdena
            Case "IDArmado"
                mydata.CampoOrdena = " AO.IDArmado"
            Case "IDOrigen"
                mydata.CampoOrdena = " AO.IDOrigen"
            Case Else
                mydata.CampoOrdena = _CampoOrdena
        End Select

        ' The raw sort expression is compared, not the mapped column name, so lblSort must hold
        ' the unmapped value.
        If (_CampoOrdena = lblSort.Text) Then
            lblSort.Text = Nothing
            mydata.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            mydata.TipoOrdena = "ASC"
        End If
        ' Saved so that later calls to refreshGrid() without arguments reuse this order.
        ViewState("CampoOrdena") = mydata.CampoOrdena
        ViewState("TipoOrdena") = mydata.TipoOrdena

        mydata.IDCompania = CLng(Session("Cia"))

        'Selecciona y llena la tabla
        Dim ds As DataSet
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            ds = mydata.Selecciona
        Else
            mydata.CampoBusca = mydata.ComboSeleccion(Me.ddlBusqueda.SelectedIndex, False)
            mydata.ValorBusca = Trim(Me.txtBusqueda.Text)
            ds = mydata.SeleccionaBusca
        End If

        If mydata.Err = True Then
            Common_Class.DisplayError(Me.Page, mydata.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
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

        mydata = Nothing
    End Sub

    ''' <summary>
    ''' Loads the saved paging choice into the checkbox, then mirrors it into AllowPaging before any
    ''' binding.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Restores the saved search and paging only if the combo loaded without error, because
    ''' IniciaBusqueda selects an entry in that combo. It must run before refreshGrid on the first
    ''' load.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        Dim nobj As New ArmadoOrigen_Class

        'Carga los nombres de los campos en el combo
        nobj.ComboBusqueda(Me.ddlBusqueda, False)
        If nobj.Err Then
            Common_Class.DisplayError(Me.Page, nobj.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)
            InicializaPaginacion()
        End If

        nobj = Nothing
    End Sub

    ''' <summary>
    ''' Removes a cookie on postbacks, then checks access with the user name, the session role and
    ''' fixed numeric arguments. A failed check redirects to the invalid-access page, which ends the
    ''' request. Otherwise the Alta button is shown only if the check with the extra argument 2 also
    ''' passes.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim mydata As New Seguridad_Class

        If Me.Page.IsPostBack = True Then
            mydata.EliminaCookie(Me.Page)
        End If

        If mydata.Valida(User.Identity.Name, Session("Rol"), 1, 5, 84) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            Me.cmdAlta.Visible = mydata.Valida(User.Identity.Name, Session("Rol"), 1, 5, 84, 2)
        End If

        mydata = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked before anything else on every request. lblUsuario must be set before
    ''' IniciaCamposGrid, because the saved settings are read by that name; its text then persists
    ''' across postbacks in view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Me.Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The grid is refreshed only when EscribeBusqueda reports that the search was saved.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, or the old page would be shown again.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub


    ''' <summary>
    ''' Paging is turned off while search text is present and back on when the box is blank.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the new choice, then rebinds; refreshGrid saves the choice when rows exist.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after the rows, so Items.Count is the number of rows on the current
    ''' page, not the total. With 25 rows and a page size of 10, the third page shows 5.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub


End Class
