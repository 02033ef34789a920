Imports System.Web.UI.MobileControls
Imports LORSANIX.GeneralRF_Module
''' <summary>
''' Handheld page for assigning products to fixed picking locations. Each user's progress (URL,
''' FormaActual and the chosen warehouse, location and product) is kept in VariablesRF_Class rather
''' than in view state. That lets a user resume where they left off, and it is why every button
''' first checks the sequence.
''' </summary>
Public Class ra_PasilloSurtido
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Created in Page_Load on every request and added to the lists by addCommandProductos and
    ''' addCommandProductosVista.
    ''' </summary>
    Public cmdSelProductosVista As ObjectListCommand
    Public cmdModifProductos As ObjectListCommand
    Public cmdElimProductos As ObjectListCommand
    ''' <summary>
    ''' The only location use this page accepts; _ValidaUbicacion compares it with
    ''' Ubicacion.IDUsoUbicacion.
    ''' </summary>
    Private Enum UsoUbicacion
        SurtidoFijo = 2
    End Enum
    ''' <summary>
    ''' New assignments are always created with Caja.
    ''' </summary>
    Private Enum TipoReposicion
        Caja = 2
        Pieza = 3
    End Enum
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
    ''' <summary>
    ''' Concatenates, in order, the request parameter names that begin with "_ctl". It stops at the
    ''' last parameter or after the ASP.NET_SessionId key, and returns Nothing when no name matches.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim i As Double
        Dim k As String = Nothing
        Dim cadena As String = Nothing
        Do
            k = Me.Page.Request.Params().Keys(i)
            If InStr(k, "_ctl") = 1 Then
                cadena = cadena & k
            End If
            i += 1
        Loop While i < Me.Page.Request.Params.Count And k <> "ASP.NET_SessionId"
        Return cadena
    End Function

    ''' <summary>
    ''' Lists the products assigned to the current location. Returns True only when at least one row
    ''' was bound. An empty result, a query error, an exception or a missing warehouse all return
    ''' False with the reason in lblErrorMsg.
    ''' </summary>
    Private Function _ConsultaProducto() As Boolean
        Dim olProductos As ObjectList = CType(PanelConsultaProducto.Content.FindControl("olProductos"), ObjectList)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variables As New VariablesRF_Class
        Dim Ubicacion As New PasilloSurtido_Class
        Dim ds As DataSet
        Dim BodegaValor, UbicacionValor, Cia As Long
        Dim blnSeleccionoDatos As Boolean = False

        'Seleccionando la bodega en que firmo elusuario
        Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If Variables.Err = False And Variables.Valor <> Nothing Then
            BodegaValor = CLng(Variables.Valor)
            'Obteniendo la ubicacion
            UbicacionValor = CLng(Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))

            'var de session Cia
            Cia = CLng(Session.Item("Cia"))

            Ubicacion.IDBodega = BodegaValor
            Ubicacion.IDUbicacion = UbicacionValor
            Ubicacion.IDCompania = Cia

            Ubicacion.IDUsuario = Me.User.Identity.Name

            Try
                ds = Ubicacion.Selecciona(PasilloSurtido_Class.TipoConsulta.SeleccionaPorUbicacion)
                If Ubicacion.Err = False Then
                    If ds.Tables(0).Rows.Count > 0 Then
                        olProductos.DataSource = ds
                        olProductos.DataBind()
                        blnSeleccionoDatos = True
                    Else
                        'Si no seleccionó renglones entonces no hay datos, se manda mensaje de error
                        lblErrorMsg.Text = "La ubicación no tiene productos en pasillo de surtido"
                    End If
                Else
                    'Ocurrió un error en la consulta, se manda mensaje de error y se devuelve la bandera en falso
                    lblErrorMsg.Text = Ubicacion.ErrorStr
                End If
            Catch ex As Exception
                lblErrorMsg.Text = ex.Message
                If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            End Try
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If

        ' The DataSet is disposed once its rows are bound. ds stays Nothing when the warehouse
        ' check fails.
        Ubicacion = Nothing
        Variables = Nothing
        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If

        Return blnSeleccionoDatos
    End Function

    ''' <summary>
    ''' Searches the session company's products using the trimmed text. Returns True only when rows
    ''' were bound to olProductosVista.
    ''' </summary>
    Private Function _CargaProductos() As Boolean
        Dim txtNombreProducto As TextBox = CType(PanelBuscaProducto.Content.FindControl("txtNombreProducto"), TextBox)
        Dim olProductos As ObjectList = CType(PanelSeleccionProductoVista.Content.FindControl("olProductosVista"), ObjectList)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variables As New VariablesRF_Class
        Dim Producto As New Producto_Class
        Dim ds As DataSet
        Dim bRegSeleccionados As Boolean
        Dim lngCia As Long
        Dim bRes As Boolean = False

        lngCia = CLng(Session.Item("Cia"))
        Producto.IDCompania = lngCia
        Producto.ValorBusca = Trim(txtNombreProducto.Text)
        Try
            ds = Producto.SeleccionaBuscaRF()
            If Producto.Err = False Then
                If ds.Tables(0).Rows.Count > 0 Then
                    olProductos.DataSource = ds
                    olProductos.DataBind()
                    bRes = True
                Else
                    lblErrorMsg.Text = "No existen productos con el nombre indicado"
                End If
            Else
                lblErrorMsg.Text = Producto.ErrorStr
            End If
        Catch ex As Exception
            lblErrorMsg.Text = ex.Message
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
        End Try

        Producto = Nothing
        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If

        Return bRes

    End Function

    ''' <summary>
    ''' Company comes from the IDCompania variable written by _ValidaProducto, not from session.
    ''' _ValidaProducto must therefore have run for the product being deleted. Returns False with
    ''' the class message when the delete fails.
    ''' </summary>
    Private Function _EliminaPasilloSurtido() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variables As New VariablesRF_Class
        Dim PasilloSurtido As New PasilloSurtido_Class
        Dim BodegaValor, UbicacionValor, Cia As Long
        Dim ProductoValor As String
        Dim _usuario As String

        _EliminaPasilloSurtido = False

        _usuario = Me.User.Identity.Name

        BodegaValor = CLng(Variables.ObtieneValor(_usuario, "IDBodega"))
        'Obteniendo la ubicacion
        UbicacionValor = CLng(Variables.ObtieneValor(_usuario, "IDUbicacion"))

        Cia = CLng(Variables.ObtieneValor(_usuario, "IDCompania"))
        ProductoValor = Trim(Variables.ObtieneValor(_usuario, "IDProducto"))

        PasilloSurtido.IDBodega = BodegaValor
        PasilloSurtido.IDUbicacion = UbicacionValor
        PasilloSurtido.IDCompania = Cia
        PasilloSurtido.IDProducto = ProductoValor
        PasilloSurtido.Elimina()
        If PasilloSurtido.Err = False Then
            _EliminaPasilloSurtido = True
        Else
            lblErrorMsg.Text = PasilloSurtido.ErrorStr
        End If

        PasilloSurtido = Nothing

    End Function

    ''' <summary>
    ''' Minimo, Reordenar and Prioridad come from the form's text boxes. Replenishment type and
    ''' DisponibleSurtido are kept from the existing row that _ValidaPasilloSurtido saved. Call this
    ''' only after the three validators pass, because CDbl and CInt throw on text that those
    ''' validators reject.
    ''' </summary>
    Private Function _ModificaPasilloSurtido() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtMinimo As TextBox = CType(PanelPasilloSurtido.Content.FindControl("txtMinimo"), TextBox)
        Dim txtReordenar As TextBox = CType(PanelPasilloSurtido.Content.FindControl("txtReordenar"), TextBox)
        Dim txtPrioridad As TextBox = CType(PanelPasilloSurtido.Content.FindControl("txtPrioridad"), TextBox)
        Dim Variables As New VariablesRF_Class
        Dim PasilloSurtido As New PasilloSurtido_Class
        Dim BodegaValor, UbicacionValor, Cia As Long
        Dim ProductoValor As String

        _ModificaPasilloSurtido = False
        'Seleccionando la bodega en que firmo elusuario
        Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If Variables.Err = False And Variables.Valor <> Nothing Then
            BodegaValor = CLng(Variables.Valor)
            'Obteniendo la ubicacion
            UbicacionValor = CLng(Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))

            'var de session Cia
            Cia = CLng(Session.Item("Cia"))
            ProductoValor = Trim(Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto"))

            'Generando llenado de la clase
            'Llena la clase con los valores
            PasilloSurtido.IDBodega = BodegaValor
            PasilloSurtido.IDUbicacion = UbicacionValor
            PasilloSurtido.IDCompania = Cia
            PasilloSurtido.IDProducto = ProductoValor
            PasilloSurtido.IDTipoReposicion = CInt(Variables.ObtieneValor(Me.User.Identity.Name, "IDTipoReposicion"))
            PasilloSurtido.Minimo = CDbl(txtMinimo.Text)
            PasilloSurtido.Reordenar = CDbl(txtReordenar.Text)
            PasilloSurtido.Prioridad = CInt(txtPrioridad.Text)
            PasilloSurtido.DisponibleSurtido = Trim(Variables.ObtieneValor(Me.User.Identity.Name, "DisponibleSurtido"))
            'Generando actualizacion
            PasilloSurtido.Modifica()
            If PasilloSurtido.Err = False Then
                _ModificaPasilloSurtido = True
            Else
                lblErrorMsg.Text = PasilloSurtido.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        PasilloSurtido = Nothing
        Variables = Nothing
    End Function

    ''' <summary>
    ''' New rows always get replenishment type Caja and DisponibleSurtido "SI". Minimo and Reordenar
    ''' are read from the variables written by _ValidaMinimo and _ValidaReordenar, so those
    ''' validators must run first. Priority is read straight from the text box.
    ''' </summary>
    Private Function _AgregaPasilloSurtido() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtPrioridad As TextBox = CType(PanelPasilloSurtido.Content.FindControl("txtPrioridad"), TextBox)

        Dim Variables As New VariablesRF_Class
        Dim PasilloSurtido As New PasilloSurtido_Class
        Dim BodegaValor, UbicacionValor, Cia As Long
        Dim ProductoValor As String
        Dim TipoReposicionValor As Integer
        Dim PrioridadValor As Integer
        Dim DisponibleSurtidoValor As String

        _AgregaPasilloSurtido = False
        'Seleccionando la bodega en que firmo elusuario
        Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If Variables.Err = False And Variables.Valor <> Nothing Then
            BodegaValor = CLng(Variables.Valor)
            'Obteniendo la ubicacion
            UbicacionValor = CLng(Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))

            'var de session Cia
            Cia = CLng(Session.Item("Cia"))
            'Obteniendo el producto, la ubicación, el mínimo y el tipo de reposicion
            ProductoValor = Trim(Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto"))

            'Generando llenado de la clase
            'Llena la clase con los valores

            TipoReposicionValor = TipoReposicion.Caja
            ' CInt rounds halves to the nearest even number, so an accepted priority of "2.5" is
            ' saved as 2 and "3.5" as 4.
            PrioridadValor = CInt(txtPrioridad.Text)
            DisponibleSurtidoValor = "SI"

            PasilloSurtido.IDBodega = BodegaValor
            PasilloSurtido.IDUbicacion = UbicacionValor
            PasilloSurtido.IDCompania = Cia
            PasilloSurtido.IDProducto = ProductoValor
            PasilloSurtido.IDTipoReposicion = TipoReposicionValor
            PasilloSurtido.Minimo = CDbl(Variables.ObtieneValor(Me.User.Identity.Name, "Minimo"))
            PasilloSurtido.Reordenar = CDbl(Variables.ObtieneValor(Me.User.Identity.Name, "Reordenar"))
            PasilloSurtido.Prioridad = PrioridadValor
            PasilloSurtido.DisponibleSurtido = DisponibleSurtidoValor

            'Generando alta
            PasilloSurtido.Agrega()
            If PasilloSurtido.Err = False Then
                _AgregaPasilloSurtido = True
            Else
                lblErrorMsg.Text = PasilloSurtido.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        PasilloSurtido = Nothing
        Variables = Nothing
    End Function

    ''' <summary>
    ''' Priority must be non-empty, numeric, free of commas and greater than zero. A failure sets a
    ''' message for frmError and returns False; a pass stores the value as "Prioridad".
    ''' _ValidaReordenar and _ValidaMinimo apply the same rules to their own fields.
    ''' </summary>
    Private Function _ValidaPrioridad() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtPrioridad As TextBox = CType(PanelPasilloSurtido.Content.FindControl("txtPrioridad"), TextBox)
        Dim Variables As New VariablesRF_Class
        Dim dblPrioridadValor As Double
        Dim bValidacion As Boolean = False

        'si la prioridad tiene algo
        If Trim(txtPrioridad.Text) <> Nothing Then
            'Verifica que sea un valor numerico
            If IsNumeric(Trim(txtPrioridad.Text)) Then
                'verifica que no metio un punto decimal
                If Trim(txtPrioridad.Text).IndexOf(",") = -1 Then
                    'Tomara el valor numerico de la prioridad
                    dblPrioridadValor = CDbl(Trim(txtPrioridad.Text))
                    'Verifica que la prioridad sea mayor a cero
                    If dblPrioridadValor > 0 Then
                        'Guarda el valor mediante la clase de variables
                        Variables.Escribe(Me.User.Identity.Name, "Prioridad", CStr(dblPrioridadValor))
                        bValidacion = True
                    Else
                        lblErrorMsg.Text = "La prioridad del producto debe ser mayor a cero"
                    End If
                Else
                    lblErrorMsg.Text = "La prioridad solo acepta numeros y punto"
                End If
            Else
                lblErrorMsg.Text = "La prioridad debe ser un valor numerico"
            End If
        Else
            lblErrorMsg.Text = "Falta la prioridad "
        End If

        Variables = Nothing
        Return bValidacion
    End Function

    Private Function _ValidaReordenar() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtReordenar As TextBox = CType(PanelPasilloSurtido.Content.FindControl("txtReordenar"), TextBox)
        Dim Variables As New VariablesRF_Class
        Dim dblReordenarValor As Double
        Dim bValidacion As Boolean = False

        'si el reordenar tiene algo
        If Trim(txtReordenar.Text) <> Nothing Then
            'Verifica que sea un valor numerico
            If IsNumeric(Trim(txtReordenar.Text)) Then
                'verifica que no metio un punto decimal
                If Trim(txtReordenar.Text).IndexOf(",") = -1 Then
                    'Tomara el valor numerico del reordenar
                    dblReordenarValor = CDbl(Trim(txtReordenar.Text))
                    'Verifica que el reordenar sea mayor a cero
                    If dblReordenarValor > 0 Then
                        'Guarda el valor mediante la clase de variables
                        Variables.Escribe(Me.User.Identity.Name, "Reordenar", CStr(dblReordenarValor))
                        bValidacion = True
                    Else
                        lblErrorMsg.Text = "El reorden del producto debe ser mayor a cero"
                    End If
                Else
                    lblErrorMsg.Text = "El reorden solo acepta numeros y punto"
                End If
            Else
                lblErrorMsg.Text = "El reorden debe ser un valor numerico"
            End If
        Else
            lblErrorMsg.Text = "Falta el reorden"
        End If

        Variables = Nothing
        Return bValidacion
    End Function

    Private Function _ValidaMinimo() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtMinimo As TextBox = CType(PanelPasilloSurtido.Content.FindControl("txtMinimo"), TextBox)
        Dim Variables As New VariablesRF_Class
        Dim dblMinimoValor As Double
        Dim bValidacion As Boolean = False

        'si el minimo tiene algo
        If Trim(txtMinimo.Text) <> Nothing Then
            'Verifica que sea un valor numerico
            If IsNumeric(Trim(txtMinimo.Text)) Then
                'verifica que no metio un punto decimal
                If Trim(txtMinimo.Text).IndexOf(",") = -1 Then
                    'Tomara el valor numerico del minimo
                    dblMinimoValor = CDbl(Trim(txtMinimo.Text))
                    'Verifica que el minimo sea mayor a cero
                    If dblMinimoValor > 0 Then
                        'Guarda el valor mediante la clase de variables
                        Variables.Escribe(Me.User.Identity.Name, "Minimo", CStr(dblMinimoValor))
                        bValidacion = True
                    Else
                        lblErrorMsg.Text = "El minimo del producto debe ser mayor a cero"
                    End If
                Else
                    lblErrorMsg.Text = "El minimo solo acepta numeros y punto"
                End If
            Else
                lblErrorMsg.Text = "El minimo debe ser un valor numerico"
            End If
        Else
            lblErrorMsg.Text = "Falta el minimo"
        End If

        Variables = Nothing
        Return bValidacion
    End Function

    ''' <summary>
    ''' Decides whether the product at the chosen location is an add or a modify. It needs IDBodega,
    ''' IDUbicacion and IDProducto already stored, so it must run after _ValidaUbicacion and
    ''' _ValidaProducto.
    ''' </summary>
    Private Function _ValidaPasilloSurtido() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim Variables As New VariablesRF_Class
        Dim Ubicacion As New PasilloSurtido_Class
        Dim BodegaValor, UbicacionValor, Cia As Long
        Dim ProductoValor As String
        Dim lngCantidadRenglones As Long
        Dim bRes As Boolean = False

        'Obteniendo el id de la bodega en que firmo elusuario
        BodegaValor = CLng(Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        'Obteniendo la ubicacion
        UbicacionValor = CLng(Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
        'Obteniendo la companía
        Cia = CLng(Session.Item("Cia"))
        'Obteniendo el producto
        ProductoValor = Trim(Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto"))

        'Generando llenado de la clase para saber si el producto ya esta relacionado a la ubicacion o no
        'Llena la clase con los valores
        Ubicacion.IDBodega = BodegaValor
        Ubicacion.IDUbicacion = UbicacionValor
        Ubicacion.IDCompania = Cia
        Ubicacion.IDProducto = ProductoValor
        'Seleccionando la cantidad de registros diferentes a cero
        lngCantidadRenglones = CLng(Ubicacion.CuentaPorCondicion(PasilloSurtido_Class.OpcionCuenta.CuentaPorLlave))
        If Ubicacion.Err = False Then
            bRes = True
            'Si no hay registros entonces el proceso continua, este proceso de pasillo de surtido, se usara para dar de alta a los productos en 
            'la ubicacion, si ya existe el producto relacionado a la ubicacion el proceso continuara hacia la modificacion de datos
            If lngCantidadRenglones = 0 Then
                Variables.Escribe(Me.User.Identity.Name, "Existe", "NO")
            Else
                'Seleccionando los datos formando la llave primaria
                Ubicacion.SeleccionaProceso()
                If Ubicacion.Err = False Then
                    Variables.Escribe(Me.User.Identity.Name, "IDTipoReposicion", Ubicacion.IDTipoReposicion.ToString)
                    Variables.Escribe(Me.User.Identity.Name, "Minimo", Ubicacion.Minimo.ToString)
                    Variables.Escribe(Me.User.Identity.Name, "Reordenar", Ubicacion.Reordenar.ToString)
                    Variables.Escribe(Me.User.Identity.Name, "Prioridad", Ubicacion.Prioridad.ToString)
                    Variables.Escribe(Me.User.Identity.Name, "DisponibleSurtido", Ubicacion.DisponibleSurtido)
                    Variables.Escribe(Me.User.Identity.Name, "Existe", "SI")
                Else
                    'Se generó un error al seleccionar, se dspliega el mensaje de error; el llamador activa frmError
                    bRes = False
                    lblErrorMsg.Text = Ubicacion.ErrorStr
                End If
            End If
        Else
            lblErrorMsg.Text = Ubicacion.ErrorStr
        End If

        Ubicacion = Nothing
        Variables = Nothing
        Return bRes
    End Function

    ''' <summary>
    ''' Checks the typed product code and stores IDCompania, IDProducto and NombreProducto for the
    ''' later forms. The stored product is ProductoValor as left by the ValidaProducto call, not the
    ''' raw text. Empty or whitespace-only input fails with "Falta el producto".
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim Variables As New VariablesRF_Class
        Dim Producto As New Producto_Class
        Dim CiaValor As Long
        Dim ProductoValor As String
        Dim bRes As Boolean = False

        If Trim(txtProductoID.Text) <> Nothing Then
            'Obteniendo la companía
            CiaValor = CLng(Session.Item("Cia"))
            'Se valida si el producto existe o no para continuar con el proceso
            If Producto.ValidaProducto(CiaValor, Trim(txtProductoID.Text), ProductoValor, False) = True Then
                'Generando el llenado de la clase
                Producto.IDCompania = CiaValor
                Producto.IDProducto = ProductoValor
                Producto.SeleccionaProceso()
                If Producto.Err = False Then
                    bRes = True
                    'Guardando los datos del nombre, proveedor y costo promedio para desplegarlos en las siguentes formas
                    Variables.Escribe(Me.User.Identity.Name, "IDCompania", CStr(CiaValor))
                    Variables.Escribe(Me.User.Identity.Name, "IDProducto", ProductoValor)
                    Variables.Escribe(Me.User.Identity.Name, "NombreProducto", Producto.Nombre)
                Else
                    'Se desplega el mensaje de error si es que ocurrio alguno
                    lblErrorMsg.Text = Producto.ErrorStr
                End If
            Else
                'El producto no existe, se desploga un mensaje de error
                lblErrorMsg.Text = "El producto indicado no esta definido en el sistema"
            End If
        Else
            lblErrorMsg.Text = "Falta el producto"
        End If
        Producto = Nothing
        Variables = Nothing

        Return bRes
    End Function

    ''' <summary>
    ''' Builds the location caption as "ID: S=sector,P=aisle,L=side,X=x,Y=y". For example, location
    ''' 15 in sector 1, aisle 3, side 2 at 4,6 gives "15: S=1,P=3,L=2,X=4,Y=6". On failure it
    ''' returns Nothing and leaves the reason in lblErrorMsg. Callers detect the error that way, so
    ''' they clear the label before calling.
    ''' </summary>
    Private Function _CoordenadasUbicacion() As String
        Dim txtUbicacionID As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variables As New VariablesRF_Class
        Dim Ubicacion As New Ubicacion_Class
        Dim CoordenadasStr As String

        'Seleccionando la bodega en que firmo elusuario
        Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If Variables.Err = False And Variables.Valor <> Nothing Then
            'Generando el llenado de la clase, incluyendo la bodega y la ubicacion
            Dim BodegaValor As Long = CLng(Variables.Valor)
            Ubicacion.IDBodega = BodegaValor
            Ubicacion.IDUbicacion = CLng(Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
            'Seleccionando los datos de la ubicacion
            Ubicacion.SeleccionaProceso()
            If Ubicacion.Err = False Then
                'Generando la cadena de coordenadas
                CoordenadasStr = Ubicacion.IDUbicacion.ToString & ": S=" & Ubicacion.IDSector.ToString & ",P="
                CoordenadasStr = CoordenadasStr & Ubicacion.IDPasillo & ",L=" & Ubicacion.IDLado.ToString & ",X="
                CoordenadasStr = CoordenadasStr & Ubicacion.PosX.ToString & ",Y=" & Ubicacion.PosY.ToString
            Else
                'Se manda mensaje de error
                lblErrorMsg.Text = Ubicacion.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If

        Ubicacion = Nothing
        Variables = Nothing
        Return CoordenadasStr
    End Function

    ''' <summary>
    ''' Accepts only a numeric location that exists in the signed-in warehouse and whose use is
    ''' SurtidoFijo. The trimmed text, not the converted number, is stored as IDUbicacion.
    ''' </summary>
    Private Function _ValidaUbicacion() As Boolean
        Dim txtUbicacionID As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variables As New VariablesRF_Class
        Dim Ubicacion As New Ubicacion_Class
        Dim BodegaValor, UbicacionValor As Long
        Dim bRes As Boolean = False

        If Trim(txtUbicacionID.Text) <> Nothing Then
            'Verifica que sea numerica
            If IsNumeric(Trim(txtUbicacionID.Text)) Then
                'Obteniendo el id de la bodega en que firmo elusuario
                BodegaValor = CLng(Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
                UbicacionValor = CInt(Trim(txtUbicacionID.Text))
                'Generando llenado de la clase
                Ubicacion.IDBodega = BodegaValor
                Ubicacion.IDUbicacion = UbicacionValor
                Ubicacion.SeleccionaProceso()
                If Ubicacion.Err = False Then
                    'Si se encontro la ubicacion, entonces se debera validar que sea de surtido
                    If Ubicacion.IDUsoUbicacion = UsoUbicacion.SurtidoFijo Then
                        'Se guarda la ubicacion en el registro
                        bRes = True
                        Variables.Escribe(Me.User.Identity.Name, "IDUbicacion", Trim(txtUbicacionID.Text))
                    Else
                        lblErrorMsg.Text = "La ubicacion debe ser de pasillo de surtido"
                    End If
                Else
                    'Se desplega el mensaje de error si es que ocurrio alguno
                    lblErrorMsg.Text = Ubicacion.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "La ubicación debe ser un valor numérico"
            End If
        Else
            lblErrorMsg.Text = "Falta la ubicación"
        End If

        Ubicacion = Nothing
        Variables = Nothing

        Return bRes
    End Function

    ''' <summary>
    ''' Guards against the device's back and forward controls. A button passes only when the stored
    ''' URL is this page and the stored FormaActual equals the form that owns the button. On a
    ''' mismatch the message is left for frmError, whose accept button resumes the stored form.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim Variables As New VariablesRF_Class
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim bRes As Boolean = False

        If Variables.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/Utilerias/ra_PasilloSurtido.aspx" Then
            Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla = Variables.Valor Then
                bRes = True
            Else
                lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            End If
        Else
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
        End If

        Variables = Nothing
        Return bRes
    End Function

    ''' <summary>
    ''' Called from the error form. It sends the user to the stored form on this page, or redirects
    ''' to whatever page the stored URL names. The stored FormaActual is used as it stands, so a
    ''' handler must write the form it wants to return to before showing frmError.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim Variables As New VariablesRF_Class
        Dim PaginaRedireccionar As String

        PaginaRedireccionar = Variables.ObtieneValor(Me.User.Identity.Name, "URL")
        'Si la pagina sigue siendo la misma del proceso n se hace Response si no a la pagina que se tiene 
        If PaginaRedireccionar = "/LORSANIX/Radio/Utilerias/ra_PasilloSurtido.aspx" Then
            'Seleccionando la forma en la cual la aplicación se quedo antes de recibir la llamada
            Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            'Activando la forma actual
            _ActivaForma(Variables.Valor)
        Else
            RedirectToMobilePage(PaginaRedireccionar)
        End If

        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Deletes every process variable of this user, including URL and FormaActual. The next entry
    ''' to this page therefore starts again from the warehouse check.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim Variables As New VariablesRF_Class

        'Borra las variables del proceso
        Variables.IDUsuario = Me.User.Identity.Name
        Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        'Activa la pagina del menu principal de la opcion
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Inventario")
    End Sub

    ''' <summary>
    ''' Shows the row to be deleted. It needs IDBodega, IDUbicacion, IDCompania and IDProducto
    ''' already stored. A failure loading either the caption or the row goes to frmError.
    ''' </summary>
    Private Sub _ActivafrmEliminaPasilloSurtido()
        Dim lblUbicaDescE As Label = CType(PanelEliminaPasilloSurtido.Content.FindControl("lblUbicaDescE"), Label)
        Dim lblProductoIDE As Label = CType(PanelEliminaPasilloSurtido.Content.FindControl("lblProductoIDE"), Label)
        Dim lblProductoDescE As Label = CType(PanelEliminaPasilloSurtido.Content.FindControl("lblProductoDescE"), Label)
        Dim lblIDTipoReposicion As Label = CType(PanelEliminaPasilloSurtido.Content.FindControl("lblIDTipoReposicion"), Label)
        Dim lblTipoReposicion As Label = CType(PanelEliminaPasilloSurtido.Content.FindControl("lblTipoReposicion"), Label)
        Dim lblMinimo As Label = CType(PanelEliminaPasilloSurtido.Content.FindControl("lblMinimo"), Label)
        Dim lblReordenar As Label = CType(PanelEliminaPasilloSurtido.Content.FindControl("lblReordenar"), Label)
        Dim lblPrioridad As Label = CType(PanelEliminaPasilloSurtido.Content.FindControl("lblPrioridad"), Label)
        Dim lblDisponibleSurtido As Label = CType(PanelEliminaPasilloSurtido.Content.FindControl("lblDisponibleSurtido"), Label)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variables As New VariablesRF_Class
        Dim PasilloSurtido As New PasilloSurtido_Class
        Dim BodegaValor, UbicacionValor, Cia As Long
        Dim ProductoValor As String
        Dim _usuario As String
        Dim desProducto As String
        _usuario = Me.User.Identity.Name
        lblErrorMsg.Text = Nothing
        lblUbicaDescE.Text = _CoordenadasUbicacion()
        'Si el control de errores esta en nothing es que la clase no hubo problemas
        If lblErrorMsg.Text = Nothing Then

            BodegaValor = CLng(Variables.ObtieneValor(_usuario, "IDBodega"))
            'Obteniendo la ubicacion
            UbicacionValor = CLng(Variables.ObtieneValor(_usuario, "IDUbicacion"))

            Cia = CLng(Variables.ObtieneValor(_usuario, "IDCompania"))

            ProductoValor = Trim(Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
            desProducto = Trim(Variables.ObtieneValor(Me.User.Identity.Name, "NombreProducto"))

            lblProductoIDE.Text = "Producto: " & ProductoValor
            lblProductoDescE.Text = desProducto

            PasilloSurtido.IDBodega = BodegaValor
            PasilloSurtido.IDUbicacion = UbicacionValor
            PasilloSurtido.IDCompania = Cia
            PasilloSurtido.IDProducto = ProductoValor

            PasilloSurtido.SeleccionaProceso()

            If PasilloSurtido.Err = False Then
                lblIDTipoReposicion.Text = "Tipo Reposicion: " & PasilloSurtido.IDTipoReposicion.ToString
                lblTipoReposicion.Text = PasilloSurtido.NombreTipoReposicion
                lblMinimo.Text = "Mínimo: " & PasilloSurtido.Minimo.ToString
                lblReordenar.Text = "Reordenar: " & PasilloSurtido.Reordenar.ToString
                lblPrioridad.Text = "Prioridad: " & PasilloSurtido.Prioridad.ToString
                lblDisponibleSurtido.Text = "Disponible Surtido: " & PasilloSurtido.DisponibleSurtido
                'Activando la pagina final, las siguientes actualizaciones seran realizadas sobre tablas (TRAN y PAR)
                Me.ActiveForm = frmEliminaPasilloSurtido
            Else
                'Se desplega el mensaje de error si es que ocurrio alguno
                lblErrorMsg.Text = PasilloSurtido.ErrorStr
                'Activando la última forma
                _ActivaForma("frmError")
            End If
        Else
            'Activando la última forma
            _ActivaForma("frmError")
        End If
        PasilloSurtido = Nothing
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' FormaActual moves to the result list only when the search found rows. On failure it stays at
    ''' frmBuscaProducto, so accepting the error returns to the search form.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProductoVista()
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variables As New VariablesRF_Class
        lblErrorMsg.Text = Nothing
        'Cargando los productos que coincidan con el criterio de búsqueda en la lista
        If _CargaProductos() Then
            'Seleccionó registros, entonces se va a la forma que contiene los productos y se deschabilita cadena de flujo
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProductoVista")
            Me.ActiveForm = frmSeleccionProductoVista
        Else
            'No seleccionó registros, entonces se activa la ultima pagina
            _ActivaForma("frmError")
        End If

        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Shows the list that _ConsultaProducto already bound; this method loads no data itself.
    ''' </summary>
    Private Sub _ActivafrmConsultaProducto()
        Dim olProductos As ObjectList = CType(PanelConsultaProducto.Content.FindControl("olProductos"), ObjectList)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variables As New VariablesRF_Class

        lblErrorMsg.Text = Nothing
        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConsultaProducto")
        Me.ActiveForm = frmConsultaProducto

    End Sub

    ''' <summary>
    ''' Does not write FormaActual; cmdBuscaProducto_Click writes it before calling this.
    ''' </summary>
    Private Sub _ActivafrmBuscaProducto()
        Dim txtNombreProducto As TextBox = CType(PanelBuscaProducto.Content.FindControl("txtNombreProducto"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        txtNombreProducto.Text = Nothing
        lblErrorMsg.Text = Nothing
        Me.ActiveForm = frmBuscaProducto

    End Sub

    Private Sub _ActivafrmPasilloSurtido()
        Dim lblUbicaDescPS As Label = CType(PanelPasilloSurtido.Content.FindControl("lblUbicaDescPS"), Label)
        Dim lblProductoIDPS As Label = CType(PanelPasilloSurtido.Content.FindControl("lblProductoIDPS"), Label)
        Dim lblProductoDescPS As Label = CType(PanelPasilloSurtido.Content.FindControl("lblProductoDescPS"), Label)
        Dim txtMinimo As TextBox = CType(PanelPasilloSurtido.Content.FindControl("txtMinimo"), TextBox)
        Dim txtReordenar As TextBox = CType(PanelPasilloSurtido.Content.FindControl("txtReordenar"), TextBox)
        Dim txtPrioridad As TextBox = CType(PanelPasilloSurtido.Content.FindControl("txtPrioridad"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variables As New VariablesRF_Class
        dim bodega as string = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        Dim Ubicacion As New Ubicacion_Class
        Dim Existe as string = Variables.ObtieneValor(Me.User.Identity.Name, "Existe")
        Ubicacion.IDBodega = bodega
        Ubicacion.IDUbicacion = Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        Ubicacion.SeleccionaProceso()
        
        ' Priority is prefilled from the location's PrioridadPS for both new and existing entries.
        ' Minimum and reorder are prefilled only when Existe is SI.
        txtPrioridad.Text = Ubicacion.PrioridadPS
        If Existe = "SI" Then
            ' Existe is SI only when _ValidaPasilloSurtido has also stored Minimo and Reordenar,
            ' so these conversions have values to read.
            txtMinimo.Text = CDbl(Variables.ObtieneValor(Me.User.Identity.Name, "Minimo"))
            txtReordenar.Text = CDbl(Variables.ObtieneValor(Me.User.Identity.Name, "Reordenar"))
        Else
            txtMinimo.Text = Nothing
            txtReordenar.Text = Nothing
        End If

        lblErrorMsg.Text = Nothing
        'Generando las leyendas de la ubicacion
        lblUbicaDescPS.Text = _CoordenadasUbicacion()
        'Si el control de errores esta en nothing es que la clase no hubo problemas
        If lblErrorMsg.Text = Nothing Then
            'Obteniendo la descripcion y el producto
            Dim ProductoValor As String = Trim(Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
            Dim desProducto As String = Trim(Variables.ObtieneValor(Me.User.Identity.Name, "NombreProducto"))

            lblProductoIDPS.Text = "Producto: " & ProductoValor
            lblProductoDescPS.Text = desProducto
            'Activando la pagina sgte, las siguientes actualizaciones seran realizadas sobre tablas (TRAN y PAR)
            If lblErrorMsg.Text = Nothing Then
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmPasilloSurtido")
                Me.ActiveForm = frmPasilloSurtido
            Else
                _ActivaForma("frmError")
            End If
        Else
            'Activando la última forma
            _ActivaForma("frmError")
        End If
        Ubicacion = Nothing
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Clears the previous product's values so that none of them carries over into the next add or
    ''' modify. This form becomes the stored FormaActual before the caption is built.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProducto()
        Dim lblUbicaDesc_SP As Label = CType(PanelSeleccionProducto.Content.FindControl("lblUbicaDesc_SP"), Label)
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim Variables As New VariablesRF_Class

        'Eliminar valores que se van a capturar nuevamente
        txtProductoID.Text = Nothing
        lblErrorMsg.Text = Nothing

        'Borrando variables
        Variables.Elimina(Me.User.Identity.Name, "IDProducto")
        Variables.Elimina(Me.User.Identity.Name, "NombreProducto")

        'Borrando posibles variables del _ValidaPasilloSurtido()
        Variables.Elimina(Me.User.Identity.Name, "IDTipoReposicion")
        Variables.Elimina(Me.User.Identity.Name, "Minimo")
        Variables.Elimina(Me.User.Identity.Name, "Reordenar")
        Variables.Elimina(Me.User.Identity.Name, "Prioridad")
        Variables.Elimina(Me.User.Identity.Name, "DisponibleSurtido")
        Variables.Elimina(Me.User.Identity.Name, "Existe")

        'Estableciendo la forma en que el proceso se quedara
        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")

        'generando las leyendas de la ubicacion
        lblUbicaDesc_SP.Text = _CoordenadasUbicacion()
        'Si el control de errores esta en nothing es que la clase no hubo problemas
        If lblErrorMsg.Text <> Nothing Then
            'Activando la última forma
            _ActivaForma("frmError")
        Else
            'Activando la siguiente forma
            Me.ActiveForm = frmSeleccionProducto
        End If
    End Sub

    ''' <summary>
    ''' Does not write FormaActual; the callers write it before activating this form.
    ''' </summary>
    Private Sub _ActivafrmSeleccionUbicacion()
        Dim txtUbicacionID As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        txtUbicacionID.Text = Nothing
        lblErrorMsg.Text = Nothing

        Me.ActiveForm = frmSeleccionUbicacion

    End Sub

    ''' <summary>
    ''' Single entry point for switching forms. Several targets also load data and write FormaActual
    ''' themselves.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSeleccionUbicacion"
                _ActivafrmSeleccionUbicacion()
            Case "frmSeleccionProducto"
                _ActivafrmSeleccionProducto()
            Case "frmPasilloSurtido"
                _ActivafrmPasilloSurtido()
            Case "frmBuscaProducto"
                _ActivafrmBuscaProducto()
            Case "frmSeleccionProductoVista"
                _ActivafrmSeleccionProductoVista()
            Case "frmConsultaProducto"
                _ActivafrmConsultaProducto()
            Case "frmEliminaPasilloSurtido"
                _ActivafrmEliminaPasilloSurtido()
            Case "frmMenu"
                'Si es menu entonces se va a la página principal (flujo)
                _MenuPrincipal()
            Case "frmError"
                Me.ActiveForm = frmError
            Case "frmNoAcceso"
                Me.ActiveForm = frmNoAcceso
            ' Any unrecognised name, including an empty or missing FormaActual, restarts at the
            ' location form.
            Case Else
                _ActivafrmSeleccionUbicacion()
        End Select
    End Sub

    ''' <summary>
    ''' Resolves the user's single warehouse, stores it as IDBodega and then syncs the role. Returns
    ''' False with a message when the query fails, when the user does not have exactly one
    ''' warehouse, or when the role cannot be recovered.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim UsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim Variables As New VariablesRF_Class
        Dim ds As DataSet
        Dim BodegaValor As Long
        ' Starts True, and each failing path clears it.
        Dim bRes As Boolean = True

        lblErrorMsg.Text = Nothing

        'Verificar el usuario con la bodega
        UsuarioBodegaCompania.IDUsuario = Me.User.Identity.Name
        'Seleccionando si el usuario tiene mas de una bodega

        ds = UsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If UsuarioBodegaCompania.Err = False Then
            ' Any row count other than one fails here, including zero.
            If ds.Tables(0).Rows.Count = 1 Then
                'Si el usuario es de una sola bodega

                'Obteniendo el id de la bodega
                BodegaValor = CLng(ds.Tables(0).Rows(0).Item("IDBodega"))
                Variables.Escribe(Me.User.Identity.Name, "IDBodega", CStr(BodegaValor))

                ' Keeps the session role and the per-user IDRol variable in step. An empty session
                ' role is reloaded from IDRol; otherwise the session value overwrites IDRol.
                If Session.Item("Rol") = Nothing Then
                    Variables.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Variables.Err = False Then
                        Session.Item("Rol") = CLng(Variables.Valor)
                    Else
                        bRes = False
                    End If
                Else
                    Variables.Escribe(me.User.Identity.Name, "IDRol", Session.Item("Rol").ToString)
                End If
                'Si no se encontraron las variables, osea se vencio la sesión, entonces que reincie el proceso
                If bRes = False Then
                    ' The role variable could not be read, as happens when the session has
                    ' expired, so the user must sign out and restart.
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                bRes = False
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario tiene permisos para mas de una bodega"
            End If
        Else
            bRes = False
            'Se desplega el error si es que hubo
            lblErrorMsg.Text = UsuarioBodegaCompania.ErrorStr
        End If

        UsuarioBodegaCompania = Nothing
        Variables = Nothing
        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If
        Return bRes
    End Function

    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim Seguridad As New Seguridad_Class
        Dim lblMsgAcceso As Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
        Dim Variables As New VariablesRF_Class
        Dim bRes As Boolean = False

        ' CInt of a missing session role gives 0, so a request without Rol in session is checked
        ' against role 0.
        If Seguridad.Valida(Me.User.Identity.Name, CInt(Session.Item("Rol")), Seguridad_Class.Modulo.Inventarios, Seguridad_Class.SubModulo.TransferenciasMovimientos, Seguridad_Class.Programa.RFTransMovtos, Seguridad_Class.Permiso.Ejecuta) = False Then
            'No se tiene permiso para accesar a este modulo
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            ' The extra text tells the user the process was left unfinished. Page_Load passes
            ' True, so it does not appear on the first load.
            If InicioProceso = False Then
                'No es inicio de proceso, el agente se hechó para atrás, se le advierte de esto
                lblMsgAcceso.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Session.Item("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblMsgAcceso.Text += " porque se quedo el proceso del modulo sin terminar"
            End If
            ' PermisoModulo records the outcome for the user whether access is granted or not.
            Variables.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            Variables.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            bRes = True
        End If

        Variables = Nothing
        Return bRes
    End Function

    'Métodos públicos para activación de pantallas, aceptar/cancelar y comandos de botones
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        ' Public wrapper over _ActivaForma.
        _ActivaForma(NombreForma)
    End Sub

    ' Botones del formulario frmNoAcceso
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Se va a la página principal (flujo)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Inventario")
    End Sub

    ' Botones del formulario frmError
    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _ErrorResume()
    End Sub

    ' Botones del formulario de Elimina Pasillo Surtido
    Public Sub cmdAceptaEliminaPasilloSurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmEliminaPasilloSurtido") Then
            If _EliminaPasilloSurtido() = True Then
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

    Public Sub cmdCancelaEliminaPasilloSurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmEliminaPasilloSurtido") Then
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub


    ' Botones del formulario de Consulta de Productos
    Public Sub addCommandProductos(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        Dim olProductos As ObjectList = CType(PanelConsultaProducto.Content.FindControl("olProductos"), ObjectList)

        'Agregando commando a la lista
        If olProductos.Commands.IndexOf(cmdModifProductos.Name) = -1 Then olProductos.Commands.Add(cmdModifProductos)
        If olProductos.Commands.IndexOf(cmdElimProductos.Name) = -1 Then olProductos.Commands.Add(cmdElimProductos)
    End Sub
    ''' <summary>
    ''' The second field of the chosen item goes into the product box so that the usual product
    ''' checks apply. Both the select and the modify commands arrive as "Seleccionar". On failure
    ''' FormaActual is set back to frmSeleccionProducto, so the error form returns there.
    ''' </summary>
    Public Sub olProductos_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim Variables As New VariablesRF_Class

        Select Case e.CommandName
            Case "Seleccionar"
                'Dando el valor al txtProductoID para que se valide la existencia del producto
                txtProductoID.Text = Trim(e.ListItem(1))
                If _ValidaProducto() = True Then
                    'Si la validacion del producto es exitosa, entonces se
                    If _ValidaPasilloSurtido() = True Then
                        'Si las variables necesarias del programa de pasillo de surtido se capturaron entonces se va hacia esa forma
                        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmPasilloSurtido")
                        _ActivaForma("frmPasilloSurtido")
                    Else
                        'Si no seleccionó informacion el proceso entonces se queda en el producto que seleccionó
                        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                        _ActivaForma("frmError")
                    End If
                Else
                    Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                    _ActivaForma("frmError")
                End If
            ' Delete skips _ValidaPasilloSurtido and goes straight to confirmation; the
            ' confirmation form loads the row itself.
            Case "Eliminar"
                'Dando el valor al txtProductoID para que se validela eliminacion del producto seleccionado
                txtProductoID.Text = Trim(e.ListItem(1))
                'Entonces se va hacia la forma para eliminar el pasilo de surtido
                If _ValidaProducto() = True Then
                    'Si la validacion del producto es exitosa, entonces se desplega el registro a eliminar
                    Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmEliminaPasilloSurtido")
                    _ActivaForma("frmEliminaPasilloSurtido")
                Else
                    'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
                    Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                    _ActivaForma("frmError")
                End If
        End Select

        Variables = Nothing
    End Sub

    ' Botones del formulario de Consulta de Productos de la forma frmSeleccionProductoVista
    Public Sub addCommandProductosVista(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        Dim olProductosVista As ObjectList = CType(PanelSeleccionProductoVista.Content.FindControl("olProductosVista"), ObjectList)

        'Agregando commando a la lista
        If olProductosVista.Commands.IndexOf(cmdSelProductosVista.Name) = -1 Then olProductosVista.Commands.Add(cmdSelProductosVista)
    End Sub
    ''' <summary>
    ''' Only selection is offered from the search results. When _ValidaPasilloSurtido fails,
    ''' FormaActual stays at frmSeleccionProductoVista, and the error form returns there by running
    ''' the search again.
    ''' </summary>
    Public Sub olProductosVista_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim Variables As New VariablesRF_Class

        Select Case e.CommandName
            Case "Seleccionar"
                'Dando el valor al txtProductoID para que se valide la existencia del producto
                txtProductoID.Text = Trim(e.ListItem(1))
                If _ValidaProducto() = True Then
                    'Si la validacion del producto es exitosa, entonces se
                    If _ValidaPasilloSurtido() = True Then
                        'Si las variables necesarias del programa de pasillo de surtido se capturaron entonces se va hacia esa forma
                        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmPasilloSurtido")
                        _ActivaForma("frmPasilloSurtido")
                    Else
                        'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
                        _ActivaForma("frmError")
                    End If
                Else
                    'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
                    Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                    _ActivaForma("frmError")
                End If
        End Select

        Variables = Nothing
    End Sub

    Public Sub cmdCancelaConsultaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmConsultaProducto") Then
            'Entonces se regresa al formulario de seleccion de producto
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivaForma("frmSeleccionProducto")
        Else
            'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub

    Public Sub cmdCancelaProductosVista_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProductoVista") Then
            'Entonces se regresa al formulario de seleccion de producto
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivaForma("frmSeleccionProducto")
        Else
            'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub

    ' Botones del formulario de Busca productos
    Public Sub cmdAceptaBuscaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        'Validando la informacion de la forma
        If _ValidaForma("frmBuscaProducto") Then
            'Mandando a llamar al método que activara la siguiente pagina de selección de productos
            _ActivaForma("frmSeleccionProductoVista")
        Else
            'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
            _ActivaForma("frmError")
        End If
    End Sub

    Public Sub cmdCancelaBuscaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmBuscaProducto") Then
            'Entonces se va hacia atras, pantalla de selección de producto
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivaForma("frmSeleccionProducto")
        Else
            'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
            _ActivaForma("frmError")
        End If

        Variables = Nothing
    End Sub

    ' Botones del formulario de Pasillo Surtido
    Public Sub cmdAceptaPasilloSurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class
        Dim bTermino As Boolean = False
        'Validando la informacion de la forma
        If _ValidaForma("frmPasilloSurtido") Then
            'Validando la informacion de la forma
            If _ValidaMinimo() Then
                'Validando la informacion de la forma
                If _ValidaReordenar() Then
                    'Validando la informacion de la forma
                    If _ValidaPrioridad() Then
                        'Verificando si el pasillo de surtido existe, si existe es modificacion si no es altas
                        If Variables.ObtieneValor(Me.User.Identity.Name, "Existe") = "SI" Then
                            bTermino = _ModificaPasilloSurtido()
                        Else
                            bTermino = _AgregaPasilloSurtido()
                        End If
                        If bTermino = True Then
                            'Escribiendo la ruta en la cual se va a quedar parada la aplicación, se cambio la forde a seleccion de producto para el despliegue de productos
                            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                            _ActivaForma("frmSeleccionProducto")
                        Else
                            _ActivaForma("frmError")
                        End If
                    Else
                        'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
                        _ActivaForma("frmError")
                    End If
                Else
                    'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
                    _ActivaForma("frmError")
                End If
            Else
                'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
                _ActivaForma("frmError")
            End If
        Else
            'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
            _ActivaForma("frmError")
        End If

        Variables = Nothing
    End Sub

    Public Sub cmdCancelaPasilloSurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmPasilloSurtido") Then
            'Para cancelar el pasillo de surtido se va hacia la selección del producto, el flujo de la pantalla de producto se regresa
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivaForma("frmSeleccionProducto")
        Else
            'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
            _ActivaForma("frmError")
        End If
        Variables = Nothing
    End Sub

    ' Botones del formulario de Producto
    Public Sub cmdAceptaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        'Validando la informacion de la forma
        If _ValidaForma("frmSeleccionProducto") Then
            'Validando la informacion de la forma
            If _ValidaProducto() Then
                'Validando la informacion de la forma
                If _ValidaPasilloSurtido() Then
                    _ActivaForma("frmPasilloSurtido")
                Else
                    'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
                    _ActivaForma("frmError")
                End If
            Else
                'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
                _ActivaForma("frmError")
            End If
        Else
            'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Going back to location selection keeps the stored IDUbicacion until a new one is validated.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") Then
            'Escribiendo el campo de la siguente forma que se activara en las cadenas de flujo
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
            _ActivaForma("frmSeleccionUbicacion")
        Else
            'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
            _ActivaForma("frmError")
        End If

        Variables = Nothing
    End Sub

    Public Sub cmdBuscaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        'Validando la informacion de la forma
        If _ValidaForma("frmSeleccionProducto") Then
            'Escribiendo el campo de la siguente forma que se activara en las cadenas de flujo
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmBuscaProducto")
            _ActivaForma("frmBuscaProducto")
        Else
            'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
            _ActivaForma("frmError")
        End If

        Variables = Nothing
    End Sub
    ' Botones del formulario de Producto
    Public Sub cmdVistaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        'Validando la informacion de la forma
        If _ValidaForma("frmSeleccionProducto") Then
            'Se debe cargar la pagina con la información
            'Formar la lista de productos cuando se trata de una ubicación de tipo par
            If _ConsultaProducto() Then
                _ActivaForma("frmConsultaProducto")        
            End If
            'Si no se trae las tarimas entonces se muestra el mensaje de error y se activa la forma de error en el caso que se hubiera generado un error.
            If lblErrorMsg.Text <> Nothing Then
                _ActivaForma("frmError")
            End If
        Else
            'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
            _ActivaForma("frmError")
        End If

    End Sub

    ' Botones del formulario de Ubicaciones
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Validando la informacion de la forma
        If _ValidaForma("frmSeleccionUbicacion") Then
            'Validando la informacion de la forma
            If _ValidaUbicacion() Then
                'Si la validacion de la ubicacion salio bien entonces dara de alta a los productos	
                _ActivaForma("frmSeleccionProducto")
            Else
                'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
                _ActivaForma("frmError")
            End If
        Else
            'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Cancelling the first form leaves the process through frmMenu, which clears all of this
    ''' user's variables.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Validando la informacion de la forma
        If _ValidaForma("frmSeleccionUbicacion") Then
            'Si se cancela el proceso entonces se va al principio
            _ActivaForma("frmMenu")
        Else
            'Si se genero un error, entonces se manda a la forma que no acepta cadena de flujo
            _ActivaForma("frmError")
        End If
    End Sub


    ''' <summary>
    ''' Runs on every request. The three ObjectListCommand objects are rebuilt each time because
    ''' addCommandProductos and addCommandProductosVista add these fields to the lists whenever
    ''' commands are shown, postbacks included. The modify command is also named "Seleccionar", so
    ''' olProductos_command handles it in the select branch.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        Dim Variables As New VariablesRF_Class
        cmdSelProductosVista = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdModifProductos = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdElimProductos = New ObjectListCommand("Eliminar", "Eliminar")

        'Si es primera pasada entonces entra en el proceso
        If Me.Page.IsPostBack = False Then
            'Validando los permisos del usuario para accesar a la opción
            If _ValidaPermisos(True) Then
                'Recuperando la ultima url (aplicacion) en la que se quedó el usuario.
                Variables.SeleccionaProceso(Me.User.Identity.Name, "URL")

                ' A stored URL for another page means the user left another process unfinished, so
                ' they are sent back there.
                If Variables.Err = False And Variables.Valor <> Nothing Then
                    'Si el valor de la ultima forma es diferente quiere decir que ya no es este programa por lo que lo redireccionara
                    If Variables.Valor <> "/LORSANIX/Radio/Utilerias/ra_PasilloSurtido.aspx" Then
                        RedirectToMobilePage(Variables.Valor)
                    End If
                End If
                'Escribiendo la ultima forma que se aplicacion
                Variables.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Utilerias/ra_PasilloSurtido.aspx")

                'Recuperando la forma en la cual la aplicación se quedo antes de recibir la llamada
                Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                ' A stored FormaActual means an unfinished sequence on this page, and it is
                ' resumed. Otherwise this is a fresh start, and the warehouse must be resolved
                ' before the location form opens.
                If Variables.Err = False Then
                    'Activando la forma actual
                    _ActivaForma(Variables.Valor)
                Else
                    'Verificando la bodega a la cual esta asignado el Almacenista
                    If _UsuarioBodega() Then
                        'Si el almacenista es de una sola bodega entonces se le pregunta la ubicación
                        'Escribiendo la ruta en la cual se va a quedar parada la aplicacion
                        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                        'Activando la forma de activación de ubicaciones
                        _ActivaForma("frmSeleccionUbicacion")
                    Else
                        'Escribiendo la ruta en la cual se va a quedar parada la aplicacion
                        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmMenu")
                        'Si no se pudo obtener la bodega por que hubo un error entonces que se vaya hacia atras y mande un mensaje de error
                        _ActivaForma("frmError")
                    End If
                End If
            Else
                'Si no cuenta con permisos entonces que salga del proceso
                _ActivaForma("frmNoAcceso")
            End If
        End If
        Variables = Nothing

        'Aplicar el estilo en las formas
        AsignaEstiloRF(Me.ActiveForm)

    End Sub
    ''' <summary>
    ''' Replaces the default handling of an expired mobile view state with a redirect to the timeout
    ''' page.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        'Redirecionando a la página indicada
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
