''' <summary>
''' Lists the records that DefinicionAlmacenaje_Class returns in the DGDatos grid, with a permission
''' check, a search filter, column sorting and an optional paging switch. Page_Load checks
''' permissions on every request. On the first request only, it fills the search combo, restores the
''' user's saved search and paging settings, and binds the grid. The sort, filter, page and
''' paging-checkbox events each rebind through one of the two refreshGrid overloads. Those overloads
''' share the current sort through ViewState("CampoOrdena"), ViewState("TipoOrdena") and lblSort.
''' </summary>
Public Class DefinicionAlmacenaje
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid for paging, filtering and the first load. It reuses the sort that the other
    ''' overload saved in ViewState, and falls back to IDDefinicionAlmacenaje ascending when none
    ''' has been saved.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Catalogo As DefinicionAlmacenaje_Class
        Dim dts As DataSet

        Catalogo = New DefinicionAlmacenaje_Class

        'Seleccionar todos los registros. OrdenarGrid:Si/No
        Catalogo.CampoOrdena = "IDDefinicionAlmacenaje"
        ' Paging and filtering keep the last column sort (ID ascending order until one is chosen).
        ' Because lblSort is set here while no column sort was chosen, the next click on the "IDDefinicionAlmacenaje" expression
        ' sorts descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Catalogo.CampoOrdena
        Catalogo.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Catalogo.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Catalogo.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' Trim of a blank or whitespace-only box gives "", and VB treats "" = Nothing as True, so
        ' such input loads every record instead of searching.
        If Trim(txtBusqueda.Text) = Nothing Then
            dts = Catalogo.Selecciona(False)
        Else
            ' The search column is looked up from the position selected in ddlBusqueda, not from
            ' the item's value.
            Catalogo.CampoBusca = Catalogo.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            Catalogo.ValorBusca = Trim(txtBusqueda.Text)
            dts = Catalogo.SeleccionaBusca(False)
        End If
        If Catalogo.Err Then
            Common_Class.DisplayError(Me, Catalogo.ErrorStr, False)
        Else
            DGDatos.DataSource = dts

            ' DataBind throws when CurrentPageIndex no longer fits the result, such as after a
            ' filter shrinks it. The Catch returns to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' The paging preference is saved only when rows were bound. With no rows, the data
                ' source is cleared so the grid renders empty.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        'Terminar conexión con la Base de Datos.'
        Catalogo = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click. Expressions that need a prefixed column name are mapped to it, and
    ''' any other expression is passed through unchanged. Each click on the same column switches
    ''' between ascending and descending. For example, with lblSort "IDDefinicionAlmacenaje", the
    ''' first click on "Nombre" sorts ASC and sets lblSort to "Nombre". A second click sorts DESC
    ''' and clears lblSort, and a third sorts ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Catalogo As DefinicionAlmacenaje_Class
        Dim dts As DataSet

        Catalogo = New DefinicionAlmacenaje_Class

        'Seleccionar todos los registros. OrdenarGrid:Si/No
        Select Case _CampoOrdena
            Case "Nombre"
                Catalogo.CampoOrdena = "D.Nombre"
            Case "IDClaseDefinicionAlmacenaje"
                Catalogo.CampoOrdena = "D.IDClaseDefinicionAlmacenaje"
            Case "NombreClase"
                Catalogo.CampoOrdena = "C.Nombre"
            Case Else
                Catalogo.CampoOrdena = _CampoOrdena
        End Select
        ' The comparison uses the raw grid expression, such as "Nombre", not the mapped name such
        ' as "D.Nombre". lblSort therefore always holds the unmapped form.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Catalogo.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Catalogo.TipoOrdena = "ASC"
        End If
        ' Saving the mapped column and direction here lets later paging and filtering through the
        ' parameterless refreshGrid keep this order.
        ViewState("CampoOrdena") = Catalogo.CampoOrdena
        ViewState("TipoOrdena") = Catalogo.TipoOrdena
        If Trim(txtBusqueda.Text) = Nothing Then
            dts = Catalogo.Selecciona(False)
        Else
            Catalogo.CampoBusca = Catalogo.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            Catalogo.ValorBusca = Trim(txtBusqueda.Text)
            dts = Catalogo.SeleccionaBusca(False)
        End If
        If Catalogo.Err Then
            Common_Class.DisplayError(Me, Catalogo.ErrorStr, False)
        Else
            DGDatos.DataSource = dts

            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                DGDatos.DataBind()
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        'Terminar conexión con la Base de Datos.'
        Catalogo = Nothing
    End Sub

    ''' <summary>
    ''' IniciaPaginacion sets chkPaginacion from the settings saved for this user and page path.
    ''' AllowPaging then follows the checkbox.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked Then
            'Habilitar Paginación
            DGDatos.AllowPaging = True
        Else
            'Deshabilitar Paginación
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' The saved search and paging settings are restored only when ComboBusqueda fills ddlBusqueda
    ''' without error. This way the restore never runs against an unfilled combo.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim Catalogo As DefinicionAlmacenaje_Class

        Catalogo = New DefinicionAlmacenaje_Class

        Catalogo.ComboBusqueda(ddlBusqueda, False)
        If Catalogo.Err Then
            Common_Class.DisplayError(Me, Catalogo.ErrorStr, False)
        Else
            'Inicio de datos de paginación.
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        'Terminar conexión con la Base de Datos.'
        Catalogo = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request. The user name and the session role are checked against the arguments
    ''' 1, 5 and 77. A failed check redirects away, and a passed check shows cmdAlta only if the
    ''' Alta operation is also allowed.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As LORSANIX.Seguridad_Class

        Seguridad = New LORSANIX.Seguridad_Class

        If Me.Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If

        If Not Seguridad.Valida(Me.User.Identity.Name, Me.Session.Item("Rol"), 1, 5, 77) Then
            Me.Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            Me.cmdAlta.Visible = Seguridad.Valida(Me.User.Identity.Name, Me.Session.Item("Rol"), 1, 5, 77, LORSANIX.Seguridad_Class.TipoOperacion.Alta)
        End If
        Seguridad = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Se requiere poner aquí el código para validar el acceso del usuario al Objeto ó Pantalla.
        Call ValidaPermisos()
        ' lblUsuario keeps the user name across postbacks, and the other handlers pass it as the
        ' key for saved search and paging settings. IniciaCamposGrid runs before refreshGrid so
        ' the search controls it hands to IniciaBusqueda are set before refreshGrid reads them.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = Me.User.Identity.Name

            Call IniciaCamposGrid()
            Call refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Call refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The grid is filtered only when EscribeBusqueda reports that it stored the chosen field and
    ''' text. Otherwise the current rows stay as they are.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Dim Blnresultado As Boolean
        'Inicio Escritura de datos para busqueda
        Blnresultado = Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text)
        If Blnresultado Then
            'Fin Escritura
            'Filtro
            Call refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' The new page index must be set before rebinding, because DataBind reads CurrentPageIndex.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Call refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub

    ''' <summary>
    ''' After AllowPaging is switched, refreshGrid rebinds. Through EscribePaginacion, it also saves
    ''' the new checkbox state when the grid has rows.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked() = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        Call refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count is complete by then. With paging on,
    ''' it counts only the rows of the current page, not the whole result.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case (e.Item.ItemType)
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
