' Code-behind for a detail page that shows the picking records of one master label and lets the
' user take that label to the dock or register it as loaded on the truck. Warehouse, dock,
' shipment and label arrive on the query string and the company from session; Inicializa copies
' them into text boxes that every later query reads. Each grid refresh first disables both action
' buttons, and ItemDataBound re-enables them from each row's status. The two private error fields
' carry the result of ValidaLlevaAnden back to the LlevaAnden loop. Every handler goes through
' AplicaFiltro, which keeps the sort chosen earlier in ViewState.
Option Strict Off
#Region "Imports"
Imports System.Configuration
Imports System.Web.UI.WebControls
#End Region

Partial Class mon_MonitoreoCargaEtiquetaMaestraDet
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Error flag shared between ValidaLlevaAnden and LlevaAnden; it starts False on each request
    ''' because a new page instance is created per request.
    ''' </summary>
    Private _Err As Boolean
    ''' <summary>
    ''' Message that goes with _Err; LlevaAnden shows it when the loop stops.
    ''' </summary>
    Private _ErrStr As String

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    'Este llamado requiere que el usuario este firmado en el surtido del embarque, de otra manera no funciona. De hecho sale si el usario no tiene un embarque en proceso de surtido
    Private Sub RegistraCarga()
        ' The label is first checked against the user's dock, and the load is registered only if
        ' that check passes.
        Dim oCarga As New CargaCamion_Class

        Dim _IDBodega As Long = CType(txtIDBodega.Text, Long)
        ' The user id passed to RegistraCargaEtiqueta is read from the session "Rol" value.
        Dim _IDUsuario As Long = CType(Session("Rol"), Integer)
        Dim _EtiquetaMaestra As String = txtEtiquetaMaestra.Text
        Dim _IDAnden As Long = CType(txtIDAnden.Text, Long)
        Dim _IDCompania As Long = CType(txtIDCompania.Text, Long)

        'Se usa la validación de etiqueta con id de anden pues la etiqueta debe estar en el anden del usuario
        If oCarga.ValidaEtiqueta(_IDBodega, _IDAnden, _EtiquetaMaestra, Nothing) Then
            ' On success the grid is rebound, so row statuses and button states reflect the new
            ' load; on either failure the message comes from oCarga.ErrorStr.
            oCarga.RegistraCargaEtiqueta(_EtiquetaMaestra, Me.User.Identity.Name, _IDBodega, _IDCompania, _IDUsuario)
            If Not oCarga.Err Then
                Common_Class.DisplayMsg(Me, "Registro carga etiqueta", "Registro de carga de etiqueta maestra con exito", False)
                AplicaFiltro()
            Else
                Common_Class.DisplayError(Me, oCarga.ErrorStr, False)
            End If
        Else
            Common_Class.DisplayError(Me, oCarga.ErrorStr, False)
        End If

        oCarga = Nothing
    End Sub

    ''' <summary>
    ''' Counts the RF variables of this user named "IDEmbarque" whose value is the given shipment. A
    ''' count of zero clears the error fields; any other count, or a failed count, sets _Err so
    ''' LlevaAnden stops.
    ''' </summary>
    Private Sub ValidaLlevaAnden(ByVal _IDUsuario As String, ByVal _IDEmbarque As String)
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Return As Long

        _VariablesRF.IDUsuario = _IDUsuario
        _VariablesRF.NombreVariable = "IDEmbarque"
        _VariablesRF.Valor = _IDEmbarque
        _Return = _VariablesRF.CuentaPorCondicion(VariablesRF_Class.OpcionCuenta.CuentaPorLlave)

        If Not _VariablesRF.Err Then
            If _Return = 0 Then
                _Err = False
                _ErrStr = Nothing
            Else
                _Err = True
                _ErrStr = "El usuario " & _IDUsuario & " se encuentra firmado en el surtido del embarque " & _IDEmbarque
            End If
        Else
            _Err = True
            _ErrStr = _VariablesRF.ErrorStr
        End If

        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Moves every picking record of the label that is waiting for the dock, one call per
    ''' user/equipment pair, and shows one summary message at the end.
    ''' </summary>
    Private Sub LlevaAnden()
        Dim _RegistroSurtido As New RegistroSurtido_Class
        Dim _ColaTarea As New ColaTarea_Class
        Dim _DsRegistroSurtido As DataSet
        Dim _DtRegistroSurtido As DataTable
        Dim _Row As DataRow
        Dim _Con As Integer = 0
        Dim _IDUsuario As String
        Dim _IDEquipo As Integer

        Dim _IDBodega As Long = CType(txtIDBodega.Text, Long)
        Dim _EtiquetaMaestra As String = txtEtiquetaMaestra.Text.Trim

        'Recupera los registros de surtido por etiqueta maestra
        _RegistroSurtido.EtiquetaMaestra = _EtiquetaMaestra
        ' Sorting by user then equipment keeps the rows of each pair adjacent, which lets the loop
        ' detect a new pair by comparing it with the previous row.
        _RegistroSurtido.CampoOrdena = "IDUsuario, IDEquipo"
        _RegistroSurtido.TipoOrdena = "ASC"
        _DsRegistroSurtido = _RegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.PorUbicarEnAnden)
        If Not _RegistroSurtido.Err Then
            _DtRegistroSurtido = _DsRegistroSurtido.Tables(0)
            If _DtRegistroSurtido.Rows.Count > 0 Then
                ' _Con follows the For Each position, so Rows(_Con) is always the current row.
                For Each _Row In _DtRegistroSurtido.Rows
                    Dim _IDUsuarioTemp As String = _DtRegistroSurtido.Rows(_Con).Item("IDUsuario")
                    Dim _IDEquipoTemp As Integer = _DtRegistroSurtido.Rows(_Con).Item("IDEquipo")
                    Dim _IDUbicacionDestinoTemp As Long = _DtRegistroSurtido.Rows(_Con).Item("IDUbicacionDestino")
                    Dim _IDAndenTemp As Integer = _DtRegistroSurtido.Rows(_Con).Item("IDAnden")
                    Dim _IDEmbarqueTemp As String = _DtRegistroSurtido.Rows(_Con).Item("IDEmbarque")

                    ''Ciclo donde varia el usuario/equipo
                    If _IDUsuarioTemp <> _IDUsuario Or _IDEquipoTemp <> _IDEquipo Then

                        'Valida que el usuario no se encuentre firmado en proceso de surtido
                        ValidaLlevaAnden(_IDUsuarioTemp, _IDEmbarqueTemp)
                        ' Stopping here leaves the pairs placed earlier in this loop already
                        ' moved; only later pairs are skipped.
                        If _Err Then
                            Exit For
                        End If

                        Dim _IDLineaTarea As Integer = -1
                        ' _IDLineaTarea is set to -1 before each call.
                        _ColaTarea.UbicaSurtidoEnAnden(_IDUsuarioTemp, _IDEquipoTemp, _IDBodega, _IDUbicacionDestinoTemp, _IDAndenTemp, _EtiquetaMaestra, _IDLineaTarea)
                        If Not _ColaTarea.Err Then
                            _Err = False
                            _ErrStr = Nothing
                        Else
                            _Err = _ColaTarea.Err
                            _ErrStr = _ColaTarea.ErrorStr
                            Exit For
                        End If
                    End If

                    _IDUsuario = _IDUsuarioTemp
                    _IDEquipo = _IDEquipoTemp
                    _Con = _Con + 1
                Next

                ' With zero rows nothing is placed and no message appears at all.
                If Not _Err Then
                    Common_Class.DisplayMsg(Me, "Llevar al anden la etiqueta maestra", "Etiqueta maestra llevada al anden completado con exito", False)
                    AplicaFiltro()
                Else
                    Common_Class.DisplayError(Me, _ErrStr, False)
                End If
            End If
        Else
            Common_Class.DisplayError(Me, _RegistroSurtido.ErrorStr, False)
        End If

        _ColaTarea = Nothing
        _RegistroSurtido = Nothing

        If Not _DsRegistroSurtido Is Nothing Then
            _DsRegistroSurtido.Dispose()
            _DsRegistroSurtido = Nothing
        End If
        If Not _DtRegistroSurtido Is Nothing Then
            _DtRegistroSurtido.Dispose()
            _DtRegistroSurtido = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rebinds the grid with the sort saved in ViewState, or with company and product ascending
    ''' when no column sort has been chosen yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _RegistroSurtido As New RegistroSurtido_Class

        ' Disabling both buttons before binding is required, because ItemDataBound only ever
        ' enables them. Without this, a state left from an earlier render would remain.
        cmdLlevarAnden.Disabled = True
        cmdRegistraCarga.Disabled = True

        _RegistroSurtido.CampoOrdena = "RS.IDCompania, RS.IDProducto"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _RegistroSurtido.CampoOrdena
        _RegistroSurtido.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _RegistroSurtido.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _RegistroSurtido.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        _RegistroSurtido.EtiquetaMaestra = txtEtiquetaMaestra.Text.Trim
        ' The status filter is applied only when its text box has a value.
        If txtIDEstadoRegistroSurtido.Text <> Nothing Then _RegistroSurtido.IDEstadoRegistroSurtido = CType(txtIDEstadoRegistroSurtido.Text.Trim, Integer)

        Dim _DsRegistroSurtido As DataSet = _RegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.PorCargarCargandoCargadaUnaEtiquetaMaestra)
        If _RegistroSurtido.Err Then
            Common_Class.DisplayError(Me, _RegistroSurtido.ErrorStr, False)
        Else
            DGDatos.DataSource = _DsRegistroSurtido
            ' If binding throws, for example because the saved page index is beyond the pages of a
            ' smaller result, the grid goes back to the first page and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        _RegistroSurtido = Nothing
        If Not _DsRegistroSurtido Is Nothing Then
            _DsRegistroSurtido.Dispose()
            _DsRegistroSurtido = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Column-header sort. Known grid names are mapped to their RS-prefixed columns, and any other
    ''' expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _RegistroSurtido As New RegistroSurtido_Class

        cmdLlevarAnden.Disabled = True
        cmdRegistraCarga.Disabled = True

        'Se pregunta si el campo por el cual se va a ordenar esta en la lista de campos conocidos, si
        'no es asi se ordena por el campo recibido
        Select Case _CampoOrdena
            Case "IDProducto"
                _RegistroSurtido.CampoOrdena = "RS.IDProducto"
            Case "IDUsuario"
                _RegistroSurtido.CampoOrdena = "RS.IDUsuario"
            Case "IDEquipo"
                _RegistroSurtido.CampoOrdena = "RS.IDEquipo"
            Case "IDEstadoRegistroSurtido"
                _RegistroSurtido.CampoOrdena = "RS.IDEstadoRegistroSurtido"
            Case Else
                _RegistroSurtido.CampoOrdena = _CampoOrdena
        End Select

        'Si el input en donde se almacena la columna por la cual se ordena es la misma, 
        'solamente se voltea la dirección
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _RegistroSurtido.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _RegistroSurtido.TipoOrdena = "ASC"
        End If
        ' Saved so that refreshGrid without arguments (paging, filter, actions) keeps this column
        ' and direction.
        ViewState("CampoOrdena") = _RegistroSurtido.CampoOrdena
        ViewState("TipoOrdena") = _RegistroSurtido.TipoOrdena

        _RegistroSurtido.EtiquetaMaestra = txtEtiquetaMaestra.Text.Trim
        If txtIDEstadoRegistroSurtido.Text <> Nothing Then _RegistroSurtido.IDEstadoRegistroSurtido = CType(txtIDEstadoRegistroSurtido.Text.Trim, Integer)

        Dim _DsRegistroSurtido As DataSet = _RegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.PorCargarCargandoCargadaUnaEtiquetaMaestra)
        If _RegistroSurtido.Err Then
            Common_Class.DisplayError(Me, _RegistroSurtido.ErrorStr, False)
        Else
            DGDatos.DataSource = _DsRegistroSurtido
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        _RegistroSurtido = Nothing
        If Not _DsRegistroSurtido Is Nothing Then
            _DsRegistroSurtido.Dispose()
            _DsRegistroSurtido = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Single entry point for rebinding. It also refreshes the status name shown next to the status
    ''' id filter.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        If txtIDEstadoRegistroSurtido.Text <> Nothing Then _
            txtNombreEstadoRegistroSurtido.Text = EntidadC_Class.readIndex(CType(txtIDEstadoRegistroSurtido.Text, Integer), EntidadC_Class.Entidad.EstadoRegistroSurtido)

        ' No sort field means the default refreshGrid, which also resets lblSort while no column sort was chosen.
        If _CampoOrdena = Nothing Then
            refreshGrid()
        Else
            refreshGrid(_CampoOrdena)
        End If
    End Sub
    ''' <summary>
    ''' Runs only on the first load. Later requests rely on the text boxes keeping these values
    ''' across postbacks.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        If Not txtIDBodega.Text = Nothing Then txtNombreBodega.Text = Bodega_Class.readIndex(CType(txtIDBodega.Text, Long))
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
        txtIDAnden.Text = Me.Page.Request.QueryString.Get("IDAnden")
        txtNombreAnden.Text = Anden_Class.readIndex(CType(txtIDBodega.Text, Long), CType(txtIDAnden.Text, Integer))
        txtIDEmbarque.Text = Me.Page.Request.QueryString.Get("IDEmbarque")
        txtIDDetalleEmbarque.Text = Me.Page.Request.QueryString.Get("IDDetalleEmbarque")
        txtEtiquetaMaestra.Text = Me.Page.Request.QueryString.Get("EtiquetaMaestra")

        ' And binds tighter than Or, so this reads: warehouse given, or dock given, or all of
        ' shipment, detail and label given.
        If Not txtIDBodega.Text = Nothing Or Not txtIDAnden.Text = Nothing Or _
        Not txtIDEmbarque.Text = Nothing And Not txtIDDetalleEmbarque.Text = Nothing And Not txtEtiquetaMaestra.Text = Nothing Then
            AplicaFiltro()
        End If
    End Sub
    ''' <summary>
    ''' Returns True when loading must be blocked: the label has documents of an output type listed
    ''' in the first value of the ListaDoctosNoCarga setting, or the count failed, in which case the
    ''' error is also shown.
    ''' </summary>
    Private Function ValidaListaDoctosNoCarga() As Boolean
        Dim _RegistroSurtido As New RegistroSurtido_Class
        Dim _ListaTipoSalida As String = CType((ConfigurationSettings.AppSettings.GetValues("ListaDoctosNoCarga").GetValue(0)), String)
        Dim _Return As Double

        ' The label comes from txtEtiquetaMaestra, the same value used to register the load.
        _RegistroSurtido.EtiquetaMaestra = txtEtiquetaMaestra.Text
        _RegistroSurtido.IDTipoSalida = _ListaTipoSalida
        _Return = _RegistroSurtido.CuentaPorCondicion(RegistroSurtido_Class.OpcionCuenta.CuentaPorDocumentosSalTipoSalida)
        If _RegistroSurtido.Err Then
            Common_Class.DisplayError(Me, _RegistroSurtido.ErrorStr, False)
            _RegistroSurtido = Nothing
            Return True
        End If

        If _Return > 0 Then
            _RegistroSurtido = Nothing
            Return True
        Else
            _RegistroSurtido = Nothing
            Return False
        End If
    End Function
    ''' <summary>
    ''' Runs on every request, before any other processing in Page_Load. On a postback EliminaCookie
    ''' runs first, and a failed Valida redirects to the invalid access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad_Class As New Seguridad_Class
        If Me.Page.IsPostBack Then
            _Seguridad_Class.EliminaCookie(Me.Page)
        End If
        If Not _Seguridad_Class.Valida(Me.User.Identity.Name, CType(Session("Rol"), Integer), 1, 4, 49) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        _Seguridad_Class = Nothing
    End Sub
    ''' <summary>
    ''' Permissions are checked before anything else. Text boxes and the grid are filled only on the
    ''' first load; postbacks rebind through their handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = Me.User.Identity.Name
            Inicializa()
        End If
    End Sub

    ''' <summary>
    ''' The sort expression is the column name from the grid, which refreshGrid(_CampoOrdena) maps
    ''' and toggles.
    ''' </summary>
    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub dgDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' AplicaFiltro is called with no sort field, so paging keeps the last column sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Cell 7 is read as the record status. Any row with 1 enables taking the label to the dock,
    ''' and any row with 5 enables registering the load unless ValidaListaDoctosNoCarga blocks it;
    ''' that check runs one count per such row.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Item
                If CType(e.Item.Cells(7).Text, Double) = 1 Then cmdLlevarAnden.Disabled = False
                If CType(e.Item.Cells(7).Text, Double) = 5 Then
                    If Not ValidaListaDoctosNoCarga() Then cmdRegistraCarga.Disabled = False
                End If
            Case ListItemType.AlternatingItem
                If CType(e.Item.Cells(7).Text, Double) = 1 Then cmdLlevarAnden.Disabled = False
                If CType(e.Item.Cells(7).Text, Double) = 5 Then
                    If Not ValidaListaDoctosNoCarga() Then cmdRegistraCarga.Disabled = False
                End If
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                ' The footer is bound after the rows, so Items holds the rows of the current page
                ' only, not the whole result.
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString
            Case Else
                'Do Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Turns paging on or off and rebinds, so the change shows at once.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    Private Sub cmdLlevarAnden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLlevarAnden.ServerClick
        LlevaAnden()
    End Sub

    Private Sub cmdRegistraCarga_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRegistraCarga.ServerClick
        ' The check is repeated on click because the button state comes from the previous render,
        ' and the documents may have changed since then.
        If Not ValidaListaDoctosNoCarga() Then
            RegistraCarga()
        End If
    End Sub
End Class
