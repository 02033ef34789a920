' Records the weights for one lot (conjunto) of a receiving-document detail, prints product labels
' for them, and then runs the receiving verification using the summed weight. Page_Load reads the
' document, detail and lot from the query string and chains DocumentoIngreso, DetalleIngreso and
' Conjunto. These fill text boxes that later requests read back from view state. The weights live
' in a DataTable in Session("Pesos") keyed by (Detalle, Peso), which Aceptar, Borrar and
' InicioGrid change, while txtPesoTotal keeps a running total shown in the grid footer.
' Verification reads the configuration for the warehouse, company and receiving type, then either
' runs verification, location assignment and confirmation in sequence or redirects to the product
' verification page.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ent_RecepcionPartidaPeso
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Its single value is passed as IDTipoTarea by CargaComboConjunto and _CuentaConjunto when
    ''' they list and count the detail's lots.
    ''' </summary>
    Private Enum TipoTarea
        PorVerificarConjunto = 1
    End Enum
#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: la siguiente declaración de marcador de posición es necesaria para el Diseñador de Web Forms.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del procedimiento
    'Puede modificarse usando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Confirms the location of the selected lot for the current user and session role. On error it
    ''' shows the message and returns False, so ControlaVerificacion skips the lot recount and the
    ''' success message.
    ''' </summary>
    Private Function ConfirmaUbicacion() As Boolean
        'Confirma la ubica
        Dim mObj As New ConfirmaUbica_Class
        'Asigna la ubica
        With mObj
            .ConfirmaUbicacion( _
                ddlIDConjunto.SelectedValue.Trim, _
                User.Identity.Name, _
                Session("Rol"),
                0)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
                Return False
            Else
                Return True
            End If
        End With
    End Function
    ''' <summary>
    ''' Assigns a location to the selected lot. On failure it shows the error and returns False, so
    ''' ControlaVerificacion skips confirmation, the lot recount and the success message.
    ''' </summary>
    Private Function AsignaUbicacion() As Boolean
        'Asigna la ubica
        Dim mObj As New Ubica_Class
        'Asigna la ubica
        With mObj
            .AsignaUbicacion( _
                 ddlIDConjunto.SelectedValue.Trim, _
                 User.Identity.Name, _
                 Session("Rol"))
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
                Return False
            Else
                Return True
            End If
        End With
    End Function
    ''' <summary>
    ''' Records the verification of the selected lot using the weight sum from the session table
    ''' rather than txtPesoTotal, plus the lot data that Conjunto and DetalleIngreso loaded into the
    ''' text boxes. CInt on the box and unit counts throws if those boxes are not numeric. Declared
    ''' without a return type, so the Boolean comes back as Object and is tested that way by
    ''' ControlaVerificacion.
    ''' </summary>
    Private Function VerificaIngreso()
        'Instancia la Cls VerificaIngreso
        Dim mObj As New VerificaIngreso_Class
        With mObj
            'Inserta la verificacion del ingreso
            .VerificaIngreso(ddlIDConjunto.SelectedValue.Trim, _
            User.Identity.Name, _
            PesoTotalRegistrado(), _
            Session("Rol"), _
            "NO", _
            txtProductoID.Text.Trim, _
            txtIDEstadoCalidad.Text.Trim, _
            txtLoteFabricante.Text.Trim, _
            txtLoteProveedor.Text.Trim, _
            txtLoteInterno.Text, _
            txtFechaCaducidad.Text.Trim, _
            CInt(txtCajaXConjunto.Text), _
            CInt(txtUnidadXCaja.Text))
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
                Return False
            Else
                Return True
            End If
        End With
    End Function
    ''' <summary>
    ''' Runs verification, then optional location assignment, then optional confirmation, each only
    ''' if the one before succeeded. A failed step has already shown its own error, so nothing more
    ''' is shown. When every requested step succeeds, _CuentaConjunto refreshes the lot list and the
    ''' message names the steps done, with "Ingreso" added when txtIngreso is "SI". Example:
    ''' ubicación "SI", confirmación "NO", txtIngreso "NO" gives the verification and
    ''' location-assignment message.
    ''' </summary>
    Private Sub ControlaVerificacion(ByVal _UbicacionAutomatica As String, _
                                           ByVal _ConfirmacionAutomatica As String)
        If VerificaIngreso() Then
            ' Location steps run only when the configuration value is "SI". Any other value,
            ' including Nothing, goes straight to the recount and the plain verification message.
            If _UbicacionAutomatica = "SI" Then
                If AsignaUbicacion() Then
                    If _ConfirmacionAutomatica = "SI" Then
                        If ConfirmaUbicacion() Then
                            _CuentaConjunto()
                            If txtIngreso.Text = "SI" Then
                                Common_Class.DisplayMsg(Me, "Verificación de producto", _
                                "Ingreso, verificacion y arrastre de producto terminado con exito")
                                Exit Sub
                            Else
                                Common_Class.DisplayMsg(Me, "Verificación de producto", _
                                "Verificacion y arrastre de producto terminado con exito")
                                Exit Sub
                            End If
                        End If
                    Else
                        _CuentaConjunto()
                        If txtIngreso.Text = "SI" Then
                            Common_Class.DisplayMsg(Me, "Verificación de producto", _
                                "Ingreso, verificacion y asignacion de ubicacion de producto terminado con exito")
                            Exit Sub
                        Else
                            Common_Class.DisplayMsg(Me, "Verificación de producto", _
                                "Verificacion y asignacion de ubicacion de producto terminado con exito")
                            Exit Sub
                        End If
                    End If
                End If
            Else
                _CuentaConjunto()
                If txtIngreso.Text = "SI" Then
                    Common_Class.DisplayMsg(Me, "Verificación de producto", _
                        "Ingreso y verificacion de producto terminado con exito")
                Else
                    Common_Class.DisplayMsg(Me, "Verificación de producto", _
                          "Verificacion de producto terminado con exito")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the receiving configuration for the warehouse, company and receiving type stored by
    ''' DocumentoIngreso, and hands its flags back through the ByRef arguments. The flags are only
    ''' set on success. On failure the error is shown and the False result keeps Verificacion from
    ''' reading them.
    ''' </summary>
    Private Function ConfiguracionIngreso(ByRef _VerificacionAutomatica As String, _
                                             ByRef _VerificaEstadoCalidad As String, _
                                           ByRef _VerificaLoteFabricante As String, _
                                           ByRef _VerificaLoteProveedor As String, _
                                           ByRef _VerificaLoteInterno As String, _
                                           ByRef _VerificaArmado As String, _
                                           ByRef _VerificaProducto As String, _
                                           ByRef _VerificaFechaCaducidad As String, _
                                           ByRef _UbicacionAutomatica As String, _
                                           ByRef _ConfirmacionAutomatica As String) As Boolean
        Dim mObjConfiguracion As New ConfiguracionIngreso_Class
        With mObjConfiguracion
            .IDBodega = txtIDBodega.Text
            .IDCompania = txtIDCompania.Text
            .IDTipoIngreso = txtIDTipoIngreso.Text
            .SeleccionaProceso()
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
                Return False
            Else
                txtPorcentajeReciboAdicional.Text = .PorcentajeReciboAdicional
                _VerificacionAutomatica = .VerificacionAutomatica
                _VerificaEstadoCalidad = .VerificaEstadoCalidad
                _VerificaLoteFabricante = .VerificaLoteFabricante
                _VerificaLoteProveedor = .VerificaLoteProveedor
                _VerificaLoteInterno = .VerificaLoteInterno
                _VerificaArmado = .VerificaArmado
                _VerificaProducto = .VerificaProducto
                _VerificaFechaCaducidad = .VerificaFechaCaducidad
                _UbicacionAutomatica = .UbicacionAutomatica
                _ConfirmacionAutomatica = .ConfirmacionAutomatica
                Return True
            End If
        End With
    End Function
    ''' <summary>
    ''' Sums the Peso column of the session table and rounds to two decimals; for example, rows of
    ''' 10.25 and 7.5 give 17.75. A missing or empty table yields 0.
    ''' </summary>
    Private Function PesoTotalRegistrado() As Double
        'Suma los pesos registrados en la tabla de la sesion
        Dim _DT As DataTable = CType(Session("Pesos"), DataTable)
        Dim _Total As Double = 0
        If _DT IsNot Nothing Then
            For Each _DR As DataRow In _DT.Rows
                _Total += CDbl(_DR.Item("Peso"))
            Next
        End If
        Return Math.Round(_Total, 2)
    End Function
    Private Sub Verificacion()
        ' The sum is taken before the configuration is read because it is sent as Cantidad if the
        ' request is redirected to the verification page.
        Dim _Cantidad As Double = PesoTotalRegistrado()
        Dim _VerificacionAutomatica As String
        Dim _VerificaEstadoCalidad As String
        Dim _VerificaLoteFabricante As String
        Dim _VerificaLoteProveedor As String
        Dim _VerificaLoteInterno As String
        Dim _VerificaArmado As String
        Dim _VerificaProducto As String
        Dim _VerificaFechaCaducidad As String
        Dim _UbicacionAutomatica As String
        Dim _ConfirmacionAutomatica As String
        If ConfiguracionIngreso(_VerificacionAutomatica, _
                                        _VerificaEstadoCalidad, _
                                        _VerificaLoteFabricante, _
                                        _VerificaLoteProveedor, _
                                        _VerificaLoteInterno, _
                                        _VerificaArmado, _
                                        _VerificaProducto, _
                                        _VerificaFechaCaducidad, _
                                        _UbicacionAutomatica, _
                                        _ConfirmacionAutomatica) Then
            ' Automatic verification runs the steps directly without showing the verification
            ' form.
            If _VerificacionAutomatica = "SI" Then
                ControlaVerificacion(_UbicacionAutomatica, _ConfirmacionAutomatica)
            Else
                'Cuando la configuracion es uno de los campos muestra el formulario de verificacion (alce)
                If _VerificaEstadoCalidad = "NO" And _VerificaLoteFabricante = "NO" _
                    And _VerificaLoteProveedor = "NO" And _VerificaLoteInterno = "NO" _
                    And _VerificaArmado = "NO" And _VerificaProducto = "NO" _
                    And _VerificaFechaCaducidad = "NO" Then
                    ' With every individual check set to "NO" there is nothing for the form to
                    ' verify, so the steps run here just as with automatic verification.
                    ControlaVerificacion(_UbicacionAutomatica, _ConfirmacionAutomatica)
                Else
                    ' Any check left on sends the user to the verification page with the document,
                    ' detail, lot, summed weight, Preverificacion=NO, Regreso=SI and the Ingreso
                    ' flag. Response.Redirect ends this request, and CLng on the detail text
                    ' throws if it is not numeric.
                    Response.Redirect("/LORSANIX/Entradas/ent_VerificaProducto.aspx" & _
                    "?IDDocto=" & Trim(txtDocto.Text) & _
                    "&IDDetalleIngreso=" & CLng(txtIDDetalleIngreso.Text) & _
                    "&IDConjunto=" & Trim(ddlIDConjunto.SelectedValue) & _
                    "&Cantidad=" & _Cantidad & _
                    "&Preverificacion=NO" & _
                    "&Regreso=SI" & _
                    "&Ingreso=" & txtIngreso.Text.Trim)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks up the product's receiving configuration for the current warehouse, company and
    ''' product, and returns its label id through _IDEtiqueta. The implicit conversions of the
    ''' warehouse and company text to Long throw before the lookup if those boxes are not numeric.
    ''' </summary>
    Private Function ConfiguracionProductoIngreso(ByRef _IDEtiqueta As Integer) As Boolean
        Dim mObjProducto As New ConfiguracionProductoIngreso_Class
        Dim _IDBodega As Long = txtIDBodega.Text
        Dim _IDCompania As Long = txtIDCompania.Text
        Dim _IDProducto As String = txtProductoID.Text.Trim
        ConfiguracionProductoIngreso = False
        With mObjProducto
            .IDBodega = _IDBodega
            .IDCompania = _IDCompania
            .IDProducto = _IDProducto
            .SeleccionaProceso()
            If Not .Err Then
                ConfiguracionProductoIngreso = True
                _IDEtiqueta = .IDEtiqueta
            Else
                Common_Class.DisplayError(Me, .ErrorStr)
            End If
        End With
        mObjProducto = Nothing
    End Function
    ''' <summary>
    ''' Writes the label text to a file for the current user, using the product-type label and the
    ''' label id from the product configuration. The extension and label string come from Imprimir.
    ''' Nothing is written if the product lookup fails.
    ''' </summary>
    Private Function GeneraArchivo(ByVal _Extension As String, _
                                   ByVal _CadenaEtiqueta As String) As Boolean
        Dim mObj As New GeneraEtiqueta_Class
        Dim _Usuario As String = User.Identity.Name
        Dim _IDEtiqueta As Integer
        If ConfiguracionProductoIngreso(_IDEtiqueta) Then
            'Genera el archivo de texto
            With mObj
                .GeneraArchivo(_Usuario, _
                _IDEtiqueta, _
                GeneraEtiqueta_Class.TipoEtiqueta.Producto, _
                _Extension, _CadenaEtiqueta, 1)
                If .Err Then
                    Common_Class.DisplayError(Me, .ErrorStr)
                    Return False
                Else
                    Return True
                End If
            End With
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds the label string and file extension for one weight row through
    ''' GeneraEtiqueta_Class.Producto, from the warehouse, company, product, row number and weight.
    ''' Callers read both ByRef values afterwards and pass them to GeneraArchivo.
    ''' </summary>
    Private Function Imprimir(ByVal _Detalle As Integer, ByVal _Peso As Double, ByRef _CadenaEtiqueta As String, ByRef _Extension As String) As Boolean
        Dim mObjEtiqueta As New GeneraEtiqueta_Class
        Dim _IDBodega As Long = txtIDBodega.Text
        Dim _IDCompania As Long = txtIDCompania.Text
        Dim _Producto As String = txtProductoID.Text.Trim
        'Obtiene la cadena de la etiqueta
        With mObjEtiqueta
            .Producto(_IDBodega, _
            _IDCompania, _
            _Producto, _
            _CadenaEtiqueta, _
            _Detalle, _
            _Peso, _
            _Extension)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
                Return False
            Else
                Return True
            End If
        End With
    End Function
    ''' <summary>
    ''' Builds the empty weights table with Detalle (Int32) and Peso (Double) as a two-column
    ''' primary key. The key lets Borrar call Rows.Find with both values, and it rejects a second
    ''' row with the same Detalle and Peso pair.
    ''' </summary>
    Private Function CreaTabla() As DataTable
        Dim _DC As DataColumn 'Almacena una columna
        Dim _PK As DataColumn() = New DataColumn(1) {}
        Dim _DTPesos As New DataTable

        'Crea la columna detalle
        _DC = New DataColumn("Detalle", GetType(System.Int32))
        _DTPesos.Columns.Add(_DC)
        _PK(0) = _DC

        'Crea la columna peso
        _DC = New DataColumn("Peso", GetType(System.Double))
        _DTPesos.Columns.Add(_DC)
        _PK(1) = _DC

        _DTPesos.PrimaryKey = _PK

        Return _DTPesos
    End Function
    ''' <summary>
    ''' Removes the row matching both the Detalle number and the weight from the session table, and
    ''' subtracts that weight from txtPesoTotal. Any exception, including a missing session table,
    ''' is caught, shown and reported as False, and the session is then left untouched.
    ''' </summary>
    Private Function Borrar(ByVal _Detalle As Integer, ByVal _Peso As Double) As Boolean
        Dim FindKey(1) As Object
        Dim _DR As DataRow
        Dim _DT As DataTable = CreaTabla()

        ' The table from CreaTabla is replaced by the session table, so the removal acts on the
        ' stored rows.
        _DT = CType(Session("Pesos"), DataTable)

        Try

            'Crea la llave primaria a buscar en el data table
            FindKey(0) = _Detalle
            FindKey(1) = _Peso
            'Encuentra el renglon a borrar
            _DR = _DT.Rows.Find(FindKey)
            'Borra el renglon (row) encontrado en el Data table
            _DT.Rows.Remove(_DR)
            'Actualiza el peso total
            txtPesoTotal.Text -= _Peso
            ' The subtraction above converts the text box value to a number and back. The result
            ' is clamped at zero; for example, a total of 5 minus 5.01 becomes 0 instead of -0.01.
            If CDbl(txtPesoTotal.Text) < 0 Then txtPesoTotal.Text = 0
            Borrar = True
            Session("Pesos") = _DT
        Catch ex As Exception
            Borrar = False
            'Despliega el error
            Common_Class.DisplayError(Me, ex.Message)
        Finally
            _DT = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Prints one label by building it and then writing the file, and reports success only when
    ''' both steps succeed.
    ''' </summary>
    Private Sub Imprime(ByVal _Detalle As Integer, ByVal _Peso As Double)
        Dim _CadenaEtiqueta As String
        Dim _Extension As String
        If Imprimir(_Detalle, _Peso, _CadenaEtiqueta, _Extension) Then
            If GeneraArchivo(_Extension, _CadenaEtiqueta) Then
                Common_Class.DisplayMsg(Me, "Recepcion de partida con peso", "Impresión completada con exito")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends a row for the weight in txtPeso to the session table, numbered one above the highest
    ''' Detalle present, and returns the number and rounded weight through the ByRef arguments for
    ''' printing. Example: rows 1, 2 and 5 give 6, and an empty table gives 1. A non-numeric weight
    ''' or a missing session table throws before any row is added, and the outer handler returns
    ''' False.
    ''' </summary>
    Private Function Aceptar(ByRef _Detalle As Integer, ByRef _Peso As Double) As Boolean
        Dim _DT As DataTable = CreaTabla()
        Dim _DR As DataRow
        Dim _Lista As DataView
        Dim _Numreg As Integer
        Try
            _DT = CType(Session("Pesos"), DataTable)
            _Numreg = 0
            ' Max over an empty table returns DBNull, which CInt cannot convert, hence the row
            ' count check.
            If _DT.Rows.Count > 0 Then _Numreg = CInt(_DT.Compute("Max(Detalle)", ""))
            _DR = _DT.NewRow()
            'Asigna valores al renglon
            _Detalle = _Numreg + 1
            ' Rounded to two decimals, for example 12.3456 becomes 12.35, which matches the
            ' rounding PesoTotalRegistrado applies to the sum.
            _Peso = Math.Round(CDbl(txtPeso.Text), 2)
            _DR.Item(0) = _Detalle
            _DR.Item(1) = _Peso
            'Agrega el renglon al data table
            _DT.Rows.Add(_DR)
            _Lista = New DataView(_DT)

            ' The total is updated before DataBind because the footer, filled in
            ' DGDatos_ItemDataBound, reads txtPesoTotal during binding.
            Try
                'Actualiza el peso total
                txtPesoTotal.Text += _Peso
                'Despliega el grid
                DGDatos.DataSource = _Lista
                DGDatos.DataBind()
                'limpia el peso
                txtPeso.Text = Nothing
                Aceptar = True
            Catch ex As Exception
                Aceptar = False
                'Despliega el error
                Common_Class.DisplayError(Me, ex.Message)
            Finally
                ' The table goes back to the session whether binding succeeded or not, so a row
                ' added before a display error is kept.
                Session("Pesos") = _DT
                _Lista = Nothing
            End Try
        Catch ex As Exception
            Aceptar = False
            'Despliega el error
            Common_Class.DisplayError(Me, ex.Message)
        Finally
            _DT = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Replaces the weights with a fresh empty table, clears the grid and sets txtSalir to "NO".
    ''' Conjunto calls it each time a lot loads, so the previous lot's weights are discarded.
    ''' </summary>
    Private Sub InicioGrid()
        Session("Pesos") = Nothing
        DGDatos.DataSource = Nothing
        DGDatos.DataBind()
        'Crea la tabla
        Dim _DT As DataTable = CreaTabla()
        'Salva el data table
        Session("Pesos") = _DT
        txtSalir.Text = "NO"
    End Sub
    ''' <summary>
    ''' Loads the selected lot's quality state, lots, box and unit counts, quantity and expiry date
    ''' into the text boxes that VerificaIngreso reads, then resets the weight grid. On error the
    ''' fields and weights are left as they were.
    ''' </summary>
    Private Sub Conjunto()
        Dim mObjConjunto As New Conjunto_Class
        'Selecciona el conjunto
        With mObjConjunto
            .IDConjunto = ddlIDConjunto.SelectedValue.Trim
            .SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                'Muestra los datos del conjunto
                txtIDEstadoCalidad.Text = .IDEstadoCalidad
                txtLoteFabricante.Text = .LoteFabricante
                txtLoteProveedor.Text = .LoteProveedor
                txtLoteInterno.Text = .LoteInterno
                txtCajaXConjunto.Text = .CajaXConjunto
                txtUnidadXCaja.Text = .UnidadXCaja
                txtCantidad.Text = .Cantidad
                txtFechaCaducidad.Text = .FechaCaducidad
                InicioGrid()
            End If
        End With
        mObjConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Loads the detail's product id and name, then the lot. The product id is used later for
    ''' labels, the product configuration and verification.
    ''' </summary>
    Private Sub DetalleIngreso()
        Dim mObj As New DetalleIngreso_Class
        'Selecciona el detalle
        With mObj
            .IDDocumentoIngreso = txtDocto.Text.Trim
            .IDDetalleIngreso = CLng(txtIDDetalleIngreso.Text)
            .SeleccionaProceso()
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                txtProductoID.Text = .IDProducto
                txtProductoDesc.Text = .NombreProducto
                Conjunto()
            End If
        End With
        'Destruye el objeto
        mObj = Nothing
    End Sub
    ''' <summary>
    ''' Starts the load chain. It stores the warehouse, company and receiving type for later
    ''' configuration and label calls, then loads the detail and the lot. Each step runs only if the
    ''' one before it reported no error.
    ''' </summary>
    Private Sub DocumentoIngreso()
        Dim mObj As New DocumentoIngreso_Class
        'Selecciona el docto de ingreso
        With mObj
            .IDDocumentoIngreso = txtDocto.Text.Trim
            .SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                txtIDBodega.Text = .IDBodega
                txtIDCompania.Text = .IDCompania
                txtIDTipoIngreso.Text = .IDTipoIngreso
                DetalleIngreso()
            End If
        End With
        'Destruye el objeto
        mObj = Nothing
    End Sub
    ''' <summary>
    ''' Fills the lot drop-down with the detail's lots of the to-verify task type, resets the
    ''' running total and reloads the document chain for the lot now selected.
    ''' </summary>
    Private Sub CargaComboConjunto()
        Dim mObjConjunto As New Conjunto_Class
        'Asigna valores a las propiedades de la case conjunto
        With mObjConjunto
            .IDDocumentoIngreso = txtDocto.Text.Trim
            .IDDetalleIngreso = CLng(txtIDDetalleIngreso.Text)
            .IDTipoTarea = TipoTarea.PorVerificarConjunto
            .CargaComboDB(Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaDetIngreso, ddlIDConjunto)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                txtPesoTotal.Text = 0
                'Selecciona información del docto de ingreso
                DocumentoIngreso()
            End If
        End With
        'Destruye el objeto
        mObjConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Counts the detail's lots of the to-verify task type. While any remain, the drop-down and lot
    ''' data are reloaded; otherwise txtSalir is set to "SI". Runs on first load when no lot is
    ''' given, and after each completed verification.
    ''' </summary>
    Private Sub _CuentaConjunto()
        'Cuenta los conjuntos por verificar
        ' y asiga la cuenta a la varible C
        Dim mObjConjunto As New Conjunto_Class
        With mObjConjunto
            .IDDocumentoIngreso = txtDocto.Text.Trim
            .IDDetalleIngreso = CLng(txtIDDetalleIngreso.Text)
            .IDTipoTarea = TipoTarea.PorVerificarConjunto
            'Cuenta los conjuntos por verificar para el detalle del ingreso
            Dim c As Double = .CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaTipoTareaDetIngreso, Conjunto_Class.TipoCuenta.CuentaPallet)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                If c > 0 Then
                    Me.CargaComboConjunto()
                Else
                    txtSalir.Text = "SI"
                End If
            End If
        End With
        'Destruye el objeto
        mObjConjunto = Nothing
    End Sub

    ''' <summary>
    ''' On postback it first calls EliminaCookie, then checks the user and session role with fixed
    ''' arguments. A failed check redirects to the invalid-access page, which ends the request.
    ''' </summary>
    Private Sub ValidaPermisos()
        'Valida que el usuario tenga acceso a esta forma
        Dim _obj As New Seguridad_Class
        If Page.IsPostBack Then
            _obj.EliminaCookie(Page)
        End If
        If Not _obj.Valida(User.Identity.Name, Session("Rol"), 1, 2, 15, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            _obj = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request before anything else. On first load, IDDocto and
    ''' Ingreso must be present in the query string because Trim is called on them, and
    ''' IDDetalleIngreso must be numeric.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not IsPostBack Then
            'Recupera la variables de la liga
            txtDocto.Text = Request.QueryString.Get("IDDocto").Trim
            txtIDDetalleIngreso.Text = CInt(Request.QueryString.Get("IDDetalleIngreso"))
            'Carga el combo con los conjuntos por verificar

            If Request.QueryString.Get("IDConjunto") = "0" Then
                Me._CuentaConjunto()
            Else
                ddlIDConjunto.Items.Clear()
                ddlIDConjunto.Items.Add(Request.QueryString.Get("IDConjunto"))
                ddlIDConjunto.SelectedIndex = 0
                txtPesoTotal.Text = 0
                Me.DocumentoIngreso()
            End If

            ' This flag decides whether the success messages in ControlaVerificacion mention the
            ' receipt.
            txtIngreso.Text = Request.QueryString.Get("Ingreso").Trim
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteProveedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteFabricante)
        End If
    End Sub

    ''' <summary>
    ''' The footer is bound after all data items exist, so Items.Count is the number of weight rows.
    ''' The total shown is txtPesoTotal, not a fresh sum of the table.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                'Pone el total de registros en el footer
                e.Item.Cells(0).Text = "Total registros:  " & DGDatos.Items.Count.ToString
                'Pone el total en el footer
                e.Item.Cells(1).Text = "Total peso:  " & txtPesoTotal.Text
        End Select
    End Sub


    ''' <summary>
    ''' Adds the weight and, when the print check box is ticked, prints a label for the new row
    ''' using the number and weight Aceptar returned.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim _Detalle As Integer
        Dim _Peso As Double
        If Aceptar(_Detalle, _Peso) Then
            If chAceptarImprimir.Checked Then
                Imprime(_Detalle, _Peso)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Deletes each checked grid row in turn, using the Detalle and weight read back from its
    ''' cells, and stops at the first failed deletion. The grid is rebound only when the last
    ''' attempted deletion succeeded, though rows removed before a failure stay removed in the
    ''' session. Assumes the last grid column holds a CheckBox as its second control. Example: with
    ''' rows 1 to 3 and rows 1 and 3 checked, both are removed and row 2 remains.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Dim _Detalle As Integer
        Dim _Peso As Double
        Dim c As Long = DGDatos.Items.Count
        Dim c2 As Long = 0
        Dim _DT As DataTable
        Dim _Lista As DataView
        Dim _SelectOne As Boolean = False
        Dim _BorraExito As Boolean = False

        'Recorre todos los elementos en el Datagrid
        For c2 = 0 To c - 1

            'Identifica cuando el checkbox esta "checkado"
            If CType(DGDatos.Items(CInt(c2)).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                'Pasa de string a integer
                _SelectOne = True
                _Detalle = CInt(DGDatos.Items(c2).Cells(0).Text)
                _Peso = CDbl(DGDatos.Items(c2).Cells(1).Text)
                _BorraExito = Borrar(_Detalle, _Peso)

                If Not _BorraExito Then
                    Exit For
                End If
            End If
        Next
        ' _SelectOne separates the case where nothing was checked, which shows a prompt, from a
        ' failed deletion, which has already shown its error.
        If _SelectOne Then
            If _BorraExito Then
                _DT = CType(Session("Pesos"), DataTable)
                _Lista = New DataView(_DT)
                Try
                    DGDatos.DataSource = _Lista
                    DGDatos.DataBind()
                Catch ex As Exception
                    'Despliega el error
                    Common_Class.DisplayError(Me, ex.Message)
                Finally
                    _DT = Nothing
                    _Lista = Nothing
                End Try
            End If
        Else
            Common_Class.DisplayMsg(Me, "Recepcion de partida con peso", "Seleccionar al menos un peso del producto")
        End If
    End Sub

    ''' <summary>
    ''' Builds a label for each checked row and stops at the first failure. GeneraArchivo is then
    ''' called once, with the label string and extension left by the last Imprimir call. Uses the
    ''' same check box position as cmdBorrar.
    ''' </summary>
    Private Sub cmdImprimir_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImprimir.ServerClick
        Dim _Detalle As Integer
        Dim _Peso As Double
        Dim c As Long = DGDatos.Items.Count
        Dim c2 As Long
        Dim _CadenaEtiqueta As String
        Dim _Extension As String
        Dim _SelectOne As Boolean = False
        Dim _ImprimeExito As Boolean = False
        'Recorre todos los elementos en el Datagrid
        For c2 = 0 To c - 1

            'Identifica cuando el checkbox esta "checkado"
            If CType(DGDatos.Items(CInt(c2)).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                'Pasa de string a integer
                _SelectOne = True
                _Detalle = CInt(DGDatos.Items(c2).Cells(0).Text)
                _Peso = CDbl(DGDatos.Items(c2).Cells(1).Text)
                _ImprimeExito = Imprimir(_Detalle, _Peso, _CadenaEtiqueta, _Extension)
                'Si no hay error imprime
                If Not _ImprimeExito Then
                    Exit For
                End If
            End If
        Next
        If _SelectOne Then
            If _ImprimeExito Then
                _ImprimeExito = GeneraArchivo(_Extension, _CadenaEtiqueta)
                'Si no hay error imprime
                If _ImprimeExito Then
                    Common_Class.DisplayMsg(Me, "Recepcion de partida con peso", _
                   "Impresión completada con exito")
                End If
            End If
        Else
            Common_Class.DisplayMsg(Me, "Recepcion de partida con peso", "Seleccionar al menos un peso del producto")
        End If
    End Sub

    ''' <summary>
    ''' Runs the configured verification path for the selected lot with the weights recorded so far.
    ''' </summary>
    Private Sub cmdVerificar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdVerificar.ServerClick
        Verificacion()
    End Sub

    ''' <summary>
    ''' Drops the weights table from the session before closing the window.
    ''' </summary>
    Private Sub cmdRegresar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRegresar.ServerClick
        Session("Pesos") = Nothing
        Common_Class.closeWindow(Me)
    End Sub

    ''' <summary>
    ''' Resets the running total and loads the newly chosen lot, which replaces the weights table
    ''' with an empty one.
    ''' </summary>
    Private Sub ddlIDConjunto_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlIDConjunto.SelectedIndexChanged
        txtPesoTotal.Text = 0
        Conjunto()
    End Sub
End Class
