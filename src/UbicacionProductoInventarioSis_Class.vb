''' <summary>
''' Reads and writes the UbicacionProductoInventarioSis table, which holds a quantity for each
''' warehouse, location, company and product together with inventory state, lots and expiry date.
''' Every SQL statement is built as text from the object's own properties. Callers set the key or
''' filter properties and call a public method, which forwards to a private twin. That twin builds
''' the statement, runs it through the connection object from TipoDB("strConnSQL") and copies that
''' object's Err and ErrorStr into the error fields. Assigning Comando sends every later statement
''' through that command, so several operations can share one transaction. Queries return DataSets,
''' SeleccionaProceso loads the first matching row back into the properties, and CuentaPorCondicion
''' returns a row count.
''' </summary>
Public Class UbicacionProductoInventarioSis_Class
    Inherits EntidadGenerica_Class
#Region " Variables "

    ''' <summary>
    ''' Held as Object and handed to EjecutaDB and SeleccionaDB as their extra argument; it is read
    ''' only while _EsTransaccion is True.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and becomes True the first time Comando is assigned; nothing in this class sets
    ''' it back, not even Reinicia, so the instance keeps using that command from then on.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' IDBodega, IDUbicacion, IDCompania and IDProducto together form the key that the single-row
    ''' delete, update, count and lookup statements filter on.
    ''' </summary>
    Private _IDBodega As Long
    Private _IDUbicacion As Long
    Private _IDCompania As Long
    ''' <summary>
    ''' The only string key; wherever it is placed in SQL it is quoted and passed through _CadenaSQL
    ''' first.
    ''' </summary>
    Private _IDProducto As String
    Private _IDEstadoInventario As Integer
    Private _Cantidad As Double
    Private _LoteProveedor As String
    Private _LoteFabricante As String
    ''' <summary>
    ''' The Date default, midnight of 1 January of year 1 (written #12:00:00 AM#), marks "no expiry
    ''' date": inserts and updates write Null for it, and EstadoInvPorLlave matches it with Is Null.
    ''' </summary>
    Private _FechaCaducidad As Date

    ''' <summary>
    ''' Filled only by SeleccionaProceso from the joined lookup tables and exposed through the
    ''' read-only properties below.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreProducto As String
    Private _NombreEstadoInventario As String

    ''' <summary>
    ''' Location layout values, also filled only by SeleccionaProceso from the joined Ubicacion row;
    ''' a Null column leaves 0, or Nothing for the pasillo, because IIf yields Nothing and that
    ''' converts to the field type's default.
    ''' </summary>
    Private _Capacidad As Double
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    Private _IDPasillo As String
    Private _IDLado As Integer
    Private _PosX As Integer
    Private _PosY As Integer

    ''' <summary>
    ''' Product classification values that act only as optional filters on the Producto join in the
    ''' grouped queries; 0 means no filter.
    ''' </summary>
    Private _IDTipoProducto As Integer
    Private _IDDivisionProducto As Integer
    Private _IDGrupoProducto As Integer
    Private _IDFamiliaProducto As Integer
    Private _IDLineaVenta As Integer

    Private _cajaConjunto As String
    Private _unidadCaja As String

    Private _banInventario As Boolean = False
    Dim _conjuntosCaja As String
    Dim _unidadesCaja As String

#End Region

#Region " Enumeraciones "

    Private Enum TipoBusqueda
        IDBodega
        IDCompania
    End Enum

    ''' <summary>
    ''' Chooses the UPDATE that _CreaCadenaModificacion builds: Ajusta adds to the stored quantity,
    ''' EstadoInvPorUbicacion restates every row of one location, and EstadoInvPorLlave restates
    ''' only the rows that match the key plus both lots and the expiry date.
    ''' </summary>
    Public Enum TipoModificacion
        Ajusta
        EstadoInvPorUbicacion
        EstadoInvPorLlave
    End Enum

    ''' <summary>
    ''' Selects the query that _CreaCondicion builds; each pair of Agrupado options returns the same
    ''' set of columns, with the location columns selected as Null in the product variant.
    ''' </summary>
    Public Enum OpcionConsulta
        PorUbicacionEstadoInventario
        PorUbicacionEstadoInventarioAgrupadoUbicacion
        PorUbicacionEstadoInventarioAgrupadoProducto
        DiferenciaSistemaConteoCiclico
        DiferenciaSistemaConteoCiclicoAgrupadoUbicacion
        DiferenciaSistemaConteoCiclicoAgrupadoProducto
        DiferenciaCierreConteoCiclico
    End Enum

    ''' <summary>
    ''' Selects which Count(*) statement _CreaCuentaCondicion builds for CuentaPorCondicion.
    ''' </summary>
    Public Enum OpcionCuenta
        PorLlave
        PorUbicacion
        PorUbicacionEstadoInventario
        PorEstadoInventario
    End Enum

#End Region

#Region " Propiedades "

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Any assignment, even Nothing, turns on transaction mode; every later statement then
            ' calls the overload of EjecutaDB or SeleccionaDB that also takes this command.
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Public Property IDEstadoInventario() As Integer
        Get
            Return _IDEstadoInventario
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInventario = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounded to nDECIMALES places both when stored and when read, with Math.Round's default
    ''' round-half-to-even; with nDECIMALES at 0, 2.5 becomes 2 and 3.5 becomes 4. Every SQL builder
    ''' reads this property, so the rounded value is what reaches the database.
    ''' </summary>
    Public Property Cantidad() As Double
        Get
            Return Math.Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property FechaCaducidad() As Date
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal Value As Date)
            _FechaCaducidad = Value
        End Set
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property

    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property

    Public ReadOnly Property NombreEstadoInventario() As String
        Get
            Return _NombreEstadoInventario
        End Get
    End Property

    Public ReadOnly Property IDNave() As Integer
        Get
            Return _IDNave
        End Get
    End Property
    Public ReadOnly Property IDArea() As Integer
        Get
            Return _IDArea
        End Get
    End Property
    Public ReadOnly Property IDSector() As Integer
        Get
            Return _IDSector
        End Get
    End Property
    Public ReadOnly Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
    End Property
    Public ReadOnly Property IDLado() As Integer
        Get
            Return _IDLado
        End Get
    End Property
    Public ReadOnly Property PosX() As Integer
        Get
            Return _PosX
        End Get
    End Property
    Public ReadOnly Property PosY() As Integer
        Get
            Return _PosY
        End Get
    End Property
    ''' <summary>
    ''' The Double field is returned as Integer; Visual Basic's conversion rounds half to even, so
    ''' 6.5 reads as 6 and 7.5 as 8.
    ''' </summary>
    Public ReadOnly Property Capacidad() As Integer
        Get
            Return _Capacidad
        End Get
    End Property

    Public Property IDTipoProducto() As Integer
        Get
            Return _IDTipoProducto
        End Get
        Set(ByVal Value As Integer)
            _IDTipoProducto = Value
        End Set
    End Property
    Public Property IDDivisionProducto() As Integer
        Get
            Return _IDDivisionProducto
        End Get
        Set(ByVal Value As Integer)
            _IDDivisionProducto = Value
        End Set
    End Property
    Public Property IDGrupoProducto() As Integer
        Get
            Return _IDGrupoProducto
        End Get
        Set(ByVal Value As Integer)
            _IDGrupoProducto = Value
        End Set
    End Property
    Public Property IDFamiliaProducto() As Integer
        Get
            Return _IDFamiliaProducto
        End Get
        Set(ByVal Value As Integer)
            _IDFamiliaProducto = Value
        End Set
    End Property
    Public Property IDLineaVenta() As Integer
        Get
            Return _IDLineaVenta
        End Get
        Set(ByVal Value As Integer)
            _IDLineaVenta = Value
        End Set
    End Property

    Public Property cajaConjunto() As String
        Get
            Return _cajaConjunto
        End Get
        Set(ByVal Value As String)
            _cajaConjunto = Value
        End Set
    End Property

    Public Property unidadCaja() As String
        Get
            Return _unidadCaja
        End Get
        Set(ByVal Value As String)
            _unidadCaja = Value
        End Set
    End Property

    Public Property banInventario() As Boolean
        Get
            Return _banInventario
        End Get
        Set(ByVal value As Boolean)
            _banInventario = value
        End Set
    End Property

    Public Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
    End Property

    Public Property LoteFabricante() As String
        Get
            Return _LoteFabricante
        End Get
        Set(ByVal Value As String)
            _LoteFabricante = Value
        End Set
    End Property

