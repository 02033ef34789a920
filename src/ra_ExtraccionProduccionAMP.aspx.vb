' Drives a step-by-step handheld flow. It picks a product's pallets into a staging location, then
' distributes them into newly created containers and prints their labels. Each request shows one
' panel, and the current step name is stored per user under FormaActual through VariablesRF_Class,
' so Page_Load and the message-acknowledge button can resume it. Steps hand values such as
' IDBodega, CantidadSol, Cantidad, CantidadPendiente and PiezasTotales to each other through that
' per-user store rather than through fields. The order is container type, product, quantity, then
' location and pallet (repeated until the request is met), then distribution and printing.
Imports System.Math

Partial Class ra_ExtraccionProduccionAMP
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Returns True only when the user has exactly one warehouse and both company and role can be
    ''' resolved. It stores IDBodega in the per-user store and leaves Session Cia/Rol and the stored
    ''' IDCia/IDRol agreeing. Any failure puts the reason in lblMensaje and sets FormaActual to
    ''' frmMenu, so acknowledging the message takes the user to the menu.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim idUsuario As String, idBodega As Long, idTipoAjuste As String
        idBodega = 0
        ' Starts True and is only ever set to False afterwards, so each later check can fail it
        ' independently.
        _usuarioBodega = True
        Dim Obj As New UsuarioBodegaCompania_Class
        Dim Ds As DataSet
        Dim Escribe As New VariablesRF_Class

        idUsuario = User.Identity.Name
        lblMensaje.Text = vbNullString
        ' Obtienes las bodegas en las que puede trabajar el usuario
        Obj.IDUsuario = idUsuario
        Ds = Obj.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        'Si no hubo error
        If Obj.Err = False Then
            ' Si solo tiene un bodega, selecciona esa
            If Ds.Tables(0).Rows.Count = 1 Then
                ' Se obtiene la bodega
                idBodega = Ds.Tables(0).Rows(0)("IDBodega")
                Escribe.Escribe(User.Identity.Name, "IDBodega", idBodega.ToString)

                'Se obtiene Compania
                If Session("Cia") = Nothing Then
                    Escribe.SeleccionaProceso(User.Identity.Name, "IDCia")
                    If Escribe.Err = False Then
                        Session("Cia") = CLng(Escribe.Valor)
                    Else
                        _usuarioBodega = False
                    End If
                Else
                    Escribe.Escribe(User.Identity.Name, "IDCia", Session("Cia").ToString)
                End If
                'Se obtiene Rol
                If Session("Rol") = Nothing Then
                    Escribe.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Escribe.Err = False Then
                        Session("Rol") = CLng(Escribe.Valor)
                    Else
                        _usuarioBodega = False
                    End If
                Else
                    Escribe.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If

                ' Checked once after both lookups, so a single message covers a failure of either
                ' one.
                If _usuarioBodega = False Then
                    lblMensaje.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                    Escribe.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                End If
            Else
                _usuarioBodega = False
                lblMensaje.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
                Escribe.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
            End If
        Else
            _usuarioBodega = False
            lblMensaje.Text = Obj.ErrorStr
            Escribe.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
        End If

        ' Se libera la memoria
        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If

    End Function

    ''' <summary>
    ''' Rejects empty input before any lookup; otherwise the product must be accepted by
    ''' Producto_Class._ValidaProducto for the company stored under IDCia. Each failure leaves its
    ''' own text in lblMensaje for the message panel.
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim Obj As New Producto_Class
        Dim Escribe As New VariablesRF_Class

        If txtProducto.Text <> vbNullString Then
            If Obj._ValidaProducto(Escribe.ObtieneValor(User.Identity.Name, "IDCia"), txtProducto.Text.Trim, txtProducto.Text, False) = True Then
                _ValidaProducto = True
            Else
                lblMensaje.Text = "El producto no existe en la bodega.."
                _ValidaProducto = False
            End If
        Else
            lblMensaje.Text = "Debe ingresar un producto.."
            _ValidaProducto = False
        End If
    End Function

    ''' <summary>
    ''' Looks up the product's stock in the stored warehouse and company and accepts it only when
    ''' the first returned row has Cantidad above zero. That quantity is saved as CantidadDisp, the
    ''' upper limit _ValidaCantidadSolicitada enforces next; later rows are not considered.
    ''' </summary>
    Private Function _ValidaCantidadProducto() As Boolean
        Dim Obj As New Conjunto_Class
        Dim Escribe As New VariablesRF_Class
        Dim Ds As DataSet

        Obj.IDBodega = CInt(Escribe.ObtieneValor(User.Identity.Name, "IDBodega"))
        Obj.IDCompania = CInt(Escribe.ObtieneValor(User.Identity.Name, "IDCia"))
        Obj.IDProducto = txtProducto.Text.Trim

        Ds = Obj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaBuscaLocalidadProducto)
        If Obj.Err = False Then
            If Ds.Tables(0).Rows.Count > 0 Then
                ' Both the no-row case and the zero-quantity case give the same no-stock message.
                If Ds.Tables(0).Rows(0)("Cantidad") > 0 Then
                    Escribe.Escribe(User.Identity.Name, "CantidadDisp", Ds.Tables(0).Rows(0)("Cantidad"))
                    _ValidaCantidadProducto = True
                Else
                    lblMensaje.Text = "El producto no tiene inventario disponible.."
                    _ValidaCantidadProducto = False
                End If
            Else
                lblMensaje.Text = "El producto no tiene inventario disponible.."
                _ValidaCantidadProducto = False
            End If
        Else
            lblMensaje.Text = Obj.ErrorStr
            _ValidaCantidadProducto = False
        End If

    End Function


    ''' <summary>
    ''' Accepts only a numeric entry that matches, as exact text, the location suggested in
    ''' lblUbicacion. The argument is only tested for being numeric; the comparison reads
    ''' txtIDUbicacion directly.
    ''' </summary>
    Private Function _ValidaUbicacion(ByVal _IDUbicacion As String) As Boolean
        _ValidaUbicacion = False

        If IsNumeric(_IDUbicacion) Then
            If txtIDUbicacion.Text = lblUbicacion.Text Then
                _ValidaUbicacion = True
            Else
                lblMensaje.Text = "La ubicacion no corresponde, favor de dirigirse a la ubicacion " + lblUbicacion.Text
            End If
        Else
            lblMensaje.Text = "Debe de ser numerico la Ubicacion.."
        End If
    End Function

    ''' <summary>
    ''' Checks the typed quantity in order: numeric, above zero, not above CantidadDisp, and a whole
    ''' multiple of UnidadXCaja. Example with 12 units per box and 100 available: 36 passes, 30
    ''' fails the multiple test (remainder 6), and 120 fails on stock.
    ''' </summary>
    Private Function _ValidaCantidadSolicitada() As Boolean
        Dim Escribe As New VariablesRF_Class
        Dim CantidadDisponible As Double = Escribe.ObtieneValor(User.Identity.Name, "CantidadDisp")
        Dim UniXCaja As Double = Escribe.ObtieneValor(User.Identity.Name, "UnidadXCaja")
        _ValidaCantidadSolicitada = False
        If IsNumeric(txtCantidad.Text) Then
            'Si la cantidad ingresada es mayor a cero
            If CDbl(txtCantidad.Text) > 0 Then
                'Si todavia hay existencia suficiente, que puede ser menor a lo ingresado
                If CantidadDisponible >= CDbl(txtCantidad.Text) Then
                    ' Mod on Doubles with a zero UnidadXCaja gives NaN, which never equals 0, so a
                    ' zero box size always ends in the multiple-of message.
                    If CDbl(txtCantidad.Text) Mod UniXCaja = 0 Then
                        ' CantidadSol is the amount still to pick and Piezas keeps the original
                        ' request for the piece totals. CantidadPendiente is reset to 0 because a
                        ' fresh request carries nothing over from an earlier pallet.
                        Escribe.Escribe(User.Identity.Name, "CantidadSol", txtCantidad.Text)
                        Escribe.Escribe(User.Identity.Name, "Piezas", txtCantidad.Text)
                        Escribe.Escribe(User.Identity.Name, "CantidadPendiente", 0)
                        _ValidaCantidadSolicitada = True
                    Else
                        lblMensaje.Text = "La cantidad debe ser multiplo de " & UniXCaja
                    End If
                Else
                    lblMensaje.Text = "No se cuenta con inventario necesario.."
                End If
            Else
                lblMensaje.Text = "La cantidad debe ser mayor a 0"
            End If
        Else
            lblMensaje.Text = "La cantidad debe ser del tipo numerico.."
        End If

        Escribe = Nothing
    End Function

    ''' <summary>
    ''' Passes when the scanned pallet, trimmed, equals the pallet shown in lblPallet; the accepted
    ''' ID is stored as IDConjunto, which _Traspaso reads next.
    ''' </summary>
    Private Function _ValidaPallet(ByVal _IDPallet As String) As Boolean
        _ValidaPallet = False
        Dim Escribe As New VariablesRF_Class

        If TxtPallet.Text.Trim = lblPallet.Text.Trim Then
            Escribe.Escribe(User.Identity.Name, "IDConjunto", TxtPallet.Text.Trim)
            _ValidaPallet = True
        Else
            lblMensaje.Text = "El Pallet no corresponde, favor de digitar el pallet " + lblPallet.Text
        End If

        Escribe = Nothing

    End Function


    ''' <summary>
    ''' Splits _Cantidad off pallet _IDConjunto through DivisionConjunto_Class and returns True on
    ''' failure rather than success, which is why callers store the result in _DivisionError.
    ''' Whether the split creates a new lot is decided first, from the pallet's intake
    ''' configuration.
    ''' </summary>
    Private Function _DividirConjunto(ByRef _IDConjunto As String, ByRef _Cantidad As Double) As Boolean
        Dim Obj As New DivisionConjunto_Class
        Dim VariablesLORSANIX As New VariablesRF_Class
        Dim IDUsuario As String
        Dim IDRol As Integer
        Dim observaciones As String
        Dim IDFuncion As Integer
        Dim ObjConfiguracionIngreso As New ConfiguracionIngreso_Class
        Dim ObjConjunto As New Conjunto_Class
        Dim ObjDocumentoIngreso As New DocumentoIngreso_Class
        Dim GeneraLote As Boolean

        ObjConjunto.IDConjunto = _IDConjunto
        ObjConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        ' GeneraLote becomes True only when three things load without error: the pallet, its
        ' intake document, and the intake configuration for that document's warehouse, company and
        ' intake type. NuevoLoteArmadoIncompleto must also be exactly SI. Any lookup failure
        ' leaves it False, and the split still runs.
        If Not ObjConjunto.Err Then
            'Generar nuevo lote desmanifiestos completos y con cantidades sobrantes
            GeneraLote = False
            ObjDocumentoIngreso.IDDocumentoIngreso = ObjConjunto.IDDocumentoIngreso
            ObjDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
            If Not ObjDocumentoIngreso.Err Then
                ObjConfiguracionIngreso.IDBodega = ObjDocumentoIngreso.IDBodega
                ObjConfiguracionIngreso.IDCompania = ObjDocumentoIngreso.IDCompania
                ObjConfiguracionIngreso.IDTipoIngreso = ObjDocumentoIngreso.IDTipoIngreso
                ObjConfiguracionIngreso.SeleccionaProceso()
                If Not ObjConfiguracionIngreso.Err Then
                    If ObjConfiguracionIngreso.NuevoLoteArmadoIncompleto = "SI" Then
                        GeneraLote = True
                    End If
                End If
            End If
        End If


        _DividirConjunto = False
        IDUsuario = User.Identity.Name
        ' The role comes from the per-user store written by _usuarioBodega, not from the session.
        IDRol = VariablesLORSANIX.ObtieneValor(User.Identity.Name, "IDRol")

        observaciones = "Division de pallet, opcion Extraccion de produccion."
        ' IDFuncion 1 and the fixed observation text are passed unchanged to
        ' ControlDivisionConjunto.
        IDFuncion = 1

        Obj.ControlDivisionConjunto(_IDConjunto, IDUsuario, _Cantidad, IDRol, observaciones, IDFuncion, GeneraLote)

        ' Only an error raises the flag; on success the False assigned above stays.
        If Obj.Err = True Then
            _DividirConjunto = True
            lblMensaje.Text = Obj.ErrorStr
        End If

        ObjDocumentoIngreso = Nothing
        ObjConfiguracionIngreso = Nothing
        ObjConjunto = Nothing
        Obj = Nothing

    End Function

    ''' <summary>
    ''' Moves pallet IDConjunto, in warehouse IDBodega, to the location stored under
    ''' IDUbicacionDestino, using the stored role. Like _DividirConjunto it returns True on failure.
    ''' During picking the destination is IDUbicacionInicial, set by
    ''' _EscribeVariablesTipoContenedor; during _Distribuir it is IDUbicacionFinal.
    ''' </summary>
    Private Function _TraspasoConjunto(ByRef IDBodega As String, ByRef IDConjunto As String) As Boolean
        Dim Traspaso As New Traspaso_Class
        Dim Escribe As New VariablesRF_Class

        _TraspasoConjunto = False

        Traspaso.TraspasoInterno(IDConjunto, User.Identity.Name, CLng(IDBodega), CLng(Escribe.ObtieneValor(User.Identity.Name, "IDUbicacionDestino")), CInt(Escribe.ObtieneValor(User.Identity.Name, "IDRol")))

        If Traspaso.Err Then
            _TraspasoConjunto = True
            lblMensaje.Text = Traspaso.ErrorStr.ToString
        End If

        Traspaso = Nothing
        Escribe = Nothing
    End Function

    ''' <summary>
    ''' Moves the pallet stored as IDConjunto during distribution, splitting it first when it holds
    ''' more than Cantidad. Example: a pallet of 50 with Cantidad 10 is split; the new 10-piece
    ''' pallet is found by ConjuntoOrigen at IDUbicacionInicial, moved, and its ID replaces
    ''' IDConjunto. A pallet of 10 or fewer moves whole. Returns True on success, the opposite of
    ''' its helpers, and then stamps the pallet through _ActualizaConjunto.
    ''' </summary>
    Private Function _TraspasoDist() As Boolean

        Dim Obj As New Conjunto_Class
        Dim Escribe As New VariablesRF_Class
        Dim ds As DataSet
        Dim IDConjunto As String
        Dim Cantidad, CantidadTemp As Double
        Dim _DivisionError As Boolean = False
        IDConjunto = Escribe.ObtieneValor(User.Identity.Name, "IDConjunto")
        CantidadTemp = Escribe.ObtieneValor(User.Identity.Name, "CantidadConjunto") 'Guardamos la cantidad original del pallet
        Cantidad = Escribe.ObtieneValor(User.Identity.Name, "Cantidad") 'La cantidad que se va a extraer del pallet

        'Se revisa que tanto se va a extraer del pallet, si es menor o igual a lo que hay entonces no se hace nada, si es mayor entonces si se necesita dividir
        If CantidadTemp > Cantidad Then
            _DivisionError = _DividirConjunto(IDConjunto, Cantidad)
            'Si no hubo error
            If Not (_DivisionError) Then
                'Obtiene el id del conjunto que se genero
                Obj.ConjuntoOrigen = IDConjunto
                ' Limiting the search to IDUbicacionInicial finds the split-off pallet in the
                ' staging location, where distribution takes its pallets from.
                Obj.IDUbicacion = Escribe.ObtieneValor(User.Identity.Name, "IDUbicacionInicial")
                ds = Obj.SeleccionaBuscaGeneral(False)
                ' Reads the first row directly, so an empty result raises an exception; in
                ' _Distribuir the Try around this call catches it.
                IDConjunto = IIf(ds.Tables(0).Rows(0).IsNull("IDConjunto"), vbNullString, ds.Tables(0).Rows(0)("IDConjunto"))
                'Descontamos lo que se esta extrayendo
                Cantidad -= CantidadTemp
                _DivisionError = _TraspasoConjunto(ds.Tables(0).Rows(0)("IDBodega"), IDConjunto)
                'Se escribe la variable con el nuevo ID, porque lo que sigue va a utilizar el traspaso
                If Not (_DivisionError) Then
                    ' Storing the new ID lets _Distribuir pass it to Asociar right after this
                    ' returns.
                    Escribe.Escribe(User.Identity.Name, "IDConjunto", IDConjunto)
                End If
            End If
        Else
            _DivisionError = _TraspasoConjunto(Escribe.ObtieneValor(User.Identity.Name, "IDBodega"), IDConjunto)
            If Not (_DivisionError) Then
                Escribe.Escribe(User.Identity.Name, "IDConjunto", IDConjunto)
            Else
                ' Only this branch also records the failure text under Error.
                Escribe.Escribe(User.Identity.Name, "Error", lblMensaje.Text)
            End If
        End If

        Escribe = Nothing
        Obj = Nothing

        'Se devuelve valor positivo si no hubo error
        If _DivisionError = True Then
            _TraspasoDist = False
        Else
            '------Se actualiza el conjunto original con el que viene de manifiesto------'
            '------Como cambio la configuracion de lote de esta bodega, cuando se hace revision, se llena el lote fabricante
            _ActualizaConjunto(IDConjunto)
            _TraspasoDist = True
        End If
    End Function

    ''' <summary>
    ''' Picking counterpart of _TraspasoDist, called from cmdAceptarPallet: same split-then-move
    ''' logic, but the split-off pallet is looked up by ConjuntoOrigen alone, with no location
    ''' filter. On a whole-pallet move it rewrites Cantidad to the pallet's own quantity, so
    ''' cmdAceptarPallet subtracts what actually moved. Example: with 60 pending and a pallet of 30,
    ''' Cantidad goes from 60 to 30, leaving 30 pending.
    ''' </summary>
    Private Function _Traspaso() As Boolean

        Dim Obj As New Conjunto_Class
        Dim Escribe As New VariablesRF_Class
        Dim ds As DataSet
        Dim IDConjunto As String
        Dim Cantidad, CantidadTemp As Double
        Dim _DivisionError As Boolean = False
        IDConjunto = Escribe.ObtieneValor(User.Identity.Name, "IDConjunto")
        CantidadTemp = Escribe.ObtieneValor(User.Identity.Name, "CantidadConjunto") 'Guardamos la cantidad original del pallet
        Cantidad = Escribe.ObtieneValor(User.Identity.Name, "Cantidad") 'La cantidad que se va a extraer del pallet

        'Se revisa que tanto se va a extraer del pallet, si es menor o igual a lo que hay entonces no se hace nada, si es mayor entonces si se necesita dividir
        If CantidadTemp > Cantidad Then
            _DivisionError = _DividirConjunto(IDConjunto, Cantidad)
            'Si no hubo error
            If Not (_DivisionError) Then
                'Obtiene el id del conjunto que se genero
                Obj.ConjuntoOrigen = IDConjunto
                ds = Obj.SeleccionaBuscaGeneral(False)
                IDConjunto = IIf(ds.Tables(0).Rows(0).IsNull("IDConjunto"), vbNullString, ds.Tables(0).Rows(0)("IDConjunto"))
                'Descontamos lo que se esta extrayendo
                Cantidad -= CantidadTemp
                ' The split-off pallet is moved within the warehouse read from its own row.
                _DivisionError = _TraspasoConjunto(ds.Tables(0).Rows(0)("IDBodega"), IDConjunto)
                'Se escribe la variable con el nuevo ID, porque lo que sigue va a utilizar el traspaso
                If Not (_DivisionError) Then
                    Escribe.Escribe(User.Identity.Name, "IDConjunto", IDConjunto)
                End If
            End If
        Else
            _DivisionError = _TraspasoConjunto(Escribe.ObtieneValor(User.Identity.Name, "IDBodega"), IDConjunto)
            If Not (_DivisionError) Then
                Escribe.Escribe(User.Identity.Name, "IDConjunto", IDConjunto)
                Escribe.Escribe(User.Identity.Name, "Cantidad", CantidadTemp)
            End If
        End If

        Escribe = Nothing
        Obj = Nothing

        'Se devuelve valor positivo si no hubo error
        If _DivisionError = True Then
            _Traspaso = False
        Else
            '------Se actualiza el conjunto original con el que viene de manifiesto------'
            '------Como cambio la configuracion de lote de esta bodega, cuando se hace revision, se llena el lote fabricante
            _ActualizaConjunto(IDConjunto)
            _Traspaso = True
        End If
    End Function

    ''' <summary>
    ''' Decides, after a partial pallet, whether another location can be suggested. HFCount, a
    ''' hidden field, counts suggestions already made. While the product's pallet rows outnumber it,
    ''' the first row whose location is neither staging nor final goes into lblUbicacion and True is
    ''' returned. Otherwise the product is closed out and False is returned; the caller shows the
    ''' message panel, and since FormaActual is now frmDistribuir, acknowledging it opens
    ''' distribution.
    ''' </summary>
    Private Function _ExisteProductoPorRecolectar() As Boolean
        Dim Obj As New Conjunto_Class
        Dim Escribe As New VariablesRF_Class
        Dim Ds As DataSet, x, Cuantos As Integer
        _ExisteProductoPorRecolectar = False
        Obj.IDBodega = Escribe.ObtieneValor(User.Identity.Name, "IDBodega")
        Obj.IDCompania = Escribe.ObtieneValor(User.Identity.Name, "IDCia")
        Obj.IDProducto = Escribe.ObtieneValor(User.Identity.Name, "IDProducto")
        Ds = Obj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorProducto)
        If Obj.Err = False Then
            ' HFCount.Value is text; this comparison and the increment below depend on implicit
            ' numeric conversion.
            If Ds.Tables(0).Rows.Count > HFCount.Value Then
                For x = 0 To Ds.Tables(0).Rows.Count - 1
                    If Ds.Tables(0).Rows(x)("IDUbicacion") <> Escribe.ObtieneValor(User.Identity.Name, "IDUbicacionInicial") And Ds.Tables(0).Rows(x)("IDUbicacion") <> Escribe.ObtieneValor(User.Identity.Name, "IDUbicacionFinal") Then
                        lblUbicacion.Text = Ds.Tables(0).Rows(x)("IDUbicacion")
                        Exit For
                    End If
                Next

                HFCount.Value = CDbl(HFCount.Value) + 1
                ' Cleared so the operator must scan the newly suggested location.
                txtIDUbicacion.Text = vbNullString
                _ExisteProductoPorRecolectar = True
            Else
                'Los cuantos productos son conforme los va recolectando
                Cuantos = IIf(Escribe.ObtieneValor(User.Identity.Name, "CuantosProductos") = vbNullString, 0, Escribe.ObtieneValor(User.Identity.Name, "CuantosProductos"))
                Cuantos = Cuantos + 1
                Dim piezastot As Integer
                piezastot = IIf(Escribe.ObtieneValor(User.Identity.Name, "PiezasTotales") = vbNullString, 0, Escribe.ObtieneValor(User.Identity.Name, "PiezasTotales"))
                ' Adds the requested pieces minus what is still pending. Example: Piezas 100 with
                ' 20 pending adds 80 to PiezasTotales.
                piezastot = piezastot + CInt(Escribe.ObtieneValor(User.Identity.Name, "Piezas")) - CInt(Escribe.ObtieneValor(User.Identity.Name, "CantidadPendiente"))
                Escribe.Escribe(User.Identity.Name, "PiezasTotales", piezastot)
                Escribe.Escribe(User.Identity.Name, "CuantosProductos", Cuantos)
                lblCuantos.Text = Escribe.ObtieneValor(User.Identity.Name, "CuantosProductos") & " Productos"
                Escribe.Escribe(User.Identity.Name, "FormaActual", "frmDistribuir")
                lblMensaje.Text = "Poductos recolectados"

            End If
        Else
            lblMensaje.Text = Obj.ErrorStr
        End If
        Obj = Nothing
        Escribe = Nothing
    End Function

    ''' <summary>
    ''' Asks GeneraEtiqueta_Class to create _numContenedores containers of the stored container type
    ''' for the stored warehouse and company. On failure it returns False with the error in
    ''' lblMensaje.
    ''' </summary>
    Private Function GeneraEtiquetaContenedor(ByVal _numContenedores As Integer) As Boolean
        Dim iLorsanix As New VariablesRF_Class
        Dim oEtiq As New GeneraEtiqueta_Class
        GeneraEtiquetaContenedor = True

        oEtiq.InventarioContenedor(iLorsanix.ObtieneValor(User.Identity.Name, "IDBodega"), iLorsanix.ObtieneValor(User.Identity.Name, "IDCia"), iLorsanix.ObtieneValor(User.Identity.Name, "IDTipoContenedor"), User.Identity.Name, _numContenedores)
        If oEtiq.Err = True Then
            lblMensaje.Text = oEtiq.ErrorStr
            GeneraEtiquetaContenedor = False
        End If
        oEtiq = Nothing
        iLorsanix = Nothing
    End Function


    ' Devuelve el id del contenedor generado
    Private Function IDContenedor() As String
        ' Takes the highest IDContenedor by sorting descending and reading the first row;
        ' _Distribuir uses this as the ID of the container it just created. On error or with no
        ' rows the function returns Nothing.
        Dim Ds As DataSet
        Dim Obj As New Contenedor_Class

        Obj.CampoOrdena = "IDContenedor"
        Obj.TipoOrdena = "Desc"
        Ds = Obj.SeleccionaBusca()
        If Obj.Err = False Then
            If Ds.Tables(0).Rows.Count > 0 Then
                IDContenedor = Ds.Tables(0).Rows(0)("IDContenedor")
            End If
        End If
    End Function

    ' Pide el texto de la etiqueta para un contenedor
    Private Function Imprimir(ByVal _IDContenedor As String, ByVal _IDTipoContenedor As Integer, ByRef _CadenaEtiqueta As String, ByRef _Extension As String) As Boolean
        ' Fills _CadenaEtiqueta and _Extension with the label text for one container, using the
        ' stored warehouse and company and a count of one label. cmdImprimir calls it once per
        ' stored container and uses these outputs only after its loop.
        Dim Escribe As New VariablesRF_Class
        Dim ObjEtiq As New GeneraEtiqueta_Class
        Dim IDBodega As Long
        Dim IDCia As Long
        Dim IDUsuario As String
        Dim NumEtiq As Long

        IDBodega = Escribe.ObtieneValor(User.Identity.Name, "IDBodega")
        IDCia = Escribe.ObtieneValor(User.Identity.Name, "IDCia")
        IDUsuario = User.Identity.Name
        NumEtiq = 1

        ObjEtiq.Contenedor(IDBodega, IDCia, _IDTipoContenedor, _IDContenedor, IDUsuario, Fix(NumEtiq), _CadenaEtiqueta, _Extension)

        If ObjEtiq.Err = True Then
            lblMensaje.Text = ObjEtiq.ErrorStr
            Imprimir = False
        Else
            Imprimir = True
        End If
    End Function

    ' Genera Archivo
    Private Function GeneraArchivo(ByVal _Extension As String, ByVal _CadenaEtiqueta As String) As Boolean
        ' Writes the label text as a container-label file through GeneraEtiqueta_Class for the
        ' current user, with printer 0. On failure it returns False with the error in lblMensaje.
        Dim EnvioSocket As New GeneraEtiqueta_Class
        Dim IDUsuario As String
        Dim IDImpresora As Integer

        IDUsuario = User.Identity.Name
        IDImpresora = 0

        EnvioSocket.GeneraArchivo(IDUsuario, IDImpresora, GeneraEtiqueta_Class.TipoEtiqueta.Contenedor, _Extension, _CadenaEtiqueta, 1)
        If EnvioSocket.Err = True Then
            lblMensaje.Text = EnvioSocket.ErrorStr
            GeneraArchivo = False
        Else
            GeneraArchivo = True
        End If

    End Function

    ''' <summary>
    ''' Loads the aisle, sector and X/Y position of a location in the stored warehouse into the
    ''' labels that guide the operator. On failure the labels are cleared so values from an earlier
    ''' location do not remain.
    ''' </summary>
    Private Function _valoresUbicacion(ByVal _IDUbicacion As Integer) As Boolean
        Dim Obj As New Ubicacion_Class
        Dim Escribe As New VariablesRF_Class

        _valoresUbicacion = False
        Obj.IDBodega = Escribe.ObtieneValor(User.Identity.Name, "IDBodega")
        Obj.IDUbicacion = _IDUbicacion
        Obj.SeleccionaProceso()

        If Obj.Err = False Then
            LblPasillo.Text = Obj.NombrePasillo
            lblSector.Text = Obj.NombreSector
            lblPosX.Text = Obj.PosX
            lblPosY.Text = Obj.PosY
            _valoresUbicacion = True
        Else
            LblPasillo.Text = vbNullString
            lblSector.Text = vbNullString
            lblPosX.Text = vbNullString
            lblPosY.Text = vbNullString
            lblMensaje.Text = Obj.ErrorStr
        End If
        Escribe = Nothing
        Obj = Nothing

    End Function

    ''' <summary>
    ''' Runs once picking is done: works out how many containers the collected pieces need. For each
    ''' container it creates one, stores its ID as Contenedor1, Contenedor2 and so on, and moves
    ''' pallets from the staging location into it, linking each with Asociar. cmdImprimir later
    ''' reads ContenedoresTotales and these ContenedorN IDs. The button stays disabled while this
    ''' runs.
    ''' </summary>
    Private Sub _Distribuir()
        cmdDistribuir.Enabled = False
        Dim Cantidad As Double
        Dim CajaXConjunto As Double
        Dim CajaxCont As Double
        Dim Volumen As Double
        Dim Escribe As New VariablesRF_Class
        Dim Obj As New Conjunto_Class
        Dim Contenedores As Double
        Dim Ds As DataSet
        Dim Asigna As Boolean
        Dim HuboError As Boolean = False

        Dim I As Integer = 0
        Dim r As Integer = 0
        Dim c As Integer = 0
        Dim Cont As Integer

        'Switch de visible
        frmDistribuir.Visible = False
        CajaXConjunto = Escribe.ObtieneValor(User.Identity.Name, "CajaXConjunto")
        CajaxCont = Escribe.ObtieneValor(User.Identity.Name, "UnidadXCaja")
        Cantidad = Escribe.ObtieneValor(User.Identity.Name, "CajaXContenedor")
        ' Volumen is the number of pieces one container holds: units per box times boxes per
        ' container.
        Volumen = CajaxCont * Cantidad
        Contenedores = Escribe.ObtieneValor(User.Identity.Name, "PiezasTotales") / Volumen
        ' Assigning the Double to an Integer rounds to nearest, so the check below yields the
        ' ceiling. Example with Volumen 120: 250 pieces give 2.08, Cont 2, and 2.08 > 2 gives 3.
        ' 300 pieces give 2.5, rounded to 2, also 3. 310 pieces give 2.58, rounded to 3, which
        ' stays 3.
        Cont = Contenedores
        If Contenedores > Cont Then
            Contenedores = Cont + 1
        Else
            Contenedores = Cont
        End If
        Escribe.Escribe(User.Identity.Name, "ContenedoresTotales", Contenedores)


        ' The query below receives the user name as LoteFabricante (the value _ActualizaConjunto
        ' stamps on each moved pallet) and the staging location.
        Obj.LoteFabricante = User.Identity.Name
        Obj.IDUbicacion = Escribe.ObtieneValor(User.Identity.Name, "IDUbicacionInicial")
        If Obj.Err = False Then

            For II As Integer = 0 To Contenedores - 1
                GeneraEtiquetaContenedor(1)
                ' Read right after creating one container, so the highest ID is taken as that new
                ' container.
                Dim Cont1 As String = IDContenedor()
                Dim Cont2 As Integer
                Escribe.Escribe(User.Identity.Name, "Contenedor" & II + 1, Cont1)
                ' Up to 1001 query rounds per container; the loop ends early once Cont2 reaches
                ' Volumen.
                For c = 0 To 1000
                    Ds = Obj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaParaDistribuir)
                    For I = 0 To Ds.Tables(0).Rows.Count - 1
                        Try
                            ' Acum is empty until the first processed row writes it. Cont2 starts
                            ' at one container's box count and grows by that amount for each
                            ' further row. Example: with CajaXContenedor 10 and Volumen 120,
                            ' twelve rows are needed to reach 120.
                            If Escribe.ObtieneValor(User.Identity.Name, "Acum") = vbNullString Then
                                Cont2 = Escribe.ObtieneValor(User.Identity.Name, "CajaXContenedor")
                            Else
                                Cont2 += Escribe.ObtieneValor(User.Identity.Name, "CajaXContenedor")
                            End If

                            ' Each row's pallet becomes IDConjunto with its full quantity as
                            ' CantidadConjunto. Cantidad is set to one container's box count,
                            ' which tells _TraspasoDist how much to split off.
                            Escribe.Escribe(User.Identity.Name, "CantidadConjunto", Ds.Tables(0).Rows(I)("Cantidad"))  'Escribimos el nuevo conjunto a utilizar
                            Escribe.Escribe(User.Identity.Name, "IDConjunto", Ds.Tables(0).Rows(I)("IDConjunto"))
                            Escribe.Escribe(User.Identity.Name, "Cantidad", Escribe.ObtieneValor(User.Identity.Name, "CajaXContenedor"))
                            Escribe.Escribe(User.Identity.Name, "Acum", Cont2)
                            ' Switches the transfer destination from staging to the final location
                            ' for distribution moves.
                            Escribe.Escribe(User.Identity.Name, "IDUbicacionDestino", Escribe.ObtieneValor(User.Identity.Name, "IDUbicacionFinal"))
                            If _TraspasoDist() Then
                                Asociar(Cont1, Escribe.ObtieneValor(User.Identity.Name, "IDConjunto"), Escribe.ObtieneValor(User.Identity.Name, "IDRol"))
                                Asigna = True
                                ' Points FormaActual back at container-type selection so the next
                                ' cycle starts from the beginning.
                                Escribe.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaTipoContenedor")
                            End If  'Asociamos el contenedor al conjunto que se esta procesando con el tipo de contenedor que se solicito
                        Catch ex As Exception
                            ' A failure on one row is recorded and the loop continues with the
                            ' next row.
                            lblMensaje.Text = ex.Message
                            HuboError = True
                        End Try

                    Next
                    If Volumen <= Cont2 Then
                        Exit For
                    End If
                Next
                ' Reset for each container while Acum stays set, so later containers start from 0
                ' and add one box count per row.
                Cont2 = 0
            Next

        Else
            lblMensaje.Text = Obj.ErrorStr
            _ActivaForma("frmMuestraMensaje")
        End If
        Obj = Nothing
        Ds = Nothing
        cmdDistribuir.Enabled = True

        ' Asigna only becomes True after at least one pallet was moved and linked to a container.
        ' If none was, or any row failed, the operator sees the message form and stays where
        ' FormaActual points.
        If Asigna = False Or HuboError Then
            _ActivaForma("frmMuestraMensaje")
        Else
            _ActivaForma("frmSolicitaTipoContenedor")
        End If
        Escribe = Nothing

    End Sub



    ''' <summary>
    ''' Reloads the pallet by key and saves it with LoteFabricante set to the user name, the tag
    ''' _Distribuir passes to its pallet query.
    ''' </summary>
    Private Sub _ActualizaConjunto(ByVal _IDConjunto As String)
        ' Se modifican los datos en el loteXproducto
        Dim Obj As New Conjunto_Class
        Obj.IDConjunto = _IDConjunto
        Obj.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        Obj.LoteFabricante = User.Identity.Name
        Obj.Modifica()
    End Sub


    ''' <summary>
    ''' Deletes the user's stored variables, so the next visit finds no FormaActual and starts
    ''' fresh, then leaves for the main menu page.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim Obj As New VariablesRF_Class
        Obj.IDUsuario = User.Identity.Name
        Obj.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Response.Redirect("/Lorsanix/Radio/ra_Index.aspx")
    End Sub


    ''' <summary>
    ''' Binds the container types to dlIDTipoContenedor, whose item command later reads the command
    ''' argument as the type ID. With no types configured, the message panel is shown instead.
    ''' </summary>
    Private Sub _MuestraTipoContenedor()
        Dim Obj As New TipoContenedor_Class
        Dim Ds As DataSet
        Ds = Obj.Selecciona()
        If Ds.Tables(0).Rows.Count > 0 Then
            dlIDTipoContenedor.DataSource = Ds
            dlIDTipoContenedor.DataBind()
        Else
            lblMensaje.Text = "No hay tipos de contenedor configurados"
            _ActivaForma("frmMuestraMensaje")
        End If
    End Sub


    ''' <summary>
    ''' Shows one step panel and prepares its input by clearing and focusing the text box. It never
    ''' hides panels, so each caller hides the one it came from first. frmMenu ends the flow through
    ''' _MenuPrincipal; a name not listed shows nothing.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)

        Select Case NombreForma

            Case "frmImprimir"
                frmImprimir.Visible = True

            Case "frmDistribuir"
                frmDistribuir.Visible = True

            Case "frmSolicitaPallet"
                frmSolicitaPallet.Visible = True
                TxtPallet.Text = vbNullString
                SetFocus(TxtPallet)

            Case "frmSolicitaTipoContenedor"
                frmSolicitaTipoContenedor.Visible = True
                ' The container-type list is reloaded each time this panel opens.
                _MuestraTipoContenedor()

            Case "frmSolicitaUbicacion"
                frmSolicitaUbicacion.Visible = True
                txtIDUbicacion.Text = vbNullString
                SetFocus(txtIDUbicacion)

            Case "frmSolicitaCantidad"
                frmSolicitaCantidad.Visible = True
                txtCantidad.Text = vbNullString
                SetFocus(txtCantidad)

            Case "frmSolicitaProducto"
                frmSolicitaProducto.Visible = True
                txtProducto.Text = vbNullString
                SetFocus(txtProducto)

            Case "frmMenu"
                _MenuPrincipal()
                Exit Sub

            Case "frmMuestraMensaje"
                frmMuestraMensaje.Visible = True
        End Select
    End Sub


    ' Escribe según el elemento seleccionado de Tipo de contenedor  la unidades por caja, cajas por contenedor y los IDS de las ubicaciones
    Private Sub _EscribeVariablesTipoContenedor(ByRef _TipoContenedor As TipoContenedor_Class)
        ' Copies the selected container type's settings into the per-user store.
        ' IDUbicacionDestino starts as the staging location, so picking transfers land there until
        ' _Distribuir switches it to IDUbicacionFinal.
        Dim Escribe As New VariablesRF_Class
        Escribe.Escribe(User.Identity.Name, "IDTipoContenedor", _TipoContenedor.IDTipoContenedor)
        Escribe.Escribe(User.Identity.Name, "UnidadXCaja", _TipoContenedor.UnidadPorCaja)
        Escribe.Escribe(User.Identity.Name, "CajaXContenedor", _TipoContenedor.CajaXContenedor)
        Escribe.Escribe(User.Identity.Name, "IDUbicacionInicial", _TipoContenedor.IDUbicacionInicial)
        Escribe.Escribe(User.Identity.Name, "IDUbicacionFinal", _TipoContenedor.IDUbicacionFinal)
        Escribe.Escribe(User.Identity.Name, "IDUbicacionDestino", _TipoContenedor.IDUbicacionInicial)
    End Sub

    ''' <summary>
    ''' Links a container to a pallet for the current user and role; on error it shows the message
    ''' panel at once.
    ''' </summary>
    Private Sub Asociar(ByVal _IDContenedor As String, ByVal _IDConjunto As String, ByVal _IDRol As Integer)
        ' Se crea la instancia de la clase de asocia contenedor
        Dim Asocia As New AsociaContenedor_Class
        Dim IDUsuario As String
        IDUsuario = User.Identity.Name
        Asocia.AsociarConjunto(_IDContenedor, _IDConjunto, IDUsuario, _IDRol)
        If Asocia.Err = True Then
            lblMensaje.Text = Asocia.ErrorStr
            _ActivaForma("frmMuestraMensaje")
        End If
        Asocia = Nothing
    End Sub


    ''' <summary>
    ''' Runs only on the first request; postbacks are driven by the button handlers. A user who
    ''' passes _usuarioBodega resumes at the stored FormaActual. If none can be read, this page's
    ''' URL is recorded and the flow starts at container-type selection.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Escribe As New VariablesRF_Class
        If Not Page.IsPostBack Then
            If _usuarioBodega() Then
                ' Activa el formulario 
                Escribe.SeleccionaProceso(User.Identity.Name, "FormaActual")
                If Escribe.Err = False Then
                    _ActivaForma(Escribe.Valor)
                Else
                    Escribe.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/Traspasos/ra_ExtraccionProduccionAMP.aspx")
                    Escribe.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaTipoContenedor")
                    _ActivaForma("frmSolicitaTipoContenedor")
                End If
            Else
                ' Set again here, besides _usuarioBodega's own failure paths, so acknowledging the
                ' message always leads to the menu.
                Escribe.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                _ActivaForma("frmMuestraMensaje")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Moves on to quantity entry only when the product exists and has stock. IDProducto is stored
    ''' only after both checks pass; _ValidaCantidadProducto has already stored CantidadDisp for the
    ''' next step.
    ''' </summary>
    Protected Sub cmdAceptarProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarProducto.Click
        Dim Escribe As New VariablesRF_Class

        frmSolicitaProducto.Visible = False

        If _ValidaProducto() Then
            If _ValidaCantidadProducto() Then
                Escribe.Escribe(User.Identity.Name, "IDProducto", txtProducto.Text.Trim)
                Escribe.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaCantidad")
                _ActivaForma("frmSolicitaCantidad")
            Else
                _ActivaForma("frmMuestraMensaje")
            End If
        Else
            _ActivaForma("frmMuestraMensaje")
        End If
        Escribe = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling returns to container-type selection, the step before product entry.
    ''' </summary>
    Protected Sub cmdCancelarProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarProducto.Click
        Dim Escribe As New VariablesRF_Class
        frmSolicitaProducto.Visible = False
        Escribe.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaTipoContenedor")
        _ActivaForma("frmSolicitaTipoContenedor")
    End Sub


    ''' <summary>
    ''' Once the quantity passes, lists the product's pallets by highest IDConjunto first. It
    ''' suggests the first one whose location is neither staging nor final, so pallets already moved
    ''' there are skipped. The suggested location's details fill the guide labels before the
    ''' location step opens.
    ''' </summary>
    Protected Sub cmdAceptarCantidad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarCantidad.Click
        frmSolicitaCantidad.Visible = False
        Dim Conjunto As New Conjunto_Class
        Dim Ds As DataSet
        Dim Escribe As New VariablesRF_Class

        If _ValidaCantidadSolicitada() Then
            Conjunto.IDProducto = Escribe.ObtieneValor(User.Identity.Name, "IDProducto")
            Conjunto.IDBodega = Escribe.ObtieneValor(User.Identity.Name, "IDBodega")
            Conjunto.IDCompania = Escribe.ObtieneValor(User.Identity.Name, "IDCia")
            Conjunto.CampoOrdena = "IDConjunto"
            Conjunto.TipoOrdena = "Desc"
            Ds = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorProducto)
            'Obtiene informacion del traspaso solicitado
            If Conjunto.Err = False Then
                If Ds.Tables(0).Rows.Count > 0 Then
                    lblUbicacion.Text = vbNullString
                    Dim i As Integer
                    For i = 0 To Ds.Tables(0).Rows.Count - 1
                        If Ds.Tables(0).Rows(i)("IDUbicacion") <> Escribe.ObtieneValor(User.Identity.Name, "IDUbicacionInicial") And Ds.Tables(0).Rows(i)("IDUbicacion") <> Escribe.ObtieneValor(User.Identity.Name, "IDUbicacionFinal") Then
                            lblUbicacion.Text = Ds.Tables(0).Rows(i)("IDUbicacion")
                            Exit For
                        End If
                    Next
                    ' Empty here means every row sat in the staging or final location, so nothing
                    ' is left to pick.
                    If lblUbicacion.Text <> vbNullString Then

                        If _valoresUbicacion(CInt(lblUbicacion.Text)) = True Then
                            Escribe.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
                            _ActivaForma("frmSolicitaUbicacion")
                        Else
                            _ActivaForma("frmMuestraMensaje")
                        End If

                    Else
                        lblMensaje.Text = "No hay inventario disponible"
                        _ActivaForma("frmMuestraMensaje")
                    End If

                Else
                    lblMensaje.Text = "No se encuentran pallets disponibles"
                    _ActivaForma("frmMuestraMensaje")
                End If
            Else
                lblMensaje.Text = Conjunto.ErrorStr
                _ActivaForma("frmMuestraMensaje")
            End If
        Else
            _ActivaForma("frmMuestraMensaje")
        End If
        Conjunto = Nothing
        Escribe = Nothing

    End Sub

    ''' <summary>
    ''' Returns to product entry; the panel shown is the value read back from the store.
    ''' </summary>
    Protected Sub cmdCancelarCantidad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarCantidad.Click
        Dim Escribe As New VariablesRF_Class
        frmSolicitaCantidad.Visible = False
        Escribe.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaProducto")
        Escribe.SeleccionaProceso(User.Identity.Name, "FormaActual")
        _ActivaForma(Escribe.Valor)
        Escribe = Nothing
    End Sub

    ''' <summary>
    ''' Acknowledging a message resumes whatever step FormaActual holds; this is how paths that set
    ''' frmMenu or frmDistribuir take effect.
    ''' </summary>
    Protected Sub cmdAceptarMensaje_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarMensaje.Click
        Dim Escribe As New VariablesRF_Class
        frmMuestraMensaje.Visible = False
        Escribe.SeleccionaProceso(User.Identity.Name, "FormaActual")
        _ActivaForma(Escribe.Valor)
        Escribe = Nothing
    End Sub

    ''' <summary>
    ''' Once the scanned location matches, shows the first pallet of the product there (highest
    ''' IDConjunto) in lblPallet and lblProducto. It stores the amount to take as Cantidad, the
    ''' pallet's full quantity as CantidadConjunto, and its CajaXConjunto, so _Traspaso can split
    ''' when needed.
    ''' </summary>
    Protected Sub cmdAceptarUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarUbicacion.Click

        Dim Conjunto As New Conjunto_Class
        Dim Escribe As New VariablesRF_Class
        Dim Arm As New Armado_Class

        frmSolicitaUbicacion.Visible = False

        If _ValidaUbicacion(txtIDUbicacion.Text) = True Then
            Conjunto.IDBodega = Escribe.ObtieneValor(User.Identity.Name, "IDBodega")
            Conjunto.IDCompania = Escribe.ObtieneValor(User.Identity.Name, "IDCia")
            Conjunto.IDProducto = Escribe.ObtieneValor(User.Identity.Name, "IDProducto")
            Conjunto.IDUbicacion = CLng(txtIDUbicacion.Text)
            Conjunto.TipoOrdena = "Desc"
            Conjunto.CampoOrdena = "IDConjunto"
            Dim ds As DataSet

            ds = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacion)
            If Conjunto.Err = False Then
                lblPallet.Text = ds.Tables(0).Rows(0)("IDConjunto")
                lblProducto.Text = ds.Tables(0).Rows(0)("IDProducto") & " | " & ds.Tables(0).Rows(0)("NombreProducto")

                ' Example: a request of 100 with a pallet of 40 takes 40. With 60 pending and a
                ' pallet of 30, Cantidad is 60 and _Traspaso moves the whole 30. With 60 requested
                ' and a pallet of 80, the else branch takes 60 and _Traspaso splits the pallet.
                If Escribe.ObtieneValor(User.Identity.Name, "CantidadSol") >= ds.Tables(0).Rows(0)("Cantidad") Then

                    'Se revisa si hay algo pendiente desde el previo pallet
                    If CDbl(Escribe.ObtieneValor(User.Identity.Name, "CantidadPendiente")) > 0 Then
                        'Significa que hay algo pendiente, entonces la cantidad pendiente debe ser tipo label, porque ya se obtuvo que esta disponible
                        'Ahuora si se obtiene la cantidad a sacar del conjunto
                        lblCantidad.Text = Escribe.ObtieneValor(User.Identity.Name, "CantidadPendiente")
                        Escribe.Escribe(User.Identity.Name, "Cantidad", lblCantidad.Text)
                        'Se le escribe la cantidad original del conjunto para que se pueda dividir mas adelante, si es necesario
                        Escribe.Escribe(User.Identity.Name, "CantidadConjunto", ds.Tables(0).Rows(0)("Cantidad"))
                        'Se le escribe la cantidad por caja original
                        Escribe.Escribe(User.Identity.Name, "CajaXConjunto", ds.Tables(0).Rows(0)("CajaXConjunto"))
                        'Se inicializa pendiente
                        Escribe.Escribe(User.Identity.Name, "CantidadPendiente", 0)
                    Else
                        'Significa que no hay nada pendiente, entonces si la cantidad tiene que ser pues lo que esta disponible
                        'Ahuora si se obtiene la cantidad a sacar del conjunto
                        lblCantidad.Text = ds.Tables(0).Rows(0)("Cantidad")
                        Escribe.Escribe(User.Identity.Name, "Cantidad", lblCantidad.Text)
                        'Se le escribe la cantidad original del conjunto para que se pueda dividir mas adelante, si es necesario
                        Escribe.Escribe(User.Identity.Name, "CantidadConjunto", ds.Tables(0).Rows(0)("Cantidad"))
                        'Se le escribe la cantidad por caja original
                        Escribe.Escribe(User.Identity.Name, "CajaXConjunto", ds.Tables(0).Rows(0)("CajaXConjunto"))
                        'Se inicializa pendiente
                        Escribe.Escribe(User.Identity.Name, "CantidadPendiente", 0)
                    End If
                Else
                    'Pero si se tiene mas disponible que lo que se quiere, se toma de como lo desea
                    'Ahuora si se obtiene la cantidad a sacar del conjunto
                    lblCantidad.Text = Escribe.ObtieneValor(User.Identity.Name, "CantidadSol")
                    Escribe.Escribe(User.Identity.Name, "Cantidad", lblCantidad.Text)
                    'Se le escribe la cantidad original del conjunto para que se pueda dividir mas adelante, si es necesario
                    Escribe.Escribe(User.Identity.Name, "CantidadConjunto", ds.Tables(0).Rows(0)("Cantidad"))
                    'Se le escribe la cantidad por caja original
                    Escribe.Escribe(User.Identity.Name, "CajaXConjunto", ds.Tables(0).Rows(0)("CajaXConjunto"))
                End If

                ' The text box is cleared here and again by _ActivaForma.
                Escribe.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaPallet")
                TxtPallet.Text = vbNullString
                _ActivaForma("frmSolicitaPallet")
            Else
                lblMensaje.Text = Conjunto.ErrorStr
                _ActivaForma("frmMuestraMensaje")
            End If
        Else
            _ActivaForma("frmMuestraMensaje")
        End If
        Escribe = Nothing
        Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' Returns to quantity entry; the panel shown is the value read back from the store.
    ''' </summary>
    Protected Sub cmdCancelarUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarUbicacion.Click
        Dim Escribe As New VariablesRF_Class
        frmSolicitaUbicacion.Visible = False
        Escribe.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaCantidad")
        Escribe.SeleccionaProceso(User.Identity.Name, "FormaActual")
        _ActivaForma(Escribe.Valor)
        Escribe = Nothing
    End Sub


    ''' <summary>
    ''' CommandArgument carries the container type ID. After that type loads, its settings are
    ''' stored and product entry opens.
    ''' </summary>
    Private Sub dlIDTipoContenedor_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs) Handles dlIDTipoContenedor.ItemCommand
        Dim Obj As New TipoContenedor_Class
        Dim Escribe As New VariablesRF_Class

        frmSolicitaTipoContenedor.Visible = False

        Obj.IDTipoContenedor = CInt(e.CommandArgument)
        Obj.SeleccionaProceso(TipoContenedor_Class.OpcionConsulta.SeleccionaLlave)

        If Obj.Err = False Then
            ' llama procedimiento para escribir variables del tipo de contenedor seleccionado
            _EscribeVariablesTipoContenedor(Obj)
            ' Activa el siguiente formulario
            Escribe.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaProducto")
            _ActivaForma("frmSolicitaProducto")
        Else
            lblMensaje.Text = Obj.ErrorStr
            _ActivaForma("frmMuestraMensaje")
        End If

        Obj = Nothing
        Escribe = Nothing

    End Sub

    ''' <summary>
    ''' Leaves the flow for the main menu, which also deletes the user's stored variables.
    ''' </summary>
    Protected Sub cmdCancelarTipoContenedor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarTipoContenedor.Click
        frmSolicitaProducto.Visible = False
        _ActivaForma("frmMenu")
    End Sub


    ''' <summary>
    ''' An empty pallet entry does nothing and leaves the pallet panel visible. After the pallet
    ''' matches and the move succeeds, the remainder is CantidadSol minus Cantidad, stored as both
    ''' the new CantidadSol and CantidadPendiente. Example: 100 requested and 40 moved leaves 60.
    ''' </summary>
    Protected Sub cmdAceptarPallet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarPallet.Click
        Dim Escribe As New VariablesRF_Class

        If TxtPallet.Text <> vbNullString Then
            frmSolicitaPallet.Visible = False
            If _ValidaPallet(TxtPallet.Text) = True Then
                If _Traspaso() = True Then
                    Dim pend As Double

                    pend = CDbl(Escribe.ObtieneValor(User.Identity.Name, "CantidadSol")) - CDbl(Escribe.ObtieneValor(User.Identity.Name, "Cantidad"))
                    Escribe.Escribe(User.Identity.Name, "CantidadSol", pend)
                    Escribe.Escribe(User.Identity.Name, "CantidadPendiente", pend)

                    ' A positive remainder loops back to the location step with the next suggested
                    ' location.
                    If pend > 0 Then

                        If _ExisteProductoPorRecolectar() Then
                            _ActivaForma("frmSolicitaUbicacion")
                        Else
                            _ActivaForma("frmMuestraMensaje")
                        End If
                    Else

                        Dim Cuantos, piezas, piezastot As Integer
                        Cuantos = IIf(Escribe.ObtieneValor(User.Identity.Name, "CuantosProductos") = vbNullString, 0, Escribe.ObtieneValor(User.Identity.Name, "CuantosProductos"))
                        Cuantos = Cuantos + 1

                        piezas = CInt(Escribe.ObtieneValor(User.Identity.Name, "Piezas"))
                        piezastot = IIf(Escribe.ObtieneValor(User.Identity.Name, "PiezasTotales") = vbNullString, 0, Escribe.ObtieneValor(User.Identity.Name, "PiezasTotales"))

                        ' The product is complete here, so its whole requested Piezas is added to
                        ' the running total.
                        piezastot = piezastot + piezas
                        Escribe.Escribe(User.Identity.Name, "PiezasTotales", piezastot)
                        Escribe.Escribe(User.Identity.Name, "CuantosProductos", Cuantos)
                        ' With FormaActual at frmDistribuir, acknowledging the message below opens
                        ' the distribution panel.
                        Escribe.Escribe(User.Identity.Name, "FormaActual", "frmDistribuir")
                        lblCuantos.Text = Escribe.ObtieneValor(User.Identity.Name, "CuantosProductos") & " Productos"
                        lblMensaje.Text = "Poductos recolectados"
                        _ActivaForma("frmMuestraMensaje")
                    End If
                Else
                    _ActivaForma("frmMuestraMensaje")
                End If
            Else
                _ActivaForma("frmMuestraMensaje")
            End If
        End If
        Escribe = Nothing
    End Sub


    Protected Sub cmdCancelarPallet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarPallet.Click
        Dim Escribe As New VariablesRF_Class
        frmSolicitaPallet.Visible = False
        Escribe.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
        Escribe.SeleccionaProceso(User.Identity.Name, "FormaActual")
        _ActivaForma(Escribe.Valor)
        Escribe = Nothing
    End Sub

    ''' <summary>
    ''' Starts another product. CuantosProductos and PiezasTotales keep accumulating, because in
    ''' this page only _MenuPrincipal removes them.
    ''' </summary>
    Protected Sub cmdAgregar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAgregar.Click
        Dim Escribe As New VariablesRF_Class
        frmDistribuir.Visible = False

        Escribe.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaProducto")
        _ActivaForma("frmSolicitaProducto")
    End Sub


    Protected Sub cmdDistribuir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDistribuir.Click
        ' Runs _Distribuir on its own thread and loops until it finishes, so its panel and label
        ' changes are in place before the page renders.
        Dim _hilo As New System.Threading.Thread(AddressOf _Distribuir)
        _hilo.Start()
        While _hilo.IsAlive = True
            'Nada que hacer mientras el hilo siga vivo
        End While

        _hilo.Abort()
    End Sub

    ''' <summary>
    ''' Requests label text for each container ID stored by _Distribuir, stopping at the first
    ''' failure. After the loop it writes the label file once, only if every request succeeded. With
    ''' ContenedoresTotales at 0 nothing runs and the user is told to select a container.
    ''' </summary>
    Protected Sub cmdImprimir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdImprimir.Click
        Dim Escribe As New VariablesRF_Class
        Dim i As Integer
        Dim IDContenedor As String
        Dim IDTipoContenedor As Integer
        Dim CadenaEtiqueta, Extension As String
        Dim _IniciaImpresion As Boolean = False
        Dim Exito As Boolean = False
        frmImprimir.Visible = False
        For i = 1 To Escribe.ObtieneValor(User.Identity.Name, "ContenedoresTotales")
            _IniciaImpresion = True
            IDContenedor = Escribe.ObtieneValor(User.Identity.Name, "Contenedor" & i)
            IDTipoContenedor = Escribe.ObtieneValor(User.Identity.Name, "IDTipoContenedor")
            Exito = Imprimir(IDContenedor, IDTipoContenedor, CadenaEtiqueta, Extension)
            If Not (Exito) Then
                Exit For
            End If
        Next

        If _IniciaImpresion = True Then
            If Exito = True Then
                ' Genera archivo
                Exito = GeneraArchivo(Extension, CadenaEtiqueta)
                If Exito Then
                    lblMensaje.Text = "Impresión completada con exito"
                    ' After a successful print the next cycle starts at container-type selection.
                    Escribe.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaTipoContenedor")
                End If
            End If
        Else
            lblMensaje.Text = "Seleccionar al menos un contenedor"
        End If
        ' Every outcome, success or failure, ends on the message form.
        _ActivaForma("frmMuestraMensaje")

        Escribe = Nothing

    End Sub
End Class
