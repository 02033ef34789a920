' Maps one row of the Producto table, plus names from its related catalog tables, onto an entity
' object. It builds SQL text to add, change, delete, count, search and load products, and to find
' stock units and locations that can supply a product. Callers fill the public properties, which
' serve both as data and as filter criteria, then call a public method that usually forwards to a
' private underscore twin. Most twins get a late-bound database object from TipoDB, run the
' statement and copy that object's Err and ErrorStr into the inherited _Err and _ErrorStr, which
' callers check afterwards. Assigning Comando or Conexion first reroutes later statements, with
' Comando taking precedence, while writes honor only Comando. Values are spliced into the SQL
' text, and zero or empty properties usually become NULL on write and mean "no filter" on search.
Imports System.Configuration

Public Class Producto_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command object supplied by a caller that wants statements to run inside its own transaction.
    ''' It is handed unchanged to SeleccionaDB and EjecutaDB, which are late-bound, so its actual
    ''' type is only checked at run time.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Set to True by the Comando setter and never set back to False anywhere in this class. Every
    ''' data method tests it first, so once a command has been assigned it wins over any connection
    ''' for the lifetime of the object.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' Connection object passed straight to SeleccionaDB by the query methods. The insert, update
    ''' and delete methods never use it; they run either on Comando or on the default path.
    ''' </summary>
    Private _Conexion As Object
    ''' <summary>
    ''' True once Conexion has been assigned. It is consulted only when _EsTransaccion is False, so
    ''' an assigned command always takes precedence over an assigned connection.
    ''' </summary>
    Private _ConConexion As Boolean = False

    'columnas de la tabla Producto
    Private _IDCompania As Long
    ''' <summary>
    ''' Fields backing the writable column properties. Integer keys use 0 as "not set": insert and
    ''' update turn some of them into SQL NULL, and the search methods skip a filter when a key is
    ''' 0.
    ''' </summary>
    Private _IDProducto As String
    Private _IDTipoProducto As Integer
    Private _IDDivisionProducto As Integer
    Private _IDGrupoProducto As Integer
    Private _IDFamiliaProducto As Integer
    Private _IDLineaVenta As Integer
    Private _IDUnidadProducto As String
    Private _IDDefinicionAlmacenaje As Integer
    Private _IDCaducidad As Integer
    Private _IDRotacionABC As Integer
    Private _IDUnidadCubicacion As Integer
    Private _Nombre As String
    ''' <summary>
    ''' Measurement and cost fields are only ever written through their properties, which round to
    ''' nDECIMALES places. The stored value therefore already equals what the getter returns.
    ''' </summary>
    Private _Peso As Double
    Private _Largo As Double
    Private _Ancho As Double
    Private _Alto As Double
    Private _Volumen As Double
    Private _CostoUnitario As Double
    Private _CostoAlmacen As Double
    Private _PesoPieza As Double
    Private _LargoPieza As Double
    Private _AnchoPieza As Double
    Private _AltoPieza As Double
    Private _VolumenPieza As Double
    Private _EAN13 As String
    Private _UPC128 As String
    Private _DUN14 As String
    Private _SeEmpaca As String
    Private _Etiqueta As String
    Private _Leyenda As String
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _Especie As String
    Private _Variedad As String
    Private _Calibre As String
    Private _Categoria As String
    Private _Origen As String
    ''' <summary>
    ''' When _ProductoActivo is Nothing, insert and update write 'SI', and a NULL column is read
    ''' back as 'SI'. An unset value therefore ends up as 'SI' in both directions.
    ''' </summary>
    Private _ProductoActivo As String

    'columnas de otras tablas relacionadas
    Private _NombreCompania As String
    ''' <summary>
    ''' Fields for columns that come from joined tables. They have only getters and are filled by
    ''' _SeleccionaProceso, and partly by _ValidaProducto. Nothing writes them back to the database,
    ''' and _Reinicia leaves them as they are.
    ''' </summary>
    Private _NombreTipo As String
    Private _NombreDivision As String
    Private _NombreGrupo As String
    Private _NombreFamilia As String
    Private _NombreLineaVenta As String
    Private _IDUnidadMedidaIngreso As String
    Private _IDUnidadMedidaSalida As String
    Private _NombreDefinicionAlmacenaje As String
    ''' <summary>
    ''' _DiasReanalisis and _DiasCaducidad are declared as strings, so whatever the joined Caducidad
    ''' columns hold is converted to text when a product is loaded.
    ''' </summary>
    Private _DiasReanalisis As String
    Private _DiasCaducidad As String
    Private _NombreRotacionABC As String
    Private _NombreUnidadCubicacion As String
    ''' <summary>
    ''' _IDBodega is read only by _SinPasilloSurtido, where it limits which PasilloSurtido rows
    ''' exclude a product.
    ''' </summary>
    Private _IDBodega As Long
    ''' <summary>
    ''' _cantidad is set and read only through Cantidad; none of the insert, update or load methods
    ''' fill it from a query.
    ''' </summary>
    Private _cantidad As Double

