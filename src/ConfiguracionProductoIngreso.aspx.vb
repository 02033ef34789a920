Partial Class ConfiguracionProductoIngreso
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Binds the selected or searched rows. On a data error the message is shown and the grid is
    ''' left as it was.
    ''' </summary>
    Private Sub Grid(ByVal _ConfiguracionProductoIngreso As ConfiguracionProductoIngreso_Class)

        'Despliega la información de la configuración de productos
        Dim _Datos As DataSet
        Dim _Err As Boolean

        ' Rows are limited to the company kept in the session.
        _ConfiguracionProductoIngreso.IDCompania = Session("Cia")

        ' A blank or whitespace-only search counts as no search and loads every row.
        If Trim(Me.txtBusqueda.Text) = Nothing Then

            'Selecciona información de la base de datos
            _Datos = _ConfiguracionProductoIngreso.Selecciona

            'Pregunta si hubo un error al seleccionar los datos
            _Err = _ConfiguracionProductoIngreso.Err
        Else

            'Asigna propiedades
            _ConfiguracionProductoIngreso.CampoBusca = Me.ddlBusqueda.SelectedValue
            _ConfiguracionProductoIngreso.ValorBusca = Trim(Me.txtBusqueda.Text)

            'Selecciona información de la base de datos
            _Datos = _ConfiguracionProductoIngreso.SeleccionaBusca

            'Pregunta si hubo error al seleccionar datos
            _Err = _ConfiguracionProductoIngreso.Err
        End If

        If _Err Then

            'Enseña el error
            DisplayError(Me, _ConfiguracionProductoIngreso.ErrorStr, False)
        Else

            'Asisgna los datos al grid
            Me.DGDatos.DataSource = _Datos

            ' DataBind throws when CurrentPageIndex is past the last page, for example after a
            ' search returns fewer rows, so the catch goes back to page 0 and binds again.
            Try

                'Habilita el control de paginación
                Me.chkPaginacion.Enabled = True

                'Enlaza el grid
                Me.DGDatos.DataBind()

                'Revisa el número mínimo de renglones para poder paginar
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)

            Catch _Excepcion As Exception

                'Hubo error de paginación

                'Regresa el índice a ceros
                Me.DGDatos.CurrentPageIndex = 0

                'Enlaza los datos al grid
                Me.DGDatos.DataBind()

                'Revisa el número mínimo de renglones para poder paginar
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally

                'Verifica que el grid tenga datos
                If Me.DGDatos.Items.Count > 0 Then

                    'Escribe la paginación del usuario
                    EscribePaginacion(Me.lblUsuario.Text, Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else

                    'Limpia el grid - – En dado caso que se haya mostrado antes, pero se eliminó información
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
    End Sub

    Private Sub refreshGrid()

        'Crea una instancia al objeto de la clase
        Dim _ConfiguracionProductoIngreso As New ConfiguracionProductoIngreso_Class

        'Asigna propiedades
        _ConfiguracionProductoIngreso.CampoOrdena = "CI.IDBodega, CI.IDCompania, CI.IDProducto"
        ' The label keeps the whole default order. No column sort expression equals it, so the
        ' first column click always sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = _ConfiguracionProductoIngreso.CampoOrdena
        _ConfiguracionProductoIngreso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _ConfiguracionProductoIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _ConfiguracionProductoIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        'Llena el grid
        Grid(_ConfiguracionProductoIngreso)

        'Limpia memoria
        _ConfiguracionProductoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Maps the grid's sort expression to its table column and switches the direction.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        'Instancia al objeto de la clase
        Dim _ConfiguracionProductoIngreso As New ConfiguracionProductoIngreso_Class

        Select Case _CampoOrdena
            Case "IDBodega"
                _ConfiguracionProductoIngreso.CampoOrdena = "CI.IDBodega"
            Case "IDCompania"
                _ConfiguracionProductoIngreso.CampoOrdena = "CI.IDCompania"
            Case "IDProducto"
                _ConfiguracionProductoIngreso.CampoOrdena = "CI.IDProducto"
            Case "IDEstadoCalidad"
                _ConfiguracionProductoIngreso.CampoOrdena = "CI.IDEstadoCalidad"
            Case Else
                _ConfiguracionProductoIngreso.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the column held in lblSort sorts it descending and clears the label, so a third
        ' click sorts it ascending again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            _ConfiguracionProductoIngreso.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            _ConfiguracionProductoIngreso.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = _ConfiguracionProductoIngreso.CampoOrdena
        ViewState("TipoOrdena") = _ConfiguracionProductoIngreso.TipoOrdena

        'Llena el grid
        Grid(_ConfiguracionProductoIngreso)

        'Limpia memoria
        _ConfiguracionProductoIngreso = Nothing
    End Sub

    Private Sub InicializaPaginacion()

        'Revisa la paginación
        IniciaPaginacion(Me.lblUsuario.Text, Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)

        'Revisa el valor para saber si pagina o no
        If Me.chkPaginacion.Checked = False Then
            ' AllowPaging follows the checkbox after the user's saved preference has been applied
            ' to it.
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The search combo is filled before the saved search is restored so its field can be selected.
    ''' If filling fails, neither search nor paging is restored.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        'Instancia al objeto de la clase
        Dim _ConfiguracionProductoIngreso As New ConfiguracionProductoIngreso_Class

        'Llena combo de busqueda
        _ConfiguracionProductoIngreso.ComboBusqueda(Me.ddlBusqueda)

        'Pregunta si hubo error
        If _ConfiguracionProductoIngreso.Err Then

            'Enseña el error
            DisplayError(Me, _ConfiguracionProductoIngreso.ErrorStr, False)
        Else

            'Revisa la búsqueda
            IniciaBusqueda(Me.lblUsuario.Text, Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)

            'Revisa la paginación
            InicializaPaginacion()
        End If

        'Limpia memoria
        _ConfiguracionProductoIngreso = Nothing
    End Sub

    Private Sub ValidaPermisos()

        'Declara e instancia la clase
        Dim _SeguridadRoles As New Seguridad_Class

        'Elimina la cookie del request
        If Page.IsPostBack Then
            ' The cookie is removed only on postbacks.
            _SeguridadRoles.EliminaCookie(Page)
        End If

        'Valida el acceso
        If Not _SeguridadRoles.Valida(User.Identity.Name, Session("Rol"), 1, 5, 219) Then

            'No tiene acceso
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else

            'Habilita el botón de altas
            Me.cmdAlta.Visible = _SeguridadRoles.Valida(User.Identity.Name, Session("Rol"), 1, 5, 219, Seguridad_Class.TipoPermiso.Alta)
        End If

        'Limpia memoria
        _SeguridadRoles = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request, postbacks included, before any event handler runs.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Valida los permisos
        ValidaPermisos()

        'Si es la primera vez que se carga la página...
        If Not IsPostBack Then

            ' The user name is the key for the saved search and paging settings, so it must be set
            ' before the fields are restored.
            Me.lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            ' This runs after IniciaCamposGrid so the first load uses the restored search and
            ' paging.
            refreshGrid()

        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        'Ordenamiento columnas grid
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        'Revisa y guarda búsqueda
        If EscribeBusqueda(Me.lblUsuario.Text, Request.Url.AbsolutePath.ToString, Me.ddlBusqueda.SelectedValue, Me.txtBusqueda.Text) Then
            ' The grid reloads only when the search was saved.
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        'Controla los datos a visualizar según la página en la que estemos
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        ' This reloads with the last column sort, so any column sort chosen before is kept when
        ' changing page.
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Habilita/Deshabilita paginación dependiendo si se hizo o no búsqueda
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Like other reloads, this also keeps the last column sort.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        'Habilita/Deshabilita paginación
        If Me.chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If

        'Si está check, recarga datos
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        'Evento (Suma de registros)
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' Items holds only the rows bound to the current page, so with paging on this is
                ' the page's count, not the total.
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString()
        End Select
    End Sub
End Class
