''' <summary>
''' Shows the session company's products in a sortable, paged DataGrid, narrowed by six lookup
''' dropdowns and an optional text search on the field picked in ddlBusqueda. On the first request
''' Page_Load fills the search-field list, then the six filter lists, and binds the grid once. After
''' that, the Apply-filter, sort and page events rebuild the grid through one of the two refreshGrid
''' overloads. Both overloads share the sort state: ViewState holds the column and direction sent to
''' the query, and lblSort holds the last header sorted ascending, which the next click compares
''' against. Each bind builds a fresh Producto_Class from the current control values and
''' Session("Cia").
''' </summary>
Public Class comm_Producto
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlDivisionProducto As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlGrupoProducto As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlLineaVenta As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlFamiliaProducto As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlDefinicionAlmacenaje As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlTipoProducto As System.Web.UI.WebControls.DropDownList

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
    ''' Used on first load, on Apply filter and on every page change, so each of these keeps the
    ''' last column sort (Identificador ascending until one is chosen).
    ''' </summary>
    Private Sub refreshGrid()
        Dim myObj As New Producto_Class
        Dim ds As DataSet

        ' These defaults hold only until a header has been clicked; after that ViewState overrides
        ' them below. lblSort is seeded only in that case, so a first click on an Identificador
        ' header finds it equal and sorts descending.
        myObj.CampoOrdena = "Identificador"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = myObj.CampoOrdena
        myObj.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            myObj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            myObj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        myObj.IDCompania = Session("Cia")

        ' Ninguno is the no-filter entry, so only a real selection sets the matching ID. The sort
        ' overload repeats these six checks, and the two copies must stay alike or sorting would
        ' change the filtering.
        If ddlTipoProducto.SelectedValue <> "Ninguno" Then
            myObj.IDTipoProducto = ddlTipoProducto.SelectedValue
        End If
        If ddlDivisionProducto.SelectedValue <> "Ninguno" Then
            myObj.IDDivisionProducto = ddlDivisionProducto.SelectedValue
        End If
        If ddlGrupoProducto.SelectedValue <> "Ninguno" Then
            myObj.IDGrupoProducto = ddlGrupoProducto.SelectedValue
        End If
        If ddlFamiliaProducto.SelectedValue <> "Ninguno" Then
            myObj.IDFamiliaProducto = ddlFamiliaProducto.SelectedValue
        End If
        If ddlLineaVenta.SelectedValue <> "Ninguno" Then
            myObj.IDLineaVenta = ddlLineaVenta.SelectedValue
        End If
        If ddlDefinicionAlmacenaje.SelectedValue <> "Ninguno" Then
            myObj.IDDefinicionAlmacenaje = ddlDefinicionAlmacenaje.SelectedValue
        End If


        ' VB compares a string to Nothing as to the empty string, so blank or whitespace-only text
        ' takes SeleccionaBuscaGeneral. The ID filters above are set on the object in either
        ' branch.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = myObj.SeleccionaBuscaGeneral(True)
        Else
            ' The selected index only means something against the list that ComboBusqueda built in
            ' IniciaCamposGrid.
            myObj.CampoBusca = myObj.ComboSeleccion(ddlBusqueda.SelectedIndex, True)
            myObj.ValorBusca = Trim(txtBusqueda.Text)

            ds = myObj.SeleccionaBusca(True, True)
        End If


        ' On a reported error the message is shown and the grid is not rebound, so it keeps what
        ' view state restored, which is nothing on the first request.
        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            ' A narrower filter can leave CurrentPageIndex past the last page, for example index 4
            ' with 12 rows at 10 per page. DataGrid then throws on bind, so the bind is retried
            ' from page 0. A second failure is not caught.
            Try
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If

        myObj = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Clicking the header named in lblSort sorts descending and clears the label; any other header
    ''' sorts ascending and is stored there. Three clicks on one header therefore go ASC, DESC, ASC.
    ''' ViewState keeps the result for refreshGrid().
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim myObj As New Producto_Class
        Dim ds As DataSet

        ' Only Nombre is mapped. lblSort keeps the bare expression for the next comparison, while
        ' ViewState keeps P.Nombre, which refreshGrid() reuses.
        Select Case _CampoOrdena
            Case "Nombre"
                myObj.CampoOrdena = "P.Nombre"
            Case Else
                myObj.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            myObj.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            myObj.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = myObj.CampoOrdena
        ViewState("TipoOrdena") = myObj.TipoOrdena
        myObj.IDCompania = Session("Cia")

        If ddlTipoProducto.SelectedValue <> "Ninguno" Then
            myObj.IDTipoProducto = ddlTipoProducto.SelectedValue
        End If
        If ddlDivisionProducto.SelectedValue <> "Ninguno" Then
            myObj.IDDivisionProducto = ddlDivisionProducto.SelectedValue
        End If
        If ddlGrupoProducto.SelectedValue <> "Ninguno" Then
            myObj.IDGrupoProducto = ddlGrupoProducto.SelectedValue
        End If
        If ddlFamiliaProducto.SelectedValue <> "Ninguno" Then
            myObj.IDFamiliaProducto = ddlFamiliaProducto.SelectedValue
        End If
        If ddlLineaVenta.SelectedValue <> "Ninguno" Then
            myObj.IDLineaVenta = ddlLineaVenta.SelectedValue
        End If
        If ddlDefinicionAlmacenaje.SelectedValue <> "Ninguno" Then
            myObj.IDDefinicionAlmacenaje = ddlDefinicionAlmacenaje.SelectedValue
        End If

        If Trim(txtBusqueda.Text) = Nothing Then
            ds = myObj.SeleccionaBuscaGeneral(True)
        Else
            myObj.CampoBusca = myObj.ComboSeleccion(ddlBusqueda.SelectedIndex, True)
            myObj.ValorBusca = Trim(txtBusqueda.Text)

            ds = myObj.SeleccionaBusca(True, True)
        End If

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            Try
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If

        myObj = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Each LlenaCombo method fills one filter list from its own lookup class and reports a load
    ''' error without stopping the page.
    ''' </summary>
    Private Sub LlenaComboDefinicionAlmacenaje()
        Dim myObj As New DefinicionAlmacenaje_Class

        myObj.CargaComboDB(ddlDefinicionAlmacenaje, True)

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        End If

        myObj = Nothing
    End Sub
    Private Sub LlenaComboLineaVenta()
        ' One lookup class serves line, family, group and division; the Entidad value picks which
        ' list is loaded.
        Dim myObj As New EntidadABC_Class(EntidadABC_Class.Entidad.LineaVenta)

        myObj.CargaComboDB(ddlLineaVenta, True)

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        End If

        myObj = Nothing
    End Sub
    Private Sub LlenaComboFamiliaProducto()
        Dim myObj As New EntidadABC_Class(EntidadABC_Class.Entidad.FamiliaProducto)

        myObj.CargaComboDB(ddlFamiliaProducto, True)

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        End If

        myObj = Nothing
    End Sub
    Private Sub LlenaComboGrupoProducto()
        Dim myObj As New EntidadABC_Class(EntidadABC_Class.Entidad.GrupoProducto)

        myObj.CargaComboDB(ddlGrupoProducto, True)

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        End If

        myObj = Nothing
    End Sub
    Private Sub LlenaComboDivisionProducto()
        Dim myObj As New EntidadABC_Class(EntidadABC_Class.Entidad.DivisionProducto)

        myObj.CargaComboDB(ddlDivisionProducto, True)

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        End If

        myObj = Nothing
    End Sub
    Private Sub LlenaComboTipoProducto()
        Dim myObj As New TipoProducto_Class

        myObj.CargaComboDB(ddlTipoProducto, True)

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        End If

        myObj = Nothing
    End Sub

    ''' <summary>
    ''' The six filter lists load only if the search-field list loaded; otherwise its error is shown
    ''' and they stay empty.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim myObj As New Producto_Class

        myObj.ComboBusqueda(ddlBusqueda, True)

        If Not myObj.Err Then
            LlenaComboTipoProducto()
            LlenaComboDivisionProducto()
            LlenaComboGrupoProducto()
            LlenaComboFamiliaProducto()
            LlenaComboLineaVenta()
            LlenaComboDefinicionAlmacenaje()
        Else
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        End If

        myObj = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On postbacks the lists and grid come back from view state, and the handlers below
        ' rebind.
        If Not Page.IsPostBack Then
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' Set before rebinding so DataBind renders the requested page.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' While there is search text, paging is off so every match shows on one page.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
End Class
