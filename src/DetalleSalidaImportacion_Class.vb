''' <summary>
''' Holds one row's worth of values for the DetalleSalidaImportacion table and runs SQL against it
''' through the object returned by TipoDB("strConnInterfaz"): Elimina deletes, Modifica runs bulk
''' updates, Selecciona reads the rows of one document, and CuentaPorCondicion counts rows. The
''' caller sets the properties that the chosen operation reads before calling it. Each statement is
''' built as text from those properties, with quotes doubled in the document id. When Comando has
''' been assigned, every operation passes it to the database object so the work joins the caller's
''' transaction. After each call, the outcome is copied into _Err and _ErrorStr for the caller to
''' check.
''' </summary>
Public Class DetalleSalidaImportacion_Class
    Inherits EntidadGenerica_Class

#Region " Declaraciones de variables "

    ''' <summary>
    ''' _EsTransaccion starts False and only the Comando setter changes it, so every database call
    ''' on this instance runs standalone until a command is supplied.
    ''' </summary>
    Private _Comando As Object, _EsTransaccion As Boolean = False

    Private _IDDocumentoSalida As String
    Private _IDDetalleSalida As Long
    Private _IDSubDetalleSalida As Long

    Private _IDCompania As Long
    Private _IDProducto As String
    Private _IDTipoContenedor As Integer

    Private _Lote As String
    Private _IDTipoLote As String
    Private _UnidadXCaja As Double
    Private _CajaXConjunto As Long

    Private _IDMotivoCancelacion As Integer
    Private _IDEstadoCalidad As String

    Private _IDProcedencia As Integer
    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Integer

    Private _CantidadImportada As Double
    Private _CantidadRequerida As Double
    Private _CantidadAsignada As Double
    Private _CantidadCargada As Double

    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _FacturaCliente As String

    Private _IDEstadoInterfaz As Integer
    Private _IDEstadoInterfazCondicion As Integer

    Private _FechaHora As DateTime
    Private _FechaHoraInicial As DateTime
    Private _FechaHoraFinal As DateTime

#End Region

