Public Class cit_TipoRecepcion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ddlBodega As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente método
    'Se debe modificar utilizando el Diseñador de Web Forms.
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()

        Dim lo As New EntidadC_Class(EntidadC_Class.Entidad.TipoRecepcion)
        ' This overload keeps the last column sort (IDTipoRecepcion ascending until one is chosen),
        ' so paging or filtering keeps it; storing IDTipoRecepcion makes the next click on it sort
        ' descending.
        lo.CampoOrdena = "IDTipoRecepcion"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = lo.CampoOrdena
        lo.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            lo.CampoOrdena = CStr(ViewState("CampoOrdena"))
            lo.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim dsTemp As DataSet
        ' Blank or whitespace-only search text counts as no filter and lists every row.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsTemp = lo.Selecciona
        Else
            ' The search field is looked up by the dropdown's position, so it depends on the order
            ' ComboBusqueda loaded the items in.
            lo.CampoBusca = lo.ComboSeleccion(ddlBusqueda.SelectedIndex)
            lo.ValorBusca = Trim(txtBusqueda.Text)
            dsTemp = lo.SeleccionaBusca
        End If
        If lo.Err Then
            DisplayError(Me, lo.ErrorStr)
        Else
            DGDatos.DataSource = dsTemp
            Try
                ' Actualiza la Data Grid
                DGDatos.DataBind()
            Catch x As Exception
                ' A filter can leave fewer pages than the current page index, which makes DataBind
                ' fail, so the grid is bound again from the first page.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        lo = Nothing

    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim lo As New EntidadC_Class(EntidadC_Class.Entidad.TipoRecepcion)
        lo.CampoOrdena = _CampoOrdena
        ' A second click on the same column sorts descending and clears lblSort, so a third click
        ' sorts ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            lo.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            lo.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = lo.CampoOrdena
        ViewState("TipoOrdena") = lo.TipoOrdena

        Dim dsTemp As DataSet
        If Trim(txtBusqueda.Text) = Nothing Then
            dsTemp = lo.Selecciona
        Else
            lo.CampoBusca = lo.ComboSeleccion(ddlBusqueda.SelectedIndex)
            lo.ValorBusca = Trim(txtBusqueda.Text)
            dsTemp = lo.SeleccionaBusca
        End If
        If lo.Err Then
            DisplayError(Me, lo.ErrorStr)
        Else
            DGDatos.DataSource = dsTemp
            Try
                ' Actualiza la Data Grid
                DGDatos.DataBind()
            Catch x As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        lo = Nothing

    End Sub

    Private Sub IniciaCamposGrid()

        Dim lo As New EntidadC_Class(EntidadC_Class.Entidad.TipoRecepcion)
        ' USUARIOS EN BODEGA COMPANIA
        Dim lo2 As New UsuarioBodegaCompania_Class
        lo.ComboBusqueda(ddlBusqueda)
        If lo.Err Then
            DisplayError(Me, lo.ErrorStr)
        Else
            ' The warehouses are loaded only if the search fields loaded without error.
            lo2.IDUsuario = User.Identity.Name
            lo2.IDCompania = Session("Cia")
            lo2.CargaComboDB(ddlBodega)
            If lo2.Err Then
                DisplayError(Me, lo2.ErrorStr)
            End If
        End If
        lo = Nothing
        lo2 = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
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
        ' The new page must be set before rebinding so the bind shows that page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
    ''' <summary>
    ''' While there is search text, paging is off, so every match shows on one page.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBusqueda.TextChanged
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
End Class
