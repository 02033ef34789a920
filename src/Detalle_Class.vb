' Two record classes each hold the values of one DetalleSalida row and save it by building a
' literal INSERT statement that DBNew_ClassWS.EjecutaQuery runs. Callers set the properties, call
' Agrega, and then read Err and ErrorStr, which copy the helper's result after each call. Both
' classes insert the same 23 columns with the same rules: text is quote-escaped, and most zero
' numbers and empty strings become NULL. The import class also raises IDSubDetalleSalida to at
' least 1 before writing. On failure it adds the query text to ErrorStr.
Imports System
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

''' <summary>
''' Mutable holder for one outbound detail line plus its list of Conjunto_Class items. Agrega turns
''' the values into a single INSERT. Quantity and per-box values are kept at two decimals so the
''' object and the row agree.
''' </summary>
Public Class DetalleSalidaExport_Class
    Private _IDDocumentoSalida As String
    Private _IDDetalleSalida As Long
    Private _IDSubDetalleSalida As Long
    Private _IDCompania As String
    Private _IDProducto As String
    Private _IDTipoContenedor As Integer
    Private _Lote As String
    Private _IDTipoLote As String
    ''' <summary>
    ''' Stored already rounded by the UnidadXCaja setter, so the rounding in the getter returns the
    ''' same value.
    ''' </summary>
    Private _UnidadXCaja As Double
    Private _CajaXConjunto As Long
    Private _IDMotivoCancelacion As Integer
    Private _IDEstadoCalidad As String
    Private _IDEstadoAsignacion As Integer
    Private _IDEstadoSurtido As Integer
    Private _IDEstadoEmpaque As Integer
    Private _IDEstadoCarga As Integer
    Private _IDProcedencia As Integer
    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Integer
    Private _DocumentoAlternativo As String
    Private _SecuenciaCarga As Long
    Private _CantidadImportada As Double
    Private _CantidadRequerida As Double
    Private _CantidadAsignada As Double
    Private _CantidadXPresurtir As Double
    Private _CantidadPresurtida As Double
    Private _CantidadSurtida As Double
    Private _CantidadEmpacada As Double
    Private _CantidadCargada As Double
    Private _EtiquetaMaestra As String
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _FacturaCliente As String
    Private _IDEstadoInterfaz As Integer
    Private _FechaHora As Date
    Private _IDBodega As String
    ''' <summary>
    ''' Starts as Nothing until a caller assigns a list; _Agrega does not read it, so it never
    ''' reaches the INSERT.
    ''' </summary>
    Private _Conjunto As List(Of Conjunto_Class)


    Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalida = Value
        End Set
    End Property

    Property IDDetalleSalida() As Long
        Get
            Return _IDDetalleSalida
        End Get
        Set(ByVal Value As Long)
            _IDDetalleSalida = Value
        End Set
    End Property

    Property IDSubDetalleSalida() As Long
        Get
            Return _IDSubDetalleSalida
        End Get
        Set(ByVal Value As Long)
            _IDSubDetalleSalida = Value
        End Set
    End Property

    Property IDCompania() As String
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As String)
            _IDCompania = Value
        End Set
    End Property

    Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property

    Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(ByVal Value As String)
            _Lote = Value
        End Set
    End Property

    Property IDTipoLote() As String
        Get
            Return _IDTipoLote
        End Get
        Set(ByVal Value As String)
            _IDTipoLote = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounds on the way in and out with Math.Round's default midpoint rule. 3.14159 is stored as
    ''' 3.14. A value such as 0.004 becomes 0, which _Agrega then writes as NULL rather than a tiny
    ''' number.
    ''' </summary>
    Property UnidadXCaja() As Double
        Get
            Return Math.Round(_UnidadXCaja, 2)
        End Get
        Set(ByVal Value As Double)
            _UnidadXCaja = Math.Round(Value, 2)
        End Set
    End Property

    Property CajaXConjunto() As Long
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal Value As Long)
            _CajaXConjunto = Value
        End Set
    End Property

    Property IDMotivoCancelacion() As Integer
        Get
            Return _IDMotivoCancelacion
        End Get
        Set(ByVal Value As Integer)
            _IDMotivoCancelacion = Value
        End Set
    End Property

    Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property

    Property IDEstadoAsignacion() As Integer
        Get
            Return _IDEstadoAsignacion
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoAsignacion = Value
        End Set
    End Property

    Property IDEstadoSurtido() As Integer
        Get
            Return _IDEstadoSurtido
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoSurtido = Value
        End Set
    End Property

    Property IDEstadoEmpaque() As Integer
        Get
            Return _IDEstadoEmpaque
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoEmpaque = Value
        End Set
    End Property

    Property IDEstadoCarga() As Integer
        Get
            Return _IDEstadoCarga
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoCarga = Value
        End Set
    End Property

    Property IDProcedencia() As Integer
        Get
            Return _IDProcedencia
        End Get
        Set(ByVal Value As Integer)
            _IDProcedencia = Value
        End Set
    End Property

    Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal Value As String)
            _IDEmbarque = Value
        End Set
    End Property

    Property IDDetalleEmbarque() As Integer
        Get
            Return _IDDetalleEmbarque
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleEmbarque = Value
        End Set
    End Property

    Property DocumentoAlternativo() As String
        Get
            Return _DocumentoAlternativo
        End Get
        Set(ByVal Value As String)
            _DocumentoAlternativo = Value
        End Set
    End Property

    Property SecuenciaCarga() As Long
        Get
            Return _SecuenciaCarga
        End Get
        Set(ByVal Value As Long)
            _SecuenciaCarga = Value
        End Set
    End Property

    ''' <summary>
    ''' Same two-decimal rule as UnidadXCaja; 7.129 is kept as 7.13, and anything that rounds to 0
    ''' is sent as NULL by _Agrega.
    ''' </summary>
    Property CantidadImportada() As Double
        Get
            Return Math.Round(_CantidadImportada, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadImportada = Math.Round(Value, 2)
        End Set
    End Property

    ''' <summary>
    ''' Rounded like the other quantities, but unlike them it is written even when 0, so the INSERT
    ''' always carries a number for this column.
    ''' </summary>
    Property CantidadRequerida() As Double
        Get
            Return Math.Round(_CantidadRequerida, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadRequerida = Math.Round(Value, 2)
        End Set
    End Property

    Property CantidadAsignada() As Double
        Get
            Return Math.Round(_CantidadAsignada, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadAsignada = Math.Round(Value, 2)
        End Set
    End Property

    Property CantidadXPresurtir() As Double
        Get
            Return Math.Round(_CantidadXPresurtir, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadXPresurtir = Math.Round(Value, 2)
        End Set
    End Property

    Property CantidadPresurtida() As Double
        Get
            Return Math.Round(_CantidadPresurtida, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadPresurtida = Math.Round(Value, 2)
        End Set
    End Property

    Property CantidadSurtida() As Double
        Get
            Return Math.Round(_CantidadSurtida, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadSurtida = Math.Round(Value, 2)
        End Set
    End Property

    Property CantidadEmpacada() As Double
        Get
            Return Math.Round(_CantidadEmpacada, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadEmpacada = Math.Round(Value, 2)
        End Set
    End Property

    Property CantidadCargada() As Double
        Get
            Return Math.Round(_CantidadCargada, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadCargada = Math.Round(Value, 2)
        End Set
    End Property

    Property EtiquetaMaestra() As String
        Get
            Return _EtiquetaMaestra
        End Get
        Set(ByVal Value As String)
            _EtiquetaMaestra = Value
        End Set
    End Property

    Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property

    Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property

    Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property

    Property FacturaCliente() As String
        Get
            Return _FacturaCliente
        End Get
        Set(ByVal Value As String)
            _FacturaCliente = Value
        End Set
    End Property


    Property IDBodega() As String
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As String)
            _IDBodega = Value
        End Set
    End Property

    Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property

    Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property


    ''' <summary>
    ''' The setter keeps the list reference passed in, so items the caller adds to that list later
    ''' are seen through this property too.
    ''' </summary>
    Property Conjunto() As List(Of Conjunto_Class)
        Get
            Return _Conjunto
        End Get
        Set(ByVal Value As List(Of Conjunto_Class))
            _Conjunto = Value
        End Set
    End Property


    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal; A'B becomes
    ''' A''B. Nothing is returned unchanged. IIf evaluates both branches even for an empty field,
    ''' and concatenating that Nothing with quotes just gives ''.
    ''' </summary>
    Private Shared Function EscapaTexto(ByVal Valor As String) As String
        If Valor Is Nothing Then Return Valor
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds the whole statement as text in column order, runs it once, and then copies the
    ''' helper's error state into this object. No other state is changed, so calling it twice tries
    ''' to insert the same keys twice.
    ''' </summary>
    Private Sub _Agrega()
        Dim DB As New DBNew_ClassWS
        Dim Sql As String = ""

        ' The column names here and the values appended below must stay in the same order and
        ' count (23 of each). Adding a column means adding its value at the matching position.
        Sql &= " INSERT INTO DetalleSalida (IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,IDCompania,IDProducto,"
        Sql &= " IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto,IDMotivoCancelacion,IDEstadoCalidad,IDProcedencia,"
        Sql &= " IDEmbarque,IDDetalleEmbarque,DocumentoAlternativo,CantidadImportada,CantidadRequerida,CantidadAsignada,"
        Sql &= " CantidadCargada,Observacion,Nota1,Nota2)"
        Sql &= " VALUES ('"
        ' Trim is called directly on the property, so IDDocumentoSalida must be set before Agrega;
        ' a Nothing value throws here before anything is sent. Only this key is trimmed; the other
        ' text values go in as given.
        Sql &= EscapaTexto(IDDocumentoSalida.Trim) & "',"
        Sql &= IDDetalleSalida.ToString & ","
        Sql &= IDSubDetalleSalida.ToString & ","
        ' IDCompania and IDProducto are always quoted. A Nothing value ends up as the empty
        ' literal '' rather than NULL, because VB concatenation treats Nothing as an empty string.
        Sql &= "'" & EscapaTexto(IDCompania) & "','"
        Sql &= EscapaTexto(IDProducto) & "',"
        ' Zero is the marker for "not set": 0 is written as NULL and any other value as its
        ' ToString text. The same rule applies to the other Integer and Long optional columns
        ' below.
        Sql &= IIf(IDTipoContenedor = 0, "NULL", IDTipoContenedor.ToString) & ","

        ' In VB a String compared with = Nothing is true for both Nothing and "". A Lote of "" is
        ' therefore sent as NULL, the same as an unset one, while "L1" is sent as 'L1'.
        Sql &= IIf(Lote = Nothing, "NULL", ("'" & EscapaTexto(Lote) & "'")) & ","
        Sql &= IIf(IDTipoLote = Nothing, "NULL", ("'" & EscapaTexto(IDTipoLote) & "'")) & ","
        Sql &= IIf(UnidadXCaja = 0, "NULL", UnidadXCaja.ToString) & ","
        Sql &= IIf(CajaXConjunto = 0, "NULL", CajaXConjunto.ToString) & ","
        Sql &= IIf(IDMotivoCancelacion = 0, "NULL", IDMotivoCancelacion.ToString) & ","
        ' Instead of NULL, an empty or unset quality state falls back to modIDEstadoCalidadSalida,
        ' quoted as is. A caller-supplied value is escaped and quoted.
        Sql &= IIf(IDEstadoCalidad = Nothing, ("'" & modIDEstadoCalidadSalida & "'"), ("'" & EscapaTexto(IDEstadoCalidad) & "'")) & ","
        Sql &= IIf(IDProcedencia = 0, "NULL", IDProcedencia.ToString) & ","
        Sql &= IIf(IDEmbarque = Nothing, "NULL", ("'" & EscapaTexto(IDEmbarque) & "'")) & ","
        Sql &= IIf(IDDetalleEmbarque = 0, "NULL", IDDetalleEmbarque.ToString) & ","
        Sql &= IIf(DocumentoAlternativo = Nothing, "NULL", ("'" & EscapaTexto(DocumentoAlternativo) & "'")) & ","

        ' Quantities already carry at most two decimals from their setters. As with the integer
        ' fields, 0 becomes NULL, so a real zero cannot be stored in these columns.
        Sql &= IIf(CantidadImportada = 0, "NULL", CantidadImportada.ToString) & ","
        ' The one numeric column with no zero-to-NULL switch; 0 is written as 0.
        Sql &= CantidadRequerida.ToString & ","
        Sql &= IIf(CantidadAsignada = 0, "NULL", CantidadAsignada.ToString) & ","
        Sql &= IIf(CantidadCargada = 0, "NULL", CantidadCargada.ToString) & ","
        Sql &= IIf(Observacion = Nothing, "NULL", ("'" & EscapaTexto(Observacion) & "'")) & ","
        Sql &= IIf(Nota1 = Nothing, "NULL", ("'" & EscapaTexto(Nota1) & "'")) & ","
        Sql &= IIf(Nota2 = Nothing, "NULL", ("'" & EscapaTexto(Nota2) & "'")) & ")"

        ' The single round trip to the database; success or failure is reported only through the
        ' helper's Err and ErrorStr, read just below.
        DB.EjecutaQuery(Sql)

        ' Both values are overwritten on every call, so a success after an earlier failure clears
        ' the old error state.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        DB = Nothing
    End Sub

    ''' <summary>
    ''' Public entry point; callers check Err right after it returns.
    ''' </summary>
    Sub Agrega()
        _Agrega()
    End Sub

    ''' <summary>
    ''' Protected so derived classes can set it; True after the last Agrega failed, as reported by
    ''' the database helper.
    ''' </summary>
    Protected _Err As Boolean
    Public ReadOnly Property Err() As Boolean
        Get
            Return _Err
        End Get
    End Property


    ''' <summary>
    ''' Message from the last Agrega's helper call; for this class it does not include the SQL text.
    ''' </summary>
    Protected _ErrorStr As String
    Public ReadOnly Property ErrorStr() As String
        Get
            Return _ErrorStr
        End Get
    End Property


End Class


''' <summary>
''' Same row holder as DetalleSalidaExport_Class without the Conjunto list. Its Agrega inserts the
''' same columns but normalizes IDSubDetalleSalida and includes the query in error messages.
''' </summary>
Public Class DetalleSalidaImport_Class
    Private _IDDocumentoSalida As String
    Private _IDDetalleSalida As Long
    Private _IDSubDetalleSalida As Long
    Private _IDCompania As String
    Private _IDProducto As String
    Private _IDTipoContenedor As Integer
    Private _Lote As String
    Private _IDTipoLote As String
    Private _UnidadXCaja As Double
    Private _CajaXConjunto As Long
    Private _IDMotivoCancelacion As Integer
    Private _IDEstadoCalidad As String
    Private _IDEstadoAsignacion As Integer
    Private _IDEstadoSurtido As Integer
    Private _IDEstadoEmpaque As Integer
    Private _IDEstadoCarga As Integer
    Private _IDProcedencia As Integer
    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Integer
    Private _DocumentoAlternativo As String
    Private _SecuenciaCarga As Long
    Private _CantidadImportada As Double
    Private _CantidadRequerida As Double
    Private _CantidadAsignada As Double
    Private _CantidadXPresurtir As Double
    Private _CantidadPresurtida As Double
    Private _CantidadSurtida As Double
    Private _CantidadEmpacada As Double
    Private _CantidadCargada As Double
    Private _EtiquetaMaestra As String
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _FacturaCliente As String
    Private _IDEstadoInterfaz As Integer
    Private _FechaHora As Date
    Private _IDBodega As String

    Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalida = Value
        End Set
    End Property

    Property IDDetalleSalida() As Long
        Get
            Return _IDDetalleSalida
        End Get
        Set(ByVal Value As Long)
            _IDDetalleSalida = Value
        End Set
    End Property

    Property IDSubDetalleSalida() As Long
        Get
            Return _IDSubDetalleSalida
        End Get
        Set(ByVal Value As Long)
            _IDSubDetalleSalida = Value
        End Set
    End Property

    Property IDCompania() As String
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As String)
            _IDCompania = Value
        End Set
    End Property

    Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property

    Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(ByVal Value As String)
            _Lote = Value
        End Set
    End Property

    Property IDTipoLote() As String
        Get
            Return _IDTipoLote
        End Get
        Set(ByVal Value As String)
            _IDTipoLote = Value
        End Set
    End Property

    ''' <summary>
    ''' Two-decimal rounding on set and get, so 2.499 reads back as 2.5, and a value that rounds to
    ''' 0 is written as NULL.
    ''' </summary>
    Property UnidadXCaja() As Double
        Get
            Return Math.Round(_UnidadXCaja, 2)
        End Get
        Set(ByVal Value As Double)
            _UnidadXCaja = Math.Round(Value, 2)
        End Set
    End Property

    Property CajaXConjunto() As Long
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal Value As Long)
            _CajaXConjunto = Value
        End Set
    End Property

    Property IDMotivoCancelacion() As Integer
        Get
            Return _IDMotivoCancelacion
        End Get
        Set(ByVal Value As Integer)
            _IDMotivoCancelacion = Value
        End Set
    End Property

    Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property

    Property IDEstadoAsignacion() As Integer
        Get
            Return _IDEstadoAsignacion
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoAsignacion = Value
        End Set
    End Property

    Property IDEstadoSurtido() As Integer
        Get
            Return _IDEstadoSurtido
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoSurtido = Value
        End Set
    End Property

    Property IDEstadoEmpaque() As Integer
        Get
            Return _IDEstadoEmpaque
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoEmpaque = Value
        End Set
    End Property

    Property IDEstadoCarga() As Integer
        Get
            Return _IDEstadoCarga
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoCarga = Value
        End Set
    End Property

    Property IDProcedencia() As Integer
        Get
            Return _IDProcedencia
        End Get
        Set(ByVal Value As Integer)
            _IDProcedencia = Value
        End Set
    End Property

    Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal Value As String)
            _IDEmbarque = Value
        End Set
    End Property

    Property IDDetalleEmbarque() As Integer
        Get
            Return _IDDetalleEmbarque
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleEmbarque = Value
        End Set
    End Property

    Property DocumentoAlternativo() As String
        Get
            Return _DocumentoAlternativo
        End Get
        Set(ByVal Value As String)
            _DocumentoAlternativo = Value
        End Set
    End Property

    Property SecuenciaCarga() As Long
        Get
            Return _SecuenciaCarga
        End Get
        Set(ByVal Value As Long)
            _SecuenciaCarga = Value
        End Set
    End Property

    Property CantidadImportada() As Double
        Get
            Return Math.Round(_CantidadImportada, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadImportada = Math.Round(Value, 2)
        End Set
    End Property

    ''' <summary>
    ''' Rounded to two decimals; like the export class, this quantity is written even when it is 0.
    ''' </summary>
    Property CantidadRequerida() As Double
        Get
            Return Math.Round(_CantidadRequerida, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadRequerida = Math.Round(Value, 2)
        End Set
    End Property

    Property CantidadAsignada() As Double
        Get
            Return Math.Round(_CantidadAsignada, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadAsignada = Math.Round(Value, 2)
        End Set
    End Property

    Property CantidadXPresurtir() As Double
        Get
            Return Math.Round(_CantidadXPresurtir, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadXPresurtir = Math.Round(Value, 2)
        End Set
    End Property

    Property CantidadPresurtida() As Double
        Get
            Return Math.Round(_CantidadPresurtida, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadPresurtida = Math.Round(Value, 2)
        End Set
    End Property

    Property CantidadSurtida() As Double
        Get
            Return Math.Round(_CantidadSurtida, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadSurtida = Math.Round(Value, 2)
        End Set
    End Property

    Property CantidadEmpacada() As Double
        Get
            Return Math.Round(_CantidadEmpacada, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadEmpacada = Math.Round(Value, 2)
        End Set
    End Property

    Property CantidadCargada() As Double
        Get
            Return Math.Round(_CantidadCargada, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadCargada = Math.Round(Value, 2)
        End Set
    End Property

    Property EtiquetaMaestra() As String
        Get
            Return _EtiquetaMaestra
        End Get
        Set(ByVal Value As String)
            _EtiquetaMaestra = Value
        End Set
    End Property

    Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property

    Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property

    Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property

    Property FacturaCliente() As String
        Get
            Return _FacturaCliente
        End Get
        Set(ByVal Value As String)
            _FacturaCliente = Value
        End Set
    End Property


    Property IDBodega() As String
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As String)
            _IDBodega = Value
        End Set
    End Property

    Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property

    Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property

    ''' <summary>
    ''' Same quote doubling as in the export class; returning Nothing for Nothing keeps the IIf
    ''' branches that are evaluated for empty fields from throwing.
    ''' </summary>
    Private Shared Function EscapaTexto(ByVal Valor As String) As String
        If Valor Is Nothing Then Return Valor
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds and runs the same 23-column INSERT as the export class. It also changes
    ''' IDSubDetalleSalida on this object, and on failure it adds the statement to the error text.
    ''' </summary>
    Private Sub _Agrega()
        Dim DB As New DBNew_ClassWS
        Dim Sql As String = ""

        Sql &= " INSERT INTO DetalleSalida (IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,IDCompania,IDProducto,"
        Sql &= " IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto,IDMotivoCancelacion,IDEstadoCalidad,IDProcedencia,"
        Sql &= " IDEmbarque,IDDetalleEmbarque,DocumentoAlternativo,CantidadImportada,CantidadRequerida,CantidadAsignada,"
        Sql &= " CantidadCargada,Observacion,Nota1,Nota2)"
        Sql &= " VALUES ('"
        ' IDDocumentoSalida must not be Nothing, since Trim is called on it; its trimmed, escaped
        ' value opens the VALUES list.
        Sql &= EscapaTexto(IDDocumentoSalida.Trim) & "',"
        Sql &= IDDetalleSalida.ToString & ","

        ' Zero (the default for an unset Long) becomes 1, and the change is written back to the
        ' property, so callers see 1 after Agrega.
        If IDSubDetalleSalida = 0 Then
            IDSubDetalleSalida = 1
        End If

        ' Also covers negative input: -3 becomes 1, while 5 stays 5, so the sub-detail key sent is
        ' never below 1.
        If IDSubDetalleSalida < 1 Then
            IDSubDetalleSalida = 1
        End If

        ' Appended only after the two checks above, so the statement uses the adjusted value.
        Sql &= IDSubDetalleSalida.ToString & ","

        Sql &= "'" & EscapaTexto(IDCompania) & "','"
        Sql &= EscapaTexto(IDProducto) & "',"
        Sql &= IIf(IDTipoContenedor = 0, "NULL", IDTipoContenedor.ToString) & ","

        Sql &= IIf(Lote = Nothing, "NULL", ("'" & EscapaTexto(Lote) & "'")) & ","
        Sql &= IIf(IDTipoLote = Nothing, "NULL", ("'" & EscapaTexto(IDTipoLote) & "'")) & ","
        Sql &= IIf(UnidadXCaja = 0, "NULL", UnidadXCaja.ToString) & ","
        Sql &= IIf(CajaXConjunto = 0, "NULL", CajaXConjunto.ToString) & ","
        Sql &= IIf(IDMotivoCancelacion = 0, "NULL", IDMotivoCancelacion.ToString) & ","
        ' An empty or unset quality state is replaced with modIDEstadoCalidadSalida, written
        ' quoted without escaping.
        Sql &= IIf(IDEstadoCalidad = Nothing, ("'" & modIDEstadoCalidadSalida & "'"), ("'" & EscapaTexto(IDEstadoCalidad) & "'")) & ","
        Sql &= IIf(IDProcedencia = 0, "NULL", IDProcedencia.ToString) & ","
        Sql &= IIf(IDEmbarque = Nothing, "NULL", ("'" & EscapaTexto(IDEmbarque) & "'")) & ","
        Sql &= IIf(IDDetalleEmbarque = 0, "NULL", IDDetalleEmbarque.ToString) & ","
        Sql &= IIf(DocumentoAlternativo = Nothing, "NULL", ("'" & EscapaTexto(DocumentoAlternativo) & "'")) & ","

        Sql &= IIf(CantidadImportada = 0, "NULL", CantidadImportada.ToString) & ","
        ' Always written, including 0, unlike the neighbouring quantities that switch to NULL.
        Sql &= CantidadRequerida.ToString & ","
        Sql &= IIf(CantidadAsignada = 0, "NULL", CantidadAsignada.ToString) & ","
        Sql &= IIf(CantidadCargada = 0, "NULL", CantidadCargada.ToString) & ","
        Sql &= IIf(Observacion = Nothing, "NULL", ("'" & EscapaTexto(Observacion) & "'")) & ","
        Sql &= IIf(Nota1 = Nothing, "NULL", ("'" & EscapaTexto(Nota1) & "'")) & ","
        Sql &= IIf(Nota2 = Nothing, "NULL", ("'" & EscapaTexto(Nota2) & "'")) & ")"

        ' Runs the finished statement once through the helper; its outcome is read from DB.Err and
        ' DB.ErrorStr.
        DB.EjecutaQuery(Sql)

        ' Replaced on every call, so these reflect only the latest Agrega.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        ' On failure the full statement is added after the helper's message, e.g. "<message>
        ' QUERY: INSERT INTO DetalleSalida ...". This lets the failing values be seen in the error
        ' text.
        If DB.Err Then
            _ErrorStr &= " QUERY: " & Sql
        End If


        DB = Nothing
    End Sub

    ''' <summary>
    ''' Public entry point; check Err afterwards, and note IDSubDetalleSalida may have been raised
    ''' to 1.
    ''' </summary>
    Sub Agrega()
        _Agrega()
    End Sub


    ''' <summary>
    ''' Protected so subclasses can set it; True when the last Agrega reported a database error.
    ''' </summary>
    Protected _Err As Boolean
    Public ReadOnly Property Err() As Boolean
        Get
            Return _Err
        End Get
    End Property


    ''' <summary>
    ''' Holds the helper's message; after a failed Agrega it also ends with the SQL that was sent.
    ''' </summary>
    Protected _ErrorStr As String
    Public ReadOnly Property ErrorStr() As String
        Get
            Return _ErrorStr
        End Get
    End Property


End Class
