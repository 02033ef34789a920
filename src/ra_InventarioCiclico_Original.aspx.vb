Imports System.Web.UI.MobileControls
Imports System.Data.SqlClient

''' <summary>
''' Mobile page holding every form of the counting workflow; which form is visible is decided by
''' _ActivaForma from the stored "FormaActual" value, not by the page's own view of where the user
''' was.
''' </summary>
Public Class ra_InventarioCiclico_Original
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "variables"

    ''' <summary>
    ''' Scratch copy of the current warehouse, location, company, product, quantity and factor. A
    ''' new page instance, and so a new empty object, is built for every request, so methods refill
    ''' fields from the stored per-user variables; several of them test a field against Nothing,
    ''' which for a numeric field means zero, to decide whether to reload it.
    ''' </summary>
    Private _DatosInventario As New DatosInventario_Class
    ''' <summary>
    ''' Row count left by the last _CargaProductos call; _ActivafrmSeleccionProductoVista reads it
    ''' right after the call to choose between the result list and frmError.
    ''' </summary>
    Private _nProductos As Integer
    ''' <summary>
    ''' List commands are rebuilt in Page_Load on every request, including postbacks, because the
    ''' ShowItemCommands handlers add these objects to their lists each time a list item's commands
    ''' are shown.
    ''' </summary>
    Private cmdSelArmado As ObjectListCommand
    Public cmdSelCia As ObjectListCommand
    Public cmdSelProductosVista As ObjectListCommand
    Public cmdElimProductos As ObjectListCommand
#End Region

