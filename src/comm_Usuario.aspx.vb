''' <summary>
''' Shows users in a sortable, pageable DataGrid with an optional one-field search. Each refresh
''' creates a new Usuario_Class, sets its sort and search properties, and gets a DataSet from it. It
''' then binds the DataSet, or shows the class's error text instead. refreshGrid(String) handles
''' header clicks and records the sort in ViewState and lblSort; refreshGrid() serves the first
''' load, filtering and paging, and replays that sort.
''' </summary>
Public Class comm_Usuario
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
    ''' Rebinds with the last column sort (IDUsuario ascending until one is chosen). Filtering and
    ''' paging both call this, so they keep any header sort.
    ''' </summary>
    Private Sub refreshGrid()
        Dim theClass As New Usuario_Class

        theClass.CampoOrdena = "IDUsuario"
        ' Presetting lblSort only while no sort is stored makes a first click on the IDUsuario
        ' header sort descending.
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
            ' ComboSeleccion turns the dropdown's position into a field name; whitespace-only text
            ' counts as empty and lists every user.
            theClass.CampoBusca = theClass.ComboSeleccion(Me.ddlBusqueda.SelectedIndex, True)
            theClass.ValorBusca = Trim(txtBusqueda.Text)
            ds = theClass.SeleccionaBusca()
        End If

        If theClass.Err Then
            Common_Class.DisplayError(Me, theClass.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            ' A stale page index makes DataBind throw, such as page 4 after a search that leaves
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
        Dim theClass As New Usuario_Class

        theClass.CampoOrdena = _CampoOrdena
        ' lblSort names the field whose next click is descending: clicking column A sets it and
        ' sorts ascending, clicking A again clears it and sorts descending, and a third click is
        ' ascending again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = vbNullString
            theClass.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            theClass.TipoOrdena = "ASC"
        End If
        ' Saved so that later paging and filtering keep this order.
        ViewState("CampoOrdena") = theClass.CampoOrdena
        ViewState("TipoOrdena") = theClass.TipoOrdena

        Dim ds As DataSet
        If Trim(txtBusqueda.Text) = vbNullString Then
            ds = theClass.Selecciona()
        Else
            theClass.CampoBusca = theClass.ComboSeleccion(Me.ddlBusqueda.SelectedIndex, True)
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
        Dim theClass As New Usuario_Class

        ' refreshGrid reads back only the selected index of this list, passing it to
        ' ComboSeleccion.
        theClass.ComboBusqueda(Me.ddlBusqueda, False)

        If theClass.Err Then
            Common_Class.DisplayError(Me, theClass.ErrorStr, False)
        End If
        theClass = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only the first request fills the dropdown and grid; postbacks rebind through the
        ' handlers below.
        If Not Me.Page.IsPostBack Then

            IniciaCamposGrid()
            refreshGrid()

        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The page index is kept here; a search that leaves fewer pages falls back to the first
        ' page through the retry in refreshGrid.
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
        ' Paging is off while search text is present, so all matches appear on one page.
        If Trim(txtBusqueda.Text) = vbNullString Then

            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If
    End Sub
End Class