#End Region

#Region " Métodos Generador "
    ''' <summary>
    ''' Doubles each single quote so that the value can sit inside a quoted SQL literal: A'1 becomes
    ''' A''1. Nothing comes back as Nothing, and concatenating Nothing yields an empty string, so a
    ''' missing product code is written as ''.
    ''' </summary>
    Private Function _CadenaSQL(ByVal valor As String) As String
        If valor Is Nothing Then
            Return valor
        End If
        Return valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Inserts one row from the current properties. Numbers are written bare, the product code is
    ''' quoted, and the expiry date and each lot are written as Null when unset. In Visual Basic an
    ''' empty string compares equal to Nothing, so an empty lot is also stored as Null rather than
    ''' ''. Success or failure is reported only through the error fields copied from cnn afterwards.
    ''' </summary>
    Private Sub _Agrega()
        Dim cnn As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "INSERT INTO UbicacionProductoInventarioSis(IDBodega, IDUbicacion,"
        sSQL &= " IDCompania, IDProducto, IDEstadoInventario, Cantidad, FechaCaducidad, LoteProveedor, LoteFabricante)"
        sSQL &= " VALUES("
        sSQL &= IDBodega.ToString & ","
        sSQL &= IDUbicacion.ToString & ","
        sSQL &= IDCompania.ToString & ",'"
        sSQL &= _CadenaSQL(IDProducto) & "',"
        sSQL &= IDEstadoInventario.ToString & ","
        sSQL &= Cantidad.ToString & ","
        ' IIf evaluates both branches, so FormateaFecha also runs for the zero date and must
        ' accept it, even though its result is then discarded.
        sSQL &= IIf(FechaCaducidad = #12:00:00 AM#, "Null", FormateaFecha(FechaCaducidad)) & ", "
        sSQL &= IIf(_LoteProveedor = Nothing, "Null", "'" & _CadenaSQL(_LoteProveedor) & "'") & ", "
        sSQL &= IIf(_LoteFabricante = Nothing, "Null", "'" & _CadenaSQL(_LoteFabricante) & "'") & " "
        sSQL &= ")"

        If _EsTransaccion Then
            sSQL = cnn.EjecutaDB(sSQL, Comando)
        Else
            sSQL = cnn.EjecutaDB(sSQL)
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr

    End Sub

    ''' <summary>
    ''' Bulk insert driven by an import. It groups the rows of InventarioCiclicoImportacion in the
    ''' interface database by key and box attributes. Then, for each key that also exists in
    ''' Conjunto, it inserts the summed Conjunto quantity, grouped by expiry date and box
    ''' attributes. The quantity comes from Conjunto; the import rows only decide which keys
    ''' qualify. The state column receives the literal 10, and the lot columns are not part of the
    ''' insert list.
    ''' </summary>
    Private Sub _Agrega(ByVal bInterfaz As Boolean)
        Dim cnn As Object
        Dim sSQL As String
        Dim cadConnInterfaz As String

        cadConnInterfaz = ObtieneNombreDB("strConnInterfaz")
        ' When ObtieneNombreDB returns Nothing or an empty string, this test fails and the method
        ' records an error without touching the database.
        If cadConnInterfaz <> Nothing Then
            cnn = TipoDB("strConnSQL")

            sSQL = "INSERT INTO UbicacionProductoInventarioSis (IDBodega, IDUbicacion, IDCompania, IDProducto, Cantidad, IDEstadoInventario, FechaCaducidad, CajaXConjunto, UnidadXCaja) "
            sSQL &= " SELECT C.IDBodega, C.IDUbicacion, C.IDCompania, C.IDProducto, SUM(C.Cantidad) Cantidad, 10, C.FechaCaducidad, C.CajaXConjunto, C.UnidadXCaja"
            sSQL &= " FROM Conjunto C, ("
            sSQL &= "SELECT IDBodega, IDUbicacion, IDCompania, IDProducto, SUM(Cantidad) Cantidad, 10 IDEstadoInventario, Max(FechaCaducidad) FechaCaducidad, CajaXConjunto, UnidadXCaja"
            ' The database name is spliced in as a prefix, which gives the three-part name
            ' name..InventarioCiclicoImportacion under the default schema.
            sSQL &= " FROM " & cadConnInterfaz & "..InventarioCiclicoImportacion"
            sSQL &= " GROUP BY IDBodega, IDUbicacion, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja"
            sSQL &= ") ICI"
            sSQL &= " WHERE C.IDBodega = ICI.IDBodega"
            sSQL &= " AND C.IDUbicacion = ICI.IDUbicacion"
            sSQL &= " AND C.IDCompania = ICI.IDCompania"
            sSQL &= " AND C.IDProducto = ICI.IDProducto"
            ' Each key property narrows the insert only when it is set: 0 for a numeric key, or
            ' Nothing or empty for the product code, adds no condition. With IDBodega 4 and the
            ' rest unset, only AND C.IDBodega = 4 is appended, so every matching location and
            ' product of that warehouse is loaded.
            If IDBodega <> Nothing Then
                sSQL &= " AND C.IDBodega = " & IDBodega.ToString()
            End If
            If IDUbicacion <> Nothing Then
                sSQL &= " AND C.IDUbicacion = " & IDUbicacion.ToString()
            End If
            If IDCompania <> Nothing Then
                sSQL &= " AND C.IDCompania = " & IDCompania.ToString()
            End If
            If IDProducto <> Nothing Then
                sSQL &= " AND C.IDProducto = '" & _CadenaSQL(IDProducto) & "'"
            End If
            sSQL &= " GROUP BY C.IDBodega, C.IDUbicacion, C.IDCompania, C.IDProducto, C.FechaCaducidad, C.CajaXConjunto, C.UnidadXCaja"

            If _EsTransaccion Then
                sSQL = cnn.EjecutaDB(sSQL, Comando)
            Else
                sSQL = cnn.EjecutaDB(sSQL)
            End If

            _Err = cnn.Err
            _ErrorStr = cnn.ErrorStr
        Else
            _Err = True
            _ErrorStr = "No se puede obtener el nombre de la base de datos de la Interfaz"
        End If
    End Sub
    ''' <summary>
    ''' Deletes by the four-part key only, so every row for that warehouse, location, company and
    ''' product is removed, whatever its lots, expiry date or state.
    ''' </summary>
    Private Sub _Elimina()
        Dim cnn As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "DELETE FROM UbicacionProductoInventarioSis"
        sSQL &= " WHERE IDBodega = " & IDBodega.ToString()
        sSQL &= " AND IDUbicacion = " & IDUbicacion.ToString()
        sSQL &= " AND IDCompania = " & IDCompania.ToString()
        sSQL &= " AND IDProducto = '" & _CadenaSQL(IDProducto) & "'"

        If _EsTransaccion Then
            sSQL = cnn.EjecutaDB(sSQL, Comando)
        Else
            sSQL = cnn.EjecutaDB(sSQL)
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes every row of one location in one warehouse, across all companies, products and
    ''' states; ConsolidaInvUbicacion works on the same two keys.
    ''' </summary>
    Private Sub _EliminaXUbicacion()
        Dim cnn As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "DELETE FROM UbicacionProductoInventarioSis"
        sSQL &= " WHERE IDBodega = " & IDBodega.ToString()
        sSQL &= " AND IDUbicacion = " & IDUbicacion.ToString()

        If _EsTransaccion Then
            sSQL = cnn.EjecutaDB(sSQL, Comando)
        Else
            sSQL = cnn.EjecutaDB(sSQL)
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr

    End Sub

    ''' <summary>
    ''' Overwrites state, quantity and expiry date on every row that matches the four-part key. When
    ''' several lots share that key, they all receive the same values. An unset expiry date writes
    ''' Null.
    ''' </summary>
    Private Sub _Modifica()
        Dim cnn As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        ' llave no se modifica, solo estado inventario, cantidad y fecha de caducidad
        sSQL = "UPDATE UbicacionProductoInventarioSis"
        sSQL &= " SET IDEstadoInventario = " & IDEstadoInventario.ToString() & ","
        sSQL &= " Cantidad = " & Cantidad.ToString() & ","
        sSQL &= " FechaCaducidad = " & IIf(FechaCaducidad = #12:00:00 AM#, "Null", FormateaFecha(FechaCaducidad))
        sSQL &= " WHERE IDBodega = " & IDBodega.ToString()
        sSQL &= " AND IDUbicacion = " & IDUbicacion.ToString()
        sSQL &= " AND IDCompania = " & IDCompania.ToString()
        sSQL &= " AND IDProducto = '" & _CadenaSQL(IDProducto) & "'"

        If _EsTransaccion Then
            sSQL = cnn.EjecutaDB(sSQL, Comando)
        Else
            sSQL = cnn.EjecutaDB(sSQL)
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr

    End Sub

    ''' <summary>
    ''' Returns the UPDATE text for the chosen mode without running it; _Modifica(TipoMod) executes
    ''' it.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoMod As TipoModificacion) As String
        Dim sSQL As String = "UPDATE UbicacionProductoInventarioSis SET "

        Select Case TipoMod
            ' The property value is added to the stored quantity rather than replacing it, so a
            ' negative Cantidad takes stock out: a stored 10 with Cantidad -3 leaves 7.
            Case TipoModificacion.Ajusta
                ' ajusta la cantidad, no maneja estado inventario
                sSQL = sSQL & " Cantidad = Cantidad + " & Cantidad.ToString() & ","
                ' The expiry date is replaced, not merged: an unset FechaCaducidad writes Null
                ' over the stored date.
                sSQL &= " FechaCaducidad = " & IIf(FechaCaducidad = #12:00:00 AM#, "Null", FormateaFecha(FechaCaducidad))
                sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString()
                sSQL = sSQL & " AND IDUbicacion = " & IDUbicacion.ToString()
                sSQL = sSQL & " AND IDCompania = " & IDCompania.ToString()
                sSQL = sSQL & " AND IDProducto = '" & _CadenaSQL(IDProducto) & "'"

            ' Every company and product stored in that location receives the new state.
            Case TipoModificacion.EstadoInvPorUbicacion
                ' modifica el estado inventario de cada producto en su ubicación, cantidad se conserva
                sSQL = sSQL & " IDEstadoInventario = " & IDEstadoInventario.ToString()
                sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString()
                sSQL = sSQL & " AND IDUbicacion = " & IDUbicacion.ToString()

            Case TipoModificacion.EstadoInvPorLlave
                ' modifica el estado inventario de un producto determinado en su ubicación, cantidad se conserva
                sSQL = sSQL & " IDEstadoInventario = " & IDEstadoInventario.ToString()
                sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString()
                sSQL = sSQL & " AND IDUbicacion = " & IDUbicacion.ToString()
                sSQL = sSQL & " AND IDCompania = " & IDCompania.ToString()
                sSQL = sSQL & " AND IDProducto = '" & _CadenaSQL(IDProducto) & "'"
                ' Each lot and the expiry date are matched exactly, using Is Null when unset,
                ' because = Null never matches in SQL; this narrows the update to a single lot and
                ' date combination under the key. An empty lot string counts as unset here as
                ' well.
                sSQL &= " AND LoteFabricante " & IIf(_LoteFabricante = Nothing, " Is Null", " = '" & _CadenaSQL(_LoteFabricante) & "'")
                sSQL &= " AND LoteProveedor " & IIf(_LoteProveedor = Nothing, " Is Null", " = '" & _CadenaSQL(_LoteProveedor) & "'")
                sSQL &= " AND FechaCaducidad " & IIf(FechaCaducidad = #12:00:00 AM#, " Is Null", " = " & FormateaFecha(FechaCaducidad))

        End Select

        Return sSQL
    End Function

    ''' <summary>
    ''' One runner for all three update modes; like the other writers it goes through Comando when
    ''' transaction mode is on.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoMod As TipoModificacion)
        Dim cnn As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = _CreaCadenaModificacion(TipoMod)

        If _EsTransaccion Then
            sSQL = cnn.EjecutaDB(sSQL, Comando)
        Else
            sSQL = cnn.EjecutaDB(sSQL)
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr

    End Sub
