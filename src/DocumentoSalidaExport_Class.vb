' Reads outbound documents whose interface state is 1 from the interface database, shapes them
' into a document, detail and set (Conjunto) hierarchy, and can move them to state 2. The ID
' properties of the instance act as optional filters for the three query builders. The private
' list builders turn each query's DataSet into lists of this same class, and the public Selecciona
' methods expose them. Every database method overwrites _Err and _ErrorStr, so callers read Err
' and ErrorStr after each call. Documents passed to CambiaEstadoInterfaz leave state 1, so later
' queries no longer return them.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Net.Mail
Imports System.Data.SqlClient

Public Class DocumentoSalidaExport_Class


    ''' <summary>
    ''' Together with _IDBodega, _IDCompania and _IDTipoSalida, this field is both a result value
    ''' and a query filter: when set, it narrows the WHERE clause of each query builder.
    ''' </summary>
    Private _IDDocumentoSalida As String
    Private _IDBodega As String
    Private _IDCompania As String
    ''' <summary>
    ''' Zero equals Nothing for an Integer, so a value of 0 here means no filter on exit type.
    ''' </summary>
    Private _IDTipoSalida As Integer
    Private _IDDestino As String
    Private _IDOrigen As String
    Private _IDProducto As String
    Private _IDPrioridad As Integer
    Private _IDTipoBackOrder As Integer
    Private _DocumentoReferencia As String
    Private _DocumentoAlternativo As String
    Private _FechaDocumento As Date
    Private _FechaInicio As Date
    Private _FechaFin As Date
    ''' <summary>
    ''' Held already rounded to two decimals by the Cantidad setter.
    ''' </summary>
    Private _Cantidad As Double
    Private _FechaCaducidad As Date
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    ''' <summary>
    ''' The queries here read only state 1, and CambiaEstadoInterfaz moves rows from 1 to 2.
    ''' </summary>
    Private _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' Filled from the DateTime column of the document table.
    ''' </summary>
    Private _FechaHora As Date
    ''' <summary>
    ''' Stays Nothing until _SeleccionaDocumentoSalida attaches the details grouped under this
    ''' document.
    ''' </summary>
    Private _DetalleSalidaExportacion As List(Of DetalleSalidaExport_Class)

    Public Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalida = Value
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
    Public Property IDCompania() As String
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As String)
            _IDCompania = Value
        End Set
    End Property
    Public Property IDTipoSalida() As Integer
        Get
            Return _IDTipoSalida
        End Get
        Set(ByVal Value As Integer)
            _IDTipoSalida = Value
        End Set
    End Property
    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal Value As String)
            _IDDestino = Value
        End Set
    End Property
    Public Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
        Set(ByVal Value As String)
            _IDOrigen = Value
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
    Public Property IDPrioridad() As Integer
        Get
            Return _IDPrioridad
        End Get
        Set(ByVal Value As Integer)
            _IDPrioridad = Value
        End Set
    End Property
    Public Property IDTipoBackOrder() As Integer
        Get
            Return _IDTipoBackOrder
        End Get
        Set(ByVal Value As Integer)
            _IDTipoBackOrder = Value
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
    Public Property FechaDocumento() As Date
        Get
            Return _FechaDocumento
        End Get
        Set(ByVal Value As Date)
            _FechaDocumento = Value
        End Set
    End Property
    Public Property FechaInicio() As Date
        Get
            Return _FechaInicio
        End Get
        Set(ByVal Value As Date)
            _FechaInicio = Value
        End Set
    End Property
    Public Property FechaFin() As Date
        Get
            Return _FechaFin
        End Get
        Set(ByVal Value As Date)
            _FechaFin = Value
        End Set
    End Property
    ''' <summary>
    ''' Rounds on both set and get with Math.Round's default half-to-even rule, so 3.14159 becomes
    ''' 3.14 and 0.125 becomes 0.12.
    ''' </summary>
    Public Property Cantidad() As Double
        Get
            Return Math.Round(_Cantidad, 2)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Math.Round(Value, 2)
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
    Public Property DetalleSalidaExportacion() As List(Of DetalleSalidaExport_Class)
        Get
            Return _DetalleSalidaExportacion
        End Get
        Set(ByVal Value As List(Of DetalleSalidaExport_Class))
            _DetalleSalidaExportacion = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds one flat row per document, detail and matching DetalleSurtidoExportacion row. The
    ''' inner join drops documents with no detail in the same interface state. The left join can
    ''' give a detail several rows, one per set, or one row of NULL set columns.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim db As New DBNew_ClassWS
        Dim Sql As String
        Sql = "SELECT DS.IDDocumentoSalida,DS.IDBodega,DS.IDCompania,DS.IDTipoSalida,DS.IDDestino,DS.IDOrigen,DS.IDPrioridad,"
        Sql += " DS.IDTipoBackOrder,DS.DocumentoReferencia,DS.DocumentoAlternativo,DS.FechaDocumento,DS.FechaInicio,DS.FechaFin,"
        Sql += " DS.FechaCaducidad,DS.Observacion,DS.Nota1,DS.Nota2, DS.IDEstadoInterfaz,DS.DateTime,"
        Sql += " DeS.IDDetalleSalida,DeS.IDSubDetalleSalida,DeS.IDProducto,DeS.IDTipoContenedor,DeS.Lote,DeS.IDTipoLote,DeS.UnidadXCaja,"
        Sql += " DeS.CajaXConjunto,DeS.IDMotivoCancelacion,DeS.IDEstadoCalidad,DeS.IDProcedencia,DeS.IDEmbarque,DeS.IDDetalleEmbarque,"
        Sql += " DeS.DocumentoAlternativo,DeS.CantidadImportada,DeS.CantidadRequerida,DeS.CantidadAsignada,"
        ' ISNULL turns a missing surtido row into 0, so the loader can assign CantidadCargada and
        ' CantidadConjunto straight to numeric properties without a DBNull check.
        Sql += " ISNULL(DeS.CantidadCargada,0)CantidadCargada,ISNULL(DSE.Cantidad,0)Cantidad,DeS.Observacion,DeS.Nota1,DeS.Nota2,DSE.IDConjunto,"
        Sql += " DSE.LoteProveedor,DSE.LoteFabricante,ISNULL(DSE.Cantidad,0)CantidadConjunto "
        Sql += " FROM DocumentoSalidaExportacion DS(NOLOCK)"
        Sql += "       INNER JOIN DetalleSalidaExportacion DeS(NOLOCK)ON DS.IDCompania=DeS.IDCompania "
        Sql += "           AND DS.IDDocumentoSalida=DeS.IDDocumentoSalida AND DS.IDEstadoInterfaz=DeS.IDEstadoInterfaz"
        Sql += "       LEFT JOIN DetalleSurtidoExportacion DSE(NOLOCK)ON DSE.IDCompania=DeS.IDCompania AND DSE.IDBodega=DS.IDBodega"
        Sql += "           AND DSE.IDDocumentoSalida=DeS.IDDocumentoSalida AND DSE.IDDetalleSalida=DeS.IDDetalleSalida AND DSE.IDSubDetalleSalida=DeS.IDSubDetalleSalida"
        Sql += "           AND DS.IDEstadoInterfaz=DeS.IDEstadoInterfaz"
        Sql += " WHERE DS.IDEstadoInterfaz = 1"
        ' A String compared with Nothing is treated as an empty string in VB, so both Nothing and
        ' "" skip this filter. Doubling single quotes keeps the value inside the SQL literal.
        If IDDocumentoSalida <> Nothing Then
            Sql = Sql & " AND DS.IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        End If
        If IDBodega <> Nothing Then
            Sql = Sql & " AND DS.IDBodega = '" & Replace(IDBodega.ToString, "'", "''") & "'"
        End If
        If IDCompania <> Nothing Then
            Sql = Sql & " AND DS.IDCompania = '" & Replace(IDCompania.ToString, "'", "''") & "'"
        End If
        ' Zero counts as Nothing here, so exit type 0 can never be used as a filter value.
        If IDTipoSalida <> Nothing Then
            Sql = Sql & " AND DS.IDTipoSalida = " & IDTipoSalida.ToString & ""
        End If
        ' The grouping loop in _SeleccionaDocumentoSalida depends on this order: rows of one
        ' document, and of one detail/subdetail pair within it, must be adjacent.
        Sql += " ORDER BY DS.IDCompania,DS.IDDocumentoSalida,DeS.IDDetalleSalida,DeS.IDSubDetalleSalida"
        ' Called before the query, as in every database method of this class.
        db.CambiaCadenaConexionInterfaz()
        _Selecciona = db.ObtienConsulta(Sql)
        ' Copies the helper's error state, which _SeleccionaDocumentoSalida checks before it
        ' touches the DataSet.
        _Err = db.Err()
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Function

    ''' <summary>
    ''' Returns one row per pending document id under the same filters as _Selecciona. DISTINCT is
    ''' needed because the detail join repeats the id once per detail. Documents without a detail in
    ''' the same state are left out.
    ''' </summary>
    Private Function _SeleccionaDocumentoSalidaPendienteSQL() As DataSet
        Dim db As New DBNew_ClassWS
        Dim Sql As String
        Sql = "SELECT DISTINCT DS.IDDocumentoSalida"
        Sql += " FROM DocumentoSalidaExportacion DS(NOLOCK)"
        Sql += "       INNER JOIN DetalleSalidaExportacion DeS(NOLOCK)ON DS.IDCompania=DeS.IDCompania "
        Sql += "           AND DS.IDDocumentoSalida=DeS.IDDocumentoSalida AND DS.IDEstadoInterfaz=DeS.IDEstadoInterfaz"
        Sql += " WHERE DS.IDEstadoInterfaz = 1"
        If IDDocumentoSalida <> Nothing Then
            Sql = Sql & " AND DS.IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        End If
        If IDBodega <> Nothing Then
            Sql = Sql & " AND DS.IDBodega = '" & Replace(IDBodega.ToString, "'", "''") & "'"
        End If
        If IDCompania <> Nothing Then
            Sql = Sql & " AND DS.IDCompania = '" & Replace(IDCompania.ToString, "'", "''") & "'"
        End If
        If IDTipoSalida <> Nothing Then
            Sql = Sql & " AND DS.IDTipoSalida = " & IDTipoSalida.ToString & ""
        End If
        db.CambiaCadenaConexionInterfaz()
        _SeleccionaDocumentoSalidaPendienteSQL = db.ObtienConsulta(Sql)
        _Err = db.Err()
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Function

    ''' <summary>
    ''' Lists the distinct exit types among pending documents. If the IDTipoSalida filter is set,
    ''' there is at most one row.
    ''' </summary>
    Private Function _SeleccionaTipoSalidaPendientes() As DataSet
        Dim db As New DBNew_ClassWS
        Dim Sql As String
        Sql = "SELECT DISTINCT DS.IDTipoSalida"
        Sql += " FROM DocumentoSalidaExportacion DS(NOLOCK)"
        Sql += "       INNER JOIN DetalleSalidaExportacion DeS(NOLOCK)ON DS.IDCompania=DeS.IDCompania "
        Sql += "           AND DS.IDDocumentoSalida=DeS.IDDocumentoSalida AND DS.IDEstadoInterfaz=DeS.IDEstadoInterfaz"
        Sql += " WHERE DS.IDEstadoInterfaz = 1"
        If IDDocumentoSalida <> Nothing Then
            Sql = Sql & " AND DS.IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        End If
        If IDBodega <> Nothing Then
            Sql = Sql & " AND DS.IDBodega = '" & Replace(IDBodega.ToString, "'", "''") & "'"
        End If
        If IDCompania <> Nothing Then
            Sql = Sql & " AND DS.IDCompania = '" & Replace(IDCompania.ToString, "'", "''") & "'"
        End If
        If IDTipoSalida <> Nothing Then
            Sql = Sql & " AND DS.IDTipoSalida = " & IDTipoSalida.ToString & ""
        End If
        db.CambiaCadenaConexionInterfaz()
        _SeleccionaTipoSalidaPendientes = db.ObtienConsulta(Sql)
        _Err = db.Err()
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Function

    ''' <summary>
    ''' Walks the ordered flat rows and opens a new document when IDDocumentoSalida changes. It
    ''' opens a new detail when the detail or subdetail pair changes, and adds one set entry for
    ''' every row. For example, rows (A,1,0,X), (A,1,0,Y), (A,2,0,no surtido), (B,1,0,Z) give
    ''' document A with detail 1/0 holding sets X and Y and detail 2/0 holding one empty set of
    ''' quantity 0, then document B with detail 1/0 holding Z.
    ''' </summary>
    Private Function _SeleccionaDocumentoSalida() As List(Of DocumentoSalidaExport_Class)
        Dim db As DataSet
        Dim dt As DataTable
        Dim _DocumentoSalidaExportacion As New List(Of DocumentoSalidaExport_Class)

        Dim _DetalleSalidaExportacion As New List(Of DetalleSalidaExport_Class)
        ' id, d and s hold the keys of the previous row. c counts sets in the pending set list, J
        ' counts documents built and Q counts details in the current document.
        Dim id As String = ""
        Dim d As Integer = 0
        Dim s As Integer = 0
        Dim c As Integer = 0
        Dim J As Integer = 0
        Dim Q As Integer = 0
        Dim _Conjunto As New List(Of Conjunto_Class)

        ' The result stays Nothing unless the loop finishes, so failures and empty results both
        ' return Nothing.
        _SeleccionaDocumentoSalida = Nothing
        db = _Selecciona()
        Try
            If Not _Err Then
                dt = db.Tables(0)

                If dt.Rows.Count > 0 Then

                    For i As Integer = 0 To dt.Rows.Count - 1
                        ' The first row always differs from the empty start value, so it always
                        ' opens a document.
                        If id <> dt.Rows(i)("IDDocumentoSalida") Then
                            ' Before a new document starts, the previous document's last detail
                            ' receives its pending sets, and that document receives its detail
                            ' list.
                            If J > 0 Then
                                If c > 0 Then
                                    _DetalleSalidaExportacion(Q - 1).Conjunto = _Conjunto
                                    _Conjunto = New List(Of Conjunto_Class)
                                End If
                                c = 0
                                _DocumentoSalidaExportacion(J - 1).DetalleSalidaExportacion = _DetalleSalidaExportacion
                            End If
                            _DocumentoSalidaExportacion.Add(New DocumentoSalidaExport_Class)
                            _DocumentoSalidaExportacion(J).IDDocumentoSalida = dt.Rows(i)("IDDocumentoSalida")
                            ' Warehouse and company are passed through ReferenciaValor with
                            ' OpcionReferencia.VALORINTERFAZ. The warehouse call gets the raw
                            ' company value from the row, not the translated one.
                            _DocumentoSalidaExportacion(J).IDBodega = ReferenciaValor(dt.Rows(i)("IDCompania"), "IDBodega", dt.Rows(i)("IDBodega"), OpcionReferencia.VALORINTERFAZ)
                            _DocumentoSalidaExportacion(J).IDCompania = ReferenciaValor(dt.Rows(i)("IDCompania"), "IDCompania", dt.Rows(i)("IDCompania"), OpcionReferencia.VALORINTERFAZ)

                            ' Columns read without an IsNull check would raise a conversion
                            ' exception on DBNull. The Catch block below turns that into _Err.
                            _DocumentoSalidaExportacion(J).IDTipoSalida = dt.Rows(i)("IDTipoSalida")
                            _DocumentoSalidaExportacion(J).IDDestino = dt.Rows(i)("IDDestino")
                            ' IIf evaluates both branches, which is harmless here because reading
                            ' a null cell returns DBNull without throwing. Nothing assigned to an
                            ' Integer or Date property yields 0 or the default date.
                            _DocumentoSalidaExportacion(J).IDOrigen = IIf(dt.Rows(i).IsNull("IDOrigen"), Nothing, dt.Rows(i)("IDOrigen"))
                            _DocumentoSalidaExportacion(J).IDPrioridad = IIf(dt.Rows(i).IsNull("IDPrioridad"), Nothing, dt.Rows(i)("IDPrioridad"))
                            _DocumentoSalidaExportacion(J).IDTipoBackOrder = dt.Rows(i)("IDTipoBackOrder")
                            _DocumentoSalidaExportacion(J).DocumentoReferencia = IIf(dt.Rows(i).IsNull("DocumentoReferencia"), Nothing, dt.Rows(i)("DocumentoReferencia"))
                            _DocumentoSalidaExportacion(J).DocumentoAlternativo = IIf(dt.Rows(i).IsNull("DocumentoAlternativo"), Nothing, dt.Rows(i)("DocumentoAlternativo"))
                            _DocumentoSalidaExportacion(J).FechaDocumento = dt.Rows(i)("FechaDocumento")
                            _DocumentoSalidaExportacion(J).FechaInicio = dt.Rows(i)("FechaInicio")
                            _DocumentoSalidaExportacion(J).FechaFin = dt.Rows(i)("FechaFin")
                            _DocumentoSalidaExportacion(J).Observacion = IIf(dt.Rows(i).IsNull("Observacion"), Nothing, dt.Rows(i)("Observacion"))
                            _DocumentoSalidaExportacion(J).Nota1 = IIf(dt.Rows(i).IsNull("Nota1"), Nothing, dt.Rows(i)("Nota1"))
                            _DocumentoSalidaExportacion(J).Nota2 = IIf(dt.Rows(i).IsNull("Nota2"), Nothing, dt.Rows(i)("Nota2"))
                            _DocumentoSalidaExportacion(J).IDEstadoInterfaz = IIf(dt.Rows(i).IsNull("IDEstadoInterfaz"), Nothing, dt.Rows(i)("IDEstadoInterfaz"))
                            _DocumentoSalidaExportacion(J).FechaHora = IIf(dt.Rows(i).IsNull("DateTime"), Nothing, dt.Rows(i)("DateTime"))
                            ' J is incremented after filling, so J - 1 indexes the current
                            ' document from here on. Q is reset, and a fresh detail list is
                            ' created so the previous document keeps its own list.
                            J = J + 1
                            Q = 0
                            _DetalleSalidaExportacion = Nothing
                            _DetalleSalidaExportacion = New List(Of DetalleSalidaExport_Class)
                        End If

                        ' Q = 0 forces a new detail at the start of each document, even when its
                        ' first detail/subdetail pair equals the last pair of the previous
                        ' document.
                        If Q = 0 Or d <> dt.Rows(i)("IDDetalleSalida") Or s <> dt.Rows(i)("IDSubDetalleSalida") Then
                            _DetalleSalidaExportacion.Add(New DetalleSalidaExport_Class)
                            _DetalleSalidaExportacion(Q).IDDocumentoSalida = dt.Rows(i)("IDDocumentoSalida")
                            _DetalleSalidaExportacion(Q).IDDetalleSalida = dt.Rows(i)("IDDetalleSalida")
                            _DetalleSalidaExportacion(Q).IDSubDetalleSalida = dt.Rows(i)("IDSubDetalleSalida")
                            ' Details take the already translated company and warehouse from their
                            ' parent document, not from the row.
                            _DetalleSalidaExportacion(Q).IDCompania = _DocumentoSalidaExportacion(J - 1).IDCompania
                            _DetalleSalidaExportacion(Q).IDBodega = _DocumentoSalidaExportacion(J - 1).IDBodega
                            _DetalleSalidaExportacion(Q).IDProducto = dt.Rows(i)("IDProducto")
                            _DetalleSalidaExportacion(Q).IDTipoContenedor = IIf(dt.Rows(i).IsNull("IDTipoContenedor"), Nothing, dt.Rows(i)("IDTipoContenedor"))
                            _DetalleSalidaExportacion(Q).Lote = IIf(dt.Rows(i).IsNull("Lote"), Nothing, dt.Rows(i)("Lote"))
                            _DetalleSalidaExportacion(Q).IDTipoLote = IIf(dt.Rows(i).IsNull("IDTipoLote"), Nothing, dt.Rows(i)("IDTipoLote"))
                            _DetalleSalidaExportacion(Q).UnidadXCaja = IIf(dt.Rows(i).IsNull("UnidadXCaja"), Nothing, dt.Rows(i)("UnidadXCaja"))
                            _DetalleSalidaExportacion(Q).CajaXConjunto = IIf(dt.Rows(i).IsNull("CajaXConjunto"), Nothing, dt.Rows(i)("CajaXConjunto"))
                            _DetalleSalidaExportacion(Q).IDMotivoCancelacion = IIf(dt.Rows(i).IsNull("IDMotivoCancelacion"), Nothing, dt.Rows(i)("IDMotivoCancelacion"))
                            _DetalleSalidaExportacion(Q).IDEstadoCalidad = dt.Rows(i)("IDEstadoCalidad")
                            _DetalleSalidaExportacion(Q).IDProcedencia = IIf(dt.Rows(i).IsNull("IDProcedencia"), Nothing, dt.Rows(i)("IDProcedencia"))
                            _DetalleSalidaExportacion(Q).IDEmbarque = IIf(dt.Rows(i).IsNull("IDEmbarque"), Nothing, dt.Rows(i)("IDEmbarque"))
                            _DetalleSalidaExportacion(Q).IDDetalleEmbarque = IIf(dt.Rows(i).IsNull("IDDetalleEmbarque"), Nothing, dt.Rows(i)("IDDetalleEmbarque"))
                            _DetalleSalidaExportacion(Q).CantidadImportada = IIf(dt.Rows(i).IsNull("CantidadImportada"), Nothing, dt.Rows(i)("CantidadImportada"))
                            _DetalleSalidaExportacion(Q).CantidadRequerida = IIf(dt.Rows(i).IsNull("CantidadRequerida"), Nothing, dt.Rows(i)("CantidadRequerida"))
                            _DetalleSalidaExportacion(Q).CantidadAsignada = IIf(dt.Rows(i).IsNull("CantidadAsignada"), Nothing, dt.Rows(i)("CantidadAsignada"))
                            _DetalleSalidaExportacion(Q).CantidadCargada = dt.Rows(i)("CantidadCargada")
                            _DetalleSalidaExportacion(Q).Observacion = IIf(dt.Rows(i).IsNull("Observacion"), Nothing, dt.Rows(i)("Observacion"))
                            _DetalleSalidaExportacion(Q).Nota1 = IIf(dt.Rows(i).IsNull("Nota1"), Nothing, dt.Rows(i)("Nota1"))
                            _DetalleSalidaExportacion(Q).Nota2 = IIf(dt.Rows(i).IsNull("Nota2"), Nothing, dt.Rows(i)("Nota2"))
                            _DetalleSalidaExportacion(Q).IDEstadoInterfaz = IIf(dt.Rows(i).IsNull("IDEstadoInterfaz"), Nothing, dt.Rows(i)("IDEstadoInterfaz"))
                            _DetalleSalidaExportacion(Q).FechaHora = IIf(dt.Rows(i).IsNull("DateTime"), Nothing, dt.Rows(i)("DateTime"))
                            ' The pending sets belong to the detail that just closed, at Q - 1. At
                            ' the start of a document c was reset above, so Q - 1 is never -1
                            ' here.
                            If c > 0 Then
                                _DetalleSalidaExportacion(Q - 1).Conjunto = _Conjunto
                                _Conjunto = Nothing
                                _Conjunto = New List(Of Conjunto_Class)
                            End If
                            ' The set counter restarts for the newly opened detail, whose first
                            ' set is added just below.
                            c = 0
                            Q = Q + 1
                        End If

                        'DETALLE CONJUNTO
                        _Conjunto.Add(New Conjunto_Class)
                        ' Each row adds one set. When the left join found no surtido row, the set
                        ' has Nothing identifiers and quantity 0. IDEstadoCalidad comes from the
                        ' detail columns.
                        _Conjunto(c).IDConjunto = IIf(dt.Rows(i).IsNull("IDConjunto"), Nothing, dt.Rows(i)("IDConjunto"))
                        _Conjunto(c).LoteFabricante = IIf(dt.Rows(i).IsNull("LoteFabricante"), Nothing, dt.Rows(i)("LoteFabricante"))
                        _Conjunto(c).LoteProveedor = IIf(dt.Rows(i).IsNull("LoteProveedor"), Nothing, dt.Rows(i)("LoteProveedor"))
                        _Conjunto(c).IDEstadoCalidad = IIf(dt.Rows(i).IsNull("IDEstadoCalidad"), Nothing, dt.Rows(i)("IDEstadoCalidad"))
                        _Conjunto(c).Cantidad = dt.Rows(i)("CantidadConjunto")

                        c = c + 1
                        ' These keys feed the comparisons on the next row.
                        id = dt.Rows(i)("IDDocumentoSalida")
                        d = dt.Rows(i)("IDDetalleSalida")
                        s = dt.Rows(i)("IDSubDetalleSalida")
                    Next
                    ' After the loop, the last detail's sets and the last document's details have
                    ' not been attached yet, so they are flushed here.
                    If c > 0 Then
                        _DetalleSalidaExportacion(Q - 1).Conjunto = _Conjunto
                    End If
                    If J > 0 Then
                        _DocumentoSalidaExportacion(J - 1).DetalleSalidaExportacion = _DetalleSalidaExportacion
                    End If
                    _SeleccionaDocumentoSalida = _DocumentoSalidaExportacion
                Else
                    ' An empty result is reported as an error while keeping whatever message the
                    ' query left, and the function returns Nothing.
                    _Err = True
                    _ErrorStr = _ErrorStr
                End If
            End If
        Catch ex As Exception
            ' Any exception during mapping ends the walk. The partly built list is dropped because
            ' the return value was not yet assigned.
            _Err = True
            _ErrorStr = ex.Message
        End Try
        ' Clearing the local does not affect the list already assigned to the function's return
        ' value.
        _DocumentoSalidaExportacion = Nothing
        _DetalleSalidaExportacion = Nothing
        ' db can be Nothing if the query helper returned nothing, and dt stays Nothing when _Err
        ' was already set, hence both checks.
        If Not db Is Nothing Then
            db.Dispose()
            db = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
        Return _SeleccionaDocumentoSalida
    End Function

    ''' <summary>
    ''' Builds one object per distinct pending document id with only IDDocumentoSalida filled. That
    ''' is the only property CambiaEstadoInterfaz reads.
    ''' </summary>
    Private Function _SeleccionaDocumentoSalidaPendiente() As List(Of DocumentoSalidaExport_Class)
        Dim db As DataSet
        Dim dt As DataTable
        Dim _DocumentoSalidaExportacion As New List(Of DocumentoSalidaExport_Class)
        Dim _DetalleSalidaExportacion As New List(Of DetalleSalidaExport_Class)
        _SeleccionaDocumentoSalidaPendiente = Nothing
        db = _SeleccionaDocumentoSalidaPendienteSQL()
        Try
            If Not _Err Then
                ' The table is only read when the query reported no error, so dt stays Nothing
                ' otherwise.
                dt = db.Tables(0)

                If dt.Rows.Count > 0 Then

                    For i As Integer = 0 To dt.Rows.Count - 1
                        ' Rows map one-to-one to list entries, so index i addresses the entry just
                        ' added.
                        _DocumentoSalidaExportacion.Add(New DocumentoSalidaExport_Class)
                        _DocumentoSalidaExportacion(i).IDDocumentoSalida = dt.Rows(i)("IDDocumentoSalida")

                    Next
                    _SeleccionaDocumentoSalidaPendiente = _DocumentoSalidaExportacion
                Else
                    ' No pending documents is reported as an error with the existing message, and
                    ' the result stays Nothing.
                    _Err = True
                    _ErrorStr = _ErrorStr
                End If
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        End Try
        ' Clearing the local leaves the returned list intact, since the function result still
        ' refers to it.
        _DocumentoSalidaExportacion = Nothing
        If Not db Is Nothing Then
            db.Dispose()
            db = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
        Return _SeleccionaDocumentoSalidaPendiente
    End Function

    ''' <summary>
    ''' Returns one object per distinct pending exit type with only IDTipoSalida filled; other
    ''' properties keep their defaults.
    ''' </summary>
    Private Function _SeleccionaTipoSalida() As List(Of DocumentoSalidaExport_Class)
        Dim db As DataSet
        Dim dt As DataTable
        Dim _DocumentoSalidaExportacion As New List(Of DocumentoSalidaExport_Class)
        Dim _DetalleSalidaExportacion As New List(Of DetalleSalidaExport_Class)
        _SeleccionaTipoSalida = Nothing
        db = _SeleccionaTipoSalidaPendientes()
        Try
            If Not _Err Then
                dt = db.Tables(0)

                If dt.Rows.Count > 0 Then

                    For i As Integer = 0 To dt.Rows.Count - 1
                        _DocumentoSalidaExportacion.Add(New DocumentoSalidaExport_Class)
                        ' A NULL exit type would throw on conversion and be caught below as an
                        ' error.
                        _DocumentoSalidaExportacion(i).IDTipoSalida = dt.Rows(i)("IDTipoSalida")
                    Next
                    _SeleccionaTipoSalida = _DocumentoSalidaExportacion
                Else
                    ' An empty result sets _Err and leaves the previous message, so Err alone does
                    ' not tell an empty result from a failure.
                    _Err = True
                    _ErrorStr = _ErrorStr
                End If
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        End Try
        ' db and dt are released below whether or not the walk succeeded.
        _DocumentoSalidaExportacion = Nothing
        If Not db Is Nothing Then
            db.Dispose()
            db = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
        Return _SeleccionaTipoSalida
    End Function

    ''' <summary>
    ''' Returns the full hierarchy for the filters set on this instance, or Nothing with Err set
    ''' when the query fails, finds nothing or cannot be mapped.
    ''' </summary>
    Public Function Selecciona() As List(Of DocumentoSalidaExport_Class)
        Selecciona = _SeleccionaDocumentoSalida()
    End Function

    ''' <summary>
    ''' Returns the pending document ids for the current filters. Nothing means error or no pending
    ''' documents, so Err must be checked.
    ''' </summary>
    Public Function SeleccionaDocumentoSalidaPediente() As List(Of DocumentoSalidaExport_Class)
        SeleccionaDocumentoSalidaPediente = _SeleccionaDocumentoSalidaPendiente()
    End Function

    ''' <summary>
    ''' Returns pending exit types for the current filters, with the same Nothing and Err rules as
    ''' the other two public reads.
    ''' </summary>
    Public Function SeleccionaTipoSalida() As List(Of DocumentoSalidaExport_Class)
        SeleccionaTipoSalida = _SeleccionaTipoSalida()
    End Function


    ''' <summary>
    ''' Joins two UPDATE statements per document into one script and runs it in a single call; two
    ''' documents give four statements separated by semicolons and line breaks. Rows are matched by
    ''' document id and state 1 only, so a document already at state 2 is left unchanged if passed
    ''' again.
    ''' </summary>
    Public Sub CambiaEstadoInterfaz(ByRef _DocumentoSalidaExportacion As List(Of DocumentoSalidaExport_Class))
        Dim db As New DBNew_ClassWS
        Dim Sql As String = ""

        For J As Integer = 0 To _DocumentoSalidaExportacion.Count - 1
            Sql += "  UPDATE DocumentoSalidaExportacion SET IDEstadoInterfaz=2 WHERE IDEstadoInterfaz=1 AND IDDocumentoSalida='" & Replace(_DocumentoSalidaExportacion(J).IDDocumentoSalida, "'", "''") & "';" & vbCrLf
            Sql += " UPDATE DetalleSalidaExportacion SET IDEstadoInterfaz=2 WHERE IDEstadoInterfaz=1 AND IDDocumentoSalida='" & Replace(_DocumentoSalidaExportacion(J).IDDocumentoSalida, "'", "''") & "';" & vbCrLf
        Next

        ' Uses the same connection choice as the reads, so the update hits the tables they
        ' queried.
        db.CambiaCadenaConexionInterfaz()
        db.EjecutaQuery(Sql)
        ' Only the outcome of the whole script is recorded, not of each document.
        _Err = db.Err()
        _ErrorStr = db.ErrorStr
        db = Nothing
    End Sub

    ''' <summary>
    ''' Shared by every database method and overwritten on each call, so Err and ErrorStr describe
    ''' only the most recent operation.
    ''' </summary>
    Protected _Err As Boolean
    Protected _ErrorStr As String

    ''' <summary>
    ''' True after the latest call failed or, for the list builders, returned no rows.
    ''' </summary>
    Public ReadOnly Property Err() As Boolean
        Get
            Err = _Err
        End Get
    End Property

    ''' <summary>
    ''' Holds the helper's or the exception's message, and may keep an older text after an empty
    ''' result.
    ''' </summary>
    Public ReadOnly Property ErrorStr() As String
        Get
            ErrorStr = _ErrorStr
        End Get
    End Property

End Class
