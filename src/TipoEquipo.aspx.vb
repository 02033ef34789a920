Imports System.Web.UI.WebControls

Public Class TipoEquipo
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()
        Dim dts As DataSet
        Dim Tipo As New TipoEquipo_Class


        'Orden inicial de la grid
        Tipo.CampoOrdena = "IDTipoEquipo"
        ' Every call without a column keeps the last column sort (IDTipoEquipo ascending until one
        ' is chosen), so paging, filtering or toggling paging keeps any column sort.
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = Tipo.CampoOrdena
        Tipo.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Tipo.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Tipo.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        'Esto si se usa searchbox
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            dts = Tipo.Selecciona
        Else
            ' The search field is looked up by the dropdown's position, not its value.
            Tipo.CampoBusca = Tipo.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            Tipo.ValorBusca = Trim(Me.txtBusqueda.Text)
            dts = Tipo.SeleccionaBusca
        End If

        ' On error the grid keeps whatever it showed before.
        If Tipo.Err Then
            DisplayError(Me, Tipo.ErrorStr)
            Exit Sub
        End If

        DGDatos.DataSource = dts

        Try
            'Si marca, que checa todas las ventanas, para comprobar que el tamaño de la ultima
            'Tambien cuando borrar del url (moverse de página), para empezar marca
            Me.chkPaginacion.Enabled = True
            Me.DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            ' DataBind throws when CurrentPageIndex is past the last page, for example after a
            ' filter leaves fewer rows, so the grid goes back to page 0 and binds again.
            Me.DGDatos.CurrentPageIndex = 0 'Restauramos el indice
            Me.DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' The paging choice is saved only when rows are shown. With no rows the grid is bound
            ' to nothing.
            If Me.DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try

        Tipo = Nothing
    End Sub
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim dts As DataSet
        Dim Tipo As New TipoEquipo_Class


        ' Grid sort expressions are mapped to the column names the class orders by. Any other
        ' expression is passed through unchanged.
        Select Case _CampoOrdena
            Case "Nombre"
                Tipo.CampoOrdena = "TE.Nombre"
            Case "IDTipoCapacidadEquipo"
                Tipo.CampoOrdena = "TE.IDTipoCapacidadEquipo"
            Case "NombreClase"
                Tipo.CampoOrdena = "C.Nombre"
            Case Else
                Tipo.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the column already in lblSort sorts it descending and clears lblSort, so a
        ' third click sorts ascending again. lblSort keeps the raw grid expression, not the mapped
        ' column.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            Tipo.TipoOrdena = "DESC"

        Else
            Me.lblSort.Text = _CampoOrdena
            Tipo.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = Tipo.CampoOrdena
        ViewState("TipoOrdena") = Tipo.TipoOrdena

        'Esto si se usa searchbox
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            dts = Tipo.Selecciona
        Else
            Tipo.CampoBusca = Tipo.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            Tipo.ValorBusca = Trim(Me.txtBusqueda.Text)
            dts = Tipo.SeleccionaBusca
        End If

        If Tipo.Err Then
            DisplayError(Me, Tipo.ErrorStr)
            Exit Sub
        End If

        DGDatos.DataSource = dts


        Try
            'Si marca, que checa todas las ventanas, para comprobar que el tamaño de la ultima
            'Tambien cuando borrar del url (moverse de página), para empezar marca
            Me.chkPaginacion.Enabled = True
            Me.DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            Me.DGDatos.CurrentPageIndex = 0 'Restauramos el indice
            Me.DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            If Me.DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
        Tipo = Nothing
    End Sub
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion)
        If Me.chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub
    Private Sub IniciaCamposGrid()
        Dim Tipo As New TipoEquipo_Class

        Tipo.ComboBusqueda(ddlBusqueda)
        If Tipo.Err Then
            DisplayError(Me, Tipo.ErrorStr)
            Exit Sub
        End If

        ' ComboBusqueda must fill the dropdown before the user's saved search is restored into it.
        IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
        InicializaPaginacion()
        Tipo = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim ss As New Seguridad_Class

        '(usuario Windows, rol del usuario, constante si es página, #Menú, #Pantalla, #Operacion
        If Page.IsPostBack Then
            ss.EliminaCookie(Page)
        End If

        If Not ss.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 110) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else 'Si tiene acceso a la pantalla, Checa si es consulta
            'Checamos si tiene derecho a agregar
            cmdAlta.Visible = ss.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 110, 2)
        End If
        ss = Nothing
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Page.IsPostBack = False Then
            ' The user name kept in this label is the key for the saved search and paging
            ' settings.
            Me.lblUsuario.Text = User.Identity.Name 'Guarda Usuario
            IniciaCamposGrid()
            refreshGrid()

        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda.SelectedValue, Me.txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, since refreshGrid binds with the current
        ' index.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()

    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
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
                ' This is the count of rows on the current page, not the total, when paging is on.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
