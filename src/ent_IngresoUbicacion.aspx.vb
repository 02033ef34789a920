Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class ent_IngresoUbicacion
    Inherits System.Web.UI.Page

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private _Err As Boolean
    Private _ErrorStr As String

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    Private Sub LlenaCombo()
        Dim oEntidadC As EntidadC_Class
        '
        oEntidadC = New EntidadC_Class(EntidadC_Class.Entidad.ClaseMotivoAjuste)
        With oEntidadC
            .CampoBusca = "IDClaseMotivoAjuste"
            ' The list is restricted to the class with this ID.
            .ValorBusca = "3"
            .CargaComboConFiltroDB(Me.ddlClaseMotivoAjuste)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            End If
        End With
        '
        oEntidadC = Nothing
    End Sub

    Private Sub DatosUbicacion()
        Dim oUbicacion As Ubicacion_Class
        '
        oUbicacion = New Ubicacion_Class
        With oUbicacion
            ' Both fields must hold numbers; CLng fails on empty text.
            .IDBodega = CLng(Me.txtIDBodega.Text.Trim)
            .IDUbicacion = CLng(Me.txtIDUbicacion.Text.Trim)
            .SeleccionaProceso()
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                Me.txtIDEstadoUbicacion.Text = CStr(.IDEstadoUbicacion)
                Me.txtNombreEstadoUbicacion.Text = EntidadC_Class.readIndex( _
                        CInt(Me.txtIDEstadoUbicacion.Text), EntidadC_Class.Entidad.EstadoUbicacion)
            End If
        End With
        '
        oUbicacion = Nothing
    End Sub

    Private Sub Grid(ByVal _Conjunto As Conjunto_Class)
        Dim Dt As DataSet
        '
        With _Conjunto
            .IDBodega = CLng(Me.txtIDBodega.Text.Trim)
            .IDUbicacion = CLng(Me.txtIDUbicacion.Text.Trim)
            Dt = .SeleccionaBuscaGeneral
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)

            Else
                Me.DGDatos.DataSource = Dt
                Me.DGDatos.DataBind()
                ' Location state is loaded only when the location holds rows. With an empty grid
                ' the state fields keep their previous text.
                If Me.DGDatos.Items.Count > 0 Then
                    Me.DatosUbicacion()
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If

            End If

        End With

        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If
    End Sub

    Private Sub refreshGrid()
        Dim oConjunto As Conjunto_Class

        oConjunto = New Conjunto_Class
        With oConjunto
            .CampoOrdena = "C.IDConjunto"
            If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = .CampoOrdena
            .TipoOrdena = "ASC"
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
            Me.Grid(oConjunto)
        End With
        oConjunto = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oConjunto As Conjunto_Class
        '
        oConjunto = New Conjunto_Class
        With oConjunto
            ' Ordenamiento
            Select Case _CampoOrdena
                Case "IDProducto"
                    .CampoOrdena = "C.IDProducto"
                ' Any other sort expression is passed through unchanged and must name a column the
                ' query accepts.
                Case Else
                    .CampoOrdena = _CampoOrdena
            End Select

            ' lblSort keeps the raw sort expression, not the mapped column. A second click on the
            ' same column sorts DESC and clears it, so a third click goes back to ASC.
            If _CampoOrdena = Me.lblSort.Text Then
                Me.lblSort.Text = vbNullString
                .TipoOrdena = "DESC"
            Else
                Me.lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ViewState("CampoOrdena") = .CampoOrdena
            ViewState("TipoOrdena") = .TipoOrdena
            '
            Me.Grid(oConjunto)
        End With
        oConjunto = Nothing
    End Sub

    ''' <summary>
    ''' Returns False only when the query fails. With no inventory rows it still returns True and
    ''' sets UnidadXCaja to txtFactorSalidaAlmacen, or to 1 when that is empty. txtCajaXConjunto is
    ''' left untouched in that case.
    ''' </summary>
    Private Function ExistenciaInventario() As Boolean
        Dim sComando As String, lResultado As Boolean, Cia As Long
        Dim Bodega As Long
        Dim i As Integer
        Dim Dt As DataTable
        Dim oConjunto As Conjunto_Class
        Dim oDataSet As DataSet
        '
        oConjunto = New Conjunto_Class
        ' Criterio de condición
        i = 0
        Bodega = CLng(Me.txtIDBodega.Text)
        Cia = CLng(Me.txtIDCompania.Text)
        sComando = Me.txtIDProducto.Text.Trim
        lResultado = False
        With oConjunto
            .IDBodega = Bodega
            .IDCompania = Cia
            .IDProducto = sComando
            oDataSet = .Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorProducto)
            If Not .Err Then
                ' Obtiene los registros de la consulta
                Dt = oDataSet.Tables(0)
                '
                If Dt.Rows.Count > 0 Then
                    For Each oDataRow As DataRow In Dt.Rows
                        ' Almacena los datos recuperados de la consulta
                        lResultado = True
                        ' Only the first row is read: i stays 0 and the loop exits after one pass.
                        .CajaXConjunto = CInt(Dt.Rows(i)("CajaXConjunto"))
                        .UnidadXCaja = CDbl(Dt.Rows(i)("UnidadXCaja"))
                        ' Establece los datos de la UI
                        Me.txtCajaXConjunto.Text = CStr(.CajaXConjunto)
                        Me.txtUnidadXCaja.Text = CStr(.UnidadXCaja)
                        Exit For
                    Next
                Else
                    'Cuando no es un producto de inventario pregunta si tiene factor
                    'Cuando no tiene factor, utiliza 1, ya que no hay cajas
                    If Me.txtFactorSalidaAlmacen.Text <> vbNullString Then
                        lResultado = True
                        Me.txtUnidadXCaja.Text = Me.txtFactorSalidaAlmacen.Text
                    Else
                        lResultado = True
                        Me.txtUnidadXCaja.Text = CStr(1)
                    End If
                End If
            Else
                Common_Class.DisplayError(Me, .ErrorStr)
            End If
        End With
        '
        If Not oDataSet Is Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If
        ' Dt is only assigned when the query succeeds, so it can still be Nothing here.
        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If
        oConjunto = Nothing
        Return lResultado
    End Function

    Private Function BuscaArmadoOrigen(ByVal lIDArmado As Long) As Boolean
        Dim oArmadoOrigen As ArmadoOrigen_Class
        Dim lNumRegistros As Long
        Dim lResultado As Boolean

        lResultado = False
        oArmadoOrigen = New ArmadoOrigen_Class
        With oArmadoOrigen
            .IDArmado = CInt(lIDArmado)
            lNumRegistros = CLng(.CuentaPorCondicion(ArmadoOrigen_Class.OpcionCuenta.CuentaPorArmado))
            If Not .Err Then
                ' Establece el tipo de resultado
                If lNumRegistros > 0 Then
                    lResultado = True
                Else
                    lResultado = False
                End If
            Else
                Common_Class.DisplayError(Me, .ErrorStr)
            End If
        End With
        oArmadoOrigen = Nothing
        Return lResultado
    End Function

    ''' <summary>
    ''' The first row from the MaxPresentacion query whose armado has at least one origin sets the
    ''' box figures. If no row qualifies, the inventory lookup decides. If the armado query itself
    ''' fails, the result is False with no fallback.
    ''' </summary>
    Private Function BuscaArmado() As Boolean
        Dim sComando As String, lResultado As Boolean, Cia As Long
        Dim i As Integer
        Dim Dt As DataTable
        Dim oArmado As Armado_Class
        Dim oDataSet As DataSet
        '
        oArmado = New Armado_Class
        ' Criterio de condición
        i = 0
        Cia = CLng(Me.txtIDCompania.Text)
        sComando = Me.txtIDProducto.Text.Trim
        lResultado = False
        With oArmado
            .IDCompania = CInt(Cia)
            .IDProducto = sComando
            oDataSet = .Selecciona(Armado_Class.TipoConsulta.MaxPresentacion)
            If Not .Err Then
                ' Obtiene los registros de la consulta
                Dt = oDataSet.Tables(0)
                '
                If Dt.Rows.Count > 0 Then
                    For Each oDataRow As DataRow In Dt.Rows
                        ' Almacena los datos recuperados de la consulta
                        .IDArmado = CInt(Dt.Rows(i)("IDArmado"))
                        .CajaXConjunto = CInt(Dt.Rows(i)("CajaXConjunto"))
                        .UnidadXCaja = CDbl(Dt.Rows(i)("UnidadXCaja"))
                        ' Each row costs one more count query, until the first match. A failed
                        ' count shows its error and counts as no match, so the loop moves on.
                        lResultado = Me.BuscaArmadoOrigen(.IDArmado)
                        If lResultado = True Then
                            'Primer armado con origen
                            Me.txtCajaXConjunto.Text = CStr(.CajaXConjunto)
                            Me.txtUnidadXCaja.Text = CStr(.UnidadXCaja)
                            Exit For
                        End If
                        ' i follows the For Each by hand so that Dt.Rows(i) stays on the current
                        ' row.
                        i = i + 1
                    Next
                End If
                'Cuando no hay armados o.. 
                'Cuando no es un producto de inventario pregunta si tiene factor
                'Cuando no tiene factor, utiliza 1, ya que no hay cajas
                If lResultado = False Then
                    lResultado = ExistenciaInventario()
                End If
            Else
                Common_Class.DisplayError(Me, .ErrorStr)
            End If
        End With
        '
        If Not oDataSet Is Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If
        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If
        oArmado = Nothing
        Return lResultado
    End Function

    Private Sub UnidadProducto()
        Dim oProducto As Producto_Class
        Dim oUnidadProducto As UnidadProducto_Class
        '
        oProducto = New Producto_Class
        oUnidadProducto = New UnidadProducto_Class
        With oProducto
            .IDCompania = CLng(Me.txtIDCompania.Text)
            .IDProducto = Me.txtIDProducto.Text.Trim
            .SeleccionaProceso()
            If Not .Err Then
                With oUnidadProducto
                    .IDUnidadProducto = CInt(oProducto.IDUnidadProducto)
                    .SeleccionaProceso()
                    If Not .Err Then
                        Me.txtUnidadProducto.Text = "Unidad: " & .IDUnidadMedidaIngreso
                        ' FactorSalidaAlmacen must be written before BuscaArmado runs. Its
                        ' fallback through ExistenciaInventario copies this field into
                        ' txtUnidadXCaja when the product has no inventory rows.
                        Me.txtFactorSalidaAlmacen.Text = CStr(.FactorSalidaAlmacen)
                        Me.txtNombreProducto.Text = oProducto.Nombre
                        If Me.BuscaArmado() = True Then
                            ' With UnidadXCaja 24 the text reads "Unidad: " plus the unit code,
                            ' then " de 24 unidad(es)".
                            Me.txtUnidadProducto.Text = Me.txtUnidadProducto.Text & " de " & Me.txtUnidadXCaja.Text & " unidad(es)"
                        End If
                    Else
                        Common_Class.DisplayError(Me, .ErrorStr)
                    End If
                End With
            Else
                Common_Class.DisplayError(Me, .ErrorStr)
            End If
        End With
        oUnidadProducto = Nothing
        oProducto = Nothing
    End Sub

    Private Sub ConfiguracionIngreso()
        Dim oConfiguracionIngreso As ConfiguracionIngreso_Class
        '
        oConfiguracionIngreso = New ConfiguracionIngreso_Class
        ' Only the warehouse is checked here. txtIDCompania and txtIDTipoIngreso must already hold
        ' numbers.
        If Me.txtIDBodega.Text <> vbNullString Then
            With oConfiguracionIngreso
                .IDBodega = CLng(Me.txtIDBodega.Text)
                .IDCompania = CLng(Me.txtIDCompania.Text)
                .IDTipoIngreso = CInt(Me.txtIDTipoIngreso.Text)
                .SeleccionaProceso()
                If .Err Then
                    Common_Class.DisplayError(Me, .ErrorStr)
                Else
                    ' Only "NO" skips the product lookup. In that case the name, factor and box
                    ' fields keep whatever they held before.
                    If .VerificacionConCajas = "NO" Then
                        txtUnidadProducto.Text = "PZ"
                    Else
                        Me.UnidadProducto()
                    End If
                End If
            End With
        Else
            Common_Class.DisplayError(Me, "Falta la bodega")
        End If
        '
        oConfiguracionIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Clears the entry fields but keeps warehouse, location and company. txtIDBodega must hold a
    ''' number for the name lookup. The receipt type is always reset to 3.
    ''' </summary>
    Private Sub Recupera(Optional ByVal _CampoOrdena As String = Nothing)

        Me.txtIDTipoIngreso.Text = CStr(3)
        Me.txtNombreTipoIngreso.Text = vbNullString
        Me.txtIDOrigen.Text = vbNullString
        Me.txtNombreOrigen.Text = vbNullString
        Me.txtIDProducto.Text = vbNullString
        Me.txtNombreProducto.Text = vbNullString
        Me.txtCantidad.Text = vbNullString
        Me.txtUnidadProducto.Text = vbNullString
        Me.txtNombreBodega.Text = Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text))
        'Motivo de Ajuste
        Me.txtIDMotivoAjuste.Text = vbNullString
        Me.txtNombreMotivoAjuste.Text = vbNullString
        'Grid
        If _CampoOrdena = vbNullString Then
            Me.refreshGrid()
        Else
            Me.refreshGrid(_CampoOrdena)
        End If
    End Sub

    ''' <summary>
    ''' Stored values are read under the name kept in lblUsuario, while the flag is written under
    ''' User.Identity.Name. Both are the same user as set on the first request.
    ''' </summary>
    Private Sub Reinicializa()
        Dim oVariablesPC As VariablesPC_Class
        '
        oVariablesPC = New VariablesPC_Class
        Me.txtIDBodega.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Entradas/ent_IngresoUbicacionRecepcionPartida.aspx.IDBodega")
        Me.txtIDCompania.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Entradas/ent_IngresoUbicacionRecepcionPartida.aspx.IDCompania")
        Me.txtIDProducto.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Entradas/ent_IngresoUbicacionRecepcionPartida.aspx.IDProducto")
        Me.txtIDUbicacion.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Entradas/ent_IngresoUbicacionRecepcionPartida.aspx.IDUbicacion")
        Me.txtNombreCompania.Text = Compania_Class.readIndex(CLng(Me.txtIDCompania.Text))
        Me.txtNombreProducto.Text = Producto_Class.readIndex(CLng(Me.txtIDCompania.Text), Me.txtIDProducto.Text.Trim)
        ' Writing "NO" clears the flag so the next postback does not reset the page again.
        oVariablesPC.Escribe(User.Identity.Name, "/LORSANIX/Entradas/ent_IngresoUbicacionRecepcionPartida.aspx.Ingreso", "NO")
        ' These fixed values replace the ones just read, so Recupera and the grid always use them
        ' after a reset.
        Me.txtIDBodega.Text = CStr(1)
        Me.txtIDUbicacion.Text = CStr(9254)
        Me.txtIDTipoIngreso.Text = CStr(3)
        Me.txtIDDestino.Text = "LORMETIX"
        Me.Recupera()
        oVariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' Recupera, and with it the grid, only runs when the query string carries IDBodega. Otherwise
    ''' the page opens with an empty grid.
    ''' </summary>
    Private Sub Inicializa()
        Me.txtIDCompania.Text = CStr(Session("Cia"))
        Me.txtNombreCompania.Text = CStr(Session("CiaDesc"))
        Me.txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")

        If Me.txtIDBodega.Text <> vbNullString Then
            Me.txtNombreBodega.Text = Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text))
            '
            Me.txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")
            If Me.txtIDProducto.Text <> vbNullString Then
                Me.txtNombreProducto.Text = Producto_Class.readIndex(CLng(Me.txtIDCompania.Text), Me.txtIDProducto.Text.Trim)
            End If
            Me.txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")
            Me.Recupera()
        End If

        ' These run after Recupera, so the grid built from the query string keeps its values while
        ' later postbacks use the fixed ones.
        Me.txtIDBodega.Text = CStr(1)
        Me.txtIDUbicacion.Text = CStr(9254)
        Me.txtIDTipoIngreso.Text = CStr(3)
        Me.txtIDDestino.Text = "LORMETIX"
    End Sub

    Private Sub ObtieneValores()
        Dim oVariablesPC As VariablesPC_Class
        '
        oVariablesPC = New VariablesPC_Class
        Me.txtIngreso.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Entradas/ent_IngresoUbicacionRecepcionPartida.aspx.Ingreso")
        oVariablesPC = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim oSeguridad As Seguridad_Class
        '
        oSeguridad = New Seguridad_Class
        ' Verifica si la página se envió al servidor. Si es el caso retira la cookie de la conexión
        If Me.Page.IsPostBack Then oSeguridad.EliminaCookie(Me.Page)
        ' A missing Rol in session converts to 0. Response.Redirect ends the request here, so
        ' Page_Load goes no further for a denied user.
        If Not oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 48) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oSeguridad = Nothing
    End Sub

    Private Sub GuardaProducto()
        Dim oVariablesPC As VariablesPC_Class
        '
        oVariablesPC = New VariablesPC_Class
        If Me.txtIDProducto.Text <> vbNullString Then
            oVariablesPC.Escribe(User.Identity.Name, "IDProducto", txtIDProducto.Text)
        End If
        oVariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' True means the configuration loaded, not that a motive is required. That answer goes to
    ''' txtAplicaMotivoAjuste. On failure the error is already shown, so the caller adds no message.
    ''' </summary>
    Private Function AplicaMotivoAjuste() As Boolean
        Dim oConfiguracionIngreso As ConfiguracionIngreso_Class
        Dim lRespuesta As Boolean

        oConfiguracionIngreso = New ConfiguracionIngreso_Class
        oConfiguracionIngreso.IDBodega = CLng(txtIDBodega.Text)
        oConfiguracionIngreso.IDCompania = CLng(txtIDCompania.Text)
        oConfiguracionIngreso.IDTipoIngreso = CInt(txtIDTipoIngreso.Text)
        oConfiguracionIngreso.SeleccionaProceso()
        lRespuesta = Not oConfiguracionIngreso.Err
        If oConfiguracionIngreso.Err Then
            Common_Class.DisplayError(Me, oConfiguracionIngreso.ErrorStr)
        Else
            txtAplicaMotivoAjuste.Text = oConfiguracionIngreso.AplicaMotivoAjuste
        End If
        ' Libera recursos
        oConfiguracionIngreso = Nothing
        Return lRespuesta
    End Function

    Private Function ValidaMotivoAjuste() As Boolean
        Dim oMotivoAjuste As MotivoAjuste_Class
        Dim lResultado As Boolean

        oMotivoAjuste = New MotivoAjuste_Class
        lResultado = False
        With oMotivoAjuste
            ' The caller only checks that the field is not empty. The text must still convert to
            ' an Integer.
            .IDMotivoAjuste = CInt(txtIDMotivoAjuste.Text)
            .IDClaseMotivoAjuste = CInt(ddlClaseMotivoAjuste.SelectedValue)
            ' Determina el tipo de acción a realizar
            .SeleccionaProceso()
            ' Establece el mensaje del sistema
            If Not .Err Then
                If .IDClaseMotivoAjuste = CDbl(ddlClaseMotivoAjuste.SelectedValue) Then
                    lResultado = True
                Else
                    Common_Class.DisplayError(Me, "El motivo de ajuste no corresponde a la clase de ajuste seleccionada")
                End If
            Else
                Common_Class.DisplayError(Me, .ErrorStr)
            End If
        End With
        ' Libera recursos
        oMotivoAjuste = Nothing
        Return lResultado

    End Function

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        ' Válida el acceso a la página
        Me.ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            'Guarda los valores
            Me.lblUsuario.Text = User.Identity.Name
            ' The list is filled only on the first request. Later postbacks rely on view state to
            ' keep its items and selection.
            Me.LlenaCombo()
            Me.Inicializa()
        Else

            Me.ObtieneValores()
            ' Only "SI" resets the page; Reinicializa writes "NO" back.
            If Me.txtIngreso.Text = "SI" Then
                Me.Reinicializa()
            End If
        End If
    End Sub


    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Me.Recupera()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Me.Recupera(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer binds after every data row, so Items.Count here equals the number of
                ' rows shown.
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub cmdUnidadProducto_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUnidadProducto.ServerClick
        Me.ConfiguracionIngreso()
    End Sub

    Private Sub cmdIngreso1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdIngreso1.ServerClick
        Dim sScript As String, sIDClaseMotivo As String, sIDMotivoAjuste As String
        Dim lEsValido As Boolean
        '
        If IsNumeric(Me.txtIDBodega.Text) Then
            If IsNumeric(Me.txtIDTipoIngreso.Text) Then
                ' Determina si se debe indicar el motivo de ajuste
                If Me.AplicaMotivoAjuste Then
                    If Len(txtIDOrigen.Text) > 0 Then
                        If IsNumeric(Me.txtIDUbicacion.Text) Then
                            If Len(Me.txtIDProducto.Text) > 0 Then
                                If IsNumeric(Me.txtCantidad.Text) Then
                                    If txtAplicaMotivoAjuste.Text = "SI" Then
                                        If Len(txtIDMotivoAjuste.Text) > 0 Then
                                            If Me.ValidaMotivoAjuste Then
                                                sIDClaseMotivo = ddlClaseMotivoAjuste.SelectedValue
                                                sIDMotivoAjuste = txtIDMotivoAjuste.Text
                                                lEsValido = True
                                            Else
                                                lEsValido = False
                                            End If
                                        Else
                                            lEsValido = False
                                            Common_Class.DisplayError(Me, "No se ha especificado el IDMotivoAjuste")
                                        End If
                                    Else
                                        ' Without an adjustment motive, empty class and motive
                                        ' values are still sent in the query string.
                                        lEsValido = True
                                        sIDClaseMotivo = ""
                                        sIDMotivoAjuste = ""
                                    End If
                                    If lEsValido Then
                                        ' The product is saved before the window opens, so it is
                                        ' stored even if the script never runs.
                                        Me.GuardaProducto()
                                        ' Every value is URL-encoded before it goes into the
                                        ' script string. The fixed window name "ventana" makes
                                        ' repeated clicks reuse the same window.
                                        sScript = "window.open(" & Chr(34) & "/LORSANIX/Entradas/ent_IngresoUbicacionRecepcionPartida.aspx?" & _
                                        "IDBodega=" & Server.UrlEncode(Me.txtIDBodega.Text) & "&" & _
                                        "IDCompania=" & Server.UrlEncode(Me.txtIDCompania.Text) & "&" & _
                                        "IDUbicacion=" & Server.UrlEncode(Me.txtIDUbicacion.Text) & "&" & _
                                        "IDTipoIngreso=" & Server.UrlEncode(Me.txtIDTipoIngreso.Text) & "&" & _
                                        "IDOrigen=" & Server.UrlEncode(Me.txtIDOrigen.Text) & "&" & _
                                        "Cantidad=" & Server.UrlEncode(Me.txtCantidad.Text) & "&" & _
                                        "IDDestino=" & Server.UrlEncode(Me.txtIDDestino.Text) & "&" & _
                                        "IDClaseMotivoAjuste=" & Server.UrlEncode(sIDClaseMotivo) & "&" & _
                                        "IDMotivoAjuste= " & Server.UrlEncode(sIDMotivoAjuste) & Chr(34) & ", " & _
                                        Chr(34) & "ventana" & Chr(34) & ", " & _
                                        Chr(34) & "width=400, height=300, left=200, top=150, resizable=no, menubar=no, toolbar=no, directories=no, location=no, scrollbars=yes, status=no" & Chr(34) & ");"
                                        Common_Class.InsertaJavaScript(Me, sScript)
                                    End If
                                Else
                                    Common_Class.DisplayError(Me, "La cantidad debe ser mayor a cero")
                                End If
                            Else
                                Common_Class.DisplayError(Me, "No se ha especificado el IDProducto")
                            End If
                        Else
                            Common_Class.DisplayError(Me, "El IDUbicacion debe ser mayor a cero")
                        End If
                    Else
                        Common_Class.DisplayError(Me, "No se ha especificado el IDOrigen")
                    End If
                End If
            Else
                Common_Class.DisplayError(Me, "El IDTipoIngreso debe ser mayor a cero")
            End If
        Else
            Common_Class.DisplayError(Me, "El IDBodega debe ser mayor a cero")
        End If
    End Sub
End Class
