' Runs a cyclic inventory count on a mobile page. The user picks a company and a location, says
' whether the location holds product, and enters each product with its quantity, expiry, lots and
' packing. The user can also list or delete what was counted and finally close the location. Each
' screen is a Form that _ActivaForma opens. Each click handler first checks with _ValidaForma that
' the posted screen matches the FormaActual value stored for the user, then writes the next
' screen's name before opening it. The page object and _DatosInventario are rebuilt for every
' request, so any data that must survive into the next request travels through VariablesRF_Class,
' keyed by the user's identity name. Business rules and storage sit behind the *_Class components,
' whose Err and ErrorStr results are copied into lblErrorMsg before frmError is shown.
Imports System.Data.SqlClient
Imports System.Web.UI.MobileControls

Public Class ra_InventarioCiclico : Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' The forms and panels declared here are the page's screens. Every routine reaches the labels,
    ''' text boxes and lists inside them through Panel.Content.FindControl with a string ID, so
    ''' renaming a control in the markup means changing the matching string in each routine that
    ''' looks it up.
    ''' </summary>
    Protected WithEvents Devicespecific1 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionUbicacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionUbicacion As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific2 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific3 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific4 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionProducto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific6 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific11 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelConfirmaCerrarUbicacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConfirmaCerrarUbicacion As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific9 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelError As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmError As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelExisteProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmExisteProducto As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelCantidadProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmCantidadProducto As System.Web.UI.MobileControls.Form
    Protected WithEvents Panel1 As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConfirmaAccion As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific8 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSelecionCia As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionCia As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelConfirmaAccion As System.Web.UI.MobileControls.Panel
    Protected WithEvents Devicespecific5 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelBuscaProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmBuscaProducto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific13 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionProductoVista As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionProductoVista As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific10 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelConsultaProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConsultaProducto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific12 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelEliminaInventarioCiclico As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmEliminaInventarioCiclico As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific7 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelNoAcceso As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNoAcceso As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelSeleccionArmado As System.Web.UI.MobileControls.Panel
    Protected WithEvents fmsSeleccionArmado As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific15 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents frmSeleccionArmado As System.Web.UI.MobileControls.Form
    Protected WithEvents StyleSheet1 As System.Web.UI.MobileControls.StyleSheet

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODIGO DE USUARIO: colocar el código de usuario para inicializar la página
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Working copy of the count data for one request. A new page instance is built for each
    ''' request, so its fields start empty every time. Routines either refill them from
    ''' VariablesRF_Class or test them for Nothing first. Anything a later request needs must be
    ''' written back with Variables.Escribe, because this object is gone once the response is sent.
    ''' </summary>
    Dim _DatosInventario As New DatosInventario_Class
    ''' <summary>
    ''' Row count left by the last _CargaProductos call. _ActivafrmSeleccionProductoVista reads it
    ''' right after that call to choose between the result list and frmError, so a failed search
    ''' must leave it at zero.
    ''' </summary>
    Dim _nProductos As Integer
    Private cmdSelArmado As ObjectListCommand

    Private Function cadenaDeFlujo() As String
        Dim jj As Double
        Dim flujo, variable As String

        jj = 0
        Do
            variable = Page.Request.Params.Keys(jj)
            If InStr(variable, "_ctl", 0) = 1 Then
                flujo &= variable
            End If
            jj += 1
        Loop Until jj >= Page.Request.Params.Count Or variable = "ASP.NET_SessionId"
        Return flujo
    End Function
    ''' <summary>
    ''' Deletes the counted record identified by warehouse, location, company, product, expiry and
    ''' both lots. Every key is read back from the per-user store, where _ValidaProducto wrote the
    ''' product and the lot and expiry values during the olProductos_command request that opened the
    ''' delete screen. _DatosInventario is refilled with the same values on the way. On failure the
    ''' component's ErrorStr goes into lblErrorMsg and False is returned, which keeps the user on
    ''' the delete screen after the error.
    ''' </summary>
    Private Function _EliminaUbicacionProductoInventario() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim UbicacionProductoInventario As New UbicacionProductoInventario_Class
        Dim UsuarioID As String
        Dim _OK As Boolean = False

        UsuarioID = Me.User.Identity.Name
        _DatosInventario.IDBodega = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        _DatosInventario.IDUbicacion = Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        _DatosInventario.IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        _DatosInventario.IDProducto = Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        _DatosInventario.FechaCaducidad = Variables.ObtieneValor(Me.User.Identity.Name, "FechaCaducidad")
        _DatosInventario.LoteProveedor = Variables.ObtieneValor(Me.User.Identity.Name, "LoteProveedor")
        _DatosInventario.LoteFabricante = Variables.ObtieneValor(Me.User.Identity.Name, "LoteFabricante")
        UbicacionProductoInventario.IDBodega = _DatosInventario.IDBodega
        UbicacionProductoInventario.IDUbicacion = _DatosInventario.IDUbicacion
        UbicacionProductoInventario.IDCompania = _DatosInventario.IDCompania
        UbicacionProductoInventario.IDProducto = _DatosInventario.IDProducto
        UbicacionProductoInventario.FechaCaducidad = _DatosInventario.FechaCaducidad
        UbicacionProductoInventario.LoteProveedor = _DatosInventario.LoteProveedor
        UbicacionProductoInventario.LoteFabricante = _DatosInventario.LoteFabricante
        UbicacionProductoInventario.Elimina()
        ' Only the component's Err flag decides success; no row count or other result is checked
        ' here.
        If UbicacionProductoInventario.Err = False Then
            _OK = True
        Else
            lblErrorMsg.Text = UbicacionProductoInventario.ErrorStr
        End If
        UbicacionProductoInventario = Nothing
        Variables = Nothing
        Return _OK
    End Function
    ''' <summary>
    ''' Fills olProductos with the products already counted at the current location and returns True
    ''' only when at least one row comes back. It requires an IDBodega value in the store, reads the
    ''' location from the store, and takes the company from Session("Cia") rather than from the
    ''' stored IDCompania. An empty result, a component error and a thrown exception each leave a
    ''' message in lblErrorMsg. cmdVistaProducto_Click tests that message afterwards to decide on
    ''' frmError.
    ''' </summary>
    Private Function _ConsultaProducto() As Boolean
        Dim olProductos As ObjectList = PanelConsultaProducto.Content.FindControl("olProductos")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim UbicacionesProductoInventario As New UbicacionProductoInventario_Class
        Dim ds As DataSet
        Dim _IDBodega As Long
        Dim _IDUbicacion As Long
        Dim _IDCompania As Long
        Dim _OK As Boolean = False

        Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        ' Variables.Valor is used only when the lookup succeeded and returned something. A missing
        ' warehouse skips the query entirely and reports that the signed-in warehouse is absent.
        If Variables.Err = False And Variables.Valor <> Nothing Then
            _IDBodega = Variables.Valor
            _IDUbicacion = Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
            _IDCompania = Me.Session("Cia")
            UbicacionesProductoInventario.IDBodega = _IDBodega
            UbicacionesProductoInventario.IDUbicacion = _IDUbicacion
            UbicacionesProductoInventario.IDCompania = _IDCompania
            UbicacionesProductoInventario.IDUsuario = Me.User.Identity.Name
            Try
                ds = UbicacionesProductoInventario.Selecciona(UbicacionProductoInventario_Class.OpcionConsulta.PorUbicacion)
                If UbicacionesProductoInventario.Err = False Then
                    If ds.Tables(0).Rows.Count > 0 Then
                        olProductos.DataSource = ds
                        olProductos.DataBind()
                        _OK = True
                    Else
                        lblErrorMsg.Text = "La ubicación no tiene productos en inventario ciclico"
                    End If
                Else
                    lblErrorMsg.Text = UbicacionesProductoInventario.ErrorStr
                End If
            Catch ex As Exception
                lblErrorMsg.Text = ex.Message
                ' When a debugger is attached, execution also stops here so the exception can be
                ' inspected; in normal runs only the message is kept for the user.
                If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            End Try
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        UbicacionesProductoInventario = Nothing
        Variables = Nothing
        ' ds stays Nothing when the query was skipped or threw before assignment, so the Dispose
        ' call is guarded.
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        Return _OK
    End Function
    ''' <summary>
    ''' Searches the products of the stored company whose name matches the trimmed text typed in
    ''' txtNombreProducto, using Producto_Class.SeleccionaBuscaRF, and binds the hits to
    ''' olProductosVista. _nProductos is reset to zero first, so a component error or an empty
    ''' search leaves it at 0. The caller then routes to frmError using the message set here.
    ''' </summary>
    Private Sub _CargaProductos()
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtNombreProducto As TextBox = PanelBuscaProducto.Content.FindControl("txtNombreProducto")
        Dim olProductosVista As ObjectList = PanelSeleccionProductoVista.Content.FindControl("olProductosVista")
        Dim ds As DataSet
        Dim Producto As New Producto_Class
        Dim Variables As New VariablesRF_Class

        _nProductos = 0
        _DatosInventario.IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        Producto.IDCompania = _DatosInventario.IDCompania
        Producto.ValorBusca = Trim(txtNombreProducto.Text)
        ds = Producto.SeleccionaBuscaRF()
        If Producto.Err = 0 Then
            ' The row count is saved in the page field before binding so that the caller can
            ' branch on it without touching the DataSet, which is disposed at the end of this
            ' routine.
            _nProductos = ds.Tables(0).Rows.Count
            If _nProductos > 0 Then
                olProductosVista.DataSource = ds
                olProductosVista.DataBind()
            Else
                lblErrorMsg.Text = "No existen productos con el nombre indicado"
            End If
        Else
            lblErrorMsg.Text = Producto.ErrorStr
        End If
        Variables = Nothing
        Producto = Nothing
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Tells InventarioCiclico_Class that this user is leaving the count of the stored warehouse
    ''' and location, which is different from closing it through _CierraUbicacion.
    ''' cmdCancelaProducto_Click goes on to the main menu only when this returns True. Otherwise the
    ''' component's message is shown and FormaActual stays on product selection.
    ''' </summary>
    Private Function _SalirConteo() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim InventarioCiclico As New InventarioCiclico_Class
        Dim UsuarioID As String
        Dim _OK As Boolean = False

        UsuarioID = Me.User.Identity.Name
        _DatosInventario.IDBodega = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        _DatosInventario.IDUbicacion = Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        InventarioCiclico.SalirConteo(_DatosInventario.IDBodega, _DatosInventario.IDUbicacion, UsuarioID)
        If InventarioCiclico.Err = False Then
            _OK = True
        Else
            lblErrorMsg.Text = InventarioCiclico.ErrorStr
        End If
        Variables = Nothing
        InventarioCiclico = Nothing
        Return _OK
    End Function
    ''' <summary>
    ''' Closes the count of the stored location for this user through CierraConteoUbicacion. It is
    ''' reached from two confirmations, frmConfirmaCerrarUbicacion and frmConfirmaAccion. Both
    ''' screens warn that product recorded in the system but not declared will be treated as counted
    ''' at zero and adjusted. Returns True on success; otherwise it sets lblErrorMsg so the handler
    ''' can show frmError.
    ''' </summary>
    Private Function _CierraUbicacion()
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim InventarioCiclico As New InventarioCiclico_Class
        Dim UsuarioID As String
        Dim _OK As Boolean = False

        UsuarioID = Me.User.Identity.Name
        _DatosInventario.IDBodega = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        _DatosInventario.IDUbicacion = Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        InventarioCiclico.CierraConteoUbicacion(_DatosInventario.IDBodega, _DatosInventario.IDUbicacion, UsuarioID)
        If InventarioCiclico.Err = False Then
            _OK = True
        Else
            lblErrorMsg.Text = InventarioCiclico.ErrorStr
        End If
        Variables = Nothing
        InventarioCiclico = Nothing
        Return _OK
    End Function
    ''' <summary>
    ''' Sends one counted entry to InventarioCiclico_Class.RegistraProducto. Location, company,
    ''' product, expiry, packing and lots are read back from the store, where the validators in
    ''' cmdAceptaCantidad_Click wrote them earlier in the same request. Cantidad comes from
    ''' _DatosInventario after _ConvierteCantidadAPzas has scaled it to pieces. This routine must
    ''' therefore run last in that chain; calling it earlier would send stale stored values or an
    ''' unscaled quantity.
    ''' </summary>
    Private Function _RegistraProducto() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim InventarioCiclico As New InventarioCiclico_Class
        Dim _Fecha As String
        Dim _LoteFabricante As String
        Dim _LoteProveedor As String
        Dim CajaXConjunto As String
        Dim UnidadXCaja As String
        Dim _OK As Boolean = False

        _DatosInventario.IDBodega = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        _DatosInventario.IDUbicacion = Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        _DatosInventario.IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        _DatosInventario.IDProducto = Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        _Fecha = Variables.ObtieneValor(Me.User.Identity.Name, "FechaCaducidad")
        CajaXConjunto = Variables.ObtieneValor(Me.User.Identity.Name, "CajaXConjunto")
        UnidadXCaja = Variables.ObtieneValor(Me.User.Identity.Name, "UnidadXCaja")
        _LoteProveedor = Variables.ObtieneValor(Me.User.Identity.Name, "LoteProveedor")
        _LoteFabricante = Variables.ObtieneValor(Me.User.Identity.Name, "LoteFabricante")
        ' The stored expiry is text and is converted with ConvierteFecha only when present.
        ' Otherwise the value already in _DatosInventario.FechaCaducidad is passed. In this
        ' request that field is set only by _ValidaFechaCaducidad, when the product requires an
        ' expiry.
        If _Fecha <> Nothing Then
            _DatosInventario.FechaCaducidad = ConvierteFecha(_Fecha)
        End If
        InventarioCiclico.RegistraProducto(_DatosInventario.IDBodega, _DatosInventario.IDUbicacion, _DatosInventario.IDCompania, _DatosInventario.IDProducto, _DatosInventario.Cantidad, _DatosInventario.FechaCaducidad, CajaXConjunto, UnidadXCaja, _LoteFabricante, _LoteProveedor)
        If InventarioCiclico.Err = False Then
            _OK = True
        Else
            lblErrorMsg.Text = InventarioCiclico.ErrorStr
        End If
        Variables = Nothing
        InventarioCiclico = Nothing
        Return _OK
    End Function
    ''' <summary>
    ''' Returns how much of the product is already recorded at the location, expressed in counting
    ''' units: the stored quantity divided by FactorConversionCantidad. With 120 pieces recorded and
    ''' a factor of 12 it returns 10, the inverse of the multiplication in _ConvierteCantidadAPzas.
    ''' It relies on _ObtieneDatosProducto having set the factor and the product IDs earlier in the
    ''' request. A lookup error yields 0, which the quantity screen then shows as already counted.
    ''' </summary>
    Private Function _ObtieneCantidadContada() As Double
        Dim oUbicacionProducto As New UbicacionProductoInventario_Class
        Dim _CantidadContada As Double

        oUbicacionProducto.IDBodega = _DatosInventario.IDBodega
        oUbicacionProducto.IDUbicacion = _DatosInventario.IDUbicacion
        oUbicacionProducto.IDCompania = _DatosInventario.IDCompania
        oUbicacionProducto.IDProducto = _DatosInventario.IDProducto
        ' Grouping flag 0 is used here with no lot or expiry set, unlike the flag 1 and explicit
        ' lot and expiry values used in _ActivafrmEliminaInventarioCiclico.
        oUbicacionProducto.AgrupaLotProvLotFabFecCad = 0
        oUbicacionProducto.SeleccionaProceso()
        If oUbicacionProducto.Err = False Then
            _CantidadContada = oUbicacionProducto.Cantidad / _DatosInventario.FactorConversionCantidad
        Else
            _CantidadContada = 0
        End If
        oUbicacionProducto = Nothing
        Return _CantidadContada
    End Function
    ''' <summary>
    ''' Loads the product name and exit unit into _DatosInventario and derives
    ''' FactorConversionCantidad, the number of pieces in one counting unit. It then saves the
    ''' factor to the store. _ValidaCantidadVsCapacidad and _ConvierteCantidadAPzas read it back
    ''' from the store on the next request, when the quantity is posted.
    ''' </summary>
    Private Sub _ObtieneDatosProducto()
        Dim Variables As New VariablesRF_Class
        Dim Producto As New Producto_Class
        Dim UnidadProducto As New UnidadProducto_Class
        Dim CriterioSurtido As New CriterioSurtido_Class
        Dim Armado As New Armado_Class

        If _DatosInventario.IDCompania = Nothing Then
            _DatosInventario.IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        End If
        If _DatosInventario.IDProducto = Nothing Then
            _DatosInventario.IDProducto = Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        End If
        Producto.IDCompania = _DatosInventario.IDCompania
        Producto.IDProducto = _DatosInventario.IDProducto
        Producto.SeleccionaProceso()
        If Producto.Err = False Then
            _DatosInventario.NombreProducto = Producto.Nombre
            _DatosInventario.IDUnidadMedidaSalida = Producto.IDUnidadMedidaSalida
            CriterioSurtido.IDCompania = Producto.IDCompania
            CriterioSurtido.IDProducto = Producto.IDProducto
            CriterioSurtido.SeleccionaProceso()
            ' Factor choice: when the supply criterion has SurtidoConCajas = "SI", use the unit's
            ' FactorSalidaAlmacen if it exceeds 1. Failing that, fall back to the UnidadXCaja of
            ' the largest presentation from Armado.MaximaPresentacion, or to 1 if that lookup
            ' fails. Without box supply the factor is 1. Example: FactorSalidaAlmacen 12 gives 12;
            ' FactorSalidaAlmacen 1 with a largest presentation of 24 per box gives 24.
            If CriterioSurtido.SurtidoConCajas = "SI" Then
                UnidadProducto.IDUnidadProducto = Producto.IDUnidadProducto
                UnidadProducto.SeleccionaProceso()
                If UnidadProducto.FactorSalidaAlmacen > 1 Then
                    _DatosInventario.FactorConversionCantidad = UnidadProducto.FactorSalidaAlmacen
                Else
                    Armado.IDCompania = Producto.IDCompania
                    Armado.IDProducto = Producto.IDProducto
                    Armado.MaximaPresentacion()
                    If Armado.Err = False Then
                        _DatosInventario.FactorConversionCantidad = Armado.UnidadXCaja
                    Else
                        _DatosInventario.FactorConversionCantidad = 1
                    End If
                End If
            Else
                _DatosInventario.FactorConversionCantidad = 1
            End If
            ' Written only when the product lookup succeeded; after a failed lookup the store
            ' keeps whatever factor an earlier product left under this key.
            Variables.Escribe(Me.User.Identity.Name, "FactorConversionCantidad", _DatosInventario.FactorConversionCantidad)
        End If
        CriterioSurtido = Nothing
        Variables = Nothing
        Producto = Nothing
        UnidadProducto = Nothing
    End Sub
    ''' <summary>
    ''' Returns the readable location label shown on several screens. It fetches the location at
    ''' most once per request and caches the label in _DatosInventario.NombreUbicacion, which is why
    ''' callers test that field before calling. Warehouse and location IDs that are still empty in
    ''' this request are taken from the store first.
    ''' </summary>
    Private Function _ObtenDatosUbicacion() As String
        Dim Ubicacion As New Ubicacion_Class
        Dim Variables As New VariablesRF_Class

        If _DatosInventario.IDBodega = Nothing Then
            _DatosInventario.IDBodega = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        End If
        If _DatosInventario.IDUbicacion = Nothing Then
            _DatosInventario.IDUbicacion = Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        End If
        If _DatosInventario.NombreUbicacion = Nothing Then
            Ubicacion.IDBodega = _DatosInventario.IDBodega
            Ubicacion.IDUbicacion = _DatosInventario.IDUbicacion
            Ubicacion.SeleccionaProceso()
            If Ubicacion.Err = False Then
                ' Label layout: the location ID, then "S" with IDSector, "P" with IDPasillo, "L"
                ' with IDLado, and "PX"/"PY" with the positions. For example, ID 1203, sector 2,
                ' pasillo A, lado 1, X 4 and Y 3 give "1203 S 2 P A L 1 PX 4 PY 3". On a lookup
                ' error the name stays Nothing and Nothing is returned.
                _DatosInventario.NombreUbicacion = Ubicacion.IDUbicacion.ToString & " S " & Ubicacion.IDSector.ToString & " P "
                _DatosInventario.NombreUbicacion &= Ubicacion.IDPasillo & " L " & Ubicacion.IDLado.ToString & " PX "
                _DatosInventario.NombreUbicacion &= Ubicacion.PosX.ToString & " PY " & Ubicacion.PosY.ToString
            End If
        End If
        Ubicacion = Nothing
        Variables = Nothing
        Return _DatosInventario.NombreUbicacion
    End Function
    ''' <summary>
    ''' Decides whether the location has no counted records yet. It returns True when the general
    ''' search for the warehouse and location returns no rows, or when the search reports an error.
    ''' It reads IDBodega and IDUbicacion from _DatosInventario, so it must follow _ValidaUbicacion
    ''' and _PreparaInvUbicacion in the same request. cmdAceptaUbicacion_Click then asks
    ''' frmExisteProducto on True and goes straight to product selection on False.
    ''' </summary>
    Private Function _EsInicio() As Boolean
        Dim EsInicio As Boolean
        Dim UbicacionesProductoInventario As New UbicacionProductoInventario_Class
        Dim ds As DataSet

        EsInicio = True
        UbicacionesProductoInventario.IDBodega = _DatosInventario.IDBodega
        UbicacionesProductoInventario.IDUbicacion = _DatosInventario.IDUbicacion
        ds = UbicacionesProductoInventario.SeleccionaBuscaGeneral
        ' AndAlso keeps the row count from being read when the component reported an error, so an
        ' error counts as a start rather than throwing.
        If UbicacionesProductoInventario.Err = False AndAlso ds.Tables(0).Rows.Count > 0 Then
            EsInicio = False
        End If
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        Return EsInicio
    End Function
    ''' <summary>
    ''' Opens the location for counting by this user. The location ID comes from _DatosInventario,
    ''' as parsed by _ValidaUbicacion in this request. It is written to the store only after the
    ''' preparation succeeds, so a failed attempt leaves the previously stored location untouched
    ''' for the other screens.
    ''' </summary>
    Private Function _PreparaInvUbicacion() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim InventarioCiclico As New InventarioCiclico_Class
        Dim UsuarioID As String
        Dim _OK As Boolean = False

        UsuarioID = Me.User.Identity.Name
        _DatosInventario.IDBodega = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        InventarioCiclico.PreparaInventarioUbicacion(_DatosInventario.IDBodega, _DatosInventario.IDUbicacion, UsuarioID)
        If InventarioCiclico.Err = False Then
            _OK = True
            Variables.Escribe(Me.User.Identity.Name, "IDUbicacion", _DatosInventario.IDUbicacion.ToString)
        Else
            lblErrorMsg.Text = InventarioCiclico.ErrorStr
        End If
        Variables = Nothing
        InventarioCiclico = Nothing
        Return _OK
    End Function
    ''' <summary>
    ''' Resolves the company for the user's warehouse and needs _DatosInventario.IDBodega set
    ''' beforehand. With exactly one row, the company is taken, stored and True returned, so the
    ''' company screen is skipped. With zero or several rows, they are bound to olCias for the user
    ''' to pick and False is returned. A component error also returns False, without setting a
    ''' message.
    ''' </summary>
    Private Function _UsuarioCompania() As Boolean
        Dim olCias As ObjectList = PanelSelecionCia.Content.FindControl("olCias")
        Dim ok As Boolean = True
        Dim UsuariosBodegas As New UsuarioBodegaCompania_Class
        Dim ds As DataSet
        Dim Variables As New VariablesRF_Class

        UsuariosBodegas.IDUsuario = Me.User.Identity.Name
        UsuariosBodegas.IDBodega = _DatosInventario.IDBodega
        ds = UsuariosBodegas.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.CompaniasBodega)
        If UsuariosBodegas.Err = False Then
            If ds.Tables(0).Rows.Count = 1 Then
                ' Column names IDCompania and Nombre are read from the CompaniasBodega result; the
                ' company is stored as text for later ObtieneValor calls.
                _DatosInventario.IDCompania = ds.Tables(0).Rows(0)("IDCompania")
                _DatosInventario.NombreCompania = ds.Tables(0).Rows(0)("Nombre")
                Variables.Escribe(Me.User.Identity.Name, "IDCompania", _DatosInventario.IDCompania.ToString)
            Else
                olCias.DataSource = ds
                olCias.DataBind()
                ok = False
            End If
        Else
            ok = False
        End If
        Variables = Nothing
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        Return ok
    End Function
    ''' <summary>
    ''' Parses text in the fixed dd/mm/yyyy shape into the ByRef _dtFecha and returns True on
    ''' success; otherwise it sets lblErrorMsg with _TipoFecha in the message. Only text of length
    ''' 10 is considered. Characters 1-2 are taken as day, 4-5 as month and 7-10 as year, and all
    ''' three must be numeric. The characters at positions 3 and 6 are not examined, so any
    ''' separator is accepted.
    ''' </summary>
    Private Function _ValidaFecha(ByVal _sFecha As String, ByVal _TipoFecha As String, ByRef _dtFecha As Date)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Dia As String
        Dim _Mes As String
        Dim _Ano As String
        Dim Fecha As Date
        Dim OK As Boolean

        If _sFecha.Length = 10 Then
            _Dia = _sFecha.Substring(0, 2)
            _Mes = _sFecha.Substring(3, 2)
            _Ano = _sFecha.Substring(6, 4)
            If IsNumeric(_Dia) And IsNumeric(_Mes) And IsNumeric(_Ano) Then
                Try
                    ' The fixed literal is parsed as a probe of the current culture's date order.
                    ' If it parses, the inner Try builds the date day-first. If the probe throws,
                    ' the outer Catch retries the same parts month-first. An invalid date in
                    ' either inner attempt is caught by its own inner Catch and never reaches the
                    ' outer one.
                    Fecha = CDate("31/12/2005")
                    Try
                        Fecha = CDate(_Dia & "/" & _Mes & "/" & _Ano)
                        _dtFecha = Fecha
                        OK = True
                    Catch ex1 As Exception
                        OK = False
                        _dtFecha = Nothing
                        lblErrorMsg.Text = "La " & _TipoFecha & " no es una fecha valida"
                    End Try
                Catch ex2 As Exception
                    Try
                        Fecha = CDate(_Mes & "/" & _Dia & "/" & _Ano)
                        _dtFecha = Fecha
                        OK = True
                    Catch ex1 As Exception
                        OK = False
                        _dtFecha = Nothing
                        lblErrorMsg.Text = "La " & _TipoFecha & " no es una fecha valida"
                    End Try
                End Try
            Else
                OK = False
                _dtFecha = Nothing
                lblErrorMsg.Text = "El formato de la fecha " & _TipoFecha & " es incorrecto"
            End If
        Else
            OK = False
            _dtFecha = Nothing
            lblErrorMsg.Text = "El formato de la fecha " & _TipoFecha & " es incorrecto"
        End If
        Return OK
    End Function
    ''' <summary>
    ''' Applies the product's type-2 configuration for the expiry date. When the configuration asks
    ''' for an expiry, the trimmed text must be non-empty and pass _ValidaFecha, and the parsed date
    ''' is then stored. When it does not ask, any stored expiry is removed and True is returned. A
    ''' configuration lookup error also removes the stored value and fails. The parsed date lands in
    ''' _DatosInventario.FechaCaducidad through the ByRef argument, where _RegistraProducto picks it
    ''' up later in the same request.
    ''' </summary>
    Private Function _ValidaFechaCaducidad() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtFechaCaducidad As TextBox = PanelCantidadProducto.Content.FindControl("txtFechaCaducidad")
        Dim Configuracion As New ConfiguracionInventario_Class
        Dim Variables As New VariablesRF_Class
        Dim _OK As Boolean = False

        Configuracion.IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        Configuracion.IDProducto = Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        Configuracion.IDTipoInventario = 2
        Configuracion.SeleccionaProceso()
        If Configuracion.Err = False Then
            If Configuracion.SolicitaFechaCaducidad = "SI" Then
                If txtFechaCaducidad.Text.Trim <> Nothing Then
                    _OK = _ValidaFecha(txtFechaCaducidad.Text.Trim, "fecha caducidad", _DatosInventario.FechaCaducidad)
                    If _OK = True Then
                        Variables.Escribe(Me.User.Identity.Name, "FechaCaducidad", _DatosInventario.FechaCaducidad)
                    End If
                Else
                    Variables.Elimina(Me.User.Identity.Name, "FechaCaducidad")
                    lblErrorMsg.Text = "No ha indicado la fecha de caducidad"
                End If
            Else
                Variables.Elimina(Me.User.Identity.Name, "FechaCaducidad")
                _OK = True
            End If
        Else
            Variables.Elimina(Me.User.Identity.Name, "FechaCaducidad")
            lblErrorMsg.Text = Configuracion.ErrorStr
        End If
        Return _OK
    End Function
    ''' <summary>
    ''' Supplier-lot counterpart of _ValidaFechaCaducidad, driven by SolicitaLoteProveedor. Required
    ''' and blank fails; required and filled is stored; not required removes the stored value and
    ''' passes. Removal matters because _RegistraProducto reads the lot from the store, and a value
    ''' left by an earlier product would otherwise be sent with this one.
    ''' </summary>
    Private Function _ValidaLoteProveedor() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtLoteProv As TextBox = PanelCantidadProducto.Content.FindControl("txtLoteProv")
        Dim Configuracion As New ConfiguracionInventario_Class
        Dim Variables As New VariablesRF_Class
        Dim _OK As Boolean = False

        Configuracion.IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        Configuracion.IDProducto = Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        Configuracion.IDTipoInventario = 2
        Configuracion.SeleccionaProceso()
        If Configuracion.Err = False Then
            If Configuracion.SolicitaLoteProveedor = "SI" Then
                If txtLoteProv.Text.Trim <> Nothing Then
                    _DatosInventario.LoteProveedor = txtLoteProv.Text.Trim
                    Variables.Escribe(Me.User.Identity.Name, "LoteProveedor", _DatosInventario.LoteProveedor)
                    _OK = True
                Else
                    Variables.Elimina(Me.User.Identity.Name, "LoteProveedor")
                    lblErrorMsg.Text = "No ha indicado el lote proveedor"
                End If
            Else
                Variables.Elimina(Me.User.Identity.Name, "LoteProveedor")
                _OK = True
            End If
        Else
            Variables.Elimina(Me.User.Identity.Name, "LoteProveedor")
            lblErrorMsg.Text = Configuracion.ErrorStr
        End If
        Return _OK
    End Function
    ''' <summary>
    ''' Manufacturer-lot counterpart of _ValidaLoteProveedor, driven by SolicitaLoteFabricante. It
    ''' applies the same store-or-remove rule to the LoteFabricante key that _RegistraProducto and
    ''' _EliminaUbicacionProductoInventario read.
    ''' </summary>
    Private Function _ValidaLoteFabricante() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtLoteFab As TextBox = PanelCantidadProducto.Content.FindControl("txtLoteFab")
        Dim Configuracion As New ConfiguracionInventario_Class
        Dim Variables As New VariablesRF_Class
        Dim _OK As Boolean = False

        Configuracion.IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        Configuracion.IDProducto = Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        Configuracion.IDTipoInventario = 2
        Configuracion.SeleccionaProceso()
        If Configuracion.Err = False Then
            If Configuracion.SolicitaLoteFabricante = "SI" Then
                If txtLoteFab.Text.Trim <> Nothing Then
                    _DatosInventario.LoteFabricante = txtLoteFab.Text.Trim
                    Variables.Escribe(Me.User.Identity.Name, "LoteFabricante", _DatosInventario.LoteFabricante)
                    _OK = True
                Else
                    Variables.Elimina(Me.User.Identity.Name, "LoteFabricante")
                    lblErrorMsg.Text = "No ha indicado el lote fabricante"
                End If
            Else
                Variables.Elimina(Me.User.Identity.Name, "LoteFabricante")
                _OK = True
            End If
        Else
            Variables.Elimina(Me.User.Identity.Name, "LoteFabricante")
            lblErrorMsg.Text = Configuracion.ErrorStr
        End If
        Return _OK
    End Function
    ''' <summary>
    ''' Checks the typed quantity against what the location can hold. When packing is requested, it
    ''' also stores the typed CajaXConjunto and UnidadXCaja for _validaArmado and _RegistraProducto,
    ''' which read them later in the same request. The CDbl at the declaration throws on non-numeric
    ''' text, which is why _ValidaCantidad must run before this routine in cmdAceptaCantidad_Click.
    ''' </summary>
    Private Function _ValidaCantidadVsCapacidad() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtCantidad As TextBox = PanelCantidadProducto.Content.FindControl("txtCantidad")
        Dim txtCajaXConjunto As TextBox = PanelCantidadProducto.Content.FindControl("txtCajaXConjunto")
        Dim txtUnidadCaja As TextBox = PanelCantidadProducto.Content.FindControl("txtUnidadCaja")
        Dim Variables As New VariablesRF_Class
        Dim ds As DataSet
        Dim OK As Boolean = False
        Dim Configuracion As New ConfiguracionInventario_Class
        Dim Armado As New Armado_Class
        Dim Surtido As New PasilloSurtido_Class
        Dim Ubicacion As New Ubicacion_Class
        Dim CantidaPresentacion As Double
        Dim _Cantidad As Double = CDbl(txtCantidad.Text)
        Dim CapacidadUbicacion As Double


        Ubicacion.IDBodega = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        Ubicacion.IDUbicacion = Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        Ubicacion.SeleccionaProceso()
        If Ubicacion.Err = False Then
            ' Locations with IDUsoUbicacion 2 are checked against their PasilloSurtido record for
            ' this product. The limit there is Minimo + Reordenar, compared with the quantity as
            ' typed, without the conversion factor. Example: Minimo 20 and Reordenar 30 accept up
            ' to 50 and reject 51 with the pasillo message.
            If Ubicacion.IDUsoUbicacion = 2 Then
                Surtido.IDBodega = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                Surtido.IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
                Surtido.IDProducto = Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")
                Surtido.IDUbicacion = Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
                Surtido.SeleccionaProceso()
                If Surtido.Err = False Then
                    CapacidadUbicacion = Surtido.Minimo + Surtido.Reordenar
                    If _Cantidad <= CapacidadUbicacion Then
                        OK = True
                        ' In this branch the packing values are stored only when the configuration
                        ' asks for packing, the same rule the other branch follows.
                        Configuracion.IDTipoInventario = 2
                        Configuracion.IDProducto = Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")
                        Configuracion.IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
                        Configuracion.SeleccionaProceso()
                        If Configuracion.SolicitaArmado = "SI" Then
                            Variables.Escribe(Me.User.Identity.Name, "CajaXConjunto", txtCajaXConjunto.Text)
                            Variables.Escribe(Me.User.Identity.Name, "UnidadXCaja", txtUnidadCaja.Text)
                        End If
                    Else
                        OK = False
                        lblErrorMsg.Text = "La configuracion del pasillo de surtido del producto no permiten almacenar el total del inventario que se contó, verifique la cantidad contada y/o modifique los parametros de almacenamiento para este producto y ubicacion de pasillo de surtido."
                    End If
                Else
                    OK = False
                    lblErrorMsg.Text = Surtido.ErrorStr
                End If
            Else
                ' Other locations: the quantity is first converted to pieces with the stored
                ' factor and rounded to nDECIMALES. Only when packing is requested is it compared
                ' with Capacidad times the pieces of the largest presentation, CajaXConjunto ×
                ' UnidadXCaja. Example: Capacidad 10, 4 per set and 12 per box give 480; 5
                ' counting units with factor 12 are 60 pieces and pass. Without requested packing
                ' the quantity is accepted with no capacity check.
                CapacidadUbicacion = Ubicacion.Capacidad
                _Cantidad = Math.Round(_Cantidad * Variables.ObtieneValor(Me.User.Identity.Name, "FactorConversionCantidad"), nDECIMALES)
                Configuracion.IDTipoInventario = 2
                Configuracion.IDProducto = Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")
                Configuracion.IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
                Configuracion.SeleccionaProceso()
                If Configuracion.SolicitaArmado = "SI" Then
                    Armado.IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
                    Armado.IDProducto = Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")
                    ds = Armado.Selecciona(Armado_Class.TipoConsulta.MaxPresentacion)
                    If Armado.Err = False Then
                        ' An empty MaxPresentacion result means no packing is defined for the
                        ' product, and the count is blocked until one is entered.
                        If ds.Tables(0).Rows.Count > 0 Then
                            OK = True
                            CantidaPresentacion = ds.Tables(0).Rows(0)("CajaXConjunto") * ds.Tables(0).Rows(0)("UnidadXCaja")
                            If _Cantidad <= CapacidadUbicacion * CantidaPresentacion Then
                                OK = True
                                Variables.Escribe(Me.User.Identity.Name, "CajaXConjunto", txtCajaXConjunto.Text)
                                Variables.Escribe(Me.User.Identity.Name, "UnidadXCaja", txtUnidadCaja.Text)
                            Else
                                lblErrorMsg.Text = "La configuracion del armado del producto en combinacion con la capacidad de la ubicacion no permiten almacenar el total del inventario que se contó, verifique la cantidad contada y/o modifique los parametros de almacenamiento para este producto y ubicacion."
                                OK = False
                            End If
                        Else
                            OK = False
                            lblErrorMsg.Text = "No existe ningun armado asociado al producto, favor de ingresoar el armado adecuado antes de proceder con el inventario."
                        End If
                    Else
                        lblErrorMsg.Text = Armado.ErrorStr
                        OK = False
                    End If
                Else
                    OK = True
                End If
            End If
        Else
            OK = False
            lblErrorMsg.Text = Ubicacion.ErrorStr
        End If
        Variables = Nothing
        Armado = Nothing
        Surtido = Nothing
        Configuracion = Nothing
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        Return OK
    End Function
    ''' <summary>
    ''' Accepts a quantity that is non-empty, numeric, greater than zero and free of commas, and
    ''' keeps it in _DatosInventario.Cantidad, still in counting units; _ConvierteCantidadAPzas
    ''' scales it later. Text with a comma is rejected even when IsNumeric accepts it, so only a dot
    ''' may mark decimals, as the message tells the user. Zero and negative values fail with their
    ''' own message.
    ''' </summary>
    Private Function _ValidaCantidad() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtCantidad As TextBox = PanelCantidadProducto.Content.FindControl("txtCantidad")
        Dim _OK As Boolean = False

        If Trim(txtCantidad.Text) <> Nothing Then
            If IsNumeric(Trim(txtCantidad.Text)) Then
                If Trim(txtCantidad.Text).IndexOf(",") = -1 Then
                    Dim _Cantidad As Double = CDbl(Trim(txtCantidad.Text))
                    If _Cantidad > 0 Then
                        _DatosInventario.Cantidad = _Cantidad
                        _OK = True
                    Else
                        lblErrorMsg.Text = "La cantidad del producto debe ser mayor a cero"
                    End If
                Else
                    lblErrorMsg.Text = "La cantidad debe ser un valor numérico. Solo se permite numeros y punto"
                End If
            Else
                lblErrorMsg.Text = "La cantidad debe ser un valor numerico"
            End If
        Else
            lblErrorMsg.Text = "No ha indicado la cantidad del producto"
        End If
        Return _OK
    End Function
    ''' <summary>
    ''' Confirms that the packing typed on the quantity screen exists for the product. When the
    ''' type-2 configuration was read and does not ask for packing, it returns True at once.
    ''' Otherwise, the CajaXConjunto and UnidadXCaja values stored earlier in the request must both
    ''' be numeric, and the PresentacionXUxCyCxC query must return at least one row. It also
    ''' requires an IDBodega value in the store.
    ''' </summary>
    Private Function _validaArmado() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim Armado As New Armado_Class
        Dim ds As DataSet
        Dim _IDCompania As Long
        Dim IDProducto As String
        Dim CajaXConjunto As Integer
        Dim UnidadXCaja As Double
        Dim OK As Boolean = False

        Dim Configuracion As New ConfiguracionInventario_Class

        Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If Variables.Err = False And Variables.Valor <> Nothing Then
            _IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
            IDProducto = Trim(Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
            Configuracion.IDProducto = IDProducto
            Configuracion.IDCompania = _IDCompania
            Configuracion.IDTipoInventario = 2
            Configuracion.SeleccionaProceso()
            ' The early return happens only when the configuration was read successfully; a
            ' configuration lookup error falls through to the packing check.
            If Configuracion.Err = False AndAlso Configuracion.SolicitaArmado <> "SI" Then
                Return True
            End If

            ' The stored packing values were copied from the text boxes by
            ' _ValidaCantidadVsCapacidad, so an empty or non-numeric box stops the entry here with
            ' its own message.
            If Not IsNumeric(Variables.ObtieneValor(Me.User.Identity.Name, "CajaXConjunto")) Or Not IsNumeric(Variables.ObtieneValor(Me.User.Identity.Name, "UnidadXCaja")) Then
                lblErrorMsg.Text = "Las cantidades de Unidad X Caja y Cajas X Cojunto deben ser valores numericos"
                Return False
            End If
            CajaXConjunto = Variables.ObtieneValor(Me.User.Identity.Name, "CajaXConjunto")
            UnidadXCaja = Variables.ObtieneValor(Me.User.Identity.Name, "UnidadXCaja")
            Armado.IDCompania = _IDCompania
            Armado.IDProducto = IDProducto
            Armado.CajaXConjunto = CajaXConjunto
            Armado.UnidadXCaja = UnidadXCaja
            Try
                ds = Armado.Selecciona(Armado_Class.TipoConsulta.PresentacionXUxCyCxC)
                If Armado.Err = False Then
                    If ds.Tables(0).Rows.Count > 0 Then
                        OK = True
                    Else
                        lblErrorMsg.Text = "No existe el armado en el sistema con las cantidades especificadas de Unidad X Caja y Cajas X Cojunto"
                    End If
                Else
                    lblErrorMsg.Text = Armado.ErrorStr
                End If
            Catch ex As Exception
                lblErrorMsg.Text = ex.Message
                If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            End Try
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        Armado = Nothing
        Variables = Nothing
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        Return OK
    End Function
    ''' <summary>
    ''' Resolves the product in txtProductoID and checks that it may be counted at the current
    ''' location. It then writes IDProducto and the expiry and lot values held in _DatosInventario
    ''' to the store for the next screen. lblErrorMsg is cleared first, so after the call the label
    ''' reflects only this check.
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtProductoID As TextBox = PanelSeleccionProducto.Content.FindControl("txtProductoID")
        Dim Variables As New VariablesRF_Class
        Dim Producto As New Producto_Class
        Dim Ubicacion As New Ubicacion_Class
        Dim Surtido As New PasilloSurtido_Class
        Dim _OK As Boolean
        Dim InventarioBodega As New InventarioBodega_Class
        Dim _productoSinInventario As Boolean = False

        lblErrorMsg.Text = Nothing
        _OK = False
        If Trim(txtProductoID.Text) <> Nothing Then
            _DatosInventario.IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
            ' Producto.ValidaProducto receives the trimmed text and _DatosInventario.IDProducto as
            ' its third argument. The lookups that follow use whatever value IDProducto holds
            ' after the call.
            If Producto.ValidaProducto(_DatosInventario.IDCompania, Trim(txtProductoID.Text), _DatosInventario.IDProducto, False) = True Then
                Producto.IDCompania = _DatosInventario.IDCompania
                Producto.IDProducto = _DatosInventario.IDProducto
                Producto.SeleccionaProceso()
                If Producto.Err = False Then
                    ' Inactive products are still accepted while the warehouse holds stock of
                    ' them, that is, when InventarioGeneral is above 0. With zero or less, the
                    ' product is rejected with the inactive message.
                    If Not Producto.ProductoActivo = "SI" Then
                        InventarioBodega.IDCompania = _DatosInventario.IDCompania
                        InventarioBodega.IDBodega = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                        InventarioBodega.IDProducto = _DatosInventario.IDProducto
                        If InventarioBodega.InventarioGeneral <= 0 Then
                            _productoSinInventario = True
                            lblErrorMsg.Text = "El producto se encuentra inactivo, no se puede inventariar porque no hay inventario."
                        End If
                    End If

                    If Not _productoSinInventario Then
                        _DatosInventario.IDBodega = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                        _DatosInventario.IDUbicacion = Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
                        Ubicacion.IDBodega = _DatosInventario.IDBodega
                        Ubicacion.IDUbicacion = _DatosInventario.IDUbicacion
                        Ubicacion.SeleccionaProceso()
                        If Ubicacion.Err = False Then
                            ' For IDUsoUbicacion 2 the product must also have a PasilloSurtido
                            ' record at this location; other locations skip that check. Both
                            ' branches then store the same set of values and succeed.
                            If Ubicacion.IDUsoUbicacion = 2 Then
                                Surtido.IDBodega = _DatosInventario.IDBodega
                                Surtido.IDUbicacion = _DatosInventario.IDUbicacion
                                Surtido.IDCompania = _DatosInventario.IDCompania
                                Surtido.IDProducto = _DatosInventario.IDProducto
                                Surtido.SeleccionaProceso()
                                If Surtido.Err = False Then
                                    Producto.IDCompania = _DatosInventario.IDCompania
                                    Producto.IDProducto = _DatosInventario.IDProducto
                                    Producto.SeleccionaProceso()
                                    If Producto.Err = False Then
                                        _DatosInventario.IDUnidadMedidaSalida = Producto.IDUnidadMedidaSalida
                                        _DatosInventario.NombreProducto = Producto.Nombre
                                        Variables.Escribe(Me.User.Identity.Name, "IDProducto", _DatosInventario.IDProducto)
                                        ' On the olProductos_command path, these expiry and lot
                                        ' values were set from the chosen row just before this
                                        ' call. On the typed-entry path, they are whatever this
                                        ' request's _DatosInventario holds.
                                        Variables.Escribe(Me.User.Identity.Name, "FechaCaducidad", _DatosInventario.FechaCaducidad)
                                        Variables.Escribe(Me.User.Identity.Name, "LoteProveedor", _DatosInventario.LoteProveedor)
                                        Variables.Escribe(Me.User.Identity.Name, "LoteFabricante", _DatosInventario.LoteFabricante)
                                        _OK = True
                                    Else
                                        lblErrorMsg.Text = Producto.ErrorStr
                                    End If
                                Else
                                    lblErrorMsg.Text = "El producto no esta definido en el pasillo de surtido de la ubicación"
                                End If
                            Else
                                _DatosInventario.IDUnidadMedidaSalida = Producto.IDUnidadMedidaSalida
                                _DatosInventario.NombreProducto = Producto.Nombre
                                Variables.Escribe(Me.User.Identity.Name, "IDProducto", _DatosInventario.IDProducto)
                                Variables.Escribe(Me.User.Identity.Name, "FechaCaducidad", _DatosInventario.FechaCaducidad)
                                Variables.Escribe(Me.User.Identity.Name, "LoteProveedor", _DatosInventario.LoteProveedor)
                                Variables.Escribe(Me.User.Identity.Name, "LoteFabricante", _DatosInventario.LoteFabricante)
                                _OK = True
                            End If
                        Else
                            lblErrorMsg.Text = Ubicacion.ErrorStr
                        End If
                    End If
                Else
                    lblErrorMsg.Text = Producto.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "El producto indicado no esta definido en el sistema"
            End If
        Else
            lblErrorMsg.Text = "No se ha indicado el ID del producto"
        End If
        InventarioBodega = Nothing
        Producto = Nothing
        Variables = Nothing
        Producto = Nothing
        Ubicacion = Nothing
        Surtido = Nothing
        Return _OK
    End Function
    ''' <summary>
    ''' Builds the compact coordinate label for the delete screen from the IDBodega and IDUbicacion
    ''' already in _DatosInventario. For example, ID 1203, sector 2, pasillo A, lado 1, X 4 and Y 3
    ''' give "1203: S=2,P=A,L=1,X=4,Y=3". On failure it sets lblErrorMsg and returns Nothing.
    ''' _ActivafrmEliminaInventarioCiclico detects the failure through that label rather than
    ''' through the return value.
    ''' </summary>
    Private Function _CoordenadasUbicacion() As String
        Dim txtUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim Ubicacion As New Ubicacion_Class
        Dim ubicaDes As String

        Ubicacion.IDBodega = _DatosInventario.IDBodega
        Ubicacion.IDUbicacion = _DatosInventario.IDUbicacion
        Ubicacion.SeleccionaProceso()
        If Ubicacion.Err = False Then
            ubicaDes = Ubicacion.IDUbicacion.ToString & ": S=" & Ubicacion.IDSector.ToString & ",P="
            ubicaDes &= Ubicacion.IDPasillo & ",L=" & Ubicacion.IDLado.ToString & ",X="
            ubicaDes &= Ubicacion.PosX.ToString & ",Y=" & Ubicacion.PosY.ToString
        Else
            lblErrorMsg.Text = Ubicacion.ErrorStr
        End If
        Ubicacion = Nothing
        Return ubicaDes
    End Function
    ''' <summary>
    ''' Accepts the trimmed location text only when it is numeric, and keeps it as a Long in
    ''' _DatosInventario.IDUbicacion. Nothing is stored yet; that waits until _PreparaInvUbicacion
    ''' succeeds.
    ''' </summary>
    Private Function _ValidaUbicacion() As Boolean
        Dim txtUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _OK As Boolean = False
        If Trim(txtUbicacionID.Text) <> Nothing Then

            If IsNumeric(Trim(txtUbicacionID.Text)) Then
                _DatosInventario.IDUbicacion = CLng(Trim(txtUbicacionID.Text))
                _OK = True
            Else
                lblErrorMsg.Text = "La ubicación tiene que ser un valor numérico"
            End If
        Else
            lblErrorMsg.Text = "No ha indicado la ubicación a inventariar"
        End If
        Return _OK
    End Function
    ''' <summary>
    ''' Refuses to start a location while any product assigned to it in Conjunto lacks a
    ''' ConfiguracionInventario row of type 2. The LEFT JOIN with IS NULL keeps only those
    ''' unconfigured products, and TOP 1 returns the first as "ID name". An empty result means every
    ''' assigned product is configured. Example: with product A configured and product B not, the
    ''' message names B.
    ''' </summary>
    Private Function _ValidaConfiguracion() As Boolean

        Dim txtUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim DBNew As New DBNew_Class
        Dim sSQL As String
        Dim resultado As String

        Dim _OK As Boolean = False

        sSQL = "  SELECT TOP 1 C.IDProducto + ' ' + P.Nombre Producto"
        sSQL &= " FROM Conjunto C(NOLOCK)"
        sSQL &= " 	INNER JOIN Producto P(NOLOCK)ON P.IDCompania=C.IDCompania AND P.IDProducto=C.IDProducto"
        sSQL &= " 	LEFT JOIN ConfiguracionInventario CI(NOLOCK) ON C.IDCompania=CI.IDCompania AND C.IDProducto=CI.IDProducto AND CI.IDTipoInventario=2"
        sSQL &= " WHERE CI.IDProducto IS NULL"
        sSQL &= " AND C.IDUbicacion = " & _DatosInventario.IDUbicacion.ToString
        resultado = DBNew.ObtienePrimerDato(sSQL)

        If Trim(resultado) = Nothing Then
            _OK = True
        Else
            lblErrorMsg.Text = "El producto " & resultado & " no cuenta con la configuracion para inventario ciclico."
        End If
        Return _OK
    End Function
    ''' <summary>
    ''' Guards every step against out-of-order posts, such as those from the browser back button. It
    ''' passes only when the stored URL is this page and the stored FormaActual equals the screen
    ''' the calling handler belongs to. Handlers write the next FormaActual before activating a
    ''' screen, which keeps the check in step. On failure the message promises a redirection, which
    ''' cmdErrorAceptar_Click performs through _ErrorResume.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim Variables As New VariablesRF_Class
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim ok As Boolean = False
        If Variables.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/Inventarios/ra_InventarioCiclico.aspx" Then
            Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla = Variables.Valor Then
                ok = True
            Else
                lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. " & _
                "Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            End If
        Else
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. " & _
            "Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
        End If
        Variables = Nothing
        Return ok
    End Function
    ''' <summary>
    ''' Lists the packing presentations of the stored product in listaArmados so one can be chosen.
    ''' It requires an IDBodega value in the store. No rows, a component error or an exception each
    ''' set lblErrorMsg and return False, which makes _ActivafrmSeleccionArmado show frmError.
    ''' </summary>
    Private Function cargaArmados() As Boolean
        Dim ListaArmados As ObjectList = PanelSeleccionArmado.Content.FindControl("listaArmados")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Seleccion As SelectionList = PanelSeleccionArmado.Content.FindControl("Seleccion")


        Dim Variables As New VariablesRF_Class
        Dim Armado As New Armado_Class
        Dim ds As DataSet
        Dim _IDCompania As Long
        Dim IDProducto As String
        Dim _OK As Boolean = False

        Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If Variables.Err = False And Variables.Valor <> Nothing Then
            _IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
            IDProducto = Trim(Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
            Armado.IDCompania = _IDCompania
            Armado.IDProducto = IDProducto
            Try
                ds = Armado.Selecciona(Armado_Class.TipoConsulta.PorProductoXUxCyCxC)
                If Armado.Err = False Then
                    If ds.Tables(0).Rows.Count > 0 Then
                        ListaArmados.DataSource = ds
                        ListaArmados.DataBind()

                        _OK = True
                    Else
                        lblErrorMsg.Text = "El producto no tiene armado"
                    End If
                Else
                    lblErrorMsg.Text = Armado.ErrorStr
                End If
            Catch ex As Exception
                lblErrorMsg.Text = ex.Message
                If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            End Try
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        Armado = Nothing
        Variables = Nothing
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        Return _OK

    End Function

    ''' <summary>
    ''' Return path from frmError. If the stored URL is still this page, the screen named by the
    ''' stored FormaActual is rebuilt through _ActivaForma; otherwise the user is sent to the stored
    ''' URL. Failing handlers usually leave FormaActual unchanged, so the user lands back on the
    ''' screen that failed, with its content rebuilt.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim Variables As New VariablesRF_Class
        Dim Url As String

        Url = Variables.ObtieneValor(Me.User.Identity.Name, "URL")
        If Url = "/LORSANIX/Radio/Inventarios/ra_InventarioCiclico.aspx" Then
            Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(Variables.Valor)
        Else
            RedirectToMobilePage(Url)
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Deletes every stored variable of this user, URL and FormaActual included, then redirects to
    ''' the inventory submenu. The next visit to this page therefore takes Page_Load's fresh-start
    ''' branch instead of resuming.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim Variables As New VariablesRF_Class

        Variables.IDUsuario = Me.User.Identity.Name
        Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Inventario")
    End Sub
    ''' <summary>
    ''' Shows the record about to be deleted. It expects _DatosInventario to be filled earlier in
    ''' this request by olProductos_command and _ValidaProducto. It looks up the record by product,
    ''' lots and expiry with grouping flag 1 to show its inventory state, unit and quantity. Any
    ''' lookup failure, including the coordinate lookup, switches to frmError.
    ''' </summary>
    Private Sub _ActivafrmEliminaInventarioCiclico()
        Dim lblUbicaDescE As Label = PanelEliminaInventarioCiclico.Content.FindControl("lblUbicaDescE")
        Dim lblProductoIDE As Label = PanelEliminaInventarioCiclico.Content.FindControl("lblProductoIDE")
        Dim lblProductoDescE As Label = PanelEliminaInventarioCiclico.Content.FindControl("lblProductoDescE")
        Dim lblIDEstadoInventario As Label = PanelEliminaInventarioCiclico.Content.FindControl("lblIDEstadoInventario")
        Dim lblEstadoInventario As Label = PanelEliminaInventarioCiclico.Content.FindControl("lblEstadoInventario")
        Dim lblUnidadConteoE As Label = PanelEliminaInventarioCiclico.Content.FindControl("lblUnidadConteoE")
        Dim lblCantidad As Label = PanelEliminaInventarioCiclico.Content.FindControl("lblCantidad")
        Dim lblFecCad As Label = PanelEliminaInventarioCiclico.Content.FindControl("lblFecCad")
        Dim lblLotProv As Label = PanelEliminaInventarioCiclico.Content.FindControl("lblLotProv")
        Dim lblLotFab As Label = PanelEliminaInventarioCiclico.Content.FindControl("lblLotFab")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim oUbicacionProductoInventario As New UbicacionProductoInventario_Class
        Dim UsuarioID As String
        Dim _IDBodega As Long
        Dim _IDUbicacion As Long
        Dim _IDCompania As Long
        Dim _IDProducto As String
        Dim _NombreProducto As String
        Dim _LoteFabricante As String
        Dim _LoteProveedor As String
        Dim _FechaCaducidad As String


        UsuarioID = Me.User.Identity.Name
        lblErrorMsg.Text = Nothing
        lblUbicaDescE.Text = _CoordenadasUbicacion()
        ' lblErrorMsg was cleared just above, so any text now present comes from
        ' _CoordenadasUbicacion.
        If lblErrorMsg.Text = Nothing Then
            _IDBodega = _DatosInventario.IDBodega
            _IDUbicacion = _DatosInventario.IDUbicacion
            _IDCompania = _DatosInventario.IDCompania
            _IDProducto = _DatosInventario.IDProducto
            _NombreProducto = _DatosInventario.NombreProducto
            _LoteProveedor = _DatosInventario.LoteProveedor
            _LoteFabricante = _DatosInventario.LoteFabricante
            _FechaCaducidad = _DatosInventario.FechaCaducidad

            lblProductoIDE.Text = "Producto: " & _IDProducto
            lblProductoDescE.Text = _NombreProducto
            oUbicacionProductoInventario.IDBodega = _IDBodega
            oUbicacionProductoInventario.IDUbicacion = _IDUbicacion
            oUbicacionProductoInventario.IDCompania = _IDCompania
            oUbicacionProductoInventario.IDProducto = _IDProducto
            oUbicacionProductoInventario.LoteProveedor = _LoteProveedor
            oUbicacionProductoInventario.LoteFabricante = _LoteFabricante
            oUbicacionProductoInventario.FechaCaducidad = _FechaCaducidad
            oUbicacionProductoInventario.AgrupaLotProvLotFabFecCad = 1
            oUbicacionProductoInventario.SeleccionaProceso()
            If oUbicacionProductoInventario.Err = False Then
                lblIDEstadoInventario.Text = "Estado Inventario: " & oUbicacionProductoInventario.IDEstadoInventario.ToString
                lblEstadoInventario.Text = oUbicacionProductoInventario.NombreEstadoInventario
                lblUnidadConteoE.Text = "Unidad Conteo: " & _DatosInventario.IDUnidadMedidaSalida
                lblCantidad.Text = "Cantidad: " & oUbicacionProductoInventario.Cantidad.ToString
                ' Each label shows an empty string when the component returns no value, so the
                ' caption never ends with a missing value.
                lblLotProv.Text = "Lote Proveedor: " + IIf(oUbicacionProductoInventario.LoteProveedor <> Nothing, oUbicacionProductoInventario.LoteProveedor, "")
                lblLotFab.Text = "Lote Fabricante: " + IIf(oUbicacionProductoInventario.LoteFabricante <> Nothing, oUbicacionProductoInventario.LoteFabricante, "")
                lblFecCad.Text = "Fecha Caducidad: " + IIf(oUbicacionProductoInventario.FechaCaducidad <> Nothing, oUbicacionProductoInventario.FechaCaducidad, "")
                ActiveForm = Me.frmEliminaInventarioCiclico
            Else
                lblErrorMsg.Text = oUbicacionProductoInventario.ErrorStr
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If

        oUbicacionProductoInventario = Nothing
    End Sub
    ''' <summary>
    ''' Runs the name search and shows the results. FormaActual is updated only when something was
    ''' found. After a failed search, frmError returns the user to frmBuscaProducto, which
    ''' cmdBuscaProducto_Click stored earlier.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProductoVista()

        Dim Variables As New VariablesRF_Class

        _CargaProductos()
        If _nProductos > 0 Then
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProductoVista")
            ActiveForm = Me.frmSeleccionProductoVista
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    Private Sub _ActivafrmConsultaProducto()
        Dim olProductos As ObjectList = PanelConsultaProducto.Content.FindControl("olProductos")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        ' Clears any message still held by the error label, so the test in cmdVistaProducto_Click
        ' that runs right after this call does not send a successful listing to frmError.
        lblErrorMsg.Text = Nothing
        ActiveForm = Me.frmConsultaProducto
    End Sub
    Private Sub _ActivafrmBuscaProducto()
        Dim txtNombreProducto As TextBox = PanelBuscaProducto.Content.FindControl("txtNombreProducto")

        ' The search box is emptied each time the screen opens so an earlier search term is not
        ' reused.
        txtNombreProducto.Text = Nothing
        ActiveForm = Me.frmBuscaProducto
    End Sub
    ''' <summary>
    ''' Shows the close-location confirmation with the location label and the warning that
    ''' undeclared product will be adjusted to zero. The IDBodega fallback feeds
    ''' _ObtenDatosUbicacion when the label is not yet cached.
    ''' </summary>
    Private Sub _ActivafrmConfirmaCerrarUbicacion()
        Dim lblUbicacionDes_CCU As Label = PanelConfirmaCerrarUbicacion.Content.FindControl("lblUbicacionDes_CCU")
        Dim lblMensaje_CCU As Label = PanelConfirmaCerrarUbicacion.Content.FindControl("lblMensaje_CCU")
        Dim lblMensaje2_CCU As Label = PanelConfirmaCerrarUbicacion.Content.FindControl("lblMensaje2_CCU")
        Dim Variables As New VariablesRF_Class

        If _DatosInventario.IDBodega = Nothing Then
            _DatosInventario.IDBodega = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        End If
        If _DatosInventario.NombreUbicacion = Nothing Then
            lblUbicacionDes_CCU.Text = _ObtenDatosUbicacion()
        Else
            lblUbicacionDes_CCU.Text = _DatosInventario.NombreUbicacion
        End If

        lblMensaje_CCU.Text = "¿Desea dar por concluido el conteo de la ubicación? "
        lblMensaje2_CCU.Text = "Al confirmar se declara terminado el conteo de producto en la ubicación."
        lblMensaje2_CCU.Text &= " El producto que no haya sido declarado y exista en el sistema se considerara"
        lblMensaje2_CCU.Text &= " contado con cantidad cero y sera ajustado por el sistema "
        Variables = Nothing
        ActiveForm = Me.frmConfirmaCerrarUbicacion

    End Sub
    ''' <summary>
    ''' Prepares the quantity screen for the stored product. It shows or hides the expiry, packing
    ''' and lot inputs according to the type-2 configuration, loads the product data and conversion
    ''' factor, and shows the quantity already recorded. txtCantidad and txtFechaCaducidad are
    ''' emptied, but the packing and lot boxes keep their text. That is how values placed by
    ''' addCommandArmados survive.
    ''' </summary>
    Private Sub _ActivafrmCantidadProducto()
        Dim lblUbicaDesc_CP As Label = PanelCantidadProducto.Content.FindControl("lblUbicaDesc_CP")
        Dim lblProductoID_CP As Label = PanelCantidadProducto.Content.FindControl("lblProductoID_CP")
        Dim lblProductoDesc_CP As Label = PanelCantidadProducto.Content.FindControl("lblProductoDesc_CP")
        Dim lblUnidadConteo As Label = PanelCantidadProducto.Content.FindControl("lblUnidadConteo")
        Dim lblCantidadContada As Label = PanelCantidadProducto.Content.FindControl("lblCantidadContada")
        Dim txtCantidad As TextBox = PanelCantidadProducto.Content.FindControl("txtCantidad")
        Dim lblFechaCaducidad As Label = PanelCantidadProducto.Content.FindControl("lblFechaCaducidad")
        Dim txtFechaCaducidad As TextBox = PanelCantidadProducto.Content.FindControl("txtFechaCaducidad")
        Dim lblUnidadCaja As Label = PanelCantidadProducto.Content.FindControl("lblUnidadCaja")
        Dim txtUnidadCaja As TextBox = PanelCantidadProducto.Content.FindControl("txtUnidadCaja")
        Dim lblLoteFab As Label = PanelCantidadProducto.Content.FindControl("lblLoteFab")
        Dim txtLoteFab As TextBox = PanelCantidadProducto.Content.FindControl("txtLoteFab")
        Dim lblLoteProv As Label = PanelCantidadProducto.Content.FindControl("lblLoteProv")
        Dim txtLoteProv As TextBox = PanelCantidadProducto.Content.FindControl("txtLoteProv")
        Dim lblCajaXConjunto As Label = PanelCantidadProducto.Content.FindControl("lblCajaXConjunto")
        Dim txtCajaXConjunto As TextBox = PanelCantidadProducto.Content.FindControl("txtCajaXConjunto")
        Dim cmdBusquedArmado As Command = PanelCantidadProducto.Content.FindControl("cmdBusquedaArmado")
        Dim Configuracion As New ConfiguracionInventario_Class
        Dim Variables As New VariablesRF_Class

        If _DatosInventario.NombreUbicacion = Nothing Then
            lblUbicaDesc_CP.Text = _ObtenDatosUbicacion()
        Else
            lblUbicaDesc_CP.Text = _DatosInventario.NombreUbicacion
        End If

        ' The configuration is read with the stored company and product, so _ValidaProducto must
        ' have stored IDProducto before this screen is built.
        Configuracion.IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        Configuracion.IDProducto = Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        Configuracion.IDTipoInventario = 2
        Configuracion.SeleccionaProceso()
        If Configuracion.Err = False Then
            If Configuracion.SolicitaFechaCaducidad = "SI" Then
                lblFechaCaducidad.Visible = True
                txtFechaCaducidad.Visible = True
                txtFechaCaducidad.Text = Nothing
            Else
                lblFechaCaducidad.Visible = False
                txtFechaCaducidad.Visible = False
                txtFechaCaducidad.Text = Nothing
            End If
        Else
            lblFechaCaducidad.Visible = False
            txtFechaCaducidad.Visible = False
            txtFechaCaducidad.Text = Nothing
        End If
        ' The packing inputs and the packing search button share one flag, so a product that does
        ' not ask for packing offers neither entry nor lookup.
        If Configuracion.SolicitaArmado = "SI" Then
            lblUnidadCaja.Visible = True
            txtUnidadCaja.Visible = True
            lblCajaXConjunto.Visible = True
            txtCajaXConjunto.Visible = True
            cmdBusquedArmado.Visible = True
        Else
            lblUnidadCaja.Visible = False
            txtUnidadCaja.Visible = False
            lblCajaXConjunto.Visible = False
            txtCajaXConjunto.Visible = False
            cmdBusquedArmado.Visible = False
        End If
        If Configuracion.SolicitaLoteProveedor = "SI" Then
            lblLoteProv.Visible = True
            txtLoteProv.Visible = True
        Else
            lblLoteProv.Visible = False
            txtLoteProv.Visible = False
        End If
        If Configuracion.SolicitaLoteFabricante = "SI" Then
            lblLoteFab.Visible = True
            txtLoteFab.Visible = True
        Else
            lblLoteFab.Visible = False
            txtLoteFab.Visible = False
        End If

        ' _ObtieneDatosProducto must run before _ObtieneCantidadContada, which divides by the
        ' factor it sets.
        _ObtieneDatosProducto()
        lblProductoID_CP.Text = "Producto: " & _DatosInventario.IDProducto
        lblProductoDesc_CP.Text = _DatosInventario.NombreProducto
        _DatosInventario.CantidadContada = _ObtieneCantidadContada()
        ' With a factor above 1, the unit label names the pack size. For example, a factor of 12
        ' shows the unit ID followed by " de 12 unidades".
        If _DatosInventario.FactorConversionCantidad = 1 Then
            lblUnidadConteo.Text = _DatosInventario.IDUnidadMedidaSalida
        Else
            lblUnidadConteo.Text = _DatosInventario.IDUnidadMedidaSalida & " de " & _DatosInventario.FactorConversionCantidad.ToString & " unidades"
        End If
        lblCantidadContada.Text = _DatosInventario.CantidadContada.ToString
        txtCantidad.Text = Nothing
        Variables = Nothing
        ActiveForm = Me.frmCantidadProducto
    End Sub
    ''' <summary>
    ''' Asks for confirmation that the location holds no product. Accepting closes the location
    ''' through _CierraUbicacion, and declining returns to frmExisteProducto.
    ''' </summary>
    Private Sub _ActivafrmConfirmaAccion()
        Dim lblUbicacion_CA As Label = PanelConfirmaAccion.Content.FindControl("lblUbicacion_CA")
        Dim lblNota As Label = PanelConfirmaAccion.Content.FindControl("lblNota")
        Dim Variables As New VariablesRF_Class

        If _DatosInventario.NombreUbicacion = Nothing Then
            lblUbicacion_CA.Text = _ObtenDatosUbicacion()
        Else
            lblUbicacion_CA.Text = _DatosInventario.NombreUbicacion
        End If
        lblNota.Text = "¿Confirma que no existe algún producto en la ubicación?. NOTA: Si para el sistema"
        lblNota.Text &= " existe producto en la ubicación sera ajustado a cero por inventario"
        ActiveForm = frmConfirmaAccion
    End Sub
    ''' <summary>
    ''' Shows product entry for the current location with an empty product box, ready for the next
    ''' scan.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProducto()
        Dim lblUbicaDesc_SP As Label = PanelSeleccionProducto.Content.FindControl("lblUbicaDesc_SP")
        Dim txtProductoID As TextBox = PanelSeleccionProducto.Content.FindControl("txtProductoID")
        Dim Variables As New VariablesRF_Class

        If _DatosInventario.NombreUbicacion = Nothing Then
            lblUbicaDesc_SP.Text = _ObtenDatosUbicacion()
        Else
            lblUbicaDesc_SP.Text = _DatosInventario.NombreUbicacion
        End If

        txtProductoID.Text = Nothing
        ActiveForm = frmSeleccionProducto
    End Sub
    ''' <summary>
    ''' First question at a location with no counted records: does it hold product? The warehouse
    ''' fallback reads the store directly before the location label is built.
    ''' </summary>
    Private Sub _ActivafrmExisteProducto()
        Dim lblUbicaDes_EP As Label = PanelExisteProducto.Content.FindControl("lblUbicaDes_EP")
        Dim Variables As New VariablesRF_Class

        If _DatosInventario.IDBodega = Nothing Then
            Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
            _DatosInventario.IDBodega = Variables.Valor
        End If
        lblUbicaDes_EP.Text = _ObtenDatosUbicacion()
        Variables = Nothing
        ActiveForm = frmExisteProducto
    End Sub
    Private Sub _ActivafrmSeleccionUbicacion()
        Dim txtUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")

        txtUbicacionID.Text = Nothing
        ActiveForm = frmSeleccionUbicacion
    End Sub
    ''' <summary>
    ''' Resolves the warehouse from the store and fills olCias through _UsuarioCompania. The form is
    ''' shown whatever that call returns.
    ''' </summary>
    Private Sub _ActivafrmSeleccionCia()
        Dim Variables As New VariablesRF_Class

        _DatosInventario.IDBodega = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        _UsuarioCompania()
        Variables = Nothing
        ActiveForm = frmSeleccionCia
    End Sub
    ''' <summary>
    ''' Loads the packing options and records frmSeleccionArmado as the current screen only when
    ''' there are any. Otherwise frmError is shown and FormaActual keeps its previous value, so
    ''' accepting the error rebuilds that earlier screen.
    ''' </summary>
    Private Sub _ActivafrmSeleccionArmado()

        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim usuario As String = Me.User.Identity.Name.Trim()

        lblErrorMsg.Text = Nothing
        If cargaArmados() = True Then
            Variables.Escribe(usuario, "FormaActual", "frmSeleccionArmado")
            ActiveForm = Me.frmSeleccionArmado
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing

    End Sub
    ''' <summary>
    ''' Central dispatcher from a screen name, used when resuming from the store, after errors and
    ''' by handlers. Names with their own routine rebuild the screen's content. frmError and
    ''' frmNoAcceso are shown as they are, and frmMenu leaves the page. Any other name, including an
    ''' empty stored value, falls back to location selection.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Dim _NombreForma As String
        _NombreForma = NombreForma
        Select Case _NombreForma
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
                ActiveForm = Me.frmError
            Case "frmNoAcceso"
                ActiveForm = Me.frmNoAcceso
            Case Else
                _ActivafrmSeleccionUbicacion()
        End Select
    End Sub
    ''' <summary>
    ''' Requires the user to be linked to exactly one warehouse. With one row the warehouse is
    ''' stored; any other count fails with the configuration message. It also keeps the session role
    ''' and the stored IDRol in step. An empty Session("Rol") is loaded from the stored IDRol, and
    ''' the call fails if that is absent. A role already in the session is written to the store.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim UsuariosBodegas As New UsuarioBodegaCompania_Class
        Dim Variables As New VariablesRF_Class
        Dim ds As DataSet
        Dim OK As Boolean = True

        lblErrorMsg.Text = Nothing
        UsuariosBodegas.IDUsuario = Me.User.Identity.Name
        ds = UsuariosBodegas.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If UsuariosBodegas.Err = False Then
            If ds.Tables(0).Rows.Count = 1 Then
                _DatosInventario.IDBodega = ds.Tables(0).Rows(0)("IDBodega")
                Variables.Escribe(Me.User.Identity.Name, "IDBodega", _DatosInventario.IDBodega.ToString)
                If Me.Session("Rol") = Nothing Then
                    Variables.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Variables.Err = False Then
                        Me.Session("Rol") = CLng(Variables.Valor)
                    Else
                        OK = False
                    End If
                Else
                    Variables.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
                End If
                If OK = False Then
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                OK = False
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario tiene permisos para mas de una bodega"
            End If
        Else
            OK = False
            lblErrorMsg.Text = UsuariosBodegas.ErrorStr
        End If
        UsuariosBodegas = Nothing
        Variables = Nothing
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        Return OK
    End Function
    ''' <summary>
    ''' Checks module access with Seguridad_Class.Valida for this user and session role, after
    ''' removing the cookie through EliminaCookie. The outcome is recorded as PermisoModulo SI or
    ''' NO. The extra explanation naming the role and user is added only when InicioProceso is
    ''' False; Page_Load passes True.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim Seguridad As New Seguridad_Class
        Dim lblMsgAcceso As Label = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim Variables As New VariablesRF_Class
        Dim Permiso As Boolean = False

        Seguridad.EliminaCookie(Me.Page)
        If Seguridad.Valida(Me.User.Identity.Name, Me.Session("Rol"), 1, 8, 19, 5) = False Then
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            If InicioProceso = False Then
                lblMsgAcceso.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblMsgAcceso.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            Variables.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            Variables.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            Permiso = True
        End If

        Variables = Nothing
        Return Permiso
    End Function
    ''' <summary>
    ''' Scales _DatosInventario.Cantidad from counting units to pieces with the stored factor,
    ''' rounded to nDECIMALES; for example, 3 with factor 12 becomes 36. It must run after the
    ''' validators and before _RegistraProducto, and only once per entry, because each call
    ''' multiplies again.
    ''' </summary>
    Private Sub _ConvierteCantidadAPzas()
        Dim Variables As New VariablesRF_Class
        Dim FactorConversionCantidad As Double

        FactorConversionCantidad = Variables.ObtieneValor(Me.User.Identity.Name, "FactorConversionCantidad")
        _DatosInventario.Cantidad = Math.Round(_DatosInventario.Cantidad * FactorConversionCantidad, nDECIMALES)

    End Sub
    ''' <summary>
    ''' Public entry to _ActivaForma for code outside this class.
    ''' </summary>
    Public Sub ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Sistema As New ConfiguracionSistema_Class

        ' Leaves the module for the inventory submenu without clearing the stored variables, so a
        ' later visit may resume through Page_Load.
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Inventario")
    End Sub
    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Error screen accepted: resume the stored screen or the stored page.
        _ErrorResume()
    End Sub
    ''' <summary>
    ''' Confirms the deletion. After a successful delete it returns to product selection. On failure
    ''' FormaActual stays on the delete screen, so accepting the error rebuilds that same screen.
    ''' </summary>
    Public Sub cmdAceptaEliminaInventarioCiclico_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmEliminaInventarioCiclico") Then
            If _EliminaUbicacionProductoInventario() Then
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                _ActivaForma("frmSeleccionProducto")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Cancelling the deletion returns to product selection without touching the record.
    ''' </summary>
    Public Sub cmdCancelaEliminaInventarioCiclico_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmEliminaInventarioCiclico") Then
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Close confirmed: the location count is closed and the user starts over at location
    ''' selection.
    ''' </summary>
    Public Sub cmdAcepta_CCU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmConfirmaCerrarUbicacion") Then
            If _CierraUbicacion() Then
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                _ActivafrmSeleccionUbicacion()
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Cancelling the close returns to product selection so counting can continue.
    ''' </summary>
    Public Sub cmdCancela_CCU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmConfirmaCerrarUbicacion") Then
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivafrmSeleccionProducto()
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Registers one counted entry. The validators run in this order with AndAlso, so the first
    ''' failure stops the chain and leaves its message. _ValidaCantidad guards the CDbl in
    ''' _ValidaCantidadVsCapacidad, which stores the packing values that _validaArmado reads. The
    ''' expiry and lot validators then store what _RegistraProducto reads. Only when every check
    ''' passes is the quantity converted to pieces and sent. cmdAceptaProducto_Click also calls this
    ''' handler directly for per-piece counting.
    ''' </summary>
    Public Sub cmdAceptaCantidad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class
        Dim txtLoteProv As TextBox = PanelCantidadProducto.Content.FindControl("txtLoteProv")
        Dim txtLoteFab As TextBox = PanelCantidadProducto.Content.FindControl("txtLoteFab")

        If _ValidaForma("frmCantidadProducto") Then
            If _ValidaCantidad() AndAlso _ValidaCantidadVsCapacidad() _
            AndAlso _ValidaFechaCaducidad() AndAlso _validaArmado() _
            AndAlso _ValidaLoteProveedor() AndAlso _ValidaLoteFabricante() Then
                _ConvierteCantidadAPzas()
                If _RegistraProducto() Then
                    Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                    ' The lot boxes are cleared here because _ActivafrmCantidadProducto does not
                    ' clear them, so the next product starts blank.
                    txtLoteProv.Text = ""
                    txtLoteFab.Text = ""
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
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Cancelling the quantity returns to product selection without registering anything.
    ''' </summary>
    Public Sub cmdCancelarCantidad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmCantidadProducto") Then
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivafrmSeleccionProducto()
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Adds the Eliminar command whenever the counted-products list shows an item's commands. The
    ''' command object is recreated in Page_Load on every request.
    ''' </summary>
    Public Sub addCommandProductos(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olProductos As ObjectList = PanelConsultaProducto.Content.FindControl("olProductos")
        olProductos.Commands.Add(cmdElimProductos)
    End Sub
    ''' <summary>
    ''' Handles Eliminar on a counted row. Column 1 holds the product ID; columns 6, 7 and 8 hold
    ''' the expiry, supplier lot and manufacturer lot. These are placed in _DatosInventario before
    ''' _ValidaProducto so that it stores them, and the delete screen and
    ''' _EliminaUbicacionProductoInventario then address the exact record chosen. On failure
    ''' FormaActual is set to product selection, so the error returns there.
    ''' </summary>
    Public Sub olProductos_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim txtProductoID As TextBox = PanelSeleccionProducto.Content.FindControl("txtProductoID")
        Dim Variables As New VariablesRF_Class

        If e.CommandName = "Eliminar" Then
            txtProductoID.Text = Trim(e.ListItem.Item(1))
            ' An empty column leaves the matching field at its default, and that default is what
            ' _ValidaProducto then stores.
            If Not e.ListItem.Item(6) = Nothing Then
                _DatosInventario.FechaCaducidad = Trim(e.ListItem.Item(6))
            End If
            If Not e.ListItem.Item(7) = Nothing Then
                _DatosInventario.LoteProveedor = Trim(e.ListItem.Item(7))
            End If
            If Not e.ListItem.Item(8) = Nothing Then
                _DatosInventario.LoteFabricante = Trim(e.ListItem.Item(8))
            End If
            If _ValidaProducto() Then
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmEliminaInventarioCiclico")
                _ActivaForma("frmEliminaInventarioCiclico")
            Else
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                _ActivaForma("frmError")
            End If
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Adds the Seleccionar command to each item of the name-search results.
    ''' </summary>
    Public Sub addCommandProductosVista(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olProductosVista As ObjectList = PanelSeleccionProductoVista.Content.FindControl("olProductosVista")
        olProductosVista.Commands.Add(cmdSelProductosVista)
    End Sub
    ''' <summary>
    ''' Selecting a search result acts like typing its ID, taken from column 1, on the product
    ''' screen: the product is validated and the quantity screen opened. On failure, FormaActual is
    ''' set to product selection so the error returns there.
    ''' </summary>
    Public Sub olProductosVista_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim txtProductoID As TextBox = PanelSeleccionProducto.Content.FindControl("txtProductoID")
        Dim Variables As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            txtProductoID.Text = Trim(e.ListItem.Item(1))
            If _ValidaProducto() Then
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmCantidadProducto")
                _ActivafrmCantidadProducto()
            Else
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                _ActivaForma("frmError")
            End If
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Back from the counted-products list to product selection; no sequence check is made in this
    ''' handler.
    ''' </summary>
    Public Sub cmdAceptaConsultaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
        _ActivaForma("frmSeleccionProducto")
    End Sub
    ''' <summary>
    ''' Cancelling the search results returns to product selection.
    ''' </summary>
    Public Sub cmdCancelaProductosVista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProductoVista") Then
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivafrmSeleccionProducto()
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    ''' <summary>
    ''' Runs the name search; _ActivafrmSeleccionProductoVista decides whether FormaActual moves on.
    ''' </summary>
    Public Sub cmdAceptaBuscaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmBuscaProducto") Then
            _ActivafrmSeleccionProductoVista()
        Else
            _ActivaForma("frmError")
        End If

    End Sub
    ''' <summary>
    ''' Cancelling the search returns to product selection.
    ''' </summary>
    Public Sub cmdCancelaBuscaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtNombreProducto As TextBox = PanelBuscaProducto.Content.FindControl("txtNombreProducto")
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmBuscaProducto") Then
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivafrmSeleccionProducto()
        Else
            _ActivaForma("frmError")
        End If

    End Sub
    ''' <summary>
    ''' Validates the typed product and opens the quantity screen. When the configuration sets
    ''' InventarioPorPieza to SI, a quantity of 1 is filled in and cmdAceptaCantidad_Click is called
    ''' at once, so each scan registers one unit. That nested call passes its own _ValidaForma check
    ''' only because FormaActual was already written as frmCantidadProducto just above.
    ''' </summary>
    Public Sub cmdAceptaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtCantidad As TextBox = PanelCantidadProducto.Content.FindControl("txtCantidad")
        Dim Configuracion As New ConfiguracionInventario_Class
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") Then
            If _ValidaProducto() Then
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmCantidadProducto")
                _ActivafrmCantidadProducto()
                Configuracion.IDCompania = Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
                Configuracion.IDProducto = Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")
                Configuracion.IDTipoInventario = 2
                Configuracion.SeleccionaProceso()
                If Configuracion.Err = False Then
                    If Configuracion.InventarioPorPieza = "SI" Then
                        txtCantidad.Text = "1"
                        cmdAceptaCantidad_Click(sender, e)
                    End If
                End If
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        Configuracion = Nothing
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Leaving product selection ends this user's work on the location through _SalirConteo, then
    ''' goes to the main menu, which clears the stored variables.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") Then
            If _SalirConteo() Then
                _ActivaForma("frmMenu")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    ''' <summary>
    ''' Opens the name search from product selection.
    ''' </summary>
    Public Sub cmdBuscaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") Then
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmBuscaProducto")
            _ActivafrmBuscaProducto()
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing

    End Sub
    ''' <summary>
    ''' The consultation screen is shown when _ConsultaProducto succeeds. Any message it left,
    ''' including the no-products case, sends the user to frmError instead, while FormaActual stays
    ''' on product selection.
    ''' </summary>
    Public Sub cmdVistaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") Then
            If _ConsultaProducto() = True Then
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConsultaProducto")
                _ActivaForma("frmConsultaProducto")
            End If
            If lblErrorMsg.Text <> Nothing Then
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Asks for confirmation before closing the location.
    ''' </summary>
    Public Sub cmdCierraUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") Then
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaCerrarUbicacion")
            _ActivafrmConfirmaCerrarUbicacion()
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Declining the empty-location confirmation goes back to the question of whether product
    ''' exists.
    ''' </summary>
    Public Sub cmdConfirmaSiHayProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmConfirmaAccion") Then
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmExisteProducto")
            _ActivafrmExisteProducto()
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Confirmed empty location: it is closed exactly as in cmdAcepta_CCU_Click and the flow
    ''' restarts at location selection.
    ''' </summary>
    Public Sub cmdConfirmaNoHayProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmConfirmaAccion") Then
            If _CierraUbicacion() Then
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                _ActivafrmSeleccionUbicacion()
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Product exists at the location: continue with product entry.
    ''' </summary>
    Public Sub cmdExisteProductoSI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmExisteProducto") Then
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivafrmSeleccionProducto()
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' No product at the location: ask for confirmation before closing it.
    ''' </summary>
    Public Sub cmdExisteProductoNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmExisteProducto") Then
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaAccion")
            _ActivafrmConfirmaAccion()
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Attaches the Seleccionar command to each company item shown in olCias.
    ''' </summary>
    Public Sub addCommand(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)

        Dim olCias As ObjectList = PanelSelecionCia.Content.FindControl("olCias")
        olCias.Commands.Add(cmdSelCia)
    End Sub
    ''' <summary>
    ''' Column 1 holds the company ID and column 0 its name. The chosen company is stored and
    ''' location selection follows. No _ValidaForma check is made in this handler.
    ''' </summary>
    Public Sub olCias_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim Variables As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            _DatosInventario.IDCompania = e.ListItem(1)
            _DatosInventario.NombreCompania = e.ListItem(0)
            Variables.Escribe(Me.User.Identity.Name, "IDCompania", _DatosInventario.IDCompania.ToString)
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
            _ActivafrmSeleccionUbicacion()
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Cancelling company selection leaves for the menu, clearing stored variables.
    ''' </summary>
    Public Sub cmdCancelaCia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSeleccionCia") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    ''' <summary>
    ''' Start of a location. In order, the text must be numeric, every product assigned to the
    ''' location must have a type-2 configuration, and the preparation must succeed; only then does
    ''' _EsInicio choose the next screen. The location ID reaches the store only inside
    ''' _PreparaInvUbicacion, and any failure leaves FormaActual on location selection.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionUbicacion") Then
            If _ValidaUbicacion() Then
                If _ValidaConfiguracion() Then
                    If _PreparaInvUbicacion() Then
                        If _EsInicio() Then
                            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmExisteProducto")
                            _ActivafrmExisteProducto()
                        Else
                            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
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
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Cancelling location selection leaves for the menu, clearing stored variables.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionUbicacion") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    ''' <summary>
    ''' ObjectListCommand objects built anew in Page_Load on each request and attached to their
    ''' lists by the ShowItemCommands handlers.
    ''' </summary>
    Public cmdSelCia As ObjectListCommand
    Public cmdSelProductosVista As ObjectListCommand
    Public cmdElimProductos As ObjectListCommand
    ''' <summary>
    ''' Returning from packing selection rebuilds the quantity screen; the packing boxes keep any
    ''' text they had.
    ''' </summary>
    Public Sub cmdCancelaArmado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionArmado") Then
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmCantidadProducto")
            _ActivaForma("frmCantidadProducto")
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub
    Public Sub listArmados_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim armado As String
        armado = e.ListItem.Item(0)

    End Sub
    ''' <summary>
    ''' Runs when the packing list shows the commands for an item. Columns 4 and 5 of that item,
    ''' CajaXConjunto and UnidadXCaja, are copied into the quantity screen's boxes, and the quantity
    ''' screen is reopened, so showing an item's commands is enough to choose it.
    ''' </summary>
    Public Sub addCommandArmados(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)

        Dim CajaXConjunto As String = e.ListItem.Item(4)
        Dim UnidadXCaja As String = e.ListItem.Item(5)


        Dim txtUnidadCaja As TextBox = PanelCantidadProducto.Content.FindControl("txtUnidadCaja")
        Dim txtCajaXConjunto As TextBox = PanelCantidadProducto.Content.FindControl("txtCajaXConjunto")

        Dim Variables As New VariablesRF_Class


        txtUnidadCaja.Text = UnidadXCaja
        txtCajaXConjunto.Text = CajaXConjunto

        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmCantidadProducto")
        _ActivafrmCantidadProducto()
    End Sub


    ''' <summary>
    ''' Entry point for each request. The list commands are recreated every time because the
    ''' ShowItemCommands handlers add them. On the first GET only: access is checked; if the stored
    ''' URL names another page the user is sent there; this page is recorded as the URL; a stored
    ''' FormaActual resumes that screen; otherwise the warehouse and company are resolved and the
    ''' flow starts at company or location selection. Postbacks skip this block and are driven by
    ''' the event handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'CODIGO DE USUARIO: colocar el código de usuario para inicializar la página

        cmdSelCia = New ObjectListCommand("Seleccionar", "Seleccionar")
        Dim Variables As New VariablesRF_Class
        Dim cmdSelProductos As New ObjectListCommand("Seleccionar", "Seleccionar")

        cmdSelProductosVista = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdElimProductos = New ObjectListCommand("Eliminar", "Eliminar")
        cmdSelArmado = New ObjectListCommand("Seleccionar", "Seleccionar")

        If Me.Page.IsPostBack = False Then
            If ValidaPermisos(True) Then
                Variables.SeleccionaProceso(Me.User.Identity.Name, "URL")
                ' A stored URL for another page means an unfinished process elsewhere for this
                ' user, so that page takes priority.
                If Variables.Err = False And Variables.Valor <> Nothing Then
                    If Variables.Valor <> "/LORSANIX/Radio/Inventarios/ra_InventarioCiclico.aspx" Then
                        RedirectToMobilePage(Variables.Valor)
                    End If
                End If
                Variables.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Inventarios/ra_InventarioCiclico.aspx")
                Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                ' A successful FormaActual lookup means this user left a count in progress, and
                ' the stored screen is rebuilt as it was.
                If Variables.Err = False Then
                    _ActivaForma(Variables.Valor)
                Else
                    If _UsuarioBodega() = False Then
                        ' On a warehouse error FormaActual becomes frmMenu, so accepting the error
                        ' goes through _ErrorResume to _MenuPrincipal and the stored state is
                        ' cleared.
                        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    Else
                        If _UsuarioCompania() Then
                            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                            _ActivaForma("frmSeleccionUbicacion")
                        Else
                            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionCia")
                            _ActivaForma("frmSeleccionCia")
                        End If
                    End If
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If
        Variables = Nothing

        ' Page_Load runs before postback event handlers, so the form passed to AsignaEstiloRF here
        ' is the one active at load time, and it is set again as ActiveForm.
        Dim frmActual As Form
        frmActual = Me.ActiveForm
        AsignaEstiloRF(frmActual)
        Me.ActiveForm = frmActual
    End Sub

    ''' <summary>
    ''' Opens the packing list from the quantity screen without a sequence check;
    ''' _ActivafrmSeleccionArmado updates FormaActual only when the list loads.
    ''' </summary>
    Public Sub cmdBusquedArmado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _ActivaForma("frmSeleccionArmado")
    End Sub
    ''' <summary>
    ''' When the mobile page's view state has expired, the user is sent to the timeout page instead
    ''' of the post being processed.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub
End Class
