''' <summary>
''' Lists the container/location configuration records of the session's company in a DataGrid, with
''' search, column sorting and optional paging. Page_Load checks permissions on every request, and
''' on the first request it fills the search combo, restores the saved search and paging
''' preferences, and binds the grid. A column sort goes through refreshGrid(String), which saves the
''' sort field and direction in ViewState. Every other refresh (filter, page change, paging
''' checkbox) calls refreshGrid(), which reads that sort back. lblSort keeps the last ascending sort
''' key, so a second click on the same column switches the order to descending.
''' </summary>
Public Class ConfiguracionContenedorUbica
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the sort expression of the last ascending sort. After a descending sort it is emptied,
    ''' so the next click on that column sorts ascending again.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Carries the user name across postbacks. It is the key under which the search and paging
    ''' preferences are read and written.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Funciones"
    ''' <summary>
    ''' Rebinds the grid using the sort stored in ViewState. If no column sort has been chosen yet,
    ''' it uses the default ascending multi-column order.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objConfiguracionContenedorUbica As New ConfiguracionContenedorUbica_Class
        Dim tbConfiguracionContenedorUbica As DataSet

        'Preparar el grid
        objConfiguracionContenedorUbica.CampoOrdena = "CCU.IDBodega, CCU.IDCompania, CCU.IDTipoContenedor, CCU.IDUsoUbicacion"
        ' A column click passes a single name such as IDBodega, which never equals this combined
        ' default list. So the first click on any column sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objConfiguracionContenedorUbica.CampoOrdena
        objConfiguracionContenedorUbica.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objConfiguracionContenedorUbica.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objConfiguracionContenedorUbica.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        objConfiguracionContenedorUbica.IDCompania = Session("Cia")

        ' Trim of blank text gives "", and "" = Nothing is True in VB. Blank search text therefore
        ' loads the unfiltered list.
        If Trim(txtBusqueda.Text) = Nothing Then
            tbConfiguracionContenedorUbica = objConfiguracionContenedorUbica.Selecciona()
        Else
            ' The search column is picked by the dropdown's position, not its value, so the
            ' combo's item order must match ComboSeleccion.
            objConfiguracionContenedorUbica.CampoBusca = objConfiguracionContenedorUbica.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objConfiguracionContenedorUbica.ValorBusca = Trim(txtBusqueda.Text)
            tbConfiguracionContenedorUbica = objConfiguracionContenedorUbica.SeleccionaBusca()
        End If
        ' On error the message is shown and the grid keeps its previous contents.
        If objConfiguracionContenedorUbica.Err Then
            Common_Class.DisplayError(Me, objConfiguracionContenedorUbica.ErrorStr)
        Else
            Me.DGDatos.DataSource = tbConfiguracionContenedorUbica
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The paging preference is saved only when rows are shown. With no rows, the
                ' source is cleared and rebound so the grid renders empty.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        objConfiguracionContenedorUbica = Nothing
    End Sub
    ''' <summary>
    ''' Maps the grid's sort expressions to CCU-qualified columns and passes any other expression
    ''' through unchanged. Trace: clicking IDBodega sorts ASC and sets lblSort to IDBodega. A second
    ''' click matches, sorts DESC and clears lblSort. A third click sorts ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objConfiguracionContenedorUbica As New ConfiguracionContenedorUbica_Class
        Dim tbConfiguracionContenedorUbica As DataSet

        'Preparar el grid
        Select Case _CampoOrdena
            Case "IDBodega"
                objConfiguracionContenedorUbica.CampoOrdena = "CCU.IDBodega"
            Case "IDCompania"
                objConfiguracionContenedorUbica.CampoOrdena = "CCU.IDCompania"
            Case "IDTipoContenedor"
                objConfiguracionContenedorUbica.CampoOrdena = "CCU.IDTipoContenedor"
            Case "IDUsoUbicacion"
                objConfiguracionContenedorUbica.CampoOrdena = "CCU.IDUsoUbicacion"
            Case Else
                objConfiguracionContenedorUbica.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objConfiguracionContenedorUbica.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objConfiguracionContenedorUbica.TipoOrdena = "ASC"
        End If
        ' Saving the sort lets later refreshGrid() calls from paging, filtering or the checkbox
        ' keep this order.
        ViewState("CampoOrdena") = objConfiguracionContenedorUbica.CampoOrdena
        ViewState("TipoOrdena") = objConfiguracionContenedorUbica.TipoOrdena
        objConfiguracionContenedorUbica.IDCompania = Session("Cia")

        If Trim(txtBusqueda.Text) = Nothing Then
            tbConfiguracionContenedorUbica = objConfiguracionContenedorUbica.Selecciona()
        Else
            objConfiguracionContenedorUbica.CampoBusca = objConfiguracionContenedorUbica.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objConfiguracionContenedorUbica.ValorBusca = Trim(txtBusqueda.Text)

            tbConfiguracionContenedorUbica = objConfiguracionContenedorUbica.SeleccionaBusca()
        End If
        If objConfiguracionContenedorUbica.Err Then
            Common_Class.DisplayError(Me, objConfiguracionContenedorUbica.ErrorStr)
        Else
            Me.DGDatos.DataSource = tbConfiguracionContenedorUbica
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        objConfiguracionContenedorUbica = Nothing
    End Sub
    ''' <summary>
    ''' Loads the user's saved paging choice into the checkbox and mirrors it onto the grid's
    ''' AllowPaging.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion)
        If Not chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub
    ''' <summary>
    ''' The saved search and paging are restored only if filling the search combo succeeded.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim objConfiguracionContenedorUbica As New ConfiguracionContenedorUbica_Class

        objConfiguracionContenedorUbica.ComboBusqueda(Me.ddlBusqueda)
        If objConfiguracionContenedorUbica.Err Then
            Common_Class.DisplayError(Me, objConfiguracionContenedorUbica.ErrorStr)
        Else
            Common_Class.IniciaBusqueda(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), Me.ddlBusqueda, Me.txtBusqueda)
            Call InicializaPaginacion()
        End If
        objConfiguracionContenedorUbica = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim ocSeguridad As New Seguridad_Class

        ' On a postback a cookie is removed before the permission check.
        If Me.Page.IsPostBack Then
            ocSeguridad.EliminaCookie(Me.Page)
        End If
        ' Users who fail the check are redirected away. Otherwise the Alta button is shown only if
        ' the same check with the extra argument 2 also passes.
        If Not ocSeguridad.Valida(Me.User.Identity.Name, Session("Rol"), 1, 5, 212) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = ocSeguridad.Valida(Me.User.Identity.Name, Session("Rol"), 1, 5, 212, 2)
        End If

        ocSeguridad = Nothing
    End Sub
#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every request, postbacks included, before any control event handler.
        ValidaPermisos()

        ' Initial setup happens once. On postbacks the controls keep their state through
        ' ViewState.
        If Not Page.IsPostBack Then
            'Preparar el grid
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If


    End Sub
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True for the chosen field and
        ' text.
        If Common_Class.EscribeBusqueda(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, because refreshGrid binds whatever page is
        ' current.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Blank search text turns paging on and any search text turns it off.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Mirrors the checkbox onto AllowPaging before rebinding. refreshGrid then saves the new
        ' choice when rows exist.
        If Not chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' When the footer binds, Items holds the data rows already bound, so the count is the
            ' rows shown on the current page, not the total.
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
