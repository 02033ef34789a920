Public Class CuentaInventario_Class
    Inherits EntidadGenerica_Class

#Region "Enumeraciones"
    Public Enum TipoModificacion
        x
    End Enum

    Public Enum EstadoInventario
        PrimerConteo = 1
        SegundoConteo = 2
        TercerConteo = 3
        CuartoConteo = 4
    End Enum

    Private Enum TipoBusqueda
        IDConjunto
        IDProducto
        Producto
    End Enum

    Public Enum OpcionConsulta
        InventarioConteo1
        InventarioConteo2
        InventarioConteo3
        InventarioConteo4
    End Enum

    Public Enum OpcionCuenta
        x
    End Enum
#End Region

#Region "Atributos"
    Dim _Comando As Object
    Dim _EsTransaccion As Boolean = False

    ' atributos básicos
    Private _IDConjunto As String
    Private _NumeroConteo As Integer
    Private _IDCompania As Long
    Private _IDProducto As String
    Private _IDTipoContenedor As Integer
    Private _IDContenedor As String
    Private _IDEstadoCalidad As String
    Private _IDBodega As Long
    Private _IDUbicacion As Long
    Private _LoteFabricante As String
    Private _LoteProveedor As String
    Private _CajaXConjunto As Integer
    Private _UnidadXCaja As Double
    Private _Cantidad As Double
    Private _FechaReanalisis As Date
    Private _FechaCaducidad As Date

    Private _IDEstadoInventario As String   ' este atributo es para hacer la consulta de conteos de inventario por Estado de Ubicación
    Private _FechaFabricacion As Date
#End Region

#Region "Getter/Setter de Atributos"

    ' Getter/Setter para Comando
    Public Property Comando() As Object

        Get
            Return Me._Comando
        End Get

        Set(ByVal value As Object)
            Me._Comando = value
            _EsTransaccion = True
        End Set

    End Property

    ' atributos básicos
    Public Property IDConjunto() As String

        Get
            Return Me._IDConjunto
        End Get

        Set(ByVal value As String)
            Me._IDConjunto = value
        End Set

    End Property

    Public Property NumeroConteo() As Integer

        Get
            Return Me._NumeroConteo
        End Get

        Set(ByVal value As Integer)
            Me._NumeroConteo = value
        End Set

    End Property

    Public Property IDCompania() As Long

        Get
            Return Me._IDCompania
        End Get

        Set(ByVal value As Long)
            Me._IDCompania = value
        End Set

    End Property

    Public Property IDProducto() As String

        Get
            Return Me._IDProducto
        End Get

        Set(ByVal value As String)
            Me._IDProducto = value
        End Set

    End Property

    Public Property IDTipoContenedor() As Integer

        Get
            Return Me._IDTipoContenedor
        End Get

        Set(ByVal value As Integer)
            Me._IDTipoContenedor = value
        End Set

    End Property

    Public Property IDContenedor() As String

        Get
            Return Me._IDContenedor
        End Get

        Set(ByVal value As String)
            Me._IDContenedor = value
        End Set

    End Property

    Public Property IDEstadoCalidad() As String

        Get
            Return Me._IDEstadoCalidad
        End Get

        Set(ByVal value As String)
            Me._IDEstadoCalidad = value
        End Set

    End Property

    Public Property IDBodega() As Long

        Get
            Return Me._IDBodega
        End Get

        Set(ByVal value As Long)
            Me._IDBodega = value
        End Set

    End Property

    Public Property IDUbicacion() As Long

        Get
            Return Me._IDUbicacion
        End Get

        Set(ByVal value As Long)
            Me._IDUbicacion = value
        End Set

    End Property

    Public Property LoteFabricante() As String

        Get
            Return Me._LoteFabricante
        End Get

        Set(ByVal value As String)
            Me._LoteFabricante = value
        End Set

    End Property

    Public Property LoteProveedor() As String

        Get
            Return Me._LoteProveedor
        End Get

        Set(ByVal value As String)
            Me._LoteProveedor = value
        End Set

    End Property

    Public Property CajaXConjunto() As Integer

        Get
            Return Me._CajaXConjunto
        End Get

        Set(ByVal value As Integer)
            Me._CajaXConjunto = value
        End Set

    End Property

    Public Property UnidadXCaja() As Double

        Get
            Return Math.Round(Me._UnidadXCaja, nDECIMALES)
        End Get

        Set(ByVal value As Double)
            Me._UnidadXCaja = Math.Round(value, nDECIMALES)
        End Set

    End Property

    Public Property Cantidad() As Double

        Get
            Return Math.Round(Me._Cantidad, nDECIMALES)
        End Get

        Set(ByVal value As Double)
            Me._Cantidad = Math.Round(value, nDECIMALES)
        End Set

    End Property

    Public Property FechaReanalisis() As Date

        Get
            Return Me._FechaReanalisis
        End Get

        Set(ByVal value As Date)
            Me._FechaReanalisis = value
        End Set

    End Property


    Public Property FechaCaducidad() As Date

        Get
            Return Me._FechaCaducidad
        End Get

        Set(ByVal value As Date)
            Me._FechaCaducidad = value
        End Set

    End Property

    Public Property IDEstadoInventario() As String

        Get
            Return Me._IDEstadoInventario
        End Get

        Set(ByVal value As String)
            Me._IDEstadoInventario = value
        End Set

    End Property

    Public Property FechaFabricacion() As Date

        Get
            Return Me._FechaFabricacion
        End Get

        Set(ByVal value As Date)
            Me._FechaFabricacion = value
        End Set

    End Property

    Public ReadOnly Property NombreBodega() As String

        Get
            Return Me._NombreBodega
        End Get

    End Property

    Public ReadOnly Property NombreCompania() As String

        Get
            Return Me._NombreCompania
        End Get

    End Property

    Public ReadOnly Property NombreProducto() As String

        Get
            Return Me._NombreProducto
        End Get

    End Property

    Public ReadOnly Property NombreTipoContenedor() As String

        Get
            Return Me._NombreTipoContenedor
        End Get

    End Property

    Public ReadOnly Property NombreEstadoCalidad() As String

        Get
            Return Me._NombreEstadoCalidad
        End Get

    End Property

    Public ReadOnly Property NombreEstadoInventario() As String

        Get
            Return Me._NombreEstadoInventario
        End Get

    End Property

    ' asigna o devuelve el valor de la lista de estados de inventario en que se encuentran activas las ubicaciones
    Public Property ListaEstadoInventario() As String

        Get
            Return _ListaEstadoInventario
        End Get

        Set(ByVal value As String)
            _ListaEstadoInventario = value
        End Set

    End Property

    ' atributos básicos
    Public ReadOnly Property Existe() As Integer

        Get
            Return Me._Existe
        End Get

    End Property

    Dim _NombreBodega As String
    Dim _NombreCompania As String
    Dim _NombreProducto As String
    Dim _NombreTipoContenedor As String
    Dim _NombreEstadoCalidad As String
    Dim _NombreEstadoInventario As String
    Dim _ListaEstadoInventario As String
    Private _Existe As Integer

