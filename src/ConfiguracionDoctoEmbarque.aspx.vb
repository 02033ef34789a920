' Shows configuration rows in a DataGrid, with search, sorting and optional paging. Page_Load
' checks permissions on every request. On the first request it also loads the search combo,
' restores the saved search and paging settings, and binds the grid. Sort, page, filter and
' paging-checkbox events each rebind through one of the two refreshGrid overloads. Sort column and
' direction are kept in ViewState, so later page changes and filters keep the last ordering, while
' lblSort remembers the last clicked column so that a repeated click toggles direction.
Imports Common_Class
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class ConfiguracionDoctoEmbarque
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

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

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Binds the grid using the ordering stored in ViewState, or the default multi-column order
    ''' when nothing is stored yet; unlike the sort overload, it never writes ViewState.
    ''' </summary>
    Private Sub refreshGrid()
        Dim myObj As New ConfiguracionDocumentoEmbarque_Class
        Dim Myds As DataSet

        ' On the default path lblSort receives the whole default order string, so the first click
        ' on any single column header never matches it and starts ascending.
        If ViewState("CampoOrdena") Is Nothing Then
            myObj.CampoOrdena = "CDE.IDBodega, CDE.IDCompania, CDE.IDTipoEmbarque, Entidad, Campo"
            lblSort.Text = myObj.CampoOrdena
            myObj.TipoOrdena = "ASC"
        Else
            myObj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            myObj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        myObj.IDCompania = Session("Cia")

        ' Trim of a blank or whitespace-only box gives an empty string, which VB treats as equal
        ' to Nothing, so such input takes the unfiltered Selecciona path.
        If Trim(txtBusqueda.Text) = Nothing Then
            Myds = myObj.Selecciona()
        Else
            ' The search field is picked by the combo's position, so the combo order must match
            ' what ComboSeleccion expects.
            myObj.CampoBusca = myObj.ComboSeleccion(ddlBusqueda.SelectedIndex)
            myObj.ValorBusca = Trim(txtBusqueda.Text)
            Myds = myObj.SeleccionaBusca()
        End If

        If myObj.Err Then
            DisplayError(Me, myObj.ErrorStr, False)
        Else
            DGDatos.DataSource = Myds
            Try
                ' If binding throws, for example because a filter left fewer pages than
                ' CurrentPageIndex, the grid is reset to the first page and bound once more.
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
                ' This runs even when the retry also fails: the paging choice is saved only when
                ' rows are shown, otherwise the grid is bound to an empty source.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        myObj = Nothing

    End Sub

    ''' <summary>
    ''' Sort overload: the three key headers are mapped to CDE-qualified columns, and any other
    ''' expression is used as given.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim myObj As New ConfiguracionDocumentoEmbarque_Class
        Dim Myds As DataSet

        Select Case _CampoOrdena
            Case "IDBodega" : myObj.CampoOrdena = "CDE.IDBodega"
            Case "IDCompania" : myObj.CampoOrdena = "CDE.IDCompania"
            Case "IDTipoEmbarque" : myObj.CampoOrdena = "CDE.IDTipoEmbarque"
            Case Else : myObj.CampoOrdena = _CampoOrdena
        End Select

        ' Toggle example: a click on Entidad stores "Entidad" with ASC, a second click clears
        ' lblSort and uses DESC, and a third click is ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            myObj.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            myObj.TipoOrdena = "ASC"
        End If

        ' Saving the order here lets the parameterless overload reuse it for paging, filtering and
        ' the paging checkbox.
        ViewState("CampoOrdena") = myObj.CampoOrdena
        ViewState("TipoOrdena") = myObj.TipoOrdena

        myObj.IDCompania = Session("Cia")

        If Trim(txtBusqueda.Text) = Nothing Then
            Myds = myObj.Selecciona()
        Else
            myObj.CampoBusca = myObj.ComboSeleccion(ddlBusqueda.SelectedIndex)
            myObj.ValorBusca = Trim(txtBusqueda.Text)
            Myds = myObj.SeleccionaBusca()
        End If

        If myObj.Err Then
            DisplayError(Me, myObj.ErrorStr, False)
        Else
            DGDatos.DataSource = Myds
            Try
                Try
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        myObj = Nothing

    End Sub

    ''' <summary>
    ''' IniciaPaginacion sets chkPaginacion for this user and page path, and AllowPaging then
    ''' follows the checkbox.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The combo must be filled before IniciaBusqueda restores the saved selection and text, and
    ''' paging is set up only when the combo loads without error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim myObj As New ConfiguracionDocumentoEmbarque_Class
        myObj.ComboBusqueda(ddlBusqueda)

        If myObj.Err Then
            DisplayError(Me, myObj.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        myObj = Nothing
    End Sub

    ''' <summary>
    ''' On postbacks the cookie is removed before validation. Without the base permission the
    ''' request is redirected, and otherwise cmdAlta is visible only when the extra check with
    ''' argument 2 passes.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seg As New Seguridad_Class

        If Me.Page.IsPostBack Then
            Seg.EliminaCookie(Me.Page)
        End If

        If Not Seg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 198) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = Seg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 198, 2)
        End If

        Seg = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Runs on every request, before any data is loaded.
        ValidaPermisos()

        If Not Me.Page.IsPostBack Then
            ' lblUsuario must be set first, because the search, paging and refresh calls use its
            ' text as the user key.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub

#Region "Datagrid"

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebound only when EscribeBusqueda returns True, so a rejected search leaves
        ' the current rows on screen.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index has to be set before refreshGrid, which binds at CurrentPageIndex.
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

        ' AllowPaging is set before the rebind so the grid binds in the newly chosen mode.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer

                ' The footer is bound after the data rows, so Items.Count here is the number of
                ' rows on the current page, not the total row count.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()

        End Select

    End Sub

#End Region

End Class
