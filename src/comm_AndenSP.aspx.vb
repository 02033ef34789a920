Public Class comm_AndenSP
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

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
    ''' These values match the EstadoAndenID query value and the text written into txtIDEstadoAnden.
    ''' The checks below treat any number other than 1 as Ocupado.
    ''' </summary>
    Public Enum EstadoAnden As Integer
        Libre = 1
        Ocupado = 2
    End Enum

    ''' <summary>
    ''' Uses the same stored-sort refresh as comm_Anden, but the unfiltered query is driven by the
    ''' two text boxes instead of the query string.
    ''' </summary>
    Private Sub refreshGrid()
        Dim rDatos As DataSet

        Dim objAgen As New Anden_Class

        'Campos para el ordenamiento
        objAgen.CampoOrdena = "A.IDBodega, A.IDAnden"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objAgen.CampoOrdena
        objAgen.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objAgen.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objAgen.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        objAgen.IDBodega = Request.QueryString.Get("BodegaID")
        objAgen.IDCompania = Session.Item("Cia")

        If Trim(txtBusqueda.Text) = Nothing Then

            ' CType throws on empty or non-numeric text, so txtIDEstadoAnden must already hold a
            ' number. On first load, IniciaCamposGrid fills it before this runs.
            If CType(txtIDEstadoAnden.Text, Integer) = EstadoAnden.Libre Then
                objAgen.IDEstadoAnden = EstadoAnden.Libre 'Libre
            Else
                objAgen.IDEstadoAnden = EstadoAnden.Ocupado 'Ocupado
            End If
            ' An option outside 1 to 4 matches no case and leaves rDatos as Nothing, which the
            ' disposal below checks for. rdblConsulta only ever writes 1 or 3, so 2 and 4 arrive
            ' only from UsoAndenID on first load.
            Select Case CType(txtOpcionConsulta.Text, Integer)
                Case 1 : rDatos = objAgen.Selecciona(Anden_Class.TipoConsulta.ParaDescargaSP)
                Case 2 : rDatos = objAgen.Selecciona(Anden_Class.TipoConsulta.ParaCargaSP)
                Case 3 : rDatos = objAgen.Selecciona(Anden_Class.TipoConsulta.TodosParaDescargaSP)
                Case 4 : rDatos = objAgen.Selecciona(Anden_Class.TipoConsulta.TodosParaCargaSP)
            End Select

        Else
            objAgen.CampoBusca = objAgen.ComboSeleccion(ddlBusqueda.SelectedIndex, True)
            objAgen.ValorBusca = Trim(txtBusqueda.Text)
            ' The search path ignores the state and option boxes and picks between the two SP
            ' queries by UsoAndenID alone. So any option runs ParaCargaSP whenever UsoAndenID is
            ' not "1".
            If Request.QueryString.Get("UsoAndenID") = "1" Then
                rDatos = objAgen.SeleccionaBusca(Anden_Class.TipoConsulta.ParaDescargaSP)
            Else
                rDatos = objAgen.SeleccionaBusca(Anden_Class.TipoConsulta.ParaCargaSP)
            End If

        End If

        If objAgen.Err Then
            Common_Class.DisplayError(Me.Page, objAgen.ErrorStr, False)
        Else
            'Llena el DataGrid
            DGDatos.DataSource = rDatos
            ' Binding a page index past the end of smaller results throws, so the catch returns to
            ' the first page and binds again.
            Try
                DGDatos.DataBind()
            Catch ex As Exception

                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If

        objAgen = Nothing
        If Not rDatos Is Nothing Then rDatos.Dispose()
        rDatos = Nothing
    End Sub

    ''' <summary>
    ''' Sort-click version: it maps the expression, toggles the direction through lblSort and saves
    ''' both in ViewState. Then it queries exactly as the parameterless version does.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim rDatos As DataSet
        Dim objAgen As New Anden_Class

        Select Case _CampoOrdena
            Case "IDAnden"
                objAgen.CampoOrdena = "A.IDAnden"
            Case "Nombre"
                objAgen.CampoOrdena = "A.Nombre"
            Case Else
                objAgen.CampoOrdena = _CampoOrdena
        End Select


        ' For example, clicking Nombre sets lblSort to Nombre and sorts A.Nombre ascending.
        ' Clicking it again clears lblSort and sorts descending.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objAgen.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objAgen.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = objAgen.CampoOrdena
        ViewState("TipoOrdena") = objAgen.TipoOrdena

        objAgen.IDBodega = Request.QueryString.Get("BodegaID")
        objAgen.IDCompania = Session.Item("Cia")

        If Trim(txtBusqueda.Text) = Nothing Then


            ' Reads the same state and option boxes as the parameterless refreshGrid, with the
            ' same numeric requirement.
            If CType(txtIDEstadoAnden.Text, Integer) = EstadoAnden.Libre Then
                objAgen.IDEstadoAnden = EstadoAnden.Libre 'Libre
            Else
                objAgen.IDEstadoAnden = EstadoAnden.Ocupado 'Ocupado
            End If
            Select Case CType(txtOpcionConsulta.Text, Integer)
                Case 1 : rDatos = objAgen.Selecciona(Anden_Class.TipoConsulta.ParaDescargaSP)
                Case 2 : rDatos = objAgen.Selecciona(Anden_Class.TipoConsulta.ParaCargaSP)
                Case 3 : rDatos = objAgen.Selecciona(Anden_Class.TipoConsulta.TodosParaDescargaSP)
                Case 4 : rDatos = objAgen.Selecciona(Anden_Class.TipoConsulta.TodosParaCargaSP)
            End Select

        Else
            objAgen.CampoBusca = objAgen.ComboSeleccion(ddlBusqueda.SelectedIndex, True)
            objAgen.ValorBusca = Trim(txtBusqueda.Text)
            If Request.QueryString.Get("UsoAndenID") = "1" Then
                rDatos = objAgen.SeleccionaBusca(Anden_Class.TipoConsulta.ParaDescargaSP)
            Else
                rDatos = objAgen.SeleccionaBusca(Anden_Class.TipoConsulta.ParaCargaSP)
            End If

        End If

        If objAgen.Err Then
            Common_Class.DisplayError(Me.Page, objAgen.ErrorStr, False)
        Else
            'Llena el DataGrid
            DGDatos.DataSource = rDatos
            Try
                DGDatos.DataBind()
            Catch ex As Exception

                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If

        objAgen = Nothing
        If Not rDatos Is Nothing Then rDatos.Dispose()
        rDatos = Nothing
    End Sub

    ''' <summary>
    ''' Fills the search combo and then, only if ComboBusqueda reported no error, seeds the text
    ''' boxes that refreshGrid reads. It also selects the radio item for the state: index 0 for
    ''' Libre and index 1 for any other number.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim objAgen As New Anden_Class

        objAgen.ComboBusqueda(ddlBusqueda, True)

        If objAgen.Err Then
            Common_Class.DisplayError(Me.Page, objAgen.ErrorStr, False)
        Else
            txtIDEstadoAnden.Text = Request.QueryString.Get("EstadoAndenID")
            txtOpcionConsulta.Text = Request.QueryString.Get("UsoAndenID")
            ' CType throws when EstadoAndenID is missing or not a number, so the page needs that
            ' query value.
            If CType(txtIDEstadoAnden.Text, Integer) = EstadoAnden.Libre Then
                rdblConsulta.SelectedIndex = 0
            Else
                rdblConsulta.SelectedIndex = 1
            End If

        End If

        objAgen = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' IniciaCamposGrid has to run before refreshGrid, because refreshGrid converts the text
        ' boxes it fills.
        If Not Page.IsPostBack Then

            ' Configura controles en la pantalla.
            Call IniciaCamposGrid()

            ' Llena DataGrid.
            Call refreshGrid()

        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Call refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Call refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' Sets the page first so the rebind shows the requested page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Call refreshGrid()
    End Sub

    ''' <summary>
    ''' Disables paging while a search term is present, so every match shows at once.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub rdblConsulta_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdblConsulta.SelectedIndexChanged
        Dim SelectedValue As String = rdblConsulta.SelectedValue


        Select Case SelectedValue
            Case CType(1, String)
                txtIDEstadoAnden.Text = CType(EstadoAnden.Libre, String)
                txtOpcionConsulta.Text = CType(1, String)
            Case CType(2, String)
                txtIDEstadoAnden.Text = CType(EstadoAnden.Ocupado, String)
                txtOpcionConsulta.Text = CType(1, String)
            Case CType(3, String)
                txtIDEstadoAnden.Text = CType(EstadoAnden.Libre, String)
                txtOpcionConsulta.Text = CType(3, String)
        End Select

        ' Rebinds right away with the stored sort, so the new state and option take effect without
        ' pressing the filter button.
        Call refreshGrid()
    End Sub


End Class
