''' <summary>
''' Shows product units in a sortable, pageable DataGrid with an optional one-field search. Each
''' refresh creates a new UnidadProducto_Class, sets its sort and search properties, and gets a
''' DataSet from it. It then binds that DataSet, or shows the class's error text instead. Header
''' clicks go through refreshGrid(String), which records the sort in ViewState and lblSort;
''' filtering and paging go through refreshGrid(), which replays it.
''' </summary>
Public Class comm_UnidadProducto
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

    ''' <summary>
    ''' Rebinds with the last column sort (IDUnidadProducto ascending until one is chosen).
    ''' Filtering and paging both come through here, so any header sort chosen earlier is kept.
    ''' </summary>
    Private Sub refreshGrid()
        Dim theClass As New UnidadProducto_Class

        theClass.CampoOrdena = "IDUnidadProducto"
        ' lblSort is preset to the default field only before any header click, so a first click on
        ' the IDUnidadProducto header counts as a repeat and sorts descending.
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = theClass.CampoOrdena
        theClass.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            theClass.CampoOrdena = CStr(ViewState("CampoOrdena"))
            theClass.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim ds As DataSet
        If Trim(txtBusqueda.Text) = vbNullString Then
            ds = theClass.Selecciona()
        Else
            ' ComboSeleccion turns the dropdown's selected position into a field name;
            ' whitespace-only search text counts as empty and lists all rows.
            theClass.CampoBusca = theClass.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            theClass.ValorBusca = Trim(txtBusqueda.Text)
            ds = theClass.SeleccionaBusca()
        End If

        If theClass.Err Then
            Common_Class.DisplayError(Me, theClass.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            ' A stale CurrentPageIndex makes DataBind throw, such as page 4 after a filter that
            ' leaves only two pages; the retry binds from the first page.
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
        Dim theClass As New UnidadProducto_Class

        theClass.CampoOrdena = _CampoOrdena
        ' lblSort holds the field whose next click sorts descending: clicking column A sets it to
        ' A and sorts ascending, clicking A again matches, clears it and sorts descending, and a
        ' third click finds no match and is ascending again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = vbNullString
            theClass.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            theClass.TipoOrdena = "ASC"
        End If
        ' Stored so that paging and filtering, which call refreshGrid(), keep this order.
        ViewState("CampoOrdena") = theClass.CampoOrdena
        ViewState("TipoOrdena") = theClass.TipoOrdena

        Dim ds As DataSet
        If Trim(txtBusqueda.Text) = vbNullString Then
            ds = theClass.Selecciona()
        Else
            theClass.CampoBusca = theClass.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            theClass.ValorBusca = Trim(txtBusqueda.Text)
            ds = theClass.SeleccionaBusca()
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
        Dim theClass As New UnidadProducto_Class

        ' refreshGrid reads back only the selected index of this list, converting it through
        ' ComboSeleccion.
        theClass.ComboBusqueda(Me.ddlBusqueda)

        If theClass.Err Then
            Common_Class.DisplayError(Me, theClass.ErrorStr, False)
        End If
        theClass = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The dropdown and grid are filled only on the first request; postbacks rebind through the
        ' handlers below.
        If Not Me.Page.IsPostBack Then

            IniciaCamposGrid()
            refreshGrid()

        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The page index is not reset here; a filter that leaves fewer pages is handled by the
        ' retry in refreshGrid.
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
