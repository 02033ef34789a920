' Maps one row of the DetalleTareaSurtido table onto this object's properties and builds each SQL
' statement for that table as concatenated text from those properties. Callers set the properties,
' then call a public wrapper such as Agrega, Modifica, Elimina, Selecciona or CuentaPorCondicion,
' which delegates to a private method; the option enums decide which statement a builder returns.
' Each executing method gets a gestor from TipoDB and runs the text through Comando when one was
' assigned. Otherwise reads can use Conexion, and anything else uses the gestor's own connection;
' Err and ErrorStr are copied back into the instance afterwards. Numeric zero and empty or Nothing
' strings stand for NULL when writing, and SeleccionaProceso turns NULL columns back into 0 or
' Nothing when loading. Reinicia clears the row values so one instance can be reused for several
' operations on the same transaction.
Imports System.Configuration

Public Class DetalleTareaSurtido_Class
    Inherits EntidadGenerica_Class

    'local copy
    Private _Comando As Object 'Comando, Transaccion y Conexion, se usara uno solo de estos
    ''' <summary>
    ''' Becomes True as soon as Comando is assigned, even when the assigned value is Nothing.
    ''' Nothing in this class sets it back to False, Reinicia included. From then on every insert,
    ''' update, delete, select and count passes Comando to the gestor, so an instance used inside a
    ''' transaction keeps using it until the instance is dropped.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _Conexion As Object
    ''' <summary>
    ''' Set by the Conexion setter and read only by the select and total methods, after the Comando
    ''' check. Inserts, updates, deletes and CuentaPorCondicion ignore it and use either Comando or
    ''' the gestor's default connection.
    ''' </summary>
    Private _ConConexion As Boolean = False

    'local variable(s) to hold property value(s)
    Private _IDTarea As String
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoMovimiento As Integer
    Private _IDEstadoTarea As Integer
    Private _IDProducto As String
    Private _IDEstadoCalidad As String
    Private _IDTipoContenedor As Integer
    Private _Lote As String
    Private _IDTipoLote As String
    Private _UnidadXCaja As Double
    Private _CajaXConjunto As Long
    Private _CantidadRequerida As Double
    Private _CantidadPresurtida As Double
    Private _CantidadSurtida As Double
    Private _IDUsuario As String
    Private _IDEquipo As Integer
    Private _IDDocumentoSalida As String
    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Long
    Private _IDOrdenPresurtido As String
    Private _SecuenciaCarga As Long
    Private _IDConjunto As String
    Private _PrioridadPasilloSurtido As Long
    Private _NumeroPaquete As Long
    Private _NumeroSubpaquete As Long
    Private _Peso As Double
    Private _Volumen As Double
    Private _IDUbicacionOrigen As Long
    Private _IDUbicacionDestino As Long
    Private _IDAnden As Integer
    Private _TiempoSurtido As Double
    Private _AsignaExistencias As String
    Private _SurtidoInterno As String
    Private _Fase As Int16
    Private _IDEstacion As Int32
    Private _AplicaSurtidoConsolidado As String
    Private _EtiquetaMaestra As String
    Private Enum TipoBusqueda
        IDTarea
        IDBodega
        IDCompania
        IDTipoMovimiento
        IDEstadoTarea
        IDProducto
        IDEstadoCalidad
        IDTipoContenedor
        Lote
        UnidadXCaja
        CajaXConjunto
        CantidadRequerida
        CantidadPresurtida
        CantidadSurtida
        IDUsuario
        IDEquipo
        IDDocumentoSalida
        IDEmbarque
        IDDetalleEmbarque
        IDOrdenPresurtido
        SecuenciaCarga
        IDConjunto
        PrioridadPasilloSurtido
        NumeroPaquete
        NumeroSubpaquete
        Peso
        Volumen
        IDUbicacionOrigen
        IDUbicacionDestino
        TiempoSurtido
        AsignaExistencias
    End Enum
    ''' <summary>
    ''' Each value selects one SELECT text in _CreaCadenaConsulta, and every current value has a
    ''' Case there. A new value needs its own Case, or the builder returns Nothing as its SQL text
    ''' and Selecciona(TipoConsulta) runs without a statement.
    ''' </summary>
    Public Enum TipoConsulta
        TareasDeEmbarque
        TareasParaEmpaque
        TareasConfirmarCancelacion
        DetalleTareasPorSurtir
        DetalleAndenesPorSurtir
        TareasEmbarqueSecuencia
        PorLlave
        DetalleTareasEnProcesoSurtido
        DetalleAndenesEnProcesoSurtido
        EstacionesEmbarqueSecuencia
        TareasEmbarqueSecEst
        EmbarqueConfirmarCancelacion
        TodoDeDetalleEmbarque
        AgrupaPaqueteTareas
        TareasSinPaqueteApartadasUsuarioEquipo
        DatosSurtidoTareasConPaqueteApartadasUsuarioEquipo
        TareasDePaqueteUsuarioEquipo
        DetalleEmbarqueSecuenciaPorLiberar
        UltimaSecuenciaEmbarqueLiberada
        EtiquetasDeEmbarqueAplicaCons
    End Enum
    ''' <summary>
    ''' Chooses the query text in _CreaCuentaCondicion. Every query it picks must name its single
    ''' result column nRegistros, because _CuentaPorCondicion reads only that column from the first
    ''' row. AgrupaTareasPorPalletParaUnaUbicacion keeps the same column name even though it returns
    ''' a summed quantity, not a row count.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaTareasPorSurtir
        CuentaAndenesPorSurtir
        CuentaTareasEnProcesoSurtido
        CuentaAndenesEnProcesoSurtido
        CuentaTareasConfirmaCancelacion
        CuentaDetalleTareaPorSurtirPorEmbarque
        CuentaTareasDeEtiqMtra
        CuentaDetalleTareaPorSurtirPorEmbarqueB
        AgrupaTareasPorPalletParaUnaUbicacion
    End Enum
    ''' <summary>
    ''' Picks the UPDATE built in _CreaCadenaModificacion. The first five values are appended after
    ''' the shared "UPDATE DetalleTareaSurtido SET" prefix. The others replace that prefix entirely
    ''' with text from a dedicated builder, so each of those builders must return a complete
    ''' statement.
    ''' </summary>
    Public Enum TipoModicacion
        UbicacionSurtir
        ConfirmaCancelacion
        LiberacionTareas
        TareasConfirmarCancelacion
        AgregaRequerida
        ReprocesaTareas
        ReprocesaTareasSinExi
        LiberaSecuenciaCarga
        AsignaEtiquetaMaestra
        AsignaPaqueteAgrupaPaqueteTareas
        DesApartaTareas
        LiberaTareasDePaqueteUsuarioEquipo
        TareaConjuntoCompletoPesarSurtidoCajas
        CancelaSurtido
    End Enum
    ''' <summary>
    ''' Selects the WHERE clause of the DELETE built by _CreaCadenaElimina. The parameterless
    ''' Elimina does not use this enum and deletes by IDTarea alone.
    ''' </summary>
    Public Enum TipoElimina
        TodoEmbarque
        CamionRemision
    End Enum
    ''' <summary>
    ''' Command object handed to EjecutaDB and SeleccionaDB so that statements join the caller's
    ''' transaction. Any assignment, including Nothing, switches the instance to that path for good;
    ''' the getter returns the object exactly as stored.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' When no Comando has been assigned, an assigned connection is used by the read methods only.
    ''' Writes and CuentaPorCondicion never look at it.
    ''' </summary>
    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(ByVal value As Object)
            _Conexion = value
            _ConConexion = True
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
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    Public Property IDTarea() As String
        Get
            Return _IDTarea
        End Get
        Set(ByVal Value As String)
            _IDTarea = Value
        End Set
    End Property

    Public Property IDTipoMovimiento() As Integer
        Get
            Return _IDTipoMovimiento
        End Get
        Set(ByVal Value As Integer)
            _IDTipoMovimiento = Value
        End Set
    End Property

    Public Property IDEstadoTarea() As Integer
        Get
            Return _IDEstadoTarea
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoTarea = Value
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

    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero is the "no value" marker for numeric properties like this one. The insert and update
    ''' builders write NULL when a numeric property equals Nothing, which VB treats as 0 for
    ''' numbers, and SeleccionaProceso turns a NULL column back into 0. A real value of 0 therefore
    ''' cannot be stored.
    ''' </summary>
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

    ''' <summary>
    ''' Rounded to nDECIMALES digits both when stored and when read, so values loaded from the
    ''' database and values computed by callers reach the SQL text already normalized. Math.Round
    ''' without a mode rounds halves to the nearest even digit. If nDECIMALES were 2, 3.14159 would
    ''' be kept as 3.14. The other Double properties (quantities, Peso, Volumen, TiempoSurtido)
    ''' follow the same pattern.
    ''' </summary>
    Public Property UnidadXCaja() As Double
        Get
            Return System.Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _UnidadXCaja = System.Math.Round(Value, nDECIMALES)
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

    Public Property CantidadPresurtida() As Double
        Get
            Return System.Math.Round(_CantidadPresurtida, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadPresurtida = System.Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property CantidadRequerida() As Double
        Get
            Return System.Math.Round(_CantidadRequerida, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadRequerida = System.Math.Round(Value, nDECIMALES)
        End Set
    End Property

    ''' <summary>
    ''' A surtida of exactly 0 is written as NULL by _Agrega and _Modifica, the same as a task that
    ''' was never picked. The queries in this class read the column back through ISNULL(…, 0) or
    ''' FtoCampoCantidad.
    ''' </summary>
    Public Property CantidadSurtida() As Double
        Get
            Return System.Math.Round(_CantidadSurtida, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadSurtida = System.Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Public Property IDEquipo() As Integer
        Get
            Return _IDEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDEquipo = Value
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
    Public Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal Value As String)
            _IDEmbarque = Value
        End Set
    End Property
    Public Property IDDetalleEmbarque() As Long
        Get
            Return _IDDetalleEmbarque
        End Get
        Set(ByVal Value As Long)
            _IDDetalleEmbarque = Value
        End Set
    End Property
    Public Property IDOrdenPresurtido() As String
        Get
            Return _IDOrdenPresurtido
        End Get
        Set(ByVal Value As String)
            _IDOrdenPresurtido = Value
        End Set
    End Property
    ''' <summary>
    ''' Several builders always splice this value into their filters, for example
    ''' LiberaSecuenciaCarga, AsignaEtiquetaMaestra and TareasParaEmpaque, where 0 becomes "= 0".
    ''' _TotalTareasEmbarque and _SeleccionaBuscaGeneral instead treat 0 as "no sequence filter".
    ''' </summary>
    Public Property SecuenciaCarga() As Long
        Get
            Return _SecuenciaCarga
        End Get
        Set(ByVal Value As Long)
            _SecuenciaCarga = Value
        End Set
    End Property
    Public Property IDConjunto() As String
        Get
            Return _IDConjunto
        End Get
        Set(ByVal Value As String)
            _IDConjunto = Value
        End Set
    End Property
    Public Property PrioridadPasilloSurtido() As Long
        Get
            Return _PrioridadPasilloSurtido
        End Get
        Set(ByVal Value As Long)
            _PrioridadPasilloSurtido = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the package number to stamp or to filter by. DesApartaTareas and
    ''' LiberaTareasDePaqueteUsuarioEquipo set the column to NULL in the database but leave this
    ''' property as it is.
    ''' </summary>
    Public Property NumeroPaquete() As Long
        Get
            Return _NumeroPaquete
        End Get
        Set(ByVal Value As Long)
            _NumeroPaquete = Value
        End Set
    End Property
    Public Property NumeroSubpaquete() As Long
        Get
            Return _NumeroSubpaquete
        End Get
        Set(ByVal Value As Long)
            _NumeroSubpaquete = Value
        End Set
    End Property
    Public Property Peso() As Double
        Get
            Return System.Math.Round(_Peso, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Peso = System.Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Public Property Volumen() As Double
        Get
            Return System.Math.Round(_Volumen, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Volumen = System.Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Public Property IDUbicacionOrigen() As Long
        Get
            Return _IDUbicacionOrigen
        End Get
        Set(ByVal Value As Long)
            _IDUbicacionOrigen = Value
        End Set
    End Property
    Public Property IDUbicacionDestino() As Long
        Get
            Return _IDUbicacionDestino
        End Get
        Set(ByVal Value As Long)
            _IDUbicacionDestino = Value
        End Set
    End Property
    Public Property IDAnden() As Integer
        Get
            Return _IDAnden
        End Get
        Set(ByVal Value As Integer)
            _IDAnden = Value
        End Set
    End Property
    Public Property TiempoSurtido() As Double
        Get
            Return System.Math.Round(_TiempoSurtido, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _TiempoSurtido = System.Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Public Property AsignaExistencias() As String
        Get
            Return _AsignaExistencias
        End Get
        Set(ByVal Value As String)
            _AsignaExistencias = Value
        End Set
    End Property
    Public Property SurtidoInterno() As String
        Get
            Return _SurtidoInterno
        End Get
        Set(ByVal Value As String)
            _SurtidoInterno = Value
        End Set
    End Property
    Public Property Fase() As Int16
        Get
            Return _Fase
        End Get
        Set(ByVal Value As Int16)
            _Fase = Value
        End Set
    End Property
    ''' <summary>
    ''' Not persisted: no insert, update or selected column list includes it. It only filters the
    ''' station queries, where 0 means "no station filter" in TareasDeEmbarque. Reinicia does not
    ''' clear it.
    ''' </summary>
    Public Property IDEstacion() As Int32
        Get
            Return _IDEstacion
        End Get
        Set(ByVal Value As Int32)
            _IDEstacion = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other optional strings, _Agrega and _Modifica always write this one as a quoted
    ''' literal. Nothing is therefore stored as an empty string rather than NULL, while
    ''' SeleccionaProceso loads a NULL column back as Nothing.
    ''' </summary>
    Public Property AplicaSurtidoConsolidado() As String
        Get
            Return _AplicaSurtidoConsolidado
        End Get
        Set(ByVal Value As String)
            _AplicaSurtidoConsolidado = Value
        End Set
    End Property
    Public Property EtiquetaMaestra() As String
        Get
            Return _EtiquetaMaestra
        End Get
        Set(ByVal Value As String)
            _EtiquetaMaestra = Value
        End Set
    End Property

    ''' <summary>
    ''' Prepares text for a single-quoted SQL literal by doubling each apostrophe, so caja 'A'
    ''' becomes caja ''A'' and the quote cannot end the literal early. Nothing is returned
    ''' unchanged; once concatenated between quotes it produces '' (an empty literal), not NULL.
    ''' Every string property goes through this before it is spliced into a statement.
    ''' </summary>
    Private Function _TextoSQL(ByVal Valor As String) As String
        If Valor Is Nothing Then Return Valor
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds one INSERT naming all 37 columns in a fixed order, with a VALUES list in the same
    ''' order. Adding a column means editing both lists at the same position. Note that
    ''' CantidadRequerida comes before CantidadPresurtida in both lists.
    ''' </summary>
    Private Sub _Agrega()
        Dim GestorDB = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO DetalleTareaSurtido("
        strSQL = strSQL & " IDTarea,IDBodega,IDCompania,IDTipoMovimiento,IDEstadoTarea,"

        strSQL = strSQL & " IDProducto,IDEstadoCalidad,IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja,"

        strSQL = strSQL & " CajaXConjunto,CantidadRequerida,CantidadPresurtida,"

        strSQL = strSQL & " CantidadSurtida,IDUsuario,IDEquipo,IDDocumentoSalida,"

        strSQL = strSQL & " IDEmbarque,IDDetalleEmbarque,IDOrdenPresurtido,SecuenciaCarga,"

        strSQL = strSQL & " IDConjunto,PrioridadPasilloSurtido,NumeroPaquete,NumeroSubpaquete,Peso, Volumen,"

        strSQL = strSQL & " IDUbicacionOrigen, IDUbicacionDestino, IDAnden,"

        strSQL = strSQL & " TiempoSurtido,AsignaExistencias,SurtidoInterno,Fase,"

        strSQL = strSQL & " AplicaSurtidoConsolidado,EtiquetaMaestra)"

        ' IDTarea, the four numeric keys and IDProducto are always written, with no NULL
        ' substitution; a zero IDBodega is stored as 0.
        strSQL = strSQL & " VALUES ('" & _TextoSQL(IDTarea) & "',"
        strSQL = strSQL & IDBodega.ToString & ","
        strSQL = strSQL & IDCompania.ToString & ","
        strSQL = strSQL & IDTipoMovimiento.ToString & ","
        strSQL = strSQL & IDEstadoTarea.ToString & ",'"
        strSQL = strSQL & _TextoSQL(IDProducto) & "',"
        ' Each optional value from here goes through IIf. A string equal to Nothing, which in VB
        ' also matches an empty string, or a number equal to 0 becomes the bare word NULL;
        ' anything else becomes its literal. For example, Lote "" gives NULL and Lote "L1" gives
        ' 'L1'. IIf evaluates both branches every time, so the formatted value is always computed
        ' even when NULL is chosen.
        strSQL = strSQL & IIf(IDEstadoCalidad = Nothing, "NULL", "'" & _TextoSQL(IDEstadoCalidad) & "'") & ","
        strSQL = strSQL & IIf(IDTipoContenedor = Nothing, "NULL", IDTipoContenedor.ToString) & ","
        strSQL = strSQL & IIf(Lote = Nothing, "NULL", "'" & _TextoSQL(Lote) & "'") & ","
        strSQL = strSQL & IIf(IDTipoLote = Nothing, "NULL", "'" & _TextoSQL(IDTipoLote) & "'") & ","
        strSQL = strSQL & IIf(UnidadXCaja = Nothing, "NULL", UnidadXCaja.ToString) & ","
        strSQL = strSQL & IIf(CajaXConjunto = Nothing, "NULL", CajaXConjunto.ToString) & ","
        strSQL = strSQL & IIf(CantidadRequerida = Nothing, "NULL", CantidadRequerida.ToString) & ","
        strSQL = strSQL & IIf(CantidadPresurtida = Nothing, "NULL", CantidadPresurtida.ToString) & ","
        strSQL = strSQL & IIf(CantidadSurtida = Nothing, "NULL", CantidadSurtida.ToString) & ","
        strSQL = strSQL & IIf(IDUsuario = Nothing, "NULL", "'" & _TextoSQL(IDUsuario) & "'") & ","
        strSQL = strSQL & IIf(IDEquipo = Nothing, "NULL", IDEquipo.ToString) & ","
        strSQL = strSQL & IIf(IDDocumentoSalida = Nothing, "NULL", "'" & _TextoSQL(IDDocumentoSalida) & "'") & ","
        strSQL = strSQL & IIf(IDEmbarque = Nothing, "NULL", "'" & _TextoSQL(IDEmbarque) & "'") & ","
        strSQL = strSQL & IIf(IDDetalleEmbarque = Nothing, "NULL", IDDetalleEmbarque.ToString) & ","
        strSQL = strSQL & IIf(IDOrdenPresurtido = Nothing, "NULL", "'" & _TextoSQL(IDOrdenPresurtido) & "'") & ","
        strSQL = strSQL & IIf(SecuenciaCarga = Nothing, "NULL", SecuenciaCarga.ToString) & ","
        strSQL = strSQL & IIf(IDConjunto = Nothing, "NULL", "'" & _TextoSQL(IDConjunto) & "'") & ","
        strSQL = strSQL & IIf(PrioridadPasilloSurtido = Nothing, "NULL", PrioridadPasilloSurtido.ToString) & ","
        strSQL = strSQL & IIf(NumeroPaquete = Nothing, "NULL", NumeroPaquete.ToString) & ","
        strSQL = strSQL & IIf(NumeroSubpaquete = Nothing, "NULL", NumeroSubpaquete.ToString) & ","
        strSQL = strSQL & IIf(Peso = Nothing, "NULL", "'" & Peso.ToString & "'") & ","
        strSQL = strSQL & IIf(Volumen = Nothing, "NULL", Volumen.ToString) & ","
        strSQL = strSQL & IIf(IDUbicacionOrigen = Nothing, "NULL", IDUbicacionOrigen.ToString) & ","
        strSQL = strSQL & IIf(IDUbicacionDestino = Nothing, "NULL", IDUbicacionDestino.ToString) & ","
        strSQL = strSQL & IIf(IDAnden = Nothing, "NULL", IDAnden.ToString) & ","
        strSQL = strSQL & IIf(TiempoSurtido = Nothing, "NULL", TiempoSurtido.ToString) & ","
        strSQL = strSQL & IIf(AsignaExistencias = Nothing, "NULL", "'" & _TextoSQL(AsignaExistencias) & "'") & ","
        strSQL = strSQL & IIf(SurtidoInterno = Nothing, "NULL", "'" & _TextoSQL(SurtidoInterno) & "'") & ","
        ' The literal ends with ,' because AplicaSurtidoConsolidado, which follows, is always
        ' quoted. If it is Nothing, the text becomes ,'' and an empty string is stored.
        strSQL = strSQL & IIf(Fase = Nothing, "NULL", Fase.ToString) & ",'"
        strSQL = strSQL & _TextoSQL(AplicaSurtidoConsolidado) & "',"
        strSQL = strSQL & IIf(EtiquetaMaestra = Nothing, "NULL", "'" & _TextoSQL(EtiquetaMaestra) & "'") & ")"
        ' With a Comando the INSERT runs inside the caller's transaction; otherwise the gestor
        ' uses its own connection. Err and ErrorStr are copied on both paths, so the caller checks
        ' Err after Agrega to learn whether the row was written.
        If _EsTransaccion = True Then
            GestorDB.EjecutaDB(strSQL, Comando)
        Else
            GestorDB.EjecutaDB(strSQL)
        End If

        _Err = GestorDB.Err
        _ErrorStr = GestorDB.ErrorStr
        GestorDB = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the single task named by IDTarea. If IDTarea is Nothing, the condition becomes
    ''' IDTarea = '' and only rows with an empty key are affected.
    ''' </summary>
    Private Sub _Elimina()
        Dim GestorDB = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "DELETE FROM DetalleTareaSurtido"
        strSQL = strSQL & " WHERE IDTarea = '" & _TextoSQL(IDTarea) & "'"

        If _EsTransaccion = True Then
            GestorDB.EjecutaDB(strSQL, Comando)
        Else
            GestorDB.EjecutaDB(strSQL)
        End If

        _Err = GestorDB.Err
        _ErrorStr = GestorDB.ErrorStr
        GestorDB = Nothing
    End Sub
    Private Function _CreaCadenaElimina(ByVal TipoEliminacion As TipoElimina) As Object
        Dim strSQL As String = "DELETE FROM DetalleTareaSurtido"

        Select Case TipoEliminacion
            Case TipoElimina.TodoEmbarque
                strSQL = strSQL & " WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'"
                strSQL = strSQL & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
            Case TipoElimina.CamionRemision
                strSQL = strSQL & " WHERE IDTarea ='" & _TextoSQL(IDTarea) & "'"
                strSQL = strSQL & " AND IDEstadoTarea in (7,8,9) "
        End Select

        Return strSQL
    End Function
    ''' <summary>
    ''' Follows the same execution and error-copy path as the parameterless overload, with the WHERE
    ''' clause chosen by TipoEliminacion.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoElimina)
        Dim GestorDB = TipoDB("strConnSQL")
        Dim strSQL As String = _CreaCadenaElimina(TipoEliminacion)

        If _EsTransaccion = True Then
            GestorDB.EjecutaDB(strSQL, Comando)
        Else
            GestorDB.EjecutaDB(strSQL)
        End If

        _Err = GestorDB.Err
        _ErrorStr = GestorDB.ErrorStr
        GestorDB = Nothing
    End Sub

    ''' <summary>
    ''' Rewrites every non-key column of the row matching IDTarea, using the same NULL rules as
    ''' _Agrega. Any property left unset is written as NULL, so load the row with SeleccionaProceso
    ''' first when only some fields should change. Otherwise untouched columns are wiped.
    ''' </summary>
    Private Sub _Modifica()
        Dim GestorDB = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE DetalleTareaSurtido SET "
        strSQL = strSQL & " IDBodega = " & IDBodega.ToString & ","
        strSQL = strSQL & " IDCompania = " & IDCompania.ToString & ","
        strSQL = strSQL & " IDTipoMovimiento = " & IDTipoMovimiento.ToString & ","
        strSQL = strSQL & " IDEstadoTarea = " & IDEstadoTarea.ToString & ","
        strSQL = strSQL & " IDProducto = '" & _TextoSQL(IDProducto) & "',"

        strSQL = strSQL & " IDEstadoCalidad = " & IIf(IDEstadoCalidad = Nothing, "NULL", "'" & _TextoSQL(IDEstadoCalidad) & "'") & ","
        strSQL = strSQL & " IDTipoContenedor = " & IIf(IDTipoContenedor = Nothing, "NULL", IDTipoContenedor.ToString) & ","
        strSQL = strSQL & " Lote = " & IIf(Lote = Nothing, "NULL", "'" & _TextoSQL(Lote) & "'") & ","
        strSQL = strSQL & " IDTipoLote = " & IIf(IDTipoLote = Nothing, "NULL", "'" & _TextoSQL(IDTipoLote) & "'") & ","
        strSQL = strSQL & " UnidadXCaja = " & IIf(UnidadXCaja = Nothing, "NULL", UnidadXCaja.ToString) & ","
        strSQL = strSQL & " CajaXConjunto = " & IIf(CajaXConjunto = Nothing, "NULL", CajaXConjunto.ToString) & ","
        strSQL = strSQL & " CantidadRequerida = " & IIf(CantidadRequerida = Nothing, "NULL", CantidadRequerida.ToString) & ","
        strSQL = strSQL & " CantidadPresurtida = " & IIf(CantidadPresurtida = Nothing, "NULL", CantidadPresurtida.ToString) & ","
        strSQL = strSQL & " CantidadSurtida = " & IIf(CantidadSurtida = Nothing, "NULL", CantidadSurtida.ToString) & ","
        strSQL = strSQL & " IDUsuario = " & IIf(IDUsuario = Nothing, "NULL", "'" & _TextoSQL(IDUsuario) & "'") & ","
        strSQL = strSQL & " IDEquipo = " & IIf(IDEquipo = Nothing, "NULL", IDEquipo.ToString) & ","
        strSQL = strSQL & " IDDocumentoSalida = " & IIf(IDDocumentoSalida = Nothing, "NULL", "'" & _TextoSQL(IDDocumentoSalida) & "'") & ","
        strSQL = strSQL & " IDEmbarque = " & IIf(IDEmbarque = Nothing, "NULL", "'" & _TextoSQL(IDEmbarque) & "'") & ","
        strSQL = strSQL & " IDDetalleEmbarque = " & IIf(IDDetalleEmbarque = Nothing, "NULL", IDDetalleEmbarque.ToString) & ","
        strSQL = strSQL & " IDOrdenPresurtido = " & IIf(IDOrdenPresurtido = Nothing, "NULL", "'" & _TextoSQL(IDOrdenPresurtido) & "'") & ","
        strSQL = strSQL & " SecuenciaCarga = " & IIf(SecuenciaCarga = Nothing, "NULL", SecuenciaCarga.ToString) & ","
        strSQL = strSQL & " IDConjunto = " & IIf(IDConjunto = Nothing, "NULL", "'" & _TextoSQL(IDConjunto) & "'") & ","
        strSQL = strSQL & " PrioridadPasilloSurtido = " & IIf(PrioridadPasilloSurtido = Nothing, "NULL", PrioridadPasilloSurtido.ToString) & ","
        strSQL = strSQL & " NumeroPaquete = " & IIf(NumeroPaquete = Nothing, "NULL", NumeroPaquete.ToString) & ","
        strSQL = strSQL & " NumeroSubpaquete = " & IIf(NumeroSubpaquete = Nothing, "NULL", NumeroSubpaquete.ToString) & ","
        strSQL = strSQL & " Peso = " & IIf(Peso = Nothing, "NULL", Peso.ToString) & ","
        strSQL = strSQL & " Volumen = " & IIf(Volumen = Nothing, "NULL", Volumen.ToString) & ","
        strSQL = strSQL & " IDUbicacionOrigen = " & IIf(IDUbicacionOrigen = Nothing, "NULL", IDUbicacionOrigen.ToString) & ","
        strSQL = strSQL & " IDUbicacionDestino = " & IIf(IDUbicacionDestino = Nothing, "NULL", IDUbicacionDestino.ToString) & ","
        strSQL = strSQL & " IDAnden = " & IIf(IDAnden = Nothing, "NULL", IDAnden.ToString) & ","
        strSQL = strSQL & " TiempoSurtido = " & IIf(TiempoSurtido = Nothing, "NULL", TiempoSurtido.ToString) & ","
        strSQL = strSQL & " AsignaExistencias = " & IIf(AsignaExistencias = Nothing, "NULL", "'" & _TextoSQL(AsignaExistencias) & "'") & ","
        strSQL = strSQL & " SurtidoInterno = " & IIf(SurtidoInterno = Nothing, "NULL", "'" & _TextoSQL(SurtidoInterno) & "'") & ","
        strSQL = strSQL & " Fase = " & IIf(Fase = Nothing, "NULL", Fase.ToString) & ","
        strSQL = strSQL & " AplicaSurtidoConsolidado = '" & _TextoSQL(AplicaSurtidoConsolidado) & "',"
        strSQL = strSQL & " EtiquetaMaestra = " & IIf(EtiquetaMaestra = Nothing, "NULL", "'" & _TextoSQL(EtiquetaMaestra) & "'")
        ' IDTarea is never updated; it only selects the row. An IDTarea of Nothing matches only
        ' rows whose key is the empty string.
        strSQL = strSQL & " WHERE IDTarea = '" & _TextoSQL(IDTarea) & "'"

        If _EsTransaccion = True Then
            GestorDB.EjecutaDB(strSQL, Comando)
        Else
            GestorDB.EjecutaDB(strSQL)
        End If

        _Err = GestorDB.Err
        _ErrorStr = GestorDB.ErrorStr
        GestorDB = Nothing
    End Sub
    ''' <summary>
    ''' Builds a T-SQL UPDATE … FROM that returns tasks to state 1 and clears IDUsuario and
    ''' IDEquipo. Read from the inside out, it finds Conjunto rows that have a location and no
    ''' ConjuntoTarea of a type other than 5. It then finds the PasilloSurtido entries whose
    ''' company, product, warehouse and location hold such a Conjunto, and the movement-2 or
    ''' movement-3 tasks in state 4 for those products. Of those tasks, it keeps the ones whose
    ''' IDUbicacionOrigen is not a PasilloSurtido location of their product. Example: a state-4 task
    ''' for product A taken from location 50, where A's pasillo locations are 10 and 20 and location
    ''' 10 holds a free Conjunto, is reset.
    ''' </summary>
    Private Function _CreaCadenaReprocesaTareas() As String
        Dim strSQL As String
        ' The dialect comes from the first value of the strDB appSetting. If the key is missing,
        ' GetValues returns Nothing and the GetValue(0) call throws before any SQL is built.
        Dim strDB As String = CStr(ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))

        Select Case strDB
            Case "SQL"
                strSQL = "Update DetalleTareaSurtido Set IDEstadoTarea = 1,IDUsuario = NULL, IDEquipo=null"
                strSQL = strSQL & " From "
                strSQL = strSQL & " DetalleTareaSurtido Inner Join ("
                strSQL = strSQL & " Select"
                strSQL = strSQL & " Tareas.IDTarea"
                strSQL = strSQL & " From "
                strSQL = strSQL & " (Select "
                strSQL = strSQL & " Distinct DetalleTareasurtido.IDTarea, DetalleTareasurtido.IDEstadoTarea, DetalleTareasurtido.IDTipoMovimiento,"
                strSQL = strSQL & " DetalleTareasurtido.IDProducto, DetalleTareasurtido.IDBodega, DetalleTareasurtido.IDCompania,"
                strSQL = strSQL & " DetalleTareasurtido.IDUbicacionOrigen, DetalleTareasurtido.IDUbicacionDestino"
                strSQL = strSQL & " From "
                strSQL = strSQL & " DetalleTareasurtido Inner Join ("
                strSQL = strSQL & " Select "
                strSQL = strSQL & " Distinct PasilloSurtido.IDCompania, PasilloSurtido.IDProducto, PasilloSurtido.IDBodega"
                strSQL = strSQL & " From "
                strSQL = strSQL & " PasilloSurtido Inner Join ("
                strSQL = strSQL & " Select "
                strSQL = strSQL & " Distinct Conjunto.IDCompania, Conjunto.IDProducto, Conjunto.IDBodega, Conjunto.IDUbicacion"
                strSQL = strSQL & " From "
                ' The LEFT JOIN followed by "ConjuntoTarea.IDConjunto is Null" keeps only Conjunto
                ' rows that have no linked ConjuntoTarea of a type other than 5. Conjuntos linked
                ' only to type-5 tasks still count as free.
                strSQL = strSQL & " Conjunto left join (Select IDConjunto from ConjuntoTarea where IDTipoTarea <> 5) ConjuntoTarea on Conjunto.IDConjunto = ConjuntoTarea.IDConjunto "
                strSQL = strSQL & " Where"
                strSQL = strSQL & " Conjunto.IDUbicacion is not Null and"
                strSQL = strSQL & " ConjuntoTarea.IDConjunto is Null) Conjunto on PasilloSurtido.IDCompania = Conjunto.IDCompania and"
                strSQL = strSQL & " PasilloSurtido.IDProducto = Conjunto.IDProducto and"
                strSQL = strSQL & " PasilloSurtido.IDBodega = Conjunto.IDBodega and "
                strSQL = strSQL & " PasilloSurtido.IDUbicacion = Conjunto.IDUbicacion) PasilloSurtido"
                strSQL = strSQL & " On DetalleTareasurtido.IDCompania = PasilloSurtido.IDCompania and"
                strSQL = strSQL & " DetalleTareasurtido.IDProducto = PasilloSurtido.IDProducto and "
                strSQL = strSQL & " DetalleTareasurtido.IDBodega = PasilloSurtido.IDBodega"
                strSQL = strSQL & " Where"
                strSQL = strSQL & " DetalleTareasurtido.idtipomovimiento in (2,3) and "
                ' The outer LEFT JOIN back to PasilloSurtido, filtered on a NULL product, keeps
                ' the tasks whose current origin has no PasilloSurtido row for their product.
                strSQL = strSQL & " DetalleTareasurtido.idestadotarea = 4) Tareas left Join "
                strSQL = strSQL & " PasilloSurtido on Tareas.IDCompania = PasilloSurtido.IDCompania and "
                strSQL = strSQL & " Tareas.IDProducto = PasilloSurtido.IDProducto and"
                strSQL = strSQL & " Tareas.IDBodega = PasilloSurtido.IDBodega and "
                strSQL = strSQL & " Tareas.IDUbicacionOrigen = PasilloSurtido.IDUbicacion"
                strSQL = strSQL & " Where"
                strSQL = strSQL & " PasilloSurtido.IDProducto is Null) Tareas On DetalleTareaSurtido.IDTarea = Tareas.IDTarea"

            Case "ORA"
            Case "DB2"

        End Select
        Return strSQL
    End Function

    ''' <summary>
    ''' Returns a state-4 task of any movement type to state 1 when no free Conjunto sits at its
    ''' IDUbicacionOrigen with the same warehouse, company, product and quality state. A free
    ''' Conjunto has a location and no ConjuntoTarea of a type other than 5. Unlike ReprocesaTareas,
    ''' IDUsuario and IDEquipo are kept. The LEFT JOIN plus "Con.IDProducto IS NULL" keeps only the
    ''' unmatched tasks, so a task with a NULL IDEstadoCalidad never satisfies the equality and is
    ''' always reset.
    ''' </summary>
    Private Function _CreaCadenaReprocesaTareasSinExi() As String
        Dim strSQL As String
        Dim strDB As String = CStr(ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))

        Select Case strDB
            Case "SQL"
                strSQL = "UPDATE DetalleTareaSurtido"
                strSQL = strSQL & " SET IDEstadoTarea = 1"
                strSQL = strSQL & " FROM DetalleTareaSurtido DTS"
                strSQL = strSQL & " LEFT JOIN (SELECT C.IDBodega, C.IDUbicacion, C.IDCompania,"
                strSQL = strSQL & "                   C.IDProducto, C.IDEstadoCalidad"
                strSQL = strSQL & "            FROM Conjunto AS C LEFT OUTER JOIN"
                strSQL = strSQL & "            ConjuntoTarea AS CT ON C.IDConjunto = CT.IDConjunto "
                strSQL = strSQL & "            AND CT.IDTipoTarea <> 5"
                strSQL = strSQL & "            WHERE C.IDUbicacion IS NOT NULL AND CT.IDConjunto IS NULL) AS Con"
                strSQL = strSQL & " ON DTS.IDBodega = Con.IDBodega"
                strSQL = strSQL & " AND DTS.IDUbicacionOrigen = Con.IDUbicacion"
                strSQL = strSQL & " AND DTS.IDCompania = Con.IDCompania"
                strSQL = strSQL & " AND DTS.IDProducto = Con.IDProducto"
                strSQL = strSQL & " AND DTS.IDEstadoCalidad = Con.IDEstadoCalidad"
                strSQL = strSQL & " WHERE DTS.IDEstadoTarea = 4"
                strSQL = strSQL & " AND Con.IDProducto IS NULL"

            Case "ORA"
            Case "DB2"
        End Select
        Return strSQL
    End Function
    ''' <summary>
    ''' Moves the rows of one load sequence from state 14 to 1; rows of the same sequence in other
    ''' states are untouched. It pairs with DetalleEmbarqueSecuenciaPorLiberar, which reports the
    ''' lowest sequence still in state 14 for each shipment detail.
    ''' </summary>
    Private Function _CreaCadenaModLiberaSecuenciaCarga() As String
        Dim strSQL As String
        strSQL = "UPDATE DetalleTareaSurtido SET IDEstadoTarea = 1" & _
                 " WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'" & _
                 " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString & _
                 " AND SecuenciaCarga = " & SecuenciaCarga.ToString & _
                 " AND IDEstadoTarea = 14 "
        Return strSQL
    End Function
    ''' <summary>
    ''' Stamps EtiquetaMaestra on every row of one shipment detail and load sequence, whatever their
    ''' state. EtiquetasDeEmbarqueAplicaCons and CuentaTareasDeEtiqMtra read the value back later. A
    ''' Nothing label is written as an empty string, not NULL.
    ''' </summary>
    Private Function _CreaCadenaModAsignaEtiquetaMaestra() As String
        Dim strSQL As String
        strSQL = "UPDATE DetalleTareaSurtido SET EtiquetaMaestra = '" & _TextoSQL(EtiquetaMaestra) & "'" & _
                 " WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'" & _
                 " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString & _
                 " AND SecuenciaCarga = " & SecuenciaCarga.ToString
        Return strSQL
    End Function
    ''' <summary>
    ''' Writes NumeroPaquete onto every state-5 row, other than movement type 1, held by one
    ''' IDUsuario and IDEquipo whose grouping columns equal the properties. Those columns are the
    ''' same ones AgrupaPaqueteTareas groups by, so copying one of its result rows into the
    ''' properties, plus a package number, targets exactly that group.
    ''' </summary>
    Private Function _CreaCadenaModAsignaPaqueteAgrupaPaqueteTareas() As String
        Dim strSQL As String

        strSQL = "UPDATE DetalleTareaSurtido SET NumeroPaquete = " & NumeroPaquete.ToString
        strSQL = strSQL & " WHERE IDTipoMovimiento <> 1"
        strSQL = strSQL & " AND IDEstadoTarea = 5"
        strSQL = strSQL & " AND IDUsuario ='" & _TextoSQL(IDUsuario) & "'"
        strSQL = strSQL & " AND IDEquipo = " & IDEquipo.ToString
        strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDCompania =" & IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & _TextoSQL(IDProducto) & "'"
        strSQL = strSQL & " AND IDTipoMovimiento = " & IDTipoMovimiento.ToString
        ' IDEstadoCalidad, AsignaExistencias and SurtidoInterno are always compared with =. A
        ' Nothing property therefore becomes = '', and rows holding NULL in those columns are not
        ' matched.
        strSQL = strSQL & " AND IDEstadoCalidad = '" & _TextoSQL(IDEstadoCalidad) & "'"

        ' For the five nullable grouping columns, a Nothing or zero property becomes IS NULL,
        ' because = NULL would match nothing. A DBNull value from an AgrupaPaqueteTareas row,
        ' loaded as Nothing or 0, thus still finds its group. Example: IDTipoContenedor 0 gives
        ' "IS NULL" and 3 gives "= 3".
        If IDTipoContenedor <> Nothing Then
            strSQL = strSQL & " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        Else
            strSQL = strSQL & " AND IDTipoContenedor IS NULL"
        End If

        If IDTipoLote <> Nothing Then
            strSQL = strSQL & " AND IDTipoLote = '" & _TextoSQL(IDTipoLote) & "'"
        Else
            strSQL = strSQL & " AND IDTipoLote IS NULL"
        End If

        If Lote <> Nothing Then
            strSQL = strSQL & " AND Lote = '" & _TextoSQL(Lote) & "'"
        Else
            strSQL = strSQL & " AND Lote IS NULL"
        End If

        If UnidadXCaja <> Nothing Then
            strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString
        Else
            strSQL = strSQL & " AND UnidadXCaja IS NULL"
        End If

        If CajaXConjunto <> Nothing Then
            strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
        Else
            strSQL = strSQL & " AND CajaXConjunto IS NULL"
        End If


        strSQL = strSQL & " AND AsignaExistencias = '" & _TextoSQL(AsignaExistencias) & "'"
        strSQL = strSQL & " AND SurtidoInterno = '" & _TextoSQL(SurtidoInterno) & "'"


        Return strSQL
    End Function
    ''' <summary>
    ''' Releases every state-5 row held by one IDUsuario and IDEquipo back to state 4, clearing
    ''' user, equipment and package number across all packages at once.
    ''' </summary>
    Private Function _CreaCadenaModDesApartaTareas() As String
        Dim strSQL As String
        strSQL = "UPDATE DetalleTareaSurtido SET IDEstadoTarea = 4," & _
                 " IDUsuario = NULL," & _
                 " IDEquipo = NULL," & _
                 " NumeroPaquete = NULL" & _
                 " WHERE IDEstadoTarea = 5" & _
                 " AND IDUsuario = '" & _TextoSQL(IDUsuario) & "'" & _
                 " AND IDEquipo = " & IDEquipo.ToString

        Return strSQL
    End Function

    ''' <summary>
    ''' Works like DesApartaTareas but only on one NumeroPaquete. The target state comes from the
    ''' IDEstadoTarea property, so the caller must set it first; an unset property writes state 0.
    ''' </summary>
    Private Function _CreaCadenaModLiberaTareasDePaqueteUsuarioEquipo() As String
        Dim strSQL As String
        strSQL = "UPDATE DetalleTareaSurtido SET IDEstadoTarea = " & IDEstadoTarea.ToString & "," & _
                 " IDUsuario = NULL," & _
                 " IDEquipo = NULL," & _
                 " NumeroPaquete = NULL" & _
                 " WHERE IDEstadoTarea = 5" & _
                 " AND IDUsuario = '" & _TextoSQL(IDUsuario) & "'" & _
                 " AND IDEquipo = " & IDEquipo.ToString & _
                 " AND NumeroPaquete = " & NumeroPaquete.ToString

        Return strSQL
    End Function

    ''' <summary>
    ''' Switches movement type 1 to 2 for the shipment detail's rows whose company and product are
    ''' marked Pesar = 'SI' and SurtidoConCajas = 'SI' in CriterioSurtido. The pair is compared as
    ''' one string built with STR(IDCompania) + IDProducto on both sides. STR pads the number to a
    ''' fixed width, so company 7 with product A1 gives the same padded text on each side.
    ''' </summary>
    Private Function _CreaCadenaTareaConjuntoCompletoPesarSurtidoCajas() As String
        Dim strSQL As String
        strSQL = "UPDATE DetalleTareaSurtido SET IDTipoMovimiento = 2" & _
                 " WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'" & _
                 " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString & _
                 " AND IDTipoMovimiento = 1" & _
                 " AND STR(IDCompania) + IDProducto IN (SELECT STR(IDCompania) + IDProducto" & _
                 " FROM CriterioSurtido" & _
                 " WHERE Pesar = 'SI'" & _
                 " AND SurtidoConCajas = 'SI')"

        Return strSQL
    End Function

    ''' <summary>
    ''' Marks state 13 on every row of the shipment detail whose state is 6 or lower and leaves rows
    ''' already in 7 or above alone. Example: rows in states 4, 5 and 8 end as 13, 13 and 8.
    ''' </summary>
    Private Function _CreaCadenaCancelaSurtido() As String
        Dim strSQL As String
        strSQL = "UPDATE DetalleTareaSurtido SET IDEstadoTarea = 13" & _
                 " WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'" & _
                 " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString & _
                 " AND IDEstadoTarea <= 6"
        Return strSQL
    End Function

    Private Function _CreaCadenaModificacion(ByVal TipoModicacion As TipoModicacion) As String
        Dim strSQL As String
        Dim strDB As String = CStr(ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))

        strSQL = "UPDATE DetalleTareaSurtido SET"
        Select Case TipoModicacion
            ' Reassigns the origin location and Conjunto of one task selected by IDTarea; the
            ' other columns are not touched.
            Case TipoModicacion.UbicacionSurtir
                strSQL = strSQL & " IDUbicacionOrigen = " & IDUbicacionOrigen.ToString & ","
                strSQL = strSQL & " IDConjunto = '" & _TextoSQL(IDConjunto) & "'"
                strSQL = strSQL & " WHERE IDTarea = '" & _TextoSQL(IDTarea) & "'"
            ' Promotes only state-10 rows of one shipment detail to state 11.
            Case TipoModicacion.ConfirmaCancelacion
                strSQL = strSQL & " IDEstadoTarea = 11 "
                strSQL = strSQL & " WHERE IDEstadoTarea = 10"
                strSQL = strSQL & " AND  IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'"
                strSQL = strSQL & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
            ' Sends state-4 tasks of one product at one origin location, in a given warehouse and
            ' company, back to state 1 and clears IDUbicacionOrigen. From then on,
            ' TareasDeEmbarque lists those rows in its second half, with NULL location columns.
            Case TipoModicacion.LiberacionTareas
                strSQL = strSQL & " IDEstadoTarea = 1, "
                strSQL = strSQL & " IDUbicacionOrigen = NULL"
                strSQL = strSQL & " WHERE IDEstadoTarea = 4"
                strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
                strSQL = strSQL & " AND IDUbicacionOrigen = " & IDUbicacionOrigen.ToString
                strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
                strSQL = strSQL & " AND IDProducto = '" & _TextoSQL(IDProducto) & "'"
            ' Promotes state-10 rows to 11 when either their own picked quantity fell short, or
            ' another row of the same shipment detail is in state 7 or 8. Example: a state-10 row
            ' with 3 picked of 5 required qualifies. A state-10 row with NULL picked qualifies
            ' only through the second test. A row in state 9 never changes.
            Case TipoModicacion.TareasConfirmarCancelacion
                strSQL = strSQL & " IDEstadoTarea = 11 "
                strSQL = strSQL & " WHERE ((CantidadSurtida IS NOT NULL"
                strSQL = strSQL & " AND CantidadSurtida < CantidadRequerida)"

                ' Each dialect compares the shipment pair in its own way. SQL Server concatenates
                ' IDEmbarque with STR(IDDetalleEmbarque); Oracle uses a row-value IN over both
                ' columns; DB2 uses CONCAT with CHAR.
                Select Case strDB
                    Case "SQL"
                        strSQL = strSQL & " OR ((IDEmbarque + str(IDDetalleEmbarque)) IN (SELECT (IDEmbarque + str(IDDetalleEmbarque))"
                    Case "ORA"
                        strSQL = strSQL & " OR ((IDEmbarque,IDDetalleEmbarque) IN (SELECT IDEmbarque,IDDetalleEmbarque"
                    Case "DB2"
                        strSQL = strSQL & " OR ((IDEmbarque CONCAT CHAR(IDDetalleEmbarque)) IN (SELECT (IDEmbarque CONCAT CHAR(IDDetalleEmbarque))"
                End Select

                strSQL = strSQL & " FROM DetalleTareaSurtido DetTarSur"
                strSQL = strSQL & " WHERE DetTarSur.IDEstadoTarea IN (7,8))))"
                strSQL = strSQL & " AND idestadotarea = 10"

            ' Adds the property to the stored amount instead of replacing it. A stored 10 with
            ' CantidadRequerida 4 becomes 14. FtoCampoCantidad supplies the column expression used
            ' as the left operand.
            Case TipoModicacion.AgregaRequerida
                strSQL = strSQL & " CantidadRequerida = " & FtoCampoCantidad("CantidadRequerida") & " + " & CantidadRequerida.ToString
                strSQL = strSQL & " WHERE IDTarea = '" & _TextoSQL(IDTarea) & "'"
            ' From here each case discards the SET prefix and takes a full statement from its
            ' dedicated builder.
            Case TipoModicacion.ReprocesaTareas
                strSQL = _CreaCadenaReprocesaTareas()

            Case TipoModicacion.ReprocesaTareasSinExi
                strSQL = _CreaCadenaReprocesaTareasSinExi()

            Case TipoModicacion.LiberaSecuenciaCarga
                strSQL = _CreaCadenaModLiberaSecuenciaCarga()

            Case TipoModicacion.AsignaEtiquetaMaestra
                strSQL = _CreaCadenaModAsignaEtiquetaMaestra()

            Case TipoModicacion.AsignaPaqueteAgrupaPaqueteTareas
                strSQL = _CreaCadenaModAsignaPaqueteAgrupaPaqueteTareas()
            Case TipoModicacion.DesApartaTareas
                strSQL = _CreaCadenaModDesApartaTareas()

            Case TipoModicacion.LiberaTareasDePaqueteUsuarioEquipo
                strSQL = _CreaCadenaModLiberaTareasDePaqueteUsuarioEquipo()

            Case TipoModicacion.TareaConjuntoCompletoPesarSurtidoCajas
                strSQL = _CreaCadenaTareaConjuntoCompletoPesarSurtidoCajas()

            Case TipoModicacion.CancelaSurtido
                strSQL = _CreaCadenaCancelaSurtido()

        End Select
        Return strSQL
    End Function
    ''' <summary>
    ''' Runs the chosen UPDATE, which may affect many rows. No affected-row count is returned, so
    ''' callers learn only success or failure through Err.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoModicacion As TipoModicacion)
        Dim GestorDB = TipoDB("strConnSQL")
        Dim strSQL As String = _CreaCadenaModificacion(TipoModicacion)

        If _EsTransaccion = True Then
            GestorDB.EjecutaDB(strSQL, Comando)
        Else
            GestorDB.EjecutaDB(strSQL)
        End If

        _Err = GestorDB.Err
        _ErrorStr = GestorDB.ErrorStr
        GestorDB = Nothing
    End Sub
    ''' <summary>
    ''' Reads every row of the table with no WHERE clause. A custom order applies only when both
    ''' CampoOrdena and TipoOrdena are set; if either is Nothing, rows come ordered by IDBodega,
    ''' IDCompania and IDTarea. The two values are appended after ORDER BY as given.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim GestorDB = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsDatos As DataSet

        strSQL = "SELECT IDTarea,IDBodega,IDCompania,IDTipoMovimiento,IDEstadoTarea,"

        strSQL = strSQL & " IDProducto,IDEstadoCalidad,IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja,"

        strSQL = strSQL & " CajaXConjunto,CantidadPresurtida,CantidadRequerida,"

        strSQL = strSQL & " CantidadSurtida,IDUsuario,IDEquipo,IDDocumentoSalida,"

        strSQL = strSQL & " IDEmbarque,IDDetalleEmbarque,IDOrdenPresurtido,SecuenciaCarga,"

        strSQL = strSQL & " IDConjunto,PrioridadPasilloSurtido,NumeroPaquete,NumeroSubpaquete,"

        strSQL = strSQL & " Peso, Volumen, IDUbicacionOrigen, IDUbicacionDestino,IDAnden,"
        strSQL = strSQL & " TiempoSurtido,AsignaExistencias,SurtidoInterno,Fase,"

        strSQL = strSQL & " AplicaSurtidoConsolidado,EtiquetaMaestra"


        strSQL = strSQL & " FROM DetalleTareaSurtido"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDBodega,IDCompania,IDTarea"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        ' Routing for reads checks Comando first, then Conexion, then falls back to the gestor's
        ' own connection. The same three-way check recurs in every select and total method.
        If _EsTransaccion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Comando)
        ElseIf _ConConexion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Conexion)
        Else
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido")
        End If

        _Err = GestorDB.Err
        _ErrorStr = GestorDB.ErrorStr
        GestorDB = Nothing

        Return dsDatos
    End Function
    ''' <summary>
    ''' Lists the tasks of one shipment detail in two UNION ALL halves. The first half covers tasks
    ''' with an origin location and adds that location's nave, area, sector, pasillo, side and
    ''' position. The second half covers tasks with no origin and fills those columns with NULL.
    ''' Peso and Volumen are the product's unit value times the picked quantity, each NULL counted
    ''' as 0, so 2.5 and 4 give 10. Both halves inner-join DesgloseDetalleTareaSurtido and
    ''' DetalleSalida, so tasks without a breakdown do not appear. A task with several breakdown
    ''' rows can appear once per distinct CantidadAsignada.
    ''' </summary>
    Private Function _CreaCadenaTareasDeEmbarque() As String
        Dim strSQL As String = ""
        strSQL = "SELECT DISTINCT  DTS.IDTarea, DTS.IDProducto, P.Nombre AS NombreProducto, DTS.CantidadRequerida, ISNULL(DS.CantidadAsignada, 0) AS CantidadAsignada, "
        strSQL = strSQL & " ISNULL(DTS.CantidadSurtida, 0) AS CantidadSurtida, ISNULL(P.Peso, 0) * ISNULL(DTS.CantidadSurtida, 0) AS Peso, ISNULL(P.Volumen, 0) "
        strSQL = strSQL & " * ISNULL(DTS.CantidadSurtida, 0) AS Volumen, DTS.IDUbicacionOrigen, DTS.IDUbicacionDestino, U.IDBodega, U.IDNave, U.IDArea, U.IDSector, "
        strSQL = strSQL & " S.Nombre AS NombreSector, U.IDPasillo, Pas.Nombre AS NombrePasillo, U.IDLado, U.PosX, U.PosY, T.Mensaje, DTS.IDEstadoTarea, "
        strSQL = strSQL & " ET.Nombre AS NombreEstadoTarea, CS.Pesar, DTS.IDUsuario"
        strSQL = strSQL & " FROM DetalleTareaSurtido AS DTS INNER JOIN"
        strSQL = strSQL & " Tarea AS T ON DTS.IDTarea = T.IDTarea INNER JOIN"
        strSQL = strSQL & " Producto AS P ON DTS.IDCompania = P.IDCompania AND DTS.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " CriterioSurtido AS CS ON P.IDCompania = CS.IDCompania AND P.IDProducto = CS.IDProducto INNER JOIN"
        strSQL = strSQL & " Ubicacion AS U ON DTS.IDBodega = U.IDBodega AND DTS.IDUbicacionOrigen = U.IDUbicacion INNER JOIN"
        strSQL = strSQL & " EstadoTarea AS ET ON DTS.IDEstadoTarea = ET.IDEstadoTarea INNER JOIN"
        ' Sector and Pasillo are inner joins. A task whose origin location lacks either row drops
        ' out of the first half, and because it has an origin it is not picked up by the second
        ' half either.
        strSQL = strSQL & " Sector AS S ON U.IDBodega = S.IDBodega AND U.IDNave = S.IDNave AND U.IDArea = S.IDArea AND U.IDSector = S.IDSector INNER JOIN"
        strSQL = strSQL & " Pasillo AS Pas ON U.IDBodega = Pas.IDBodega AND U.IDNave = Pas.IDNave AND U.IDArea = Pas.IDArea AND U.IDSector = Pas.IDSector AND "
        strSQL = strSQL & " U.IDPasillo = Pas.IDPasillo INNER JOIN"
        strSQL = strSQL & " DesgloseDetalleTareaSurtido AS DDTS ON DTS.IDTarea = DDTS.IDTarea INNER JOIN"
        strSQL = strSQL & " DetalleSalida AS DS ON DDTS.IDDocumentoSalida = DS.IDDocumentoSalida AND DDTS.IDDetalleSalida = DS.IDDetalleSalida AND "
        strSQL = strSQL & " DDTS.IDSubDetalleSalida = DS.IDSubDetalleSalida"

        ' With a station set, the first half also joins EstacionUbicacion and Estacion and keeps
        ' only locations of that station in IDBodega. The second half has no location to match on,
        ' so tasks without an origin are returned whatever station is requested.
        If IDEstacion <> Nothing Then
            strSQL = strSQL & " INNER JOIN EstacionUbicacion AS EU ON DTS.IDBodega = EU.IDBodega AND DTS.IDUbicacionOrigen = EU.IDUbicacion INNER JOIN"
            strSQL = strSQL & " Estacion AS E ON EU.IDEstacion = E.IDEstacion"
        End If
        strSQL = strSQL & " WHERE DTS.IDUbicacionOrigen IS NOT NULL"
        strSQL = strSQL & " AND DTS.IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'"
        strSQL = strSQL & " AND DTS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        If IDEstacion <> Nothing Then
            strSQL = strSQL & " AND E.IDBodega = " & IDBodega.ToString
            strSQL = strSQL & " AND E.IDEstacion = " & IDEstacion.ToString
        End If
        ' UNION ALL keeps both halves without removing duplicates between them. The NULL
        ' placeholders of the second half keep the column lists aligned, and the ORDER BY added at
        ' the end sorts the combined result.
        strSQL = strSQL & " UNION ALL"
        strSQL = strSQL & " SELECT DISTINCT DTS.IDTarea, DTS.IDProducto, P.Nombre AS NombreProducto, DTS.CantidadRequerida, ISNULL(DS.CantidadAsignada, 0) AS CantidadAsignada, "
        strSQL = strSQL & " ISNULL(DTS.CantidadSurtida, 0) AS CantidadSurtida, ISNULL(P.Peso, 0) * ISNULL(DTS.CantidadSurtida, 0) AS Peso, ISNULL(P.Volumen, 0) "
        strSQL = strSQL & " * ISNULL(DTS.CantidadSurtida, 0) AS Volumen, DTS.IDUbicacionOrigen, DTS.IDUbicacionDestino, NULL AS IDBodega, NULL AS IDNave, NULL AS IDArea, NULL "
        strSQL = strSQL & " AS IDSector, NULL AS NombreSector, NULL AS IDPasillo, NULL AS NombrePasillo, NULL AS IDLado, NULL AS Posx, NULL AS PosY, T.Mensaje, DTS.IDEstadoTarea, "
        strSQL = strSQL & " ET.Nombre AS NombreEstadoTarea, CS.Pesar, DTS.IDUsuario"
        strSQL = strSQL & " FROM DetalleTareaSurtido AS DTS INNER JOIN"
        strSQL = strSQL & " Tarea AS T ON DTS.IDTarea = T.IDTarea INNER JOIN"
        strSQL = strSQL & " Producto AS P ON DTS.IDCompania = P.IDCompania AND DTS.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " CriterioSurtido AS CS ON P.IDCompania = CS.IDCompania AND P.IDProducto = CS.IDProducto INNER JOIN"
        strSQL = strSQL & " EstadoTarea AS ET ON DTS.IDEstadoTarea = ET.IDEstadoTarea INNER JOIN"
        strSQL = strSQL & " DesgloseDetalleTareaSurtido AS DDTS ON DTS.IDTarea = DDTS.IDTarea INNER JOIN"
        strSQL = strSQL & " DetalleSalida AS DS ON DDTS.IDDocumentoSalida = DS.IDDocumentoSalida AND DDTS.IDDetalleSalida = DS.IDDetalleSalida AND "
        strSQL = strSQL & " DDTS.IDSubDetalleSalida = DS.IDSubDetalleSalida"
        strSQL = strSQL & " WHERE DTS.IDUbicacionOrigen IS NULL"
        strSQL = strSQL & " AND DTS.IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'"
        strSQL = strSQL & " AND DTS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY DTS.IDProducto, DTS.IDUbicacionOrigen"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return strSQL
    End Function
    ''' <summary>
    ''' Lists tasks in states 1, 2, 3, 4, 6, 12 and 14 for one warehouse and company. The pending
    ''' quantity is requerida minus surtida with NULL surtida counted as 0: 10 required with none
    ''' picked gives 10, and 10 with 4 picked gives 6. The same state set drives
    ''' DetalleAndenesPorSurtir and the Cuenta…PorSurtir counts. An IDAnden of 0 lists every dock.
    ''' </summary>
    Private Function _CreaCadenaDetalleTareasPorSurtir() As String
        Dim strSQL As String
        Dim strDB As String = CStr(ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))
        strSQL = "SELECT DTS.IDTarea AS Tarea, TM.Nombre AS TipoMovimiento, ET.Nombre AS EstadoTarea, DTS.IDProducto AS IDP, P.Nombre AS Producto, "
        strSQL = strSQL & " DTS.CantidadRequerida - ISNULL(DTS.CantidadSurtida, 0) AS Cantidad, DTS.IDAnden AS Anden, T.Mensaje"
        strSQL = strSQL & " FROM DetalleTareaSurtido AS DTS INNER JOIN"
        strSQL = strSQL & " Tarea AS T ON DTS.IDTarea = T.IDTarea INNER JOIN"
        strSQL = strSQL & " EstadoTarea AS ET ON DTS.IDEstadoTarea = ET.IDEstadoTarea INNER JOIN"
        strSQL = strSQL & " Producto AS P ON DTS.IDCompania = P.IDCompania AND DTS.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoMovimiento AS TM ON DTS.IDTipoMovimiento = TM.IDTipoMovimiento"
        strSQL = strSQL & " WHERE DTS.IDEstadoTarea IN (1,2,3,4,6,12,14)"
        strSQL = strSQL & " AND DTS.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND DTS.IDCompania = " & IDCompania.ToString
        If IDAnden <> Nothing Then
            strSQL = strSQL & " AND DTS.IDAnden = " & IDAnden.ToString
        End If
        strSQL = strSQL & " ORDER BY DTS.IDTarea"

        Return strSQL
    End Function
    ''' <summary>
    ''' Uses the same filters as DetalleTareasPorSurtir, reduced to distinct docks with their type
    ''' and use names. Tasks with no IDAnden, or whose dock lacks a TipoAnden or UsoAnden row, are
    ''' dropped by the inner joins.
    ''' </summary>
    Private Function _CreaCadenaDetalleAndenesPorSurtir() As String
        Dim strSQL As String
        strSQL = "SELECT DISTINCT IDAnden AS IDA, NombreAnden AS Anden, IDTipoAnden AS IDT, NombreTipoAnden AS TipoAnden, IDUsoAnden AS IDU, "
        strSQL = strSQL & " NombreUsoAnden AS UsoAnden"
        strSQL = strSQL & " FROM (SELECT  A.IDAnden, A.Nombre AS NombreAnden, A.IDTipoAnden, TA.Nombre AS NombreTipoAnden, A.IDUsoAnden, UA.Nombre AS NombreUsoAnden"
        strSQL = strSQL & " FROM DetalleTareaSurtido AS DTS INNER JOIN"
        strSQL = strSQL & " Anden AS A ON DTS.IDBodega = A.IDBodega AND DTS.IDAnden = A.IDAnden INNER JOIN"
        strSQL = strSQL & " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        strSQL = strSQL & " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden"
        strSQL = strSQL & " WHERE DTS.IDEstadoTarea IN (1,2,3,4,6,12,14)"
        strSQL = strSQL & " AND DTS.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND DTS.IDCompania = " & IDCompania.ToString
        If IDAnden <> Nothing Then
            strSQL = strSQL & " AND DTS.IDAnden = " & IDAnden.ToString
        End If
        strSQL = strSQL & " ) AS Andenes"
        strSQL = strSQL & " ORDER BY IDAnden"
        Return strSQL
    End Function
    ''' <summary>
    ''' State-5 counterpart of DetalleTareasPorSurtir. It does not join Tarea, so its result has no
    ''' Mensaje column, and a caller switching between the two must not expect one.
    ''' </summary>
    Private Function _CreaCadenaDetalleTareasEnProcesoSurtido() As String
        Dim strSQL As String
        Dim strDB As String = CStr(ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))
        strSQL = "SELECT  DTS.IDTarea AS Tarea, TM.Nombre AS TipoMovimiento, ET.Nombre AS EstadoTarea, DTS.IDProducto AS IDP, P.Nombre AS Producto, "
        strSQL = strSQL & " DTS.CantidadRequerida - ISNULL(DTS.CantidadSurtida, 0) AS Cantidad, DTS.IDAnden AS Anden"
        strSQL = strSQL & " FROM DetalleTareaSurtido AS DTS INNER JOIN"
        strSQL = strSQL & " EstadoTarea AS ET ON DTS.IDEstadoTarea = ET.IDEstadoTarea INNER JOIN"
        strSQL = strSQL & " Producto AS P ON DTS.IDCompania = P.IDCompania AND DTS.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoMovimiento AS TM ON DTS.IDTipoMovimiento = TM.IDTipoMovimiento"
        strSQL = strSQL & " WHERE DTS.IDEstadoTarea = 5"
        strSQL = strSQL & " AND DTS.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND DTS.IDCompania = " & IDCompania.ToString
        If IDAnden <> Nothing Then
            strSQL = strSQL & " AND DTS.IDAnden = " & IDAnden.ToString
        End If
        strSQL = strSQL & " ORDER BY DTS.IDTarea"

        Return strSQL
    End Function
    ''' <summary>
    ''' Distinct docks of the state-5 tasks for one warehouse and company; IDAnden 0 means every
    ''' dock.
    ''' </summary>
    Private Function _CreaCadenaDetalleAndenesEnProcesoSurtido() As String
        Dim strSQL As String
        strSQL = "SELECT DISTINCT IDAnden AS IDA, NombreAnden AS Anden, IDTipoAnden AS IDT, NombreTipoAnden AS TipoAnden, IDUsoAnden AS IDU, "
        strSQL = strSQL & " NombreUsoAnden AS UsoAnden"
        strSQL = strSQL & " FROM (SELECT  A.IDAnden, A.Nombre AS NombreAnden, A.IDTipoAnden, TA.Nombre AS NombreTipoAnden,"
        strSQL = strSQL & " A.IDUsoAnden, UA.Nombre AS NombreUsoAnden"
        strSQL = strSQL & " FROM DetalleTareaSurtido AS DTS INNER JOIN"
        strSQL = strSQL & " Anden AS A ON DTS.IDBodega = A.IDBodega AND DTS.IDAnden = A.IDAnden INNER JOIN"
        strSQL = strSQL & " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        strSQL = strSQL & " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden"
        strSQL = strSQL & " WHERE DTS.IDEstadoTarea = 5"
        strSQL = strSQL & " AND DTS.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND DTS.IDCompania = " & IDCompania.ToString
        If IDAnden <> Nothing Then
            strSQL = strSQL & " AND DTS.IDAnden = " & IDAnden.ToString
        End If
        strSQL = strSQL & " ) AS Andenes"
        strSQL = strSQL & " ORDER BY IDAnden"
        Return strSQL
    End Function
    ''' <summary>
    ''' Returns one task by IDTarea together with names from TipoMovimiento, EstadoTarea, Producto
    ''' and Anden. Every join is inner, so a task with NULL IDAnden, or with a code missing from any
    ''' of those tables, yields no row. SeleccionaLlave reads the same key without joins.
    ''' </summary>
    Private Function _CreaCadenaPorLlave() As String
        Dim strSQL As String
        strSQL = "SELECT  DT.IDTarea, DT.IDBodega, DT.IDCompania, DT.IDTipoMovimiento, TM.Nombre AS NombreTipoMovimiento, DT.IDEstadoTarea, ET.Nombre AS NombreEstadoTarea, " & _
                  "  DT.IDProducto, P.Nombre AS NombreProducto, DT.IDEstadoCalidad, DT.IDTipoContenedor, DT.Lote, DT.IDTipoLote, DT.UnidadXCaja, DT.CajaXConjunto, " & _
                  "  DT.CantidadPresurtida, DT.CantidadRequerida, DT.CantidadSurtida, DT.IDUsuario, DT.IDEquipo, DT.IDDocumentoSalida, DT.IDEmbarque, DT.IDDetalleEmbarque, " & _
                  "  DT.IDOrdenPresurtido, DT.SecuenciaCarga, DT.IDConjunto, DT.PrioridadPasilloSurtido, DT.NumeroPaquete, DT.NumeroSubpaquete, DT.Peso, DT.Volumen, " & _
                  "  DT.IDUbicacionOrigen, DT.IDUbicacionDestino, DT.IDAnden, A.Nombre AS NombreAnden, DT.TiempoSurtido, DT.AsignaExistencias, DT.SurtidoInterno, DT.Fase, " & _
                  " DT.AplicaSurtidoConsolidado, DT.EtiquetaMaestra" & _
                  " FROM DetalleTareaSurtido AS DT INNER JOIN" & _
                  " TipoMovimiento AS TM ON DT.IDTipoMovimiento = TM.IDTipoMovimiento INNER JOIN" & _
                  " EstadoTarea AS ET ON DT.IDEstadoTarea = ET.IDEstadoTarea INNER JOIN" & _
                  " Producto AS P ON DT.IDCompania = P.IDCompania AND DT.IDProducto = P.IDProducto INNER JOIN" & _
                  " Anden AS A ON DT.IDBodega = A.IDBodega AND DT.IDAnden = A.IDAnden" & _
                  " WHERE IDTarea = '" & _TextoSQL(IDTarea) & "'"


        Return strSQL
    End Function
    ''' <summary>
    ''' Lists the stations that own the origin locations of one load sequence's state-4 tasks in a
    ''' warehouse, one row per station. The second part always adds a single 'SIN ESTACION' row with
    ''' IDEstacion 0. GROUP BY collapses it to one row however many Estacion rows exist, and it
    ''' appears only when the Estacion table is not empty.
    ''' </summary>
    Private Function _CreaCadenaEstacionesEmbarqueSecuencia() As String
        Dim strSQL As String
        strSQL = "SELECT E.Nombre as Estacion, E.IDEstacion" & _
                " FROM DetalleTareaSurtido AS DTS INNER JOIN" & _
                " EstacionUbicacion AS EU ON DTS.IDBodega = EU.IDBodega AND DTS.IDUbicacionOrigen = EU.IDUbicacion INNER JOIN" & _
                " Estacion AS E ON EU.IDEstacion = E.IDEstacion" & _
                " WHERE DTS.IDBodega = " & IDBodega.ToString & _
                " AND DTS.IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'" & _
                " AND DTS.IdDetalleEmbarque = " & IDDetalleEmbarque.ToString & _
                " AND DTS.SecuenciaCarga = " & SecuenciaCarga.ToString & _
                " AND DTS.IDEstadoTarea = 4" & _
                " GROUP BY E.Nombre,E.IDEstacion" & _
                " UNION ALL" & _
                " SELECT A.Nombre as Estacion ,A.IDEstacion " & _
                " FROM (SELECT 'SIN ESTACION' as Nombre, 0 as IDEstacion" & _
                " FROM Estacion ) AS A" & _
                " GROUP BY  A.Nombre, A.IDEstacion"
        Return strSQL
    End Function
    ''' <summary>
    ''' State-4 tasks of one load sequence whose origin location belongs to the station in
    ''' IDEstacion, which is always spliced in; 0 is compared literally. The inner join to
    ''' DefinicionAlmacenaje drops products that have none.
    ''' </summary>
    Private Function _CreaCadenaTareasEmbarqueSecEst() As String
        Dim strSQL As String
        strSQL = "SELECT P.Nombre, DTS.IDProducto, DA.Nombre, " & _
                 " ET.Nombre AS NombreEstadoTarea, T.Mensaje, DTS.CantidadRequerida, DTS.CantidadSurtida" & _
                 " FROM DetalleTareaSurtido AS DTS INNER JOIN" & _
                 " Tarea AS T ON DTS.IDTarea = T.IDTarea INNER JOIN" & _
                 " Producto AS P ON DTS.IDCompania = P.IDCompania AND DTS.IDProducto = P.IDProducto INNER JOIN" & _
                 " EstadoTarea AS ET ON DTS.IDEstadoTarea = ET.IDEstadoTarea INNER JOIN" & _
                 " DefinicionAlmacenaje AS DA ON P.IDDefinicionAlmacenaje = DA.IDDefinicionAlmacenaje INNER JOIN" & _
                 " EstacionUbicacion AS EU ON DTS.IDBodega = EU.IDBodega AND DTS.IDUbicacionOrigen = EU.IDUbicacion" & _
                 " WHERE DTS.IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'" & _
                 " AND DTS.IdDetalleEmbarque = " & IDDetalleEmbarque.ToString & _
                 " AND DTS.SecuenciaCarga = " & SecuenciaCarga.ToString & _
                 " AND DTS.IDEstadoTarea = 4" & _
                 " AND EU.IDEstacion = " & IDEstacion.ToString
        Return strSQL
    End Function
    ''' <summary>
    ''' Returns each shipment detail with at least one row in state 10 across the whole table.
    ''' TareasConfirmarCancelacion narrows this to the details that meet the cancellation condition.
    ''' </summary>
    Private Function _CreaCadenaEmbarqueConfirmarCancelacion() As String
        Dim strSQL As String
        strSQL = "SELECT IDEmbarque,IDDetalleEmbarque" & _
                 " FROM DetalleTareaSurtido" & _
                 " WHERE idestadotarea = 10" & _
                 " GROUP BY IDEmbarque,IDDetalleEmbarque"

        Return strSQL
    End Function
    ''' <summary>
    ''' Same columns and joins as PorLlave, for every task of one shipment detail. Tasks without a
    ''' matching Anden are omitted, and the default order is by IDTarea.
    ''' </summary>
    Private Function _CreaCadenaTodoDeDetalleEmbarque()
        Dim strSQL As String

        strSQL = "SELECT  DT.IDTarea, DT.IDBodega, DT.IDCompania, DT.IDTipoMovimiento, TM.Nombre AS NombreTipoMovimiento, DT.IDEstadoTarea, "
        strSQL = strSQL & " ET.Nombre AS NombreEstadoTarea, DT.IDProducto, P.Nombre AS NombreProducto, DT.IDEstadoCalidad, DT.IDTipoContenedor, DT.Lote, DT.IDTipoLote, "
        strSQL = strSQL & " DT.UnidadXCaja, DT.CajaXConjunto, DT.CantidadPresurtida, DT.CantidadRequerida, DT.CantidadSurtida, DT.IDUsuario, DT.IDEquipo, DT.IDDocumentoSalida, "
        strSQL = strSQL & " DT.IDEmbarque, DT.IDDetalleEmbarque, DT.IDOrdenPresurtido, DT.SecuenciaCarga, DT.IDConjunto, DT.PrioridadPasilloSurtido, DT.NumeroPaquete, "
        strSQL = strSQL & " DT.NumeroSubpaquete, DT.Peso, DT.Volumen, DT.IDUbicacionOrigen, DT.IDUbicacionDestino, DT.IDAnden, A.Nombre AS NombreAnden, DT.TiempoSurtido, "
        strSQL = strSQL & " DT.AsignaExistencias, DT.SurtidoInterno, DT.Fase, DT.AplicaSurtidoConsolidado, DT.EtiquetaMaestra"
        strSQL = strSQL & " FROM DetalleTareaSurtido AS DT INNER JOIN"
        strSQL = strSQL & " TipoMovimiento AS TM ON DT.IDTipoMovimiento = TM.IDTipoMovimiento INNER JOIN"
        strSQL = strSQL & " EstadoTarea AS ET ON DT.IDEstadoTarea = ET.IDEstadoTarea INNER JOIN"
        strSQL = strSQL & " Producto AS P ON DT.IDCompania = P.IDCompania AND DT.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " Anden AS A ON DT.IDBodega = A.IDBodega AND DT.IDAnden = A.IDAnden"
        strSQL = strSQL & " WHERE DT.IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'"
        strSQL = strSQL & " AND DT.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString


        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY DT.IDTarea"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return strSQL
    End Function
    ''' <summary>
    ''' Produces one row per distinct combination of the grouping columns among the state-5 rows,
    ''' other than movement type 1, held by one IDUsuario and IDEquipo. Each result row is meant to
    ''' be copied into the properties before AsignaPaqueteAgrupaPaqueteTareas stamps a package
    ''' number on its group.
    ''' </summary>
    Private Function _CreaCadenaAgrupaPaqueteTareas()
        Dim strSQL As String
        strSQL = " SELECT IDBodega,IDCompania,IDProducto,IDTipoMovimiento,IDEstadoCalidad,IDTipoContenedor," & _
                 " IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,AsignaExistencias,SurtidoInterno" & _
                 " FROM DetalleTareaSurtido" & _
                 " WHERE IDTipoMovimiento <> 1 " & _
                 " AND IDEstadoTarea = 5" & _
                 " AND IDUsuario = '" & _TextoSQL(IDUsuario) & "'" & _
                 " AND IDEquipo = " & IDEquipo.ToString & _
                 " GROUP BY IDBodega,IDCompania,IDProducto,IDTipoMovimiento,IDEstadoCalidad,IDTipoContenedor," & _
                 " IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,AsignaExistencias," & _
                 " SurtidoInterno" & _
                 " ORDER BY IDBodega,IDCompania,IDProducto,IDTipoMovimiento,IDEstadoCalidad,IDTipoContenedor," & _
                 " IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,AsignaExistencias," & _
                 " SurtidoInterno"

        Return strSQL
    End Function

    ''' <summary>
    ''' Sums required and picked quantities per grouping key and package for the state-5 rows held
    ''' by one user and device. Example: two tasks in package 3 requiring 5 and 7 give 12. With
    ''' NumeroPaquete 0 every package is included, rows without a package forming their own group.
    ''' </summary>
    Private Function _CreaCadenaDatosSurtidoTareasConPaqueteApartadasUsuarioEquipo()
        Dim strSQL As String
        strSQL = " SELECT IDBodega,IDCompania,IDProducto,IDTipoMovimiento,IDEstadoCalidad,IDTipoContenedor," & _
                 " IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,AsignaExistencias," & _
                 " SurtidoInterno,NumeroPaquete,Sum(CantidadRequerida) as CantidadRequerida," & _
                 " SUM(" & FtoCampoCantidad("CantidadSurtida") & ") as CantidadSurtida" & _
                 " FROM DetalleTareaSurtido " & _
                 " WHERE IDEstadoTarea = 5" & _
                 " AND IDTipoMovimiento <> 1" & _
                 " AND IDUsuario = '" & _TextoSQL(IDUsuario) & "'" & _
                 " AND IDEquipo = " & IDEquipo.ToString
        ' Only a non-zero package number narrows the sum to that package.
        If NumeroPaquete <> Nothing Then
            strSQL = strSQL & " AND NumeroPaquete = " & NumeroPaquete.ToString
        End If
        strSQL = strSQL & " GROUP BY IDBodega,IDCompania,IDProducto,IDTipoMovimiento,IDEstadoCalidad,IDTipoContenedor," & _
                          " IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,AsignaExistencias," & _
                          " SurtidoInterno,NumeroPaquete" & _
                          " ORDER BY IDBodega,IDCompania,IDProducto,IDTipoMovimiento,IDEstadoCalidad,IDTipoContenedor," & _
                          " IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,AsignaExistencias," & _
                          " SurtidoInterno,NumeroPaquete"
        Return strSQL
    End Function

    ''' <summary>
    ''' Lists, row by row, the held state-5 tasks of movement type 1. The grouping queries exclude
    ''' that type, so these tasks never receive a package number through
    ''' AsignaPaqueteAgrupaPaqueteTareas.
    ''' </summary>
    Private Function _CreaCadenaTareasSinPaqueteApartadasUsuarioEquipo()
        Dim strSQL As String
        strSQL = "SELECT IDTarea,IDBodega,IDCompania,IDTipoMovimiento,IDEstadoTarea," & _
                 " IDProducto,IDEstadoCalidad,IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja," & _
                 " CajaXConjunto,CantidadPresurtida,CantidadRequerida," & _
                 " CantidadSurtida,IDUsuario,IDEquipo,IDDocumentoSalida," & _
                 " IDEmbarque,IDDetalleEmbarque,IDOrdenPresurtido,SecuenciaCarga," & _
                 " IDConjunto,PrioridadPasilloSurtido,NumeroPaquete,NumeroSubpaquete," & _
                 " Peso, Volumen, IDUbicacionOrigen, IDUbicacionDestino,IDAnden," & _
                 " TiempoSurtido,AsignaExistencias,SurtidoInterno,Fase," & _
                 " AplicaSurtidoConsolidado,EtiquetaMaestra" & _
                 " FROM DetalleTareaSurtido" & _
                 " WHERE IDEstadoTarea = 5" & _
                 " AND IDTipoMovimiento = 1" & _
                 " AND IDUsuario = '" & _TextoSQL(IDUsuario) & "'" & _
                 " AND IDEquipo = " & IDEquipo.ToString
        Return strSQL
    End Function

    ''' <summary>
    ''' Lists IDTarea with its required and picked quantities for one package of one user and
    ''' device. NumeroPaquete is always spliced in, so 0 matches only rows stored with 0.
    ''' </summary>
    Private Function _CreaCadenaTareasDePaqueteUsuarioEquipo()
        Dim strSQL As String
        strSQL = "SELECT IDTarea,CantidadRequerida," & FtoCampoCantidad("CantidadSurtida") & " As CantidadSurtida" & _
                 " FROM DetalleTareaSurtido" & _
                 " WHERE IDEstadoTarea = 5" & _
                 " AND IDUsuario = '" & _TextoSQL(IDUsuario) & "'" & _
                 " AND IDEquipo = " & IDEquipo.ToString & _
                 " AND NumeroPaquete = " & NumeroPaquete.ToString

        Return strSQL
    End Function
    ''' <summary>
    ''' For each shipment detail, gives the lowest load sequence that still has rows in state 14.
    ''' Rows in sequences 3, 4 and 5 all in state 14 give 3. That result is what
    ''' LiberaSecuenciaCarga expects in its properties.
    ''' </summary>
    Private Function _CreaCadenaDetalleEmbarqueSecuenciaPorLiberar()
        Dim strSQL As String
        strSQL = " SELECT IDEmbarque,IDDetalleEmbarque,MIN(SecuenciaCarga) as SecuenciaCarga" & _
                 " FROM DetalleTareaSurtido " & _
                 " WHERE idestadotarea = 14" & _
                 " GROUP BY IDEmbarque,IDDetalleEmbarque" & _
                 " ORDER BY IDEmbarque,IDDetalleEmbarque"
        Return strSQL
    End Function
    ''' <summary>
    ''' Gives the highest load sequence below SecuenciaCarga for one shipment detail, in any state.
    ''' With current sequence 5 and rows in 1, 2 and 4, it gives 4. With no lower sequence, the
    ''' GROUP BY returns no row at all.
    ''' </summary>
    Private Function _CreaCadenaUltimaSecuenciaEmbarqueLiberada()
        Dim strSQL As String
        strSQL = " SELECT IDEmbarque,IDDetalleEmbarque,Max(SecuenciaCarga) as SecuenciaCarga" & _
                 " FROM DetalleTareaSurtido " & _
                 " WHERE idEmbarque = '" & _TextoSQL(IDEmbarque) & "'" & _
                 " AND iddetalleEmbarque = " & IDDetalleEmbarque.ToString & _
                 " AND SecuenciaCarga < " & SecuenciaCarga.ToString & _
                 " GROUP BY IDEmbarque,IDDetalleEmbarque"
        Return strSQL
    End Function
    ''' <summary>
    ''' Distinct pairs of master label and load sequence for one shipment detail; a NULL label forms
    ''' its own pair. The default order is by label.
    ''' </summary>
    Private Function _CreaCadenaEtiquetasDeEmbarqueAplicaCons()
        Dim strSQL As String
        strSQL = " SELECT EtiquetaMaestra, SecuenciaCarga"
        strSQL = strSQL & " FROM DetalleTareaSurtido "
        strSQL = strSQL & " WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'"
        strSQL = strSQL & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        strSQL = strSQL & " GROUP BY EtiquetaMaestra, SecuenciaCarga"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY EtiquetaMaestra"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return strSQL
    End Function
    ''' <summary>
    ''' Starting from the task in IDTarea, it finds every task of the same shipment detail with the
    ''' same warehouse, company, product, movement type, quality state, container, lot, lot type and
    ''' packing values, in state 5 or lower. The starting task itself is included when it qualifies.
    ''' Those tasks' pending quantities are then summed. Example: 6 pending in state 4, plus 4
    ''' pending in state 5, plus a third match in state 7, gives 10. ISNULL(…,'0') lets NULL match
    ''' NULL, and also lets NULL match a stored 0.
    ''' </summary>
    Private Function _CreaCadenaAgrupaTareasPorPalletParaUnaUbicacion()
        Dim strSQL As String
        strSQL = " SELECT SUM(DTS2.CantidadRequerida-ISNULL(DTS2.CantidadSurtida,0)) AS nRegistros" & _
                 " FROM DetalleTareaSurtido AS DTS" & _
                 " " & vbTab & "INNER JOIN DetalleTareaSurtido DTS2 ON DTS.IDBodega=DTS2.IDBodega AND DTS.IDCompania=DTS2.IDCompania AND DTS.IDProducto=DTS2.IDProducto" & _
                 "       AND DTS.IDTipoMovimiento=DTS2.IDTipoMovimiento AND DTS2.IDEstadoTarea<=5 AND DTS.IDEstadoCalidad=DTS2.IDEstadoCalidad" & _
                 "       AND ISNULL(DTS.IDTipoContenedor,'0')=ISNULL(DTS2.IDTipoContenedor,'0') AND ISNULL(DTS.Lote,'0')=ISNULL(DTS2.Lote,'0') AND ISNULL(DTS.IDTipoLote,'0')=ISNULL(DTS2.IDTipoLote,'0')" & _
                 "       AND ISNULL(DTS.UnidadXCaja,'0')=ISNULL(DTS2.UnidadXCaja,'0') AND ISNULL(DTS.CajaXConjunto,'0')=ISNULL(DTS2.CajaXConjunto,'0')" & _
                 "       AND DTS.IDEmbarque=DTS2.IDEmbarque AND DTS.IDDetalleEmbarque=DTS2.IDDetalleEmbarque" & _
                 " WHERE DTS.IDTarea='" & _TextoSQL(IDTarea) & "'"
        Return strSQL
    End Function

    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Dim strSQL As String
        Dim strDB As String = CStr(ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))
        Select Case OpcionConsulta
            Case TipoConsulta.TareasDeEmbarque
                strSQL = _CreaCadenaTareasDeEmbarque()

            ' Lists one load sequence's tasks, filtered by AsignaExistencias, with the product's
            ' SeEmpaca flag. A Nothing AsignaExistencias becomes = '' and does not match NULL.
            Case TipoConsulta.TareasParaEmpaque
                strSQL = "SELECT  DTS.IDTarea, DTS.IDBodega, DTS.IDCompania, DTS.IDTipoMovimiento, DTS.IDProducto, "
                strSQL = strSQL & " DTS.IDEstadoCalidad, DTS.CantidadRequerida,P.SeEmpaca,DTS.Lote, DTS.UnidadXCaja, DTS.CajaXConjunto"
                strSQL = strSQL & " FROM DetalleTareaSurtido AS DTS INNER JOIN"
                strSQL = strSQL & " Producto AS P ON DTS.IDCompania = P.IDCompania AND DTS.IDProducto = P.IDProducto"
                strSQL = strSQL & " WHERE DTS.IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'"
                strSQL = strSQL & " AND DTS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                strSQL = strSQL & " AND SecuenciaCarga = " & SecuenciaCarga.ToString
                strSQL = strSQL & " AND AsignaExistencias = '" & _TextoSQL(AsignaExistencias) & "'"
                strSQL = strSQL & " ORDER BY DTS.IDProducto"

            ' Returns the shipment details that the TareasConfirmarCancelacion update would
            ' promote, using the same condition, grouped to one row per pair. The dialect switch
            ' matches the one in _CreaCadenaModificacion.
            Case TipoConsulta.TareasConfirmarCancelacion

                strSQL = "SELECT IDEmbarque,IDDetalleEmbarque"
                strSQL = strSQL & " FROM DetalleTareaSurtido"
                strSQL = strSQL & " WHERE ((CantidadSurtida IS NOT NULL"
                strSQL = strSQL & " AND CantidadSurtida < CantidadRequerida)"

                Select Case strDB
                    Case "SQL"
                        strSQL = strSQL & " OR ((IDEmbarque + str(IDDetalleEmbarque)) IN (SELECT (IDEmbarque + str(IDDetalleEmbarque))"
                    Case "ORA"
                        strSQL = strSQL & " OR ((IDEmbarque,IDDetalleEmbarque) IN (SELECT IDEmbarque,IDDetalleEmbarque"
                    Case "DB2"
                        strSQL = strSQL & " OR ((IDEmbarque CONCAT CHAR(IDDetalleEmbarque)) IN (SELECT (IDEmbarque CONCAT CHAR(IDDetalleEmbarque))"
                End Select

                strSQL = strSQL & " FROM DetalleTareaSurtido DetTarSur"
                strSQL = strSQL & " WHERE DetTarSur.IDEstadoTarea IN (7,8))))"
                strSQL = strSQL & " AND idestadotarea = 10"
                strSQL = strSQL & " GROUP BY IDEmbarque,IDDetalleEmbarque"

            Case TipoConsulta.DetalleTareasPorSurtir
                strSQL = _CreaCadenaDetalleTareasPorSurtir()

            Case TipoConsulta.DetalleAndenesPorSurtir
                strSQL = _CreaCadenaDetalleAndenesPorSurtir()

            ' Like TareasEmbarqueSecEst without the station filter, covering every state except 4
            ' and 8 of one load sequence.
            Case TipoConsulta.TareasEmbarqueSecuencia
                strSQL = "SELECT  P.Nombre, DTS.IDProducto, DA.Nombre, ET.Nombre AS EstadoTarea, T.Mensaje, DTS.CantidadRequerida, DTS.CantidadSurtida"
                strSQL = strSQL & " FROM DetalleTareaSurtido AS DTS INNER JOIN"
                strSQL = strSQL & " Tarea AS T ON DTS.IDTarea = T.IDTarea INNER JOIN"
                strSQL = strSQL & " Producto AS P ON DTS.IDCompania = P.IDCompania AND DTS.IDProducto = P.IDProducto INNER JOIN"
                strSQL = strSQL & " EstadoTarea AS ET ON DTS.IDEstadoTarea = ET.IDEstadoTarea INNER JOIN"
                strSQL = strSQL & " DefinicionAlmacenaje AS DA ON P.IDDefinicionAlmacenaje = DA.IDDefinicionAlmacenaje"
                strSQL = strSQL & " WHERE DTS.IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'"
                strSQL = strSQL & " AND DTS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                strSQL = strSQL & " AND DTS.SecuenciaCarga = " & SecuenciaCarga.ToString
                strSQL = strSQL & " AND DTS.IDEstadoTarea not in (4,8)"


            Case TipoConsulta.PorLlave
                strSQL = _CreaCadenaPorLlave()

            Case TipoConsulta.DetalleTareasEnProcesoSurtido
                strSQL = _CreaCadenaDetalleTareasEnProcesoSurtido()
            Case TipoConsulta.DetalleAndenesEnProcesoSurtido
                strSQL = _CreaCadenaDetalleAndenesEnProcesoSurtido()

            Case TipoConsulta.EstacionesEmbarqueSecuencia
                strSQL = _CreaCadenaEstacionesEmbarqueSecuencia()

            Case TipoConsulta.TareasEmbarqueSecEst
                strSQL = _CreaCadenaTareasEmbarqueSecEst()

            Case TipoConsulta.EmbarqueConfirmarCancelacion
                strSQL = _CreaCadenaEmbarqueConfirmarCancelacion()

            Case TipoConsulta.TodoDeDetalleEmbarque
                strSQL = _CreaCadenaTodoDeDetalleEmbarque()

            Case TipoConsulta.AgrupaPaqueteTareas
                strSQL = _CreaCadenaAgrupaPaqueteTareas()

            Case TipoConsulta.TareasSinPaqueteApartadasUsuarioEquipo
                strSQL = _CreaCadenaTareasSinPaqueteApartadasUsuarioEquipo()

            Case TipoConsulta.DatosSurtidoTareasConPaqueteApartadasUsuarioEquipo
                strSQL = _CreaCadenaDatosSurtidoTareasConPaqueteApartadasUsuarioEquipo()

            Case TipoConsulta.TareasDePaqueteUsuarioEquipo
                strSQL = _CreaCadenaTareasDePaqueteUsuarioEquipo()

            Case TipoConsulta.DetalleEmbarqueSecuenciaPorLiberar
                strSQL = _CreaCadenaDetalleEmbarqueSecuenciaPorLiberar()

            Case TipoConsulta.UltimaSecuenciaEmbarqueLiberada
                strSQL = _CreaCadenaUltimaSecuenciaEmbarqueLiberada()

            Case TipoConsulta.EtiquetasDeEmbarqueAplicaCons
                strSQL = _CreaCadenaEtiquetasDeEmbarqueAplicaCons()

        End Select
        Return strSQL
    End Function
    ''' <summary>
    ''' Builds the chosen query and runs it with the usual Comando, Conexion or default routing. The
    ''' DataSet table is always named DetalleTareaSurtido, whatever the query returns.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim GestorDB = TipoDB("strConnSQL")
        Dim strSQL As String = _CreaCadenaConsulta(OpcionConsulta)
        Dim dsDatos As DataSet

        If _EsTransaccion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Comando)
        ElseIf _ConConexion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Conexion)
        Else
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido")
        End If
        _Err = GestorDB.Err
        _ErrorStr = GestorDB.ErrorStr
        GestorDB = Nothing
        Return dsDatos
    End Function

    ''' <summary>
    ''' Single-table read by IDTarea with the same column list as _Selecciona. SeleccionaProceso
    ''' depends on these column names.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim GestorDB = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsDatos As DataSet

        strSQL = "SELECT IDTarea,IDBodega,IDCompania,IDTipoMovimiento,IDEstadoTarea,"

        strSQL = strSQL & " IDProducto,IDEstadoCalidad,IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja,"

        strSQL = strSQL & " CajaXConjunto,CantidadPresurtida,CantidadRequerida,"

        strSQL = strSQL & " CantidadSurtida,IDUsuario,IDEquipo,IDDocumentoSalida,"

        strSQL = strSQL & " IDEmbarque,IDDetalleEmbarque,IDOrdenPresurtido,SecuenciaCarga,"

        strSQL = strSQL & " IDConjunto,PrioridadPasilloSurtido,NumeroPaquete,NumeroSubpaquete,"

        strSQL = strSQL & " Peso, Volumen, IDUbicacionOrigen, IDUbicacionDestino,IDAnden,"
        strSQL = strSQL & " TiempoSurtido,AsignaExistencias,SurtidoInterno,Fase,"

        strSQL = strSQL & " AplicaSurtidoConsolidado,EtiquetaMaestra"

        strSQL = strSQL & " FROM DetalleTareaSurtido"
        strSQL = strSQL & " WHERE IDTarea = '" & _TextoSQL(IDTarea) & "'"

        If _EsTransaccion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Comando)
        ElseIf _ConConexion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Conexion)
        Else
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido")
        End If

        _Err = GestorDB.Err
        _ErrorStr = GestorDB.ErrorStr
        GestorDB = Nothing

        Return dsDatos
    End Function
    ''' <summary>
    ''' Same text as the parameterless Selecciona: the whole table with the optional ORDER BY, and
    ''' no filter.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim GestorDB = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsDatos As DataSet

        strSQL = " SELECT IDTarea,IDBodega,IDCompania,IDTipoMovimiento,IDEstadoTarea,"

        strSQL = strSQL & " IDProducto,IDEstadoCalidad,IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja,"

        strSQL = strSQL & " CajaXConjunto,CantidadPresurtida,CantidadRequerida,"

        strSQL = strSQL & " CantidadSurtida,IDUsuario,IDEquipo,IDDocumentoSalida,"

        strSQL = strSQL & " IDEmbarque,IDDetalleEmbarque,IDOrdenPresurtido,SecuenciaCarga,"

        strSQL = strSQL & " IDConjunto,PrioridadPasilloSurtido,NumeroPaquete,NumeroSubpaquete,"

        strSQL = strSQL & " Peso, Volumen, IDUbicacionOrigen, IDUbicacionDestino,IDAnden,"
        strSQL = strSQL & " TiempoSurtido,AsignaExistencias,SurtidoInterno,Fase,"

        strSQL = strSQL & " AplicaSurtidoConsolidado,EtiquetaMaestra"

        strSQL = strSQL & " FROM DetalleTareaSurtido"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDBodega,IDCompania,IDTarea"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Comando)
        ElseIf _ConConexion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Conexion)
        Else
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido")
        End If

        _Err = GestorDB.Err
        _ErrorStr = GestorDB.ErrorStr
        GestorDB = Nothing

        Return dsDatos
    End Function

    ''' <summary>
    ''' Loads the row for IDTarea into every persisted property. If the read fails, the properties
    ''' are left untouched and the gestor's error is kept.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dsDatos As DataSet
        Dim dtDatos As DataTable

        dsDatos = _SeleccionaLlave()

        If Not _Err Then
            dtDatos = dsDatos.Tables(0)

            If dtDatos.Rows.Count > 0 Then
                ' Each column goes through IIf, so DBNull becomes Nothing, which VB converts to 0
                ' for numeric properties and keeps as Nothing for strings. Values pass through the
                ' setters, so the Double columns are rounded again to nDECIMALES.
                IDTarea = IIf(dtDatos.Rows(0).IsNull("IDTarea"), Nothing, dtDatos.Rows(0).Item("IDTarea"))
                IDBodega = IIf(dtDatos.Rows(0).IsNull("IDBodega"), Nothing, dtDatos.Rows(0).Item("IDBodega"))
                IDCompania = IIf(dtDatos.Rows(0).IsNull("IDCompania"), Nothing, dtDatos.Rows(0).Item("IDCompania"))
                IDTipoMovimiento = IIf(dtDatos.Rows(0).IsNull("IDTipoMovimiento"), Nothing, dtDatos.Rows(0).Item("IDTipoMovimiento"))
                IDEstadoTarea = IIf(dtDatos.Rows(0).IsNull("IDEstadoTarea"), Nothing, dtDatos.Rows(0).Item("IDEstadoTarea"))
                IDProducto = IIf(dtDatos.Rows(0).IsNull("IDProducto"), Nothing, dtDatos.Rows(0).Item("IDProducto"))
                IDEstadoCalidad = IIf(dtDatos.Rows(0).IsNull("IDEstadoCalidad"), Nothing, dtDatos.Rows(0).Item("IDEstadoCalidad"))
                IDTipoContenedor = IIf(dtDatos.Rows(0).IsNull("IDTipoContenedor"), Nothing, dtDatos.Rows(0).Item("IDTipoContenedor"))
                Lote = IIf(dtDatos.Rows(0).IsNull("Lote"), Nothing, dtDatos.Rows(0).Item("Lote"))
                IDTipoLote = IIf(dtDatos.Rows(0).IsNull("IDTipoLote"), Nothing, dtDatos.Rows(0).Item("IDTipoLote"))
                UnidadXCaja = IIf(dtDatos.Rows(0).IsNull("UnidadXCaja"), Nothing, dtDatos.Rows(0).Item("UnidadXCaja"))
                CajaXConjunto = IIf(dtDatos.Rows(0).IsNull("CajaXConjunto"), Nothing, dtDatos.Rows(0).Item("CajaXConjunto"))
                CantidadRequerida = IIf(dtDatos.Rows(0).IsNull("CantidadRequerida"), Nothing, dtDatos.Rows(0).Item("CantidadRequerida"))
                CantidadPresurtida = IIf(dtDatos.Rows(0).IsNull("CantidadPresurtida"), Nothing, dtDatos.Rows(0).Item("CantidadPresurtida"))
                CantidadSurtida = IIf(dtDatos.Rows(0).IsNull("CantidadSurtida"), Nothing, dtDatos.Rows(0).Item("CantidadSurtida"))
                IDUsuario = IIf(dtDatos.Rows(0).IsNull("IDUsuario"), Nothing, dtDatos.Rows(0).Item("IDUsuario"))
                IDEquipo = IIf(dtDatos.Rows(0).IsNull("IDEquipo"), Nothing, dtDatos.Rows(0).Item("IDEquipo"))
                IDDocumentoSalida = IIf(dtDatos.Rows(0).IsNull("IDDocumentoSalida"), Nothing, dtDatos.Rows(0).Item("IDDocumentoSalida"))
                IDEmbarque = IIf(dtDatos.Rows(0).IsNull("IDEmbarque"), Nothing, dtDatos.Rows(0).Item("IDEmbarque"))
                IDDetalleEmbarque = IIf(dtDatos.Rows(0).IsNull("IDDetalleEmbarque"), Nothing, dtDatos.Rows(0).Item("IDDetalleEmbarque"))
                IDOrdenPresurtido = IIf(dtDatos.Rows(0).IsNull("IDOrdenPresurtido"), Nothing, dtDatos.Rows(0).Item("IDOrdenPresurtido"))
                SecuenciaCarga = IIf(dtDatos.Rows(0).IsNull("SecuenciaCarga"), Nothing, dtDatos.Rows(0).Item("SecuenciaCarga"))
                IDConjunto = IIf(dtDatos.Rows(0).IsNull("IDConjunto"), Nothing, dtDatos.Rows(0).Item("IDConjunto"))
                PrioridadPasilloSurtido = IIf(dtDatos.Rows(0).IsNull("PrioridadPasilloSurtido"), Nothing, dtDatos.Rows(0).Item("PrioridadPasilloSurtido"))
                NumeroPaquete = IIf(dtDatos.Rows(0).IsNull("NumeroPaquete"), Nothing, dtDatos.Rows(0).Item("NumeroPaquete"))
                NumeroSubpaquete = IIf(dtDatos.Rows(0).IsNull("NumeroSubpaquete"), Nothing, dtDatos.Rows(0).Item("NumeroSubpaquete"))
                Peso = IIf(dtDatos.Rows(0).IsNull("Peso"), Nothing, dtDatos.Rows(0).Item("Peso"))
                Volumen = IIf(dtDatos.Rows(0).IsNull("Volumen"), Nothing, dtDatos.Rows(0).Item("Volumen"))
                IDUbicacionOrigen = IIf(dtDatos.Rows(0).IsNull("IDUbicacionOrigen"), Nothing, dtDatos.Rows(0).Item("IDUbicacionOrigen"))
                IDUbicacionDestino = IIf(dtDatos.Rows(0).IsNull("IDUbicacionDestino"), Nothing, dtDatos.Rows(0).Item("IDUbicacionDestino"))
                IDAnden = IIf(dtDatos.Rows(0).IsNull("IDAnden"), Nothing, dtDatos.Rows(0).Item("IDAnden"))
                TiempoSurtido = IIf(dtDatos.Rows(0).IsNull("TiempoSurtido"), Nothing, dtDatos.Rows(0).Item("TiempoSurtido"))
                AsignaExistencias = IIf(dtDatos.Rows(0).IsNull("AsignaExistencias"), Nothing, dtDatos.Rows(0).Item("AsignaExistencias"))
                SurtidoInterno = IIf(dtDatos.Rows(0).IsNull("SurtidoInterno"), Nothing, dtDatos.Rows(0).Item("SurtidoInterno"))
                Fase = IIf(dtDatos.Rows(0).IsNull("Fase"), Nothing, dtDatos.Rows(0).Item("Fase"))
                AplicaSurtidoConsolidado = IIf(dtDatos.Rows(0).IsNull("AplicaSurtidoConsolidado"), Nothing, dtDatos.Rows(0).Item("AplicaSurtidoConsolidado"))
                EtiquetaMaestra = IIf(dtDatos.Rows(0).IsNull("EtiquetaMaestra"), Nothing, dtDatos.Rows(0).Item("EtiquetaMaestra"))
            Else
                ' A missing row counts as an error. _Err is set, the message names the key, and
                ' the properties keep their previous values, including the requested IDTarea.
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleTareaSurtido para IDTarea " & IDTarea
            End If
        End If

        ' dtDatos is assigned only when the read succeeded, so both disposals check for Nothing
        ' first.
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Filters the whole table by whichever of IDBodega, IDEmbarque, IDDetalleEmbarque and
    ''' SecuenciaCarga are non-zero or non-empty. "WHERE 1 = 1" lets each optional condition start
    ''' with AND. With none set, every row is returned, in no set order.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim GestorDB = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsDatos As DataSet

        strSQL = " SELECT IDTarea,IDBodega,IDCompania,IDTipoMovimiento,IDEstadoTarea,"
        strSQL = strSQL & " IDProducto,IDEstadoCalidad,IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja,"
        strSQL = strSQL & " CajaXConjunto,CantidadPresurtida,CantidadRequerida,"
        strSQL = strSQL & " CantidadSurtida,IDUsuario,IDEquipo,IDDocumentoSalida,"
        strSQL = strSQL & " IDEmbarque,IDDetalleEmbarque,IDOrdenPresurtido,SecuenciaCarga,"
        strSQL = strSQL & " IDConjunto,PrioridadPasilloSurtido,NumeroPaquete,NumeroSubpaquete,"
        strSQL = strSQL & " Peso, Volumen, IDUbicacionOrigen, IDUbicacionDestino,IDAnden,"
        strSQL = strSQL & " TiempoSurtido,AsignaExistencias,SurtidoInterno,Fase,"
        strSQL = strSQL & " AplicaSurtidoConsolidado,EtiquetaMaestra"
        strSQL = strSQL & " FROM DetalleTareaSurtido"

        strSQL = strSQL & " WHERE 1 = 1"

        If IDBodega <> Nothing Then
            strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
        End If
        If IDEmbarque <> Nothing Then
            strSQL = strSQL & " AND IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'"
        End If
        If IDDetalleEmbarque <> Nothing Then
            strSQL = strSQL & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        End If
        If SecuenciaCarga <> Nothing Then
            strSQL = strSQL & " AND SecuenciaCarga = " & SecuenciaCarga.ToString
        End If

        If _EsTransaccion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Comando)
        ElseIf _ConConexion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Conexion)
        Else
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido")
        End If

        _Err = GestorDB.Err
        _ErrorStr = GestorDB.ErrorStr
        GestorDB = Nothing

        Return dsDatos
    End Function

