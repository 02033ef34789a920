Public Class mon_MonitoreoConjuntoDet
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These values are kept as text in txtTipo between postbacks.
    ''' </summary>
    Private Enum Tipo
        TransConjunto = 0
        HistTransConjunto = 1
    End Enum

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub GridHistorico(ByVal _HistTransConjunto As HistTransConjunto_Class)

        '	Selecciona los registros
        _HistTransConjunto.IDConjunto = txtIDConjunto.Text.Trim
        Dim oDataSet As DataSet = _HistTransConjunto.Selecciona
        If _HistTransConjunto.Err Then
            '	Indica el error
            Common_Class.DisplayError(Me, _HistTransConjunto.ErrorStr, False)
        Else
            '	Asigna el datagrid al dataview

            DGDatos.DataSource = oDataSet
            ' DataBind throws if CurrentPageIndex is past the last page, for example after a
            ' paging toggle or fewer rows. The Catch falls back to page 0.
            Try

                '	Habilita el control de paginación de acuerdo a lo solicitado por el usuario
                chkPaginacion.Enabled = True

                '	Despliega los productos en el DataGrid
                DGDatos.DataBind()
            Catch ex As Exception
                'Retorna a la Primer paginación
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                '	Escribe el numero de registros que cumplen la condición de búsqueda
                If DGDatos.Items.Count > 0 Then
                    ' The user's paging choice is saved per user and page path, and only when rows
                    ' are shown.
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        ' Binding has already built the grid items, so the DataSet is no longer needed.
        If Not (oDataSet Is Nothing) Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If
    End Sub

    Private Sub Historico()

        '	Instancia la clase de acceso a datos en caso que no se haya hecho
        Dim _HistTransConjunto As New HistTransConjunto_Class

        '	Obtiene el campo de ordenamiento
        _HistTransConjunto.CampoOrdena = "HTC.IDConjunto"
        lblSort.Text = "IDConjunto"
        _HistTransConjunto.TipoOrdena = "ASC"

        '	Selecciona los registros
        GridHistorico(_HistTransConjunto)
        '	Termina el Procedmiento
        _HistTransConjunto = Nothing
    End Sub

    Private Sub Historico(ByVal _CampoOrdena As String)

        '	Instancia la clase de acceso a datos en caso que no se haya hecho

        Dim _HistTransConjunto As New HistTransConjunto_Class

        '	Obtiene el campo de ordenamiento
        Select Case _CampoOrdena
            Case "IDConjunto"
                _HistTransConjunto.CampoOrdena = "HTC.IDConjunto"
            Case "IDTipoTransaccion"
                _HistTransConjunto.CampoOrdena = "HTC.IDTipoTransaccion"
            Case "IDProducto"
                _HistTransConjunto.CampoOrdena = "HTC.IDProducto"
            Case "IDUbicacion"
                _HistTransConjunto.CampoOrdena = "HTC.IDUbicacion"
            Case Else
                _HistTransConjunto.CampoOrdena = _CampoOrdena
        End Select

        '	Obtiene el tipo de ordenamiento
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _HistTransConjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _HistTransConjunto.TipoOrdena = "ASC"
        End If

        '	Selecciona los registros
        GridHistorico(_HistTransConjunto)

        '	Termina el Procedmiento
        _HistTransConjunto = Nothing
    End Sub

    Private Sub Grid(ByVal _TransConjunto As TransConjunto_Class)

        '	Selecciona los registros
        _TransConjunto.IDConjunto = txtIDConjunto.Text.Trim
        Dim oDataSet As DataSet = _TransConjunto.Selecciona
        If _TransConjunto.Err Then
            '	Indica el error
            Common_Class.DisplayError(Me, _TransConjunto.ErrorStr, False)
        Else
            '	Asigna el datagrid al dataview

            DGDatos.DataSource = oDataSet
            ' DataBind throws if CurrentPageIndex is past the last page, for example after a
            ' paging toggle or fewer rows. The Catch falls back to page 0.
            Try

                '	Habilita el control de paginación de acuerdo a lo solicitado por el usuario
                chkPaginacion.Enabled = True

                '	Despliega los productos en el DataGrid
                DGDatos.DataBind()
            Catch ex As Exception
                'Retorna a la Primer paginación
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                '	Escribe el numero de registros que cumplen la condición de búsqueda
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        ' Binding has already built the grid items, so the DataSet is no longer needed.
        If Not (oDataSet Is Nothing) Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If


    End Sub

    Private Sub Transaccion()

        '	Instancia la clase de acceso a datos en caso que no se haya hecho
        Dim _TransConjunto As New TransConjunto_Class

        '	Obtiene el campo de ordenamiento
        _TransConjunto.CampoOrdena = "TC.IDConjunto"
        lblSort.Text = "IDConjunto"
        _TransConjunto.TipoOrdena = "ASC"

        '	Selecciona los registros
        Grid(_TransConjunto)
        '	Termina el Procedmiento
        _TransConjunto = Nothing
    End Sub

    Private Sub Transaccion(ByVal _CampoOrdena As String)

        '	Instancia la clase de acceso a datos en caso que no se haya hecho

        Dim _TransConjunto As New TransConjunto_Class

        '	Obtiene el campo de ordenamiento
        Select Case _CampoOrdena
            Case "IDConjunto"
                _TransConjunto.CampoOrdena = "TC.IDConjunto"
            Case "IDTipoTransaccion"
                _TransConjunto.CampoOrdena = "TC.IDTipoTransaccion"
            Case "IDProducto"
                _TransConjunto.CampoOrdena = "TC.IDProducto"
            Case "IDUbicacion"
                _TransConjunto.CampoOrdena = "TC.IDUbicacion"
            Case Else
                _TransConjunto.CampoOrdena = _CampoOrdena
        End Select

        '	Obtiene el tipo de ordenamiento
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _TransConjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _TransConjunto.TipoOrdena = "ASC"
        End If

        '	Selecciona los registros
        Grid(_TransConjunto)

        '	Termina el Procedmiento
        _TransConjunto = Nothing
    End Sub

    Private Sub refreshGrid()
        ' txtTipo holds "0" or "1" from Inicializa, so CInt fails if it is ever blank. Any value
        ' other than 0 shows the history.
        ViewState.Remove("CampoOrdena")
        If CInt(txtTipo.Text) = Tipo.TransConjunto Then Transaccion() Else Historico()
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        ViewState("CampoOrdena") = _CampoOrdena
        If CInt(txtTipo.Text) = Tipo.TransConjunto Then Transaccion(_CampoOrdena) Else Historico(_CampoOrdena)
    End Sub

    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub Inicializa()

        '	Instancia la clase de variables persistentes en caso que no se haya hecho
        Dim oVariablesPC As New VariablesPC_Class

        'Recupera los datos del pallet

        Dim _Conjunto As New Conjunto_Class
        Dim _HistTransConjunto As New HistTransConjunto_Class

        _Conjunto.IDConjunto = Me.Page.Request.QueryString.Get("IDConjunto")
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        ' A set found among current sets shows transactions. Otherwise its first historical
        ' transaction supplies the warehouse and company. If neither is found, both IDs stay
        ' empty.
        If _Conjunto.Err = False Then
            txtIDBodega.Text = _Conjunto.IDBodega
            txtIDCompania.Text = _Conjunto.IDCompania
            ' The enum becomes its numeric text, which refreshGrid reads back with CInt.
            txtTipo.Text = Tipo.TransConjunto

        Else
            txtTipo.Text = Tipo.HistTransConjunto

            _HistTransConjunto.IDConjunto = Me.Page.Request.QueryString.Get("IDConjunto")
            _HistTransConjunto.SeleccionaProceso(HistTransConjunto_Class.OpcionConsulta.SeleccionaPrimeraTransaccion)

            If _HistTransConjunto.Err = False Then
                txtIDBodega.Text = _HistTransConjunto.IDBodega
                txtIDCompania.Text = _HistTransConjunto.IDCompania

            End If

        End If

        ' AllowPaging must be set before the first bind in refreshGrid.
        InicializaPaginacion()

        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)
        txtIDConjunto.Text = Me.Page.Request.QueryString.Get("IDConjunto")
        txtUrl.Text = Me.Page.Request.QueryString.Get("Url")
        _Conjunto = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class
        If Me.Page.IsPostBack Then oSeguridad.EliminaCookie(Me.Page)
        If oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 4, 44) = False Then
            ' Redirect ends the response, so the rest of the page does not run for denied users.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This runs on every request, postbacks included, before any data is loaded.
        ValidaPermisos()

        ' On postbacks the text boxes keep their values, and the grid is rebound only by the event
        ' handlers.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
            refreshGrid()




            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)


        End If


    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        '	Cambia la página del datagrid
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' This reloads with the column sort last chosen, keeping its direction, or with the
        ' default IDConjunto ascending sort when no column was chosen.
        Dim _CampoOrdena As String = CType(ViewState("CampoOrdena"), String)
        If _CampoOrdena Is Nothing Then
            refreshGrid()
        Else
            If lblSort.Text = _CampoOrdena Then lblSort.Text = Nothing Else lblSort.Text = _CampoOrdena
            refreshGrid(_CampoOrdena)
        End If
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                '   Actualizacion de la columna 2 y 3 del footer
                e.Item.Cells(1).Text = "Registros:"
                ' The footer is bound after the rows, so this counts only the rows on the current
                ' page when paging is on.
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        ' A page index kept from before may be out of range once paging changes, and Grid and
        ' GridHistorico handle that.
        refreshGrid()
    End Sub
End Class
