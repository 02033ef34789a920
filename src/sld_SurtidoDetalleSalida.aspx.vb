' Code-behind for a page that lists an outbound shipment detail's pending lines in a grid and lets
' the user record fill quantities or close filling on a line. The first load reads the shipment,
' detail, shipment-type and warehouse IDs from the query string and fills the header fields. It
' then chains DatosEmbarque, LlenaCombos and refreshGrid, and every grid bind is followed by
' RecorreGrid, which prefills each row's quantity textbox. Sort choices live in ViewState and
' lblSort, so later refreshes keep the chosen order. Closing takes two requests: DeleteCommand
' stores the row keys in textboxes and opens a confirmation, and CierraSurtido runs on the
' postback that arrives with txtConfirma set to "SI".
Partial Public Class sld_SurtidoDetalleSalida
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'Llamada requerida por el Diseñador de Web Forms ASP.NET.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Compared with the numeric value of txtIDTipoEmbarque in ValidaTipoEmbarque; no other
    ''' shipment type is handled there.
    ''' </summary>
    Private Enum TipoEmbarque
        SinUnidad = 2
    End Enum
    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Fills each row's editable quantity from three numeric columns, located by counting back from
    ''' the last grid column. It must run after DataBind, because binding rebuilds the rows and
    ''' their textboxes.
    ''' </summary>
    Private Sub RecorreGrid()
        Dim _CantDocumento As Double
        Dim _CantSurtida As Double
        Dim _CantFaltante As Double
        Dim _CantASurtir As Double
        Dim _NumReg As Long

        ' Column offsets: Count-5 is the document quantity, Count-4 the filled quantity, Count-3
        ' the missing quantity and Count-2 the template column holding the TextBox.
        For _NumReg = 0 To DGDatos.Items.Count - 1
            _CantDocumento = CType(DGDatos.Items(_NumReg).Cells(DGDatos.Columns.Count - 5).Text, Double)

            _CantSurtida = CType(DGDatos.Items(_NumReg).Cells(DGDatos.Columns.Count - 4).Text, Double)

            _CantFaltante = CType(DGDatos.Items(_NumReg).Cells(DGDatos.Columns.Count - 3).Text, Double)

            ' With nothing filled yet the base is the document quantity: document 10, filled 0,
            ' missing 4 gives 6. Otherwise the filled amount is the base: filled 7, missing 4
            ' gives 3.
            If _CantSurtida = 0 Then
                _CantASurtir = _CantDocumento - _CantFaltante
            Else
                _CantASurtir = _CantSurtida - _CantFaltante
            End If

            ' The Double is converted implicitly to text. The user may still edit this value
            ' before cmdRegistraSurtido reads it back.
            CType(DGDatos.Items(_NumReg).Cells(DGDatos.Columns.Count - 2).Controls(1), _
                  TextBox).Text = _CantASurtir
        Next

    End Sub

    ''' <summary>
    ''' Default load in the fixed key order until a column sort is chosen, which is then kept. It
    ''' also writes the key order to lblSort, so a later sort on an expression equal to that string
    ''' starts as DESC.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _detalleSalida As New DetalleSalida_Class
        Dim _detalleSalidaDS As DataSet

        _detalleSalida.CampoOrdena = "DETS.IDDocumentoSalida,DETS.IDDetalleSalida,DETS.IDSubDetalleSalida"
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = _detalleSalida.CampoOrdena
        _detalleSalida.TipoOrdena = "ASC"
        ' A sort saved by refreshGrid(String) replaces the default key order and direction.
        ' Refreshes after registering or closing therefore keep what the user last chose.
        If ViewState("CampoOrdena") IsNot Nothing Then
            _detalleSalida.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _detalleSalida.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        _detalleSalida.IDEmbarque = Me.txtEmbarque.Text.Trim
        ' CType throws if txtDetEmbarque does not hold a number. InicializaForma fills it from the
        ' query string on the first load.
        _detalleSalida.IDDetalleEmbarque = CType(Me.txtDetEmbarque.Text, Long)
        _detalleSalidaDS = _detalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesPorSurtir)

        ' On error the grid keeps its previous rows and RecorreGrid is skipped.
        If _detalleSalida.Err Then
            Common_Class.DisplayError(Me, _detalleSalida.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = _detalleSalidaDS
            Me.DGDatos.DataBind()
            RecorreGrid()
        End If

        _detalleSalida = Nothing
        If Not _detalleSalidaDS Is Nothing Then
            _detalleSalidaDS.Dispose()
            _detalleSalidaDS = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Sort handler path. Maps the column's sort expression to a query field, toggles the direction
    ''' against lblSort and saves both values in ViewState for the parameterless overload.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _detalleSalida As New DetalleSalida_Class
        Dim _detalleSalidaDS As DataSet

        ' Only "IDProducto" needs the DETS table prefix. Any other sort expression is passed to
        ' CampoOrdena unchanged.
        Select Case _CampoOrdena
            Case "IDProducto"
                _detalleSalida.CampoOrdena = "DETS.IDProducto"
            Case Else
                _detalleSalida.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same column twice gives DESC and clears lblSort, so a third click goes back
        ' to ASC. lblSort holds the raw expression, while ViewState holds the mapped field.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            _detalleSalida.TipoOrdena = "DESC"

        Else
            Me.lblSort.Text = _CampoOrdena
            _detalleSalida.TipoOrdena = "ASC"

        End If
        ' These ViewState values are what the parameterless refreshGrid picks up on later
        ' postbacks.
        ViewState("CampoOrdena") = _detalleSalida.CampoOrdena
        ViewState("TipoOrdena") = _detalleSalida.TipoOrdena

        _detalleSalida.IDEmbarque = Me.txtEmbarque.Text.Trim
        _detalleSalida.IDDetalleEmbarque = CType(Me.txtDetEmbarque.Text, Long)
        _detalleSalidaDS = _detalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesPorSurtir)

        If _detalleSalida.Err Then
            Common_Class.DisplayError(Me, _detalleSalida.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = _detalleSalidaDS
            Me.DGDatos.DataBind()
            RecorreGrid()
        End If

        _detalleSalida = Nothing
        If Not _detalleSalidaDS Is Nothing Then
            _detalleSalidaDS.Dispose()
            _detalleSalidaDS = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The product ID comes from txtIDProducto, which DeleteCommand fills just before calling this.
    ''' The user's answer comes back as a later postback that Page_Load checks through txtConfirma.
    ''' </summary>
    Private Sub ConfirmarCierre()
        Dim _HeaderTXT As String
        Dim _ConfirmTXT As String
        Dim _CancelTXT As String
        Dim _MsgTXT As String

        _HeaderTXT = "Cierre Surtido Producto"
        _ConfirmTXT = "Aceptar"
        _CancelTXT = "Cancelar"
        _MsgTXT = "¿Desea cerrar el surtido del producto " & txtIDProducto.Text & " del detalle de salida?"

        Common_Class.confirmWindow(Me, _
                             _HeaderTXT, _
                             _ConfirmTXT, _
                             _CancelTXT, _
                             _MsgTXT)
    End Sub

    ''' <summary>
    ''' Uses the keys that DeleteCommand left in the textboxes, so it depends on that handler having
    ''' run on an earlier request.
    ''' </summary>
    Private Sub CierraSurtido()
        Dim _colaTareas As New ColaTarea_Class
        Dim _Usuario As String
        Dim _Rol As Integer

        Dim _IDDocumentoSalida As String
        Dim _IDDetalleSalida As Long
        Dim _IDSubDetalleSalida As Double

        _Usuario = Me.User.Identity.Name
        _Rol = CType(Session("Rol"), Integer)

        _IDDocumentoSalida = txtIDDocumentoSalida.Text.Trim
        _IDDetalleSalida = CType(txtIDDetalleSalida.Text, Long)
        _IDSubDetalleSalida = CType(txtIDSubDetalleSalida.Text, Long)

        _colaTareas.CierraSurtidoManual(_IDDocumentoSalida, _
                                        _IDDetalleSalida, _
                                        _IDSubDetalleSalida)

        If _colaTareas.Err Then
            Common_Class.DisplayError(Me, _colaTareas.ErrorStr, False)
        Else
            ' Re-queries so the closed line's new state shows; the stored sort is reapplied.
            refreshGrid()
            Common_Class.DisplayMsg(Me, _
                                    "Surtido de producto", _
                                    "Cierre de surtido de producto completado con exito", _
                                    False)
        End If

        _colaTareas = Nothing
    End Sub

    ''' <summary>
    ''' Shows the error itself and returns False, so the loop in cmdRegistraSurtido can stop at the
    ''' first failure.
    ''' </summary>
    Private Function SurtidoProducto(ByVal _IDDocumentoSalida As String, _
                                     ByVal _IDDetalleSalida As Long, _
                                     ByVal _IDSubDetalleSalida As Double, _
                                     ByVal _CantidadSurtida As Double) As Boolean
        Dim _colaTareas As New ColaTarea_Class
        Dim _Usuario As String
        Dim _Rol As Integer

        _Usuario = Me.User.Identity.Name
        _Rol = CType(Session("Rol"), Integer)

        _colaTareas.RegistraSurtidoManual(_IDDocumentoSalida,
                                          _IDDetalleSalida,
                                          _IDSubDetalleSalida,
                                          _CantidadSurtida,
                                          _Usuario,
                                          _Rol)
        If _colaTareas.Err Then
            Common_Class.DisplayError(Me, _colaTareas.ErrorStr, False)
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Each step runs only if the one before it succeeded. A failed combo load therefore leaves the
    ''' grid unbound.
    ''' </summary>
    Private Sub LlenaCombos()
        Dim catalogo As New EntidadC_Class(EntidadC_Class.Entidad.TipoAgrupacion)
        Dim catalogo2 As New EntidadC_Class(EntidadC_Class.Entidad.TipoSecuenciaCarga)

        catalogo.CargaComboDB(Me.ddlTipoAgrupacion)
        If catalogo.Err Then
            Common_Class.DisplayError(Me, catalogo.ErrorStr, False)
        Else
            catalogo2.CargaComboDB(Me.ddlTipoSecuenciaCarga)
            If catalogo2.Err Then
                Common_Class.DisplayError(Me, catalogo2.ErrorStr, False)
            Else
                Call refreshGrid()
            End If
        End If

        catalogo = Nothing
        catalogo2 = Nothing

    End Sub

    ''' <summary>
    ''' Loads the shipment detail header. Only on success does it go on to LlenaCombos, which makes
    ''' this the start of the first-load chain that ends with the grid.
    ''' </summary>
    Private Sub DatosEmbarque()
        Dim _DetEmbarque As New DetalleEmbarque_Class

        _DetEmbarque.IDEmbarque = Me.txtEmbarque.Text.Trim
        _DetEmbarque.IDDetalleEmbarque = CType(Me.txtDetEmbarque.Text, Long)

        _DetEmbarque.SeleccionaProceso()

        If _DetEmbarque.Err Then
            Common_Class.DisplayError(Me, _DetEmbarque.ErrorStr, False)
        Else
            With _DetEmbarque
                ' A zero weight, volume or ID is shown as an empty box rather than "0".
                Me.txtPeso.Text = CType(IIf(.Peso = 0, Nothing, .Peso), String)

                Me.txtVolumen.Text = CType(IIf(.Volumen = 0, Nothing, .Volumen), String)

                Me.txtTipoUnidadID.Text = CType(IIf(.IDTipoTransporte = 0, Nothing, .IDTipoTransporte), String)
                Me.txtTipoUnidadDesc.Text = .NombreTipoTransporte

                Me.txtUnidadID.Text = CType(IIf(.IDUnidadTransporte = 0, Nothing, .IDUnidadTransporte), String)
                Me.txtUnidadDesc.Text = .NombreUnidadTransporte

                Me.txtAndenID.Text = CType(IIf(.IDAnden = 0, Nothing, .IDAnden), String)
                Me.txtAndenDesc.Text = .NombreAnden

                Call LlenaCombos()

            End With
        End If

        _DetEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Hides the weight, volume and transport labels for SinUnidad shipments; any other type leaves
    ''' the layout as it is.
    ''' </summary>
    Private Sub ValidaTipoEmbarque()
        Select Case CType(Me.txtIDTipoEmbarque.Text, Integer) 'IDTipoEmbarque
            Case TipoEmbarque.SinUnidad
                Me.lblPesoVolumen.Visible = False
                Me.txtPeso.Visible = False
                Me.lblDiagonal.Visible = False
                Me.txtVolumen.Visible = False
                Me.lblTipoTransporte.Visible = False
                Call Common_Class.CambioTamano(Me.txtTipoUnidadID, 1, 1)
                Call Common_Class.CambioTamano(Me.txtTipoUnidadDesc, 1, 1)
                Me.lblUnidadTransporte.Visible = False
                Call Common_Class.CambioTamano(Me.txtUnidadID, 1, 1)
                Call Common_Class.CambioTamano(Me.txtUnidadDesc, 1, 1)
        End Select
    End Sub

    ''' <summary>
    ''' Expects embarqueID, detalleEmbarqueID, tipoEmbarqueID and BodegaID in the query string. Each
    ''' one is converted to a number except embarqueID, which is trimmed.
    ''' </summary>
    Private Sub InicializaForma()
        ' "NO" is the resting value of the confirmation flag that Page_Load tests on postback.
        Me.txtConfirma.Text = "NO"
        Me.txtEmbarque.Text = Me.Page.Request.QueryString.Get("embarqueID").Trim
        Me.txtDetEmbarque.Text = CType(CType(Me.Page.Request.QueryString.Get("detalleEmbarqueID"), Long), String)
        Me.txtIDTipoEmbarque.Text = CType(CType(Me.Page.Request.QueryString.Get("tipoEmbarqueID"), Integer), String)
        Me.txtNombreTipoEmbarque.Text = EntidadC_Class.readIndex(CType(Me.txtIDTipoEmbarque.Text, Integer), EntidadC_Class.Entidad.TipoEmbarque)

        Me.txtBodegaID.Text = CType(CType(Me.Page.Request.QueryString.Get("BodegaID"), Long), String)
        Me.txtBodegaDesc.Text = Bodega_Class.readIndex(CType(Me.Page.Request.QueryString.Get("BodegaID"), Long))

        ' Layout is adjusted before DatosEmbarque fills the values and starts the combo and grid
        ' load.
        Call ValidaTipoEmbarque()
        Call DatosEmbarque()

    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        ' On postbacks a cookie is removed before validation; the first request skips this step.
        If Me.Page.IsPostBack Then
            _Seguridad.EliminaCookie(Me.Page)
        End If

        If Not _Seguridad.Valida(Me.User.Identity.Name, _
                                 CType(Session("Rol"), Integer), 1, _
                                 2, 55, 5) Then
            ' Redirect ends the current response by default, so the rest of the page does not run
            ' for a user without access.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        _Seguridad = Nothing

    End Sub

    ''' <summary>
    ''' The permission check runs on every request, before any first-load or postback work.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()

        If Not Me.Page.IsPostBack Then
            Me.lblUsuario.Text = Me.User.Identity.Name
            Call InicializaForma()
        Else
            If txtConfirma.Text = "SI" Then
                ' Resets the flag before closing, so a later postback for sorting or registering
                ' does not close the same line again.
                txtConfirma.Text = "NO"
                Call CierraSurtido()
            End If
        End If

    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, _
                                    ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) _
                                    Handles DGDatos.SortCommand
        Call refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, _
                                      ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) _
                                      Handles DGDatos.ItemDataBound
        ' The footer is bound after the data rows, so Items.Count at this point is the full number
        ' of rows shown.
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' The grid's Delete command is used to close a line rather than delete it. Cells 1, 2 and 3
    ''' hold the line keys and cell 5 the product ID.
    ''' </summary>
    Private Sub DGDatos_DeleteCommand(ByVal source As Object, _
                                      ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) _
                                      Handles DGDatos.DeleteCommand
        txtIDDocumentoSalida.Text = e.Item.Cells(1).Text
        txtIDDetalleSalida.Text = e.Item.Cells(2).Text
        txtIDSubDetalleSalida.Text = e.Item.Cells(3).Text
        txtIDProducto.Text = e.Item.Cells(5).Text
        ConfirmarCierre()

    End Sub

    ''' <summary>
    ''' Registers each checked row (checkbox in the last column) with the quantity in its textbox,
    ''' stopping at the first failure.
    ''' </summary>
    Private Sub cmdRegistraSurtido_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRegistraSurtido.ServerClick
        Dim _NumReg As Long
        Dim _IDDocumentoSalida As String
        Dim _IDDetalleSalida As Long
        Dim _IDSubDetalleSalida As Long
        Dim _CantidadSurtida As Double
        ' _ExisteCantidad records that some row was checked, _ExisteSurtido the result of the
        ' latest call, and _ExisteRegistro that at least one call succeeded.
        Dim _ExisteCantidad As Boolean = False
        Dim _ExisteRegistro As Boolean = False
        Dim _ExisteSurtido As Boolean = False

        For _NumReg = 0 To DGDatos.Items.Count - 1
            If CType(DGDatos.Items(_NumReg). _
                      Cells(DGDatos.Columns.Count - 1). _
                      Controls(1), _
                      CheckBox).Checked Then
                _ExisteCantidad = True

                _IDDocumentoSalida = DGDatos.Items(_NumReg). _
                                            Cells(1).Text

                _IDDetalleSalida = CType(DGDatos.Items(_NumReg). _
                                            Cells(2).Text, Long)
                _IDSubDetalleSalida = CType(DGDatos.Items(_NumReg). _
                                            Cells(3).Text, Long)
                _CantidadSurtida = CType(CType(DGDatos.Items(_NumReg). _
                                            Cells(DGDatos.Columns.Count - 2). _
                                            Controls(1), TextBox).Text, Double)

                _ExisteSurtido = SurtidoProducto(_IDDocumentoSalida, _
                                                 _IDDetalleSalida, _
                                                 _IDSubDetalleSalida, _
                                                 _CantidadSurtida)

                If Not _ExisteSurtido Then
                    Exit For
                Else
                    _ExisteRegistro = True
                End If

            End If
        Next

        ' With three rows checked and the second failing, the first is saved, the loop exits and
        ' the error is already shown. The grid is refreshed but no success message appears. If the
        ' first call fails, nothing was saved and the grid is not refreshed.
        If _ExisteCantidad Then
            If _ExisteSurtido Then
                Call refreshGrid()
                Common_Class.DisplayMsg(Me, _
                                        "Surtido de producto", _
                                        "Surtido de producto completado con exito", _
                                        False)
            Else
                If _ExisteRegistro Then
                    Call refreshGrid()
                End If
            End If
        Else
            Common_Class.DisplayMsg(Me, _
                                    "Surtido de producto", _
                                    "Seleccionar al menos un producto", _
                                    False)

        End If


    End Sub
End Class