#End Region

#Region "Métodos Generador Automáticamente"

    ' función que inserta un objeto CuentaInventario
    Private Sub _Agrega()

        ' crea una instancia para guardar el objeto
        Dim db As Object = TipoDB("strConnSQL")

        '-------------------------------------------
        ' graba el objeto CuentaInventario
        '-------------------------------------------
        ' instrucción sql para insertar el registro graba en la tabla
        Dim strSQL As String
        strSQL = "INSERT INTO CuentaInventario(IDConjunto, NumeroConteo, IDCompania, IDProducto," & _
                 " IDTipoContenedor, IDContenedor, IDEstadoCalidad, IDBodega, IDUbicacion," & _
                 " LoteFabricante, LoteProveedor, CajaXConjunto, UnidadXCaja,Cantidad, FechaReanalisis," & _
                 " FechaCaducidad,FechaFabricacion)"
        ' toma los valores del objeto
        strSQL += " VALUES('" & Replace(Me.IDConjunto, "'", "''") & "'," & Me.NumeroConteo.ToString & "," & Me.IDCompania.ToString & ",'" & Replace(Me.IDProducto, "'", "''") & "'," & Me.IDTipoContenedor.ToString & ",'" & Replace(Me.IDContenedor, "'", "''") & "','" & Replace(Me.IDEstadoCalidad, "'", "''") & "'," & Me.IDBodega.ToString & "," & Me.IDUbicacion.ToString & ","
        strSQL += IIf(Me.LoteFabricante = Nothing, "NULL", "'" & Replace(Me.LoteFabricante, "'", "''") & "'") & ","
        strSQL += IIf(Me.LoteProveedor = Nothing, "NULL", "'" & Replace(Me.LoteProveedor, "'", "''") & "'") & ","
        strSQL += Me.CajaXConjunto.ToString & "," & Me.UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & Me.Cantidad.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL += IIf(Me.FechaReanalisis = Nothing, "NULL", FormateaFecha(Me.FechaReanalisis)) & ","
        strSQL += FormateaFecha(Me.FechaCaducidad) & ","
        strSQL += IIf(Me.FechaFabricacion = Nothing, "NULL", FormateaFecha(Me.FechaFabricacion)) & ")"
        ' determina el tipo de conexion a la base
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        ' verifica errores en la inserción de la linea en la grabación del objeto
        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

    End Sub

    ' función que elimina un objeto CuentaInventario
    Private Sub _Elimina()

        ' crea una instancia para guardar el objeto
        Dim db As Object = TipoDB("strConnSQL")

        '-------------------------------------------
        ' elimina el objeto CuentaInventario
        '-------------------------------------------
        ' instrucción sql para eliminar el registro elimina en la tabla
        Dim strSQL As String
        strSQL = "DELETE FROM CuentaInventario"
        strSQL += " WHERE IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"
        strSQL += " AND NumeroConteo = " & Me.NumeroConteo

        ' determina el tipo de conexion a la base
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        ' verifica errores en la eliminación del objeto
        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

    End Sub

    ' función que elimina CuentaInventario por la Bodega
    Private Sub _EliminaXBodega()

        ' crea una instancia para guardar el objeto
        Dim db As Object = TipoDB("strConnSQL")
        '-------------------------------------------
        ' elimina todos los objetos de conjunto de la bodega
        '-------------------------------------------

        ' instrucción sql para eliminar el registro
        Dim strSQL As String
        strSQL = "DELETE FROM CuentaInventario"
        strSQL += " WHERE IDBodega = " & Me.IDBodega.ToString

        ' determina el tipo de conexion a la base
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        ' verifica errores en la eliminación de la linea en la eliminación
        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

    End Sub

    ' función que elimina los CuentaInventario de la ubicación
    Private Sub _EliminaXUbicacion()

        ' crea una instancia para guardar el objeto
        Dim db As Object = TipoDB("strConnSQL")
        '-------------------------------------------
        ' elimina todos los objetos de CuentaInventario de la ubicación
        '-------------------------------------------

        ' instrucción sql para eliminar el registro
        Dim strSQL As String
        strSQL = "DELETE FROM CuentaInventario"
        strSQL += " WHERE IDUbicacion = " & Me.IDUbicacion.ToString
        strSQL += " AND IDBodega = " & Me.IDBodega.ToString

        ' determina el tipo de conexion a la base
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        ' verifica errores en la eliminación de la linea en la eliminación
        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

    End Sub

    ' función que modifica un objeto CuentaInventario
    Private Sub _Modifica()

        ' crea una instancia para guardar el objeto
        Dim db As Object = TipoDB("strConnSQL")

        '-------------------------------------------
        ' actualiza el objeto CuentaInventario
        '-------------------------------------------

        ' instrucción para actualizar el registro
        Dim strSQL As String
        strSQL = "UPDATE CuentaInventario"
        strSQL += " SET IDCompania = " & Me.IDCompania.ToString & ","
        strSQL += " IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "',"
        strSQL += " IDTipoContenedor = " & Me.IDTipoContenedor.ToString & ","
        strSQL += " IDContenedor = '" & Replace(Me.IDContenedor, "'", "''") & "',"
        strSQL += " IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "',"
        strSQL += " IDBodega = " & Me.IDBodega.ToString & ","
        strSQL += " IDUbicacion = " & Me.IDUbicacion.ToString & ","
        strSQL += " LoteFabricante = " & IIf(Me.LoteFabricante = Nothing, "NULL", "'" & Replace(Me.LoteFabricante, "'", "''") & "'") & ","
        strSQL += " LoteProveedor = " & IIf(Me.LoteProveedor = Nothing, "NULL", "'" & Replace(Me.LoteProveedor, "'", "''") & "'") & ","
        strSQL += " CajaXConjunto = " & Me.CajaXConjunto.ToString & ","
        strSQL += " UnidadXCaja = " & Me.UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL += " Cantidad = " & Me.Cantidad.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL += " FechaReanalisis = " & IIf(Me.FechaReanalisis = Nothing, "NULL", FormateaFecha(Me.FechaReanalisis)) & ","
        strSQL += " FechaCaducidad = " & FormateaFecha(Me.FechaCaducidad) & ","
        strSQL += " FechaFabricacion = " & IIf(Me.FechaFabricacion = Nothing, "NULL", FormateaFecha(Me.FechaFabricacion))

        strSQL += " WHERE IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"
        strSQL += " AND NumeroConteo = " & Me.NumeroConteo

        ' determina el tipo de conexion a la base
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        ' verifica errores en la actualización de la linea en la base
        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

    End Sub

