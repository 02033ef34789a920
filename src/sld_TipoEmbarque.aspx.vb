Imports System.Web.UI.WebControls
Imports System.Web.UI
Public Class sld_TipoEmbarque
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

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
    ''' Keeps the last column sort (ascending by IDTipoEmbarque until one is chosen) and stores
    ''' IDTipoEmbarque in lblSort while no column sort was chosen, so a later header click on IDTipoEmbarque sorts it descending. A
    ''' search is applied only when the trimmed text is not empty.
    ''' </summary>
    Private Sub refreshGrid()
        Dim EntidadC As New EntidadC_Class(EntidadC_Class.Entidad.TipoEmbarque)
        EntidadC.CampoOrdena = "IDTipoEmbarque"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = EntidadC.CampoOrdena
        EntidadC.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            EntidadC.CampoOrdena = CStr(ViewState("CampoOrdena"))
            EntidadC.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Dim DtUsuario As DataSet
        If Trim(txtBusqueda.Text) = vbNullString Then
            DtUsuario = EntidadC.Selecciona(False)
        Else
            EntidadC.CampoBusca = EntidadC.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            EntidadC.ValorBusca = Trim(txtBusqueda.Text)
            DtUsuario = EntidadC.SeleccionaBusca(False)
        End If
        If EntidadC.Err Then
            Common_Class.DisplayError(Me, EntidadC.ErrorStr, False)
        Else
            DGDatos.DataSource = DtUsuario
            ' DataBind throws when CurrentPageIndex is past the last page of the new result. The
            ' catch goes back to the first page and binds again; if that bind also fails, the
            ' error propagates.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        EntidadC = Nothing
        If Not DtUsuario Is Nothing Then DtUsuario.Dispose() : DtUsuario = Nothing
    End Sub
    ''' <summary>
    ''' lblSort holds the column last sorted ascending. Clicking that column again sorts it DESC and
    ''' clears lblSort, so a third click sorts it ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim EntidadC As New EntidadC_Class(EntidadC_Class.Entidad.TipoEmbarque)
        EntidadC.CampoOrdena = _CampoOrdena
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            EntidadC.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            EntidadC.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = EntidadC.CampoOrdena
        ViewState("TipoOrdena") = EntidadC.TipoOrdena

        Dim DtUsuario As DataSet
        If Trim(txtBusqueda.Text) = vbNullString Then
            DtUsuario = EntidadC.Selecciona(False)
        Else
            EntidadC.CampoBusca = EntidadC.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            EntidadC.ValorBusca = Trim(txtBusqueda.Text)
            DtUsuario = EntidadC.SeleccionaBusca(False)
        End If
        If EntidadC.Err Then
            Common_Class.DisplayError(Me, EntidadC.ErrorStr, False)
        Else
            DGDatos.DataSource = DtUsuario
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        EntidadC = Nothing
        If Not DtUsuario Is Nothing Then DtUsuario.Dispose() : DtUsuario = Nothing
    End Sub

    ''' <summary>
    ''' The warehouse list loads only if the search-field list loaded without error. Warehouses are
    ''' limited to the signed-in user name and the company in Session("Cia").
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim EntidadC As New EntidadC_Class(EntidadC_Class.Entidad.TipoEmbarque)
        Dim Usuario_Bodega_Compania As New UsuarioBodegaCompania_Class
        EntidadC.ComboBusqueda(ddlBusqueda, False)
        If EntidadC.Err Then
            Common_Class.DisplayError(Me, EntidadC.ErrorStr, False)
        Else
            Usuario_Bodega_Compania.IDUsuario = User.Identity.Name
            Usuario_Bodega_Compania.IDCompania = Session("Cia")
            Usuario_Bodega_Compania.CargaComboDB(ddlBodega)
            If Usuario_Bodega_Compania.Err Then Common_Class.DisplayError(Me, Usuario_Bodega_Compania.ErrorStr, False)
        End If

        EntidadC = Nothing
        Usuario_Bodega_Compania = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The lists are filled and the grid bound only on the first request. Postbacks rebind only
        ' through the handlers below.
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
        ' The page index must be set before rebinding. refreshGrid() keeps the last column sort, so
        ' changing page keeps any column sort chosen by a header click.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()

    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this runs only if the markup attaches it. Paging is off while
    ''' a search term is present.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Rebinds right away so the grid reflects the new paging setting.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()

    End Sub
End Class