#Region "Propiedades"
    ''' <summary>
    ''' Indica si el comando utilizado es una transacción 
    ''' </summary>
    ''' <remarks>Si EsTransaccion es True significa que este componente se usa para una transacción</remarks>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning any value, even Nothing, switches every later call on this object to the
            ' command path.
            _EsTransaccion = True
        End Set
    End Property
    ''' <summary>
    ''' Indica si el conexion utilizado es una transacción 
    ''' </summary>
    ''' <remarks>Si ConConexion es True significa que este componente se usa para una transacción</remarks>
    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(ByVal Value As Object)
            _Conexion = Value
            ' Like Comando, assigning any value, including Nothing, turns on the connection path
            ' for every later query on this object.
            _ConConexion = True
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property IDTipoProducto() As Integer
        Get
            Return _IDTipoProducto
        End Get
        Set(ByVal Value As Integer)
            _IDTipoProducto = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property IDDivisionProducto() As Integer
        Get
            Return _IDDivisionProducto
        End Get
        Set(ByVal Value As Integer)
            _IDDivisionProducto = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property IDGrupoProducto() As Integer
        Get
            Return _IDGrupoProducto
        End Get
        Set(ByVal Value As Integer)
            _IDGrupoProducto = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property IDFamiliaProducto() As Integer
        Get
            Return _IDFamiliaProducto
        End Get
        Set(ByVal Value As Integer)
            _IDFamiliaProducto = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property IDLineaVenta() As Integer
        Get
            Return _IDLineaVenta
        End Get
        Set(ByVal Value As Integer)
            _IDLineaVenta = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property IDUnidadProducto() As String
        Get
            Return _IDUnidadProducto
        End Get
        Set(ByVal Value As String)
            _IDUnidadProducto = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property IDDefinicionAlmacenaje() As Integer
        Get
            Return _IDDefinicionAlmacenaje
        End Get
        Set(ByVal Value As Integer)
            _IDDefinicionAlmacenaje = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property IDCaducidad() As Integer
        Get
            Return _IDCaducidad
        End Get
        Set(ByVal Value As Integer)
            _IDCaducidad = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property IDRotacionABC() As Integer
        Get
            Return _IDRotacionABC
        End Get
        Set(ByVal Value As Integer)
            _IDRotacionABC = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property IDUnidadCubicacion() As Integer
        Get
            Return _IDUnidadCubicacion
        End Get
        Set(ByVal Value As Integer)
            _IDUnidadCubicacion = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Peso() As Double
        Get
            ' Peso and the other Double properties round on both read and write with
            ' Math.Round(value, nDECIMALES). By default this rounds a half to the even digit: with
            ' two places, 0.125 becomes 0.12 and 0.375 becomes 0.38.
            Return Math.Round(_Peso, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            ' Rounding on write also drives the zero tests in _Agrega and _Modifica. With two
            ' places, a weight of 0.001 is stored as 0 and is then written to the database as
            ' NULL.
            _Peso = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Largo() As Double
        Get
            Return Math.Round(_Largo, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Largo = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Ancho() As Double
        Get
            Return Math.Round(_Ancho, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Ancho = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Alto() As Double
        Get
            Return Math.Round(_Alto, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Alto = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Volumen() As Double
        Get
            Return Math.Round(_Volumen, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Volumen = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property CostoUnitario() As Double
        Get
            Return Math.Round(_CostoUnitario, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CostoUnitario = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property CostoAlmacen() As Double
        Get
            Return Math.Round(_CostoAlmacen, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CostoAlmacen = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property PesoPieza() As Double
        Get
            Return Math.Round(_PesoPieza, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _PesoPieza = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property LargoPieza() As Double
        Get
            Return Math.Round(_LargoPieza, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _LargoPieza = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property AnchoPieza() As Double
        Get
            Return Math.Round(_AnchoPieza, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _AnchoPieza = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property AltoPieza() As Double
        Get
            Return Math.Round(_AltoPieza, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _AltoPieza = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property VolumenPieza() As Double
        Get
            Return Math.Round(_VolumenPieza, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _VolumenPieza = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property EAN13() As String
        Get
            Return _EAN13
        End Get
        Set(ByVal Value As String)
            _EAN13 = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property UPC128() As String
        Get
            Return _UPC128
        End Get
        Set(ByVal Value As String)
            _UPC128 = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property DUN14() As String
        Get
            Return _DUN14
        End Get
        Set(ByVal Value As String)
            _DUN14 = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property SeEmpaca() As String
        Get
            Return _SeEmpaca
        End Get
        Set(ByVal Value As String)
            _SeEmpaca = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Etiqueta() As String
        Get
            Return _Etiqueta
        End Get
        Set(ByVal Value As String)
            _Etiqueta = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Leyenda() As String
        Get
            Return _Leyenda
        End Get
        Set(ByVal Value As String)
            _Leyenda = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Especie() As String
        Get
            Return _Especie
        End Get
        Set(ByVal Value As String)
            _Especie = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Variedad() As String
        Get
            Return _Variedad
        End Get
        Set(ByVal Value As String)
            _Variedad = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Calibre() As String
        Get
            Return _Calibre
        End Get
        Set(ByVal Value As String)
            _Calibre = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Categoria() As String
        Get
            Return _Categoria
        End Get
        Set(ByVal Value As String)
            _Categoria = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property Origen() As String
        Get
            Return _Origen
        End Get
        Set(ByVal Value As String)
            _Origen = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene o establece el valor de Producto
    ''' </summary>
    Public Property ProductoActivo() As String
        Get
            Return _ProductoActivo
        End Get
        Set(ByVal Value As String)
            _ProductoActivo = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene el valor de Producto
    ''' </summary>
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    ''' <summary>
    ''' Obtiene el valor de Producto
    ''' </summary>
    Public ReadOnly Property NombreTipo() As String
        Get
            Return _NombreTipo
        End Get
    End Property
    ''' <summary>
    ''' Obtiene el valor de Producto
    ''' </summary>
    Public ReadOnly Property NombreDivision() As String
        Get
            Return _NombreDivision
        End Get
    End Property
    ''' <summary>
    ''' Obtiene el valor de Producto
    ''' </summary>
    Public ReadOnly Property NombreGrupo() As String
        Get
            Return _NombreGrupo
        End Get
    End Property
    ''' <summary>
    ''' Obtiene el valor de Producto
    ''' </summary>
    Public ReadOnly Property NombreFamilia() As String
        Get
            Return _NombreFamilia
        End Get
    End Property
    ''' <summary>
    ''' Obtiene el valor de Producto
    ''' </summary>
    Public ReadOnly Property NombreLineaVenta() As String
        Get
            Return _NombreLineaVenta
        End Get
    End Property
    ''' <summary>
    ''' Obtiene el valor de Producto
    ''' </summary>
    Public ReadOnly Property IDUnidadMedidaIngreso() As String
        Get
            Return _IDUnidadMedidaIngreso
        End Get
    End Property
    ''' <summary>
    ''' Obtiene el valor de Producto
    ''' </summary>
    Public ReadOnly Property IDUnidadMedidaSalida() As String
        Get
            Return _IDUnidadMedidaSalida
        End Get
    End Property
    ''' <summary>
    ''' Obtiene el valor de Producto
    ''' </summary>
    Public ReadOnly Property NombreDefinicionAlmacenaje() As String
        Get
            Return _NombreDefinicionAlmacenaje
        End Get
    End Property
    ''' <summary>
    ''' Obtiene el valor de Producto
    ''' </summary>
    Public ReadOnly Property DiasReanalisis() As String
        Get
            Return _DiasReanalisis
        End Get
    End Property
    ''' <summary>
    ''' Obtiene el valor de Producto
    ''' </summary>
    Public ReadOnly Property DiasCaducidad() As String
        Get
            Return _DiasCaducidad
        End Get
    End Property
    ''' <summary>
    ''' Obtiene el valor de Producto
    ''' </summary>
    Public ReadOnly Property NombreRotacionABC() As String
        Get
            Return _NombreRotacionABC
        End Get
    End Property
    ''' <summary>
    ''' Obtiene el valor de Producto
    ''' </summary>
    Public ReadOnly Property NombreUnidadCubicacion() As String
        Get
            Return _NombreUnidadCubicacion
        End Get
    End Property

    ''' <summary>
    ''' establece la bodega 
    ''' </summary>
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    ''' <summary>
    ''' Cantidad is a plain pass-through, without the rounding applied to the other Double
    ''' properties.
    ''' </summary>
    Public Property Cantidad() As Double
        Get
            Return _cantidad
        End Get
        Set(ByVal Value As Double)
            _cantidad = Value
        End Set
    End Property


#End Region

#Region "Métodos Generador"

    ''' <summary>
    ''' OpcionCuenta chooses the COUNT statement built by _CreaCuentaCondicion. CuentaPorLlave, its
    ''' only member, counts rows with the current IDCompania and IDProducto.
    ''' </summary>
    Enum OpcionCuenta
        CuentaPorLlave = 0
    End Enum

#End Region

#Region "Métodos Personalizados"

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal: Don't becomes
    ''' Don''t. Nothing is returned as Nothing, which VB string concatenation treats as an empty
    ''' string, so a missing value produces '' between the quotes.
    ''' </summary>
    Private Shared Function EscapaSQL(ByVal valor As String) As String
        If valor Is Nothing Then
            Return Nothing
        End If
        Return valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Turns text into a SQL integer literal or the word NULL, so a value that is not a whole
    ''' number never reaches the statement as raw text. NumberStyles.Integer accepts surrounding
    ''' white space and a leading sign, so " -7 " gives -7. The inputs 7.5, abc, an empty string,
    ''' Nothing, and a number outside the Long range all give NULL.
    ''' </summary>
    Private Shared Function ValorNumericoSQL(ByVal valor As String) As String
        Dim numero As Long
        If Long.TryParse(valor, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, numero) Then
            Return numero.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return "NULL"
    End Function

    ''' <summary>
    ''' Returns at most one stock unit (Conjunto) of the current IDProducto, with quality state 'A',
    ''' in a location whose use is 1, together with that location's sector, aisle, side and
    ''' coordinates. Because of Top 1, the ORDER BY chosen below decides which single unit is
    ''' returned.
    ''' </summary>
    Private Function _ObtieneUbicacionesProductoSustituto(ByVal OrderBY As String) As DataSet
        Dim cSQL As String
        Dim db As Object

        db = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        cSQL = "select Top 1 C.IDConjunto,U.IDUbicacion,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.NombreUbicacion from Conjunto C" & vbCrLf
        cSQL = cSQL & " inner join Ubicacion U on C.IDBodega = U.IDBodega and U.IDUbicacion = C.IDUbicacion" & vbCrLf
        cSQL = cSQL & " inner join ConfiguracionCompania CC on C.IDCompania = C.IDCompania" & vbCrLf
        cSQL = cSQL & " where C.IDProducto = '" & EscapaSQL(IDProducto) & "' and C.IDEstadoCalidad = 'A' and U.IDUsoUbicacion in(1) " & " and C.IDConjunto not in" & vbCrLf
        ' The subquery removes any conjunto that has a ConjuntoTarea row whose task type is not 5.
        ' Conjuntos with no task, or only type 5 tasks, remain eligible.
        cSQL = cSQL & " (select IDConjunto From ConjuntoTarea where IDTipoTarea not in(5))" & vbCrLf
        ' OrderBY picks the rotation rule: FEFO takes the earliest FechaCaducidad, PEPS the lowest
        ' LoteInterno and UEPS the highest. Any other text, including Nothing, falls back to the
        ' PEPS ordering. In every case, ties go to the unit with the smallest Cantidad.
        Select Case OrderBY
            Case "FEFO"
                cSQL = cSQL & " order by U.IDUsoUbicacion desc, C.FechaCaducidad asc,C.Cantidad asc"
            Case "PEPS"
                cSQL = cSQL & " order by U.IDUsoUbicacion desc, C.LoteInterno asc,C.Cantidad asc"
            Case "UEPS"
                cSQL = cSQL & " order by U.IDUsoUbicacion desc, C.LoteInterno desc,C.Cantidad asc"
            Case Else
                cSQL = cSQL & " order by U.IDUsoUbicacion desc, C.LoteInterno asc,C.Cantidad asc"
        End Select
        ' Routing shared by the query methods: an assigned Comando wins, otherwise an assigned
        ' Conexion is used. When neither is set, the two-argument SeleccionaDB is called with
        ' neither.
        If _EsTransaccion = True Then
            _ObtieneUbicacionesProductoSustituto = db.SeleccionaDB(cSQL, "Producto", Comando)
        Else
            If _ConConexion = True Then
                _ObtieneUbicacionesProductoSustituto = db.SeleccionaDB(cSQL, "Producto", Conexion)
            Else
                _ObtieneUbicacionesProductoSustituto = db.SeleccionaDB(cSQL, "Producto")
            End If
        End If
        ' The error state is copied from the database object whether or not the query succeeded,
        ' so the previous call's error is overwritten. Read Err right after this method returns.
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Function

    ''' <summary>
    ''' Same search as _ObtieneUbicacionesProductoSustituto, but it also admits locations with use 2
    ''' and filters tasks through a LEFT JOIN. A row survives when its joined task is type 5 or when
    ''' the conjunto has no task. A conjunto with several tasks yields one joined row per task, so
    ''' one of its type 5 rows qualifies it even if it also has tasks of other types.
    ''' </summary>
    Private Function _ObtieneUbicacionesProductoSustituto2(ByVal OrderBY As String) As DataSet
        Dim cSQL As String
        Dim db As Object

        db = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        cSQL = "select Top 1 C.IDConjunto,U.IDUbicacion,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.NombreUbicacion from Conjunto C" & vbCrLf
        cSQL = cSQL & " inner join Ubicacion U on C.IDBodega = U.IDBodega and U.IDUbicacion = C.IDUbicacion" & vbCrLf
        cSQL = cSQL & " inner join ConfiguracionCompania CC on C.IDCompania = C.IDCompania" & vbCrLf
        cSQL = cSQL & " left join conjuntotarea ct on C.IDconjunto = ct.IDConjunto" & vbCrLf
        cSQL = cSQL & " where C.IDProducto = '" & EscapaSQL(IDProducto) & "' and C.IDEstadoCalidad = 'A' and U.IDUsoUbicacion in(1,2)" & vbCrLf
        cSQL = cSQL & " and (ct.IDTipoTarea=5 or ct.IDTipoTarea is null)" & vbCrLf
        ' IDUsoUbicacion descending is the first sort key here. Any qualifying unit in a use 2
        ' location is therefore returned ahead of every unit in a use 1 location, before the FEFO,
        ' PEPS or UEPS rule is applied.
        Select Case OrderBY
            Case "FEFO"
                cSQL = cSQL & " order by U.IDUsoUbicacion desc, C.FechaCaducidad asc,C.Cantidad asc"
            Case "PEPS"
                cSQL = cSQL & " order by U.IDUsoUbicacion desc, C.LoteInterno asc,C.Cantidad asc"
            Case "UEPS"
                cSQL = cSQL & " order by U.IDUsoUbicacion desc, C.LoteInterno desc,C.Cantidad asc"
            Case Else
                cSQL = cSQL & " order by U.IDUsoUbicacion desc, C.LoteInterno asc,C.Cantidad asc"
        End Select
        If _EsTransaccion = True Then
            _ObtieneUbicacionesProductoSustituto2 = db.SeleccionaDB(cSQL, "Producto", Comando)
        Else
            If _ConConexion = True Then
                _ObtieneUbicacionesProductoSustituto2 = db.SeleccionaDB(cSQL, "Producto", Conexion)
            Else
                _ObtieneUbicacionesProductoSustituto2 = db.SeleccionaDB(cSQL, "Producto")
            End If
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Function

    ''' <summary>
    ''' Counts the stock units that meet the first locations query's filter: use 1, quality 'A', and
    ''' no task of a type other than 5. The COUNT(*) statement goes to
    ''' DBNew_Class.ObtienePrimerDato, whose result is returned as an Integer. This path does not
    ''' use Comando or Conexion and does not touch _Err or _ErrorStr.
    ''' </summary>
    Private Function _ObtieneConteoProductoSustituto() As Integer
        Dim cSQL As String

        Dim dbNew As New DBNew_Class
        cSQL = "select count(*) from Conjunto C" & vbCrLf
        cSQL = cSQL & " inner join Ubicacion U on C.IDBodega = U.IDBodega and U.IDUbicacion = C.IDUbicacion" & vbCrLf
        cSQL = cSQL & " inner join ConfiguracionCompania CC on CC.IDCompania = C.IDCompania" & vbCrLf
        cSQL = cSQL & " where C.IDProducto = '" + EscapaSQL(IDProducto) + "' and C.IDEstadoCalidad = 'A' and U.IDUsoUbicacion = 1 and C.IDConjunto not in" & vbCrLf
        cSQL = cSQL & " (select IDConjunto From ConjuntoTarea where IDTipoTarea not in(5))" & vbCrLf
        Return dbNew.ObtienePrimerDato(cSQL)
    End Function

    ''' <summary>
    ''' Public count with no private twin. It combines the use 1 and 2 range of the second locations
    ''' query with the NOT IN task filter of the first, and it also runs outside Comando and
    ''' Conexion.
    ''' </summary>
    Public Function ObtieneConteoProductoSustitutoPicking() As Integer
        Dim cSQL As String

        Dim dbNew As New DBNew_Class
        cSQL = "select count(*) from Conjunto C" & vbCrLf
        cSQL = cSQL & " inner join Ubicacion U on C.IDBodega = U.IDBodega and U.IDUbicacion = C.IDUbicacion" & vbCrLf
        cSQL = cSQL & " inner join ConfiguracionCompania CC on CC.IDCompania = C.IDCompania" & vbCrLf
        cSQL = cSQL & " where C.IDProducto = '" + EscapaSQL(IDProducto) + "' and C.IDEstadoCalidad = 'A' and U.IDUsoUbicacion in (1,2) and C.IDConjunto not in" & vbCrLf
        cSQL = cSQL & " (select IDConjunto From ConjuntoTarea where IDTipoTarea not in(5))" & vbCrLf
        Return dbNew.ObtienePrimerDato(cSQL)
    End Function


    ''' <summary>
    ''' Inserts the current property values as one Producto row. The optional keys (division, group,
    ''' family, ABC rotation) and all measures and costs are written as NULL when 0; optional texts
    ''' are written as NULL when Nothing or empty. IDTipoProducto, IDLineaVenta,
    ''' IDDefinicionAlmacenaje, IDCaducidad and IDUnidadCubicacion are always written as numbers, so
    ''' 0 is stored as 0.
    ''' </summary>
    Private Sub _Agrega()
        Dim cSQL As String

        Dim Com As New Common_Class
        Dim db As Object

        db = TipoDB("strConnSQL")

        cSQL = "INSERT INTO Producto(IDCompania, IDProducto, IDTipoProducto, IDDivisionProducto,"
        cSQL = cSQL & " IDGrupoProducto, IDFamiliaProducto, IDLineaVenta, IDUnidadProducto, "
        cSQL = cSQL & " IDDefinicionAlmacenaje,IDCaducidad, IDRotacionABC, IDUnidadCubicacion, Nombre, Peso, Largo, Ancho, Alto,"
        cSQL = cSQL & " Volumen, CostoUnitario, CostoAlmacen, PesoPieza, LargoPieza, AnchoPieza, AltoPieza, VolumenPieza,"
        cSQL = cSQL & " EAN13, UPC128, DUN14, SeEmpaca, Etiqueta, Leyenda, Observacion, Nota1, Nota2,Especie,Variedad,Calibre,Categoria,Origen,ProductoActivo)"

        ' IDCompania is a Long and goes in unquoted, while IDProducto is quoted after escaping.
        ' For example, IDCompania 3 and IDProducto AB'1 start the value list as 3,'AB''1'.
        cSQL = cSQL & " VALUES(" & IDCompania.ToString & ",'" & EscapaSQL(IDProducto) & "',"
        cSQL = cSQL & IDTipoProducto.ToString & ","
        cSQL = cSQL & IIf(IDDivisionProducto = 0, "NULL", IDDivisionProducto.ToString) & ","
        cSQL = cSQL & IIf(IDGrupoProducto = 0, "NULL", IDGrupoProducto.ToString) & ","
        cSQL = cSQL & IIf(IDFamiliaProducto = 0, "NULL", IDFamiliaProducto.ToString) & ","
        ' IDUnidadProducto is a string property but is written as a number through
        ' ValorNumericoSQL. A code of 12 is stored as 12, and a code that is not a whole number
        ' becomes NULL.
        cSQL = cSQL & IDLineaVenta.ToString & "," & ValorNumericoSQL(IDUnidadProducto) & ","
        cSQL = cSQL & IDDefinicionAlmacenaje.ToString & "," & IDCaducidad.ToString & ","
        cSQL = cSQL & IIf(IDRotacionABC = 0, "NULL", IDRotacionABC.ToString) & ","
        cSQL = cSQL & IDUnidadCubicacion.ToString & ",'" & EscapaSQL(Nombre) & "',"
        ' Doubles are formatted with the invariant culture so the decimal separator is always a
        ' period. Under a culture that uses a decimal comma, 1.5 would otherwise print as 1,5 and
        ' split into two SQL values.
        cSQL = cSQL & IIf(Peso = 0, "NULL", Peso.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & IIf(Largo = 0, "NULL", Largo.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & IIf(Ancho = 0, "NULL", Ancho.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & IIf(Alto = 0, "NULL", Alto.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & IIf(Volumen = 0, "NULL", Volumen.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & IIf(CostoUnitario = 0, "NULL", CostoUnitario.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & IIf(CostoAlmacen = 0, "NULL", CostoAlmacen.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & IIf(PesoPieza = 0, "NULL", PesoPieza.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & IIf(LargoPieza = 0, "NULL", LargoPieza.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & IIf(AnchoPieza = 0, "NULL", AnchoPieza.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & IIf(AltoPieza = 0, "NULL", AltoPieza.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & IIf(VolumenPieza = 0, "NULL", VolumenPieza.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        ' In VB, comparing a String with Nothing through = treats Nothing as an empty string, so
        ' both Nothing and an empty string produce NULL here. IIf evaluates both branches; the
        ' quoted branch still works because EscapaSQL accepts Nothing.
        cSQL = cSQL & IIf(EAN13 = Nothing, "NULL", "'" & EscapaSQL(EAN13) & "'") & ","
        cSQL = cSQL & IIf(UPC128 = Nothing, "NULL", "'" & EscapaSQL(UPC128) & "'") & ","
        ' SeEmpaca and Etiqueta have no NULL branch. They are always quoted, so Nothing is written
        ' as an empty string.
        cSQL = cSQL & IIf(DUN14 = Nothing, "NULL", "'" & EscapaSQL(DUN14) & "'") & ",'"
        cSQL = cSQL & EscapaSQL(SeEmpaca) & "','"
        cSQL = cSQL & EscapaSQL(Etiqueta) & "',"
        cSQL = cSQL & IIf(Leyenda = Nothing, "NULL", "'" & EscapaSQL(Leyenda) & "'") & ","
        cSQL = cSQL & IIf(Observacion = Nothing, "NULL", "'" & EscapaSQL(Observacion) & "'") & ","
        cSQL = cSQL & IIf(Nota1 = Nothing, "NULL", "'" & EscapaSQL(Nota1) & "'") & ","
        cSQL = cSQL & IIf(Nota2 = Nothing, "NULL", "'" & EscapaSQL(Nota2) & "'") & ","
        cSQL = cSQL & IIf(Especie = Nothing, "NULL", "'" & EscapaSQL(Especie) & "'") & ","
        cSQL = cSQL & IIf(Variedad = Nothing, "NULL", "'" & EscapaSQL(Variedad) & "'") & ","
        cSQL = cSQL & IIf(Calibre = Nothing, "NULL", "'" & EscapaSQL(Calibre) & "'") & ","
        cSQL = cSQL & IIf(Categoria = Nothing, "NULL", "'" & EscapaSQL(Categoria) & "'") & ","
        cSQL = cSQL & IIf(Origen = Nothing, "NULL", "'" & EscapaSQL(Origen) & "'") & ","
        ' An unset ProductoActivo is inserted as 'SI'; any other text is stored as given after
        ' escaping.
        cSQL = cSQL & IIf(ProductoActivo = Nothing, "'SI'", "'" & EscapaSQL(ProductoActivo) & "'") & ")"


        ' Inserts distinguish only Comando from the default path; an assigned Conexion is not
        ' passed to EjecutaDB.
        If _EsTransaccion = True Then
            db.EjecutaDB(cSQL, Comando)
        Else
            db.EjecutaDB(cSQL)
        End If
        ' On success the error state is cleared. Then, when Common_Class.ObtieneSubProyecto
        ' returns one particular subproject value for the company, the new product is also sent
        ' through _GeneraDocumentoPRO with action 'A'. Any reply other than "1" becomes the error
        ' text with _Err True, and this method does not remove the row it already inserted.
        If db.err = False Then
            _Err = False
            _ErrorStr = Nothing
            If Common_Class.ObtieneSubProyecto(_IDCompania) = "LORMETIX" Then
                Dim stRes As String = _GeneraDocumentoPRO("A")
                If stRes <> "1" Then
                    _Err = True
                    _ErrorStr = stRes
                End If
            End If
        Else
            _Err = db.Err
            _ErrorStr = db.ErrorStr
        End If

        db = Nothing
    End Sub

    ''' <summary>
    ''' Deletes by the full key, IDCompania plus IDProducto. The outcome is taken only from the
    ''' database object's error state; this method raises no error of its own when no row matches
    ''' the key.
    ''' </summary>
    Private Sub _Elimina()
        Dim cSQL As String

        Dim db As Object

        db = TipoDB("strConnSQL")
        cSQL = "DELETE FROM Producto"
        cSQL = cSQL & " WHERE IDCompania = " & IDCompania.ToString
        cSQL = cSQL & " AND IDProducto = '" & EscapaSQL(IDProducto) & "'"
        If _EsTransaccion = True Then
            db.EjecutaDB(cSQL, Comando)
        Else
            db.EjecutaDB(cSQL)
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Sub

    ''' <summary>
    ''' Rewrites every non-key column of the row identified by IDCompania and IDProducto, using the
    ''' same NULL and default rules as _Agrega. Load the entity with SeleccionaProceso before
    ''' changing it, because any property left at 0 or Nothing clears that column or sets it to its
    ''' default.
    ''' </summary>
    Private Sub _Modifica()
        Dim cSQL As String

        Dim Com As New Common_Class
        Dim db As Object

        db = TipoDB("strConnSQL")
        cSQL = "UPDATE Producto"
        cSQL = cSQL & " SET IDTipoProducto = " & IDTipoProducto.ToString & ","
        cSQL = cSQL & " IDDivisionProducto = " & IIf(IDDivisionProducto = 0, "NULL", IDDivisionProducto.ToString) & ","
        cSQL = cSQL & " IDGrupoProducto    = " & IIf(IDGrupoProducto = 0, "NULL", IDGrupoProducto.ToString) & ","
        cSQL = cSQL & " IDFamiliaProducto  = " & IIf(IDFamiliaProducto = 0, "NULL", IDFamiliaProducto.ToString) & ","
        cSQL = cSQL & " IDLineaVenta       = " & IDLineaVenta.ToString & ","
        cSQL = cSQL & " IDUnidadProducto   = " & ValorNumericoSQL(IDUnidadProducto) & ","
        cSQL = cSQL & " IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString & ","
        cSQL = cSQL & " IDCaducidad        = " & IDCaducidad.ToString & ","
        cSQL = cSQL & " IDRotacionABC      = " & IIf(IDRotacionABC = 0, "NULL", IDRotacionABC.ToString) & ","
        cSQL = cSQL & " IDUnidadCubicacion = " & IDUnidadCubicacion.ToString & ","
        cSQL = cSQL & " Nombre             = '" & EscapaSQL(Nombre) & "',"
        cSQL = cSQL & " Peso               = " & IIf(Peso = 0, "NULL", Peso.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & " Largo              = " & IIf(Largo = 0, "NULL", Largo.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & " Ancho              = " & IIf(Ancho = 0, "NULL", Ancho.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & " Alto               = " & IIf(Alto = 0, "NULL", Alto.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & " Volumen            = " & IIf(Volumen = 0, "NULL", Volumen.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & " CostoUnitario      = " & IIf(CostoUnitario = 0, "NULL", CostoUnitario.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & " CostoAlmacen       = " & IIf(CostoAlmacen = 0, "NULL", CostoAlmacen.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & " PesoPieza          = " & IIf(PesoPieza = 0, "NULL", PesoPieza.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & " LargoPieza         = " & IIf(LargoPieza = 0, "NULL", LargoPieza.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & " AnchoPieza         = " & IIf(AnchoPieza = 0, "NULL", AnchoPieza.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & " AltoPieza          = " & IIf(AltoPieza = 0, "NULL", AltoPieza.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        cSQL = cSQL & " VolumenPieza       = " & IIf(VolumenPieza = 0, "NULL", VolumenPieza.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","


        cSQL = cSQL & " EAN13              = " & IIf(EAN13 = Nothing, "NULL", "'" & EscapaSQL(EAN13) & "'") & ","
        cSQL = cSQL & " UPC128             = " & IIf(UPC128 = Nothing, "NULL", "'" & EscapaSQL(UPC128) & "'") & ","
        cSQL = cSQL & " DUN14              = " & IIf(DUN14 = Nothing, "NULL", "'" & EscapaSQL(DUN14) & "'") & ","
        cSQL = cSQL & " SeEmpaca           = '" & EscapaSQL(SeEmpaca) & "',"
        cSQL = cSQL & " Etiqueta           = '" & EscapaSQL(Etiqueta) & "',"
        cSQL = cSQL & " Leyenda            = " & IIf(Leyenda = Nothing, "NULL", "'" & EscapaSQL(Leyenda) & "'") & ","
        cSQL = cSQL & " Observacion        = " & IIf(Observacion = Nothing, "NULL", "'" & EscapaSQL(Observacion) & "'") & ","
        cSQL = cSQL & " Nota1              = " & IIf(Nota1 = Nothing, "NULL", "'" & EscapaSQL(Nota1) & "'") & ","
        cSQL = cSQL & " Nota2              = " & IIf(Nota2 = Nothing, "NULL", "'" & EscapaSQL(Nota2) & "'") & ","
        cSQL = cSQL & " Especie            = " & IIf(Especie = Nothing, "NULL", "'" & EscapaSQL(Especie) & "'") & ","
        cSQL = cSQL & " Variedad           = " & IIf(Variedad = Nothing, "NULL", "'" & EscapaSQL(Variedad) & "'") & ","
        cSQL = cSQL & " Calibre            = " & IIf(Calibre = Nothing, "NULL", "'" & EscapaSQL(Calibre) & "'") & ","
        cSQL = cSQL & " Categoria          = " & IIf(Categoria = Nothing, "NULL", "'" & EscapaSQL(Categoria) & "'") & ","
        cSQL = cSQL & " Origen             = " & IIf(Origen = Nothing, "NULL", "'" & EscapaSQL(Origen) & "'") & ","
        ' No trailing comma on this last column, because the WHERE clause follows directly.
        cSQL = cSQL & " ProductoActivo   = " & IIf(ProductoActivo = Nothing, "'SI'", "'" & EscapaSQL(ProductoActivo) & "'")


        cSQL = cSQL & " WHERE IDCompania   = " & IDCompania.ToString
        cSQL = cSQL & " AND IDProducto     = '" & EscapaSQL(IDProducto) & "'"

        If _EsTransaccion = True Then
            db.EjecutaDB(cSQL, Comando)
        Else
            db.EjecutaDB(cSQL)
        End If
        If db.err = False Then
            _Err = False
            _ErrorStr = Nothing
            ' Same follow-up as in _Agrega, sending action 'M' for the same subproject value; a
            ' reply other than "1" sets the error.
            If Common_Class.ObtieneSubProyecto(_IDCompania) = "LORMETIX" Then
                Dim stRes As String = _GeneraDocumentoPRO("M")
                If stRes <> "1" Then
                    _Err = True
                    _ErrorStr = stRes
                End If
            End If
        Else
            _Err = db.Err
            _ErrorStr = db.ErrorStr
        End If

        db = Nothing
    End Sub


    ''' <summary>
    ''' Builds a single-column UPDATE for one barcode field, keyed by IDCompania and IDProducto. The
    ''' value is always quoted, so an empty or Nothing barcode is stored as an empty string rather
    ''' than NULL. For example, EAN13 750'1 on company 2, product X yields SET  EAN13 = '750''1'
    ''' WHERE IDCompania = 2 AND IDProducto = 'X'.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoMod As TipoModificacion) As String
        Dim cSQL As String

        cSQL = "UPDATE Producto SET "
        Select Case TipoMod
            Case TipoModificacion.EAN13
                cSQL = cSQL & " EAN13 = '" & EscapaSQL(EAN13) & "'"
                cSQL = cSQL & " WHERE IDCompania = " & IDCompania.ToString
                cSQL = cSQL & " AND IDProducto = '" & EscapaSQL(IDProducto) & "'"
            Case TipoModificacion.DUN14
                cSQL = cSQL & " DUN14 = '" & EscapaSQL(DUN14) & "'"
                cSQL = cSQL & " WHERE IDCompania = " & IDCompania.ToString
                cSQL = cSQL & " AND IDProducto = '" & EscapaSQL(IDProducto) & "'"
            Case TipoModificacion.UPC128
                cSQL = cSQL & " UPC128 = '" & EscapaSQL(UPC128) & "'"
                cSQL = cSQL & " WHERE IDCompania = " & IDCompania.ToString
                cSQL = cSQL & " AND IDProducto = '" & EscapaSQL(IDProducto) & "'"
        End Select
        Return cSQL
    End Function

    ''' <summary>
    ''' Runs the statement from _CreaCadenaModificacion on Comando or the default path. Barcode-only
    ''' changes trigger no subproject follow-up.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoMod As TipoModificacion)
        Dim cSQL As String
        Dim db As Object

        db = TipoDB("strConnSQL")
        cSQL = _CreaCadenaModificacion(TipoMod)
        If _EsTransaccion = True Then
            db.EjecutaDB(cSQL, Comando)
        Else
            db.EjecutaDB(cSQL)
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Sub


    ''' <summary>
    ''' Lists every product, limited to IDCompania when it is not 0, with the names of its related
    ''' catalog entries. Inner joins drop products whose type, sales line, unit, storage definition,
    ''' expiry rule or cubic unit has no matching row. Division, group, family and ABC rotation use
    ''' left joins because those keys may be NULL.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim db As Object
        Dim cSQL As String

        db = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        cSQL = "SELECT P.IDCompania, Cia.Nombre AS NombreCompania, IDProducto"
        ' With bAlias, the unqualified IDProducto column is returned as Identificador instead, so
        ' code reading the result by column name must use that name.
        If bAlias Then
            cSQL = cSQL & " AS Identificador"
        End If
        cSQL = cSQL & " , P.IDTipoProducto, TP.Nombre AS NombreTipo, P.IDDivisionProducto, DP.Nombre AS NombreDivision, "
        cSQL = cSQL & " P.IDGrupoProducto, GP.Nombre AS NombreGrupo, P.IDFamiliaProducto, FP.Nombre AS NombreFamilia, P.IDLineaVenta, LV.Nombre AS NombreLineaVenta, "
        cSQL = cSQL & " P.IDUnidadProducto, UP.IDUnidadMedidaIngreso, UP.IDUnidadMedidaSalida, P.IDDefinicionAlmacenaje, DA.Nombre AS NombreDefinicionAlmacenaje, P.IDCaducidad, "
        cSQL = cSQL & " C.DiasReanalisis, C.DiasCaducidad, P.IDRotacionABC, R.Nombre AS NombreRotacionABC, P.IDUnidadCubicacion, UC.Nombre AS NombreUnidadCubicacion, "
        cSQL = cSQL & " P.Nombre, P.Peso, P.Largo, P.Ancho, P.Alto, P.Volumen, P.CostoUnitario, P.CostoAlmacen, P.PesoPieza, P.LargoPieza, P.AnchoPieza, P.AltoPieza, P.VolumenPieza, "
        cSQL = cSQL & " P.EAN13, P.UPC128, P.DUN14, P.SeEmpaca, P.Etiqueta, P.Leyenda, P.Observacion, P.Nota1, P.Nota2, P.Especie, P.Variedad, P.Calibre, P.Categoria, P.Origen, "
        cSQL = cSQL & " P.ProductoActivo"
        cSQL = cSQL & " FROM Producto AS P INNER JOIN"
        cSQL = cSQL & " Compania AS Cia ON P.IDCompania = Cia.IDCompania INNER JOIN"
        cSQL = cSQL & " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        cSQL = cSQL & " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        cSQL = cSQL & " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        cSQL = cSQL & " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        cSQL = cSQL & " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta INNER JOIN"
        cSQL = cSQL & " UnidadProducto AS UP ON P.IDUnidadProducto = UP.IDUnidadProducto INNER JOIN"
        cSQL = cSQL & " DefinicionAlmacenaje AS DA ON P.IDDefinicionAlmacenaje = DA.IDDefinicionAlmacenaje INNER JOIN"
        cSQL = cSQL & " Caducidad AS C ON P.IDCaducidad = C.IDCaducidad LEFT OUTER JOIN"
        cSQL = cSQL & " RotacionABC AS R ON P.IDRotacionABC = R.IDRotacionABC INNER JOIN"
        cSQL = cSQL & " UnidadCubicacion AS UC ON P.IDUnidadCubicacion = UC.IDUnidadCubicacion"
        cSQL = cSQL & " WHERE 1 = 1"
        If IDCompania <> 0 Then
            cSQL = cSQL & " AND P.IDCompania = " & IDCompania.ToString
        End If
        ' CampoOrdena and TipoOrdena are appended as given, with no default order, so both must be
        ' set before calling.
        cSQL = cSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        If _EsTransaccion = True Then
            _Selecciona = db.SeleccionaDB(cSQL, "Producto", Comando)
        Else
            If _ConConexion = True Then
                _Selecciona = db.SeleccionaDB(cSQL, "Producto", Conexion)
            Else
                _Selecciona = db.SeleccionaDB(cSQL, "Producto")
            End If
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Function

    ''' <summary>
    ''' Builds a query for the company's products that have no row in CriterioSurtido. The form of
    ''' the NOT IN test depends on the first value of the strDB application setting.
    ''' </summary>
    Private Function _SinCriterioSurtido(ByVal cadOuter As String) As String
        Dim db As String
        Dim cSQL As String
        db = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)
        cSQL = "SELECT  P.IDCompania, Cia.Nombre AS NombreCompania, P.IDProducto, P.IDTipoProducto, TP.Nombre AS NombreTipo, P.IDDivisionProducto, DP.Nombre AS NombreDivision, "
        cSQL = cSQL & " P.IDGrupoProducto, GP.Nombre AS NombreGrupo, P.IDFamiliaProducto, FP.Nombre AS NombreFamilia, P.IDLineaVenta, LV.Nombre AS NombreLineaVenta, "
        cSQL = cSQL & " P.IDUnidadProducto, UP.IDUnidadMedidaIngreso, UP.IDUnidadMedidaSalida, P.IDDefinicionAlmacenaje, DA.Nombre AS NombreDefinicionAlmacenaje, P.IDCaducidad, "
        cSQL = cSQL & " C.DiasReanalisis, C.DiasCaducidad, P.IDRotacionABC, R.Nombre AS NombreRotacionABC, P.IDUnidadCubicacion, UC.Nombre AS NombreUnidadCubicacion, "
        cSQL = cSQL & " P.Nombre, P.Peso, P.Largo, P.Ancho, P.Alto, P.Volumen, P.CostoUnitario, P.CostoAlmacen, P.PesoPieza, P.LargoPieza, P.AnchoPieza, P.AltoPieza, P.VolumenPieza, "
        cSQL = cSQL & " P.EAN13, P.UPC128, P.DUN14, P.SeEmpaca, P.Etiqueta, P.Leyenda, P.Observacion, P.Nota1, P.Nota2, P.Especie, P.Variedad, P.Calibre, P.Categoria, P.Origen, "
        cSQL = cSQL & " P.ProductoActivo"
        cSQL = cSQL & " FROM Producto AS P INNER JOIN"
        cSQL = cSQL & " Compania AS Cia ON P.IDCompania = Cia.IDCompania INNER JOIN"
        cSQL = cSQL & " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        cSQL = cSQL & " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        cSQL = cSQL & " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        cSQL = cSQL & " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        cSQL = cSQL & " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta INNER JOIN"
        cSQL = cSQL & " UnidadProducto AS UP ON P.IDUnidadProducto = UP.IDUnidadProducto INNER JOIN"
        cSQL = cSQL & " DefinicionAlmacenaje AS DA ON P.IDDefinicionAlmacenaje = DA.IDDefinicionAlmacenaje INNER JOIN"
        cSQL = cSQL & " Caducidad AS C ON P.IDCaducidad = C.IDCaducidad LEFT OUTER JOIN"
        cSQL = cSQL & " RotacionABC AS R ON P.IDRotacionABC = R.IDRotacionABC INNER JOIN"
        cSQL = cSQL & " UnidadCubicacion AS UC ON P.IDUnidadCubicacion = UC.IDUnidadCubicacion"
        cSQL = cSQL & " WHERE P.IDCompania = " & IDCompania.ToString
        ' For SQL, product and company are folded into one string on both sides with STR, which
        ' right-aligns a number in ten characters: product AB of company 7 becomes AB followed by
        ' nine spaces and 7. ORA compares the pair directly and DB2 concatenates with CHAR. Any
        ' other strDB value adds no exclusion.
        Select Case db
            Case "SQL"
                cSQL = cSQL & " AND (P.IDProducto + STR(P.IDCompania)) NOT IN "
                cSQL = cSQL & " (SELECT IDProducto + STR(IDCompania) FROM CriterioSurtido)"
            Case "ORA"
                cSQL = cSQL & " AND (P.IDProducto,P.IDCompania) NOT IN "
                cSQL = cSQL & " (SELECT IDProducto,IDCompania FROM CriterioSurtido)"
            Case "DB2"
                cSQL = cSQL & " AND (P.IDProducto CONCAT CHAR(P.IDCompania)) NOT IN "
                cSQL = cSQL & " (SELECT IDProducto CONCAT CHAR(IDCompania) FROM CriterioSurtido)"
        End Select
        ' Both CampoOrdena and TipoOrdena must be non-empty for the caller's order to be used.
        ' This And evaluates both sides, and if either one is empty the query falls back to
        ' ordering by company and product.
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            cSQL = cSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            cSQL = cSQL & " ORDER BY P.IDCompania,P.IDProducto"
        End If
        Return cSQL
    End Function

    ''' <summary>
    ''' Builds a query for the company's products that have no PasilloSurtido row for the current
    ''' IDCompania and IDBodega, so IDBodega must be set before calling. With IDBodega 0, only
    ''' PasilloSurtido rows whose warehouse is 0 exclude a product.
    ''' </summary>
    Private Function _SinPasilloSurtido(ByVal cadOuter As String) As String
        Dim cSQL As New System.Text.StringBuilder

        cSQL.Append("SELECT P.IDCompania, Cia.Nombre AS NombreCompania, P.IDProducto, P.IDTipoProducto, TP.Nombre AS NombreTipo, P.IDDivisionProducto, DP.Nombre AS NombreDivision, ")
        cSQL.Append(" P.IDGrupoProducto, GP.Nombre AS NombreGrupo, P.IDFamiliaProducto, FP.Nombre AS NombreFamilia, P.IDLineaVenta, LV.Nombre AS NombreLineaVenta, ")
        cSQL.Append(" P.IDUnidadProducto, UP.IDUnidadMedidaIngreso, UP.IDUnidadMedidaSalida, P.IDDefinicionAlmacenaje, DA.Nombre AS NombreDefinicionAlmacenaje, P.IDCaducidad, ")
        cSQL.Append(" C.DiasReanalisis, C.DiasCaducidad, P.IDRotacionABC, R.Nombre AS NombreRotacionABC, P.IDUnidadCubicacion, UC.Nombre AS NombreUnidadCubicacion, ")
        cSQL.Append(" P.Nombre, P.Peso, P.Largo, P.Ancho, P.Alto, P.Volumen, P.CostoUnitario, P.CostoAlmacen, P.PesoPieza, P.LargoPieza, P.AnchoPieza, P.AltoPieza, P.VolumenPieza, ")
        cSQL.Append(" P.EAN13, P.UPC128, P.DUN14, P.SeEmpaca, P.Etiqueta, P.Leyenda, P.Observacion, P.Nota1, P.Nota2, P.Especie, P.Variedad, P.Calibre, P.Categoria, P.Origen, ")
        cSQL.Append(" P.ProductoActivo")
        cSQL.Append(" FROM Producto AS P INNER JOIN")
        cSQL.Append(" Compania AS Cia ON P.IDCompania = Cia.IDCompania INNER JOIN")
        cSQL.Append(" TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN")
        cSQL.Append(" DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN")
        cSQL.Append(" GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN")
        cSQL.Append(" FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN")
        cSQL.Append(" LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta INNER JOIN")
        cSQL.Append(" UnidadProducto AS UP ON P.IDUnidadProducto = UP.IDUnidadProducto INNER JOIN")
        cSQL.Append(" DefinicionAlmacenaje AS DA ON P.IDDefinicionAlmacenaje = DA.IDDefinicionAlmacenaje INNER JOIN")
        cSQL.Append(" Caducidad AS C ON P.IDCaducidad = C.IDCaducidad LEFT OUTER JOIN")
        cSQL.Append(" RotacionABC AS R ON P.IDRotacionABC = R.IDRotacionABC INNER JOIN")
        cSQL.Append(" UnidadCubicacion AS UC ON P.IDUnidadCubicacion = UC.IDUnidadCubicacion")
        cSQL.Append(" WHERE P.IDCompania = ")
        ' StringBuilder.Append of a Long writes its digits directly; the company and warehouse ids
        ' are numeric, so they need no quoting.
        cSQL.Append(IDCompania)
        cSQL.Append(" AND P.IDProducto NOT IN ")
        cSQL.Append(" (SELECT DISTINCT IDProducto FROM PasilloSurtido ")
        cSQL.Append(" WHERE IDCompania = ")
        cSQL.Append(IDCompania)
        cSQL.Append(" AND IDBodega = ")
        cSQL.Append(IDBodega)
        cSQL.Append(")")

        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            cSQL.Append(" ORDER BY ")
            cSQL.Append(CampoOrdena)
            cSQL.Append(" ")
            cSQL.Append(TipoOrdena)
        Else
            cSQL.Append(" ORDER BY P.IDCompania,P.IDProducto")
        End If

        Dim cSQLST As String = cSQL.ToString

        cSQL = Nothing
        Return cSQLST
    End Function

    ''' <summary>
    ''' Finds the products picked under a given label. RegistroSurtido rows whose EtiquetaMaestra or
    ''' EtiquetaEmpaque equals the Etiqueta property are joined to their products and summed into
    ''' Cantidad per product. Here Etiqueta holds the label to search for, not the product's own
    ''' Etiqueta value.
    ''' </summary>
    Private Function _PorEtiquetaMaestraEmpaqueEnRegistroSurtido() As String

        Dim cSQL As String


        ' Several columns here, such as Largo or DiasCaducidad, carry no table prefix. They must
        ' stay unique across all joined tables, or the statement becomes ambiguous.
        cSQL = "      SELECT  SUM(RS.CantidadSurtida) Cantidad,P.IDCompania, Cia.Nombre NombreCompania, P.IDProducto,"
        cSQL = cSQL & "         P.IDTipoProducto, TP.Nombre NombreTipo, P.IDDivisionProducto, DP.Nombre NombreDivision,"
        cSQL = cSQL & "         P.IDGrupoProducto, GP.Nombre NombreGrupo, P.IDFamiliaProducto, FP.Nombre NombreFamilia,"
        cSQL = cSQL & "         P.IDLineaVenta, LV.Nombre NombreLineaVenta, P.IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida,"
        cSQL = cSQL & "         P.IDDefinicionAlmacenaje, DA.Nombre NombreDefinicionAlmacenaje, P.IDCaducidad, DiasReanalisis, DiasCaducidad,"
        cSQL = cSQL & "         P.IDRotacionABC, R.Nombre NombreRotacionABC, P.IDUnidadCubicacion, UC.Nombre NombreUnidadCubicacion, P.Nombre,"
        cSQL = cSQL & "         p.Peso, Largo, Ancho, Alto, p.Volumen, CostoUnitario, CostoAlmacen,"
        cSQL = cSQL & "         PesoPieza, LargoPieza, AnchoPieza, AltoPieza, VolumenPieza, EAN13, UPC128, DUN14,"
        cSQL = cSQL & "         SeEmpaca, Etiqueta, Leyenda, P.Observacion, P.Nota1, P.Nota2, P.Especie, P.Variedad, P.Calibre, P.Categoria, P.Origen"
        ' The NOLOCK table hints are SQL Server syntax, and this builder has no per-database
        ' branches like _SinCriterioSurtido. Reads take no shared locks and can see uncommitted
        ' rows.
        cSQL = cSQL & "      FROM RegistroSurtido RS(NOLOCK)"
        cSQL = cSQL & "		INNER JOIN Producto P(NOLOCK)ON P.IDCompania=RS.IDCompania AND P.IDProducto=RS.IDProducto "
        cSQL = cSQL & "		INNER JOIN Compania Cia (NOLOCK)ON  P.IDCompania = Cia.IDCompania"
        cSQL = cSQL & "		INNER JOIN TipoProducto TP (NOLOCK)ON P.IDTipoProducto = TP.IDTipoProducto"
        cSQL = cSQL & "		LEFT JOIN  DivisionProducto DP (NOLOCK)ON P.IDDivisionProducto =DP.IDDivisionProducto"
        cSQL = cSQL & "		LEFT JOIN GrupoProducto GP (NOLOCK)ON P.IDGrupoProducto =GP.IDGrupoProducto"
        cSQL = cSQL & "		LEFT JOIN FamiliaProducto FP (NOLOCK)ON P.IDFamiliaProducto =FP.IDFamiliaProducto"
        cSQL = cSQL & "		INNER JOIN LineaVenta LV (NOLOCK)ON P.IDLineaVenta = LV.IDLineaVenta"
        cSQL = cSQL & "		INNER JOIN UnidadProducto UP (NOLOCK)ON  P.IDUnidadProducto = UP.IDUnidadProducto"
        cSQL = cSQL & "		INNER JOIN DefinicionAlmacenaje DA (NOLOCK)ON P.IDDefinicionAlmacenaje = DA.IDDefinicionAlmacenaje"
        cSQL = cSQL & "		INNER JOIN Caducidad C (NOLOCK)ON P.IDCaducidad = C.IDCaducidad"
        cSQL = cSQL & "		LEFT JOIN RotacionABC R (NOLOCK)ON P.IDRotacionABC =R.IDRotacionABC"
        cSQL = cSQL & "		INNER JOIN UnidadCubicacion UC (NOLOCK)ON P.IDUnidadCubicacion = UC.IDUnidadCubicacion"
        cSQL = cSQL & "      WHERE (RS.EtiquetaMaestra= '" & EscapaSQL(Etiqueta) & "' OR RS.EtiquetaEmpaque ='" & EscapaSQL(Etiqueta) & "')"
        If IDCompania <> 0 Then
            cSQL = cSQL & " AND P.IDCompania = " & IDCompania.ToString
        End If
        ' The remaining optional filters mirror _SeleccionaBuscaGeneral: IDProducto is a prefix
        ' match, and the integer keys apply only when non-zero. EAN13 and DUN14 must match
        ' exactly, while UPC128 may match anywhere in the column.
        If IDProducto <> Nothing Then
            cSQL = cSQL & " AND P.IDProducto LIKE '" & EscapaSQL(IDProducto) & "%'"
        End If
        If IDTipoProducto <> Nothing Then
            cSQL = cSQL & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> Nothing Then
            cSQL = cSQL & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> Nothing Then
            cSQL = cSQL & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> Nothing Then
            cSQL = cSQL & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> Nothing Then
            cSQL = cSQL & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        If IDDefinicionAlmacenaje <> Nothing Then
            cSQL = cSQL & " AND P.IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString
        End If
        If EAN13 <> Nothing Then
            cSQL = cSQL & " AND P.EAN13 = '" & EscapaSQL(EAN13) & "'"
        End If
        If DUN14 <> Nothing Then
            cSQL = cSQL & " AND P.DUN14 = '" & EscapaSQL(DUN14) & "'"
        End If
        If UPC128 <> Nothing Then
            cSQL = cSQL & " AND P.UPC128 like '%" & EscapaSQL(UPC128) & "%'"
        End If
        ' GROUP BY lists every non-aggregated column so SUM(RS.CantidadSurtida) collapses the
        ' label's records to one row per product. For example, two records of product A with 4 and
        ' 6 units give one row with Cantidad 10.
        cSQL = cSQL & "      GROUP BY P.IDProducto ,P.IDCompania, Cia.Nombre , RS.IDProducto,"
        cSQL = cSQL & "         P.IDTipoProducto, TP.Nombre , P.IDDivisionProducto, DP.Nombre ,"
        cSQL = cSQL & "         P.IDGrupoProducto, GP.Nombre , P.IDFamiliaProducto, FP.Nombre ,"
        cSQL = cSQL & "         P.IDLineaVenta, LV.Nombre , P.IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida,"
        cSQL = cSQL & "         P.IDDefinicionAlmacenaje, DA.Nombre , P.IDCaducidad, DiasReanalisis, DiasCaducidad,"
        cSQL = cSQL & "         P.IDRotacionABC, R.Nombre , P.IDUnidadCubicacion, UC.Nombre , P.Nombre,"
        cSQL = cSQL & "         p.Peso, Largo, Ancho, Alto, p.Volumen, CostoUnitario, CostoAlmacen,"
        cSQL = cSQL & "         PesoPieza, LargoPieza, AnchoPieza, AltoPieza, VolumenPieza, EAN13, UPC128, DUN14,"
        cSQL = cSQL & "        SeEmpaca, Etiqueta, Leyenda, P.Observacion, P.Nota1, P.Nota2, P.Especie, P.Variedad, P.Calibre, P.Categoria, P.Origen"
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            cSQL = cSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            cSQL = cSQL & " ORDER BY P.IDCompania,P.IDProducto"
        End If

        Return cSQL
    End Function

    ''' <summary>
    ''' Maps a TipoConsulta value to the SQL text from one of the three query builders; it builds
    ''' the string only and runs nothing. A value outside the three cases leaves cSQL unassigned, so
    ''' Nothing is returned.
    ''' </summary>
    Public Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta, ByVal cadOuter As String) As String
        Dim cSQL As String

        Select Case OpcionConsulta
            Case TipoConsulta.SinCriterioSurtido
                cSQL = _SinCriterioSurtido(cadOuter)
            Case TipoConsulta.SinPasilloSurtido
                cSQL = _SinPasilloSurtido(cadOuter)
            Case TipoConsulta.PorEtiquetaMaestraEmpaqueEnRegistroSurtido
                cSQL = _PorEtiquetaMaestraEmpaqueEnRegistroSurtido()
        End Select
        Return cSQL
    End Function

    ''' <summary>
    ''' Runs the query chosen by _CreaCadenaConsulta through the same Comando and Conexion routing
    ''' as the other selects, then records the error state.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim db As Object
        Dim cSQL As String
        Dim cadOuter = CadenaOuter()
        db = TipoDB("strConnSQL")
        cSQL = _CreaCadenaConsulta(OpcionConsulta, cadOuter)
        If _EsTransaccion = True Then
            _Selecciona = db.SeleccionaDB(cSQL, "Producto", Comando)
        Else
            If _ConConexion = True Then
                _Selecciona = db.SeleccionaDB(cSQL, "Producto", Conexion)
            Else
                _Selecciona = db.SeleccionaDB(cSQL, "Producto")
            End If
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Function

    ''' <summary>
    ''' Reads one product by its full key, IDCompania plus IDProducto, with all catalog names.
    ''' Unlike the list queries, it always filters by company, so IDCompania 0 matches only rows
    ''' stored with company 0. When the key is not found, the returned table is empty, and
    ''' _SeleccionaProceso turns that into an error.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim db As Object
        Dim cSQL As New System.Text.StringBuilder

        db = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        cSQL.Append("SELECT P.IDCompania, Cia.Nombre AS NombreCompania, P.IDProducto, P.IDTipoProducto, TP.Nombre AS NombreTipo, P.IDDivisionProducto, DP.Nombre AS NombreDivision, ")
        cSQL.Append(" P.IDGrupoProducto, GP.Nombre AS NombreGrupo, P.IDFamiliaProducto, FP.Nombre AS NombreFamilia, P.IDLineaVenta, LV.Nombre AS NombreLineaVenta, ")
        cSQL.Append(" P.IDUnidadProducto, UP.IDUnidadMedidaIngreso, UP.IDUnidadMedidaSalida, P.IDDefinicionAlmacenaje, DA.Nombre AS NombreDefinicionAlmacenaje, P.IDCaducidad, ")
        cSQL.Append(" C.DiasReanalisis, C.DiasCaducidad, P.IDRotacionABC, R.Nombre AS NombreRotacionABC, P.IDUnidadCubicacion, UC.Nombre AS NombreUnidadCubicacion, ")
        cSQL.Append(" P.Nombre, P.Peso, P.Largo, P.Ancho, P.Alto, P.Volumen, P.CostoUnitario, P.CostoAlmacen, P.PesoPieza, P.LargoPieza, P.AnchoPieza, P.AltoPieza, P.VolumenPieza, ")
        cSQL.Append(" P.EAN13, P.UPC128, P.DUN14, P.SeEmpaca, P.Etiqueta, P.Leyenda, P.Observacion, P.Nota1, P.Nota2, P.Especie, P.Variedad, P.Calibre, P.Categoria, P.Origen, ")
        cSQL.Append(" P.ProductoActivo")
        cSQL.Append(" FROM Producto AS P INNER JOIN")
        cSQL.Append(" Compania AS Cia ON P.IDCompania = Cia.IDCompania INNER JOIN")
        cSQL.Append(" TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN")
        cSQL.Append(" DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN")
        cSQL.Append(" GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN")
        cSQL.Append(" FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN")
        cSQL.Append(" LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta INNER JOIN")
        cSQL.Append(" UnidadProducto AS UP ON P.IDUnidadProducto = UP.IDUnidadProducto INNER JOIN")
        cSQL.Append(" DefinicionAlmacenaje AS DA ON P.IDDefinicionAlmacenaje = DA.IDDefinicionAlmacenaje INNER JOIN")
        cSQL.Append(" Caducidad AS C ON P.IDCaducidad = C.IDCaducidad LEFT OUTER JOIN")
        cSQL.Append(" RotacionABC AS R ON P.IDRotacionABC = R.IDRotacionABC INNER JOIN")
        cSQL.Append(" UnidadCubicacion AS UC ON P.IDUnidadCubicacion = UC.IDUnidadCubicacion")
        cSQL.Append(" WHERE P.IDCompania = ")
        cSQL.Append(IDCompania.ToString)
        cSQL.Append(" AND IDProducto = '")
        cSQL.Append(EscapaSQL(IDProducto))
        cSQL.Append("'")

        If _EsTransaccion = True Then
            _SeleccionaLlave = db.SeleccionaDB(cSQL.ToString, "Producto", Comando)
        Else
            If _ConConexion = True Then
                _SeleccionaLlave = db.SeleccionaDB(cSQL.ToString, "Producto", Conexion)
            Else
                _SeleccionaLlave = db.SeleccionaDB(cSQL.ToString, "Producto")
            End If
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Function

    ''' <summary>
    ''' Search behind the search combo: CampoBusca names the field and ValorBusca holds the value.
    ''' Text fields match as prefixes with LIKE 'value%', and numeric fields match exactly through
    ''' ValorNumericoSQL. An unknown CampoBusca adds no condition, and a non-zero IDCompania still
    ''' limits the rows.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim db As Object
        Dim cSQL As String


        db = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        cSQL = "SELECT P.IDCompania, Cia.Nombre AS NombreCompania, IDProducto"
        If bAlias Then
            cSQL = cSQL & " AS Identificador"
        End If
        cSQL = cSQL & " , P.IDTipoProducto, TP.Nombre AS NombreTipo, P.IDDivisionProducto, DP.Nombre AS NombreDivision, "
        cSQL = cSQL & " P.IDGrupoProducto, GP.Nombre AS NombreGrupo, P.IDFamiliaProducto, FP.Nombre AS NombreFamilia, P.IDLineaVenta, LV.Nombre AS NombreLineaVenta, "
        cSQL = cSQL & " P.IDUnidadProducto, UP.IDUnidadMedidaIngreso, UP.IDUnidadMedidaSalida, P.IDDefinicionAlmacenaje, DA.Nombre AS NombreDefinicionAlmacenaje, P.IDCaducidad, "
        cSQL = cSQL & " C.DiasReanalisis, C.DiasCaducidad, P.IDRotacionABC, R.Nombre AS NombreRotacionABC, P.IDUnidadCubicacion, UC.Nombre AS NombreUnidadCubicacion, "
        cSQL = cSQL & " P.Nombre, P.Peso, P.Largo, P.Ancho, P.Alto, P.Volumen, P.CostoUnitario, P.CostoAlmacen, P.PesoPieza, P.LargoPieza, P.AnchoPieza, P.AltoPieza, P.VolumenPieza, "
        cSQL = cSQL & " P.EAN13, P.UPC128, P.DUN14, P.SeEmpaca, P.Etiqueta, P.Leyenda, P.Observacion, P.Nota1, P.Nota2, P.Especie, P.Variedad, P.Calibre, P.Categoria, P.Origen, "
        cSQL = cSQL & " P.ProductoActivo"
        cSQL = cSQL & " FROM Producto AS P INNER JOIN"
        cSQL = cSQL & " Compania AS Cia ON P.IDCompania = Cia.IDCompania INNER JOIN"
        cSQL = cSQL & " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        cSQL = cSQL & " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        cSQL = cSQL & " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        cSQL = cSQL & " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        cSQL = cSQL & " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta INNER JOIN"
        cSQL = cSQL & " UnidadProducto AS UP ON P.IDUnidadProducto = UP.IDUnidadProducto INNER JOIN"
        cSQL = cSQL & " DefinicionAlmacenaje AS DA ON P.IDDefinicionAlmacenaje = DA.IDDefinicionAlmacenaje INNER JOIN"
        cSQL = cSQL & " Caducidad AS C ON P.IDCaducidad = C.IDCaducidad LEFT OUTER JOIN"
        cSQL = cSQL & " RotacionABC AS R ON P.IDRotacionABC = R.IDRotacionABC INNER JOIN"
        cSQL = cSQL & " UnidadCubicacion AS UC ON P.IDUnidadCubicacion = UC.IDUnidadCubicacion"
        cSQL = cSQL & " WHERE 1 = 1"
        If IDCompania <> 0 Then
            cSQL = cSQL & " AND P.IDCompania = " & IDCompania.ToString
        End If
        ' For example, CampoBusca Nombre with ValorBusca caja adds AND P.Nombre LIKE 'caja%'.
        ' CampoBusca IDTipoProducto with ValorBusca x adds AND P.IDTipoProducto = NULL, which
        ' matches no row.
        Select Case CampoBusca
            Case "IDCompania"
                cSQL = cSQL & " AND P.IDCompania = " & ValorNumericoSQL(ValorBusca)
            Case "Compania"
                cSQL = cSQL & " AND Cia.Nombre LIKE '" & EscapaSQL(ValorBusca) & "%'"
            Case "IDProducto"
                cSQL = cSQL & " AND IDProducto LIKE '" & EscapaSQL(ValorBusca) & "%'"
            Case "Nombre"
                cSQL = cSQL & " AND P.Nombre LIKE '" & EscapaSQL(ValorBusca) & "%'"
            Case "IDTipoProducto"
                cSQL = cSQL & " AND P.IDTipoProducto = " & ValorNumericoSQL(ValorBusca)
            Case "TipoProducto"
                cSQL = cSQL & " AND TP.Nombre LIKE '" & EscapaSQL(ValorBusca) & "%'"
            Case "IDUnidadMedidaIngreso"
                cSQL = cSQL & " AND IDUnidadMedidaIngreso LIKE '" & EscapaSQL(ValorBusca) & "%'"
            Case "IDUnidadMedidaSalida"
                cSQL = cSQL & " AND IDUnidadMedidaSalida LIKE '" & EscapaSQL(ValorBusca) & "%'"
            Case "IDDefinicionAlmacenaje"
                cSQL = cSQL & " AND P.IDDefinicionAlmacenaje = " & ValorNumericoSQL(ValorBusca)
            Case "DefinicionAlmacenaje"
                cSQL = cSQL & " AND DA.Nombre LIKE '" & EscapaSQL(ValorBusca) & "%'"
        End Select
        cSQL = cSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        If _EsTransaccion = True Then
            _SeleccionaBusca = db.SeleccionaDB(cSQL, "Producto", Comando)
        Else
            If _ConConexion = True Then
                _SeleccionaBusca = db.SeleccionaDB(cSQL, "Producto", Conexion)
            Else
                _SeleccionaBusca = db.SeleccionaDB(cSQL, "Producto")
            End If
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Function

    ''' <summary>
    ''' Same field search as the other overload, further narrowed by each non-zero classification
    ''' key held in the properties: type, division, group, family, sales line and storage
    ''' definition.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bFiltro As Boolean, ByVal bAlias As Boolean) As DataSet
        Dim db As Object
        Dim cSQL As String

        db = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        cSQL = "SELECT P.IDCompania, Cia.Nombre AS NombreCompania, IDProducto"
        If bAlias Then
            cSQL = cSQL & " AS Identificador"
        End If
        cSQL = cSQL & " , P.IDTipoProducto, TP.Nombre AS NombreTipo, P.IDDivisionProducto, DP.Nombre AS NombreDivision, "
        cSQL = cSQL & " P.IDGrupoProducto, GP.Nombre AS NombreGrupo, P.IDFamiliaProducto, FP.Nombre AS NombreFamilia, P.IDLineaVenta, LV.Nombre AS NombreLineaVenta, "
        cSQL = cSQL & " P.IDUnidadProducto, UP.IDUnidadMedidaIngreso, UP.IDUnidadMedidaSalida, P.IDDefinicionAlmacenaje, DA.Nombre AS NombreDefinicionAlmacenaje, P.IDCaducidad, "
        cSQL = cSQL & " C.DiasReanalisis, C.DiasCaducidad, P.IDRotacionABC, R.Nombre AS NombreRotacionABC, P.IDUnidadCubicacion, UC.Nombre AS NombreUnidadCubicacion, "
        cSQL = cSQL & " P.Nombre, P.Peso, P.Largo, P.Ancho, P.Alto, P.Volumen, P.CostoUnitario, P.CostoAlmacen, P.PesoPieza, P.LargoPieza, P.AnchoPieza, P.AltoPieza, P.VolumenPieza, "
        cSQL = cSQL & " P.EAN13, P.UPC128, P.DUN14, P.SeEmpaca, P.Etiqueta, P.Leyenda, P.Observacion, P.Nota1, P.Nota2, P.Especie, P.Variedad, P.Calibre, P.Categoria, P.Origen, "
        cSQL = cSQL & " P.ProductoActivo"
        cSQL = cSQL & " FROM Producto AS P INNER JOIN"
        cSQL = cSQL & " Compania AS Cia ON P.IDCompania = Cia.IDCompania INNER JOIN"
        cSQL = cSQL & " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        cSQL = cSQL & " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        cSQL = cSQL & " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        cSQL = cSQL & " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        cSQL = cSQL & " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta INNER JOIN"
        cSQL = cSQL & " UnidadProducto AS UP ON P.IDUnidadProducto = UP.IDUnidadProducto INNER JOIN"
        cSQL = cSQL & " DefinicionAlmacenaje AS DA ON P.IDDefinicionAlmacenaje = DA.IDDefinicionAlmacenaje INNER JOIN"
        cSQL = cSQL & " Caducidad AS C ON P.IDCaducidad = C.IDCaducidad LEFT OUTER JOIN"
        cSQL = cSQL & " RotacionABC AS R ON P.IDRotacionABC = R.IDRotacionABC INNER JOIN"
        cSQL = cSQL & " UnidadCubicacion AS UC ON P.IDUnidadCubicacion = UC.IDUnidadCubicacion"
        cSQL = cSQL & " WHERE 1 = 1"
        If IDCompania <> 0 Then
            cSQL = cSQL & " AND P.IDCompania = " & IDCompania.ToString
        End If
        ' For an Integer property, <> Nothing compares with 0, so a filter is added only when the
        ' key is non-zero.
        If IDTipoProducto <> Nothing Then
            cSQL = cSQL & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> Nothing Then
            cSQL = cSQL & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> Nothing Then
            cSQL = cSQL & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> Nothing Then
            cSQL = cSQL & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> Nothing Then
            cSQL = cSQL & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        If IDDefinicionAlmacenaje <> Nothing Then
            cSQL = cSQL & " AND P.IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString
        End If

        Select Case CampoBusca
            Case "IDCompania"
                cSQL = cSQL & " AND P.IDCompania = " & ValorNumericoSQL(ValorBusca)
            Case "Compania"
                cSQL = cSQL & " AND Cia.Nombre LIKE '" & EscapaSQL(ValorBusca) & "%'"
            Case "IDProducto"
                cSQL = cSQL & " AND IDProducto LIKE '" & EscapaSQL(ValorBusca) & "%'"
            Case "Nombre"
                cSQL = cSQL & " AND P.Nombre LIKE '" & EscapaSQL(ValorBusca) & "%'"
            Case "IDTipoProducto"
                cSQL = cSQL & " AND P.IDTipoProducto = " & ValorNumericoSQL(ValorBusca)
            Case "TipoProducto"
                cSQL = cSQL & " AND TP.Nombre LIKE '" & EscapaSQL(ValorBusca) & "%'"
            Case "IDUnidadMedidaIngreso"
                cSQL = cSQL & " AND IDUnidadMedidaIngreso LIKE '" & EscapaSQL(ValorBusca) & "%'"
            Case "IDUnidadMedidaSalida"
                cSQL = cSQL & " AND IDUnidadMedidaSalida LIKE '" & EscapaSQL(ValorBusca) & "%'"
            Case "IDDefinicionAlmacenaje"
                cSQL = cSQL & " AND P.IDDefinicionAlmacenaje = " & ValorNumericoSQL(ValorBusca)
            Case "DefinicionAlmacenaje"
                cSQL = cSQL & " AND DA.Nombre LIKE '" & EscapaSQL(ValorBusca) & "%'"
        End Select
        cSQL = cSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        If _EsTransaccion = True Then
            _SeleccionaBusca = db.SeleccionaDB(cSQL, "Producto", Comando)
        Else
            If _ConConexion = True Then
                _SeleccionaBusca = db.SeleccionaDB(cSQL, "Producto", Conexion)
            Else
                _SeleccionaBusca = db.SeleccionaDB(cSQL, "Producto")
            End If
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Function

#End Region

    ''' <summary>
    ''' Zero-based positions of the full search list that ComboBusqueda offers. _ComboSeleccion
    ''' turns a position back into the CampoBusca text, so these members must stay in the same order
    ''' as the names passed to _ComboBusqueda.
    ''' </summary>
    Private Enum TipoBusqueda
        IDProducto
        Nombre
        IDTipoProducto
        TipoProducto
        IDUnidadMedidaIngreso
        IDUnidadMedidaSalida
        IDDefinicionAlmacenaje
        DefinicionAlmacenaje
    End Enum

    ''' <summary>
    ''' Positions of the short list offered when bAlias is True.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDProducto
        Nombre
    End Enum

    ''' <summary>
    ''' Loads the product identified by IDCompania and IDProducto into this object's properties and
    ''' read-only name fields. When the key is not found, _Err is set with a message naming both key
    ''' parts. When the query itself fails, the database error stored by _SeleccionaLlave is kept
    ''' and no property changes.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dts As DataSet
        Dim dt As DataTable
        dts = _SeleccionaLlave()
        If _Err = False Then
            dt = dts.Tables(0)
            If dt.Rows.Count > 0 Then
                ' Values go through the public properties, so the Double columns are rounded to
                ' nDECIMALES on the way in.
                IDCompania = dt.Rows(0)("IDCompania")
                _NombreCompania = dt.Rows(0)("NombreCompania")
                IDProducto = dt.Rows(0)("IDProducto")
                IDTipoProducto = dt.Rows(0)("IDTipoProducto")
                _NombreTipo = dt.Rows(0)("NombreTipo")
                ' Nullable columns go through IIf, which returns Object. Nothing converted to an
                ' Integer or Double property becomes 0, and to a String property stays Nothing. A
                ' NULL IDDivisionProducto therefore reads back as 0, which _Modifica writes again
                ' as NULL.
                IDDivisionProducto = IIf(dt.Rows(0).IsNull("IDDivisionProducto"), Nothing, dt.Rows(0)("IDDivisionProducto"))
                _NombreDivision = IIf(dt.Rows(0).IsNull("NombreDivision"), Nothing, dt.Rows(0)("NombreDivision"))
                IDGrupoProducto = IIf(dt.Rows(0).IsNull("IDGrupoProducto"), Nothing, dt.Rows(0)("IDGrupoProducto"))
                _NombreGrupo = IIf(dt.Rows(0).IsNull("NombreGrupo"), Nothing, dt.Rows(0)("NombreGrupo"))
                IDFamiliaProducto = IIf(dt.Rows(0).IsNull("IDFamiliaProducto"), Nothing, dt.Rows(0)("IDFamiliaProducto"))
                _NombreFamilia = IIf(dt.Rows(0).IsNull("NombreFamilia"), Nothing, dt.Rows(0)("NombreFamilia"))
                IDLineaVenta = dt.Rows(0)("IDLineaVenta")
                _NombreLineaVenta = dt.Rows(0)("NombreLineaVenta")
                IDUnidadProducto = dt.Rows(0)("IDUnidadProducto")
                _IDUnidadMedidaIngreso = dt.Rows(0)("IDUnidadMedidaIngreso")
                _IDUnidadMedidaSalida = dt.Rows(0)("IDUnidadMedidaSalida")
                IDDefinicionAlmacenaje = dt.Rows(0)("IDDefinicionAlmacenaje")
                _NombreDefinicionAlmacenaje = dt.Rows(0)("NombreDefinicionAlmacenaje")
                IDCaducidad = dt.Rows(0)("IDCaducidad")
                _DiasReanalisis = dt.Rows(0)("DiasReanalisis")
                _DiasCaducidad = dt.Rows(0)("DiasCaducidad")
                IDRotacionABC = IIf(dt.Rows(0).IsNull("IDRotacionABC"), Nothing, dt.Rows(0)("IDRotacionABC"))
                _NombreRotacionABC = IIf(dt.Rows(0).IsNull("NombreRotacionABC"), Nothing, dt.Rows(0)("NombreRotacionABC"))
                IDUnidadCubicacion = dt.Rows(0)("IDUnidadCubicacion")
                _NombreUnidadCubicacion = IIf(dt.Rows(0).IsNull("NombreUnidadCubicacion"), Nothing, dt.Rows(0)("NombreUnidadCubicacion"))
                Nombre = dt.Rows(0)("Nombre")
                Peso = IIf(dt.Rows(0).IsNull("Peso"), Nothing, dt.Rows(0)("Peso"))
                Largo = IIf(dt.Rows(0).IsNull("Largo"), Nothing, dt.Rows(0)("Largo"))
                Ancho = IIf(dt.Rows(0).IsNull("Ancho"), Nothing, dt.Rows(0)("Ancho"))
                Alto = IIf(dt.Rows(0).IsNull("Alto"), Nothing, dt.Rows(0)("Alto"))
                Volumen = IIf(dt.Rows(0).IsNull("Volumen"), Nothing, dt.Rows(0)("Volumen"))
                CostoUnitario = IIf(dt.Rows(0).IsNull("CostoUnitario"), Nothing, dt.Rows(0)("CostoUnitario"))
                CostoAlmacen = IIf(dt.Rows(0).IsNull("CostoAlmacen"), Nothing, dt.Rows(0)("CostoAlmacen"))
                PesoPieza = IIf(dt.Rows(0).IsNull("PesoPieza"), Nothing, dt.Rows(0)("PesoPieza"))
                LargoPieza = IIf(dt.Rows(0).IsNull("LargoPieza"), Nothing, dt.Rows(0)("LargoPieza"))
                AnchoPieza = IIf(dt.Rows(0).IsNull("AnchoPieza"), Nothing, dt.Rows(0)("AnchoPieza"))
                AltoPieza = IIf(dt.Rows(0).IsNull("AltoPieza"), Nothing, dt.Rows(0)("AltoPieza"))
                VolumenPieza = IIf(dt.Rows(0).IsNull("VolumenPieza"), Nothing, dt.Rows(0)("VolumenPieza"))
                EAN13 = IIf(dt.Rows(0).IsNull("EAN13"), Nothing, dt.Rows(0)("EAN13"))
                UPC128 = IIf(dt.Rows(0).IsNull("UPC128"), Nothing, dt.Rows(0)("UPC128"))
                DUN14 = IIf(dt.Rows(0).IsNull("DUN14"), Nothing, dt.Rows(0)("DUN14"))
                SeEmpaca = dt.Rows(0)("SeEmpaca")
                Etiqueta = dt.Rows(0)("Etiqueta")
                Leyenda = IIf(dt.Rows(0).IsNull("Leyenda"), Nothing, dt.Rows(0)("Leyenda"))
                Observacion = IIf(dt.Rows(0).IsNull("Observacion"), Nothing, dt.Rows(0)("Observacion"))
                Nota1 = IIf(dt.Rows(0).IsNull("Nota1"), Nothing, dt.Rows(0)("Nota1"))
                Nota2 = IIf(dt.Rows(0).IsNull("Nota2"), Nothing, dt.Rows(0)("Nota2"))
                Especie = IIf(dt.Rows(0).IsNull("Especie"), Nothing, dt.Rows(0)("Especie"))
                Variedad = IIf(dt.Rows(0).IsNull("Variedad"), Nothing, dt.Rows(0)("Variedad"))
                Calibre = IIf(dt.Rows(0).IsNull("Calibre"), Nothing, dt.Rows(0)("Calibre"))
                Categoria = IIf(dt.Rows(0).IsNull("Categoria"), Nothing, dt.Rows(0)("Categoria"))
                Origen = IIf(dt.Rows(0).IsNull("Origen"), Nothing, dt.Rows(0)("Origen"))
                ' A NULL flag is loaded as 'SI', matching the default used on insert and update.
                ProductoActivo = IIf(dt.Rows(0).IsNull("ProductoActivo"), "SI", dt.Rows(0)("ProductoActivo"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Producto para la IDCompania " & IDCompania.ToString & " IDProducto " & IDProducto
            End If
        End If
        ' Both objects are released on every path. dt is still Nothing when the query failed,
        ' hence the separate check.
        If Not dts Is Nothing Then
            dts.Dispose()
            dts = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Maps a position from the search combo to the CampoBusca text that _SeleccionaBusca expects.
    ''' For example, position 3 gives TipoProducto, which searches on TP.Nombre. With bAlias, only 0
    ''' (IDProducto) and 1 (Nombre) are recognized, and any unmatched position makes the function
    ''' return Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDProducto
                    Return "IDProducto"
                Case TipoBusqueda.Nombre
                    Return "Nombre"
                Case TipoBusqueda.IDTipoProducto
                    Return "IDTipoProducto"
                Case TipoBusqueda.TipoProducto
                    Return "TipoProducto"
                Case TipoBusqueda.IDUnidadMedidaIngreso
                    Return "IDUnidadMedidaIngreso"
                Case TipoBusqueda.IDUnidadMedidaSalida
                    Return "IDUnidadMedidaSalida"
                Case TipoBusqueda.IDDefinicionAlmacenaje
                    Return "IDDefinicionAlmacenaje"
                Case TipoBusqueda.DefinicionAlmacenaje
                    Return "DefinicionAlmacenaje"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDProducto
                    Return "IDProducto"
                Case TipoBusquedaAlias.Nombre
                    Return "Nombre"
            End Select
        End If
    End Function

    ''' <summary>
    ''' Clears every writable column property and the error state so the object can be reused for
    ''' another key or filter. Numeric properties become 0 and strings become Nothing. The joined
    ''' name fields, IDBodega, Cantidad and the Comando or Conexion routing are left unchanged.
    ''' </summary>
    Private Sub _Reinicia()
        IDCompania = Nothing
        IDProducto = Nothing
        IDTipoProducto = Nothing
        IDDivisionProducto = Nothing
        IDGrupoProducto = Nothing
        IDFamiliaProducto = Nothing
        IDLineaVenta = Nothing
        IDUnidadProducto = Nothing
        IDDefinicionAlmacenaje = Nothing
        IDCaducidad = Nothing
        IDRotacionABC = Nothing
        IDUnidadCubicacion = Nothing
        Nombre = Nothing
        Peso = Nothing
        Largo = Nothing
        Ancho = Nothing
        Alto = Nothing
        Volumen = Nothing
        CostoUnitario = Nothing
        CostoAlmacen = Nothing
        PesoPieza = Nothing
        LargoPieza = Nothing
        AnchoPieza = Nothing
        AltoPieza = Nothing
        VolumenPieza = Nothing
        EAN13 = Nothing
        UPC128 = Nothing
        DUN14 = Nothing
        SeEmpaca = Nothing
        Etiqueta = Nothing
        Leyenda = Nothing
        Observacion = Nothing
        Nota1 = Nothing
        Nota2 = Nothing
        Especie = Nothing
        Variedad = Nothing
        Calibre = Nothing
        Categoria = Nothing
        Origen = Nothing
        ProductoActivo = Nothing
        _Err = False
        _ErrorStr = Nothing
    End Sub

    ''' <summary>
    ''' Filter-by-example search: each property that is set narrows the result, and unset ones are
    ''' ignored (0 for numbers, Nothing or empty for text). IDProducto is a prefix match, EAN13 and
    ''' DUN14 must match exactly, and UPC128 may match anywhere in the column. The result also
    ''' carries an empty Cantidad column.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral(Optional ByVal bAlias As Boolean = False) As DataSet
        Dim db As Object
        Dim cSQL As String

        db = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        cSQL = "SELECT P.IDCompania, Cia.Nombre AS NombreCompania, IDProducto"
        If bAlias Then
            cSQL = cSQL & " AS Identificador"
        End If
        cSQL = cSQL & " , P.IDTipoProducto, TP.Nombre AS NombreTipo, P.IDDivisionProducto, DP.Nombre AS NombreDivision, "
        cSQL = cSQL & " P.IDGrupoProducto, GP.Nombre AS NombreGrupo, P.IDFamiliaProducto, FP.Nombre AS NombreFamilia, P.IDLineaVenta, LV.Nombre AS NombreLineaVenta, "
        cSQL = cSQL & " P.IDUnidadProducto, UP.IDUnidadMedidaIngreso, UP.IDUnidadMedidaSalida, P.IDDefinicionAlmacenaje, DA.Nombre AS NombreDefinicionAlmacenaje, P.IDCaducidad, "
        cSQL = cSQL & " C.DiasReanalisis, C.DiasCaducidad, P.IDRotacionABC, R.Nombre AS NombreRotacionABC, P.IDUnidadCubicacion, UC.Nombre AS NombreUnidadCubicacion, "
        cSQL = cSQL & " P.Nombre, P.Peso, P.Largo, P.Ancho, P.Alto, P.Volumen, P.CostoUnitario, P.CostoAlmacen, P.PesoPieza, P.LargoPieza, P.AnchoPieza, P.AltoPieza, P.VolumenPieza, "
        cSQL = cSQL & " P.EAN13, P.UPC128, P.DUN14, P.SeEmpaca, P.Etiqueta, P.Leyenda, P.Observacion, P.Nota1, P.Nota2, P.Especie, P.Variedad, P.Calibre, P.Categoria, P.Origen, NULL"
        cSQL = cSQL & " AS Cantidad, P.ProductoActivo"
        cSQL = cSQL & " FROM Producto AS P INNER JOIN"
        cSQL = cSQL & " Compania AS Cia ON P.IDCompania = Cia.IDCompania INNER JOIN"
        cSQL = cSQL & " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        cSQL = cSQL & " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        cSQL = cSQL & " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        cSQL = cSQL & " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        cSQL = cSQL & " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta INNER JOIN"
        cSQL = cSQL & " UnidadProducto AS UP ON P.IDUnidadProducto = UP.IDUnidadProducto INNER JOIN"
        cSQL = cSQL & " DefinicionAlmacenaje AS DA ON P.IDDefinicionAlmacenaje = DA.IDDefinicionAlmacenaje INNER JOIN"
        cSQL = cSQL & " Caducidad AS C ON P.IDCaducidad = C.IDCaducidad LEFT OUTER JOIN"
        cSQL = cSQL & " RotacionABC AS R ON P.IDRotacionABC = R.IDRotacionABC INNER JOIN"
        cSQL = cSQL & " UnidadCubicacion AS UC ON P.IDUnidadCubicacion = UC.IDUnidadCubicacion"
        cSQL = cSQL & " WHERE 1 = 1"
        If IDCompania <> 0 Then
            cSQL = cSQL & " AND P.IDCompania = " & IDCompania.ToString
        End If
        ' _ValidaProducto relies on these conditions: before each call it clears the other filters
        ' and sets exactly one barcode property.
        If IDProducto <> Nothing Then
            cSQL = cSQL & " AND P.IDProducto LIKE '" & EscapaSQL(IDProducto) & "%'"
        End If
        If IDTipoProducto <> Nothing Then
            cSQL = cSQL & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> Nothing Then
            cSQL = cSQL & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> Nothing Then
            cSQL = cSQL & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> Nothing Then
            cSQL = cSQL & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> Nothing Then
            cSQL = cSQL & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        If IDDefinicionAlmacenaje <> Nothing Then
            cSQL = cSQL & " AND P.IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString
        End If
        If EAN13 <> Nothing Then
            cSQL = cSQL & " AND P.EAN13 = '" & EscapaSQL(EAN13) & "'"
        End If
        If DUN14 <> Nothing Then
            cSQL = cSQL & " AND P.DUN14 = '" & EscapaSQL(DUN14) & "'"
        End If
        If UPC128 <> Nothing Then
            cSQL = cSQL & " AND P.UPC128 like '%" & EscapaSQL(UPC128) & "%'"
        End If
        ' Without a caller-given order, rows come by company and then product. That order decides
        ' which product _ValidaProducto takes when several share a barcode.
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            cSQL = cSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            cSQL = cSQL & " ORDER BY P.IDCompania,P.IDProducto"
        End If
        If _EsTransaccion = True Then
            _SeleccionaBuscaGeneral = db.SeleccionaDB(cSQL, "Producto", Comando)
        Else
            If _ConConexion = True Then
                _SeleccionaBuscaGeneral = db.SeleccionaDB(cSQL, "Producto", Conexion)
            Else
                _SeleccionaBuscaGeneral = db.SeleccionaDB(cSQL, "Producto")
            End If
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Function

    ''' <summary>
    ''' Compact product list for the current IDCompania. Each row holds the key and a display text
    ''' made of the key, a space and the name. A non-empty ValorBusca is searched anywhere inside
    ''' the name or any of the three barcodes, while Nothing or an empty value returns all of the
    ''' company's products.
    ''' </summary>
    Private Function _SeleccionaBuscaRF() As DataSet
        Dim db As Object
        Dim cSQL As String

        db = TipoDB("strConnSQL")
        cSQL = "SELECT IDProducto + ' ' + Nombre AS Nombre, IDProducto"
        cSQL = cSQL & " FROM Producto "
        cSQL = cSQL & " WHERE IDCompania = " & IDCompania.ToString
        If ValorBusca <> Nothing Then
            cSQL = cSQL & " AND (Nombre LIKE '%" & EscapaSQL(ValorBusca) & "%' OR UPC128  LIKE '%" & EscapaSQL(ValorBusca) & "%' OR DUN14  LIKE '%" & EscapaSQL(ValorBusca) & "%' OR EAN13  LIKE '%" & EscapaSQL(ValorBusca) & "%')"
        End If
        cSQL = cSQL & " ORDER BY Nombre"
        If _EsTransaccion = True Then
            _SeleccionaBuscaRF = db.SeleccionaDB(cSQL, "Producto", Comando)
        Else
            If _ConConexion = True Then
                _SeleccionaBuscaRF = db.SeleccionaDB(cSQL, "Producto", Conexion)
            Else
                _SeleccionaBuscaRF = db.SeleccionaDB(cSQL, "Producto")
            End If
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Function

    ''' <summary>
    ''' Builds the COUNT statement for an OpcionCuenta. For CuentaPorLlave the result column is
    ''' named nRegistros, which _CuentaPorCondicion reads by that name.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim cSQL As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                cSQL = "SELECT Count(*) AS nRegistros"
                cSQL = cSQL & " FROM Producto"
                cSQL = cSQL & " WHERE IDCompania = " & IDCompania.ToString
                cSQL = cSQL & " AND IDProducto = '" & EscapaSQL(IDProducto) & "'"
        End Select
        Return cSQL
    End Function

    ''' <summary>
    ''' Runs the count on the default path only, without Comando or Conexion, and returns the number
    ''' as a Double: for example, 0 when no row has the current key. _Err and _ErrorStr change only
    ''' on failure, so an error left by an earlier call stays set after a successful count.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim db As Object
        Dim cSQL As String
        Dim dts As DataSet
        Dim dt As DataTable
        Dim nRegistros As Integer = 0

        db = TipoDB("strConnSQL")
        cSQL = _CreaCuentaCondicion(OpcionCuenta)
        dts = db.SeleccionaDB(cSQL, "Producto")
        If db.err = False Then
            dt = dts.Tables(0)
            If dt.Rows.Count > 0 Then
                ' COUNT(*) without GROUP BY always yields one row; a NULL there would become 0
                ' through the Integer variable.
                nRegistros = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0)("nRegistros"))
            End If
        Else
            _Err = db.Err
            _ErrorStr = db.ErrorStr
        End If
        db = Nothing
        If Not dts Is Nothing Then
            dts.Dispose()
            dts = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
        Return nRegistros
    End Function

    ''' <summary>
    ''' Derives three whole numbers from the free-text Observacion, Nota1 and Nota2, and sends them,
    ''' with the key, EAN13 and ABC rotation id, to the interface object's Producto call. The reply
    ''' text is returned. Observacion acts as a factor, 1 when not numeric, and Nota1 and Nota2
    ''' default to 15000. For example, Observacion 2, Nota1 300 and Nota2 150 give 600, 300/150*2 =
    ''' 4, and 150.
    ''' </summary>
    Private Function _GeneraDocumentoPRO(ByVal _TipoAfectacion As String) As String
        Dim Interfaz As New InterfazEasyWMS
        Dim dblValor1, dblValor2, dblValor3, dblNota1, dblFactor As Double
        If IsNumeric(Observacion) Then
            dblFactor = CDbl(Observacion)
        Else
            dblFactor = 1
        End If
        If IsNumeric(Nota1) Then
            dblNota1 = CDbl(Nota1)
        Else
            dblNota1 = 15000
        End If
        Dim dblNota2 As Double
        If IsNumeric(Nota2) Then
            dblNota2 = CDbl(Nota2)
        Else
            dblNota2 = 15000
        End If
        ' With all three texts non-numeric, the values are 15000, 15000/15000*1 = 1, and 15000.
        ' CInt then rounds a half to the even integer, so 2.5 is sent as 2 and 3.5 as 4.
        dblValor1 = dblNota1 * dblFactor
        dblValor2 = dblNota1 / dblNota2 * dblFactor
        dblValor3 = dblNota2
        ' CStr(IDRotacionABC) sends "0" when the rotation is unset, because the property holds 0
        ' rather than Nothing.
        Return Interfaz.Producto(_TipoAfectacion, IDProducto, EAN13, CStr(IDRotacionABC), CInt(dblValor1), CInt(dblValor2), CInt(dblValor3))
    End Function

    ''' <summary>
    ''' The public members from here on mostly forward to their underscore counterparts, so the
    ''' behavior, routing and error reporting are those of the private methods.
    ''' </summary>
    Public Function ObtieneConteoProductoSustituto() As Integer
        Return _ObtieneConteoProductoSustituto()
    End Function

    Public Function ObtieneUbicacionesProductoSustituto(ByVal OrderBY As String) As DataSet
        Return _ObtieneUbicacionesProductoSustituto(OrderBY)
    End Function

    Public Function ObtieneUbicacionesProductoSustituto2(ByVal OrderBY As String) As DataSet
        Return _ObtieneUbicacionesProductoSustituto2(OrderBY)
    End Function

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Sub Modifica(ByVal TipoMod As TipoModificacion)
        _Modifica(TipoMod)
    End Sub

    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function

    Public Function SeleccionaBusca(ByVal bFiltro As Boolean, ByVal bAlias As Boolean) As DataSet
        Return _SeleccionaBusca(bFiltro, bAlias)
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function SeleccionaBuscaGeneral(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBuscaGeneral(bAlias)
    End Function

    ''' <summary>
    ''' Fills the caller's list control through the inherited _ComboBusqueda. The full list gives
    ''' the field names in TipoBusqueda order; with bAlias it gives only IDProducto and Nombre.
    ''' Either way, positions chosen from it match what _ComboSeleccion expects.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDProducto,Nombre,IDTipoProducto,TipoProducto,IDUnidadMedidaIngreso,IDUnidadMedidaSalida,IDDefinicionAlmacenaje,DefinicionAlmacenaje", ddlBusqueda)
        Else
            _ComboBusqueda("IDProducto,Nombre", ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function

    Public Sub Reinicia()
        _Reinicia()
    End Sub

    ''' <summary>
    ''' Función que verifica si un código de producto es válido para consulta o para generar un RO
    ''' </summary>
    ''' <param name="_IDCompania">ID Compañía</param>
    ''' <param name="_CodigoProducto">código de producto</param>
    ''' <param name="_IDProducto">ID Producto</param>
    ''' <param name="_EsDun14">Indica si el producto es de DUN14</param>
    ''' <returns>True si es válido</returns>
    ''' <remarks></remarks>
    Public Function _ValidaProducto(ByVal _IDCompania As Long, ByVal _CodigoProducto As String, ByRef _IDProducto As String, Optional ByRef _EsDun14 As Boolean = False) As Boolean
        ' Resolves a scanned or typed code to a product key by trying, for each candidate code,
        ' six lookups in a fixed order: product key, EAN13, product DUN14, pallet DUN14 through
        ' Armado_Class, UPC128 substring, and ConversionProducto_Class. The first hit fills
        ' _IDProducto, Nombre and the company name and ends the search. This object's properties
        ' are overwritten along the way, so it should not be holding an unsaved product.
        Dim dtsDatos As DataSet
        Dim dtDatos As DataTable
        Dim _EsValido As Boolean
        Dim _Gen As New ConversionProducto_Class
        ' The candidate list starts with the whole code in a one-element array that is grown only
        ' for one subproject.
        Dim aValidaciones As String() = New String(0) {}
        Dim _Armado As New Armado_Class

        aValidaciones(0) = _CodigoProducto

        'Para este subproyecto también se validan los primeros 8 caracteres y los 6 caracteres a partir de la posición 12
        If Common_Class.ObtieneSubProyecto(_IDCompania) = "Talnerex" Then
            ' Mid is 1-based and returns whatever characters exist. For the code
            ' ABCDEFGH1234567890 the candidates are the whole code, ABCDEFGH and 456789. For a
            ' code shorter than 12 characters, the third candidate is an empty string.
            ReDim Preserve aValidaciones(2)
            aValidaciones(1) = Mid(_CodigoProducto, 1, 8)
            aValidaciones(2) = Mid(_CodigoProducto, 12, 6)
        End If

        ' The parameter doubles as the loop variable, so inside the body each candidate replaces
        ' the original code. Exit For ends the loop at the first successful lookup.
        For Each _CodigoProducto In aValidaciones
            _EsValido = False
            ' Both key properties are set before SeleccionaProceso, which reads them as the lookup
            ' key.
            IDCompania = _IDCompania
            IDProducto = _CodigoProducto
            SeleccionaProceso()
            ' SeleccionaProceso sets the error flag both when the query fails and when no row
            ' matches. A clear flag therefore means the candidate is an existing product key.
            If Not Err Then
                _IDProducto = IDProducto
                _EsValido = True
                Exit For
            End If

            'Si por ID no se encontró se prueba con EAN 13
            If Not _EsValido Then
                ' Clears every filter that _SeleccionaBuscaGeneral honors except IDCompania, so
                ' only the barcode set next restricts the search. The Double and text properties
                ' that search ignores are left as they are.
                IDProducto = Nothing
                DUN14 = Nothing
                UPC128 = Nothing
                IDTipoProducto = Nothing
                IDDivisionProducto = Nothing
                IDGrupoProducto = Nothing
                IDFamiliaProducto = Nothing
                IDLineaVenta = Nothing
                IDDefinicionAlmacenaje = Nothing
                EAN13 = _CodigoProducto
                ' Only the first row returned is used, even if several products share the barcode.
                dtsDatos = _SeleccionaBuscaGeneral()
                If Not Err Then
                    dtDatos = dtsDatos.Tables(0)
                    If dtDatos.Rows.Count > 0 Then
                        IDCompania = dtDatos.Rows(0)("IDCompania")
                        _NombreCompania = dtDatos.Rows(0)("NombreCompania")
                        IDProducto = dtDatos.Rows(0)("IDProducto")
                        Nombre = dtDatos.Rows(0)("Nombre")
                        _IDProducto = dtDatos.Rows(0)("IDProducto")
                        _EsValido = True

                        'Y se sale del ciclo
                        Exit For
                    End If
                End If
            End If

            'Si por EAN no se encontró se prueba con DUN 14
            If Not _EsValido Then
                IDProducto = Nothing
                EAN13 = Nothing
                ' EAN13 must be cleared here; otherwise the previous step's value would still
                ' filter, and both barcodes would have to equal the code at once.
                DUN14 = _CodigoProducto
                dtsDatos = _SeleccionaBuscaGeneral()
                If Not Err Then
                    dtDatos = dtsDatos.Tables(0)
                    If dtDatos.Rows.Count > 0 Then
                        IDCompania = dtDatos.Rows(0)("IDCompania")
                        _NombreCompania = dtDatos.Rows(0)("NombreCompania")
                        IDProducto = dtDatos.Rows(0)("IDProducto")
                        Nombre = dtDatos.Rows(0)("Nombre")
                        _IDProducto = dtDatos.Rows(0)("IDProducto")
                        _EsValido = True
                        ' This is the only branch that reports the code as a DUN14 through the
                        ' ByRef flag; the pallet lookup below leaves it False.
                        _EsDun14 = True
                        'Y se sale del ciclo
                        Exit For
                    End If
                End If
            End If

            'Por DUN14 de tarima
            If _EsValido = False Then
                ' The pallet lookup uses the Armado_Class instance created once before the loop
                ' and checks that object's own error flag. The product name comes from the
                ' NombreProducto column rather than Nombre.
                _Armado.DUN14 = _CodigoProducto
                dtsDatos = _Armado.SeleccionaBuscaGeneral
                If Not _Armado.Err Then
                    dtDatos = dtsDatos.Tables(0)
                    If dtDatos.Rows.Count > 0 Then
                        IDCompania = dtDatos.Rows(0)("IDCompania")
                        _NombreCompania = dtDatos.Rows(0)("NombreCompania")
                        IDProducto = dtDatos.Rows(0)("IDProducto")
                        Nombre = dtDatos.Rows(0)("NombreProducto")
                        _IDProducto = dtDatos.Rows(0)("IDProducto")
                        _EsValido = True
                        'Y se sale del ciclo
                        Exit For
                    End If
                End If
            End If


            'Si no se encontró se prueba con UPC128
            If Not _EsValido Then
                ' _SeleccionaBuscaGeneral matches UPC128 with LIKE '%code%', so a code that is
                ' only part of a stored UPC128 also counts as found.
                IDProducto = Nothing
                EAN13 = Nothing
                DUN14 = Nothing
                UPC128 = _CodigoProducto
                dtsDatos = _SeleccionaBuscaGeneral()
                If Not Err Then
                    dtDatos = dtsDatos.Tables(0)
                    If dtDatos.Rows.Count > 0 Then
                        IDCompania = dtDatos.Rows(0)("IDCompania")
                        _NombreCompania = dtDatos.Rows(0)("NombreCompania")
                        IDProducto = dtDatos.Rows(0)("IDProducto")
                        Nombre = dtDatos.Rows(0)("Nombre")
                        _IDProducto = dtDatos.Rows(0)("IDProducto")
                        _EsValido = True
                        'Y se sale del ciclo
                        Exit For
                    End If
                End If
            End If

            'Prueba con la conversión de producto
            If Not _EsValido Then
                ' Last resort: the code is looked up as an IDConversionProducto of the company,
                ' and the conversion record supplies the product key and names. This branch does
                ' not change this object's IDCompania.
                _Gen.IDCompania = _IDCompania
                _Gen.IDConversionProducto = _CodigoProducto
                _Gen.SeleccionaProceso()
                If Not _Gen.Err Then
                    _IDProducto = _Gen.IDProducto
                    Nombre = _Gen.NombreProducto
                    IDProducto = _Gen.IDProducto
                    _NombreCompania = _Gen.NombreCompania
                    _EsValido = True
                    'Y se sale del ciclo
                    Exit For
                End If
            End If

        Next

        ' Clean-up runs once after the loop, whether or not a lookup succeeded.
        _Gen = Nothing
        _Armado = Nothing

        If Not dtsDatos Is Nothing Then
            dtsDatos.Dispose()
        End If
        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
        End If

        dtsDatos = Nothing
        dtDatos = Nothing

        ' Returns False when every candidate failed every lookup; _IDProducto then keeps the value
        ' the caller passed in.
        Return _EsValido

    End Function

    ''' <summary>
    ''' Shared helper that returns the name of the product with the given key. It uses a fresh
    ''' entity, so no caller state is touched, and returns Nothing when the product is not found or
    ''' the query fails.
    ''' </summary>
    Public Shared Function readIndex(ByVal _IDCompania As Long, ByVal _IDProducto As String) As String
        Dim entProducto As New Producto_Class

        entProducto.IDCompania = _IDCompania
        entProducto.IDProducto = _IDProducto

        entProducto.SeleccionaProceso()

        If Not entProducto.Err Then
            readIndex = entProducto.Nombre
        Else
            readIndex = Nothing
        End If

    End Function

    ''' <summary>
    ''' Función que verifica si un código de producto es válido para consulta o para generar un RO
    ''' </summary>
    ''' <param name="_IDCompania">ID Compañía</param>
    ''' <param name="_CodigoProducto">código de producto</param>
    ''' <param name="_IDProducto">ID Producto</param>
    ''' <param name="_EsDun14">Indica si el producto es de DUN14</param>
    ''' <returns>True si es válido</returns>
    ''' <remarks></remarks>
    Public Function ValidaProducto(ByVal _IDCompania As Long, ByVal _CodigoProducto As String, ByRef _IDProducto As String, Optional ByRef _EsDun14 As Boolean = False) As Boolean
        ' Public entry point for _ValidaProducto, with the same parameters and ByRef outputs.
        Return _ValidaProducto(_IDCompania, _CodigoProducto, _IDProducto, _EsDun14)
    End Function

    Public Function SeleccionaBuscaRF() As DataSet
        Return _SeleccionaBuscaRF()
    End Function

    ''' <summary>
    ''' The count is computed in an Integer but returned as a Double.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

    ''' <summary>
    ''' Selects which single barcode column Modifica(TipoMod) updates through
    ''' _CreaCadenaModificacion.
    ''' </summary>
    Enum TipoModificacion
        EAN13
        DUN14
        UPC128
    End Enum

    ''' <summary>
    ''' Selects the query builder that Selecciona(OpcionConsulta) and _CreaCadenaConsulta use. Each
    ''' member corresponds to one private builder returning SQL text.
    ''' </summary>
    Enum TipoConsulta
        SinCriterioSurtido
        SinPasilloSurtido
        PorEtiquetaMaestraEmpaqueEnRegistroSurtido
    End Enum

End Class
