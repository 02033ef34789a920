' Holds the values of one row for the DetalleIngreso table and inserts them. Callers fill the
' properties, may first pass a list of such objects to ValidaProducto to find product IDs missing
' from the Producto table, then call Agrega, which builds a literal INSERT and runs it through
' DBNew_ClassWS.EjecutaQuery. Quantity and amount properties are rounded to two decimals on both
' set and get, and most empty, zero or default values become SQL NULL when the statement is built.
' SQL errors from either step are reported through Err and ErrorStr rather than thrown.
Imports System.Math
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports LORSANIX.General_Module
Imports LORSANIX.General_ModuleWS

Public Class DetalleIngresoImport_Class

    Private _IDDocumentoIngreso As String
    Private _IDDetalleIngreso As Integer
    Private _IDCompania As String
    Private _IDProducto As String
    Private _IDEstadoIngreso As Integer
    Private _DocumentoReferencia As String
    Private _DocumentoAlternativo As String
    Private _LoteFabricante As String
    Private _LoteProveedor As String
    Private _FacturaOriginal As String
    Private _NumeroPartidaOriginal As Long
    Private _FechaFactura As Date
    Private _FechaCaducidad As Date
    ''' <summary>
    ''' The quantity and amount fields from here to _IEPS that have properties are kept at two
    ''' decimals by those properties.
    ''' </summary>
    Private _CantidadImportada As Double
    Private _CantidadPedida As Double
    Private _CantidadRecibida As Double
    Private _CantidadAduana As Double
    Private _Cantidad As Double 'esta variable se usa en las devoluciones
    Private _Precio As Double
    Private _Costo As Double
    Private _Importe As Double
    Private _IVA As Double
    Private _IEPS As Double
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _IDEstadoCalidad As String
    Private _FechaFabricacion As Date
    Private _IDBodega As String
    ''' <summary>
    ''' _CantidadAux, like _UnidadXCaja, is stored exactly as given, without the two-decimal
    ''' rounding.
    ''' </summary>
    Private _CantidadAux As Double
    Private _IDEstadoInterfaz As Integer
    Private _FechaHora As Date
    Private _CajaXConjunto As Long
    Private _UnidadXCaja As Double
    ''' <summary>
    ''' Stays Nothing until a caller assigns a list; _Agrega does not write its contents.
    ''' </summary>
    Private _DistribucionIngresoImportacion As List(Of DistribucionIngresoImport_Class)


    Public Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
        End Set
    End Property
    Public Property IDDetalleIngreso() As Integer
        Get
            Return _IDDetalleIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleIngreso = Value
        End Set
    End Property
    Public Property IDCompania() As String
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As String)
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
    Public Property IDEstadoIngreso() As Integer
        Get
            Return _IDEstadoIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoIngreso = Value
        End Set
    End Property
    Public Property DocumentoReferencia() As String
        Get
            Return _DocumentoReferencia
        End Get
        Set(ByVal Value As String)
            _DocumentoReferencia = Value
        End Set
    End Property
    Public Property DocumentoAlternativo() As String
        Get
            Return _DocumentoAlternativo
        End Get
        Set(ByVal Value As String)
            _DocumentoAlternativo = Value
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
    Public Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
    End Property
    Public Property FacturaOriginal() As String
        Get
            Return _FacturaOriginal
        End Get
        Set(ByVal Value As String)
            _FacturaOriginal = Value
        End Set
    End Property
    Public Property NumeroPartidaOriginal() As Long
        Get
            Return _NumeroPartidaOriginal
        End Get
        Set(ByVal Value As Long)
            _NumeroPartidaOriginal = Value
        End Set
    End Property
    Public Property FechaFactura() As Date
        Get
            Return _FechaFactura
        End Get
        Set(ByVal Value As Date)
            _FechaFactura = Value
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
    ''' <summary>
    ''' Rounds both when storing and when reading, using Math.Round's default half-to-even rule:
    ''' setting 1.125 stores 1.12.
    ''' </summary>
    Public Property CantidadImportada() As Double
        Get
            Return Math.Round(_CantidadImportada, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadImportada = Math.Round(Value, 2)
        End Set
    End Property
    Public Property CantidadPedida() As Double
        Get
            Return Math.Round(_CantidadPedida, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadPedida = Math.Round(Value, 2)
        End Set
    End Property
    Public Property CantidadRecibida() As Double
        Get
            Return Math.Round(_CantidadRecibida, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadRecibida = Math.Round(Value, 2)
        End Set
    End Property
    Public Property CantidadAduana() As Double
        Get
            Return Math.Round(_CantidadAduana, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadAduana = Math.Round(Value, 2)
        End Set
    End Property
    ''' <summary>
    ''' A value that rounds to 0 is later written as NULL by _Agrega, e.g. a Precio of 0.004 becomes
    ''' 0 and then NULL.
    ''' </summary>
    Public Property Precio() As Double
        Get
            Return Math.Round(_Precio, 2)
        End Get
        Set(ByVal Value As Double)
            _Precio = Math.Round(Value, 2)
        End Set
    End Property
    Public Property Costo() As Double
        Get
            Return Math.Round(_Costo, 2)
        End Get
        Set(ByVal Value As Double)
            _Costo = Math.Round(Value, 2)
        End Set
    End Property
    Public Property Importe() As Double
        Get
            Return Math.Round(_Importe, 2)
        End Get
        Set(ByVal Value As Double)
            _Importe = Math.Round(Value, 2)
        End Set
    End Property
    Public Property IVA() As Double
        Get
            Return Math.Round(_IVA, 2)
        End Get
        Set(ByVal Value As Double)
            _IVA = Math.Round(Value, 2)
        End Set
    End Property
    Public Property IEPS() As Double
        Get
            Return Math.Round(_IEPS, 2)
        End Get
        Set(ByVal Value As Double)
            _IEPS = Math.Round(Value, 2)
        End Set
    End Property
    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property
    Public Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property
    Public Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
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
    Public Property FechaFabricacion() As Date
        Get
            Return _FechaFabricacion
        End Get
        Set(ByVal Value As Date)
            _FechaFabricacion = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the quantity properties above, no rounding is applied here.
    ''' </summary>
    Public Property CantidadAux() As Double
        Get
            Return _CantidadAux
        End Get
        Set(ByVal Value As Double)
            _CantidadAux = Value
        End Set
    End Property
    Public Property IDBodega() As String
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As String)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property
    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property
    Public Property UnidadXCaja() As Double
        Get
            Return _UnidadXCaja
        End Get
        Set(ByVal value As Double)
            _UnidadXCaja = value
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
    ''' <summary>
    ''' Returns the stored reference itself, so a caller that changes the returned list changes this
    ''' object's list.
    ''' </summary>
    Public Property DistribucionIngresoImportacion() As List(Of DistribucionIngresoImport_Class)
        Get
            Return _DistribucionIngresoImportacion
        End Get
        Set(ByVal value As List(Of DistribucionIngresoImport_Class))
            _DistribucionIngresoImportacion = value
        End Set
    End Property

    ''Manejo de Errores
    Protected _Err As Boolean
    ''' <summary>
    ''' Error state shared by ValidaProducto and _Agrega and read through Err and ErrorStr; being
    ''' Protected, derived classes can set it too.
    ''' </summary>
    Protected _ErrorStr As String

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its SQL literal, e.g. 12'A becomes 12''A
    ''' and is written as '12''A'.
    ''' </summary>
    Private Shared Function TextoSQL(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Runs one lookup per item against Producto, matching both IDProducto and IDCompania, and
    ''' returns an empty string when every item exists or the list is empty. Missing IDs are
    ''' gathered into one message with a trailing comma, e.g. items P1, P2 and P3 with P2 and P3
    ''' missing give " El producto no existe P2,P3,". The only instance state it touches is the
    ''' error state.
    ''' </summary>
    Public Function ValidaProducto(ByVal lista As List(Of DetalleIngresoImport_Class)) As String
        ' One helper instance serves the whole loop; each ObtienePrimerUltimoDato call clears the
        ' previous item's values first.
        Dim cConnDB As New DBNew_ClassWS
        Dim qrySQLConsulta As String
        Dim msg As String = ""

        For j As Integer = 0 To lista.Count - 1
            qrySQLConsulta = "SELECT  IDproducto FROM Producto WHERE IDProducto='" & TextoSQL(lista(j).IDProducto) & _
                             "' AND IDCompania='" & TextoSQL(lista(j).IDCompania) & "'"
            cConnDB.ObtienePrimerUltimoDato(qrySQLConsulta)
            ' A failed query is returned as an error message instead of a missing product. An
            ' empty-string result compares equal to Nothing as well.
            If cConnDB.Err Then
                _Err = True
                _ErrorStr = cConnDB.ErrorStr
                Return " Error al consultar el producto " & lista(j).IDProducto & ": " & cConnDB.ErrorStr
            End If
            If cConnDB.PrimerValorConsulta = Nothing Then
                ' The heading text is added once, before the first missing ID.
                If msg = "" Then
                    msg = " El producto no existe "
                End If
                msg = msg & lista(j).IDProducto & ","

            End If
        Next

        Return msg

    End Function

    ''' <summary>
    ''' Builds a single INSERT from this object's properties, with column order and value order
    ''' matching one for one across all 29 columns; DocumentoReferencia, IDBodega, IDEstadoInterfaz
    ''' and FechaHora are not part of it. IIf evaluates both branches, so TextoSQL and FormateaFecha
    ''' run even when NULL is chosen.
    ''' </summary>
    Private Sub _Agrega()
        Dim cConnA As New DBNew_ClassWS
        Dim qrySQL As String

        qrySQL = "INSERT INTO DetalleIngreso (IDDocumentoIngreso,IDDetalleIngreso,IDCompania,IDProducto,IDEstadoIngreso,"
        qrySQL = qrySQL & " DocumentoAlternativo,LoteFabricante,LoteProveedor,FacturaOriginal,NumeroPartidaOriginal,"
        qrySQL = qrySQL & " FechaFactura,FechaCaducidad,CantidadImportada,CantidadPedida,CantidadRecibida,CantidadAduana,Precio,Costo,"
        qrySQL = qrySQL & " Importe,IVA,IEPS,Observacion,Nota1,Nota2,CantidadAux,FechaFabricacion,IDEstadoCalidad,CajaXConjunto,UnidadXCaja)"
        qrySQL = qrySQL & " VALUES ('"
        qrySQL = qrySQL & TextoSQL(IDDocumentoIngreso) & "',"
        qrySQL = qrySQL & IDDetalleIngreso.ToString & ","
        qrySQL = qrySQL & "'" & TextoSQL(IDCompania.ToString) & "','"
        qrySQL = qrySQL & TextoSQL(IDProducto) & "',"
        ' A zero state is replaced by modIDEstadoIngreso, so an unset IDEstadoIngreso still
        ' receives a value.
        qrySQL = qrySQL & IIf(IDEstadoIngreso = 0, modIDEstadoIngreso.ToString, IDEstadoIngreso.ToString) & ","
        ' In VB a string equals Nothing when it is Nothing or empty, so both cases are written as
        ' NULL rather than ''.
        qrySQL = qrySQL & IIf(DocumentoAlternativo = Nothing, "NULL", "'" & TextoSQL(DocumentoAlternativo) & "'") & ","
        qrySQL = qrySQL & IIf(LoteFabricante = Nothing, "NULL", "'" & TextoSQL(LoteFabricante) & "'") & ","
        qrySQL = qrySQL & IIf(LoteProveedor = Nothing, "NULL", "'" & TextoSQL(LoteProveedor) & "'") & ","
        qrySQL = qrySQL & IIf(FacturaOriginal = Nothing, "NULL", "'" & TextoSQL(FacturaOriginal) & "'") & ","
        ' A number compared with Nothing is compared with 0, so a NumeroPartidaOriginal of 0 is
        ' written as NULL.
        qrySQL = qrySQL & IIf(NumeroPartidaOriginal = Nothing, "NULL", NumeroPartidaOriginal.ToString) & ","
        ' An unassigned Date holds the type's default value, which equals Nothing, so it becomes
        ' NULL; any other date goes through FormateaFecha.
        qrySQL = qrySQL & IIf(FechaFactura = Nothing, "NULL", FormateaFecha(FechaFactura)) & ","
        qrySQL = qrySQL & IIf(FechaCaducidad = Nothing, "NULL", FormateaFecha(FechaCaducidad)) & ","
        ' Doubles are written with the invariant culture, so the decimal separator is a period as
        ' the statement expects.
        qrySQL = qrySQL & IIf(CantidadImportada = Nothing, "NULL", CantidadImportada.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        ' CantidadPedida has no Nothing test, so 0 is written as 0 where the other quantities
        ' would give NULL.
        qrySQL = qrySQL & CantidadPedida.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        qrySQL = qrySQL & IIf(CantidadRecibida = Nothing, "NULL", CantidadRecibida.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        qrySQL = qrySQL & IIf(CantidadAduana = Nothing, "NULL", CantidadAduana.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        qrySQL = qrySQL & IIf(Precio = Nothing, "NULL", Precio.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        qrySQL = qrySQL & IIf(Costo = Nothing, "NULL", Costo.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        qrySQL = qrySQL & IIf(Importe = Nothing, "NULL", Importe.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        qrySQL = qrySQL & IIf(IVA = Nothing, "NULL", IVA.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        qrySQL = qrySQL & IIf(IEPS = Nothing, "NULL", IEPS.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        qrySQL = qrySQL & IIf(Observacion = Nothing, "NULL", "'" & TextoSQL(Observacion) & "'") & ","
        qrySQL = qrySQL & IIf(Nota1 = Nothing, "NULL", "'" & TextoSQL(Nota1) & "'") & ","
        qrySQL = qrySQL & IIf(Nota2 = Nothing, "NULL", "'" & TextoSQL(Nota2) & "'") & ","
        qrySQL = qrySQL & IIf(CantidadAux = Nothing, "NULL", CantidadAux.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        qrySQL = qrySQL & IIf(FechaFabricacion = Nothing, "NULL", FormateaFecha(FechaFabricacion)) & ","
        qrySQL = qrySQL & IIf(IDEstadoCalidad = Nothing, "NULL", "'" & TextoSQL(IDEstadoCalidad) & "'") & ","
        qrySQL = qrySQL & IIf(CajaXConjunto = Nothing, "NULL", CajaXConjunto.ToString) & ","
        qrySQL = qrySQL & IIf(UnidadXCaja = Nothing, "NULL", UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ")"

        ' Runs on a new helper using the strConnSQL connection; copying Err back also resets _Err
        ' to False after a successful insert.
        cConnA.EjecutaQuery(qrySQL)
        _Err = cConnA.Err
        _ErrorStr = cConnA.ErrorStr
    End Sub

    ''' <summary>
    ''' Public entry for the insert; check Err afterwards, because SQL errors are reported there
    ''' rather than thrown.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    ''' <summary>
    ''' True after a failed insert or a failed product lookup; ValidaProducto never sets it back to
    ''' False, so an earlier failure stays visible until the next Agrega.
    ''' </summary>
    Public ReadOnly Property Err() As Boolean
        Get
            Return _Err
        End Get
    End Property

    Public ReadOnly Property ErrorStr() As String
        Get
            Return _ErrorStr
        End Get
    End Property

End Class
