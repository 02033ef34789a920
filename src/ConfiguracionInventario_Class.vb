''' <summary>
''' Maps one ConfiguracionInventario row, keyed by company, product and inventory type, to
''' properties and builds literal SQL text to insert, update, delete and query it. Each operation
''' gets a database object from TipoDB and runs its SQL through EjecutaDB or SeleccionaDB. It then
''' copies that object's Err and ErrorStr into _Err and _ErrorStr, so callers read Err after every
''' call. Once Comando is assigned, every later operation passes it along with the SQL, so several
''' calls can share one transaction object. On write, zero numbers, empty strings and default dates
''' become SQL NULL, and _SeleccionaProceso maps NULL back to those same defaults, so a load
''' followed by Modifica keeps the nulls.
''' </summary>
Public Class ConfiguracionInventario_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' The implicit values 0 to 3 are what _ComboSeleccion switches on, and they follow the same
    ''' order as the field list that ComboBusqueda passes.
    ''' </summary>
    Private Shadows Enum TipoBusqueda
        IDProducto
        Producto
        IDTipoInventario
        TipoInventario
    End Enum
    ''' <summary>
    ''' Typed Object and handed unchanged to EjecutaDB and SeleccionaDB, so its real type is
    ''' whatever those methods accept.
    ''' </summary>
    Private _Comando As Object                                      ' Transacción SQL
    ''' <summary>
    ''' Only the Comando setter changes this, and nothing in this class sets it back to False, so
    ''' after one assignment the instance stays in transaction mode for its whole life.
    ''' </summary>
    Private _EsTransaccion As Boolean = False                       ' Determina si la operación se está ejecutando en una transacción
    ' Propiedades y Atributos Generador desde BD.TABLA(Tipo de Dato)
    Private _IDCompania As Long                                 ' ConfiguracionInventario.IDCompania(int,NOT NULL)
    Private _IDProducto As String                               ' ConfiguracionInventario.IDProducto(varchar(50),NOT NULL)
    Private _IDTipoInventario As Integer                        ' ConfiguracionInventario.IDTipoInventario(int,NOT NULL)
    ''' <summary>
    ''' The Solicita* columns hold two-character flags, and _SolicitaDatosGenerales counts a flag as
    ''' set only when its value is "SI".
    ''' </summary>
    Private _SolicitaEstadoCalidad As String                    ' ConfiguracionInventario.SolicitaEstadoCalidad(varchar(2),NOT NULL)
    Private _IDEstadoCalidad As String                          ' ConfiguracionInventario.IDEstadoCalidad(varchar(10),NULL)
    Private _SolicitaTipoContenedor As String                   ' ConfiguracionInventario.SolicitaTipoContenedor(varchar(2),NOT NULL)
    Private _IDTipoContenedor As Integer                        ' ConfiguracionInventario.IDTipoContenedor(int,NULL)
    Private _SolicitaLoteFabricante As String                   ' ConfiguracionInventario.SolicitaLoteFabricante(varchar(2),NOT NULL)
    Private _LoteFabricante As String                           ' ConfiguracionInventario.LoteFabricante(varchar(30),NULL)
    Private _SolicitaLoteProveedor As String                    ' ConfiguracionInventario.SolicitaLoteProveedor(varchar(2),NOT NULL)
    Private _LoteProveedor As String                            ' ConfiguracionInventario.LoteProveedor(varchar(30),NULL)
    Private _SolicitaArmado As String                           ' ConfiguracionInventario.SolicitaArmado(varchar(2),NOT NULL)
    ''' <summary>
    ''' The UnidadXCaja setter stores this already rounded to nDECIMALES, and the getter that the
    ''' write methods read rounds it again.
    ''' </summary>
    Private _UnidadXCaja As Double                              ' ConfiguracionInventario.UnidadXCaja(float,NULL)
    Private _CajaXConjunto As Long                              ' ConfiguracionInventario.CajaXConjunto(bigint,NULL)
    Private _SolicitaFechaCaducidad As String                   ' ConfiguracionInventario.SolicitaFechaCaducidad(varchar(2),NOT NULL)
    Private _IDCriterioFechaCaducidad As Integer                ' ConfiguracionInventario.IDCriterioFechaCaducidad(int,NULL)
    ''' <summary>
    ''' The DateTime default, which equals Nothing, stands for NULL here: the write methods send
    ''' NULL for it, and _SeleccionaProceso stores it when the column is NULL.
    ''' </summary>
    Private _FechaCaducidad As DateTime                         ' ConfiguracionInventario.FechaCaducidad(date,NULL)
    Private _SolicitaFechaReanalisis As String                  ' ConfiguracionInventario.SolicitaFechaReanalisis(varchar(2),NOT NULL)
    Private _IDCriterioFechaReanalisis As Integer               ' ConfiguracionInventario.IDCriterioFechaReanalisis(int,NULL)
    Private _FechaReanalisis As DateTime                        ' ConfiguracionInventario.FechaReanalisis(date,NULL)
    Private _InventarioPorPieza As String                       ' ConfiguracionInventario.InventarioPorPieza(varchar(2),)
    Private _SegundoConteo As String                            ' ConfiguracionInventario.SegundoConteo(varchar(2),)
    Private _NombreCompania As String                           ' Compania.Nombre(varchar(50),NOT NULL)
    Private _NombreProducto As String                           ' Producto.Nombre(varchar(100),NOT NULL)
    Private _NombreTipoInventario As String                     ' TipoInventario.Nombre(varchar(50),NOT NULL)
    Private _NombreEstadoCalidad As String                      ' EstadoCalidad.Nombre(varchar(50),NULL)
    Private _NombreTipoContenedor As String                     ' TipoContenedor.Nombre(varchar(50),NULL)
    ''' <summary>
    ''' Both criterion names come from CriterioFechaInventario through two separate joins: CFI on
    ''' IDCriterioFechaCaducidad and CFI2 on IDCriterioFechaReanalisis.
    ''' </summary>
    Private _NombreCriterioFecCad As String                     ' CriterioFechaInventario.Nombre(varchar(50),NOT NULL)
    Private _NombreCriterioFecRea As String                     ' CriterioFechaInventario.Nombre(varchar(50),NOT NULL)

    ' Métodos Públicos Generados desde BD.TABLA
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Assigning any value, even Nothing, switches the instance to transaction mode,
            ' because each operation tests this flag and not whether _Comando is set.
            _EsTransaccion = True
        End Set
    End Property
    ' PROPIEDADES ######################################################################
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
    Public Property IDTipoInventario() As Integer
        Get
            Return _IDTipoInventario
        End Get
        Set(ByVal Value As Integer)
            _IDTipoInventario = Value
        End Set
    End Property
    Public Property SolicitaEstadoCalidad() As String
        Get
            Return _SolicitaEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _SolicitaEstadoCalidad = Value
        End Set
    End Property
    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property
    Public Property SolicitaTipoContenedor() As String
        Get
            Return _SolicitaTipoContenedor
        End Get
        Set(ByVal Value As String)
            _SolicitaTipoContenedor = Value
        End Set
    End Property
    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property
    Public Property SolicitaLoteFabricante() As String
        Get
            Return _SolicitaLoteFabricante
        End Get
        Set(ByVal Value As String)
            _SolicitaLoteFabricante = Value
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
    Public Property SolicitaLoteProveedor() As String
        Get
            Return _SolicitaLoteProveedor
        End Get
        Set(ByVal Value As String)
            _SolicitaLoteProveedor = Value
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
    Public Property SolicitaArmado() As String
        Get
            Return _SolicitaArmado
        End Get
        Set(ByVal Value As String)
            _SolicitaArmado = Value
        End Set
    End Property
    Public Property UnidadXCaja() As Double
        Get
            ' Math.Round uses its default midpoint-to-even rule, so if nDECIMALES were 2, 1.236
            ' would read as 1.24 and 0.125 as 0.12.
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _UnidadXCaja = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Public Property CajaXConjunto() As Long
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal Value As Long)
            _CajaXConjunto = Value
        End Set
    End Property
    Public Property SolicitaFechaCaducidad() As String
        Get
            Return _SolicitaFechaCaducidad
        End Get
        Set(ByVal Value As String)
            _SolicitaFechaCaducidad = Value
        End Set
    End Property
    Public Property IDCriterioFechaCaducidad() As Integer
        Get
            Return _IDCriterioFechaCaducidad
        End Get
        Set(ByVal Value As Integer)
            _IDCriterioFechaCaducidad = Value
        End Set
    End Property
    Public Property FechaCaducidad() As DateTime
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal Value As DateTime)
            _FechaCaducidad = Value
        End Set
    End Property
    Public Property SolicitaFechaReanalisis() As String
        Get
            Return _SolicitaFechaReanalisis
        End Get
        Set(ByVal Value As String)
            _SolicitaFechaReanalisis = Value
        End Set
    End Property
    Public Property IDCriterioFechaReanalisis() As Integer
        Get
            Return _IDCriterioFechaReanalisis
        End Get
        Set(ByVal Value As Integer)
            _IDCriterioFechaReanalisis = Value
        End Set
    End Property
    Public Property FechaReanalisis() As DateTime
        Get
            Return _FechaReanalisis
        End Get
        Set(ByVal Value As DateTime)
            _FechaReanalisis = Value
        End Set
    End Property
    Public Property InventarioPorPieza() As String
        Get
            Return _InventarioPorPieza
        End Get
        Set(ByVal Value As String)
            _InventarioPorPieza = Value
        End Set
    End Property
    Public Property SegundoConteo() As String
        Get
            Return _SegundoConteo
        End Get
        Set(ByVal Value As String)
            _SegundoConteo = Value
        End Set
    End Property
    ''' <summary>
    ''' The Nombre* values are read-only and only _SeleccionaProceso fills them, from the joined
    ''' lookup tables. A load that finds no row leaves their earlier values in place.
    ''' </summary>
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
    Public ReadOnly Property NombreTipoInventario() As String
        Get
            Return _NombreTipoInventario
        End Get
    End Property
    Public ReadOnly Property NombreEstadoCalidad() As String
        Get
            Return _NombreEstadoCalidad
        End Get
    End Property
    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            Return _NombreTipoContenedor
        End Get
    End Property
    Public ReadOnly Property NombreCriterioFecCad() As String
        Get
            Return _NombreCriterioFecCad
        End Get
    End Property
    Public ReadOnly Property NombreCriterioFecRea() As String
        Get
            Return _NombreCriterioFecRea
        End Get
    End Property
    ' METODOS AGREGAR, ELIMINAR, MODIFICAR Y SELECCIONAR ##################################
    Private Sub _Agrega()
        ' Each method builds its own database object from the "strConnSQL" key. Because ConoceDB
        ' is typed Object, EjecutaDB, Err and ErrorStr are bound late at run time, which needs
        ' Option Strict Off.
        Const TSQL As String = "strConnSQL"
        Dim ConoceDB As Object = TipoDB(TSQL)
        ' The 22 columns and the 22 values must stay in the same order. Strings are wrapped in
        ' quotes, and optional values become NULL, so IDTipoContenedor 0 gives NULL while 7 gives
        ' 7.
        Dim SQL As String = _
            "INSERT INTO ConfiguracionInventario (IDCompania,IDProducto,IDTipoInventario," & _
            " SolicitaEstadoCalidad,IDEstadoCalidad,SolicitaTipoContenedor,IDTipoContenedor," & _
            " SolicitaLoteFabricante,LoteFabricante,SolicitaLoteProveedor,LoteProveedor,SolicitaArmado," & _
            " UnidadXCaja,CajaXConjunto,SolicitaFechaCaducidad,IDCriterioFechaCaducidad,FechaCaducidad," & _
            " SolicitaFechaReanalisis,IDCriterioFechaReanalisis,FechaReanalisis,InventarioPorPieza,SegundoConteo)" & _
            " VALUES (" & _
            _IDCompania.ToString & ",'" & _
            _EscapaComilla(_IDProducto) & "'," & _
            _IDTipoInventario.ToString & "," & _
            "'" & _SolicitaEstadoCalidad & "'," & _
                  IIf(_IDEstadoCalidad = Nothing, "NULL", "'" & _EscapaComilla(_IDEstadoCalidad) & "'") & "," & _
            "'" & _SolicitaTipoContenedor & "'," & _
                  IIf(IDTipoContenedor = 0, "NULL", _IDTipoContenedor.ToString) & "," & _
            "'" & _SolicitaLoteFabricante & "'," & _
                  IIf(_LoteFabricante = Nothing, "NULL", "'" & _EscapaComilla(_LoteFabricante) & "'") & "," & _
            "'" & _SolicitaLoteProveedor & "'," & _
                  IIf(_LoteProveedor = Nothing, "NULL", "'" & _EscapaComilla(_LoteProveedor) & "'") & "," & _
            "'" & _SolicitaArmado & "'," & _
                  IIf(UnidadXCaja = 0, "NULL", UnidadXCaja.ToString) & "," & _
                  IIf(_CajaXConjunto = 0, "NULL", _CajaXConjunto.ToString) & "," & _
            "'" & _SolicitaFechaCaducidad & "'," & _
                  IIf(_IDCriterioFechaCaducidad = 0, "NULL", _IDCriterioFechaCaducidad.ToString) & "," & _
                  IIf(_FechaCaducidad = Nothing, "NULL", FormateaFecha(_FechaCaducidad)) & "," & _
            "'" & _SolicitaFechaReanalisis & "'," & _
                  IIf(_IDCriterioFechaReanalisis = 0, "NULL", _IDCriterioFechaReanalisis.ToString) & "," & _
                  IIf(_FechaReanalisis = Nothing, "NULL", FormateaFecha(_FechaReanalisis)) & "," & _
                  IIf(_InventarioPorPieza = Nothing, "NULL", "'" & _InventarioPorPieza & "'") & "," & _
                  IIf(_SegundoConteo = Nothing, "NULL", "'" & _SegundoConteo & "'") & ")"
        ' Passing _Comando with the SQL is how one assigned Comando lets this statement join the
        ' caller's transaction.
        If _EsTransaccion Then ' Transacción SQL
            ConoceDB.EjecutaDB(SQL, _Comando)
        Else
            ConoceDB.EjecutaDB(SQL)
        End If
        ' The result is copied right after execution and overwrites any earlier error state, so an
        ' error left by a previous call does not outlive a successful one.
        _Err = ConoceDB.Err
        _ErrorStr = ConoceDB.ErrorStr
    End Sub
    Private Sub _Elimina()
        Const TSQL As String = "strConnSQL"
        Dim ConoceDB As Object = TipoDB(TSQL)
        ' Deletes by the full three-column key. When IDProducto is empty or IDTipoInventario is 0,
        ' the WHERE still compares against those values instead of dropping the condition, unlike
        ' _SeleccionaBuscaGeneral.
        Dim SQL As String = "DELETE FROM ConfiguracionInventario" & _
                            " WHERE IDCompania = " & _IDCompania.ToString
        SQL &= " AND IDProducto = '" & _EscapaComilla(_IDProducto) & "'"
        SQL &= " AND IDTipoInventario = " & _IDTipoInventario.ToString
        If _EsTransaccion Then ' Transacción SQL
            ConoceDB.EjecutaDB(SQL, _Comando)
        Else
            ConoceDB.EjecutaDB(SQL)
        End If
        _Err = ConoceDB.Err
        _ErrorStr = ConoceDB.ErrorStr
    End Sub
    Private Sub _Modifica()
        Const TSQL As String = "strConnSQL"
        Dim ConoceDB As Object = TipoDB(TSQL)
        ' Rewrites every non-key column from the current properties, so any property never set or
        ' loaded is written as NULL or its default; load the row with SeleccionaProceso before
        ' changing a few fields. The key columns appear only in the WHERE, so this cannot move a
        ' row to another key.
        Dim SQL As String = _
            "UPDATE ConfiguracionInventario SET "
        SQL &= " SolicitaEstadoCalidad = '" & _SolicitaEstadoCalidad & "',"
        ' For strings, = Nothing is True for both Nothing and "", so an empty IDEstadoCalidad is
        ' written as NULL rather than ''.
        SQL &= " IDEstadoCalidad = " & _
                  IIf(_IDEstadoCalidad = Nothing, "NULL", "'" & _EscapaComilla(_IDEstadoCalidad) & "'") & ","
        SQL &= " SolicitaTipoContenedor = '" & _SolicitaTipoContenedor & "',"
        SQL &= " IDTipoContenedor = " & _
                  IIf(IDTipoContenedor = 0, "NULL", _IDTipoContenedor.ToString) & ","
        SQL &= " SolicitaLoteFabricante = '" & _SolicitaLoteFabricante & "',"
        SQL &= " LoteFabricante = " & _
                  IIf(_LoteFabricante = Nothing, "NULL", "'" & _EscapaComilla(_LoteFabricante) & "'") & ","
        SQL &= " SolicitaLoteProveedor = '" & _SolicitaLoteProveedor & "',"
        SQL &= " LoteProveedor = " & _
                  IIf(_LoteProveedor = Nothing, "NULL", "'" & _EscapaComilla(_LoteProveedor) & "'") & ","
        SQL &= " SolicitaArmado = '" & _SolicitaArmado & "',"
        ' Reads the rounded getter, so a quantity that rounds to zero is stored as NULL; with
        ' nDECIMALES at 2, for example, 0.004 rounds to 0 and becomes NULL.
        SQL &= " UnidadXCaja = " & _
                  IIf(UnidadXCaja = 0, "NULL", UnidadXCaja.ToString) & ","
        SQL &= " CajaXConjunto = " & _
                  IIf(_CajaXConjunto = 0, "NULL", _CajaXConjunto.ToString) & ","
        SQL &= " SolicitaFechaCaducidad = '" & _SolicitaFechaCaducidad & "',"
        SQL &= " IDCriterioFechaCaducidad = " & _
                  IIf(_IDCriterioFechaCaducidad = 0, "NULL", _IDCriterioFechaCaducidad.ToString) & ","
        ' IIf is an ordinary function that evaluates both arguments, so FormateaFecha also runs
        ' for the default date and its result is then dropped in favour of NULL.
        SQL &= " FechaCaducidad = " & _
                  IIf(_FechaCaducidad = Nothing, "NULL", FormateaFecha(_FechaCaducidad)) & ","
        SQL &= " SolicitaFechaReanalisis = '" & _SolicitaFechaReanalisis & "',"
        SQL &= " IDCriterioFechaReanalisis = " & _
                  IIf(_IDCriterioFechaReanalisis = 0, "NULL", _IDCriterioFechaReanalisis.ToString) & ","
        SQL &= " FechaReanalisis = " & _
                  IIf(_FechaReanalisis = Nothing, "NULL", FormateaFecha(_FechaReanalisis)) & ","
        SQL &= " InventarioPorPieza = " & _
                  IIf(_InventarioPorPieza = Nothing, "NULL", "'" & _InventarioPorPieza & "'") & ","
        SQL &= " SegundoConteo = " & _
                  IIf(_SegundoConteo = Nothing, "NULL", "'" & _SegundoConteo & "'")
        ' Same key as _Elimina and _SeleccionaLlave. This method adds no check of how many rows
        ' changed, so only ConoceDB's own Err signals a problem.
        SQL &= " WHERE IDCompania = " & _IDCompania.ToString
        SQL &= " AND IDProducto = '" & _EscapaComilla(_IDProducto) & "'"
        SQL &= " AND IDTipoInventario = " & _IDTipoInventario.ToString
        If _EsTransaccion Then ' Transacción SQL
            ConoceDB.EjecutaDB(SQL, _Comando)
        Else
            ConoceDB.EjecutaDB(SQL)
        End If
        _Err = ConoceDB.Err
        _ErrorStr = ConoceDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Lists every configuration of the current IDCompania, ignoring IDProducto and
    ''' IDTipoInventario. It returns SeleccionaDB's DataSet with its table named
    ''' ConfiguracionInventario.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        CadenaOuter()
        Const TSQL As String = "strConnSQL"
        Dim ConoceDB As Object = TipoDB(TSQL)
        Dim SQL As String = _
            "SELECT  CI.IDCompania, C.Nombre AS NombreCompania, CI.IDProducto, P.Nombre AS NombreProducto, CI.IDTipoInventario, TI.Nombre AS NombreTipoInventario, "
        SQL &= " CI.SolicitaEstadoCalidad, CI.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, CI.SolicitaTipoContenedor, CI.IDTipoContenedor, "
        SQL &= " TC.Nombre AS NombreTipoContenedor, CI.SolicitaLoteFabricante, CI.LoteFabricante, CI.SolicitaLoteProveedor, CI.LoteProveedor, CI.SolicitaArmado, CI.UnidadXCaja, "
        SQL &= " CI.CajaXConjunto, CI.SolicitaFechaCaducidad, CI.IDCriterioFechaCaducidad, CFI.Nombre AS NombreCriterioFecCad, CI.FechaCaducidad, CI.SolicitaFechaReanalisis, "
        SQL &= " CI.IDCriterioFechaReanalisis, CFI2.Nombre AS NombreCriterioFecRea, CI.FechaReanalisis, CI.InventarioPorPieza, CI.SegundoConteo"
        ' The INNER JOINs drop any configuration whose company, product (matched on company and
        ' product together) or inventory type has no lookup row. The LEFT OUTER JOINs keep rows
        ' whose optional IDs are NULL and leave their Nombre columns NULL.
        SQL &= " FROM ConfiguracionInventario AS CI INNER JOIN"
        SQL &= " Compania AS C ON CI.IDCompania = C.IDCompania INNER JOIN"
        SQL &= " Producto AS P ON CI.IDCompania = P.IDCompania AND CI.IDProducto = P.IDProducto INNER JOIN"
        SQL &= " TipoInventario AS TI ON CI.IDTipoInventario = TI.IDTipoInventario LEFT OUTER JOIN"
        SQL &= " EstadoCalidad AS EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad LEFT OUTER JOIN"
        SQL &= " TipoContenedor AS TC ON CI.IDTipoContenedor = TC.IDTipoContenedor LEFT OUTER JOIN"
        SQL &= " CriterioFechaInventario AS CFI ON CI.IDCriterioFechaCaducidad = CFI.IDCriterioFechaInventario LEFT OUTER JOIN"
        SQL &= " CriterioFechaInventario AS CFI2 ON CI.IDCriterioFechaReanalisis = CFI2.IDCriterioFechaInventario"
        SQL &= " WHERE CI.IDCompania = " & _IDCompania.ToString
        ' When either CampoOrdena or TipoOrdena is empty, the default key order is used, so both
        ' must be set to sort any other way.
        If (CampoOrdena = Nothing) Or (TipoOrdena = Nothing) Then
            SQL &= " ORDER BY CI.IDCompania, CI.IDProducto, CI.IDTipoInventario"
        Else
            ' Both values are inserted as they are, so CampoOrdena must name a column as this
            ' query sees it, such as P.Nombre or the output alias NombreProducto, and TipoOrdena a
            ' direction such as ASC or DESC.
            SQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Dim foo As DataSet
        If _EsTransaccion Then ' Transacción SQL
            foo = ConoceDB.SeleccionaDB(SQL, "ConfiguracionInventario", _Comando)
        Else
            foo = ConoceDB.SeleccionaDB(SQL, "ConfiguracionInventario")
        End If
        _Err = ConoceDB.Err
        _ErrorStr = ConoceDB.ErrorStr
        Return foo
    End Function
    ''' <summary>
    ''' Fetches the configuration named by the full key, with the same columns and joins as
    ''' _Selecciona. If its product or inventory-type lookup is missing, the INNER JOINs return no
    ''' row even though the configuration exists.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        CadenaOuter()
        Const TSQL As String = "strConnSQL"
        Dim ConoceDB As Object = TipoDB(TSQL)
        Dim SQL As String = _
            "SELECT  CI.IDCompania, C.Nombre AS NombreCompania, CI.IDProducto, P.Nombre AS NombreProducto, CI.IDTipoInventario, TI.Nombre AS NombreTipoInventario, "
        SQL &= " CI.SolicitaEstadoCalidad, CI.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, CI.SolicitaTipoContenedor, CI.IDTipoContenedor, "
        SQL &= " TC.Nombre AS NombreTipoContenedor, CI.SolicitaLoteFabricante, CI.LoteFabricante, CI.SolicitaLoteProveedor, CI.LoteProveedor, CI.SolicitaArmado, CI.UnidadXCaja, "
        SQL &= " CI.CajaXConjunto, CI.SolicitaFechaCaducidad, CI.IDCriterioFechaCaducidad, CFI.Nombre AS NombreCriterioFecCad, CI.FechaCaducidad, CI.SolicitaFechaReanalisis, "
        SQL &= " CI.IDCriterioFechaReanalisis, CFI2.Nombre AS NombreCriterioFecRea, CI.FechaReanalisis, CI.InventarioPorPieza, CI.SegundoConteo"
        SQL &= " FROM ConfiguracionInventario AS CI INNER JOIN"
        SQL &= " Compania AS C ON CI.IDCompania = C.IDCompania INNER JOIN"
        SQL &= " Producto AS P ON CI.IDCompania = P.IDCompania AND CI.IDProducto = P.IDProducto INNER JOIN"
        SQL &= " TipoInventario AS TI ON CI.IDTipoInventario = TI.IDTipoInventario LEFT OUTER JOIN"
        SQL &= " EstadoCalidad AS EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad LEFT OUTER JOIN"
        SQL &= " TipoContenedor AS TC ON CI.IDTipoContenedor = TC.IDTipoContenedor LEFT OUTER JOIN"
        SQL &= " CriterioFechaInventario AS CFI ON CI.IDCriterioFechaCaducidad = CFI.IDCriterioFechaInventario LEFT OUTER JOIN"
        SQL &= " CriterioFechaInventario AS CFI2 ON CI.IDCriterioFechaReanalisis = CFI2.IDCriterioFechaInventario"
        SQL &= " WHERE CI.IDCompania = " & _IDCompania.ToString
        SQL &= " AND CI.IDProducto = '" & _EscapaComilla(_IDProducto) & "'"
        SQL &= " AND CI.IDTipoInventario = " & _IDTipoInventario.ToString
        Dim foo As DataSet
        If _EsTransaccion Then ' Transacción SQL
            foo = ConoceDB.SeleccionaDB(SQL, "ConfiguracionInventario", _Comando)
        Else
            foo = ConoceDB.SeleccionaDB(SQL, "ConfiguracionInventario")
        End If
        _Err = ConoceDB.Err
        _ErrorStr = ConoceDB.ErrorStr
        Return foo
    End Function
    ''' <summary>
    ''' Same query as _Selecciona plus one optional filter chosen by CampoBusca. An unknown or empty
    ''' CampoBusca adds no filter and returns all configurations of the company.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        CadenaOuter()
        Const TSQL As String = "strConnSQL"
        Dim ConoceDB As Object = TipoDB(TSQL)
        Dim SQL As String = _
            "SELECT  CI.IDCompania, C.Nombre AS NombreCompania, CI.IDProducto, P.Nombre AS NombreProducto, CI.IDTipoInventario, TI.Nombre AS NombreTipoInventario, "
        SQL &= " CI.SolicitaEstadoCalidad, CI.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, CI.SolicitaTipoContenedor, CI.IDTipoContenedor, "
        SQL &= " TC.Nombre AS NombreTipoContenedor, CI.SolicitaLoteFabricante, CI.LoteFabricante, CI.SolicitaLoteProveedor, CI.LoteProveedor, CI.SolicitaArmado, CI.UnidadXCaja, "
        SQL &= " CI.CajaXConjunto, CI.SolicitaFechaCaducidad, CI.IDCriterioFechaCaducidad, CFI.Nombre AS NombreCriterioFecCad, CI.FechaCaducidad, CI.SolicitaFechaReanalisis, "
        SQL &= " CI.IDCriterioFechaReanalisis, CFI2.Nombre AS NombreCriterioFecRea, CI.FechaReanalisis, CI.InventarioPorPieza, CI.SegundoConteo"
        SQL &= " FROM ConfiguracionInventario AS CI INNER JOIN"
        SQL &= " Compania AS C ON CI.IDCompania = C.IDCompania INNER JOIN"
        SQL &= " Producto AS P ON CI.IDCompania = P.IDCompania AND CI.IDProducto = P.IDProducto INNER JOIN"
        SQL &= " TipoInventario AS TI ON CI.IDTipoInventario = TI.IDTipoInventario LEFT OUTER JOIN"
        SQL &= " EstadoCalidad AS EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad LEFT OUTER JOIN"
        SQL &= " TipoContenedor AS TC ON CI.IDTipoContenedor = TC.IDTipoContenedor LEFT OUTER JOIN"
        SQL &= " CriterioFechaInventario AS CFI ON CI.IDCriterioFechaCaducidad = CFI.IDCriterioFechaInventario LEFT OUTER JOIN"
        SQL &= " CriterioFechaInventario AS CFI2 ON CI.IDCriterioFechaReanalisis = CFI2.IDCriterioFechaInventario"
        SQL &= " WHERE CI.IDCompania = " & _IDCompania.ToString
        Select Case CampoBusca
            ' Prefix match: ValorBusca "AB" appends CI.IDProducto LIKE 'AB%', which matches AB1
            ' and ABX but not XAB. Quote escaping leaves % and _ in ValorBusca with their LIKE
            ' meaning.
            Case "IDProducto" : SQL &= " AND CI.IDProducto LIKE '" & _EscapaComilla(ValorBusca) & "%'"
            Case "Producto" : SQL &= " AND P.Nombre LIKE '" & _EscapaComilla(ValorBusca) & "%'"
            ' Unlike the other cases this is an exact match, with the value sent as quoted text,
            ' so ValorBusca 3 finds type 3 but not type 30.
            Case "IDTipoInventario" : SQL &= " AND CI.IDTipoInventario = '" & _EscapaComilla(ValorBusca) & "'"
            Case "TipoInventario" : SQL &= " AND TI.Nombre LIKE '" & _EscapaComilla(ValorBusca) & "%'"
        End Select
        If (CampoOrdena = Nothing) Or (TipoOrdena = Nothing) Then
            SQL &= " ORDER BY CI.IDCompania, CI.IDProducto, CI.IDTipoInventario"
        Else
            SQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Dim foo As DataSet
        If _EsTransaccion Then ' Transacción SQL
            foo = ConoceDB.SeleccionaDB(SQL, "ConfiguracionInventario", _Comando)
        Else
            foo = ConoceDB.SeleccionaDB(SQL, "ConfiguracionInventario")
        End If
        _Err = ConoceDB.Err
        _ErrorStr = ConoceDB.ErrorStr
        Return foo
    End Function
    ''' <summary>
    ''' Loads the row from _SeleccionaLlave into this instance, so the three key properties must be
    ''' set first. Values go through the property setters, which means UnidadXCaja is rounded again
    ''' on load.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim DS As DataSet = _SeleccionaLlave()
        Dim DT As DataTable
        ' On a query error nothing is copied and the properties keep their earlier values, with
        ' Err already holding the cause.
        If Not (_Err) Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                ' The key properties are rewritten from the row, which holds the same values that
                ' were just used as the filter.
                IDCompania = DT.Rows(0).Item("IDCompania")
                IDProducto = DT.Rows(0).Item("IDProducto")
                IDTipoInventario = DT.Rows(0).Item("IDTipoInventario")
                SolicitaEstadoCalidad = DT.Rows(0).Item("SolicitaEstadoCalidad")
                ' NULL maps back to the write-side defaults: Nothing for strings, 0 for numbers
                ' and the default date for DateTime. A NULL IDTipoContenedor therefore loads as 0,
                ' and _Modifica writes it back as NULL.
                IDEstadoCalidad = IIf(DT.Rows(0).IsNull("IDEstadoCalidad"), Nothing, DT.Rows(0).Item("IDEstadoCalidad"))
                SolicitaTipoContenedor = DT.Rows(0).Item("SolicitaTipoContenedor")
                IDTipoContenedor = IIf(DT.Rows(0).IsNull("IDTipoContenedor"), Nothing, DT.Rows(0).Item("IDTipoContenedor"))
                SolicitaLoteFabricante = DT.Rows(0).Item("SolicitaLoteFabricante")
                LoteFabricante = IIf(DT.Rows(0).IsNull("LoteFabricante"), Nothing, DT.Rows(0).Item("LoteFabricante"))
                SolicitaLoteProveedor = DT.Rows(0).Item("SolicitaLoteProveedor")
                LoteProveedor = IIf(DT.Rows(0).IsNull("LoteProveedor"), Nothing, DT.Rows(0).Item("LoteProveedor"))
                SolicitaArmado = DT.Rows(0).Item("SolicitaArmado")
                UnidadXCaja = IIf(DT.Rows(0).IsNull("UnidadXCaja"), Nothing, DT.Rows(0).Item("UnidadXCaja"))
                CajaXConjunto = IIf(DT.Rows(0).IsNull("CajaXConjunto"), Nothing, DT.Rows(0).Item("CajaXConjunto"))
                SolicitaFechaCaducidad = DT.Rows(0).Item("SolicitaFechaCaducidad")
                IDCriterioFechaCaducidad = IIf(DT.Rows(0).IsNull("IDCriterioFechaCaducidad"), Nothing, DT.Rows(0).Item("IDCriterioFechaCaducidad"))
                FechaCaducidad = IIf(DT.Rows(0).IsNull("FechaCaducidad"), Nothing, DT.Rows(0).Item("FechaCaducidad"))
                SolicitaFechaReanalisis = DT.Rows(0).Item("SolicitaFechaReanalisis")
                IDCriterioFechaReanalisis = IIf(DT.Rows(0).IsNull("IDCriterioFechaReanalisis"), Nothing, DT.Rows(0).Item("IDCriterioFechaReanalisis"))
                FechaReanalisis = IIf(DT.Rows(0).IsNull("FechaReanalisis"), Nothing, DT.Rows(0).Item("FechaReanalisis"))
                ' The read-only names are written straight to their fields. These three come from
                ' INNER JOINs on columns declared NOT NULL, so they are read without an IsNull
                ' check.
                _NombreCompania = DT.Rows(0).Item("NombreCompania")
                _NombreProducto = DT.Rows(0).Item("NombreProducto")
                _NombreTipoInventario = DT.Rows(0).Item("NombreTipoInventario")
                ' These names come from LEFT OUTER JOINs and are NULL whenever the matching ID is
                ' NULL or has no lookup row.
                _NombreEstadoCalidad = IIf(DT.Rows(0).IsNull("NombreEstadoCalidad"), Nothing, DT.Rows(0).Item("NombreEstadoCalidad"))
                _NombreTipoContenedor = IIf(DT.Rows(0).IsNull("NombreTipoContenedor"), Nothing, DT.Rows(0).Item("NombreTipoContenedor"))
                _NombreCriterioFecCad = IIf(DT.Rows(0).IsNull("NombreCriterioFecCad"), Nothing, DT.Rows(0).Item("NombreCriterioFecCad"))
                _NombreCriterioFecRea = IIf(DT.Rows(0).IsNull("NombreCriterioFecRea"), Nothing, DT.Rows(0).Item("NombreCriterioFecRea"))
                ' Both columns allow NULL, and a loaded Nothing is written back as NULL by the
                ' next _Modifica.
                InventarioPorPieza = IIf(DT.Rows(0).IsNull("InventarioPorPieza"), Nothing, DT.Rows(0).Item("InventarioPorPieza"))
                SegundoConteo = IIf(DT.Rows(0).IsNull("SegundoConteo"), Nothing, DT.Rows(0).Item("SegundoConteo"))
            Else
                ' An empty result is turned into an error here, with a message naming the three
                ' key values, because the query itself succeeded. The properties keep whatever
                ' they held before.
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionInventario para el IDCompania,IDProducto,IDTipoInventario " & _
                            IDCompania.ToString & "," & IDProducto & "," & IDTipoInventario.ToString
            End If
        End If
        ' Both objects are disposed whether or not the load worked. DT stays Nothing when the
        ' query failed, which is why it is checked on its own.
        If Not (DS Is Nothing) Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not (DT Is Nothing) Then
            DT.Dispose()
            DT = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Like _Selecciona, but each key part becomes an optional filter. For example, IDProducto ""
    ''' with IDTipoInventario 3 returns every product of the company that has type 3.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        CadenaOuter()
        Const TSQL As String = "strConnSQL"
        Dim ConoceDB As Object = TipoDB(TSQL)
        Dim SQL As String = _
            "SELECT CI.IDCompania, C.Nombre AS NombreCompania, CI.IDProducto, P.Nombre AS NombreProducto, CI.IDTipoInventario, TI.Nombre AS NombreTipoInventario, "
        SQL &= " CI.SolicitaEstadoCalidad, CI.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, CI.SolicitaTipoContenedor, CI.IDTipoContenedor, "
        SQL &= " TC.Nombre AS NombreTipoContenedor, CI.SolicitaLoteFabricante, CI.LoteFabricante, CI.SolicitaLoteProveedor, CI.LoteProveedor, CI.SolicitaArmado, CI.UnidadXCaja, "
        SQL &= " CI.CajaXConjunto, CI.SolicitaFechaCaducidad, CI.IDCriterioFechaCaducidad, CFI.Nombre AS NombreCriterioFecCad, CI.FechaCaducidad, CI.SolicitaFechaReanalisis, "
        SQL &= " CI.IDCriterioFechaReanalisis, CFI2.Nombre AS NombreCriterioFecRea, CI.FechaReanalisis, CI.InventarioPorPieza, CI.SegundoConteo"
        SQL &= " FROM ConfiguracionInventario AS CI INNER JOIN"
        SQL &= " Compania AS C ON CI.IDCompania = C.IDCompania INNER JOIN"
        SQL &= " Producto AS P ON CI.IDCompania = P.IDCompania AND CI.IDProducto = P.IDProducto INNER JOIN"
        SQL &= " TipoInventario AS TI ON CI.IDTipoInventario = TI.IDTipoInventario LEFT OUTER JOIN"
        SQL &= " EstadoCalidad AS EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad LEFT OUTER JOIN"
        SQL &= " TipoContenedor AS TC ON CI.IDTipoContenedor = TC.IDTipoContenedor LEFT OUTER JOIN"
        SQL &= " CriterioFechaInventario AS CFI ON CI.IDCriterioFechaCaducidad = CFI.IDCriterioFechaInventario LEFT OUTER JOIN"
        SQL &= " CriterioFechaInventario AS CFI2 ON CI.IDCriterioFechaReanalisis = CFI2.IDCriterioFechaInventario"
        SQL &= " WHERE CI.IDCompania = " & _IDCompania.ToString
        ' <> Nothing on a String is False for both Nothing and "", so an empty product leaves this
        ' filter out.
        If _IDProducto <> Nothing Then SQL &= " AND CI.IDProducto = '" & _EscapaComilla(_IDProducto) & "'"
        If _IDTipoInventario <> 0 Then SQL &= " AND CI.IDTipoInventario = " & _IDTipoInventario.ToString
        If (CampoOrdena = Nothing) Or (TipoOrdena = Nothing) Then
            SQL &= " ORDER BY CI.IDCompania, CI.IDProducto, CI.IDTipoInventario"
        Else
            SQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Dim foo As DataSet
        If _EsTransaccion Then ' Transacción SQL
            foo = ConoceDB.SeleccionaDB(SQL, "ConfiguracionInventario", _Comando)
        Else
            foo = ConoceDB.SeleccionaDB(SQL, "ConfiguracionInventario")
        End If
        _Err = ConoceDB.Err
        _ErrorStr = ConoceDB.ErrorStr
        Return foo
    End Function
    ' Rutinas Personalizadas al proyecto -------------------------------------------------------------------
    Private Function _EscapaComilla(ByVal Valor As String) As String
        ' Doubles each single quote so the value can sit inside a SQL string literal, turning A'B
        ' into A''B. Nothing is returned as is, and the callers' & concatenation then treats it as
        ' an empty string.
        If Valor Is Nothing Then Return Nothing
        Return Valor.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Turns a TipoBusqueda position into the text _SeleccionaBusca expects in CampoBusca. Any
    ''' other number returns Nothing, which matches no Case there, so no filter is applied.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim foo As String = Nothing
        Select Case Seleccion
            Case TipoBusqueda.IDProducto
                foo = "IDProducto"
            Case TipoBusqueda.Producto
                foo = "Producto"
            Case TipoBusqueda.IDTipoInventario
                foo = "IDTipoInventario"
            Case TipoBusqueda.TipoInventario
                foo = "TipoInventario"
        End Select
        Return foo
    End Function
    ''' <summary>
    ''' The parameters reuse the field names, so inside this function _IDCompania, _IDProducto and
    ''' _IDTipoInventario mean the arguments, and the fields are reached only through the properties
    ''' set below.
    ''' </summary>
    Private Function _SolicitaDatosGenerales(ByVal _IDCompania As Long,
                                             ByVal _IDProducto As String,
                                             ByVal _IDTipoInventario As Integer) As Boolean
        IDCompania = _IDCompania
        IDProducto = _IDProducto
        IDTipoInventario = _IDTipoInventario
        ' Loads the configuration by key, and a missing row or failed query sets Err.
        SeleccionaProceso()
        If Not (Err) Then
            ' True when any of the seven Solicita flags equals "SI". InventarioPorPieza and
            ' SegundoConteo are not checked, so a row whose only "SI" is SegundoConteo returns
            ' False.
            If (SolicitaEstadoCalidad = "SI") Or
                (SolicitaTipoContenedor = "SI") Or
                (SolicitaLoteFabricante = "SI") Or
                (SolicitaLoteProveedor = "SI") Or
                (SolicitaArmado = "SI") Or
                (SolicitaFechaCaducidad = "SI") Or
                (SolicitaFechaReanalisis = "SI") Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ' Métodos Públicos Generados desde BD.TABLA (NO MODIFICAR)
    Public Sub Agrega()
        ' The public members below only forward to the private methods, so changes in behavior
        ' belong in the underscore-prefixed versions.
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Sub Modifica()
        _Modifica()
    End Sub
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    Public Sub SeleccionaProceso()
        ' Returns nothing itself: its result is the loaded properties plus Err and ErrorStr.
        _SeleccionaProceso()
    End Sub
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' Lists the same four field names, in the same order, as TipoBusqueda and _ComboSeleccion;
        ' these are also the CampoBusca values that _SeleccionaBusca recognizes.
        _ComboBusqueda("IDProducto, Producto, IDTipoInventario, TipoInventario", ddlBusqueda)
    End Sub
    ' Métodos Públicos personalizados al proyecto -----------------------------------------------------------
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    Public Function SolicitaDatosGenerales(ByVal _IDCompania As Long,
                                           ByVal _IDProducto As String,
                                           ByVal _IDTipoInventario As Integer) As Boolean
        ' Returns False both when the configuration is missing and when it asks for nothing, so
        ' read Err to tell the two apart.
        Return _SolicitaDatosGenerales(_IDCompania, _IDProducto, _IDTipoInventario)
    End Function
End Class