#End Region

#Region "Métodos Generador de Acuerdo a Modificaciones Específicas Requeridas"

    ' función que arma la cadena de modificación para CuentaInventario dependiendo del tipo de modificación
    Private Function _CreaCadenaModificacion(ByVal TipoMod As TipoModificacion) As String

    End Function

    ' función que actualiza un objeto CuentaInventario dependiendo del tipo de modificación
    Private Sub _Modifica(ByVal TipoMod As TipoModificacion)

        ' crea una instancia para guardar el objeto
        Dim db As Object = TipoDB("strConnSQL")

        ' arma la instrucción sql
        Dim strSQL As String = _CreaCadenaModificacion(TipoMod)

        ' determina el tipo de conexion a la base
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If


        ' verifica errores en la actualización
        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

    End Sub

#End Region

#Region "Métodos Selección Automáticos"

    ' función que consulta los objetos CuentaInventario en la base de datos
    Private Function _Selecciona() As DataSet

        ' crea una instancia para guardar el objeto
        Dim db As Object = TipoDB("strConnSQL")

        ' arma la instrucción sql
        Dim strSQL As String

        strSQL = "SELECT  CI.IDConjunto, CI.NumeroConteo, CI.IDCompania, C.Nombre AS NombreCompania, CI.IDProducto, P.Nombre AS NombreProducto, CI.IDTipoContenedor, "
        strSQL += " TC.Nombre AS NombreTipoContenedor, CI.IDContenedor, CI.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, CI.IDBodega, B.Nombre AS NombreBodega, "
        strSQL += " CI.IDUbicacion, CI.LoteFabricante, CI.LoteProveedor, CI.CajaXConjunto, CI.UnidadXCaja, CI.Cantidad, CI.FechaReanalisis, CI.FechaCaducidad, "
        strSQL += " CI.FechaFabricacion"
        strSQL += " FROM CuentaInventario AS CI INNER JOIN"
        strSQL += " Compania AS C ON CI.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " Producto AS P ON CI.IDCompania = P.IDCompania AND CI.IDProducto = P.IDProducto INNER JOIN"
        strSQL += " TipoContenedor AS TC ON CI.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL += " EstadoCalidad AS EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL += " Bodega AS B ON CI.IDBodega = B.IDBodega"
        strSQL += " WHERE CI.IDBodega = " & Me.IDBodega.ToString
        strSQL += " AND CI.IDCompania = " & Me.IDCompania.ToString

        ' si no existe campo de ordenamiento
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL += " ORDER BY CI.IDConjunto,CI.NumeroConteo"
        Else
            strSQL += " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        ' carga la tabla
        Dim dsTabla As DataSet
        If _EsTransaccion Then
            dsTabla = db.SeleccionaDB(strSQL, "CuentaInventario", Comando)
        Else
            dsTabla = db.SeleccionaDB(strSQL, "CuentaInventario")
        End If


        ' verifica errores en la consulta
        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

        Return dsTabla
    End Function

    ' Inventario de Conteo para un estado de Inventario Especìfico
    Private Function _InventarioConteo(ByVal iConteo As Integer) As String

        Dim strSQLConteo As String

        strSQLConteo = "SELECT  CI.IDConjunto, CI.NumeroConteo, CI.IDCompania, C.Nombre AS NombreCompania, CI.IDProducto, P.Nombre AS NombreProducto, CI.IDTipoContenedor, "
        strSQLConteo += " TC.Nombre AS NombreTipoContenedor, CI.IDContenedor, CI.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, CI.IDBodega, B.Nombre AS NombreBodega, "
        strSQLConteo += " CI.IDUbicacion, CI.LoteFabricante, CI.LoteProveedor, CI.CajaXConjunto, CI.UnidadXCaja, CI.Cantidad, CI.FechaReanalisis, CI.FechaCaducidad, UIn.IDEstadoInventario, "
        strSQLConteo += " EI.Nombre AS NombreEstadoInventario,"

        Select Case iConteo
            Case 1
                strSQLConteo += " UIn.IDUsuario1, null IDUsuario2, null IDUsuario3, null IDUsuario4"
            Case 2
                strSQLConteo += " UIn.IDUsuario1, UIn.IDUsuario2, null IDUsuario3, null IDUsuario4"
            Case 3
                strSQLConteo += " UIn.IDUsuario1, UIn.IDUsuario2, UIn.IDUsuario3, null IDUsuario4"
            Case 4
                strSQLConteo += " UIn.IDUsuario1, UIn.IDUsuario2, UIn.IDUsuario3, UIn.IDUsuario4"
        End Select

        strSQLConteo += " ,CI.FechaFabricacion"
        strSQLConteo += " FROM CuentaInventario AS CI INNER JOIN"
        strSQLConteo += " Compania AS C ON CI.IDCompania = C.IDCompania INNER JOIN"
        strSQLConteo += " Producto AS P ON CI.IDCompania = P.IDCompania AND CI.IDProducto = P.IDProducto INNER JOIN"
        strSQLConteo += " TipoContenedor AS TC ON CI.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQLConteo += " EstadoCalidad AS EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQLConteo += " Bodega AS B ON CI.IDBodega = B.IDBodega INNER JOIN"
        strSQLConteo += " UbicacionInventario AS UIn ON CI.IDBodega = UIn.IDBodega AND CI.IDUbicacion = UIn.IDUbicacion INNER JOIN"
        strSQLConteo += " EstadoInventario AS EI ON UIn.IDEstadoInventario = EI.IDEstadoInventario"
        strSQLConteo += " WHERE CI.IDBodega = " & Me.IDBodega.ToString
        strSQLConteo += " AND CI.IDUbicacion = " & Me.IDUbicacion.ToString
        strSQLConteo += " AND CI.NumeroConteo = " & iConteo.ToString

        ' si se seleccionó al menos un Estado de Ubicaciones
        If Me.ListaEstadoInventario <> Nothing Then
            strSQLConteo += " AND UIn.IDEstadoInventario IN (" & Me.ListaEstadoInventario & ")"
        End If

        Return strSQLConteo

    End Function

    ' función que crea la instrucción sql para CuentaInventario para actualizar Ubicaciones de Inventario con ordenamiento si existe
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String

        ' arma la instrucción sql
        Dim strSQL As String

        ' crea la condicion de los objetos
        Select Case OpcionConsulta

            Case OpcionConsulta.InventarioConteo1
                ' Conteo 1
                strSQL = _InventarioConteo(1)

                ' ordenamientos
                If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
                    strSQL += " ORDER BY CI.IDConjunto, CI.NumeroConteo"
                Else
                    strSQL += " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
                End If

            Case OpcionConsulta.InventarioConteo2
                ' Conteo 2
                strSQL = _InventarioConteo(1)
                strSQL += " UNION "
                strSQL += _InventarioConteo(2)

                ' ordenamientos
                If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
                    strSQL += " ORDER BY CI.IDConjunto, CI.NumeroConteo"
                Else
                    strSQL += " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
                End If

            Case OpcionConsulta.InventarioConteo3
                ' Conteo 3
                strSQL = _InventarioConteo(1)
                strSQL += " UNION "
                strSQL += _InventarioConteo(2)
                strSQL += " UNION "
                strSQL += _InventarioConteo(3)

                ' ordenamientos
                If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
                    strSQL += " ORDER BY CI.IDConjunto, CI.NumeroConteo"
                Else
                    strSQL += " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
                End If

            Case OpcionConsulta.InventarioConteo4
                ' Conteo 4
                strSQL = _InventarioConteo(1)
                strSQL += " UNION "
                strSQL += _InventarioConteo(2)
                strSQL += " UNION "
                strSQL += _InventarioConteo(3)
                strSQL += " UNION "
                strSQL += _InventarioConteo(4)

                ' ordenamientos
                If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
                    strSQL += " ORDER BY CI.IDConjunto, CI.NumeroConteo"
                Else
                    strSQL += " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
                End If

        End Select

        ' envia la instruccion
        Return strSQL

    End Function

    ' función que consulta objetos CuentaInventario dependiendo del tipo de consulta
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet

        ' crea una instancia para guardar el objeto
        Dim db As Object = TipoDB("strConnSQL")

        ' Cadena de Join para las bodegas terceras
        Dim cadOuter As String
        cadOuter = CadenaOuter()

        ' instrucción sql
        Dim strSQL As String
        strSQL = _CreaCondicion(OpcionConsulta, cadOuter)

        ' carga la tabla
        Dim dsTabla As DataSet
        If _EsTransaccion Then
            dsTabla = db.SeleccionaDB(strSQL, "CuentaInventario", Comando)
        Else
            dsTabla = db.SeleccionaDB(strSQL, "CuentaInventario")
        End If

        ' verifica errores en la consulta
        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

        Return dsTabla
    End Function

    ' función que devuelve un objeto CuentaInventario en la base de datos
    Private Function _SeleccionaLlave() As DataSet

        ' crea una instancia para guardar el objeto
        Dim db As Object = TipoDB("strConnSQL")

        ' arma la instrucción sql
        Dim strSQL As String
        strSQL = "SELECT CI.IDConjunto, CI.NumeroConteo, CI.IDCompania, C.Nombre AS NombreCompania, CI.IDProducto, P.Nombre AS NombreProducto, CI.IDTipoContenedor, "
        strSQL += " TC.Nombre AS NombreTipoContenedor, CI.IDContenedor, CI.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, CI.IDBodega, B.Nombre AS NombreBodega, "
        strSQL += " CI.IDUbicacion, CI.LoteFabricante, CI.LoteProveedor, CI.CajaXConjunto, CI.UnidadXCaja, CI.Cantidad, CI.FechaReanalisis, CI.FechaCaducidad, "
        strSQL += " CI.FechaFabricacion"
        strSQL += " FROM CuentaInventario AS CI INNER JOIN"
        strSQL += " Compania AS C ON CI.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " Producto AS P ON CI.IDCompania = P.IDCompania AND CI.IDProducto = P.IDProducto INNER JOIN"
        strSQL += " TipoContenedor AS TC ON CI.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL += " EstadoCalidad AS EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL += " Bodega AS B ON CI.IDBodega = B.IDBodega"
        strSQL += " WHERE CI.IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"
        strSQL += " AND CI.NumeroConteo = " & Me.NumeroConteo.ToString

        ' carga la tabla
        Dim dsTabla As DataSet
        If _EsTransaccion Then
            dsTabla = db.SeleccionaDB(strSQL, "CuentaInventario", Comando)
        Else
            dsTabla = db.SeleccionaDB(strSQL, "CuentaInventario")
        End If

        ' verifica errores en la consulta
        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

        Return dsTabla
    End Function

    ' busca los Objetos de Conjunto por la Bodega
    Private Function _SeleccionaBusca() As DataSet

        ' crea una instancia para guardar el objeto
        Dim db As Object = TipoDB("strConnSQL")

        ' instrucción sql
        Dim strSQL As String
        strSQL = "SELECT  CI.IDConjunto, CI.NumeroConteo, CI.IDCompania, C.Nombre AS NombreCompania, CI.IDProducto, P.Nombre AS NombreProducto, CI.IDTipoContenedor, "
        strSQL += " TC.Nombre AS NombreTipoContenedor, CI.IDContenedor, CI.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, CI.IDBodega, B.Nombre AS NombreBodega, "
        strSQL += " CI.IDUbicacion, CI.LoteFabricante, CI.LoteProveedor, CI.CajaXConjunto, CI.UnidadXCaja, CI.Cantidad, CI.FechaReanalisis, CI.FechaCaducidad, "
        strSQL += " CI.FechaFabricacion"
        strSQL += " FROM CuentaInventario AS CI INNER JOIN"
        strSQL += " Compania AS C ON CI.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " Producto AS P ON CI.IDCompania = P.IDCompania AND CI.IDProducto = P.IDProducto INNER JOIN"
        strSQL += " TipoContenedor AS TC ON CI.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL += " EstadoCalidad AS EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL += " Bodega AS B ON CI.IDBodega = B.IDBodega"
        strSQL += " WHERE CI.IDBodega = " & Me.IDBodega.ToString
        strSQL += " AND CI.IDCompania = " & Me.IDCompania.ToString

        ' si no existe campo de ordenamiento
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL += " ORDER BY CI.IDConjunto,CI.NumeroConteo"
        Else
            strSQL += " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        ' carga la tabla
        Dim dsTabla As DataSet
        If _EsTransaccion Then
            dsTabla = db.SeleccionaDB(strSQL, "CuentaInventario", Comando)
        Else
            dsTabla = db.SeleccionaDB(strSQL, "CuentaInventario")
        End If


        ' verifica errores en la consulta
        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

        Return dsTabla

    End Function

    ' devuelve el valor de una consulta selecciona
    Private Sub _SeleccionaProceso()

        ' crea la tabla
        Dim dsTabla As DataSet
        Dim dtCuentaInventario As DataTable

        ' lee el objeto
        dsTabla = _SeleccionaLlave()

        ' verifica si se generar error
        If Not Me._Err Then
            ' si no se generó error
            dtCuentaInventario = dsTabla.Tables(0)

            ' si se devolvió un registro
            If dtCuentaInventario.Rows.Count > 0 Then

                ' toma los datos del registro
                Me.IDConjunto = dtCuentaInventario.Rows(0).Item("IDConjunto")
                Me.NumeroConteo = dtCuentaInventario.Rows(0).Item("NumeroConteo")
                Me.IDCompania = dtCuentaInventario.Rows(0).Item("IDCompania")
                ' Nombres sin setter
                Me._NombreBodega = dtCuentaInventario.Rows(0).Item("NombreBodega")
                Me.IDProducto = dtCuentaInventario.Rows(0).Item("IDProducto")
                ' Nombres sin setter
                Me._NombreProducto = dtCuentaInventario.Rows(0).Item("NombreProducto")
                Me.IDTipoContenedor = dtCuentaInventario.Rows(0).Item("IDTipoContenedor")
                ' Nombres sin setter
                Me._NombreTipoContenedor = dtCuentaInventario.Rows(0).Item("NombreTipoContenedor")
                Me.IDContenedor = dtCuentaInventario.Rows(0).Item("IDContenedor")
                Me.IDEstadoCalidad = dtCuentaInventario.Rows(0).Item("IDEstadoCalidad")
                ' Nombres sin setter
                Me._NombreEstadoCalidad = dtCuentaInventario.Rows(0).Item("NombreEstadoCalidad")
                Me.IDBodega = dtCuentaInventario.Rows(0).Item("IDBodega")
                ' Nombres sin setter
                Me._NombreCompania = dtCuentaInventario.Rows(0).Item("NombreCompania")
                ' contabiliza si el valor es nulo
                Me.IDUbicacion = IIf(dtCuentaInventario.Rows(0).IsNull("IDUbicacion"), Nothing, dtCuentaInventario.Rows(0).Item("IDUbicacion"))
                Me.LoteFabricante = IIf(dtCuentaInventario.Rows(0).IsNull("LoteFabricante"), Nothing, dtCuentaInventario.Rows(0).Item("LoteFabricante"))
                Me.LoteProveedor = IIf(dtCuentaInventario.Rows(0).IsNull("LoteProveedor"), Nothing, dtCuentaInventario.Rows(0).Item("LoteProveedor"))
                Me.CajaXConjunto = dtCuentaInventario.Rows(0).Item("CajaXConjunto")
                Me.UnidadXCaja = dtCuentaInventario.Rows(0).Item("UnidadXCaja")
                Me.Cantidad = dtCuentaInventario.Rows(0).Item("Cantidad")
                ' contabiliza si el valor es nulo
                Me.FechaReanalisis = IIf(dtCuentaInventario.Rows(0).IsNull("FechaReanalisis"), Nothing, dtCuentaInventario.Rows(0).Item("FechaReanalisis"))
                Me.FechaCaducidad = dtCuentaInventario.Rows(0).Item("FechaCaducidad")
                Me.FechaFabricacion = IIf(dtCuentaInventario.Rows(0).IsNull("FechaFabricacion"), Nothing, dtCuentaInventario.Rows(0).Item("FechaFabricacion"))
                ' marca que existe el objeto
                Me._Existe = 2
            Else
                ' deja indicado que el registro no existe y envia el error
                Me._Existe = 1
                Me._Err = True
                Me._ErrorStr = "Falta información en la entidad CuentaInventario para el IDConjunto,NumeroConteo " & Me.IDConjunto & Me.NumeroConteo.ToString
            End If

        Else
            ' si se genero error 
            Me._Existe = -1

        End If
        ' libera la memoria
        If dsTabla IsNot Nothing Then
            dsTabla.Dispose()
            dsTabla = Nothing
        End If

        If dtCuentaInventario IsNot Nothing Then
            dtCuentaInventario.Dispose()
            dtCuentaInventario = Nothing
        End If

    End Sub

    ' búsqueda general
    Private Function _SeleccionaBuscaGeneral() As DataSet

        ' crea una instancia para guardar el objeto
        Dim db As Object = TipoDB("strConnSQL")

        ' Cadena de Join para las bodegas terceras
        Dim cadOuter As String
        cadOuter = CadenaOuter()

        ' instrucción sql
        Dim strSQL As String
        strSQL = "SELECT  CI.IDConjunto, CI.NumeroConteo, CI.IDCompania, C.Nombre AS NombreCompania, CI.IDProducto, P.Nombre AS NombreProducto, CI.IDTipoContenedor, "
        strSQL += " TC.Nombre AS NombreTipoContenedor, CI.IDContenedor, CI.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, CI.IDBodega, B.Nombre AS NombreBodega, "
        strSQL += " CI.IDUbicacion, CI.LoteFabricante, CI.LoteProveedor, CI.CajaXConjunto, CI.UnidadXCaja, CI.Cantidad, CI.FechaReanalisis, CI.FechaCaducidad, "
        strSQL += " CI.FechaFabricacion"
        strSQL += " FROM CuentaInventario AS CI INNER JOIN"
        strSQL += " Compania AS C ON CI.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " Producto AS P ON CI.IDCompania = P.IDCompania AND CI.IDProducto = P.IDProducto INNER JOIN"
        strSQL += " TipoContenedor AS TC ON CI.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL += " EstadoCalidad AS EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL += " Bodega AS B ON CI.IDBodega = B.IDBodega"
        strSQL += " WHERE CI.IDBodega = " & Me.IDBodega.ToString
        strSQL += " AND CI.IDCompania = " & Me.IDCompania.ToString

        ' busca el conjumto
        If Me.IDConjunto <> Nothing Then
            strSQL += " AND CI.IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"
        End If

        ' busca al producto
        If Me.IDProducto <> Nothing Then
            strSQL += " AND CI.IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
        End If

        ' busca la ubicación
        If Me.IDUbicacion <> Nothing Then
            strSQL += " AND CI.IDUbicacion = " & Me.IDUbicacion.ToString
        End If

        ' busca el estado de calidad
        If Me.IDEstadoCalidad <> Nothing Then
            strSQL += " AND CI.IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "'"
        End If

        ' si no existe campo de ordenamiento
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL += " ORDER BY CI.IDConjunto,CI.NumeroConteo"
        Else
            strSQL += " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        ' carga la tabla
        Dim dsTabla As DataSet
        If _EsTransaccion Then
            dsTabla = db.SeleccionaDB(strSQL, "CuentaInventario", Comando)
        Else
            dsTabla = db.SeleccionaDB(strSQL, "CuentaInventario")
        End If


        ' verifica errores en la consulta
        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

        Return dsTabla

    End Function

