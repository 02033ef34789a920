''' <summary>
''' Shows one warehouse location's inventory count records in a DataGrid, filtered by an inventory
''' state, with column sorting and optional paging. Page_Load checks permissions on every request.
''' On the first request only, Inicializa gathers the ids, resolves their names and the location,
''' and refreshGrid binds the grid. The ids then travel in the page's text boxes and a header-click
''' sort is kept in ViewState, so later sorts, page changes and the paging checkbox rebind from
''' those without reading the sources again. After any bind that yields rows, the ids and the paging
''' choice are written back per user under this page's path.
''' </summary>
Public Class inv_DetalleConjunto
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each count state n from 1 to 4 pairs with an in-progress state n+4; Inicializa relies on
    ''' that pairing when it builds the filter list. There is no member with value 9.
    ''' </summary>
    Enum EstadoInventario
        Todas = 0
        PrimerConteo = 1
        SegundoConteo = 2
        TercerConteo = 3
        CuartoConteo = 4
        PrimerConteoEnProceso = 5
        SegundoConteoEnProceso = 6
        TercerConteoEnProceso = 7
        CuartoConteoEnProceso = 8
        Inventariada = 10
        EnProcesoAjuste = 11
        Ajustada = 12
    End Enum

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' These text boxes keep the ids across postbacks through their posted values, so the handlers
    ''' can rebind without calling Inicializa again.
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoInventario As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds the comma-separated state list from Inicializa, passed trimmed to the query by both
    ''' refreshGrid overloads.
    ''' </summary>
    Protected WithEvents txtListaEstadoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the raw sort expression of the last ascending header sort; the sorting overload of
    ''' refreshGrid compares against it to toggle the direction.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set once from the signed-in name; every per-user read and write of stored values is keyed on
    ''' this label's text.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdReporte As System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' Filled by InicializaUbicacion; IDNave through IDLado are also saved by EscribeValores.
    ''' </summary>
    Protected WithEvents txtCapacidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosY As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosX As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox


    ''' <summary>
    ''' Shows or hides result columns by state, and must run before each DataBind so the layout
    ''' matches the query that refreshGrid picked.
    ''' </summary>
    Private Sub vistaGrid(ByVal iEstadoInventario As Integer)
        Dim iCiclo As Integer

        ' Resetting columns 10 to 13 first stops columns hidden for an earlier state from staying
        ' hidden; column 8 is not reset here.
        For iCiclo = 10 To 13
            DGDatos.Columns(iCiclo).Visible = True
        Next

        ' Each later count shows one more of columns 11 to 13. For example, SegundoConteo hides 8,
        ' 12 and 13, leaving 10 and 11 visible. States 0, 10, 12 and -1 hide nothing after the
        ' reset.
        Select Case iEstadoInventario
            Case EstadoInventario.PrimerConteo
                DGDatos.Columns(8).Visible = False
                DGDatos.Columns(11).Visible = False
                DGDatos.Columns(12).Visible = False
                DGDatos.Columns(13).Visible = False
            Case EstadoInventario.SegundoConteo
                DGDatos.Columns(8).Visible = False
                DGDatos.Columns(12).Visible = False
                DGDatos.Columns(13).Visible = False
            Case EstadoInventario.TercerConteo
                DGDatos.Columns(8).Visible = False
                DGDatos.Columns(13).Visible = False
            Case EstadoInventario.CuartoConteo
                DGDatos.Columns(8).Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Saves the current ids for this user, each keyed as this page's path plus a suffix such as
    ''' ".IDBodega". It is called only after a bind that produced rows.
    ''' </summary>
    Private Sub EscribeValores()
        'SE ESCRIBEN EN LA TABLA DE USUARIOPC EN LA CARPETA DE ROAMING Y EN EL SERVER SQL
        Dim VariablesPC As New VariablesPC_Class
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDBodega", txtIDBodega.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDCompania", txtIDCompania.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDEstadoInventario", txtIDEstadoInventario.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDUbicacion", txtIDUbicacion.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDNave", txtIDNave.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDArea", txtIDArea.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDSector", txtIDSector.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDPasillo", txtIDPasillo.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDLado", txtIDLado.Text)


        ' Err is checked once, after all nine writes, so one message covers any failed write.
        If VariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub


    ''' <summary>
    ''' Rebinds the grid with the sort kept in ViewState, or the default set-and-count order when no
    ''' header has been clicked. Page changes and the paging checkbox use this overload.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oRs As DataSet
        Dim oCuentaInventario As New CuentaInventario_Class

        'Llena el grid dependiendo de la opcion que 
        'regresa el sitio de donde se ligo.
        'Se ocupo el estado SinContar(0)
        'para identificar todos los estados.
        oCuentaInventario.CampoOrdena = "CI.IDConjunto, CI.NumeroConteo"
        ' lblSort takes the default only while no header sort exists, so a header whose sort
        ' expression equals the default sorts descending on its first click.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oCuentaInventario.CampoOrdena
        oCuentaInventario.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oCuentaInventario.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oCuentaInventario.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' CLng throws if the warehouse or location text is empty or not numeric, so Inicializa
        ' must have filled them.
        oCuentaInventario.IDBodega = CLng(txtIDBodega.Text)
        oCuentaInventario.ListaEstadoInventario = txtListaEstadoInventario.Text.Trim
        oCuentaInventario.IDUbicacion = CLng(txtIDUbicacion.Text)

        ' States 0, 4, 10 and 12 all use the fourth-count query; 1 to 3 use their own. Any other
        ' value, including the -1 set for an absent state, runs no query and leaves oRs as
        ' Nothing.
        Select Case CInt(txtIDEstadoInventario.Text)
            Case 0
                oRs = oCuentaInventario.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo4)
            Case 1
                oRs = oCuentaInventario.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo1)
            Case 2
                oRs = oCuentaInventario.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo2)
            Case 3
                oRs = oCuentaInventario.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo3)
            Case 4
                oRs = oCuentaInventario.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo4)
            Case 10
                oRs = oCuentaInventario.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo4)
            Case 12
                oRs = oCuentaInventario.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo4)
        End Select

        If oCuentaInventario.Err Then
            Common_Class.DisplayError(Me, oCuentaInventario.ErrorStr, False)
        Else
            DGDatos.DataSource = oRs
            Try
                'Habilita la paginacion
                chkPaginacion.Enabled = True

                vistaGrid(CInt(txtIDEstadoInventario.Text))
                DGDatos.DataBind()
            Catch ex As Exception
                ' DataBind fails when CurrentPageIndex is beyond the pages of a smaller result, so
                ' the bind is retried from the first page.
                DGDatos.CurrentPageIndex = 0
                vistaGrid(CInt(txtIDEstadoInventario.Text))
                DGDatos.DataBind()
            Finally
                ' Runs whether or not a bind failed: with rows it saves the ids and the paging
                ' choice, otherwise it binds the grid to nothing. An exception from the retry
                ' still propagates after this.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oCuentaInventario = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by a clicked header, toggling the direction, and stores the field and direction in
    ''' ViewState for the parameterless overload. The query and bind steps match that overload.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oRs As DataSet
        Dim oCuentaInventario As New CuentaInventario_Class

        'Llena el grid dependiendo de la opcion que 
        'regresa el sitio de donde se ligo.
        'Se ocupo el estado SinContar(0)
        'para identificar todos los estados.

        Select Case _CampoOrdena
            ' Only these two expressions get the CI. prefix; any other expression goes to the
            ' query unchanged.
            Case "IDProducto"
                oCuentaInventario.CampoOrdena = "CI.IDProducto"
            Case "IDEstadoCalidad"
                oCuentaInventario.CampoOrdena = "CI.IDEstadoCalidad"
            Case Else
                oCuentaInventario.CampoOrdena = _CampoOrdena
        End Select

        ' Compares the raw expression, not the prefixed field. For example, clicking IDProducto
        ' sorts ascending and stores it; a second click sorts descending and clears lblSort; a
        ' third sorts ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oCuentaInventario.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oCuentaInventario.TipoOrdena = "ASC"
        End If
        ' The prefixed field is what is stored, so page changes reuse the exact field and
        ' direction of the last header sort.
        ViewState("CampoOrdena") = oCuentaInventario.CampoOrdena
        ViewState("TipoOrdena") = oCuentaInventario.TipoOrdena

        oCuentaInventario.IDBodega = CLng(txtIDBodega.Text)
        oCuentaInventario.ListaEstadoInventario = txtListaEstadoInventario.Text.Trim
        oCuentaInventario.IDUbicacion = CLng(txtIDUbicacion.Text)

        Select Case CInt(txtIDEstadoInventario.Text)
            Case 0
                oRs = oCuentaInventario.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo4)
            Case 1
                oRs = oCuentaInventario.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo1)
            Case 2
                oRs = oCuentaInventario.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo2)
            Case 3
                oRs = oCuentaInventario.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo3)
            Case 4
                oRs = oCuentaInventario.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo4)
            Case 10
                oRs = oCuentaInventario.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo4)
            Case 12
                oRs = oCuentaInventario.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo4)
        End Select

        If oCuentaInventario.Err Then
            Common_Class.DisplayError(Me, oCuentaInventario.ErrorStr, False)
        Else
            DGDatos.DataSource = oRs
            Try

                'Habilita la paginacion
                chkPaginacion.Enabled = True

                vistaGrid(CInt(txtIDEstadoInventario.Text))
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                vistaGrid(CInt(txtIDEstadoInventario.Text))
                DGDatos.DataBind()
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oCuentaInventario = Nothing
    End Sub

    ''' <summary>
    ''' Loads the location's details by warehouse and location id into the location text boxes. Both
    ''' ids must be numeric.
    ''' </summary>
    Private Sub InicializaUbicacion()
        Dim oUbicacion As New Ubicacion_Class

        oUbicacion.IDBodega = CLng(txtIDBodega.Text)
        oUbicacion.IDUbicacion = CLng(txtIDUbicacion.Text)
        oUbicacion.SeleccionaProceso()
        If oUbicacion.Err Then
            Common_Class.DisplayError(Me, oUbicacion.ErrorStr, False)
        Else
            'Datos del Almacenaje
            txtIDNave.Text = oUbicacion.IDNave
            txtIDArea.Text = oUbicacion.IDArea
            txtIDSector.Text = oUbicacion.IDSector
            txtIDPasillo.Text = oUbicacion.IDPasillo
            txtIDLado.Text = oUbicacion.IDLado
            txtPosX.Text = oUbicacion.PosX
            txtPosY.Text = oUbicacion.PosY
            txtCapacidad.Text = oUbicacion.Capacidad
        End If

        oUbicacion = Nothing
    End Sub

    ''' <summary>
    ''' Warehouse and company come from the values this user stored under another page's path, while
    ''' state and location come from the query string.
    ''' </summary>
    Private Sub ObtieneValores()
        'DE LA TABLA DE USUARIOPC EN LA CARPETA DE ROAMING Y EN EL SERVER SQL
        Dim VariablesPC As New VariablesPC_Class


        txtIDBodega.Text = VariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Inventario/inv_MonitoreoInventario.aspx.IDBodega")
        txtIDCompania.Text = VariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Inventario/inv_MonitoreoInventario.aspx.IDCompania")
        ' A missing query-string key leaves the text empty; Inicializa turns an empty state into
        ' -1.
        txtIDEstadoInventario.Text = Me.Page.Request.QueryString.Get("IDEstadoInventario")
        txtIDUbicacion.Text = Me.Page.Request.QueryString.Get("IDUbicacion")

        VariablesPC = Nothing

    End Sub

    ''' <summary>
    ''' AllowPaging follows the checkbox as it stands after IniciaPaginacion, whose arguments are
    ''' the user and this page's path.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Order matters: paging is set before any bind, the ids are read before names are resolved,
    ''' and the location is loaded last because it needs both the warehouse and location ids.
    ''' </summary>
    Private Sub Inicializa()
        InicializaPaginacion()

        ObtieneValores()

        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)
        ' CDbl throws on non-numeric text. A negative state also falls to the last branch, which
        ' names it "Sin contar" but keeps its text.
        If txtIDEstadoInventario.Text <> Nothing AndAlso CDbl(txtIDEstadoInventario.Text) > 0 Then
            txtNombreEstadoInventario.Text = EntidadC_Class.readIndex(CInt(txtIDEstadoInventario.Text), EntidadC_Class.Entidad.EstadoInventario)
        ElseIf txtIDEstadoInventario.Text <> Nothing AndAlso CDbl(txtIDEstadoInventario.Text) = 0 Then
            txtNombreEstadoInventario.Text = "Todos los estados"
        Else
            ' With -1 no filter case matches and refreshGrid runs no query, so the grid stays
            ' empty.
            txtNombreEstadoInventario.Text = "Sin contar"
            If txtIDEstadoInventario.Text = Nothing Then txtIDEstadoInventario.Text = "-1"
        End If

        ' Builds the comma-separated state filter. For example, SegundoConteo gives "2,6",
        ' Ajustada gives "11,12", and Todas leaves it empty. States 5 to 8 and 11 match no case and
        ' leave the list unchanged.
        Select Case CInt(txtIDEstadoInventario.Text)
            Case EstadoInventario.Todas
                txtListaEstadoInventario.Text = Nothing

            Case EstadoInventario.PrimerConteo
                txtListaEstadoInventario.Text = EstadoInventario.PrimerConteo & "," & EstadoInventario.PrimerConteoEnProceso
            Case EstadoInventario.SegundoConteo
                txtListaEstadoInventario.Text = EstadoInventario.SegundoConteo & "," & EstadoInventario.SegundoConteoEnProceso
            Case EstadoInventario.TercerConteo
                txtListaEstadoInventario.Text = EstadoInventario.TercerConteo & "," & EstadoInventario.TercerConteoEnProceso
            Case EstadoInventario.CuartoConteo
                txtListaEstadoInventario.Text = EstadoInventario.CuartoConteo & "," & EstadoInventario.CuartoConteoEnProceso

            Case EstadoInventario.Inventariada
                txtListaEstadoInventario.Text = CStr(EstadoInventario.Inventariada)
            Case EstadoInventario.Ajustada
                txtListaEstadoInventario.Text = EstadoInventario.EnProcesoAjuste & "," & EstadoInventario.Ajustada
        End Select

        ' InicializaUbicacion fills IDNave through IDLado, which EscribeValores later saves.
        InicializaUbicacion()
    End Sub

    ''' <summary>
    ''' Redirects to the invalid-access page unless Valida accepts the user, the session role and
    ''' the fixed arguments shown. A missing role converts to 0 through CInt.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad_Class As New Seguridad_Class

        ' On a postback the cookie is removed through EliminaCookie before validation; on a first
        ' request it is left in place.
        If Me.Page.IsPostBack Then
            oSeguridad_Class.EliminaCookie(Me.Page)
        End If

        ' Response.Redirect ends the response, so Page_Load does not go on to initialise or bind
        ' for a rejected user.
        If Not oSeguridad_Class.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 38) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        oSeguridad_Class = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request. Only the first request initialises and binds;
    ''' postbacks rely on the text boxes and on ViewState, and the event handlers do their own
    ''' rebinding.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        ValidaPermisos()

        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' The grid is rebound with the last column sort, so a column sort chosen earlier is kept
        ' across page changes.
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Writes a row count into the footer's first two cells when the footer is shown.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is built after the item rows, so this count is the rows on the
                ' current page, not the full result, while paging is on.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Switching paging rebinds straight away. If the current page index no longer fits,
    ''' refreshGrid retries from the first page, and the new choice is saved only when rows come
    ''' back.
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
