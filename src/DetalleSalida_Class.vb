' Holds one detail line of an outbound document in memory and writes it to the DetalleSalida table
' using SQL text built by concatenation. Callers fill the properties and may assign Comando so
' that statements run through that command object. They then call _Agrega, _Modifica or _Elimina,
' which build an INSERT, UPDATE or DELETE keyed by IDDocumentoSalida, IDDetalleSalida and
' IDSubDetalleSalida and pass it to the object returned by TipoDB("strConnSQL"). After each run,
' the outcome is copied into _Err and _ErrorStr. Zero numbers and empty text are written as SQL
' NULL, text goes through EscapaTexto, and Double values are rounded to nDECIMALES.
' GeneraCadenaEliminacion only returns DELETE text and does not run it.
Partial Public Class DetalleSalida_Class

    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' The command object passed to EjecutaDB when one has been assigned. It has no declared type,
    ''' so it is held as Object and used late-bound.
    ''' </summary>
    Private _Comando
    ''' <summary>
    ''' Written only by the Comando setter: True after a non-Nothing command is assigned, False
    ''' after Nothing is assigned. _Agrega, _Modifica and _Elimina read it to choose between the
    ''' one-argument and two-argument EjecutaDB calls.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' Stored by the Conexion setter, which also sets _ConConexion. None of the write methods in
    ''' this class read it.
    ''' </summary>
    Private _Conexion
    ''' <summary>
    ''' Initialized with 0, which VB converts to False. It becomes True after any assignment to
    ''' Conexion, including Nothing, and nothing in this class sets it back.
    ''' </summary>
    Private _ConConexion As Boolean = 0

    ''' <summary>
    ''' Together with _IDDetalleSalida and _IDSubDetalleSalida, this forms the key that _Modifica
    ''' and _Elimina put in their WHERE clauses. _Agrega writes these three, plus _IDCompania and
    ''' _IDProducto, with no NULL substitution.
    ''' </summary>
    Private _IDDocumentoSalida As String
    Private _IDDetalleSalida As Long
    Private _IDSubDetalleSalida As Long
    Private _IDCompania As Long
    Private _IDProducto As String
    ''' <summary>
    ''' The Integer ID fields are written as NULL when they hold zero, so this class cannot store 0
    ''' as a real value for them.
    ''' </summary>
    Private _IDTipoContenedor As Integer
    Private _Lote As String
    Private _IDTipoLote As String
    ''' <summary>
    ''' This field, the Cantidad* fields and _Precio are Doubles that their setters keep rounded to
    ''' nDECIMALES places.
    ''' </summary>
    Private _UnidadXCaja As Double
    Private _CajaXConjunto As Long
    Private _IDMotivoCancelacion As Integer
    ''' <summary>
    ''' Unlike the other Estado IDs, this one is text, so it is quoted and escaped rather than
    ''' tested against zero.
    ''' </summary>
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

    ''' <summary>
    ''' Each Cantidad* field maps to a column of the same name in both the INSERT and the UPDATE,
    ''' and a value of 0 is written as NULL.
    ''' </summary>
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
    Private _Precio As Double

    ''' <summary>
    ''' _SurtidoInterno, _IDDestino and _IDBodega have public properties but are not among the
    ''' columns that _Agrega and _Modifica write.
    ''' </summary>
    Private _SurtidoInterno As String
    Private _IDDestino As String
    Private _IDBodega As Long
    ''' <summary>
    ''' The Nombre* fields back getter-only properties. No code in this class assigns them, and none
    ''' of them appears in the SQL built here.
    ''' </summary>
    Private _NombreCompania As String
    Private _NombreProducto As String
    Private _NombreTipoContenedor As String
    Private _NombreMotivoCancelacion As String
    Private _NombreEstadoCalidad As String
    Private _NombreEstadoAsignacion As String
    Private _NombreEstadoSurtido As String
    Private _NombreEstadoEmpaque As String
    Private _NombreEstadoCarga As String
    Private _NombreProcedencia As String

    ''' <summary>
    ''' The date range, storage class ID, station list, IncluyeSinEstacion flag and class list are
    ''' plain holders. None of them is used in the statements this class builds.
    ''' </summary>
    Private _FechaInicial As Date
    Private _FechaFinal As Date
    Private _IDClaseDefinicionAlmacenaje As Integer
    Private _ListaEstaciones As String
    Private _IncluyeSinEstacion As String
    Private _ListaClases As String

    ''' <summary>
    ''' Assigning a command routes every later write by this instance through the two-argument
    ''' EjecutaDB call that receives it. Assigning Nothing switches back to the one-argument call.
    ''' _EsTransaccion is read when each write runs, so set this before calling _Agrega, _Modifica
    ''' or _Elimina.
    ''' </summary>
    Public Property Comando() As Object
        Set(ByVal value As Object)
            _Comando = value

            If value Is Nothing Then
                _EsTransaccion = False
            Else
                _EsTransaccion = True
            End If
        End Set

        Get
            Return _Comando
        End Get
    End Property

    ''' <summary>
    ''' Only stores the value and sets _ConConexion. The write methods choose their EjecutaDB call
    ''' from Comando, not from this property.
    ''' </summary>
    Public Property Conexion() As Object
        Set(ByVal value As Object)
            _Conexion = value
            _ConConexion = True
        End Set

        Get
            Return _Conexion
        End Get
    End Property

    Public Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal value As String)
            _IDDocumentoSalida = value
        End Set
    End Property

    Public Property IDDetalleSalida() As Long
        Get
            Return _IDDetalleSalida
        End Get
        Set(ByVal value As Long)
            _IDDetalleSalida = value
        End Set
    End Property

    Public Property IDSubDetalleSalida() As Long
        Get
            Return _IDSubDetalleSalida
        End Get
        Set(ByVal value As Long)
            _IDSubDetalleSalida = value
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Long)
            _IDCompania = value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal value As String)
            _IDProducto = value
        End Set
    End Property

    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal value As Integer)
            _IDTipoContenedor = value
        End Set
    End Property

    Public Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(ByVal value As String)
            _Lote = value
        End Set
    End Property

    Public Property IDTipoLote() As String
        Get
            Return _IDTipoLote
        End Get
        Set(ByVal value As String)
            _IDTipoLote = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the rounded value and the getter rounds again. For example, if nDECIMALES
    ''' is 2, setting 12.347 stores 12.35, and setting 0.004 stores 0, which the write methods then
    ''' emit as NULL.
    ''' </summary>
    Public Property UnidadXCaja() As Double
        Get
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _UnidadXCaja = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property CajaXConjunto() As Long
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal value As Long)
            _CajaXConjunto = value
        End Set
    End Property

    Public Property IDMotivoCancelacion() As Integer
        Get
            Return _IDMotivoCancelacion
        End Get
        Set(ByVal value As Integer)
            _IDMotivoCancelacion = value
        End Set
    End Property

    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal value As String)
            _IDEstadoCalidad = value
        End Set
    End Property

    Public Property IDEstadoAsignacion() As Integer
        Get
            Return _IDEstadoAsignacion
        End Get
        Set(ByVal value As Integer)
            _IDEstadoAsignacion = value
        End Set
    End Property

    Public Property IDEstadoSurtido() As Integer
        Get
            Return _IDEstadoSurtido
        End Get
        Set(ByVal value As Integer)
            _IDEstadoSurtido = value
        End Set
    End Property

    Public Property IDEstadoEmpaque() As Integer
        Get
            Return _IDEstadoEmpaque
        End Get
        Set(ByVal value As Integer)
            _IDEstadoEmpaque = value
        End Set
    End Property

    Public Property IDEstadoCarga() As Integer
        Get
            Return _IDEstadoCarga
        End Get
        Set(ByVal value As Integer)
            _IDEstadoCarga = value
        End Set
    End Property

    Public Property IDProcedencia() As Integer
        Get
            Return _IDProcedencia
        End Get
        Set(ByVal value As Integer)
            _IDProcedencia = value
        End Set
    End Property

    Public Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal value As String)
            _IDEmbarque = value
        End Set
    End Property

    Public Property IDDetalleEmbarque() As Integer
        Get
            Return _IDDetalleEmbarque
        End Get
        Set(ByVal value As Integer)
            _IDDetalleEmbarque = value
        End Set
    End Property

    Public Property DocumentoAlternativo() As String
        Get
            Return _DocumentoAlternativo
        End Get
        Set(ByVal value As String)
            _DocumentoAlternativo = value
        End Set
    End Property

    Public Property SecuenciaCarga() As Long
        Get
            Return _SecuenciaCarga
        End Get
        Set(ByVal value As Long)
            _SecuenciaCarga = value
        End Set
    End Property

    ''' <summary>
    ''' Rounds to nDECIMALES on set and on get, following the same pattern as UnidadXCaja. Every
    ''' Cantidad* property and Precio work this way.
    ''' </summary>
    Public Property CantidadImportada() As Double
        Get
            Return Math.Round(_CantidadImportada, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadImportada = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property CantidadRequerida() As Double
        Get
            Return Math.Round(_CantidadRequerida, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadRequerida = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property CantidadAsignada() As Double
        Get
            Return Math.Round(_CantidadAsignada, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadAsignada = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property CantidadXPresurtir() As Double
        Get
            Return Math.Round(_CantidadXPresurtir, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadXPresurtir = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property CantidadPresurtida() As Double
        Get
            Return Math.Round(_CantidadPresurtida, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadPresurtida = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property CantidadSurtida() As Double
        Get
            Return Math.Round(_CantidadSurtida, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadSurtida = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property CantidadEmpacada() As Double
        Get
            Return Math.Round(_CantidadEmpacada, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadEmpacada = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property CantidadCargada() As Double
        Get
            Return Math.Round(_CantidadCargada, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadCargada = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property EtiquetaMaestra() As String
        Get
            Return _EtiquetaMaestra
        End Get
        Set(ByVal value As String)
            _EtiquetaMaestra = value
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal value As String)
            _Observacion = value
        End Set
    End Property

    Public Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal value As String)
            _Nota1 = value
        End Set
    End Property

    Public Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal value As String)
            _Nota2 = value
        End Set
    End Property

    Public Property FacturaCliente() As String
        Get
            Return _FacturaCliente
        End Get
        Set(ByVal value As String)
            _FacturaCliente = value
        End Set
    End Property

    Public Property SurtidoInterno() As String
        Get
            Return _SurtidoInterno
        End Get
        Set(ByVal value As String)
            _SurtidoInterno = value
        End Set
    End Property

    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal value As String)
            _IDDestino = value
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property

    ''' <summary>
    ''' Getter-only, like every Nombre* property, so callers can read these values but cannot assign
    ''' them.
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

    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            Return _NombreTipoContenedor
        End Get
    End Property

    Public ReadOnly Property NombreMotivoCancelacion() As String
        Get
            Return _NombreMotivoCancelacion
        End Get
    End Property

    Public ReadOnly Property NombreEstadoCalidad() As String
        Get
            Return _NombreEstadoCalidad
        End Get
    End Property

    Public ReadOnly Property NombreEstadoAsignacion() As String
        Get
            Return _NombreEstadoAsignacion
        End Get
    End Property

    Public ReadOnly Property NombreEstadoSurtido() As String
        Get
            Return _NombreEstadoSurtido
        End Get
    End Property

    Public ReadOnly Property NombreEstadoEmpaque() As String
        Get
            Return _NombreEstadoEmpaque
        End Get
    End Property

    Public ReadOnly Property NombreEstadoCarga() As String
        Get
            Return _NombreEstadoCarga
        End Get
    End Property

    Public ReadOnly Property NombreProcedencia() As String
        Get
            Return _NombreProcedencia
        End Get
    End Property

    ''' <summary>
    ''' FechaInicial and FechaFinal are plain Date holders with no checks, so nothing enforces that
    ''' the start comes before the end.
    ''' </summary>
    Public Property FechaInicial() As Date
        Get
            Return _FechaInicial
        End Get
        Set(ByVal value As Date)
            _FechaInicial = value
        End Set
    End Property

    Public Property FechaFinal() As Date
        Get
            Return _FechaFinal
        End Get
        Set(ByVal value As Date)
            _FechaFinal = value
        End Set
    End Property

    Public Property IDClaseDefinicionAlmacenaje() As Integer
        Get
            Return _IDClaseDefinicionAlmacenaje
        End Get
        Set(ByVal value As Integer)
            _IDClaseDefinicionAlmacenaje = value
        End Set
    End Property

    Public Property ListaEstaciones() As String
        Get
            Return _ListaEstaciones
        End Get
        Set(ByVal Value As String)
            _ListaEstaciones = Value
        End Set
    End Property

    Public Property IncluyeSinEstacion() As String
        Get
            Return _IncluyeSinEstacion
        End Get
        Set(ByVal Value As String)
            _IncluyeSinEstacion = Value
        End Set
    End Property

    Public Property ListaClases() As String
        Get
            Return _ListaClases
        End Get
        Set(ByVal Value As String)
            _ListaClases = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounded to nDECIMALES like the quantities. It is not in the column lists of the INSERT or
    ''' the UPDATE.
    ''' </summary>
    Public Property Precio() As Double
        Get
            Return Math.Round(_Precio, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _Precio = Math.Round(value, nDECIMALES)
        End Set
    End Property

    ' Duplica las comillas simples para que el texto quede como literal SQL
    Private Shared Function EscapaTexto(ByVal valor As String) As String
        ' For example, A'B becomes A''B, so the embedded quote is read as data instead of closing
        ' the single-quoted literal that every caller wraps around the result.
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Builds one INSERT naming 34 columns, then a VALUES list emitted in exactly the same order,
    ''' and runs it. To add a column, add its name to the list and its value at the same position
    ''' below. Otherwise values land in the wrong columns or the counts no longer match.
    ''' </summary>
    Private Sub _Agrega()
        Dim strSQL      As New System.Text.StringBuilder
        Dim objDB

        ' The returned object is used late-bound, and only its EjecutaDB, Err and ErrorStr members
        ' are touched.
        objDB = TipoDB("strConnSQL")

        strSQL.Append(" INSERT INTO DetalleSalida (IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,")
        strSQL.Append(" IDCompania,IDProducto,IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto,")
        strSQL.Append(" IDMotivoCancelacion,IDEstadoCalidad,IDEstadoAsignacion,")
        strSQL.Append(" IDEstadoSurtido,IDEstadoEmpaque,IDEstadoCarga,")
        strSQL.Append(" IDProcedencia,IDEmbarque,IDDetalleEmbarque,DocumentoAlternativo,")
        strSQL.Append(" SecuenciaCarga,CantidadImportada,")
        strSQL.Append(" CantidadRequerida,CantidadAsignada,CantidadXPresurtir,")
        strSQL.Append(" CantidadPresurtida,CantidadSurtida,CantidadEmpacada,CantidadCargada,EtiquetaMaestra,")
        strSQL.Append(" Observacion,Nota1,Nota2,FacturaCliente)")

        ' The first five values have no NULL branch. Text keys are quoted and escaped, and numeric
        ' ones are appended as they are, so an IDDetalleSalida of 0 is written as 0, not NULL.
        strSQL.Append(" VALUES ('")
        strSQL.Append(EscapaTexto(IDDocumentoSalida))
        strSQL.Append("',")
        strSQL.Append(IDDetalleSalida)
        strSQL.Append(",")
        strSQL.Append(IDSubDetalleSalida)
        strSQL.Append(",")
        strSQL.Append(IDCompania)
        strSQL.Append(",'")
        strSQL.Append(EscapaTexto(IDProducto))
        strSQL.Append("',")
        ' Zero means "not set" for Integer IDs. An IDTipoContenedor of 0 emits NULL, while 5 emits
        ' 5.
        If IDTipoContenedor = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDTipoContenedor)
        End If
        strSQL.Append(",")
        ' For a String, VB's = Nothing is True for both Nothing and "", so a Lote that is empty or
        ' unassigned is stored as NULL rather than as an empty string.
        If Lote = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(Lote))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        If IDTipoLote = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(IDTipoLote))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        ' On a Double, = Nothing compares against 0, so a UnidadXCaja that rounded to zero is
        ' written as NULL.
        If UnidadXCaja = Nothing Then
            strSQL.Append("NULL")
        Else
            ' Append(Double) would format with the thread's current culture, so decimals are
            ' formatted with the invariant culture to keep a period as the decimal separator.
            strSQL.Append(UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        ' The same zero test on a Long: a CajaXConjunto of 0 becomes NULL, and any other value is
        ' appended as an integer.
        If CajaXConjunto = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CajaXConjunto)
        End If
        strSQL.Append(",")
        If IDMotivoCancelacion = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDMotivoCancelacion)
        End If
        strSQL.Append(",")
        ' IDEstadoCalidad is text, so an empty value gives NULL and a value such as A'B gives
        ' 'A''B'.
        If IDEstadoCalidad = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(IDEstadoCalidad))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        If IDEstadoAsignacion = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDEstadoAsignacion)
        End If
        strSQL.Append(",")
        If IDEstadoSurtido = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDEstadoSurtido)
        End If
        strSQL.Append(",")
        If IDEstadoEmpaque = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDEstadoEmpaque)
        End If
        strSQL.Append(",")
        If IDEstadoCarga = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDEstadoCarga)
        End If
        strSQL.Append(",")
        If IDProcedencia = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDProcedencia)
        End If
        strSQL.Append(",")
        ' IDEmbarque is text and is quoted, while IDDetalleEmbarque, which follows it, is an
        ' Integer and uses the zero test.
        If IDEmbarque = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(IDEmbarque))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        If IDDetalleEmbarque = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDDetalleEmbarque)
        End If
        strSQL.Append(",")
        If DocumentoAlternativo = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(DocumentoAlternativo))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        ' A SecuenciaCarga of 0 is written as NULL, so a load sequence of zero cannot be stored
        ' through this method.
        If SecuenciaCarga = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(SecuenciaCarga)
        End If
        strSQL.Append(",")
        ' Quantities equal to 0 become NULL. For example, CantidadSurtida 0 writes NULL, while 3.5
        ' writes 3.5 with a period because of the invariant culture.
        If CantidadImportada = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadImportada.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        If CantidadRequerida = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadRequerida.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        If CantidadAsignada = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadAsignada.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        If CantidadXPresurtir = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadXPresurtir.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        If CantidadPresurtida = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadPresurtida.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        If CantidadSurtida = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadSurtida.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        If CantidadEmpacada = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadEmpacada.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        If CantidadCargada = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadCargada.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        ' The free-text columns from EtiquetaMaestra through FacturaCliente share one rule: an
        ' empty value gives NULL, and anything else is escaped and quoted.
        If EtiquetaMaestra = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(EtiquetaMaestra))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        If Observacion = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(Observacion))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        If Nota1 = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(Nota1))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        If Nota2 = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(Nota2))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        If FacturaCliente = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(FacturaCliente))
            strSQL.Append("'")
        End If
        ' Closes the VALUES list. The last item, FacturaCliente, has no trailing comma, which
        ' matches the column list that ends with it.
        strSQL.Append(")")

        ' With a command assigned, the statement goes to the two-argument EjecutaDB along with
        ' Comando. Otherwise the one-argument form runs it.
        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL.ToString, Comando)
        Else
            objDB.EjecutaDB(strSQL.ToString)
        End If

        ' The method returns nothing, so callers learn the outcome only by reading _Err and
        ' _ErrorStr after the call. Both are overwritten on each write.
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr

        strSQL = Nothing
        objDB = Nothing

    End Sub

    ''' <summary>
    ''' Deletes the rows that match all three key parts. By contrast, GeneraCadenaEliminacion with
    ''' PorDocumentoSalida matches on the document alone.
    ''' </summary>
    Private Sub _Elimina()
        Dim strSQL  As New System.Text.StringBuilder
        Dim objDB

        objDB = TipoDB("strConnSQL")

        strSQL.Append("DELETE FROM DetalleSalida")
        strSQL.Append(" WHERE IDDocumentoSalida = '")
        ' Only the text key is quoted and escaped. The two Long keys are appended as digits with
        ' no NULL branch, so a key part of 0 matches rows whose value is 0.
        strSQL.Append(EscapaTexto(IDDocumentoSalida))
        strSQL.Append("'")

        strSQL.Append(" AND IDDetalleSalida = ")
        strSQL.Append(IDDetalleSalida)
        strSQL.Append(" AND IDSubDetalleSalida = ")
        strSQL.Append(IDSubDetalleSalida)

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL.ToString, Comando)
        Else
            objDB.EjecutaDB(strSQL.ToString)
        End If

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr

        strSQL = Nothing
        objDB = Nothing

    End Sub

    ''' <summary>
    ''' Rewrites every non-key column from _Agrega's list using the current property values, so a
    ''' property left unset overwrites its column with NULL, or with 0 or '' for IDCompania and
    ''' IDProducto. The three key columns appear only in the WHERE clause, so this method cannot
    ''' change a row's key.
    ''' </summary>
    Private Sub _Modifica()
        Dim strSQL  As New System.Text.StringBuilder
        Dim objDB

        objDB = TipoDB("strConnSQL")

        strSQL.Append("UPDATE DetalleSalida SET ")
        strSQL.Append(" IDCompania = ")
        strSQL.Append(IDCompania)
        strSQL.Append(",")
        strSQL.Append(" IDProducto = '")
        strSQL.Append(EscapaTexto(IDProducto))
        strSQL.Append("',")

        ' Each column name is emitted before its value branch, and each branch applies the same
        ' NULL rules as _Agrega, so an inserted row and an updated row look the same for the same
        ' property values.
        strSQL.Append(" IDTipoContenedor = ")
        If IDTipoContenedor = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDTipoContenedor)
        End If
        strSQL.Append(",")
        strSQL.Append(" Lote = ")
        If Lote = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(Lote))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        strSQL.Append(" IDTipoLote = ")
        If IDTipoLote = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(IDTipoLote))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        strSQL.Append(" UnidadXCaja = ")
        If UnidadXCaja = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        strSQL.Append(" CajaXConjunto = ")
        If CajaXConjunto = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CajaXConjunto)
        End If
        strSQL.Append(",")
        strSQL.Append(" IDMotivoCancelacion = ")
        If IDMotivoCancelacion = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDMotivoCancelacion)
        End If
        strSQL.Append(",")
        strSQL.Append(" IDEstadoCalidad = ")
        If IDEstadoCalidad = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(IDEstadoCalidad))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        strSQL.Append(" IDEstadoAsignacion = ")
        If IDEstadoAsignacion = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDEstadoAsignacion)
        End If
        strSQL.Append(",")
        strSQL.Append(" IDEstadoSurtido = ")
        If IDEstadoSurtido = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDEstadoSurtido)
        End If
        strSQL.Append(",")
        strSQL.Append(" IDEstadoEmpaque = ")
        If IDEstadoEmpaque = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDEstadoEmpaque)
        End If
        strSQL.Append(",")
        strSQL.Append(" IDEstadoCarga = ")
        If IDEstadoCarga = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDEstadoCarga)
        End If
        strSQL.Append(",")
        strSQL.Append(" IDProcedencia = ")
        If IDProcedencia = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDProcedencia)
        End If
        strSQL.Append(",")
        strSQL.Append(" IDEmbarque = ")
        If IDEmbarque = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(IDEmbarque))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        strSQL.Append(" IDDetalleEmbarque = ")
        If IDDetalleEmbarque = 0 Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(IDDetalleEmbarque)
        End If
        strSQL.Append(",")
        strSQL.Append(" DocumentoAlternativo = ")
        If DocumentoAlternativo = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(DocumentoAlternativo))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        strSQL.Append(" SecuenciaCarga = ")
        If SecuenciaCarga = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(SecuenciaCarga)
        End If
        strSQL.Append(",")
        strSQL.Append(" CantidadImportada = ")
        If CantidadImportada = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadImportada.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        strSQL.Append(" CantidadRequerida = ")
        If CantidadRequerida = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadRequerida.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        strSQL.Append(" CantidadAsignada = ")
        If CantidadAsignada = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadAsignada.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        strSQL.Append(" CantidadXPresurtir = ")
        If CantidadXPresurtir = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadXPresurtir.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        strSQL.Append(" CantidadPresurtida = ")
        If CantidadPresurtida = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadPresurtida.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        strSQL.Append(" CantidadSurtida = ")
        If CantidadSurtida = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadSurtida.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        strSQL.Append(" CantidadEmpacada = ")
        If CantidadEmpacada = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadEmpacada.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        strSQL.Append(" CantidadCargada = ")
        If CantidadCargada = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append(CantidadCargada.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        strSQL.Append(",")
        strSQL.Append(" EtiquetaMaestra = ")
        If EtiquetaMaestra = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(EtiquetaMaestra))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        strSQL.Append(" Observacion = ")
        If Observacion = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(Observacion))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        strSQL.Append(" Nota1 = ")
        If Nota1 = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(Nota1))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        strSQL.Append(" Nota2 = ")
        If Nota2 = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(Nota2))
            strSQL.Append("'")
        End If
        strSQL.Append(",")
        ' FacturaCliente is the last SET item and has no trailing comma before WHERE. A column
        ' added after it must also add a comma here.
        strSQL.Append(" FacturaCliente = ")
        If FacturaCliente = Nothing Then
            strSQL.Append("NULL")
        Else
            strSQL.Append("'")
            strSQL.Append(EscapaTexto(FacturaCliente))
            strSQL.Append("'")
        End If

        ' Uses the same three-part key as _Elimina. If no row matches, the UPDATE changes no data.
        strSQL.Append(" WHERE IDDocumentoSalida = '")
        strSQL.Append(EscapaTexto(IDDocumentoSalida))
        strSQL.Append("'")

        strSQL.Append(" AND IDDetalleSalida = ")
        strSQL.Append(IDDetalleSalida)
        strSQL.Append(" AND IDSubDetalleSalida = ")
        strSQL.Append(IDSubDetalleSalida)

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL.ToString, Comando)
        Else
            objDB.EjecutaDB(strSQL.ToString)
        End If

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr

        objDB = Nothing
        strSQL = Nothing

    End Sub

    ''' <summary>
    ''' Returns the statement text instead of running it, and it does not touch Comando, _Err or
    ''' _ErrorStr. No return type is declared, so the String comes back as Object. The parameter
    ''' shares its name with the nested type TipoEliminacion, which is why the Case qualifies the
    ''' member through DetalleSalida_Class.
    ''' </summary>
    Private Function GeneraCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion)

        ' @PROP{name="Observaciones"}
        ' Genera y devuelve una cadena SQL con los campos utilizados para eliminar un registro
        ' de la tabla asociada a esta clase. El parámetro de entrada será el tipo de eliminación
        ' para el que se genera la cadena.

        ' @EPROP
        Dim strSQL = "DELETE DetalleSalida"

        ' PorDocumentoSalida matches on the document alone, so every detail and sub-detail line of
        ' that document is included.
        Select Case TipoEliminacion
            Case DetalleSalida_Class.TipoEliminacion.PorDocumentoSalida
                ' For example, with IDDocumentoSalida A'B this yields DELETE DetalleSalida WHERE
                ' IDDocumentoSalida = 'A''B'.
                strSQL = strSQL & " WHERE IDDocumentoSalida = '" & EscapaTexto(IDDocumentoSalida) & "'"
        End Select
        Return strSQL
    End Function

End Class
