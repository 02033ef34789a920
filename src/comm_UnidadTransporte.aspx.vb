''' <summary>
''' Shows transport units of one transport type, taken from the TipoTransporteID query-string value,
''' in a sortable, pageable DataGrid with an optional one-field search. Each refresh creates a new
''' UnidadTransporte_Class and sets the type, sort and search properties. It queries the class with
''' TipoConsulta.Libres, then binds the DataSet or shows the class's error text. Header clicks go
''' through refreshGrid(String), which stores the sort in ViewState and lblSort; filtering and
''' paging go through refreshGrid(), which replays it.
''' </summary>
Public Class comm_UnidadTransporte
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método.
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()
        Dim theClass As New UnidadTransporte_Class

        ' Rebinds in the last column sort (IDUnidadTransporte ascending until one is chosen).
        ' Filtering and paging come through here, so an earlier header sort is kept.
        theClass.CampoOrdena = "IDUnidadTransporte"
        ' Presetting lblSort only before any header click makes a first click on the
        ' IDUnidadTransporte header sort it descending.
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = theClass.CampoOrdena
        theClass.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            theClass.CampoOrdena = CStr(ViewState("CampoOrdena"))
            theClass.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' The type is read from the query string again on each refresh, so every postback stays
        ' filtered to the type in the URL.
        theClass.IDTipoTransporte = CInt(Page.Request.QueryString.Get("TipoTransporteID"))

        Dim ds As DataSet
        If Trim(txtBusqueda.Text) = vbNullString Then
            ds = theClass.Selecciona(UnidadTransporte_Class.TipoConsulta.Libres)
        Else
            ' ComboSeleccion turns the dropdown's position into a field name; it is called with
            ' True, as ComboBusqueda is in IniciaCamposGrid.
            theClass.CampoBusca = theClass.ComboSeleccion(Me.ddlBusqueda.SelectedIndex, True)
            theClass.ValorBusca = Trim(txtBusqueda.Text)
            ds = theClass.SeleccionaBusca(UnidadTransporte_Class.TipoConsulta.Libres)
        End If

        If theClass.Err Then
            Common_Class.DisplayError(Me, theClass.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            ' DataBind throws on a stale page index, such as page 4 after a filter that leaves
            ' only two pages; the retry binds from the first page.
            Try
                Me.DGDatos.DataBind()
            Catch ex As System.Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If
        theClass = Nothing
        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim theClass As New UnidadTransporte_Class

        theClass.CampoOrdena = _CampoOrdena
        ' lblSort names the field whose next click is descending: a click on column A sets it and
        ' sorts ascending, a second click on A clears it and sorts descending, and a third is
        ' ascending again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = vbNullString
            theClass.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            theClass.TipoOrdena = "ASC"
        End If
        ' Saved so that paging and filtering through refreshGrid() keep this order.
        ViewState("CampoOrdena") = theClass.CampoOrdena
        ViewState("TipoOrdena") = theClass.TipoOrdena
        theClass.IDTipoTransporte = CInt(Page.Request.QueryString.Get("TipoTransporteID"))
        Dim ds As DataSet
        If Trim(txtBusqueda.Text) = vbNullString Then
            ds = theClass.Selecciona(UnidadTransporte_Class.TipoConsulta.Libres)
        Else
            theClass.CampoBusca = theClass.ComboSeleccion(Me.ddlBusqueda.SelectedIndex, True)
            theClass.ValorBusca = Trim(txtBusqueda.Text)
            ds = theClass.SeleccionaBusca(UnidadTransporte_Class.TipoConsulta.Libres)
        End If

        If theClass.Err Then
            Common_Class.DisplayError(Me, theClass.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            Try
                Me.DGDatos.DataBind()
            Catch ex As System.Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If
        theClass = Nothing
        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub

    Private Sub IniciaCamposGrid()
        Dim theClass As New UnidadTransporte_Class

        theClass.ComboBusqueda(Me.ddlBusqueda, True)

        If theClass.Err Then
            Common_Class.DisplayError(Me, theClass.ErrorStr, False)
        End If
        theClass = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.Page.IsPostBack Then
            ' This label must hold text that CLng can convert, since the type name on the next
            ' line is looked up from it.
            Me.lblIDTipoTransporte.Text = Page.Request.QueryString.Get("TipoTransporteID")
            Me.lblNombreTipoTransporte.Text = TipoTransporte_Class.readIndex(CLng(Me.lblIDTipoTransporte.Text))
            ' The dropdown and grid are filled only on the first request; later postbacks rebind
            ' through the handlers below.
            IniciaCamposGrid()
            refreshGrid()

        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The page index is not reset here; the retry in refreshGrid covers a filter that leaves
        ' fewer pages.
        refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub


    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' While search text is present, paging is off, so every match shows on one page.
        If Trim(txtBusqueda.Text) = vbNullString Then

            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If
    End Sub

End Class
