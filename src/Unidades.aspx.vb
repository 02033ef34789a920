' Lists transport units in a DataGrid with text filtering, column sorting and optional paging,
' behind a permission check. Page_Load runs ValidaPermisos on every request. On the first request
' it records the user name, fills the search combo, hands the search and paging controls to
' Common_Class along with the user and page path, and binds the grid. Later postbacks reach the
' grid only through the sort, page, filter and paging handlers, which all rebind through one of
' the two refreshGrid overloads. Those overloads share the sort through
' ViewState("CampoOrdena"/"TipoOrdena") and lblSort.
Option Strict Off

Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class UnidadTransporte
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the unqualified name of the last column sorted ascending, or is empty after a
    ''' descending sort, so a repeated click can toggle direction.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the signed-in user name; it is the key, with the page path, for the search and paging
    ''' settings passed to Common_Class.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()
        Dim objCatalogo As New UnidadTransporte_Class
        Dim ds As DataSet

        ' Paging, filtering and the paging checkbox all keep the last column sort (IDUnidadTransporte
        ' ASC until one is chosen). Because lblSort is set to IDUnidadTransporte here until then, a later click
        ' on that column sorts it DESC.
        objCatalogo.CampoOrdena = "IDUnidadTransporte"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objCatalogo.CampoOrdena
        objCatalogo.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objCatalogo.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objCatalogo.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' An empty or blank box loads every row; otherwise the field is chosen by the dropdown's
        ' index, not its value.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = objCatalogo.Selecciona()
        Else
            objCatalogo.CampoBusca = objCatalogo.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            objCatalogo.ValorBusca = Trim(txtBusqueda.Text)
            ds = objCatalogo.SeleccionaBusca()
        End If

        If objCatalogo.Err Then
            Common_Class.DisplayError(Me, objCatalogo.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' If binding throws, for example because a narrower filter leaves fewer pages than
            ' CurrentPageIndex, the grid is rebound from the first page.
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)

                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
                End Try
            Finally
                ' The paging choice is saved only when rows are shown; an empty result rebinds
                ' with no source so the grid renders empty.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        objCatalogo = Nothing
    End Sub

    ''' <summary>
    ''' Sorts on a clicked column, toggling direction and saving the qualified column and direction
    ''' in ViewState for the parameterless refreshGrid to reuse.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objCatalogo As New UnidadTransporte_Class
        Dim ds As DataSet

        ' The listed columns are prefixed with the UT alias; any other sort expression is passed
        ' through unchanged.
        Select Case _CampoOrdena
            Case "Nombre"
                objCatalogo.CampoOrdena = "UT.Nombre"
            Case "IDTipoTransporte"
                objCatalogo.CampoOrdena = "UT.IDTipoTransporte"
            Case "IDEstadoUnidadTransporte"
                objCatalogo.CampoOrdena = "UT.IDEstadoUnidadTransporte"
            Case "IDLineaTransporte"
                objCatalogo.CampoOrdena = "UT.IDLineaTransporte"
            Case "IDClaseTransporte"
                objCatalogo.CampoOrdena = "UT.IDClaseTransporte"
            Case Else
                objCatalogo.CampoOrdena = _CampoOrdena
        End Select

        ' Trace: lblSort starts as IDUnidadTransporte. Clicking Nombre gives ASC and lblSort
        ' becomes Nombre. Clicking Nombre again gives DESC and clears lblSort. A third click gives
        ' ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objCatalogo.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objCatalogo.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = objCatalogo.CampoOrdena
        ViewState("TipoOrdena") = objCatalogo.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            ds = objCatalogo.Selecciona()
        Else
            objCatalogo.CampoBusca = objCatalogo.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            objCatalogo.ValorBusca = Trim(txtBusqueda.Text)
            ds = objCatalogo.SeleccionaBusca()
        End If

        If objCatalogo.Err Then
            Common_Class.DisplayError(Me, objCatalogo.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)

                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        objCatalogo = Nothing
    End Sub

    ''' <summary>
    ''' The paging checkbox is given to Common_Class.IniciaPaginacion with the user and page path,
    ''' then AllowPaging follows its resulting Checked state.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim objCatalogo As New UnidadTransporte_Class

        ' The dropdown must be filled before IniciaBusqueda receives it; if filling fails, the
        ' error is shown and search and paging setup are skipped.
        objCatalogo.ComboBusqueda(ddlBusqueda, False)

        If objCatalogo.Err Then
            Common_Class.DisplayError(Me, objCatalogo.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        objCatalogo = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request, before any event handler; a failed check redirects, so nothing below
    ''' runs for that user.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        If Page.IsPostBack = True Then
            objSeguridad.EliminaCookie(Page)
        End If

        If objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 121) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The add button shows only when the same check also passes with the extra argument 2.
            cmdAlta.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 121, 2)
        End If
        objSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()
        ' lblUsuario must be set before IniciaCamposGrid and refreshGrid use it as a key.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The grid is rebound only when EscribeBusqueda returns True; the page index is not reset, so
    ''' an out-of-range page falls back to the first page inside refreshGrid.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) = True Then
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding; refreshGrid keeps the current sort from
        ' ViewState.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Blank search text turns paging on; any text turns it off.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging is set before refreshGrid so that the bind uses it; refreshGrid then saves
        ' the checkbox state when rows exist.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            ' The footer is bound after the data rows, so Items.Count is the number of rows shown
            ' on the current page, not the total.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

End Class