#Region " Definición de propiedades "
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            ' Assigning any value, even Nothing, switches the instance into transaction mode.
            ' Nothing resets the flag afterwards, so later Elimina, Modifica, Selecciona and
            ' CuentaPorCondicion calls all pass this command.
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalida = Value
        End Set
    End Property
    Public Property IDDetalleSalida() As Long
        Get
            Return _IDDetalleSalida
        End Get
        Set(ByVal Value As Long)
            _IDDetalleSalida = Value
        End Set
    End Property
    Public Property IDSubDetalleSalida() As Long
        Get
            Return _IDSubDetalleSalida
        End Get
        Set(ByVal Value As Long)
            _IDSubDetalleSalida = Value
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
    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property

    Public Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(ByVal Value As String)
            _Lote = Value
        End Set
    End Property
    Public Property IDTipoLote() As String
        Get
            Return _IDTipoLote
        End Get
        Set(ByVal Value As String)
            _IDTipoLote = Value
        End Set
    End Property
    Public Property UnidadXCaja() As Double
        Get
            ' The value is rounded to General_Module.nDECIMALES places on both set and get. For
            ' example, with nDECIMALES of 2, setting 1.236 stores and returns 1.24.
            Return Math.Round(_UnidadXCaja, General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _UnidadXCaja = Math.Round(Value, General_Module.nDECIMALES)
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
    Public Property IDMotivoCancelacion() As Integer
        Get
            Return _IDMotivoCancelacion
        End Get
        Set(ByVal Value As Integer)
            _IDMotivoCancelacion = Value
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
    Public Property IDProcedencia() As Integer
        Get
            Return _IDProcedencia
        End Get
        Set(ByVal Value As Integer)
            _IDProcedencia = Value
        End Set
    End Property
    Public Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal Value As String)
            _IDEmbarque = Value
        End Set
    End Property
    Public Property IDDetalleEmbarque() As Integer
        Get
            Return _IDDetalleEmbarque
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleEmbarque = Value
        End Set
    End Property

    Public Property CantidadImportada() As Double
        Get
            ' The four quantity properties share the same rounding on set and get, so values
            ' compared in code match the stored precision.
            Return Math.Round(_CantidadImportada, General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadImportada = Math.Round(Value, General_Module.nDECIMALES)
        End Set
    End Property
    Public Property CantidadRequerida() As Double
        Get
            Return Math.Round(_CantidadRequerida, General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadRequerida = Math.Round(Value, General_Module.nDECIMALES)
        End Set
    End Property
    Public Property CantidadAsignada() As Double
        Get
            Return Math.Round(_CantidadAsignada, General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadAsignada = Math.Round(Value, General_Module.nDECIMALES)
        End Set
    End Property
    Public Property CantidadCargada() As Double
        Get
            Return Math.Round(_CantidadCargada, General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadCargada = Math.Round(Value, General_Module.nDECIMALES)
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
    Public Property FacturaCliente() As String
        Get
            Return _FacturaCliente
        End Get
        Set(ByVal Value As String)
            _FacturaCliente = Value
        End Set
    End Property

    ''' <summary>
    ''' IDEstadoInterfaz is the value written by updates (and matched by the count).
    ''' IDEstadoInterfazCondicion is the value that existing rows must have to be affected.
    ''' </summary>
    Public Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property
    Public Property IDEstadoInterfazCondicion() As Integer
        Get
            Return _IDEstadoInterfazCondicion
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfazCondicion = Value
        End Set
    End Property

    ''' <summary>
    ''' FechaHora is the main cutoff for every date filter in this class. FechaHoraInicial is read
    ''' only by the CondicionDoctoEdoIntFecha update, and FechaHoraFinal is not read by any
    ''' statement here.
    ''' </summary>
    Public Property FechaHora() As DateTime
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As DateTime)
            _FechaHora = Value
        End Set
    End Property
    Public Property FechaHoraInicial() As DateTime
        Get
            Return _FechaHoraInicial
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraInicial = Value
        End Set
    End Property
    Public Property FechaHoraFinal() As DateTime
        Get
            Return _FechaHoraFinal
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraFinal = Value
        End Set
    End Property

#End Region

#Region " Declaraciones de funciones y procedimientos "

    ''' <summary>
    ''' Builds the DELETE text from the chosen mode. CondicionEstadoInterfaz removes rows whose
    ''' status equals IDEstadoInterfazCondicion, and CondicionFecha removes rows dated before
    ''' FechaHora.
    ''' </summary>
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String

        Dim strCadena As String

        strCadena = "DELETE FROM DetalleSalidaImportacion"

        Select Case TipoEliminacion
            Case TipoEliminacion.CondicionEstadoInterfaz
                strCadena = strCadena & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
            Case TipoEliminacion.CondicionFecha
                strCadena = strCadena & " WHERE DateTime < " & FormateaFecha(FechaHora)
            ' A value outside the two enum members leaves the bare DELETE, which carries no row
            ' filter.
            Case Else

        End Select

        _CreaCadenaEliminacion = strCadena

    End Function
    ''' <summary>
    ''' The statement runs on the interface connection, inside Comando when one was assigned.
    ''' Nothing is returned, so callers learn the outcome only from _Err and _ErrorStr.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)

        Dim objDB As Object = TipoDB("strConnInterfaz"), strCadenaDB As String

        strCadenaDB = _CreaCadenaEliminacion(TipoEliminacion)

        If _EsTransaccion Then
            objDB.EjecutaDB(strCadenaDB, Comando)
        Else
            objDB.EjecutaDB(strCadenaDB)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Builds one UPDATE per mode. Every mode except CondicionEstadoInterfaz and
    ''' CondicionDoctoEdoIntFecha limits itself to rows with IDEstadoInterfaz 1 or 4.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String

        Dim strCadena As String

        strCadena = "UPDATE DetalleSalidaImportacion SET "
        Select Case TipoModificacion

            Case TipoModificacion.InicializaDocumentoDetalle
                ' Fills the document id and detail number from DocumentoReferencia and
                ' NumeroPartidaOriginal, but only on rows where IDDocumentoSalida is still NULL.
                ' Running it again therefore leaves rows that were already filled untouched.
                strCadena = strCadena & " IDDocumentoSalida = DocumentoReferencia,"
                strCadena = strCadena & " IDDetalleSalida = NumeroPartidaOriginal"

                strCadena = strCadena & " WHERE IDDocumentoSalida IS NULL"
                strCadena = strCadena & " AND IDEstadoInterfaz IN (1,4)"
                ' This mode uses FormateaFecha, while CancelaDoctoAntiguo,
                ' CondicionDoctoEdoIntFecha, selection and counting use FormateaFechaHora for
                ' their cutoffs.
                strCadena = strCadena & " AND DateTime >= " & FormateaFecha(FechaHora)

            Case TipoModificacion.InicializaEstadoIngreso
                ' Sets IDEstadoIngreso to 1 only where it is NULL, so rows that already have a
                ' value keep it.
                strCadena = strCadena & " IDEstadoIngreso = 1"

                strCadena = strCadena & " WHERE IDEstadoIngreso IS NULL"
                strCadena = strCadena & " AND IDEstadoInterfaz IN (1,4)"
                strCadena = strCadena & " AND DateTime >= " & FormateaFecha(FechaHora)

            Case TipoModificacion.InicializaCantidadImportada
                strCadena = strCadena & " CantidadImportada =  CantidadRequerida"

                ' The parentheses keep the OR inside the quantity test. Without them, any row with
                ' a NULL quantity would be updated whatever its status or date.
                strCadena = strCadena & " WHERE (CantidadImportada IS NULL"
                strCadena = strCadena & " OR CantidadImportada <> CantidadRequerida)"
                strCadena = strCadena & " AND IDEstadoInterfaz IN (1,4)"
                strCadena = strCadena & " AND DateTime >= " & FormateaFecha(FechaHora)

            Case TipoModificacion.CancelaDoctoAntiguo
                ' Rows with status 1 or 4 dated before FechaHora receive the status in
                ' IDEstadoInterfaz. This is the opposite date side from the three initialisation
                ' modes, which use DateTime >= FechaHora.
                strCadena = strCadena & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString

                strCadena = strCadena & " WHERE IDEstadoInterfaz IN (1,4)"
                strCadena = strCadena & " AND DateTime < " & FormateaFechaHora(FechaHora)

            Case TipoModificacion.CondicionEstadoInterfaz
                strCadena = strCadena & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString

                strCadena = strCadena & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' An unset FechaHora equals Date.MinValue. In that case the status change applies
                ' to every row with the condition status, whatever its date.
                If FechaHora <> Date.MinValue Then
                    strCadena = strCadena & " AND DateTime >= " & FormateaFecha(FechaHora)
                End If

            Case TipoModificacion.CondicionDoctoEdoIntFecha
                ' Besides changing the status, this mode overwrites each matched row's DateTime
                ' with FechaHora. It selects rows from FechaHoraInicial onward, not from
                ' FechaHora.
                strCadena = strCadena & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString & ","
                strCadena = strCadena & " DateTime = " & FormateaFechaHora(FechaHora)
                ' The stored id is trimmed on both sides and quotes in the property are doubled.
                ' For example, A'B becomes 'A''B', so the literal stays closed.
                strCadena = strCadena & " WHERE LTRIM(RTRIM(IDDocumentoSalida)) = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
                strCadena = strCadena & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                strCadena = strCadena & " AND DateTime >= " & FormateaFechaHora(FechaHoraInicial)

        End Select

        _CreaCadenaModificacion = strCadena

    End Function
    ''' <summary>
    ''' The statement comes from _CreaCadenaModificacion and runs with or without Comando, as in
    ''' _Elimina. Errors surface only through _Err and _ErrorStr.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)

        Dim objDB As Object = TipoDB("strConnInterfaz"), strCadenaDB As String

        strCadenaDB = _CreaCadenaModificacion(OpcionModifica)

        If _EsTransaccion Then
            objDB.EjecutaDB(strCadenaDB, Comando)
        Else
            objDB.EjecutaDB(strCadenaDB)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Reads the listed columns for one document (matched after trimming) with DateTime at or after
    ''' FechaHora. The DataSet table is named DetalleSalidaImportacion.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim _objDB As Object = TipoDB("strConnInterfaz")

        Dim strSQL As String
        Dim objDato As DataSet

        strSQL = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL = strSQL & " IDCompania,IDProducto,IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto,"
        strSQL = strSQL & " IDMotivoCancelacion,IDEstadoCalidad,IDProcedencia,IDEmbarque,IDDetalleEmbarque,"
        strSQL = strSQL & " CantidadImportada,CantidadRequerida,CantidadAsignada,CantidadCargada,"
        strSQL = strSQL & " Observacion,Nota1,Nota2,FacturaCliente,IDEstadoInterfaz,DateTime"
        strSQL = strSQL & " FROM DetalleSalidaImportacion"
        strSQL = strSQL & " WHERE LTRIM(RTRIM(IDDocumentoSalida)) = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        ' This date filter is always added. An unset FechaHora passes Date.MinValue to
        ' FormateaFechaHora rather than skipping the filter.
        strSQL = strSQL & " AND DateTime >= " & FormateaFechaHora(FechaHora)

        ' The Integer is tested as a Boolean, so zero skips the status filter and any other value,
        ' including negatives, adds it.
        If IDEstadoInterfazCondicion Then
            strSQL = strSQL & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
        End If

        ' The default ordering is used when either CampoOrdena or TipoOrdena is Nothing. Both must
        ' be set for the custom ORDER BY, and their text is appended unchanged.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDDocumentoSalida, IDDetalleSalida, DateTime"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            objDato = _objDB.SeleccionaDB(strSQL, "DetalleSalidaImportacion", Comando)
        Else
            objDato = _objDB.SeleccionaDB(strSQL, "DetalleSalidaImportacion")
        End If

        _Err = _objDB.Err
        _ErrorStr = _objDB.ErrorStr

        ' The DataSet goes to the caller as returned by SeleccionaDB, even when _Err reports a
        ' failure.
        Return objDato

    End Function

    ''' <summary>
    ''' Only CuentaPorDocumentoEstado builds a query. It counts rows of the trimmed document whose
    ''' status equals IDEstadoInterfaz (not the condition property) dated at or after FechaHora. Any
    ''' other value returns Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String

        Select Case OpcionCuenta

            Case OpcionCuenta.CuentaPorDocumentoEstado
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " FROM DetalleSalidaImportacion"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " WHERE LTRIM(RTRIM(IDDocumentoSalida)) = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " AND IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                _CreaCuentaCondicion = _CreaCuentaCondicion & " AND DateTime >= " & FormateaFechaHora(FechaHora)

        End Select

    End Function
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        ' nRegistros starts at 0, so a failed query or an empty result yields a count of 0.
        Dim objDB As Object, strSQL As String, objDato As DataSet, objTabla As DataTable, nRegistros As Integer = 0

        objDB = TipoDB("strConnInterfaz")

        ' strSQL is still Nothing here, and concatenating Nothing with a string gives just that
        ' string. The statement is therefore the condition text alone.
        strSQL = strSQL & _CreaCuentaCondicion(OpcionCuenta)

        If _EsTransaccion Then
            objDato = objDB.SeleccionaDB(strSQL, "DetalleSalidaImportacion", Comando)
        Else
            objDato = objDB.SeleccionaDB(strSQL, "DetalleSalidaImportacion")
        End If

        ' _Err and _ErrorStr always take the outcome of this query.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        If Not objDB.err Then

            objTabla = objDato.Tables(0)
            If objTabla.Rows.Count > 0 Then
                ' A NULL count becomes Nothing, which converts to 0 in the Integer. The Integer is
                ' widened to Double on return, so a count of 7 is returned as 7.0.
                nRegistros = IIf(objTabla.Rows(0).IsNull("nRegistros"), Nothing, objTabla.Rows(0).Item("nRegistros"))
            End If

        Else

            _Err = objDB.Err
            _ErrorStr = objDB.ErrorStr

        End If

        ' The DataSet and its table are disposed before returning, because only the number leaves
        ' this method.
        If Not objDato Is Nothing Then
            objDato.Dispose()
            objDato = Nothing
        End If

        If Not objTabla Is Nothing Then
            objTabla.Dispose()
            objTabla = Nothing
        End If

        Return nRegistros

    End Function
#End Region

#Region " Declaraciones de tipos de variables "

    ''' <summary>
    ''' Selects the counting query built by _CreaCuentaCondicion. The single member keys on
    ''' document, status and date.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorDocumentoEstado
    End Enum

    ''' <summary>
    ''' Chooses the row filter for _CreaCadenaEliminacion: status equal to
    ''' IDEstadoInterfazCondicion, or DateTime before FechaHora.
    ''' </summary>
    Public Enum TipoEliminacion
        CondicionEstadoInterfaz
        CondicionFecha
    End Enum

    ''' <summary>
    ''' Each member picks one UPDATE in _CreaCadenaModificacion. The members differ in which
    ''' properties they read, so set the matching properties before calling Modifica.
    ''' </summary>
    Public Enum TipoModificacion
        InicializaDocumentoDetalle
        InicializaEstadoIngreso
        InicializaCantidadImportada
        CancelaDoctoAntiguo
        CondicionEstadoInterfaz
        CondicionDoctoEdoIntFecha
    End Enum
#End Region

#Region " Declaraciones de llamadas a funciones y procedimientos "

    ''' <summary>
    ''' The public methods pass straight through to the private implementations, so transaction mode
    ''' and error reporting behave exactly as described there.
    ''' </summary>
    Public Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)
        _Elimina(TipoEliminacion)
    End Sub
    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    ''' <summary>
    ''' Returns the row count as a Double. Check _Err, because a failed query also returns 0.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
#End Region

End Class