#Region "Metodos Privados"

    ''' <summary>
    ''' Joins, in request order, every request parameter key that starts with "_ctl" (InStr
    ''' returning 1 means a match at position one). The loop stops after the key "ASP.NET_SessionId"
    ''' has been examined or when all keys have been visited; for keys "_ctl0:a", "x", "_ctl1" the
    ''' result is "_ctl0:a_ctl1".
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim nCont As Double = 0
        Dim CadenaFlujo As String
        Dim nombre As String
        Do
            nombre = Page.Request.Params.Keys(CInt(nCont))
            If InStr(nombre, "_ctl") = 1 Then
                CadenaFlujo = CadenaFlujo & nombre
            End If
            nCont = nCont + 1
        Loop While nCont < Page.Request.Params.Count And nombre <> "ASP.NET_SessionId"

        Return CadenaFlujo
    End Function


#Region "Manejo de Tablas en BD"

    ''' <summary>
    ''' Deletes the counted record of one product at the current location. All four keys come from
    ''' the stored variables rather than from the form, so they must have been written earlier in
    ''' the flow: bodega by _UsuarioBodega, location by _PreparaInvUbicacion, company by the company
    ''' step and product by _ValidaProducto. Returns True when the delete raised no error, otherwise
    ''' leaves the object's message in lblErrorMsg for the caller's frmError.
    ''' </summary>
    Private Function _EliminaUbicacionProductoInventario() As Boolean

        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class
        Dim oUbicacionProductoInventario As New UbicacionProductoInventario_Class
        Dim CadenaFlujo As String = Me.User.Identity.Name
        Dim nResultado As Boolean = False

        _DatosInventario.IDBodega = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        _DatosInventario.IDUbicacion = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
        _DatosInventario.IDCompania = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
        _DatosInventario.IDProducto = Variable.ObtieneValor(Me.User.Identity.Name, "IDProducto")

        oUbicacionProductoInventario.IDBodega = _DatosInventario.IDBodega
        oUbicacionProductoInventario.IDUbicacion = _DatosInventario.IDUbicacion
        oUbicacionProductoInventario.IDCompania = _DatosInventario.IDCompania
        oUbicacionProductoInventario.IDProducto = _DatosInventario.IDProducto

        oUbicacionProductoInventario.Elimina()
        If oUbicacionProductoInventario.Err = False Then
            nResultado = True
        Else
            lblError.Text = oUbicacionProductoInventario.ErrorStr
        End If

        oUbicacionProductoInventario = Nothing
        Variable = Nothing

        Return nResultado

    End Function


    ''' <summary>
    ''' Binds olProductos with the products already counted at the current location, queried with
    ''' the PorUbicacion option. A missing stored bodega, a query error, an exception or an empty
    ''' result each leave a message in lblErrorMsg and return False; cmdVistaProducto_Click relies
    ''' on that message being set to decide whether to show frmError.
    ''' </summary>
    Private Function _ConsultaProducto() As Boolean

        Dim oListaProductos As ObjectList = CType(PanelConsultaProducto.Content.FindControl("olProductos"), ObjectList)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class
        Dim oUbicacionProductoInventario As New UbicacionProductoInventario_Class
        Dim DataSetProductos As DataSet
        Dim Bodega As Long
        Dim Ubicacion As Long
        Dim Compania As Long
        Dim CadenaFlujo As String = Me.User.Identity.Name
        Dim nResultado As Boolean = False

        Variable.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        ' Both conditions are needed: SeleccionaProceso can succeed yet find no value for the key,
        ' and the later CLng needs an actual number.
        If Variable.Err = False And Variable.Valor <> Nothing Then

            Bodega = CLng(Variable.Valor)
            Ubicacion = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
            ' The company here comes from Session("Cia"), while the rest of the page reads it from
            ' the stored "IDCompania" variable.
            Compania = CLng(Session("Cia"))
            oUbicacionProductoInventario.IDBodega = Bodega
            oUbicacionProductoInventario.IDUbicacion = Ubicacion
            oUbicacionProductoInventario.IDCompania = Compania
            oUbicacionProductoInventario.IDUsuario = Me.User.Identity.Name

            Try
                DataSetProductos = oUbicacionProductoInventario.Selecciona(UbicacionProductoInventario_Class.OpcionConsulta.PorUbicacion)
                If oUbicacionProductoInventario.Err = False Then
                    If DataSetProductos.Tables(0).Rows.Count > 0 Then
                        oListaProductos.DataSource = DataSetProductos
                        oListaProductos.DataBind()
                        nResultado = True
                    Else
                        lblError.Text = "La ubicación no tiene productos en inventario ciclico"
                    End If
                Else
                    lblError.Text = oUbicacionProductoInventario.ErrorStr
                End If

            Catch ex As Exception
                lblError.Text = ex.Message
                ' The Stop only halts when a debugger is attached; otherwise the exception message
                ' is simply left in lblErrorMsg and the method returns False.
                If System.Diagnostics.Debugger.IsAttached Then Stop
            End Try

        Else
            lblError.Text = "Falta valor de bodega en la cual esta firmado"

        End If

        oUbicacionProductoInventario = Nothing
        Variable = Nothing
        ' The guard is needed because DataSetProductos stays Nothing when the bodega check fails
        ' or Selecciona throws before assigning it.
        If Not DataSetProductos Is Nothing Then
            DataSetProductos.Dispose()
            DataSetProductos = Nothing
        End If

        Return nResultado

    End Function

    ''' <summary>
    ''' Searches products of the stored company whose data matches the trimmed text typed on
    ''' frmBuscaProducto and binds them to olProductosVista. _nProductos is reset to zero first, so
    ''' any failure path, whether an error or an empty result, leaves zero and makes the caller fall
    ''' through to frmError with the message set here.
    ''' </summary>
    Private Sub _CargaProductos()
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim objTextProducto As TextBox = CType(PanelBuscaProducto.Content.FindControl("txtNombreProducto"), TextBox)
        Dim objlstProductos As ObjectList = CType(PanelSeleccionProductoVista.Content.FindControl("olProductosVista"), ObjectList)
        Dim DataSetProductos As DataSet
        Dim oProducto As New Producto_Class
        Dim VariablesRF As New VariablesRF_Class
        _nProductos = 0
        _DatosInventario.IDCompania = CLng(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
        oProducto.IDCompania = _DatosInventario.IDCompania
        oProducto.ValorBusca = Trim(objTextProducto.Text)
        DataSetProductos = oProducto.SeleccionaBuscaRF()
        If oProducto.Err = False Then
            _nProductos = DataSetProductos.Tables(0).Rows.Count
            If _nProductos > 0 Then
                objlstProductos.DataSource = DataSetProductos
                objlstProductos.DataBind()
            Else
                lblError.Text = "No existen productos con el nombre indicado"
            End If
        Else
            lblError.Text = oProducto.ErrorStr
        End If
        VariablesRF = Nothing
        oProducto = Nothing
        If Not DataSetProductos Is Nothing Then
            DataSetProductos.Dispose()
            DataSetProductos = Nothing
        End If
        Exit Sub

    End Sub


    ''' <summary>
    ''' Tells InventarioCiclico_Class that this user is leaving the count of the stored bodega and
    ''' location without closing it; used by the cancel button of product selection just before
    ''' returning to the menu, which then clears all of the user's variables.
    ''' </summary>
    Private Function _SalirConteo() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class
        Dim oInventarioCiclico As New InventarioCiclico_Class
        Dim nResultado As Boolean = False
        _DatosInventario.IDBodega = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        _DatosInventario.IDUbicacion = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
        oInventarioCiclico.SalirConteo(_DatosInventario.IDBodega, _DatosInventario.IDUbicacion, Me.User.Identity.Name)
        If oInventarioCiclico.Err = False Then
            nResultado = True
        Else
            lblError.Text = oInventarioCiclico.ErrorStr
        End If
        Variable = Nothing
        oInventarioCiclico = Nothing
        Return nResultado

    End Function

    ''' <summary>
    ''' Closes the count of the stored location for this user. Per the confirmation text shown on
    ''' frmConfirmaCerrarUbicacion, products not declared are then treated as counted at zero.
    ''' Returns True on success; on error the message goes to lblErrorMsg.
    ''' </summary>
    Private Function _CierraUbicacion()
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class
        Dim oInventarioCiclico As New InventarioCiclico_Class
        Dim nResultado As Boolean = False

        _DatosInventario.IDBodega = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        _DatosInventario.IDUbicacion = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
        oInventarioCiclico.CierraConteoUbicacion(_DatosInventario.IDBodega, _DatosInventario.IDUbicacion, Me.User.Identity.Name)
        If oInventarioCiclico.Err = False Then
            nResultado = True
        Else
            lblError.Text = oInventarioCiclico.ErrorStr
        End If

        Variable = Nothing
        oInventarioCiclico = Nothing

        Return nResultado

    End Function

    ''' <summary>
    ''' Registers the counted quantity for the current product and location. Cantidad is not
    ''' reloaded here: it must already hold the value parsed by _ValidaCantidad and scaled by
    ''' _ConvierteCantidadAPzas earlier in the same request, which is why cmdAceptaCantidad_Click
    ''' calls those first. The expiry date and box data are read from variables the validators wrote
    ''' during that same click.
    ''' </summary>
    Private Function _RegistraProducto() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class
        Dim oInventarioCiclico As New InventarioCiclico_Class
        Dim nResultado As Boolean = False

        _DatosInventario.IDBodega = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        _DatosInventario.IDUbicacion = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
        _DatosInventario.IDCompania = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
        _DatosInventario.IDProducto = Variable.ObtieneValor(Me.User.Identity.Name, "IDProducto")

        Dim FechaCad As String = Variable.ObtieneValor(Me.User.Identity.Name, "FechaCaducidad")
        Dim CajaXConjunto As String = Variable.ObtieneValor(Me.User.Identity.Name, "CajaXConjunto")
        Dim UnidadXCaja As String = Variable.ObtieneValor(Me.User.Identity.Name, "UnidadXCaja")

        ' No stored date means the product's configuration did not ask for one, since
        ' _ValidaFechaCaducidad deletes the variable in that case; otherwise the text written with
        ' CStr is turned back into a date by ConvierteFecha.
        If FechaCad = Nothing Then
            _DatosInventario.FechaCaducidad = Nothing
        Else
            _DatosInventario.FechaCaducidad = ConvierteFecha(FechaCad)
        End If

        ' The last two arguments are passed as Nothing.
        oInventarioCiclico.RegistraProducto(_DatosInventario.IDBodega, _DatosInventario.IDUbicacion, _
                                            _DatosInventario.IDCompania, _DatosInventario.IDProducto, _DatosInventario.Cantidad, _
                                            _DatosInventario.FechaCaducidad, CajaXConjunto, UnidadXCaja, Nothing, Nothing)

        If oInventarioCiclico.Err = False Then
            nResultado = True
        Else
            lblError.Text = oInventarioCiclico.ErrorStr
        End If

        Variable = Nothing
        oInventarioCiclico = Nothing

        Return nResultado

    End Function

    ''' <summary>
    ''' Reads the quantity already recorded for this product at the location and expresses it in
    ''' counting units by dividing by the conversion factor, so the figure matches what the user
    ''' types. With a stored quantity of 48 and a factor of 12 the label shows 4. A lookup error
    ''' yields 0. _ObtieneDatosProducto must run first so the factor and keys are set.
    ''' </summary>
    Private Function _ObtieneCantidadContada() As Double

        Dim oUbicacionProductoInventario As New UbicacionProductoInventario_Class
        Dim nCantidad As Double

        oUbicacionProductoInventario.IDBodega = _DatosInventario.IDBodega
        oUbicacionProductoInventario.IDUbicacion = _DatosInventario.IDUbicacion
        oUbicacionProductoInventario.IDCompania = _DatosInventario.IDCompania
        oUbicacionProductoInventario.IDProducto = _DatosInventario.IDProducto

        oUbicacionProductoInventario.SeleccionaProceso()
        If oUbicacionProductoInventario.Err = False Then
            nCantidad = oUbicacionProductoInventario.Cantidad / _DatosInventario.FactorConversionCantidad
        Else
            nCantidad = 0
        End If

        oUbicacionProductoInventario = Nothing
        Return nCantidad

    End Function

    ''' <summary>
    ''' Loads the product name and exit unit, and chooses the factor between counting units and
    ''' pieces. When the product's CriterioSurtido says SurtidoConCajas = "SI", the factor is the
    ''' unit's FactorSalidaAlmacen if that exceeds 1, else UnidadXCaja of the largest armado, else
    ''' 1; otherwise it is 1. For example, FactorSalidaAlmacen 1 and a largest armado of 24 units
    ''' per box give 24.
    ''' </summary>
    Private Sub _ObtieneDatosProducto()

        Dim Variable As New VariablesRF_Class
        Dim oProducto As New Producto_Class
        Dim oUnidadProducto As New UnidadProducto_Class
        Dim oCriterioSurtido As New CriterioSurtido_Class
        Dim oArmado As New Armado_Class

        ' For the Long field, comparing with Nothing is comparing with zero, so an unset company
        ' is reloaded from the stored variable; the product key is reloaded when the string is
        ' empty.
        If _DatosInventario.IDCompania = Nothing Then
            _DatosInventario.IDCompania = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
        End If
        If _DatosInventario.IDProducto = Nothing Then
            _DatosInventario.IDProducto = Variable.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        End If

        oProducto.IDCompania = _DatosInventario.IDCompania
        oProducto.IDProducto = _DatosInventario.IDProducto
        oProducto.SeleccionaProceso()
        If oProducto.Err = False Then
            _DatosInventario.NombreProducto = oProducto.Nombre
            _DatosInventario.IDUnidadMedidaSalida = oProducto.IDUnidadMedidaSalida
            oCriterioSurtido.IDCompania = oProducto.IDCompania
            oCriterioSurtido.IDProducto = oProducto.IDProducto
            oCriterioSurtido.SeleccionaProceso()
            If oCriterioSurtido.SurtidoConCajas = "SI" Then
                oUnidadProducto.IDUnidadProducto = oProducto.IDUnidadProducto
                oUnidadProducto.SeleccionaProceso()
                If oUnidadProducto.FactorSalidaAlmacen > 1 Then
                    _DatosInventario.FactorConversionCantidad = oUnidadProducto.FactorSalidaAlmacen
                Else
                    oArmado.IDCompania = oProducto.IDCompania
                    oArmado.IDProducto = oProducto.IDProducto
                    oArmado.MaximaPresentacion()
                    If oArmado.Err = False Then
                        _DatosInventario.FactorConversionCantidad = oArmado.UnidadXCaja
                    Else
                        _DatosInventario.FactorConversionCantidad = 1
                    End If
                End If
            Else
                _DatosInventario.FactorConversionCantidad = 1
            End If
            ' The factor is stored because later postbacks need it: _ValidaCantidadVsCapacidad and
            ' _ConvierteCantidadAPzas read it from this variable, not from _DatosInventario. If
            ' the product lookup fails, nothing is written and any earlier value remains.
            Variable.Escribe(Me.User.Identity.Name, "FactorConversionCantidad", CStr(_DatosInventario.FactorConversionCantidad))
        End If
        oCriterioSurtido = Nothing
        Variable = Nothing
        oProducto = Nothing
        oUnidadProducto = Nothing

    End Sub

#End Region

    ''' <summary>
    ''' Builds and caches a readable location description of the form "id S sector P aisle L side PX
    ''' x PY y"; for location 1050, sector 2, aisle A, side 1 and position 3,4 it gives "1050 S 2 P
    ''' A L 1 PX 3 PY 4". The cache lives only for this request, because _DatosInventario is rebuilt
    ''' per request. If the location lookup fails, the name stays unset and that is returned.
    ''' </summary>
    Private Function _ObtenDatosUbicacion() As String
        Dim oUbicacion As New Ubicacion_Class
        Dim Variable As New VariablesRF_Class
        Dim sCadena As String

        If _DatosInventario.IDBodega = Nothing Then
            _DatosInventario.IDBodega = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        End If
        If _DatosInventario.IDUbicacion = Nothing Then
            _DatosInventario.IDUbicacion = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
        End If
        If _DatosInventario.NombreUbicacion = Nothing Then
            oUbicacion.IDBodega = _DatosInventario.IDBodega
            oUbicacion.IDUbicacion = _DatosInventario.IDUbicacion
            oUbicacion.SeleccionaProceso()
            If oUbicacion.Err = False Then
                _DatosInventario.NombreUbicacion = oUbicacion.IDUbicacion.ToString & _
                                                   " S " & oUbicacion.IDSector.ToString & " P "
                _DatosInventario.NombreUbicacion += oUbicacion.IDPasillo & " L " & oUbicacion.IDLado.ToString & _
                                                   " PX "
                _DatosInventario.NombreUbicacion += oUbicacion.PosX.ToString & _
                                                   " PY " & oUbicacion.PosY.ToString
            End If
        End If
        oUbicacion = Nothing
        Variable = Nothing
        Return _DatosInventario.NombreUbicacion

    End Function

    ''' <summary>
    ''' Returns True when SeleccionaBuscaGeneral finds no rows for the current bodega and location,
    ''' and also when the query reports an error, since the result starts as True.
    ''' cmdAceptaUbicacion_Click uses it to decide whether to ask first if the location holds any
    ''' product, or to go straight to product selection.
    ''' </summary>
    Private Function _EsInicio() As Boolean
        Dim oUbicacionProductoInventario As New UbicacionProductoInventario_Class
        Dim DataSetGeneral As DataSet
        Dim nResultado As Boolean = True

        oUbicacionProductoInventario.IDBodega = _DatosInventario.IDBodega
        oUbicacionProductoInventario.IDUbicacion = _DatosInventario.IDUbicacion
        DataSetGeneral = oUbicacionProductoInventario.SeleccionaBuscaGeneral()
        If oUbicacionProductoInventario.Err = False Then
            If DataSetGeneral.Tables(0).Rows.Count > 0 Then
                nResultado = False
            End If
        End If

        If Not DataSetGeneral Is Nothing Then
            DataSetGeneral.Dispose()
            DataSetGeneral = Nothing
        End If

        Return nResultado

    End Function


    ''' <summary>
    ''' Prepares the chosen location for a cyclic count. IDUbicacion is the value just parsed by
    ''' _ValidaUbicacion in this request; it is written to the stored variables only after the
    ''' preparation succeeds, so later postbacks see the new location only once it is ready.
    ''' </summary>
    Private Function _PreparaInvUbicacion() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class
        Dim oInventarioCiclico As New InventarioCiclico_Class
        Dim nResultado As Boolean = False
        _DatosInventario.IDBodega = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        oInventarioCiclico.PreparaInventarioUbicacion(_DatosInventario.IDBodega, _DatosInventario.IDUbicacion, Me.User.Identity.Name)
        If oInventarioCiclico.Err = False Then
            nResultado = True
            Variable.Escribe(Me.User.Identity.Name, "IDUbicacion", _DatosInventario.IDUbicacion.ToString)
        Else
            lblError.Text = oInventarioCiclico.ErrorStr
        End If
        Variable = Nothing
        oInventarioCiclico = Nothing
        Return nResultado

    End Function

    ''' <summary>
    ''' Resolves the user's company within the current bodega, which must already be set in
    ''' _DatosInventario. Exactly one row selects and stores that company and returns True. Any
    ''' other row count binds the rows to olCias and returns False, so the caller shows
    ''' frmSeleccionCia; a query error also returns False without binding.
    ''' </summary>
    Private Function _UsuarioCompania() As Boolean
        Dim Compania As ObjectList = CType(PanelSelecionCia.Content.FindControl("olCias"), ObjectList)
        Dim DataSetUsuarioCia As DataSet
        Dim nResultado As Boolean = True
        Dim oUsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim Variable As New VariablesRF_Class

        oUsuarioBodegaCompania.IDUsuario = Me.User.Identity.Name
        oUsuarioBodegaCompania.IDBodega = _DatosInventario.IDBodega
        DataSetUsuarioCia = oUsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.CompaniasBodega)

        If oUsuarioBodegaCompania.Err = False Then
            If DataSetUsuarioCia.Tables(0).Rows.Count = 1 Then
                _DatosInventario.IDCompania = CLng(DataSetUsuarioCia.Tables(0).Rows(0)("IDCompania"))
                _DatosInventario.NombreCompania = CStr(DataSetUsuarioCia.Tables(0).Rows(0)("Nombre"))
                Variable.Escribe(Me.User.Identity.Name, "IDCompania", _DatosInventario.IDCompania.ToString)
            Else
                Compania.DataSource = DataSetUsuarioCia
                Compania.DataBind()
                nResultado = False
            End If
        Else
            nResultado = False
        End If

        Variable = Nothing
        If Not DataSetUsuarioCia Is Nothing Then
            DataSetUsuarioCia.Dispose()
            DataSetUsuarioCia = Nothing
        End If
        Return nResultado

    End Function

#Region " Método para la validaciones"

    ''' <summary>
    ''' Checks a date typed as ten characters: day at positions 0–1, month at 3–4 and year at 6–9.
    ''' The separator characters are not checked, so both dd/mm/yyyy and dd-mm-yyyy shapes pass. The
    ''' parts are rebuilt with "/" and parsed by CDate. The date, or Nothing on failure, goes back
    ''' through the ByRef _dtFecha, and the result is the success flag.
    ''' </summary>
    Private Function _ValidaFecha(ByVal _sFecha As String, ByVal _TipoFecha As String, ByRef _dtFecha As Date)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Dia, Mes, Ano As String
        Dim nResultado As Boolean
        If _sFecha.Length = 10 Then
            Dia = _sFecha.Substring(0, 2)
            Mes = _sFecha.Substring(3, 2)
            Ano = _sFecha.Substring(6, 4)
            If IsNumeric(Dia) And IsNumeric(Mes) And IsNumeric(Ano) Then
                Try
                    ' CDate follows the current culture. The fixed day-first text converts only
                    ' where the culture reads day before month; elsewhere it throws, and the outer
                    ' Catch rebuilds the date month-first so the same typed text means the same
                    ' day under either culture.
                    Dim dtPrueba As Date = CDate("31/12/2005")
                    Try
                        _dtFecha = CDate(Dia + "/" + Mes + "/" + Ano)
                        nResultado = True
                    Catch ex As Exception
                        nResultado = False
                        _dtFecha = Nothing
                        lblError.Text = "La " & _TipoFecha & " no es una fecha valida"
                    End Try
                Catch ex As Exception
                    Try
                        _dtFecha = CDate(Mes + "/" + Dia + "/" + Ano)
                        nResultado = True
                    Catch ex1 As Exception
                        nResultado = False
                        _dtFecha = Nothing
                        lblError.Text = "La " & _TipoFecha & " no es una fecha valida"
                    End Try
                End Try
            Else
                nResultado = False
                _dtFecha = Nothing
                lblError.Text = "El formato de la fecha " & _TipoFecha & " es incorrecto"
            End If
        Else
            nResultado = False
            _dtFecha = Nothing
            lblError.Text = "El formato de la fecha " & _TipoFecha & " es incorrecto"
        End If
        Return nResultado

    End Function

    ''' <summary>
    ''' Applies the expiry-date rule of the product's inventory configuration (IDTipoInventario 2).
    ''' When a date is required it must be present and valid, and it is stored as text for
    ''' _RegistraProducto. When no date is required, or the configuration cannot be read, the stored
    ''' date is deleted, so a date left from an earlier product never reaches the registration.
    ''' </summary>
    Private Function _ValidaFechaCaducidad() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim FechaCaducidad As TextBox = CType(PanelCantidadProducto.Content.FindControl("txtFechaCaducidad"), TextBox)
        Dim oConfiguracionInventario As New ConfiguracionInventario_Class
        Dim Variable As New VariablesRF_Class
        Dim nResultado As Boolean = False
        oConfiguracionInventario.IDCompania = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
        oConfiguracionInventario.IDProducto = Variable.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        oConfiguracionInventario.IDTipoInventario = 2
        oConfiguracionInventario.SeleccionaProceso()
        If oConfiguracionInventario.Err = False Then
            If oConfiguracionInventario.SolicitaFechaCaducidad = "SI" Then
                ' In Visual Basic a string compared with Nothing is compared with the empty
                ' string, so a blank or all-space entry takes the Else branch.
                If FechaCaducidad.Text.Trim <> Nothing Then
                    nResultado = _ValidaFecha(FechaCaducidad.Text.Trim(), _
                                              "fecha caducidad", _
                                              _DatosInventario.FechaCaducidad)
                    If nResultado = True Then
                        Variable.Escribe(Me.User.Identity.Name, "FechaCaducidad", CStr(_DatosInventario.FechaCaducidad))
                    End If
                Else
                    Variable.Elimina(Me.User.Identity.Name, "FechaCaducidad")
                    lblError.Text = "No ha indicado la fecha de caducidad"
                End If
            Else
                Variable.Elimina(Me.User.Identity.Name, "FechaCaducidad")
                nResultado = True
            End If
        Else
            Variable.Elimina(Me.User.Identity.Name, "FechaCaducidad")
            lblError.Text = oConfiguracionInventario.ErrorStr
        End If

        Return nResultado

    End Function

    ''' <summary>
    ''' Checks that the counted quantity fits the location; it runs after _ValidaCantidad, which is
    ''' what makes the CDbl of the text box above safe to reach. Locations with IDUsoUbicacion 2 are
    ''' checked against their PasilloSurtido settings. Other locations are checked against their
    ''' capacity, measured in the largest armado when the configuration asks for armado; without
    ''' that setting they pass with no capacity check. On success, the box fields typed on the form
    ''' are stored for _validaArmado and _RegistraProducto.
    ''' </summary>
    Private Function _ValidaCantidadVsCapacidad() As Boolean

        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Cantidad As TextBox = CType(PanelCantidadProducto.Content.FindControl("txtCantidad"), TextBox)
        Dim TxtCaXCj As TextBox = CType(PanelCantidadProducto.Content.FindControl("txtCajaXConjunto"), TextBox)
        Dim TxtUnXCj As TextBox = CType(PanelCantidadProducto.Content.FindControl("txtUnidadCaja"), TextBox)
        Dim DataSetArmado As DataSet
        Dim nResultado As Boolean = False
        Dim Var As New VariablesRF_Class
        Dim ConfiguracionInventario As New ConfiguracionInventario_Class
        Dim oArmado As New Armado_Class
        Dim oPasilloSurtido As New PasilloSurtido_Class
        Dim CapXPres As Double
        Dim CapXPasSur As Double
        Dim CantidadTotal As Double = CDbl(Cantidad.Text)
        Dim oUbicacion As New Ubicacion_Class
        oUbicacion.IDBodega = CInt(Var.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        oUbicacion.IDUbicacion = CLng(Var.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
        oUbicacion.SeleccionaProceso()
        'Cantidad vs pasillo de surtido
        If oUbicacion.Err = False Then
            If oUbicacion.IDUsoUbicacion = 2 Then

                oPasilloSurtido.IDBodega = CInt(Var.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
                oPasilloSurtido.IDCompania = CInt(Var.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
                oPasilloSurtido.IDProducto = Var.ObtieneValor(Me.User.Identity.Name, "IDProducto")
                oPasilloSurtido.IDUbicacion = CLng(Var.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
                oPasilloSurtido.SeleccionaProceso()
                If oPasilloSurtido.Err = False Then
                    ' The limit is Minimo plus Reordenar, compared with the quantity as typed, not
                    ' converted to pieces: with Minimo 10 and Reordenar 30, up to 40 passes.
                    CapXPasSur = oPasilloSurtido.Minimo + oPasilloSurtido.Reordenar
                    If CantidadTotal <= CapXPasSur Then
                        nResultado = True
                        ConfiguracionInventario.IDTipoInventario = 2
                        ConfiguracionInventario.IDProducto = Var.ObtieneValor(Me.User.Identity.Name, "IDProducto")
                        ConfiguracionInventario.IDCompania = CLng(Var.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
                        ConfiguracionInventario.SeleccionaProceso()
                        If ConfiguracionInventario.SolicitaArmado = "SI" Then
                            Var.Escribe(Me.User.Identity.Name, "CajaXConjunto", TxtCaXCj.Text)
                            Var.Escribe(Me.User.Identity.Name, "UnidadXCaja", TxtUnXCj.Text)
                        End If
                    Else
                        nResultado = False
                        lblError.Text = "La configuracion del pasillo de surtido del producto no permiten almacenar el total del inventario que se contó, verifique la cantidad contada y/o modifique los parametros de almacenamiento para este producto y ubicacion de pasillo de surtido."
                    End If
                Else
                    nResultado = False
                    lblError.Text = oPasilloSurtido.ErrorStr
                End If

            Else
                'Cantidad vs Capacidad
                CapXPasSur = oUbicacion.Capacidad

                ' Here the typed quantity is converted to pieces with the factor stored by
                ' _ObtieneDatosProducto and rounded to nDECIMALES before comparing: 9 counting
                ' units at a factor of 12 become 108.
                CantidadTotal = CantidadTotal * CDbl(Var.ObtieneValor(Me.User.Identity.Name, "FactorConversionCantidad"))
                CantidadTotal = Math.Round(CantidadTotal, nDECIMALES)
                ConfiguracionInventario.IDTipoInventario = 2
                ConfiguracionInventario.IDProducto = Var.ObtieneValor(Me.User.Identity.Name, "IDProducto")
                ConfiguracionInventario.IDCompania = CLng(Var.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
                ConfiguracionInventario.SeleccionaProceso()
                If ConfiguracionInventario.SolicitaArmado = "SI" Then
                    oArmado.IDCompania = CInt(Var.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
                    oArmado.IDProducto = Var.ObtieneValor(Me.User.Identity.Name, "IDProducto")
                    DataSetArmado = oArmado.Selecciona(Armado_Class.TipoConsulta.MaxPresentacion)
                    If oArmado.Err = False Then
                        If DataSetArmado.Tables(0).Rows.Count > 0 Then
                            nResultado = True
                            ' One capacity unit holds CajaXConjunto times UnidadXCaja pieces of
                            ' the largest armado. With a location capacity of 2 and an armado of 5
                            ' boxes of 12, the limit is 2 × 60 = 120 pieces, so the 108 above
                            ' passes.
                            CapXPres = CDbl(DataSetArmado.Tables(0).Rows(0)("CajaXConjunto") * DataSetArmado.Tables(0).Rows(0)("UnidadXCaja"))
                            If CantidadTotal <= (CapXPasSur * CapXPres) Then
                                nResultado = True
                                Var.Escribe(Me.User.Identity.Name, "CajaXConjunto", TxtCaXCj.Text)
                                Var.Escribe(Me.User.Identity.Name, "UnidadXCaja", TxtUnXCj.Text)
                            Else
                                lblError.Text = "La configuracion del armado del producto en combinacion con la capacidad de la ubicacion no permiten almacenar el total del inventario que se contó, verifique la cantidad contada y/o modifique los parametros de almacenamiento para este producto y ubicacion."
                                nResultado = False
                            End If
                        Else
                            nResultado = False
                            lblError.Text = "No existe ningun armado asociado al producto, favor de ingresoar el armado adecuado antes de proceder con el inventario."
                        End If
                    Else
                        lblError.Text = oArmado.ErrorStr
                        nResultado = False
                    End If
                Else
                    nResultado = True
                End If
            End If
        Else
            nResultado = False
            lblError.Text = oUbicacion.ErrorStr
        End If
        Var = Nothing
        oArmado = Nothing
        oPasilloSurtido = Nothing
        ConfiguracionInventario = Nothing
        If Not DataSetArmado Is Nothing Then
            DataSetArmado.Dispose()
            DataSetArmado = Nothing
        End If
        Return nResultado

    End Function

    ''' <summary>
    ''' Accepts only a non-blank, numeric, comma-free quantity greater than zero and stores it in
    ''' _DatosInventario.Cantidad for the rest of the click. Commas are refused even when IsNumeric
    ''' accepts them, so "1,5" or "1,000" fail with the dot-only message while "2.5" is parsed by
    ''' CDbl.
    ''' </summary>
    Private Function _ValidaCantidad() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Cantidad As TextBox = CType(PanelCantidadProducto.Content.FindControl("txtCantidad"), TextBox)
        Dim nResultado As Boolean = False
        If Trim(Cantidad.Text) <> Nothing Then
            If IsNumeric(Trim(Cantidad.Text)) Then
                If Trim(Cantidad.Text).IndexOf(",") = -1 Then
                    Dim nCantidad As Double = CDbl(Trim(Cantidad.Text))
                    If nCantidad > 0 Then
                        _DatosInventario.Cantidad = nCantidad
                        nResultado = True
                    Else
                        lblError.Text = "La cantidad del producto debe ser mayor a cero"
                    End If
                Else
                    lblError.Text = "La cantidad debe ser un valor numérico. Solo se permite numeros y punto"
                End If
            Else
                lblError.Text = "La cantidad debe ser un valor numerico"
            End If
        Else
            lblError.Text = "No ha indicado la cantidad del producto"
        End If

        Return nResultado

    End Function

    ''' <summary>
    ''' Checks that the box data stored by _ValidaCantidadVsCapacidad matches an existing armado of
    ''' the product, using the PresentacionXUxCyCxC query. It returns True at once when the
    ''' configuration loads and does not ask for armado. A configuration error does not stop it: the
    ''' armado check then still runs.
    ''' </summary>
    Private Function _validaArmado() As Boolean

        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class
        Dim oArmado As New Armado_Class
        Dim Bodega As Long
        Dim IDCompania As Long
        Dim IDProducto As String
        Dim Caja_X_Conjunto As Integer
        Dim Unidad_X_Caja As Double
        Dim nResultado As Boolean = False
        Dim DataSetArmado As DataSet
        Dim ConfiguracionInventario As New ConfiguracionInventario_Class

        Variable.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If Variable.Err = False And Variable.Valor <> Nothing Then

            IDCompania = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
            IDProducto = Trim(Variable.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
            ConfiguracionInventario.IDProducto = IDProducto
            ConfiguracionInventario.IDCompania = IDCompania
            ConfiguracionInventario.IDTipoInventario = 2
            ConfiguracionInventario.SeleccionaProceso()
            If ConfiguracionInventario.Err = False Then
                If ConfiguracionInventario.SolicitaArmado <> "SI" Then
                    Return True
                End If
            End If

            ' Or evaluates both sides, so both stored values are read even when the first is
            ' already non-numeric.
            If Not IsNumeric(Variable.ObtieneValor(Me.User.Identity.Name, "CajaXConjunto")) Or Not IsNumeric(Variable.ObtieneValor(Me.User.Identity.Name, "UnidadXCaja")) Then
                lblError.Text = "Las cantidades de Unidad X Caja y Cajas X Cojunto deben ser valores numericos"
                Return False
            End If
            ' CInt rounds to the nearest whole number, so a fractional boxes-per-set value is
            ' rounded before the lookup, while units per box keeps its decimals.
            Caja_X_Conjunto = CInt(Variable.ObtieneValor(Me.User.Identity.Name, "CajaXConjunto"))
            Unidad_X_Caja = CDbl(Variable.ObtieneValor(Me.User.Identity.Name, "UnidadXCaja"))
            oArmado.IDCompania = IDCompania
            oArmado.IDProducto = IDProducto
            oArmado.CajaXConjunto = Caja_X_Conjunto
            oArmado.UnidadXCaja = Unidad_X_Caja
            Try
                DataSetArmado = oArmado.Selecciona(Armado_Class.TipoConsulta.PresentacionXUxCyCxC)
                If oArmado.Err = False Then
                    If DataSetArmado.Tables(0).Rows.Count > 0 Then
                        nResultado = True
                    Else
                        lblError.Text = "No existe el armado en el sistema con las cantidades especificadas de " & _
                                        "Unidad X Caja y Cajas X Cojunto"
                    End If
                Else
                    lblError.Text = oArmado.ErrorStr
                End If
            Catch ex As Exception
                lblError.Text = ex.Message
                If System.Diagnostics.Debugger.IsAttached Then Stop
            End Try
        Else
            lblError.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        oArmado = Nothing
        Variable = Nothing
        If Not DataSetArmado Is Nothing Then
            DataSetArmado.Dispose()
            DataSetArmado = Nothing
        End If
        Return nResultado
    End Function

    ''' <summary>
    ''' Validates the product ID typed on frmSeleccionProducto; the list handlers copy a chosen
    ''' row's ID into that same box and call this too. An inactive product is refused only when
    ''' InventarioGeneral reports no stock. At a location with IDUsoUbicacion 2 the product must
    ''' also be set up in that location's PasilloSurtido. On success the name and exit unit are kept
    ''' in _DatosInventario and the product ID is stored for later postbacks.
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim ProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim Var As New VariablesRF_Class
        Dim Producto As New Producto_Class
        Dim ubicacion As New Ubicacion_Class
        Dim PasilloSurtido As New PasilloSurtido_Class
        Dim nResultado As Boolean
        Dim objInventarioBodega As New InventarioBodega_Class
        Dim invProducto As Boolean = False

        ' Cleared first because callers such as _ActivafrmEliminaInventarioCiclico and
        ' cmdVistaProducto_Click judge success partly by whether lblErrorMsg is empty.
        lblError.Text = Nothing
        nResultado = False

        If Trim(ProductoID.Text) <> Nothing Then
            _DatosInventario.IDCompania = CLng(Var.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
            ' After ValidaProducto returns True, _DatosInventario.IDProducto is used as the
            ' product key for every following lookup.
            If Producto.ValidaProducto(_DatosInventario.IDCompania, Trim(ProductoID.Text), _DatosInventario.IDProducto, False) = True Then
                Producto.IDCompania = _DatosInventario.IDCompania
                Producto.IDProducto = _DatosInventario.IDProducto
                Producto.SeleccionaProceso()

                If Producto.Err = False Then

                    If Producto.ProductoActivo <> "SI" Then
                        objInventarioBodega.IDCompania = CInt(_DatosInventario.IDCompania)
                        objInventarioBodega.IDBodega = CInt(_DatosInventario.IDBodega)
                        objInventarioBodega.IDProducto = _DatosInventario.IDProducto
                        If objInventarioBodega.InventarioGeneral() <= 0 Then
                            invProducto = True
                            lblError.Text = "El producto se encuentra inactivo, no se puede inventariar porque no hay inventario."
                        End If
                    End If
                    If invProducto = False Then
                        _DatosInventario.IDBodega = CLng(Var.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
                        _DatosInventario.IDUbicacion = CLng(Var.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
                        ubicacion.IDBodega = CInt(_DatosInventario.IDBodega)
                        ubicacion.IDUbicacion = _DatosInventario.IDUbicacion
                        ubicacion.SeleccionaProceso()
                        If ubicacion.Err = False Then
                            If ubicacion.IDUsoUbicacion = 2 Then
                                PasilloSurtido.IDBodega = CInt(_DatosInventario.IDBodega)
                                PasilloSurtido.IDUbicacion = _DatosInventario.IDUbicacion
                                PasilloSurtido.IDCompania = CInt(_DatosInventario.IDCompania)
                                PasilloSurtido.IDProducto = _DatosInventario.IDProducto
                                PasilloSurtido.SeleccionaProceso()

                                If PasilloSurtido.Err = False Then
                                    Producto.IDCompania = _DatosInventario.IDCompania
                                    Producto.IDProducto = _DatosInventario.IDProducto
                                    Producto.SeleccionaProceso()
                                    If Producto.Err = False Then
                                        _DatosInventario.IDUnidadMedidaSalida = Producto.IDUnidadMedidaSalida
                                        _DatosInventario.NombreProducto = Producto.Nombre
                                        Var.Escribe(Me.User.Identity.Name, "IDProducto", _DatosInventario.IDProducto)
                                        nResultado = True
                                    Else
                                        lblError.Text = Producto.ErrorStr
                                    End If
                                Else
                                    lblError.Text = "El producto no esta definido en el pasillo de surtido de la ubicación"
                                End If
                            Else
                                _DatosInventario.IDUnidadMedidaSalida = Producto.IDUnidadMedidaSalida
                                _DatosInventario.NombreProducto = Producto.Nombre
                                Var.Escribe(Me.User.Identity.Name, "IDProducto", _DatosInventario.IDProducto)
                                nResultado = True
                            End If
                        Else
                            lblError.Text = ubicacion.ErrorStr
                        End If
                    End If
                Else
                    lblError.Text = Producto.ErrorStr
                End If
            Else
                lblError.Text = "El producto indicado no esta definido en el sistema"
            End If
        Else
            lblError.Text = "No se ha indicado el ID del producto"
        End If

        objInventarioBodega = Nothing
        Var = Nothing
        Producto = Nothing
        Producto = Nothing
        ubicacion = Nothing

        PasilloSurtido = Nothing

        Return nResultado

    End Function

    ''' <summary>
    ''' Builds a compact description "id: S=sector,P=aisle,L=side,X=x,Y=y" for the location in
    ''' _DatosInventario, whose bodega and location must already be set (in the delete flow
    ''' _ValidaProducto sets them). On a lookup error the message goes to lblErrorMsg and Nothing is
    ''' returned; the caller checks lblErrorMsg, not the return value.
    ''' </summary>
    Private Function _CoordenadasUbicacion() As String
        Dim Coordenadas As String
        Dim UbicacionID As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Var As New VariablesRF_Class
        Dim Ubicacion As New Ubicacion_Class
        Ubicacion.IDBodega = CInt(_DatosInventario.IDBodega)
        Ubicacion.IDUbicacion = _DatosInventario.IDUbicacion()
        Ubicacion.SeleccionaProceso()
        If Ubicacion.Err = False Then
            Coordenadas = Ubicacion.IDUbicacion.ToString & ": S=" & Ubicacion.IDSector.ToString & ",P="
            Coordenadas += Ubicacion.IDPasillo & ",L=" & Ubicacion.IDLado.ToString & ",X="
            Coordenadas += Ubicacion.PosX.ToString & ",Y=" & Ubicacion.PosY.ToString
        Else
            lblError.Text = Ubicacion.ErrorStr
        End If
        Ubicacion = Nothing
        Return Coordenadas
    End Function

    ''' <summary>
    ''' Parses the typed location ID into _DatosInventario only; nothing is stored until
    ''' _PreparaInvUbicacion succeeds.
    ''' </summary>
    Private Function _ValidaUbicacion() As Boolean

        Dim ubicacionID As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim nResultado As Boolean = False

        If Trim(ubicacionID.Text) <> Nothing Then
            If IsNumeric(Trim(ubicacionID.Text)) Then
                _DatosInventario.IDUbicacion = CLng(Trim(ubicacionID.Text))
                nResultado = True
            Else
                lblError.Text = "La ubicación tiene que ser un valor numérico"
            End If

        Else
            lblError.Text = "No ha indicado la ubicación a inventariar"
        End If


        Return nResultado

    End Function

    ''' <summary>
    ''' Blocks a location that holds any product lacking a cyclic-count configuration. The query
    ''' joins the location's Conjunto rows to Producto and left-joins ConfiguracionInventario of
    ''' type 2, keeping rows where no configuration matched. The first such product's ID and name
    ''' are returned for the message; an empty result means every product there is configured.
    ''' </summary>
    Private Function _ValidaConfiguracion() As Boolean

        Dim ubicacionID As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim nResultado As Boolean = False
        Dim oDBNew As New DBNew_Class
        Dim SELECT_ As String
        Dim strProducto As String

        SELECT_ = "  SELECT TOP 1 C.IDProducto + ' ' + P.Nombre Producto"
        SELECT_ += " FROM Conjunto C(NOLOCK)"
        SELECT_ += " 	INNER JOIN Producto P(NOLOCK)ON P.IDCompania=C.IDCompania AND P.IDProducto=C.IDProducto"
        SELECT_ += " 	LEFT JOIN ConfiguracionInventario CI(NOLOCK) ON C.IDCompania=CI.IDCompania AND C.IDProducto=CI.IDProducto AND CI.IDTipoInventario=2"
        ' The location appended here is the Long parsed by _ValidaUbicacion, turned back into
        ' text.
        SELECT_ += " WHERE CI.IDProducto IS NULL AND C.IDUbicacion = " & _DatosInventario.IDUbicacion.ToString

        strProducto = oDBNew.ObtienePrimerDato(SELECT_)
        If Trim(strProducto) = Nothing Then
            nResultado = True
        Else
            lblError.Text = "El producto " & strProducto & " no cuenta con la configuracion para inventario ciclico."
        End If

        Return nResultado

    End Function

    ''' <summary>
    ''' Passes only when the stored "URL" is this page and the stored "FormaActual" equals the form
    ''' the clicked control belongs to. A browser back or a resubmitted old form therefore fails,
    ''' shows frmError, and its Aceptar button sends the user to the stored form through
    ''' _ErrorResume.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean

        Dim Var As New VariablesRF_Class
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim nResultado As Boolean = False

        If Var.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/Inventarios/ra_InventarioCiclico.aspx" Then
            Var.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla = Var.Valor Then
                nResultado = True
            Else
                lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador." & _
                                " Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            End If
        Else
            lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador." & _
                            " Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
        End If

        Var = Nothing
        Return nResultado

    End Function

    ''' <summary>
    ''' Loads the product's armados with the PorProductoXUxCyCxC query into listaArmados for
    ''' frmSeleccionArmado. A missing bodega, a query error, an exception or no rows leave a message
    ''' and return False, which makes _ActivafrmSeleccionArmado show frmError.
    ''' </summary>
    Private Function cargaArmados() As Boolean
        Dim oArmado As New Armado_Class
        Dim lstArmados As ObjectList = CType(PanelSeleccionArmado.Content.FindControl("listaArmados"), ObjectList)
        Dim lstSelecion As SelectionList = CType(PanelSeleccionArmado.Content.FindControl("Seleccion"), SelectionList)
        Dim DataSetArmados As DataSet
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Bodega As Long
        Dim oVar As New VariablesRF_Class
        Dim Compania As Long
        Dim Producto As String
        Dim resultado As Boolean = False

        oVar.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If oVar.Err = False And oVar.Valor <> Nothing Then
            Compania = CLng(oVar.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
            Producto = Trim(oVar.ObtieneValor(Me.User.Identity.Name, "IDProducto"))

            oArmado.IDCompania = CInt(Compania)
            oArmado.IDProducto = Producto

            Try

                DataSetArmados = oArmado.Selecciona(Armado_Class.TipoConsulta.PorProductoXUxCyCxC)
                If Not oArmado.Err Then
                    If DataSetArmados.Tables(0).Rows.Count > 0 Then
                        lstArmados.DataSource = DataSetArmados
                        lstArmados.DataBind()
                        resultado = True
                    Else
                        lblError.Text = "El producto no tiene armado"
                    End If
                Else
                    lblError.Text = oArmado.ErrorStr
                End If


            Catch ex As Exception
                lblError.Text = ex.Message
                If System.Diagnostics.Debugger.IsAttached Then Stop
            End Try
        Else
            lblError.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        oArmado = Nothing
        oVar = Nothing
        If Not DataSetArmados Is Nothing Then
            DataSetArmados.Dispose()
            DataSetArmados = Nothing
        End If
        Return resultado
    End Function


#End Region

    Private Sub _ErrorResume()

        ' *** Este metodo reinicia el proceso en la interface ***
        ' *** El estado de ejecucion se recupera segun la ultima forma registrada ***
        Dim Var As New VariablesRF_Class
        ' The stored URL decides where to go: another page's process is resumed by redirecting
        ' there, this page's process by reopening its stored form. An empty or unknown form name
        ' lands on location selection through the Case Else of _ActivaForma.
        Dim Redireccion As String = Var.ObtieneValor(Me.User.Identity.Name, "URL")

        If Redireccion = "/LORSANIX/Radio/Inventarios/ra_InventarioCiclico.aspx" Then
            Var.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(Var.Valor)
        Else
            RedirectToMobilePage(Redireccion)
        End If

        Var = Nothing

    End Sub

    ''' <summary>
    ''' Deletes every stored variable of this user before leaving, so the next visit finds no "URL"
    ''' or "FormaActual" and Page_Load starts again from warehouse and company selection.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim Var = New VariablesRF_Class With {.IDUsuario = Me.User.Identity.Name}
        Var.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Inventario")
    End Sub

#Region " Métodos para activar las formas del Workflow"

    ''' <summary>
    ''' Fills the delete-confirmation form for the product chosen in the counted list. It relies on
    ''' _ValidaProducto having set the keys and product name in _DatosInventario earlier in the same
    ''' request. The shown quantity is the stored value as is, not divided by the conversion factor.
    ''' The caller has already recorded "FormaActual"; any lookup failure switches to frmError
    ''' instead.
    ''' </summary>
    Private Sub _ActivafrmEliminaInventarioCiclico()
        Dim lblUnidadCoor As Label = CType(PanelEliminaInventarioCiclico.Content.FindControl("lblUbicaDescE"), Label)
        Dim lblProductoID As Label = CType(PanelEliminaInventarioCiclico.Content.FindControl("lblProductoIDE"), Label)
        Dim lblProductoDesc As Label = CType(PanelEliminaInventarioCiclico.Content.FindControl("lblProductoDescE"), Label)
        Dim lblEstadoID As Label = CType(PanelEliminaInventarioCiclico.Content.FindControl("lblIDEstadoInventario"), Label)
        Dim lblEstadoDesc As Label = CType(PanelEliminaInventarioCiclico.Content.FindControl("lblEstadoInventario"), Label)
        Dim lblMedidaConteo As Label = CType(PanelEliminaInventarioCiclico.Content.FindControl("lblUnidadConteoE"), Label)
        Dim lblCantidad As Label = CType(PanelEliminaInventarioCiclico.Content.FindControl("lblCantidad"), Label)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Var As New VariablesRF_Class
        Dim oUbicacionProductoInventario As New UbicacionProductoInventario_Class
        Dim CadenaFlujo As String = Me.User.Identity.Name
        Dim IDBodega As Long
        Dim IDUbicacion As Long
        Dim IDCompania As Long
        Dim IDProducto As String
        Dim Descripcion As String

        lblError.Text = Nothing
        lblUnidadCoor.Text = _CoordenadasUbicacion()
        If lblError.Text = Nothing Then
            IDBodega = _DatosInventario.IDBodega
            IDUbicacion = _DatosInventario.IDUbicacion
            IDCompania = _DatosInventario.IDCompania
            IDProducto = _DatosInventario.IDProducto
            Descripcion = _DatosInventario.NombreProducto
            lblProductoID.Text = "Producto: " & IDProducto
            lblProductoDesc.Text = Descripcion

            oUbicacionProductoInventario.IDBodega = IDBodega
            oUbicacionProductoInventario.IDUbicacion = IDUbicacion
            oUbicacionProductoInventario.IDCompania = IDCompania
            oUbicacionProductoInventario.IDProducto = IDProducto

            oUbicacionProductoInventario.SeleccionaProceso()
            If oUbicacionProductoInventario.Err = False Then
                lblEstadoID.Text = "Estado Inventario: " & oUbicacionProductoInventario.IDEstadoInventario.ToString
                lblEstadoDesc.Text = oUbicacionProductoInventario.NombreEstadoInventario
                lblMedidaConteo.Text = "Unidad Conteo: " & _DatosInventario.IDUnidadMedidaSalida
                lblCantidad.Text = "Cantidad: " & oUbicacionProductoInventario.Cantidad.ToString
                ActiveForm = frmEliminaInventarioCiclico
            Else
                lblError.Text = oUbicacionProductoInventario.ErrorStr
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If

        oUbicacionProductoInventario = Nothing

    End Sub

    ''' <summary>
    ''' Records "FormaActual" only when the search found products, so after a failed search the
    ''' stored form remains frmBuscaProducto and the error's Aceptar button returns to the search
    ''' box.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProductoVista()

        Dim Var As New VariablesRF_Class

        _CargaProductos()
        If _nProductos > 0 Then
            Var.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProductoVista")
            ActiveForm = frmSeleccionProductoVista
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Only clears the error and shows the list; the rows were bound by _ConsultaProducto before
    ''' this is called.
    ''' </summary>
    Private Sub _ActivafrmConsultaProducto()

        Dim oListaProductos As ObjectList = CType(PanelConsultaProducto.Content.FindControl("olProductos"), ObjectList)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        lblError.Text = Nothing
        ActiveForm = frmConsultaProducto

    End Sub

    Private Sub _ActivafrmBuscaProducto()

        Dim txtProducto As TextBox = CType(PanelBuscaProducto.Content.FindControl("txtNombreProducto"), TextBox)

        txtProducto.Text = Nothing

        ActiveForm = frmBuscaProducto

    End Sub


    ''' <summary>
    ''' Shows the close-location confirmation. The bodega is loaded if still zero because
    ''' _ObtenDatosUbicacion, called when no description is cached, needs it.
    ''' </summary>
    Private Sub _ActivafrmConfirmaCerrarUbicacion()
        Dim lblDesc As Label = CType(PanelConfirmaCerrarUbicacion.Content.FindControl("lblUbicacionDes_CCU"), Label)
        Dim lblMensaje As Label = CType(PanelConfirmaCerrarUbicacion.Content.FindControl("lblMensaje_CCU"), Label)
        Dim lblMensaje2 As Label = CType(PanelConfirmaCerrarUbicacion.Content.FindControl("lblMensaje2_CCU"), Label)
        Dim Variable As New VariablesRF_Class

        If _DatosInventario.IDBodega = Nothing Then
            _DatosInventario.IDBodega = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        End If

        If _DatosInventario.NombreUbicacion = Nothing Then
            lblDesc.Text = _ObtenDatosUbicacion()
        Else
            lblDesc.Text = _DatosInventario.NombreUbicacion
        End If

        lblMensaje.Text = "¿Desea dar por concluido el conteo de la ubicación? "
        lblMensaje2.Text = "Al confirmar se declara terminado el conteo de producto en la ubicación."
        lblMensaje2.Text += " El producto que no haya sido declarado y exista en el sistema se considerara"
        lblMensaje2.Text += " contado con cantidad cero y sera ajustado por el sistema "


        Variable = Nothing
        ActiveForm = frmConfirmaCerrarUbicacion

    End Sub

    ''' <summary>
    ''' Prepares the quantity form for the current product. The expiry-date field is shown only when
    ''' its configuration asks for a date; the armado fields and search button follow
    ''' SolicitaArmado. _ObtieneDatosProducto must run before _ObtieneCantidadContada, because the
    ''' latter divides by the factor the former sets. Only the quantity and date boxes are cleared,
    ''' so box values filled in by addCommandArmados survive the redisplay.
    ''' </summary>
    Private Sub _ActivafrmCantidadProducto()

        Dim lblUbicaDesc As Label = CType(PanelCantidadProducto.Content.FindControl("lblUbicaDesc_CP"), Label)
        Dim lblProductoID As Label = CType(PanelCantidadProducto.Content.FindControl("lblProductoID_CP"), Label)
        Dim lblProductoDesc As Label = CType(PanelCantidadProducto.Content.FindControl("lblProductoDesc_CP"), Label)
        Dim lblUnidadConteo As Label = CType(PanelCantidadProducto.Content.FindControl("lblUnidadConteo"), Label)
        Dim lblCantidadContada As Label = CType(PanelCantidadProducto.Content.FindControl("lblCantidadContada"), Label)
        Dim txtCantidad As TextBox = CType(PanelCantidadProducto.Content.FindControl("txtCantidad"), TextBox)
        Dim lblFechaCad As Label = CType(PanelCantidadProducto.Content.FindControl("lblFechaCaducidad"), Label)
        Dim TxtFechaCad As TextBox = CType(PanelCantidadProducto.Content.FindControl("txtFechaCaducidad"), TextBox)
        Dim LblUnidadCaja As Label = CType(PanelCantidadProducto.Content.FindControl("lblUnidadCaja"), Label)
        Dim TxtUnidadCaja As TextBox = CType(PanelCantidadProducto.Content.FindControl("txtUnidadCaja"), TextBox)
        Dim LblCajaXConjunto As Label = CType(PanelCantidadProducto.Content.FindControl("lblCajaXConjunto"), Label)
        Dim TxtCajaXConjunto As TextBox = CType(PanelCantidadProducto.Content.FindControl("txtCajaXConjunto"), TextBox)
        Dim cmdBusquedaArmado As Command = CType(PanelCantidadProducto.Content.FindControl("cmdBusquedaArmado"), Command)
        Dim oConfiguracionInventario As New ConfiguracionInventario_Class
        Dim Variable As New VariablesRF_Class

        If _DatosInventario.NombreUbicacion = Nothing Then
            lblUbicaDesc.Text = _ObtenDatosUbicacion()
        Else
            lblUbicaDesc.Text = _DatosInventario.NombreUbicacion
        End If

        oConfiguracionInventario.IDCompania = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
        oConfiguracionInventario.IDProducto = Variable.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        oConfiguracionInventario.IDTipoInventario = 2
        oConfiguracionInventario.SeleccionaProceso()
        If oConfiguracionInventario.Err = False Then

            If oConfiguracionInventario.SolicitaFechaCaducidad = "SI" Then
                lblFechaCad.Visible = True
                TxtFechaCad.Visible = True
                TxtFechaCad.Text = Nothing
            Else
                lblFechaCad.Visible = False
                TxtFechaCad.Visible = False
                TxtFechaCad.Text = Nothing
            End If
        Else
            lblFechaCad.Visible = False
            TxtFechaCad.Visible = False
            TxtFechaCad.Text = Nothing
        End If

        If oConfiguracionInventario.SolicitaArmado = "SI" Then
            LblUnidadCaja.Visible = True
            TxtUnidadCaja.Visible = True
            LblCajaXConjunto.Visible = True
            TxtCajaXConjunto.Visible = True
            cmdBusquedaArmado.Visible = True
        Else
            LblUnidadCaja.Visible = False
            TxtUnidadCaja.Visible = False
            LblCajaXConjunto.Visible = False
            TxtCajaXConjunto.Visible = False
            cmdBusquedaArmado.Visible = False
        End If

        _ObtieneDatosProducto()

        lblProductoID.Text = "Producto: " & _DatosInventario.IDProducto
        lblProductoDesc.Text = _DatosInventario.NombreProducto
        _DatosInventario.CantidadContada = _ObtieneCantidadContada()
        ' A factor of 1 shows the bare unit; otherwise the label names the pack size, e.g. unit
        ' "CAJA" with factor 12 shows "CAJA de 12 unidades".
        If _DatosInventario.FactorConversionCantidad = 1 Then
            lblUnidadConteo.Text = _DatosInventario.IDUnidadMedidaSalida
        Else
            lblUnidadConteo.Text = _DatosInventario.IDUnidadMedidaSalida & " de " & _
                                   _DatosInventario.FactorConversionCantidad.ToString & _
                                   " unidades"
        End If
        lblCantidadContada.Text = _DatosInventario.CantidadContada.ToString
        txtCantidad.Text = Nothing
        Variable = Nothing
        ActiveForm = frmCantidadProducto

    End Sub

    ''' <summary>
    ''' Asks the user to confirm that the location is empty; per the note shown, stock the system
    ''' still records there will be adjusted to zero.
    ''' </summary>
    Private Sub _ActivafrmConfirmaAccion()
        Dim lblDescUbicacion As Label = CType(PanelConfirmaAccion.Content.FindControl("lblUbicacion_CA"), Label)
        Dim lblNota As Label = CType(PanelConfirmaAccion.Content.FindControl("lblNota"), Label)

        Dim Variable As New VariablesRF_Class
        If _DatosInventario.NombreUbicacion = Nothing Then
            lblDescUbicacion.Text = _ObtenDatosUbicacion()
        Else
            lblDescUbicacion.Text = _DatosInventario.NombreUbicacion
        End If
        lblNota.Text = "¿Confirma que no existe algún producto en la ubicación?. NOTA: Si para el sistema"
        lblNota.Text += " existe producto en la ubicación sera ajustado a cero por inventario"
        Variable = Nothing
        ActiveForm = frmConfirmaAccion

    End Sub

    ''' <summary>
    ''' Central return point of the workflow: shows the location and clears the product ID box for
    ''' the next product.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProducto()

        Dim lblUbicaDesc As Label = CType(PanelSeleccionProducto.Content.FindControl("lblUbicaDesc_SP"), Label)
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim Variable As New VariablesRF_Class
        If _DatosInventario.NombreUbicacion = Nothing Then
            lblUbicaDesc.Text = _ObtenDatosUbicacion()
        Else
            lblUbicaDesc.Text = _DatosInventario.NombreUbicacion
        End If
        Variable = Nothing
        txtProductoID.Text = Nothing

        ActiveForm = frmSeleccionProducto

    End Sub

    ''' <summary>
    ''' First question after preparing a new location. A bodega still at zero is loaded here because
    ''' _ObtenDatosUbicacion needs it for the location lookup.
    ''' </summary>
    Private Sub _ActivafrmExisteProducto()

        Dim Bodega As Long
        Dim lblUbicaDesc As Label = CType(PanelExisteProducto.Content.FindControl("lblUbicaDes_EP"), Label)
        Dim Variable As New VariablesRF_Class

        If _DatosInventario.IDBodega = Nothing Then
            Variable.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
            _DatosInventario.IDBodega = CLng(Variable.Valor)
        End If
        lblUbicaDesc.Text = _ObtenDatosUbicacion()
        Variable = Nothing
        ActiveForm = frmExisteProducto

    End Sub

    Private Sub _ActivafrmSeleccionUbicacion()

        Dim txtID As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        txtID.Text = Nothing

        ActiveForm = frmSeleccionUbicacion

    End Sub

    ''' <summary>
    ''' Reloads the bodega and rebinds the company list through _UsuarioCompania, then shows the
    ''' selection form whatever that call returned.
    ''' </summary>
    Private Sub _ActivafrmSeleccionCia()
        Dim Variable As New VariablesRF_Class
        _DatosInventario.IDBodega = CLng(Variable.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        _UsuarioCompania()
        Variable = Nothing
        ActiveForm = frmSeleccionCia
    End Sub

    ''' <summary>
    ''' Records "FormaActual" only when armados were loaded; otherwise frmError appears and the
    ''' stored form stays the one the user came from.
    ''' </summary>
    Private Sub _ActivafrmSeleccionArmado()
        Dim Variable As New VariablesRF_Class
        Dim Usuario As String = Me.User.Identity.Name.Trim
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        lblError.Text = Nothing

        If cargaArmados() = True Then
            Variable.Escribe(Usuario, "FormaActual", "frmSeleccionArmado")
            ActiveForm = frmSeleccionArmado
        Else
            _ActivaForma("frmError")
        End If

        Variable = Nothing
    End Sub

    ''' <summary>
    ''' Single dispatcher from a form name to its setup method. Names without setup work set
    ''' ActiveForm directly, "frmMenu" clears the user's variables and leaves the page, and any
    ''' other name, including an empty one, opens location selection.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSeleccionCia"
                _ActivafrmSeleccionCia()
            Case "frmSeleccionUbicacion"
                _ActivafrmSeleccionUbicacion()
            Case "frmExisteProducto"
                _ActivafrmExisteProducto()
            Case "frmSeleccionProducto"
                _ActivafrmSeleccionProducto()
            Case "frmConfirmaAccion"
                _ActivafrmConfirmaAccion()
            Case "frmCantidadProducto"
                _ActivafrmCantidadProducto()
            Case "frmConfirmaCerrarUbicacion"
                _ActivafrmConfirmaCerrarUbicacion()
            Case "frmBuscaProducto"
                _ActivafrmBuscaProducto()
            Case "frmSeleccionProductoVista"
                _ActivafrmSeleccionProductoVista()
            Case "frmConsultaProducto"
                _ActivafrmConsultaProducto()
            Case "frmEliminaInventarioCiclico"
                _ActivafrmEliminaInventarioCiclico()
            Case "frmSeleccionArmado"
                _ActivafrmSeleccionArmado()
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmError"
                ActiveForm = frmError
            Case "frmNoAcceso"
                ActiveForm = frmNoAcceso
            Case Else
                _ActivafrmSeleccionUbicacion()
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' Requires the user to be linked to exactly one warehouse and stores it. It also keeps the
    ''' role in step between Session("Rol") and the stored "IDRol" variable in either direction: an
    ''' empty session is refilled from the variable, otherwise the session value is written back.
    ''' Any failure leaves a message and returns False, which Page_Load turns into frmError with
    ''' "frmMenu" as the stored form.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean

        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim oUsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim Variable As New VariablesRF_Class
        Dim Resultado As Boolean = True

        lblError.Text = Nothing
        oUsuarioBodegaCompania.IDUsuario = Me.User.Identity.Name

        Dim DatasetUsuarioBodega As DataSet = oUsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If oUsuarioBodegaCompania.Err = False Then
            If DatasetUsuarioBodega.Tables(0).Rows.Count = 1 Then
                _DatosInventario.IDBodega = CLng(DatasetUsuarioBodega.Tables(0).Rows(0)("IDBodega"))
                Variable.Escribe(Me.User.Identity.Name, "IDBodega", _DatosInventario.IDBodega.ToString)

                If Me.Session("Rol") = Nothing Then
                    Variable.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Variable.Err = False Then
                        Me.Session("Rol") = CLng(Variable.Valor)
                    Else
                        Resultado = False
                    End If
                Else
                    Variable.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
                End If

                If Resultado = False Then
                    lblError.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                Resultado = False
                lblError.Text = "Error en la configuración del usuario, el usuario tiene permisos para mas de una bodega"
            End If
        Else
            Resultado = False
            lblError.Text = oUsuarioBodegaCompania.ErrorStr
        End If

        oUsuarioBodegaCompania = Nothing
        Variable = Nothing
        If Not DatasetUsuarioBodega Is Nothing Then
            DatasetUsuarioBodega.Dispose()
            DatasetUsuarioBodega = Nothing
        End If
        Return Resultado

    End Function

    ''' <summary>
    ''' Checks access to this module with Seguridad_Class for the user and the session role, after
    ''' Sec.EliminaCookie runs on the page. The outcome is also stored as "PermisoModulo" SI or NO.
    ''' When InicioProceso is False, the message adds the role and user so an unfinished process can
    ''' be traced.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim Sec As New Seguridad_Class
        Dim lblError As Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
        Dim Variable As New VariablesRF_Class
        Dim Resultado As Boolean = False

        Sec.EliminaCookie(Me.Page)

        'Si no tiene permiso
        If Sec.Valida(Me.User.Identity.Name, Me.Session("Rol"), 1, 8, 19, 5) = False Then
            lblError.Text = "No se tiene permiso para accesar a este modulo. "
            If InicioProceso = False Then
                lblError.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblError.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblError.Text += " porque se quedo el proceso del modulo sin terminar"
            End If
            Variable.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            Variable.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            Resultado = True
        End If
        Variable = Nothing

        Return Resultado

    End Function

    ''' <summary>
    ''' Converts the validated quantity from counting units to pieces using the factor stored when
    ''' the quantity form was shown on an earlier request, rounded to nDECIMALES: 4 units at a
    ''' factor of 12 become 48. It must run after the validators and before _RegistraProducto.
    ''' </summary>
    Private Sub _ConvierteCantidadAPzas()

        Dim Variable As New VariablesRF_Class
        Dim nFactorConversion As Double

        nFactorConversion = CDbl(Variable.ObtieneValor(Me.User.Identity.Name, "FactorConversionCantidad"))
        _DatosInventario.Cantidad = Math.Round(_DatosInventario.Cantidad * nFactorConversion, nDECIMALES)

    End Sub

#End Region

#Region "Metodos publicos"

    ''' <summary>
    ''' Public entry for switching forms by name; it uses the same dispatch as the internal
    ''' handlers.
    ''' </summary>
    Public Sub ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

#End Region

#Region "Manejo de Eventos de Forma"

#Region "Boton Aceptar No Acceso"

    ''' <summary>
    ''' Returns to the inventory menu without clearing the user's stored variables.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Config As New ConfiguracionSistema_Class
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Inventario")
    End Sub
#End Region

#Region "Eventos de forma Error"

    ''' <summary>
    ''' Error form's only exit: reopens whatever form or page the stored variables point to.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _ErrorResume()
    End Sub

#End Region

#Region "Eventos de forma Eliminar Producto Inventario Ciclico"

    ''' <summary>
    ''' Deletes the product's count at the location and returns to product selection; the deletion's
    ''' error message, if any, is shown on frmError.
    ''' </summary>
    Public Sub cmdAceptaEliminaInventarioCiclico_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variable As New VariablesRF_Class
        If _ValidaForma("frmEliminaInventarioCiclico") = True Then
            If _EliminaUbicacionProductoInventario() = True Then
                Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                _ActivaForma("frmSeleccionProducto")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        Variable = Nothing
    End Sub

    ''' <summary>
    ''' Cancels the delete and goes back to product selection without touching the count.
    ''' </summary>
    Public Sub cmdCancelaEliminaInventarioCiclico_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class
        If _ValidaForma("frmEliminaInventarioCiclico") = True Then
            Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
        Variable = Nothing
    End Sub

#End Region


#Region "Eventos de forma Confirma Cerra Ubicacion"

    ''' <summary>
    ''' Closes the location and returns to location selection, ready for the next location.
    ''' </summary>
    Public Sub cmdAcepta_CCU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class
        If _ValidaForma("frmConfirmaCerrarUbicacion") = True Then
            If _CierraUbicacion() = True Then
                Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                _ActivafrmSeleccionUbicacion()
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        Variable = Nothing
    End Sub

    ''' <summary>
    ''' Keeps counting the same location by returning to product selection.
    ''' </summary>
    Public Sub cmdCancela_CCU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variable As New VariablesRF_Class
        If _ValidaForma("frmConfirmaCerrarUbicacion") = True Then
            Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivafrmSeleccionProducto()
        Else
            _ActivaForma("frmError")
        End If
        Variable = Nothing
    End Sub


#End Region

#Region "Eventos de forma Captura Cantidad"

    ''' <summary>
    ''' Runs the checks in a fixed order, each leaving its own message on failure: quantity syntax,
    ''' capacity, expiry date, then armado. The order matters: capacity parses the text already
    ''' checked, and capacity and the date check store the box data and date that _validaArmado and
    ''' _RegistraProducto read. The quantity is converted to pieces only after every check passes.
    ''' </summary>
    Public Sub cmdAceptaCantidad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variable As New VariablesRF_Class

        If _ValidaForma("frmCantidadProducto") = True Then
            If _ValidaCantidad() = True Then
                If _ValidaCantidadVsCapacidad() = True Then
                    If _ValidaFechaCaducidad() = True Then
                        If _validaArmado() Then
                            _ConvierteCantidadAPzas()
                            If _RegistraProducto() = True Then
                                Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                                _ActivafrmSeleccionProducto()
                            Else
                                _ActivaForma("frmError")
                            End If
                        Else
                            _ActivaForma("frmError")
                        End If

                    Else
                        _ActivaForma("frmError")
                    End If
                Else
                    _ActivaForma("frmError")
                End If

            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        Variable = Nothing
    End Sub

    ''' <summary>
    ''' Drops the typed quantity and returns to product selection; nothing is registered.
    ''' </summary>
    Public Sub cmdCancelarCantidad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class

        If _ValidaForma("frmCantidadProducto") = True Then
            Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivafrmSeleccionProducto()
        Else
            _ActivaForma("frmError")
        End If
        Variable = Nothing
    End Sub

#End Region

#Region "Eventos de forma elimina Producto"
    ''' <summary>
    ''' Attached to the counted-products list: adds the "Eliminar" command each time an item's
    ''' commands are shown, using the command object rebuilt in Page_Load.
    ''' </summary>
    Public Sub addCommandProductos(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        Dim lstProductos As ObjectList = CType(PanelConsultaProducto.Content.FindControl("olProductos"), ObjectList)
        lstProductos.Commands.Add(cmdElimProductos)
    End Sub
    ''' <summary>
    ''' The second field of the chosen row is taken as the product ID and pushed through
    ''' _ValidaProducto via the text box. On failure "FormaActual" is set to frmSeleccionProducto so
    ''' that the error's Aceptar button returns there.
    ''' </summary>
    Public Sub olProductos_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim objTextProducto As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim VarRF As New VariablesRF_Class

        If e.CommandName = "Eliminar" Then
            objTextProducto.Text = Trim(e.ListItem(1))
            If _ValidaProducto() Then
                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmEliminaInventarioCiclico")
                _ActivaForma("frmEliminaInventarioCiclico")
            Else

                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                _ActivaForma("frmError")
            End If
        End If
        VarRF = Nothing

    End Sub
#End Region

#Region "Eventos de forma Vista de seleccion de producto"
    ''' <summary>
    ''' Adds the "Seleccionar" command to the product search results each time an item's commands
    ''' are shown.
    ''' </summary>
    Public Sub addCommandProductosVista(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        Dim lstProductosVista As ObjectList = CType(PanelSeleccionProductoVista.Content.FindControl("olProductosVista"), ObjectList)
        lstProductosVista.Commands.Add(cmdSelProductosVista)
    End Sub
    ''' <summary>
    ''' Same pattern as olProductos_command, but a valid product opens the quantity form.
    ''' </summary>
    Public Sub olProductosVista_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim objTextProducto As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim VarRF As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            objTextProducto.Text = Trim(e.ListItem(1))
            If _ValidaProducto() Then
                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmCantidadProducto")
                _ActivafrmCantidadProducto()
            Else

                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                _ActivaForma("frmError")
            End If
        End If
        VarRF = Nothing

    End Sub

    ''' <summary>
    ''' Leaves the counted-products list and returns to product selection.
    ''' </summary>
    Public Sub cmdAceptaConsultaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim varRF As New VariablesRF_Class
        varRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
        _ActivaForma("frmSeleccionProducto")
    End Sub

    ''' <summary>
    ''' Leaves the search results and returns to product selection.
    ''' </summary>
    Public Sub cmdCancelaProductosVista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim varRF As New VariablesRF_Class
        If _ValidaForma("frmSeleccionProductoVista") = True Then
            varRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivafrmSeleccionProducto()
        Else
            _ActivaForma("frmError")

        End If
    End Sub

#End Region

#Region "Eventos de forma busca productos"

    ''' <summary>
    ''' Runs the name search; _ActivafrmSeleccionProductoVista records the new form only when
    ''' products are found.
    ''' </summary>
    Public Sub cmdAceptaBuscaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Var As New VariablesRF_Class

        If _ValidaForma("frmBuscaProducto") = True Then
            _ActivafrmSeleccionProductoVista()
        Else
            _ActivaForma("frmError")
        End If

    End Sub

    ''' <summary>
    ''' Abandons the search and returns to product selection.
    ''' </summary>
    Public Sub cmdCancelaBuscaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtProducto As TextBox = CType(PanelBuscaProducto.Content.FindControl("txtNombreProducto"), TextBox)
        Dim Var As New VariablesRF_Class
        If _ValidaForma("frmBuscaProducto") = True Then
            Var.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivafrmSeleccionProducto()
        Else
            _ActivaForma("frmError")
        End If
    End Sub

#End Region

#Region "Eventos de forma selección de producto"

    ''' <summary>
    ''' After a valid product opens the quantity form, configurations with InventarioPorPieza = "SI"
    ''' count one piece per scan: the quantity box is set to "1" and the quantity handler is called
    ''' directly. That nested call passes _ValidaForma because "FormaActual" was just set to
    ''' frmCantidadProducto; on success it returns the user to product selection in the same
    ''' request.
    ''' </summary>
    Public Sub cmdAceptaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim Cantidad As TextBox = CType(PanelCantidadProducto.Content.FindControl("txtCantidad"), TextBox)
        Dim oConfiguracionInventario As New ConfiguracionInventario_Class
        Dim Varible As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") = True Then
            If _ValidaProducto() = True Then
                Varible.Escribe(Me.User.Identity.Name, "FormaActual", "frmCantidadProducto")
                _ActivafrmCantidadProducto()

                oConfiguracionInventario.IDCompania = CLng(Varible.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
                oConfiguracionInventario.IDProducto = Varible.ObtieneValor(Me.User.Identity.Name, "IDProducto")
                oConfiguracionInventario.IDTipoInventario = 2
                oConfiguracionInventario.SeleccionaProceso()
                If oConfiguracionInventario.Err = False Then
                    If oConfiguracionInventario.InventarioPorPieza = "SI" Then
                        Cantidad.Text = "1"
                        cmdAceptaCantidad_Click(sender, e)

                    End If
                End If
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        oConfiguracionInventario = Nothing
        Varible = Nothing

    End Sub

    ''' <summary>
    ''' Leaves the count without closing the location, then goes to the menu, which clears all of
    ''' the user's stored variables.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class
        If _ValidaForma("frmSeleccionProducto") = True Then
            If _SalirConteo() = True Then
                _ActivaForma("frmMenu")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Opens the product name search from product selection.
    ''' </summary>
    Public Sub cmdBuscaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variable As New VariablesRF_Class
        If _ValidaForma("frmSeleccionProducto") = True Then
            Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmBuscaProducto")
            _ActivafrmBuscaProducto()
        Else
            _ActivaForma("frmError")
        End If
        Variable = Nothing
    End Sub

    ''' <summary>
    ''' Shows frmConsultaProducto when there are counted products. _ConsultaProducto sets
    ''' lblErrorMsg on each failure path, so a non-empty message switches to frmError instead.
    ''' </summary>
    Public Sub cmdVistaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class
        If _ValidaForma("frmSeleccionProducto") = True Then
            If _ConsultaProducto() = True Then
                Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmConsultaProducto")
                _ActivaForma("frmConsultaProducto")
            End If
            If lblError.Text <> Nothing Then
                _ActivaForma("frmError")
            End If

        Else
            _ActivaForma("frmError")
        End If
        Variable = Nothing


    End Sub

    ''' <summary>
    ''' Asks for confirmation before closing the location; the close itself happens in
    ''' cmdAcepta_CCU_Click.
    ''' </summary>
    Public Sub cmdCierraUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class
        If _ValidaForma("frmSeleccionProducto") = True Then
            Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaCerrarUbicacion")
            _ActivafrmConfirmaCerrarUbicacion()
        Else
            _ActivaForma("frmError")
        End If
        Variable = Nothing
    End Sub

#End Region

#Region "Eventos de forma confirma acción"

    ''' <summary>
    ''' The user says product may be present, so the flow returns to the "does product exist"
    ''' question.
    ''' </summary>
    Public Sub cmdConfirmaSiHayProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variable As New VariablesRF_Class
        If _ValidaForma("frmConfirmaAccion") = True Then
            Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmExisteProducto")
            _ActivafrmExisteProducto()
        Else
            _ActivaForma("frmError")
        End If
        Variable = Nothing
    End Sub

    ''' <summary>
    ''' The user confirms the location is empty, so it is closed straight away with no products
    ''' registered.
    ''' </summary>
    Public Sub cmdConfirmaNoHayProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class
        If _ValidaForma("frmConfirmaAccion") = True Then
            If _CierraUbicacion() = True Then
                Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                _ActivafrmSeleccionUbicacion()
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        Variable = Nothing

    End Sub

#End Region

#Region "Eventos de forma existe producto"

    ''' <summary>
    ''' Product exists at the location: start picking products to count.
    ''' </summary>
    Public Sub cmdExisteProductoSI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variable As New VariablesRF_Class
        If _ValidaForma("frmExisteProducto") = True Then
            Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivafrmSeleccionProducto()
        Else
            _ActivaForma("frmError")
        End If
        Variable = Nothing
    End Sub

    ''' <summary>
    ''' No product at the location: ask for confirmation before closing it empty.
    ''' </summary>
    Public Sub cmdExisteProductoNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variable As New VariablesRF_Class
        If _ValidaForma("frmExisteProducto") = True Then
            Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaAccion")
            _ActivafrmConfirmaAccion()
        Else
            _ActivaForma("frmError")
        End If
        Variable = Nothing

    End Sub

#End Region

#Region "Eventos de forma selección de compañia"

    ''' <summary>
    ''' Adds the "Seleccionar" command to each company row when its commands are shown.
    ''' </summary>
    Public Sub addCommand(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        Dim lstCias As ObjectList = CType(PanelSelecionCia.Content.FindControl("olCias"), ObjectList)
        lstCias.Commands.Add(cmdSelCia)
    End Sub

    ''' <summary>
    ''' The second field of the chosen row is the company ID and the first its name. The ID is
    ''' stored and the flow continues to location selection.
    ''' </summary>
    Public Sub olCias_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim VariablesRF As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            _DatosInventario.IDCompania = CLng(e.ListItem(1))
            _DatosInventario.NombreCompania = e.ListItem(0)
            VariablesRF.Escribe(Me.User.Identity.Name, "IDCompania", _DatosInventario.IDCompania.ToString)
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
            _ActivafrmSeleccionUbicacion()
        End If

        VariablesRF = Nothing

    End Sub

    ''' <summary>
    ''' Cancelling company selection returns to the menu, clearing the user's stored variables.
    ''' </summary>
    Public Sub cmdCancelaCia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If _ValidaForma("frmSeleccionCia") = True Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If

    End Sub

#End Region

#Region "Eventos de forma selección de ubicacion"

    ''' <summary>
    ''' Location start sequence: parse the ID, check that every product there has a cyclic-count
    ''' configuration, prepare the count, then branch on _EsInicio. A location with nothing recorded
    ''' starts with the "does product exist" question; otherwise product selection opens directly.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim Variable As New VariablesRF_Class
        If _ValidaForma("frmSeleccionUbicacion") = True Then
            If _ValidaUbicacion() = True Then
                If _ValidaConfiguracion() = True Then
                    If _PreparaInvUbicacion() = True Then

                        If _EsInicio() = True Then
                            Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmExisteProducto")
                            _ActivafrmExisteProducto()
                        Else
                            Variable.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                            _ActivafrmSeleccionProducto()
                        End If
                    Else
                        _ActivaForma("frmError")
                    End If
                Else
                    _ActivaForma("frmError")
                End If
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        Variable = Nothing

    End Sub

    ''' <summary>
    ''' Cancelling location selection returns to the menu, clearing the user's stored variables.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variable As New VariablesRF_Class
        If _ValidaForma("frmSeleccionUbicacion") = True Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If

    End Sub


#End Region

#Region "Eventos de forma selección de Armado"

    ''' <summary>
    ''' Leaves armado selection and redisplays the quantity form with the current product.
    ''' </summary>
    Public Sub cmdCancelaArmado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Var As New VariablesRF_Class
        If _ValidaForma("frmSeleccionArmado") = True Then
            Var.Escribe(Me.User.Identity.Name, "FormaActual", "frmCantidadProducto")
            _ActivaForma("frmCantidadProducto")
        Else
            _ActivaForma("frmError")
        End If

        Var = Nothing
    End Sub

    Public Sub listArmados_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim armado As String = e.ListItem(0)
    End Sub

    ''' <summary>
    ''' Copies the fifth and sixth fields of the shown armado row into the boxes-per-set and
    ''' units-per-box fields of the quantity form, then reopens that form. The quantity form does
    ''' not clear those two boxes, so the chosen values stay in place for _ValidaCantidadVsCapacidad
    ''' to store.
    ''' </summary>
    Public Sub addCommandArmados(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)

        Dim CajaXConjunto, UnidadXCaja As String
        Dim txUnidadXCaja As TextBox = CType(PanelCantidadProducto.Content.FindControl("txtUnidadCaja"), TextBox)
        Dim txCajaXConjunto As TextBox = CType(PanelCantidadProducto.Content.FindControl("txtCajaXConjunto"), TextBox)
        Dim VariableRF As New VariablesRF_Class


        CajaXConjunto = e.ListItem(4)
        UnidadXCaja = e.ListItem(5)

        txUnidadXCaja.Text = UnidadXCaja
        txCajaXConjunto.Text = CajaXConjunto

        VariableRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmCantidadProducto")
        _ActivafrmCantidadProducto()


    End Sub

#End Region

#End Region

    ''' <summary>
    ''' The list commands are rebuilt on every request because the ShowItemCommands handlers add
    ''' them on postbacks too. Routing happens only on the first request; postbacks are left to the
    ''' button handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        cmdSelCia = New ObjectListCommand("Seleccionar", "Seleccionar")
        Dim VariablesRF As New VariablesRF_Class

        Dim cmdSelArmadoRegistrado As New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdSelProductosVista = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdElimProductos = New ObjectListCommand("Eliminar", "Eliminar")
        cmdSelArmado = New ObjectListCommand("Seleccionar", "Seleccionar")



        If Me.Page.IsPostBack = False Then
            If ValidaPermisos(True) = True Then

                VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "URL")
                ' A different stored URL means the user has another process open, so the user is
                ' sent back to it.
                If VariablesRF.Err = False And VariablesRF.Valor <> Nothing Then
                    If VariablesRF.Valor <> "/LORSANIX/Radio/Inventarios/ra_InventarioCiclico.aspx" Then
                        RedirectToMobilePage(VariablesRF.Valor)
                    End If
                End If
                ' Marks this page as the user's active process, which _ValidaForma and
                ' _ErrorResume check.
                VariablesRF.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Inventarios/ra_InventarioCiclico.aspx")

                VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                ' A stored "FormaActual" means a count is in progress, so it is resumed; otherwise
                ' the warehouse and company are resolved first.
                If VariablesRF.Err = False Then
                    _ActivaForma(VariablesRF.Valor)
                Else
                    If _UsuarioBodega() = False Then
                        ' "frmMenu" is stored so that Aceptar on the error form goes through
                        ' _ErrorResume to the menu, which clears the variables and leaves the
                        ' page.
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")

                    Else
                        If _UsuarioCompania() Then
                            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                            _ActivaForma("frmSeleccionUbicacion")
                        Else
                            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionCia")
                            _ActivaForma("frmSeleccionCia")
                        End If
                    End If
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If


        VariablesRF = Nothing


        ' Styling is applied to whichever form ended up active, on first requests and postbacks
        ' alike.
        GeneralRF_Module.AsignaEstiloRF(ActiveForm)

    End Sub

    ''' <summary>
    ''' Opens armado selection from the quantity form; _ActivafrmSeleccionArmado records
    ''' "FormaActual" only when armados load.
    ''' </summary>
    Public Sub cmdBusquedArmado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _ActivaForma("frmSeleccionArmado")
    End Sub


    'Sobrecarga del método OnViewStateExpire.
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)

        ' Redirigir a la página de tiempo agotado.
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")

    End Sub
End Class
