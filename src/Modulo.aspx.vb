Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Public Class Modulo
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid in the last column sort (by system then module, ascending, until one is
    ''' chosen) and applies the saved search text when there is any.
    ''' </summary>
    Private Sub refreshGrid()
        Dim ObjectHandle As Modulo_Class = New Modulo_Class()
        Dim ObjDataSet As DataSet

        ObjectHandle.CampoOrdena = "M.IDSistema, IDModulo"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = ObjectHandle.CampoOrdena
        ObjectHandle.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            ObjectHandle.CampoOrdena = CStr(ViewState("CampoOrdena"))
            ObjectHandle.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' Comparing to Nothing in VB treats it as an empty string, so a blank or whitespace-only
        ' search loads the unfiltered list.
        If Trim(txtBusqueda.Text) = Nothing Then
            'Llama a la clase principal y actualiza el objeto de datos
            ObjDataSet = ObjectHandle.Selecciona(False)
        Else
            ' The search field is taken from the dropdown's position, not its SelectedValue.
            ObjectHandle.CampoBusca = ObjectHandle.ComboSeleccion(ddlBusqueda.SelectedIndex)
            ObjectHandle.ValorBusca = Trim(txtBusqueda.Text)
            ObjDataSet = ObjectHandle.SeleccionaBusca(False)
        End If
        If ObjectHandle.Err Then
            Common_Class.DisplayError(Me, ObjectHandle.ErrorStr, False)
        Else
            'Bind the sorted data
            DGDatos.DataSource = ObjDataSet
            Try
                ' Re-enabled on every bind so that RevisaTamanoGrid decides afresh whether the
                ' result is too small to page.
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                'Esta parte del codigo valida si hay menos de TAM_PAGINACION_MINIMA registros, deshabilita la paginacion
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                ' A DataGrid throws when CurrentPageIndex is past the last page of the new data,
                ' such as after a filter shrinks the list, so the grid returns to the first page
                ' and binds again.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The paging choice is stored only when rows were shown; an empty result is bound
                ' to Nothing to clear the grid.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        'DISPOSE OF OBJECT TO REDUCE MEMORY & CPU USAGE
        ObjectHandle = Nothing
    End Sub
    ''' <summary>
    ''' Sorts by a clicked column and toggles the direction when the same column is clicked twice.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim ObjectHandle As Modulo_Class = New Modulo_Class()
        Dim ObjDataSet As DataSet

        Select Case _CampoOrdena
            Case "IDSistema"
                ObjectHandle.CampoOrdena = "M.IDSistema"
            Case "Nombre"
                ObjectHandle.CampoOrdena = "M.Nombre"
            ' Only values equal to a grid column's SortExpression are passed on unchanged;
            ' anything else falls back to the default order.
            Case Else
                'Default Values
                If EsCampoOrdenable(_CampoOrdena) Then
                    ObjectHandle.CampoOrdena = _CampoOrdena
                Else
                    ObjectHandle.CampoOrdena = "M.IDSistema, IDModulo"
                End If
        End Select

        ' Clicking "Nombre" gives ASC and stores "Nombre"; a second click gives DESC and clears
        ' the label, so a third click is ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            ObjectHandle.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            ObjectHandle.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = ObjectHandle.CampoOrdena
        ViewState("TipoOrdena") = ObjectHandle.TipoOrdena
        If Trim(txtBusqueda.Text) = Nothing Then
            'Llama a la clase principal y actualiza el objeto de datos
            ObjDataSet = ObjectHandle.Selecciona(False)
        Else
            ObjectHandle.CampoBusca = ObjectHandle.ComboSeleccion(ddlBusqueda.SelectedIndex)
            ObjectHandle.ValorBusca = Trim(txtBusqueda.Text)
            ObjDataSet = ObjectHandle.SeleccionaBusca(False)
        End If
        If ObjectHandle.Err Then
            Common_Class.DisplayError(Me, ObjectHandle.ErrorStr, False)
        Else
            'Bind the sorted data
            DGDatos.DataSource = ObjDataSet
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                'Esta parte del codigo valida si hay menos de TAM_PAGINACION_MINIMA registros, deshabilita la paginacion
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        'DISPOSE OF OBJECT TO REDUCE MEMORY & CPU USAGE
        ObjectHandle = Nothing
    End Sub
    Private Function EsCampoOrdenable(ByVal _Campo As String) As Boolean
        For Each columna As DataGridColumn In DGDatos.Columns
            If Not String.IsNullOrEmpty(columna.SortExpression) AndAlso columna.SortExpression = _Campo Then
                Return True
            End If
        Next
        Return False
    End Function
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub
    Private Sub IniciaCamposGrid()
        Dim ObjectHandle As New Modulo_Class()
        'TRAE LOS DATOS DE LOS CONTROLES COMBO
        ObjectHandle.ComboBusqueda(ddlBusqueda)
        If ObjectHandle.Err Then
            Common_Class.DisplayError(Me, ObjectHandle.ErrorStr, False)
        Else
            'SI EXISTE UN DEFAULT O PAGINACION FIJO PARA ESTE USUARIO, LO INICIALIZA
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            'INICIALIZA LOS DATOS DE PAGINACION (CONSERVA EL ULTIMO ESTADO)
            InicializaPaginacion()
        End If

        ObjectHandle = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim ObjectHandle As New Seguridad_Class
        If Page.IsPostBack Then
            ObjectHandle.EliminaCookie(Page)
        End If
        ' The first check decides access to the page at all; the same check with the extra
        ' argument 2 decides whether the add button is shown.
        If Not ObjectHandle.Valida(User.Identity.Name, Session("Rol"), 1, 5, 178) Then
            ' Response.Redirect ends the response here, so the rest of Page_Load does not run for
            ' a denied user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = ObjectHandle.Valida(User.Identity.Name, Session("Rol"), 1, 5, 178, 2)
        End If

        ObjectHandle = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here
        'Validas la seguridad del Formulario
        ValidaPermisos()
        If Not Page.IsPostBack Then
            'First time thru, bind without sort value 
            lblUsuario.Text = User.Identity.Name

            'INICIA DATOS DE LA BUSQUEDA
            IniciaCamposGrid()

            refreshGrid()
        End If
    End Sub
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        'ESTRAIGO SORTEXPRESION PARA SABER EL TIPO DEL CAMPO
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        'GUARDO CAMBIOS EN LA BUSQUEDA
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            ' The grid is refreshed only when the search was saved.
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The DataGrid does not change page by itself; the new index must be set before rebinding.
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
        If Not chkPaginacion.Checked Then
            ' The new paging choice is saved by refreshGrid once rows are bound.
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the items, so with paging on this counts the rows on
                ' the shown page, not the total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
