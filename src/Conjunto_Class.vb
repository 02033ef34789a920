' Holds the data for a row of the Conjunto table and reads, inserts and deletes that row by
' building SQL text and passing it to the database object returned by TipoDB("strConnSQL"). String
' values are put through _EscapaComillas before being placed inside quotes. After each call, the
' database object's Err and ErrorStr are copied into _Err and _ErrorStr, so callers check those
' fields for the outcome. Assigning Comando or Conexion before calling a method sends the
' statement through that command or connection, and the flag each one sets then stays on for the
' life of the object. Reads try Comando first, then Conexion, then a default connection, while
' writes use only Comando or the default.
Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class
    Implements System.IDisposable
    'Variables internas
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True once Comando is assigned; every data method then hands Comando to the database
    ''' object, and it wins over Conexion.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _Conexion As Object
    ''' <summary>
    ''' Becomes True once Conexion is assigned, but only _ObtieneConjuntoProductoSustituto looks at
    ''' it, and only when _EsTransaccion is False.
    ''' </summary>
    Private _ConConexion As Boolean = False

    'Declaración de propiedades
    Private _NombreBodega, _NombreCompania, _NombreProducto, _NombreTipoContenedor, _
            _NombreEstadoCalidad, _NombreUnidadMedida, _NombreDestino, _
            _IDPasillo As String
    ''' <summary>
    ''' Kept as Double here but exposed through Capacidad as Integer, so fractional capacity is
    ''' rounded on the way out.
    ''' </summary>
    Private _Capacidad As Double
    Private _IDNave, _IDArea, _IDSector, _IDLado, _
            _PosX, _PosY, _IDTipoTarea, _IDEstadoTarea, _IDUsoUbicacion, _
            _IDTipoUbicacion As Integer
    Private _IDTarea, _Pesar As String
    Private _FechaInicio, _FechaFin As Date
    Private _DiasCaducidadIni, _DiasCaducidadFin, _IDTipoProducto, _IDDivisionProducto, _
    _IDGrupoProducto, _IDFamiliaProducto, _IDLineaVenta As Integer
    Private _IDUsuario As String
    Private _IDAnden As Integer
    Private _IDOrigen As String
    Private _FechaInicial, _FechaFinal As Date
    Private _TipoConsulta As Integer
    Private _ListaTipoTarea, _NombreUbicacion As String
    Private _VolumenContenedor, _Peso As Double
    Private _Contador As Integer

    'Declaración de constructor
    Public Sub New()
        MyBase.new()
    End Sub

#Region "Propiedades"
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Any assignment, even Nothing, switches on the command route, and nothing in this
            ' class switches it off again.
            _EsTransaccion = True
        End Set
    End Property

    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(ByVal value As Object)
            _Conexion = value
            ' As with Comando, any assignment sets the flag for good, so later reads on this
            ' object keep using this connection.
            _ConConexion = True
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

    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            Return _NombreTipoContenedor
        End Get
    End Property

    Public ReadOnly Property NombreEstadoCalidad() As String
        Get
            Return _NombreEstadoCalidad
        End Get
    End Property

    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property

    Public ReadOnly Property NombreUnidadMedida() As String
        Get
            Return _NombreUnidadMedida
        End Get
    End Property

    Public ReadOnly Property NombreDestino() As String
        Get
            Return _NombreDestino
        End Get
    End Property

    Public ReadOnly Property Capacidad() As Integer
        Get
            ' CInt rounds to the nearest integer with ties going to the even number, so 2.5 gives
            ' 2 and 3.5 gives 4, rather than cutting off the fraction.
            Return CInt(_Capacidad)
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

    Public Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
        Set(ByVal Valor As String)
            _IDPasillo = Valor
        End Set
    End Property

    Public Property IDLado() As Integer
        Get
            Return _IDLado
        End Get
        Set(ByVal Valor As Integer)
            _IDLado = Valor
        End Set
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

    Public ReadOnly Property NombreUbicacion() As String
        Get
            Return _NombreUbicacion
        End Get
    End Property

    Public Property IDTipoTarea() As Integer
        Get
            Return _IDTipoTarea
        End Get
        Set(ByVal Valor As Integer)
            _IDTipoTarea = Valor
        End Set
    End Property

    Public Property IDEstadoTarea() As Integer
        Get
            Return _IDEstadoTarea
        End Get
        Set(ByVal Valor As Integer)
            _IDEstadoTarea = Valor
        End Set
    End Property

    Public Property IDUsoUbicacion() As Integer
        Get
            Return _IDUsoUbicacion
        End Get
        Set(ByVal Valor As Integer)
            _IDUsoUbicacion = Valor
        End Set
    End Property

    Public Property IDTipoUbicacion() As Integer
        Get
            Return _IDTipoUbicacion
        End Get
        Set(ByVal Valor As Integer)
            _IDTipoUbicacion = Valor
        End Set
    End Property

    Public Property IDTarea() As String
        Get
            Return _IDTarea
        End Get
        Set(ByVal Valor As String)
            _IDTarea = Valor
        End Set
    End Property

    Public Property Pesar() As String
        Get
            Return _Pesar
        End Get
        Set(ByVal Valor As String)
            _Pesar = Valor
        End Set
    End Property

    Public Property FechaInicio() As Date
        Get
            Return _FechaInicio
        End Get
        Set(ByVal Valor As Date)
            _FechaInicio = Valor
        End Set
    End Property

    Public Property FechaFin() As Date
        Get
            Return _FechaFin
        End Get
        Set(ByVal Valor As Date)
            _FechaFin = Valor
        End Set
    End Property

    Public Property DiasCaducidadIni() As Integer
        Get
            Return _DiasCaducidadIni
        End Get
        Set(ByVal Valor As Integer)
            _DiasCaducidadIni = Valor
        End Set
    End Property

    Public Property DiasCaducidadFin() As Integer
        Get
            Return _DiasCaducidadFin
        End Get
        Set(ByVal Valor As Integer)
            _DiasCaducidadFin = Valor
        End Set
    End Property

    Public Property IDTipoProducto() As Integer
        Get
            Return _IDTipoProducto
        End Get
        Set(ByVal Valor As Integer)
            _IDTipoProducto = Valor
        End Set
    End Property

    Public Property IDDivisionProducto() As Integer
        Get
            Return _IDDivisionProducto
        End Get
        Set(ByVal Valor As Integer)
            _IDDivisionProducto = Valor
        End Set
    End Property

    Public Property IDGrupoProducto() As Integer
        Get
            Return _IDGrupoProducto
        End Get
        Set(ByVal Valor As Integer)
            _IDGrupoProducto = Valor
        End Set
    End Property

    Public Property IDFamiliaProducto() As Integer
        Get
            Return _IDFamiliaProducto
        End Get
        Set(ByVal Valor As Integer)
            _IDFamiliaProducto = Valor
        End Set
    End Property

    Public Property IDLineaVenta() As Integer
        Get
            Return _IDLineaVenta
        End Get
        Set(ByVal Valor As Integer)
            _IDLineaVenta = Valor
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Valor As String)
            _IDUsuario = Valor
        End Set
    End Property

    Public Property IDAnden() As Integer
        Get
            Return _IDAnden
        End Get
        Set(ByVal Valor As Integer)
            _IDAnden = Valor
        End Set
    End Property

    Public Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
        Set(ByVal Valor As String)
            _IDOrigen = Valor
        End Set
    End Property

    Public Property FechaInicial() As Date
        Get
            Return _FechaInicial
        End Get
        Set(ByVal Valor As Date)
            _FechaInicial = Valor
        End Set
    End Property

    Public Property FechaFinal() As Date
        Get
            Return _FechaFinal
        End Get
        Set(ByVal Valor As Date)
            _FechaFinal = Valor
        End Set
    End Property

    Public WriteOnly Property TipoConsulta() As Integer
        Set(ByVal Valor As Integer)
            ' Has no getter, so the value can only be read inside the class through _TipoConsulta.
            _TipoConsulta = Valor
        End Set
    End Property

    Public Property ListaTipoTarea() As String
        Get
            Return _ListaTipoTarea
        End Get
        Set(ByVal Valor As String)
            _ListaTipoTarea = Valor
        End Set
    End Property

    Public ReadOnly Property VolumenContenedor() As Double
        Get
            Return _VolumenContenedor
        End Get
    End Property

    Public Property Peso() As Double
        Get
            Return _Peso
        End Get
        Set(ByVal Valor As Double)
            _Peso = Valor
        End Set
    End Property

    Public Property Contador() As Integer
        Get
            Return _Contador
        End Get
        Set(ByVal Valor As Integer)
            _Contador = Valor
        End Set
    End Property


#End Region

#Region "Métodos"
    ''' <summary>
    ''' Reads lot, quantity, packing, container, location and product columns for the current
    ''' IDConjunto and returns whatever the database object gives back, under the table name
    ''' "Producto". Errors are not raised here; they are left in _Err and _ErrorStr for the caller
    ''' to check.
    ''' </summary>
    Private Function _ObtieneConjuntoProductoSustituto() As DataSet
        Dim _DBClass = TipoDB("strConnSQL")
        Dim _Resultado As DataSet
        CadenaOuter()

        Dim _Sql As String = ""
        _Sql = _Sql & "select LoteInterno,Cantidad,CajaXConjunto,UnidadXCaja,IDContenedor,IDConjunto,IDUbicacion,IDProducto "
        ' IDConjunto is placed inside quotes as text, with any quote in it doubled, so A'1 is sent
        ' as 'A''1'.
        _Sql = _Sql & " from Conjunto where IDConjunto = '" & _EscapaComillas(IDConjunto) & "'"
        ' The order of these checks sets priority: a command beats a connection, and with neither
        ' the database object uses its default.
        If _EsTransaccion Then
            _Resultado = _DBClass.SeleccionaDB(_Sql, "Producto", Comando)
        Else
            If _ConConexion Then
                _Resultado = _DBClass.SeleccionaDB(_Sql, "Producto", Conexion)
            Else
                _Resultado = _DBClass.SeleccionaDB(_Sql, "Producto")
            End If
        End If
        ' The error state is copied right after the call, so it reflects this query and overwrites
        ' whatever an earlier call left.
        _Err = _DBClass.Err
        _ErrorStr = _DBClass.ErrorStr

        ' Only the database object reference is dropped; _Resultado is returned separately.
        _DBClass = Nothing
        Return _Resultado
    End Function

    ''' <summary>
    ''' Inserts the current values as a new Conjunto row with one INSERT naming 31 columns. The
    ''' VALUES list is built in exactly the same order as the column list, so adding or moving a
    ''' column means editing both places together. The statement goes through Comando when set and
    ''' otherwise the default connection; Conexion is not consulted here.
    ''' </summary>
    Private Sub _Agrega()

        Dim _DBClass = TipoDB("strConnSQL")
        Dim _Sql As String

        _Sql = "INSERT INTO Conjunto(IDConjunto, IDBodega, IDCompania, IDTipoContenedor, IDContenedor,"
        _Sql = _Sql & " IDDocumentoIngreso, IDDetalleIngreso, IDEstadoCalidad, IDProducto, IDUnidadMedida,"
        _Sql = _Sql & " IDUbicacion, IDDestino, ConjuntoOrigen, EtiquetaMaestra, Posicion, LoteInterno, LoteFabricante, LoteProveedor,FacturaOriginal,IDRecepcionTransporte, CajaXConjunto,"
        _Sql = _Sql & " UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, Observacion, Nota1, Nota2,FechaFabricacion, IDArmadoOrigen, Precio)"
        ' Numeric IDs are added through ToString with no quotes, while text IDs are quoted and
        ' escaped.
        _Sql = _Sql & " VALUES('" & _EscapaComillas(IDConjunto) & "'," & IDBodega.ToString & "," & IDCompania.ToString & "," & IDTipoContenedor.ToString & ",'"
        _Sql = _Sql & _EscapaComillas(IDContenedor) & "','" & _EscapaComillas(IDDocumentoIngreso) & "'," & IDDetalleIngreso.ToString & ",'"
        _Sql = _Sql & _EscapaComillas(IDEstadoCalidad) & "','" & _EscapaComillas(IDProducto) & "',"
        ' Optional columns compare the value with Nothing, which in VB equals the type's default:
        ' for a String both Nothing and "" give NULL, so IDUnidadMedida = "" writes NULL, while
        ' "KG" writes 'KG'.
        _Sql += IIf(IDUnidadMedida = Nothing, "NULL", "'" & _EscapaComillas(IDUnidadMedida) & "'") + ","
        ' Compared with its type's default, so a value of 0 for a number is written as NULL rather
        ' than 0.
        _Sql += IIf(IDUbicacion = Nothing, "NULL", IDUbicacion.ToString) + ","
        _Sql += IIf(IDDestino = Nothing, "NULL", "'" & _EscapaComillas(IDDestino) & "'") + ","
        _Sql += IIf(ConjuntoOrigen = Nothing, "NULL", "'" & _EscapaComillas(ConjuntoOrigen) & "'") + ","
        _Sql += IIf(EtiquetaMaestra = Nothing, "NULL", "'" & _EscapaComillas(EtiquetaMaestra) & "'") + ","
        ' Posicion and LoteInterno have no NULL branch and are always written as given.
        _Sql = _Sql & Posicion.ToString & ",'" & _EscapaComillas(LoteInterno) & "',"
        _Sql += IIf(LoteFabricante = Nothing, "NULL", "'" & _EscapaComillas(LoteFabricante) & "'") + ","
        _Sql += IIf(LoteProveedor = Nothing, "NULL", "'" & _EscapaComillas(LoteProveedor) & "'") + ","
        _Sql += IIf(FacturaOriginal = Nothing, "NULL", "'" & _EscapaComillas(FacturaOriginal) & "'") + ","
        _Sql += IIf(IDRecepcionTransporte = Nothing, "NULL", "'" & _EscapaComillas(IDRecepcionTransporte) & "'") + ","
        ' Packing and quantity are always written as numbers, default values included.
        _Sql = _Sql & CajaXConjunto.ToString & "," & UnidadXCaja.ToString & "," & Cantidad.ToString & ","
        ' A date equal to Nothing, the default Date of 1 January 0001, is written as NULL; any
        ' other date is passed through FormateaFecha.
        _Sql += IIf(FechaReanalisis = Nothing, "NULL", FormateaFecha(FechaReanalisis)) + ","
        ' FechaCaducidad has no NULL branch, so even a default date is formatted and written.
        _Sql = _Sql & FormateaFecha(FechaCaducidad) & ","
        _Sql += IIf(Observacion = Nothing, "NULL", "'" & _EscapaComillas(Observacion) & "'") + ","
        _Sql += IIf(Nota1 = Nothing, "NULL", "'" & _EscapaComillas(Nota1) & "'") + ","
        _Sql += IIf(Nota2 = Nothing, "NULL", "'" & _EscapaComillas(Nota2) & "'") + ","
        _Sql += IIf(FechaFabricacion = Nothing, "NULL", FormateaFecha(FechaFabricacion)) + ","
        ' Like the other optional columns, a value equal to its type's default becomes NULL.
        _Sql += IIf(IDArmadoOrigen = Nothing, "NULL", IDArmadoOrigen.ToString) & ","
        ' A Precio equal to its type's default, such as 0, is written as NULL, so a zero price is
        ' stored as NULL; this piece also closes the VALUES list.
        _Sql += IIf(Precio = Nothing, "NULL", Precio) & ")"
        ' When Comando is set, the insert runs inside the caller's command, so it lives or dies
        ' with the caller's other statements.
        If _EsTransaccion Then
            _DBClass.EjecutaDB(_Sql, Comando)
        Else
            _DBClass.EjecutaDB(_Sql)
        End If
        ' The outcome is left in _Err and _ErrorStr for the caller, the same as after a read.
        _Err = _DBClass.Err
        _ErrorStr = _DBClass.ErrorStr
        _DBClass = Nothing

    End Sub

    ''' <summary>
    ''' Deletes every row whose IDConjunto equals the current value. It goes through Comando when
    ''' set and otherwise the default connection, and leaves the outcome in _Err and _ErrorStr.
    ''' </summary>
    Private Sub _Elimina()
        Dim _DBClass = TipoDB("strConnSQL")

        Dim _Sql As String

        _Sql = "DELETE FROM Conjunto"
        ' Escaped the same way as in the read and insert, so the same IDConjunto text matches here
        ' as was stored.
        _Sql = _Sql & " WHERE IDConjunto = '" & _EscapaComillas(IDConjunto) & "'"
        ' Inside a caller's command, the delete joins whatever work that command is already
        ' carrying.
        If _EsTransaccion Then
            _DBClass.EjecutaDB(_Sql, Comando)
        Else
            _DBClass.EjecutaDB(_Sql)
        End If
        _Err = _DBClass.Err
        _ErrorStr = _DBClass.ErrorStr
        _DBClass = Nothing

    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a SQL string literal, for example Bo'4
    ''' becomes Bo''4. Every caller in this class wraps the result in quotes itself.
    ''' </summary>
    Private Shared Function _EscapaComillas(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

#End Region

#Region "Operadores"

    'Campos de búsqueda
    Public CondicionesBusqueda As CondicionesBusqueda_struc

#End Region

End Class