#End Region

#Region "Métodos Combos"

    ' prepara el combo box del formulario
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        ' carga el valor del item
        Select Case Seleccion
            Case TipoBusqueda.IDConjunto
                _ComboSeleccion = "IDConjunto"

            Case TipoBusqueda.IDProducto
                _ComboSeleccion = "IDProducto"

            Case TipoBusqueda.Producto
                _ComboSeleccion = "Producto"

        End Select

    End Function

#End Region

#Region "Métodos Personalizados"

    ' función que inicializa los valores del objeto CuentaInventario
    Private Sub _Reinicia()

        '-------------------------------------------
        ' difiere de los valores de la entidad para 
        ' objeto CuentaInventario
        '-------------------------------------------

        Me.IDConjunto = Nothing
        Me.NumeroConteo = Nothing
        Me.IDBodega = Nothing
        Me.IDCompania = Nothing
        Me.IDTipoContenedor = Nothing
        Me.IDContenedor = Nothing
        Me.IDEstadoCalidad = Nothing
        Me.IDProducto = Nothing
        Me.IDUbicacion = Nothing
        Me.LoteFabricante = Nothing
        Me.LoteProveedor = Nothing
        Me.CajaXConjunto = Nothing
        Me.UnidadXCaja = Nothing
        Me.Cantidad = Nothing
        Me.FechaReanalisis = Nothing
        Me.FechaCaducidad = Nothing
        Me.FechaFabricacion = Nothing

        '-------------------------------------------
        ' restablece el error
        '-------------------------------------------

        Me._Err = False
        Me._ErrorStr = Nothing

    End Sub