#Region " Combos "
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim strSQL As String


        Return strSQL
    End Function
#End Region

    ''' <summary>
    ''' Clears every persisted property and the error state. It leaves Comando, Conexion, their
    ''' flags and IDEstacion as they are, so the instance stays bound to the same transaction or
    ''' connection.
    ''' </summary>
    Private Sub _Reinicia()
        IDTarea = Nothing
        IDBodega = Nothing
        IDCompania = Nothing
        IDTipoMovimiento = Nothing
        IDEstadoTarea = Nothing
        IDProducto = Nothing
        IDEstadoCalidad = Nothing
        IDTipoContenedor = Nothing
        Lote = Nothing
        IDTipoLote = Nothing
        UnidadXCaja = Nothing
        CajaXConjunto = Nothing
        CantidadRequerida = Nothing
        CantidadPresurtida = Nothing
        CantidadSurtida = Nothing
        IDUsuario = Nothing
        IDEquipo = Nothing
        IDDocumentoSalida = Nothing
        IDEmbarque = Nothing
        IDDetalleEmbarque = Nothing
        IDOrdenPresurtido = Nothing
        SecuenciaCarga = Nothing
        IDConjunto = Nothing
        PrioridadPasilloSurtido = Nothing
        NumeroPaquete = Nothing
        NumeroSubpaquete = Nothing
        Peso = Nothing
        Volumen = Nothing
        IDUbicacionOrigen = Nothing
        IDUbicacionDestino = Nothing
        IDAnden = Nothing
        TiempoSurtido = Nothing
        AsignaExistencias = Nothing
        SurtidoInterno = Nothing
        Fase = Nothing
        AplicaSurtidoConsolidado = Nothing
        EtiquetaMaestra = Nothing

        _Err = False
        _ErrorStr = Nothing
    End Sub
    ''' <summary>
    ''' Counts the rows of one shipment detail, limited to SecuenciaCarga only when it is non-zero,
    ''' and returns the count as a Double.
    ''' </summary>
    Private Function _TotalTareasEmbarque() As Double
        Dim GestorDB
        Dim strSQL As String
        Dim dsDatos As DataSet
        Dim dtDatos As DataTable
        Dim nTotRegs As Integer = 0

        GestorDB = TipoDB("strConnSQL")

        strSQL = "SELECT Count(*) as nRegistros"
        strSQL = strSQL & " FROM DetalleTareaSurtido"
        strSQL = strSQL & " WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'" & _
                 " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        If SecuenciaCarga <> Nothing Then
            strSQL = strSQL & " AND SecuenciaCarga = " & SecuenciaCarga.ToString
        End If
        If _EsTransaccion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Comando)
        ElseIf _ConConexion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Conexion)
        Else
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido")
        End If

        ' Err and ErrorStr are written only on failure. A successful count leaves whatever an
        ' earlier call put there, so reset the state with Reinicia before relying on Err
        ' afterwards.
        If Not GestorDB.err Then
            dtDatos = dsDatos.Tables(0)
            If dtDatos.Rows.Count > 0 Then
                nTotRegs = IIf(dtDatos.Rows(0).IsNull("nRegistros"), Nothing, dtDatos.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = GestorDB.Err
            _ErrorStr = GestorDB.ErrorStr
        End If

        GestorDB = Nothing

        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If

        Return nTotRegs
    End Function
    ''' <summary>
    ''' Counts the rows of one shipment detail in state 7 or 8, optionally for one load sequence. It
    ''' reports errors the same way as _TotalTareasEmbarque.
    ''' </summary>
    Private Function _TotalTareasEmbarqueCanTer() As Double
        Dim GestorDB
        Dim strSQL As String
        Dim dsDatos As DataSet
        Dim dtDatos As DataTable
        Dim nTotRegs As Integer = 0

        GestorDB = TipoDB("strConnSQL")

        strSQL = "SELECT Count(*) as nRegistros"
        strSQL = strSQL & " FROM DetalleTareaSurtido"
        strSQL = strSQL & " WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'" & _
                 " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        strSQL = strSQL & " AND IDEstadoTarea in (7,8)"
        If SecuenciaCarga <> Nothing Then
            strSQL = strSQL & " AND SecuenciaCarga = " & SecuenciaCarga.ToString
        End If
        If _EsTransaccion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Comando)
        ElseIf _ConConexion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Conexion)
        Else
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido")
        End If

        If Not GestorDB.err Then
            dtDatos = dsDatos.Tables(0)
            If dtDatos.Rows.Count > 0 Then
                nTotRegs = IIf(dtDatos.Rows(0).IsNull("nRegistros"), Nothing, dtDatos.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = GestorDB.Err
            _ErrorStr = GestorDB.ErrorStr
        End If
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If
        GestorDB = Nothing
        Return nTotRegs
    End Function
    ''' <summary>
    ''' Counts the rows of the shipment detail still below state 7, with no sequence filter. Zero
    ''' means every row has reached 7 or above, or has a NULL state. Example: states 4, 7 and 8 give
    ''' 1.
    ''' </summary>
    Private Function _TotalTareasEmbarqueTerminadas() As Double
        Dim GestorDB
        Dim strSQL As String
        Dim dsDatos As DataSet
        Dim dtDatos As DataTable
        Dim nTotRegs As Integer = 0

        GestorDB = TipoDB("strConnSQL")

        strSQL = "SELECT Count(*) as nRegistros"
        strSQL = strSQL & " FROM DetalleTareaSurtido"
        strSQL = strSQL & " WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'" & _
                 " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        strSQL = strSQL & " AND IDEstadoTarea < 7"
        If _EsTransaccion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Comando)
        ElseIf _ConConexion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Conexion)
        Else
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido")
        End If

        If Not GestorDB.err Then
            dtDatos = dsDatos.Tables(0)
            If dtDatos.Rows.Count > 0 Then
                nTotRegs = IIf(dtDatos.Rows(0).IsNull("nRegistros"), Nothing, dtDatos.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = GestorDB.Err
            _ErrorStr = GestorDB.ErrorStr
        End If
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If
        GestorDB = Nothing
        Return nTotRegs
    End Function
    ''' <summary>
    ''' Counts rows of the Tarea table, not of DetalleTareaSurtido, with IDTipoTarea 5 and the same
    ''' pending state set, for one warehouse and company.
    ''' </summary>
    Private Function _CreaCadenaCuentaTareasPorSurtir() As String
        Dim strSQL As String
        strSQL = "SELECT Count(*) AS nRegistros FROM Tarea " & _
                 " WHERE IDBodega = " & IDBodega.ToString & _
                 " AND IDCompania = " & IDCompania.ToString & _
                 " AND IDTipoTarea = 5" & _
                 " AND IDEstadoTarea IN (1,2,3,4,6,12,14)"

        Return strSQL
    End Function
    ''' <summary>
    ''' Counts distinct IDAnden values among detail rows in the pending states across the whole
    ''' table, with no warehouse or company filter. Rows with NULL IDAnden form one group and add 1
    ''' to the count.
    ''' </summary>
    Private Function _CreaCadenaCuentaAndenesPorSurtir() As String
        Dim strSQL As String
        strSQL = "SELECT Count(*) as nRegistros" & _
                 " FROM (SELECT IDAnden FROM DetalleTareaSurtido" & _
                 " WHERE IDEstadoTarea IN (1,2,3,4,6,12,14)" & _
                 " GROUP BY IDAnden) as Andenes"

        Return strSQL
    End Function
    ''' <summary>
    ''' Counts Tarea rows of type 5 in state 5 for one warehouse and company.
    ''' </summary>
    Private Function _CreaCadenaCuentaTareasEnProcesoSurtido() As String
        Dim strSQL As String
        strSQL = "SELECT Count(*) AS nRegistros FROM Tarea " & _
                 " WHERE IDBodega = " & IDBodega.ToString & _
                 " AND IDCompania = " & IDCompania.ToString & _
                 " AND IDTipoTarea = 5 " & _
                 " AND IDEstadoTarea = 5 "

        Return strSQL
    End Function
    ''' <summary>
    ''' Counts distinct docks among state-5 detail rows across the whole table; NULL docks count as
    ''' one.
    ''' </summary>
    Private Function _CreaCadenaCuentaAndenesEnProcesoSurtido() As String
        Dim strSQL As String
        strSQL = "SELECT Count(*) as nRegistros" & _
                 " FROM (SELECT IDAnden FROM DetalleTareaSurtido" & _
                 " WHERE IDEstadoTarea = 5 " & _
                 " GROUP BY IDAnden) as Andenes"

        Return strSQL
    End Function
    ''' <summary>
    ''' Counts state-10 rows of one shipment detail, the rows that ConfirmaCancelacion would
    ''' promote.
    ''' </summary>
    Private Function _CreaCadenaCuentaTareasConfirmaCancelacion() As String
        Dim strSQL As String
        strSQL = "SELECT Count(*) as nRegistros" & _
                 " FROM  DetalleTareaSurtido" & _
                 " WHERE IDEstadoTarea = 10 " & _
                 " AND IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'" & _
                 " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        Return strSQL
    End Function
    ''' <summary>
    ''' Pending rows of one shipment detail, using the same state set as the detail lists. Variant B
    ''' below also counts state 5: states 4, 5 and 7 give 1 here and 2 in B.
    ''' </summary>
    Private Function _CreaCadenaCuentaDetalleTareaPorSurtirPorEmbarque() As String
        Dim strSQL As String
        strSQL = "SELECT Count(*) AS nRegistros FROM DetalleTareaSurtido" & _
        " WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'" & _
        " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString & _
        " AND IDEstadoTarea IN (1,2,3,4,6,12,14)"

        Return strSQL
    End Function
    Private Function _CreaCadenaCuentaDetalleTareaPorSurtirPorEmbarqueB() As String
        Dim strSQL As String
        strSQL = "SELECT Count(*) AS nRegistros FROM DetalleTareaSurtido" & _
        " WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'" & _
        " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString & _
        " AND IDEstadoTarea IN (1,2,3,4,5,6,12,14)"

        Return strSQL
    End Function
    ''' <summary>
    ''' Counts the rows carrying one master label. A Nothing label becomes = '' and does not match
    ''' NULL.
    ''' </summary>
    Private Function _CreaCadenaCuentaTareasDeEtiqMtra() As String
        Dim strSQL As String
        strSQL = "SELECT Count(*) AS nRegistros FROM DetalleTareaSurtido" & _
                 " WHERE EtiquetaMaestra = '" & _TextoSQL(EtiquetaMaestra) & "'"

        Return strSQL
    End Function

    ''' <summary>
    ''' Maps each OpcionCuenta value to its query text; every value has a branch.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim strSQL As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaTareasPorSurtir
                strSQL = _CreaCadenaCuentaTareasPorSurtir()
            Case OpcionCuenta.CuentaAndenesPorSurtir
                strSQL = _CreaCadenaCuentaAndenesPorSurtir()
            Case OpcionCuenta.CuentaTareasEnProcesoSurtido
                strSQL = _CreaCadenaCuentaTareasEnProcesoSurtido()
            Case OpcionCuenta.CuentaAndenesEnProcesoSurtido
                strSQL = _CreaCadenaCuentaAndenesEnProcesoSurtido()
            Case OpcionCuenta.CuentaTareasConfirmaCancelacion
                strSQL = _CreaCadenaCuentaTareasConfirmaCancelacion()
            Case OpcionCuenta.CuentaDetalleTareaPorSurtirPorEmbarque
                strSQL = _CreaCadenaCuentaDetalleTareaPorSurtirPorEmbarque()
            Case OpcionCuenta.CuentaDetalleTareaPorSurtirPorEmbarqueB
                strSQL = _CreaCadenaCuentaDetalleTareaPorSurtirPorEmbarqueB()
            Case OpcionCuenta.CuentaTareasDeEtiqMtra
                strSQL = _CreaCadenaCuentaTareasDeEtiqMtra()
            Case OpcionCuenta.AgrupaTareasPorPalletParaUnaUbicacion
                strSQL = _CreaCadenaAgrupaTareasPorPalletParaUnaUbicacion()
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Runs the chosen query and returns column nRegistros of the first row. It returns 0 when
    ''' there is no row or the value is NULL. Reads go through Comando when set and otherwise
    ''' through the default connection; Conexion is not consulted here.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim GestorDB
        Dim strSQL, cadOuter As String
        Dim dsDatos As DataSet
        Dim dtDatos As DataTable
        Dim nTotRegs As Integer = 0

        GestorDB = TipoDB("strConnSQL")
        cadOuter = General_Module.CadenaOuter
        ' strSQL is still Nothing at this point, and & treats Nothing as an empty string, so the
        ' result is just the builder's text.
        strSQL = strSQL & _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion = True Then
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido", Comando)
        Else
            dsDatos = GestorDB.SeleccionaDB(strSQL, "DetalleTareaSurtido")
        End If

        If Not GestorDB.err Then
            dtDatos = dsDatos.Tables(0)
            If dtDatos.Rows.Count > 0 Then
                nTotRegs = IIf(dtDatos.Rows(0).IsNull("nRegistros"), Nothing, dtDatos.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = GestorDB.Err
            _ErrorStr = GestorDB.ErrorStr
        End If

        GestorDB = Nothing

        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If

        Return nTotRegs
    End Function
    ''' <summary>
    ''' Finds the load sequence before SecuenciaCargaActual through the
    ''' UltimaSecuenciaEmbarqueLiberada query. As a side effect it overwrites this instance's
    ''' IDEmbarque, IDDetalleEmbarque and SecuenciaCarga properties. The result goes to
    ''' SecuenciaCargaAnterior, which keeps the caller's value when nothing is found.
    ''' </summary>
    Private Sub _ObtieneSecuenciaAnterior(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As Long, ByVal SecuenciaCargaActual As Long, ByRef SecuenciaCargaAnterior As Long)
        Dim dsDatos As DataSet
        Dim dtDatos As DataTable

        Me.IDEmbarque = IDEmbarque
        Me.IDDetalleEmbarque = IDDetalleEmbarque
        Me.SecuenciaCarga = SecuenciaCargaActual
        dsDatos = Selecciona(TipoConsulta.UltimaSecuenciaEmbarqueLiberada)

        ' Err is read right after Selecciona copied the gestor's error into _Err.
        If Not Err Then
            dtDatos = dsDatos.Tables(0)

            If dtDatos.Rows.Count > 0 Then
                ' Because of the GROUP BY, an empty result, rather than a NULL value, signals that
                ' no earlier sequence exists; that is what routes control to the error branch.
                SecuenciaCargaAnterior = dtDatos.Rows(0).Item("SecuenciaCarga")
            Else
                _Err = True
                _ErrorStr = "No existe una secuencia de embarque anterior para el embarque,detalleembarque,secuenciacarga" & IDEmbarque & "," & IDDetalleEmbarque.ToString & "," & SecuenciaCargaActual.ToString
            End If
        Else
            _Err = True
            _ErrorStr = ErrorStr
        End If

        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If
    End Sub

    Private Sub _CancelaSurtido()

    End Sub

#Region "Metodos que SI se Exponen"
    ''' <summary>
    ''' The public members below only forward to the private implementations and add no checks.
    ''' Every precondition described on a private method therefore applies to the caller.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Overloads Sub Elimina(ByVal TipoEliminacion As TipoElimina)
        _Elimina(TipoEliminacion)
    End Sub
    Public Overloads Sub Elimina()
        _Elimina()
    End Sub
    Public Overloads Sub Modifica()
        _Modifica()
    End Sub
    Public Overloads Sub Modifica(ByVal TipoModicacion As TipoModicacion)
        _Modifica(TipoModicacion)
    End Sub
    Public Overloads Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    Public Overloads Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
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

    Public Overloads Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Overloads Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("Nombre", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    Public Sub Reinicia()
        _Reinicia()
    End Sub
    ''' <summary>
    ''' The Double from the private count is narrowed to Integer on return.
    ''' </summary>
    Public Function TotalTareasEmbarque() As Integer
        Return _TotalTareasEmbarque()
    End Function
    Public Function TotalTareasEmbarqueCanTer() As Integer
        Return _TotalTareasEmbarqueCanTer()
    End Function
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
    ''' <summary>
    ''' Callers should expect IDEmbarque, IDDetalleEmbarque and SecuenciaCarga on this instance to
    ''' change after the call.
    ''' </summary>
    Public Sub ObtieneSecuenciaAnterior(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As Long, ByVal SecuenciaCargaActual As Long, ByRef SecuenciaCargaAnterior As Long)
        _ObtieneSecuenciaAnterior(IDEmbarque, IDDetalleEmbarque, SecuenciaCargaActual, SecuenciaCargaAnterior)
    End Sub
    Public Function TotalTareasEmbarqueTerminadas() As Integer
        Return _TotalTareasEmbarqueTerminadas()
    End Function

#End Region

End Class