#End Region

#Region " Proyección de Consultas "

    ''' <summary>
    ''' Lists every row of one warehouse and company, with names and location layout. Because the
    ''' joins are INNER, a row with no matching Bodega, Compania, Producto, Ubicacion or
    ''' EstadoInventario entry is dropped. IDBodega and IDCompania are always filtered, so leaving
    ''' either at 0 filters on 0. The statement is the same one _SeleccionaBusca builds.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim cnn As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "SELECT UPI.IDBodega, B.Nombre AS NombreBodega, UPI.IDUbicacion, UPI.IDCompania, C.Nombre AS NombreCompania, UPI.IDProducto, P.Nombre AS NombreProducto, "
        sSQL &= " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, UPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UPI.Cantidad, "
        sSQL &= " UPI.FechaCaducidad"
        sSQL &= " FROM UbicacionProductoInventarioSis AS UPI INNER JOIN"
        sSQL &= " Compania AS C ON UPI.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " Bodega AS B ON UPI.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Ubicacion AS U ON UPI.IDBodega = U.IDBodega AND UPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        sSQL &= " EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario"

        sSQL = sSQL & " WHERE UPI.IDBodega = " & IDBodega.ToString()
        sSQL = sSQL & " AND UPI.IDCompania = " & IDCompania.ToString()

        ' If CampoOrdena or TipoOrdena is Nothing or empty, the result is in key order; otherwise
        ' both are appended as given, for example "UPI.Cantidad" and "DESC".
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL &= " ORDER BY UPI.IDBodega,UPI.IDUbicacion,UPI.IDCompania,UPI.IDProducto"
        Else
            sSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            _Selecciona = cnn.SeleccionaDB(sSQL, "UbicacionProductoInventarioSis", Comando)
        Else
            _Selecciona = cnn.SeleccionaDB(sSQL, "UbicacionProductoInventarioSis")
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr
    End Function

    ''' <summary>
    ''' Unlike the other detail queries it does not join Ubicacion, so it returns no layout columns.
    ''' It does return the box and lot columns. IDBodega, IDUbicacion and IDEstadoInventario are all
    ''' required filters.
    ''' </summary>
    Private Function _CreaPorUbicacionEstadoInventario() As String
        'Forma la cadena de consulta para los detalles de la Ubicación y Estado de Inventario
        Dim sSQL As String

        sSQL = "SELECT UPI.IDBodega, B.Nombre AS NombreBodega, UPI.IDUbicacion, UPI.IDCompania, C.Nombre AS NombreCompania, UPI.IDProducto, P.Nombre AS NombreProducto, "
        sSQL &= " UPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UPI.Cantidad, UPI.FechaCaducidad, UPI.CajaXConjunto, UPI.UnidadXCaja, UPI.LoteProveedor, "
        sSQL &= " UPI.LoteFabricante"
        sSQL &= " FROM UbicacionProductoInventarioSis AS UPI INNER JOIN"
        sSQL &= " Bodega AS B ON UPI.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON UPI.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario"

        sSQL = sSQL & " WHERE UPI.IDBodega = " & IDBodega.ToString()
        sSQL = sSQL & " AND UPI.IDUbicacion = " & IDUbicacion.ToString()
        sSQL = sSQL & " AND UPI.IDEstadoInventario = " & IDEstadoInventario.ToString()

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL &= " ORDER BY UPI.IDCompania, UPI.IDProducto, UPI.LoteProveedor, UPI.LoteFabricante"
        Else
            sSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns the GROUP BY clause that matches the SELECT list from
    ''' _CreaProyeccionEstadoInventario for the same option; every column that is not aggregated
    ''' there must appear here or the statement fails. For any other option it returns Nothing,
    ''' which adds nothing when concatenated.
    ''' </summary>
    Private Function _CreaAgrupadoEstadoInventario(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim sSQL As String

        Select Case OpcionConsulta
            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion
                sSQL &= " GROUP BY UPI.IDBodega, B.Nombre, UPI.IDUbicacion, "
                sSQL &= " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,"
                sSQL &= " UPI.IDCompania, C.Nombre, UPI.IDProducto, P.Nombre,"
                sSQL &= " UPI.IDEstadoInventario, EI.Nombre, UPI.LoteProveedor, UPI.LoteFabricante"

            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto
                sSQL &= " GROUP BY UPI.IDCompania, C.Nombre, UPI.IDProducto, P.Nombre,"
                sSQL &= " UPI.IDEstadoInventario, EI.Nombre, UPI.LoteProveedor, UPI.LoteFabricante"

        End Select

        Return sSQL
    End Function

    ''' <summary>
    ''' Builds the SELECT list for the grouped system-stock query: quantities are summed and the
    ''' latest expiry date is taken per group. CantidadCC and Diferencia are the constant 0, so the
    ''' columns line up with the difference queries. In the product variant the location columns are
    ''' selected as NULL, which keeps the same column set while grouping only by company, product,
    ''' state and lots.
    ''' </summary>
    Private Function _CreaProyeccionEstadoInventario(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim sSQL As String

        Select Case OpcionConsulta
            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion
                sSQL = "SELECT UPI.IDBodega, B.Nombre AS NombreBodega, UPI.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, UPI.IDCompania, "
                sSQL &= " C.Nombre AS NombreCompania, UPI.IDProducto, P.Nombre AS NombreProducto, UPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UPI.LoteProveedor, "
                sSQL &= " UPI.LoteFabricante, SUM(UPI.Cantidad) AS CantidadSis, 0 AS CantidadCC, 0 AS Diferencia, MAX(UPI.FechaCaducidad) AS FechaCaducidad"

            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto
                sSQL = "SELECT NULL AS IDBodega, NULL AS NombreBodega, NULL AS IDUbicacion, NULL AS IDNave, NULL AS IDArea, NULL AS IDSector, NULL AS IDPasillo, NULL AS IDLado, NULL"
                sSQL &= "  AS PosX, NULL AS PosY, UPI.IDCompania, C.Nombre AS NombreCompania, UPI.IDProducto, P.Nombre AS NombreProducto, UPI.IDEstadoInventario, "
                sSQL &= " EI.Nombre AS NombreEstadoInventario, UPI.LoteProveedor, UPI.LoteFabricante, SUM(UPI.Cantidad) AS CantidadSis, 0 AS CantidadCC, 0 AS Diferencia, "
                sSQL &= " MAX(UPI.FechaCaducidad) AS FechaCaducidad"

        End Select

        Return sSQL
    End Function

    ''' <summary>
    ''' Assembles the SELECT list, joins, optional filters, GROUP BY and ORDER BY, in that order;
    ''' the SELECT and GROUP BY pieces must come from the same option or the grouped columns
    ''' disagree.
    ''' </summary>
    Private Function _CreaPorUbicacionEstadoInventarioAgrupado(ByVal OpcionConsulta As OpcionConsulta) As String
        'Forma la cadena de consulta para los detalles de la Ubicación y Estado de Inventario Agrupado por Ubicación
        Dim sSQL As String

        sSQL = _CreaProyeccionEstadoInventario(OpcionConsulta)
        sSQL &= " FROM UbicacionProductoInventarioSis AS UPI INNER JOIN"
        sSQL &= " Bodega AS B ON UPI.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Ubicacion AS U ON UPI.IDBodega = U.IDBodega AND UPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        sSQL &= " Compania AS C ON UPI.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario"

        ' The always-true condition lets each optional filter below start with AND, whichever
        ' filters end up applying.
        sSQL &= " WHERE 1 = 1"

        ' A property at its default adds no filter: 0 for numeric IDs, and Nothing or empty for
        ' the product code. With IDCompania 2 and IDTipoProducto 5 set and everything else at its
        ' default, the WHERE clause reads 1 = 1 AND UPI.IDCompania = 2 AND P.IDTipoProducto = 5.
        If IDBodega <> Nothing Then
            sSQL = sSQL & " AND UPI.IDBodega = " & IDBodega.ToString()
        End If
        If IDUbicacion <> Nothing Then
            sSQL = sSQL & " AND UPI.IDUbicacion = " & IDUbicacion.ToString()
        End If
        If IDCompania <> Nothing Then
            sSQL = sSQL & " AND UPI.IDCompania = " & IDCompania.ToString()
        End If
        If IDProducto <> Nothing Then
            sSQL = sSQL & " AND UPI.IDProducto = '" & _CadenaSQL(IDProducto) & "'"
        End If
        If IDEstadoInventario <> Nothing Then
            sSQL = sSQL & " AND UPI.IDEstadoInventario = " & IDEstadoInventario.ToString()
        End If
        If IDTipoProducto <> Nothing Then
            sSQL = sSQL & " AND P.IDTipoProducto = " & IDTipoProducto.ToString()
        End If
        If IDDivisionProducto <> Nothing Then
            sSQL = sSQL & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString()
        End If
        If IDGrupoProducto <> Nothing Then
            sSQL = sSQL & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString()
        End If
        If IDFamiliaProducto <> Nothing Then
            sSQL = sSQL & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString()
        End If
        If IDLineaVenta <> Nothing Then
            sSQL = sSQL & " AND P.IDLineaVenta = " & IDLineaVenta.ToString()
        End If

        sSQL &= _CreaAgrupadoEstadoInventario(OpcionConsulta)

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL &= " ORDER BY UPI.IDBodega, UPI.IDUbicacion, UPI.IDCompania, UPI.IDProducto"
        Else
            sSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return sSQL
    End Function

    ''' <summary>
    ''' Compares system and counted stock for one location through the view
    ''' vUbicacionProductoInventario. Diferencia is SUM(CantidadSis) minus SUM(CantidadCC): 10 in
    ''' the system and 8 counted gives 2, the opposite sign of the grouped difference query.
    ''' IDBodega and IDUbicacion are required filters; the state filter is optional.
    ''' </summary>
    Private Function _CreaDiferenciaSistemaConteoCiclico(ByVal IDTipoIngreso As String) As String
        'Forma la cadena de consulta para ver las diferencia entre el Sistema y el Conteo Ciclico
        Dim sSQL As String

        sSQL = " SELECT IDBodega, NombreBodega, IDUbicacion, " _
            & " IDCompania, NombreCompania, IDProducto, NombreProducto, " _
            & " IDEstadoInventario, NombreEstadoInventario," _
            & " LoteProveedor, LoteFabricante, FechaCaducidad, " _
            & " SUM(CantidadSis) CantidadSis,  SUM(CantidadCC) CantidadCC, " _
            & " SUM(CantidadSis) - SUM(CantidadCC) Diferencia, " _
            & " Max(FechaCaducidadSis) FechaCaducidadSis,  Max(FechaCaducidadCC) FechaCaducidadCC" _
            & " FROM vUbicacionProductoInventario"

        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString()
        sSQL = sSQL & " AND IDUbicacion = " & IDUbicacion.ToString()
        If IDEstadoInventario <> Nothing Then
            sSQL = sSQL & " AND IDEstadoInventario = " & IDEstadoInventario.ToString()
        End If

        sSQL &= " GROUP BY IDBodega, NombreBodega, IDUbicacion, " _
              & " IDCompania, NombreCompania, IDProducto, NombreProducto, " _
              & " IDEstadoInventario, NombreEstadoInventario, " _
              & " LoteProveedor, LoteFabricante, FechaCaducidad "

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL = sSQL & " ORDER BY IDBodega, IDUbicacion, IDCompania, IDProducto"
        Else
            sSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return sSQL
    End Function


    ''' <summary>
    ''' GROUP BY clause paired with _CreaProyeccionSistemaConteoCiclico for the same option; other
    ''' options return Nothing.
    ''' </summary>
    Private Function _CreaAgrupadoSistemaConteoCiclico(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim sSQL As String

        Select Case OpcionConsulta
            Case OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoUbicacion
                sSQL &= " GROUP BY UPI.IDBodega, B.Nombre, UPI.IDUbicacion, "
                sSQL &= " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,"
                sSQL &= " UPI.IDCompania, C.Nombre, UPI.IDProducto, P.Nombre,"
                sSQL &= " UPI.IDEstadoInventario, EI.Nombre, UPI.LoteProveedor, UPI.LoteFabricante"

            Case OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoProducto
                sSQL &= " GROUP BY UPI.IDCompania, C.Nombre, UPI.IDProducto, P.Nombre,"
                sSQL &= " UPI.IDEstadoInventario, EI.Nombre, UPI.LoteProveedor, UPI.LoteFabricante"

        End Select

        Return sSQL
    End Function


    ''' <summary>
    ''' Builds the SELECT list for the grouped difference query. CantidadSis and CantidadCC are
    ''' summed separately over the union built by the caller, and Diferencia sums Cantidad times
    ''' Tipo, which works out to counted minus system.
    ''' </summary>
    Private Function _CreaProyeccionSistemaConteoCiclico(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim sSQL As String

        Select Case OpcionConsulta
            Case OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoUbicacion
                sSQL = "SELECT UPI.IDBodega, B.Nombre AS NombreBodega, UPI.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, UPI.IDCompania, "
                sSQL &= " C.Nombre AS NombreCompania, UPI.IDProducto, P.Nombre AS NombreProducto, UPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UPI.LoteProveedor, "
                sSQL &= " UPI.LoteFabricante, SUM(UPI.CantidadSis) AS CantidadSis, SUM(UPI.CantidadCC) AS CantidadCC, SUM(UPI.Cantidad * UPI.Tipo) AS Diferencia, "
                sSQL &= " MAX(UPI.FechaCaducidadSis) AS FechaCaducidadSis, MAX(UPI.FechaCaducidadCC) AS FechaCaducidadCC"

            Case OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoProducto
                sSQL = "SELECT NULL AS IDBodega, NULL AS NombreBodega, NULL AS IDUbicacion, NULL AS IDNave, NULL AS IDArea, NULL AS IDSector, NULL AS IDPasillo, NULL AS IDLado, NULL"
                sSQL &= " AS PosX, NULL AS PosY, UPI.IDCompania, C.Nombre AS NombreCompania, UPI.IDProducto, P.Nombre AS NombreProducto, UPI.IDEstadoInventario, "
                sSQL &= " EI.Nombre AS NombreEstadoInventario, UPI.LoteProveedor, UPI.LoteFabricante, SUM(UPI.CantidadSis) AS CantidadSis, SUM(UPI.CantidadCC) AS CantidadCC, "
                sSQL &= " SUM(UPI.Cantidad * UPI.Tipo) AS Diferencia, MAX(UPI.FechaCaducidadSis) AS FechaCaducidadSis, MAX(UPI.FechaCaducidadCC) AS FechaCaducidadCC"

        End Select

        Return sSQL
    End Function
    'Forma la cadena de consulta para ver las diferencia entre el Sistema y el Conteo Ciclico Agrupado
    Private Function _CreaDiferenciaSistemaConteoCiclicoAgrupado(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim sSQL As String

        sSQL = _CreaProyeccionSistemaConteoCiclico(OpcionConsulta)
        ' The derived table UPI stacks two sets of rows. Rows from UbicacionProductoInventario get
        ' Tipo 1, with their quantity in CantidadCC. Rows from UbicacionProductoInventarioSis get
        ' Tipo -1, with their quantity in CantidadSis. For a key counted at 8 and stored at 10,
        ' SUM(Cantidad * Tipo) is 8 - 10 = -2. Both halves select the two date columns as empty
        ' strings.
        sSQL &= " FROM (SELECT  IDBodega, IDUbicacion, IDCompania, IDProducto, Cantidad, IDEstadoInventario, FechaCaducidad, CajaXConjunto, UnidadXCaja, LoteProveedor, "
        sSQL &= " LoteFabricante, 0 AS CantidadSis, Cantidad AS CantidadCC, 1 AS Tipo, '' AS FechaCaducidadSis, '' AS FechaCaducidadCC "
        ' UNION, unlike UNION ALL, merges rows that are equal in every selected column before they
        ' are summed; a counted row never merges with a system row because their Tipo differs.
        sSQL &= " from UbicacionProductoInventario UNION SELECT  IDBodega, IDUbicacion, IDCompania, IDProducto, Cantidad, IDEstadoInventario, FechaCaducidad, CajaXConjunto, UnidadXCaja, LoteProveedor, "
        sSQL &= " LoteFabricante, Cantidad AS CantidadSis, 0 AS CantidadCC, - 1 AS tipo, '' AS FechaCaducidadSis, '' AS FechaCaducidadCC"
        sSQL &= " FROM UbicacionProductoInventarioSis)  AS UPI INNER JOIN"
        sSQL &= " Ubicacion AS U ON UPI.IDBodega = U.IDBodega AND UPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        sSQL &= " Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " Bodega AS B ON UPI.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON UPI.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario"

        ' The same optional filters as the stock query follow; each applies only when its property
        ' is non-zero or non-empty.
        sSQL &= " WHERE 1 = 1"

        If IDBodega <> Nothing Then
            sSQL = sSQL & " AND UPI.IDBodega = " & IDBodega.ToString()
        End If
        If IDUbicacion <> Nothing Then
            sSQL = sSQL & " AND UPI.IDUbicacion = " & IDUbicacion.ToString()
        End If
        If IDCompania <> Nothing Then
            sSQL = sSQL & " AND UPI.IDCompania = " & IDCompania.ToString()
        End If
        If IDProducto <> Nothing Then
            sSQL = sSQL & " AND UPI.IDProducto = '" & _CadenaSQL(IDProducto) & "'"
        End If
        If IDEstadoInventario <> Nothing Then
            sSQL = sSQL & " AND UPI.IDEstadoInventario = " & IDEstadoInventario.ToString()
        End If
        If IDTipoProducto <> Nothing Then
            sSQL = sSQL & " AND P.IDTipoProducto = " & IDTipoProducto.ToString()
        End If
        If IDDivisionProducto <> Nothing Then
            sSQL = sSQL & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString()
        End If
        If IDGrupoProducto <> Nothing Then
            sSQL = sSQL & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString()
        End If
        If IDFamiliaProducto <> Nothing Then
            sSQL = sSQL & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString()
        End If
        If IDLineaVenta <> Nothing Then
            sSQL = sSQL & " AND P.IDLineaVenta = " & IDLineaVenta.ToString()
        End If

        sSQL &= _CreaAgrupadoSistemaConteoCiclico(OpcionConsulta)

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL &= " ORDER BY UPI.IDBodega, UPI.IDUbicacion, UPI.IDCompania, UPI.IDProducto"
        Else
            sSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return sSQL
    End Function

    ''' <summary>
    ''' For each warehouse, company, location and product, reports keys whose inventory and Conjunto
    ''' totals differ, read from the view vDiferenciaUbicacionProductoInventario. The state filter
    ''' is the literal 12, not IDEstadoInventario. HAVING drops every group whose two sums agree, so
    ''' a balanced key never appears. IDBodega and IDCompania are required.
    ''' </summary>
    Private Function _CreaDiferenciaCierreConteoCiclico() As String
        'Forma la cadena de consulta para ver las diferencia entre el Sistema y el Conteo Ciclico
        Dim sSQL As String

        sSQL = "SELECT IDBodega, NombreBodega, IDUbicacion, IDCompania, NombreCompania," _
               + " IDProducto, NombreProducto, SUM(CantidadInventario) CantidadInventario," _
               + " SUM(CantidadConjunto) CantidadConjunto," _
               + " SUM(CantidadInventario) - SUM(CantidadConjunto) Diferencia, " _
               + " Max(FechaCaducidadSis) FechaCaducidadSis,  Max(FechaCaducidadCC) FechaCaducidadCC" _
               + " FROM vDiferenciaUbicacionProductoInventario"

        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString()
        sSQL = sSQL & " AND IDCompania = " & IDCompania.ToString()
        sSQL = sSQL & " AND IDEstadoInventario = 12"

        sSQL &= " GROUP BY IDBodega, NombreBodega, IDUbicacion, IDCompania, NombreCompania," _
              + " IDProducto, NombreProducto" _
              + " HAVING(SUM(CantidadInventario) <> SUM(CantidadConjunto))"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL = sSQL & " ORDER BY IDBodega, IDUbicacion, IDCompania, IDProducto"
        Else
            sSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return sSQL
    End Function

    ' devuelve la cadena de consulta de acuerdo a la opción de consulta
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String, _
        Optional ByVal IDTipoIngreso As String = Nothing) As String
        Dim sSQL As String

        ' Sends each OpcionConsulta to its builder. The two grouped options of each family share
        ' one builder, which reads the option again to choose its SELECT and GROUP BY pieces.
        ' IDTipoIngreso is passed only to the DiferenciaSistemaConteoCiclico builder.
        Select Case OpcionConsulta
            Case OpcionConsulta.PorUbicacionEstadoInventario
                'Invoca a los métodos especificos para crear la condición
                sSQL = _CreaPorUbicacionEstadoInventario()

            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto, OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion
                'Invoca a los métodos especificos para crear la condición
                sSQL = _CreaPorUbicacionEstadoInventarioAgrupado(OpcionConsulta)

            Case OpcionConsulta.DiferenciaSistemaConteoCiclico
                sSQL = _CreaDiferenciaSistemaConteoCiclico(IDTipoIngreso)
                'Invoca a los métodos especificos para crear la condición

            Case OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoUbicacion, OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoProducto
                'Invoca a los métodos especificos para crear la condición
                sSQL = _CreaDiferenciaSistemaConteoCiclicoAgrupado(OpcionConsulta)
            Case OpcionConsulta.DiferenciaCierreConteoCiclico
                'Invoca a los métodos especificos para crear la condición
                sSQL = _CreaDiferenciaCierreConteoCiclico()
        End Select

        Return sSQL

    End Function


    ''' <summary>
    ''' Takes the option as Integer, so the public overload passes the enum's numeric value; a
    ''' number outside OpcionConsulta matches no Case in _CreaCondicion and leaves the query text
    ''' Nothing.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer, _
        Optional ByVal IDTipoIngreso As String = Nothing) As DataSet
        Dim cnn As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        ' invoca a la formadora de cadena de consulta
        sSQL = _CreaCondicion(OpcionConsulta, CadenaOuter, IDTipoIngreso)

        If _EsTransaccion Then
            _Selecciona = cnn.SeleccionaDB(sSQL, "UbicacionProductoInventarioSis", Comando)
        Else
            _Selecciona = cnn.SeleccionaDB(sSQL, "UbicacionProductoInventarioSis")
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr

    End Function

    ''' <summary>
    ''' Fetches the rows for the full four-part key, with names and location layout. More than one
    ''' row comes back when lots or expiry dates differ under that key, and SeleccionaProceso uses
    ''' only the first. No ORDER BY is added, so the database decides which row comes first.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim cnn As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "SELECT UPI.IDBodega, B.Nombre AS NombreBodega, UPI.IDUbicacion, UPI.IDCompania, C.Nombre AS NombreCompania, UPI.IDProducto, P.Nombre AS NombreProducto, "
        sSQL &= " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, UPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UPI.Cantidad, "
        sSQL &= " UPI.FechaCaducidad"
        sSQL &= " FROM UbicacionProductoInventarioSis AS UPI INNER JOIN"
        sSQL &= " Compania AS C ON UPI.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " Bodega AS B ON UPI.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Ubicacion AS U ON UPI.IDBodega = U.IDBodega AND UPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        sSQL &= " EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario"

        sSQL = sSQL & " WHERE UPI.IDBodega = " & IDBodega.ToString()
        sSQL = sSQL & " AND UPI.IDUbicacion = " & IDUbicacion.ToString()
        sSQL = sSQL & " AND UPI.IDCompania = " & IDCompania.ToString()
        sSQL = sSQL & " AND UPI.IDProducto = '" & _CadenaSQL(IDProducto) & "'"

        If _EsTransaccion Then
            _SeleccionaLlave = cnn.SeleccionaDB(sSQL, "UbicacionProductoInventarioSis", Comando)
        Else
            _SeleccionaLlave = cnn.SeleccionaDB(sSQL, "UbicacionProductoInventarioSis")
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr

    End Function

    ''' <summary>
    ''' Requires IDBodega and IDCompania, and applies the same ordering rule as the other queries.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim cnn As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "SELECT UPI.IDBodega, B.Nombre AS NombreBodega, UPI.IDUbicacion, UPI.IDCompania, C.Nombre AS NombreCompania, UPI.IDProducto, P.Nombre AS NombreProducto, "
        sSQL &= " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, UPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UPI.Cantidad, "
        sSQL &= " UPI.FechaCaducidad"
        sSQL &= " FROM UbicacionProductoInventarioSis AS UPI INNER JOIN"
        sSQL &= " Compania AS C ON UPI.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " Bodega AS B ON UPI.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Ubicacion AS U ON UPI.IDBodega = U.IDBodega AND UPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        sSQL &= " EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario"

        sSQL = sSQL & " WHERE UPI.IDBodega = " & IDBodega.ToString()
        sSQL = sSQL & " AND UPI.IDCompania = " & IDCompania.ToString()

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL &= " ORDER BY UPI.IDBodega,UPI.IDUbicacion,UPI.IDCompania,UPI.IDProducto"
        Else
            sSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            _SeleccionaBusca = cnn.SeleccionaDB(sSQL, "UbicacionProductoInventarioSis", Comando)
        Else
            _SeleccionaBusca = cnn.SeleccionaDB(sSQL, "UbicacionProductoInventarioSis")
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr
    End Function
    ''' <summary>
    ''' Loads the first row for the current key into the properties and into the read-only name and
    ''' layout fields. Nullable columns go through IIf with Nothing, which leaves 0, Nothing or the
    ''' zero date, so a Null FechaCaducidad becomes the sentinel that later writes Null again. When
    ''' no row matches, the error fields are set with the key in the message, and the properties
    ''' keep the values that were searched for.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim ds As DataSet = _SeleccionaLlave()
        Dim dt As DataTable

        If Not _Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                IDBodega = dt.Rows(0)("IDBodega")
                _NombreBodega = dt.Rows(0)("NombreBodega")
                IDUbicacion = IIf(dt.Rows(0).IsNull("IDUbicacion"), Nothing, dt.Rows(0)("IDUbicacion"))
                IDCompania = dt.Rows(0)("IDCompania")
                _NombreCompania = dt.Rows(0)("NombreCompania")
                IDProducto = dt.Rows(0)("IDProducto")
                _NombreProducto = dt.Rows(0)("NombreProducto")

                _IDNave = IIf(dt.Rows(0).IsNull("IDNave"), Nothing, dt.Rows(0)("IDNave"))
                _IDArea = IIf(dt.Rows(0).IsNull("IDArea"), Nothing, dt.Rows(0)("IDArea"))
                _IDSector = IIf(dt.Rows(0).IsNull("IDSector"), Nothing, dt.Rows(0)("IDSector"))
                _IDPasillo = IIf(dt.Rows(0).IsNull("IDPasillo"), Nothing, dt.Rows(0)("IDPasillo"))
                _IDLado = IIf(dt.Rows(0).IsNull("IDLado"), Nothing, dt.Rows(0)("IDLado"))
                _PosX = IIf(dt.Rows(0).IsNull("PosX"), Nothing, dt.Rows(0)("PosX"))
                _PosY = IIf(dt.Rows(0).IsNull("PosY"), Nothing, dt.Rows(0)("PosY"))
                _Capacidad = IIf(dt.Rows(0).IsNull("Capacidad"), Nothing, dt.Rows(0)("Capacidad"))

                IDEstadoInventario = dt.Rows(0)("IDEstadoInventario")
                _NombreEstadoInventario = dt.Rows(0)("NombreEstadoInventario")
                ' Assigning through the Cantidad property rounds the loaded quantity to nDECIMALES
                ' places.
                Cantidad = dt.Rows(0)("Cantidad")
                FechaCaducidad = IIf(dt.Rows(0).IsNull("FechaCaducidad"), Nothing, dt.Rows(0)("FechaCaducidad"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad UbicacionProductoInventarioSis "
                _ErrorStr &= " para el IDBodega,IDUbicacion,IDCompania,IDProducto "
                _ErrorStr &= IDBodega.ToString() & "," _
                    & IDUbicacion.ToString() & "," _
                    & IDCompania.ToString() & "," & IDProducto
            End If
        End If

        ' The DataSet and its table are disposed on every path; dt is still Nothing when the query
        ' failed, which is why each is checked first.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same columns and joins as SeleccionaBusca, but every key and the state are optional filters;
    ''' with all properties at their defaults it returns every row that survives the inner joins.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim cnn As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "SELECT UPI.IDBodega, B.Nombre AS NombreBodega, UPI.IDUbicacion, UPI.IDCompania, C.Nombre AS NombreCompania, UPI.IDProducto, P.Nombre AS NombreProducto, "
        sSQL &= " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, UPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UPI.Cantidad, "
        sSQL &= " UPI.FechaCaducidad"
        sSQL &= " FROM UbicacionProductoInventarioSis AS UPI INNER JOIN"
        sSQL &= " Compania AS C ON UPI.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " Bodega AS B ON UPI.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Ubicacion AS U ON UPI.IDBodega = U.IDBodega AND UPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        sSQL &= " EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario"
        sSQL &= " WHERE 1 = 1"

        If IDBodega <> Nothing Then
            sSQL = sSQL & " AND UPI.IDBodega = " & IDBodega.ToString()
        End If
        If IDCompania <> Nothing Then
            sSQL = sSQL & " AND UPI.IDCompania = " & IDCompania.ToString()
        End If
        If IDUbicacion <> Nothing Then
            sSQL = sSQL & " AND UPI.IDUbicacion = " & IDUbicacion.ToString()
        End If
        If IDProducto <> Nothing Then
            sSQL = sSQL & " AND UPI.IDProducto = '" & _CadenaSQL(IDProducto) & "'"
        End If
        If IDEstadoInventario <> Nothing Then
            sSQL = sSQL & " AND UPI.IDEstadoInventario = " & IDEstadoInventario.ToString()
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL &= " ORDER BY UPI.IDBodega,UPI.IDUbicacion,UPI.IDCompania,UPI.IDProducto"
        Else
            sSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = cnn.SeleccionaDB(sSQL, "UbicacionProductoInventarioSis", Comando)
        Else
            _SeleccionaBuscaGeneral = cnn.SeleccionaDB(sSQL, "UbicacionProductoInventarioSis")
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr

    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim sValores As String
        Return sValores
    End Function

    ''' <summary>
    ''' Puts the key, quantity, lot, date and classification properties back to their defaults, so
    ''' the optional filters drop out, and clears the error fields. Comando, transaction mode, the
    ''' ordering settings, the box properties, banInventario and the name and layout fields are left
    ''' as they are.
    ''' </summary>
    Private Sub _Reinicia()
        IDBodega = Nothing
        IDUbicacion = Nothing
        IDCompania = Nothing
        IDProducto = Nothing
        IDEstadoInventario = Nothing
        ' Nothing stores 0 through the rounding setter, and FechaCaducidad = Nothing gives the
        ' zero date, which the SQL builders write as Null.
        Cantidad = Nothing
        FechaCaducidad = Nothing
        LoteProveedor = Nothing
        LoteFabricante = Nothing
        IDTipoProducto = Nothing
        IDDivisionProducto = Nothing
        IDGrupoProducto = Nothing
        IDFamiliaProducto = Nothing
        IDLineaVenta = Nothing
        _Err = False
        _ErrorStr = Nothing
    End Sub


    ''' <summary>
    ''' Count(*) over the four key columns; a result above 1 means several rows share those four
    ''' values.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLlave() As String
        Dim sSQL As String

        sSQL = "SELECT Count(*) AS nRegistros"
        sSQL &= " FROM UbicacionProductoInventarioSis"
        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString()
        sSQL = sSQL & " AND IDUbicacion = " & IDUbicacion.ToString()
        sSQL = sSQL & " AND IDCompania = " & IDCompania.ToString()
        sSQL = sSQL & " AND IDProducto = '" & _CadenaSQL(IDProducto) & "'"

        Return sSQL

    End Function

    ''' <summary>
    ''' Counts the rows in one location of one warehouse, across companies, products and states.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorUbicacion() As String
        Dim sSQL As String

        sSQL = "SELECT Count(*) AS nRegistros"
        sSQL &= " FROM UbicacionProductoInventarioSis"
        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString()
        sSQL = sSQL & " AND IDUbicacion = " & IDUbicacion.ToString()

        Return sSQL

    End Function

    ''' <summary>
    ''' All three filters are always applied; IDEstadoInventario at 0 filters on state 0.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorUbicacionEstadoInventario() As String
        Dim sSQL As String

        sSQL = "SELECT Count(*) AS nRegistros"
        sSQL &= " FROM UbicacionProductoInventarioSis"
        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString()
        sSQL = sSQL & " AND IDUbicacion = " & IDUbicacion.ToString()
        sSQL = sSQL & " AND IDEstadoInventario = " & IDEstadoInventario.ToString()

        Return sSQL

    End Function


    ''' <summary>
    ''' The state filter is optional; with IDEstadoInventario at 0 the statement counts the whole
    ''' table.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorEstadoInventario() As String
        Dim sSQL As String

        sSQL = "SELECT Count(*) AS nRegistros"
        sSQL &= " FROM UbicacionProductoInventarioSis"
        sSQL &= " WHERE 1=1"
        If IDEstadoInventario <> Nothing Then
            sSQL = sSQL & " AND IDEstadoInventario = " & IDEstadoInventario.ToString()
        End If

        Return sSQL

    End Function

    ''' <summary>
    ''' Chooses the count statement for the option; a value outside OpcionCuenta leaves the text
    ''' Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String

        Dim sSQL As String

        Select Case OpcionCuenta
            Case OpcionCuenta.PorLlave
                'Invoca a los métodos especificos para crear la condición
                sSQL = _CreaCadenaCuentaPorLlave()

            Case OpcionCuenta.PorUbicacion
                'Invoca a los métodos especificos para crear la condición
                sSQL = _CreaCadenaCuentaPorUbicacion()

            Case OpcionCuenta.PorUbicacionEstadoInventario
                'Invoca a los métodos especificos para crear la condición
                sSQL = _CreaCadenaCuentaPorUbicacionEstadoInventario()

            Case OpcionCuenta.PorEstadoInventario
                'Invoca a los métodos especificos para crear la condición
                sSQL = _CreaCadenaCuentaPorEstadoInventario()
        End Select

        Return sSQL

    End Function


    ''' <summary>
    ''' Runs the chosen Count(*) and returns nRegistros from the first row, widened to Double. When
    ''' the query fails it returns 0 and copies the connection error. On success the error fields
    ''' are not written, so a value left from an earlier call remains until Reinicia clears it.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim sSQL As String
        Dim cadOuter As String
        Dim cnn As Object
        Dim ds As DataSet
        Dim dt As DataTable
        Dim lTot As Integer = 0

        cnn = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        sSQL = _CreaCuentaCondicion(OpcionCuenta, cadOuter)
        If _EsTransaccion Then
            ds = cnn.SeleccionaDB(sSQL, "UbicacionProductoInventarioSis", Comando)
        Else
            ds = cnn.SeleccionaDB(sSQL, "UbicacionProductoInventarioSis")
        End If
        If Not cnn.err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' Count(*) yields a single row; a Null there would become 0 through IIf and
                ' Nothing.
                lTot = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0)("nRegistros"))
            End If
        Else
            _Err = cnn.Err
            _ErrorStr = cnn.ErrorStr
        End If

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

        Return lTot
    End Function

    ''' <summary>
    ''' Builds system stock for one location from Conjunto: quantities are summed per company,
    ''' product and kept attributes, and inserted with the literal state 6. Only products whose
    ''' ConfiguracionInventario row has IDTipoInventario 2 take part. Existing rows for the location
    ''' are not removed first; EliminaXUbicacion deletes by the same two keys.
    ''' </summary>
    Private Sub _ConsolidaInvUbicacion()
        Dim cnn As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "INSERT INTO UbicacionProductoInventarioSis(IDBodega, IDUbicacion,"
        sSQL &= " IDCompania, IDProducto,IDEstadoInventario,Cantidad, FechaCaducidad"
        sSQL &= ", UnidadXCaja, CajaXConjunto, LoteFabricante, LoteProveedor"
        sSQL &= ")"
        sSQL &= "SELECT C.IDBodega,C.IDUbicacion,C.IDCompania,C.IDProducto,6,SUM(C.Cantidad)"
        ' Each CASE blanks an attribute whose configuration flag is 'NO': Null for the date and
        ' lots, 0 for box sizes. The same expressions repeat in GROUP BY, so rows that differ only
        ' in a blanked attribute merge. Two conjuntos of one product with different manufacturer
        ' lots, everything else equal, and SolicitaLoteFabricante 'NO' become one row with their
        ' quantities added.
        sSQL &= "	,CASE SolicitaFechaCaducidad WHEN 'NO' THEN NULL ELSE C.FechaCaducidad END FechaCaducidad"
        sSQL &= "	,CASE SolicitaArmado WHEN 'NO' THEN 0 ELSE C.UnidadXCaja END UnidadXCaja"
        sSQL &= "	,CASE SolicitaArmado WHEN 'NO' THEN 0 ELSE C.CajaXConjunto END CajaXConjunto"
        sSQL &= "	,CASE SolicitaLoteFabricante WHEN 'NO' THEN NULL ELSE C.LoteFabricante END LoteFabricante"
        sSQL &= "	,CASE SolicitaLoteProveedor WHEN 'NO' THEN NULL ELSE C.LoteProveedor END LoteProveedor"
        ' NOLOCK reads Conjunto and ConfiguracionInventario without taking shared locks, so rows
        ' changed by uncommitted transactions can be read.
        sSQL &= " FROM Conjunto C(NOLOCK)"
        sSQL &= "	Inner Join ConfiguracionInventario CI(NOLOCK)On C.IDCompania=CI.IDCompania "
        sSQL &= "		And C.IDProducto=CI.IDProducto and CI.IDTipoInventario=2"
        sSQL &= " WHERE C.IDBodega = " & IDBodega.ToString()
        sSQL &= "   And C.IDUbicacion = " & IDUbicacion.ToString()
        ' A conjunto with at least one ConjuntoTarea row of a type other than 5 is excluded, even
        ' if it also has type 5 rows; a conjunto with only type 5 rows, or none, is included.
        sSQL &= "	AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea <> 5) "
        sSQL &= " GROUP BY C.IDBodega,C.IDUbicacion,C.IDCompania,C.IDProducto, "
        sSQL &= "	CASE SolicitaArmado WHEN 'NO' THEN 0 ELSE C.UnidadXCaja END"
        sSQL &= "	,CASE SolicitaArmado WHEN 'NO' THEN 0 ELSE C.CajaXConjunto END"
        sSQL &= "	,CASE SolicitaLoteFabricante WHEN 'NO' THEN NULL ELSE C.LoteFabricante END"
        sSQL &= "	,CASE SolicitaLoteProveedor WHEN 'NO' THEN NULL ELSE C.LoteProveedor END"
        sSQL &= "	,CASE SolicitaFechaCaducidad WHEN 'NO' THEN NULL ELSE C.FechaCaducidad END"
        If _EsTransaccion Then
            sSQL = cnn.EjecutaDB(sSQL, Comando)
        Else
            sSQL = cnn.EjecutaDB(sSQL)
        End If
        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr
    End Sub

#End Region

#Region " Métodos Públicos "

    ''' <summary>
    ''' False, the default, inserts the single row described by the properties; True runs the bulk
    ''' load from the interface database instead.
    ''' </summary>
    Public Sub Agrega(Optional ByVal bInterfaz As Boolean = False)
        If bInterfaz = False Then
            _Agrega()
        Else
            _Agrega(bInterfaz)
        End If
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Sub EliminaXUbicacion()
        _EliminaXUbicacion()
    End Sub
    Public Sub Modifica()
        _Modifica()
    End Sub
    ''' <summary>
    ''' Runs one of the three TipoModificacion updates, built by _CreaCadenaModificacion.
    ''' </summary>
    Public Sub Modifica(ByVal TipoMod As TipoModificacion)
        _Modifica(TipoMod)
    End Sub
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    ''' <summary>
    ''' Forwards the enum as its number; IDTipoIngreso is handed on only to the builder for
    ''' DiferenciaSistemaConteoCiclico.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta, _
        Optional ByVal IDTipoIngreso As String = Nothing) As DataSet
        Return _Selecciona(OpcionConsulta, IDTipoIngreso)
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    ''' <summary>
    ''' Set the four key properties first, then check the error fields before reading the loaded
    ''' values.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    ''' <summary>
    ''' Passes the column name "IDConjunto" and the control, by reference, to _ComboBusqueda.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDConjunto", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    Public Sub Reinicia()
        _Reinicia()
    End Sub

    ''' <summary>
    ''' Returns the count as a Double, or 0 when the query fails.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

    ''' <summary>
    ''' Needs IDBodega and IDUbicacion; it only adds rows, so to replace a location's stock, run
    ''' EliminaXUbicacion with the same keys first.
    ''' </summary>
    Public Sub ConsolidaInvUbicacion()
        _ConsolidaInvUbicacion()
    End Sub

#End Region

End Class