#End Region

#Region "Interfase pública por defecto para la clase"

    Public Sub Agrega()

        ' crea el registro
        Me._Agrega()

    End Sub

    Public Sub Elimina()

        ' elimina el registro
        Me._Elimina()

    End Sub


    Public Sub EliminaXBodega()

        ' elimina los registros CuentaInventario
        Me._EliminaXBodega()

    End Sub

    Public Sub EliminaXUbicacion()

        ' elimina los registros CuentaInventario
        Me._EliminaXUbicacion()

    End Sub

    Public Sub Modifica()

        ' actualiza el registro
        Me._Modifica()

    End Sub

    Public Sub Modifica(ByVal TipoMod As TipoModificacion)

        ' actualiza el registro
        Me._Modifica(TipoMod)

    End Sub

    Public Function Selecciona() As DataSet

        ' consulta la tabla CuentaInventario
        Return Me._Selecciona()

    End Function

    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet

        ' consulta la tabla CuentaInventario
        Return Me._Selecciona(OpcionConsulta)

    End Function

    Public Function SeleccionaLlave() As DataSet

        ' devuelve el registro de la tabla CuentaInventario
        Return Me._SeleccionaLlave()

    End Function

    Public Function SeleccionaBusca() As DataSet

        ' consulta los registros de CuentaInventario
        Return Me._SeleccionaBusca()

    End Function

    Public Sub SeleccionaProceso()

        ' llena la entidad CuentaInventario
        Me._SeleccionaProceso()

    End Sub

    ' búsqueda general
    Public Function SeleccionaBuscaGeneral() As DataSet

        ' consulta los registros de CuentaInventario
        Return Me._SeleccionaBuscaGeneral()

    End Function

#End Region

#Region "Métodos para el manejo de listas"

    ' prepara el combo box del formulario
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)

        ' llena el combo
        Me._ComboBusqueda("IDConjunto", ddlBusqueda)

    End Sub

    ' prepara el combo de selección del formulario
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String

        ' llena el combo
        Return Me._ComboSeleccion(Seleccion)

    End Function

#End Region

#Region "Métodos Personalizados Públicos"

    ' función que inicializa los valores del objeto CuentaInventario
    Public Sub Reinicia()

        Me._Reinicia()

    End Sub

#End Region

End Class
