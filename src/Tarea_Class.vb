' Maps rows of the Tarea table to properties and builds the SQL that inserts, updates, deletes and
' queries them. It covers picking tasks (type 5, detailed in DetalleTareaSurtido) and type 6 tasks
' (detailed in DetalleTareaResurtido). Each public member forwards to a private one, which
' composes a statement from the current property values and runs it through the object returned by
' TipoDB("strConnSQL"). That object's Err and ErrorStr are then copied into _Err and _ErrorStr for
' the caller to inspect. Assigning Comando routes every statement through that command, while
' assigning Conexion affects only the queries, and neither flag is cleared once set. The strDB
' application setting ("SQL", "ORA" or "DB2") picks dialect-specific fragments, and most variants
' read their filters from properties the caller must set first.
Imports Microsoft.VisualBasic
Imports System.Configuration
Imports System.Web

Public Class Tarea_Class : Inherits EntidadGenerica_Class

    Private _IDTareaDiscriminar As String

    ''' <summary>
    ''' Both routing flags start false, so until Comando or Conexion is assigned every call uses the
    ''' one-argument EjecutaDB and two-argument SeleccionaDB overloads; the property setters below
    ''' are the only places that turn them on.
    ''' </summary>
    Public Sub New()
        _EsTransaccion = False
        _ConConexion = False
    End Sub
    Private _Comando As Object
    ''' <summary>
    ''' Assigning Comando, even to Nothing, turns on _EsTransaccion; from then on inserts, updates,
    ''' deletes, queries and MinimaPrioridad all pass this object to the data layer, and in queries
    ''' it wins over Conexion.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Valor As Object)
            _Comando = Valor
            _EsTransaccion = True
        End Set
    End Property
    Private _EsTransaccion As Boolean
    Private _Conexion As Object
    ''' <summary>
    ''' Assigning Conexion turns on _ConConexion, which only the SeleccionaDB paths read; inserts,
    ''' updates, deletes and MinimaPrioridad ignore it and use the plain overload unless Comando is
    ''' also set.
    ''' </summary>
    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(ByVal Valor As Object)
            _Conexion = Valor
            _ConConexion = True
        End Set
    End Property
    Private _ConConexion As Boolean

    ''' <summary>
    ''' _IDTarea through _Mensaje mirror the eleven Tarea columns written by Agrega and Modifica and
    ''' loaded by SeleccionaProceso; the fields from _IDEmbarque on never reach the INSERT or the
    ''' full UPDATE and serve only as filters, ordering or SQL fragments for the variant statements.
    ''' </summary>
    Private _IDTarea As String
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoTarea As Integer
    Private _IDEstadoArmado As Integer
    Private _IDEquipo As Long
    Private _FechaHora As Date
    Private _Prioridad As Integer
    Private _IDEstadoTarea As Integer
    Private _IDUsuario As String
    Private _Mensaje As String
    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Long
    Private _IDOrdenPresurtido As String
    Private _SecuenciaCarga As Long
    ''' <summary>
    ''' Raw SQL fragment appended right after the column name, so it must carry its own operator and
    ''' operand, e.g. "IN (1,4)" yields "AND T.IDEstadoTarea IN (1,4)"; _LstTiposMovto works the
    ''' same way against DetTar.IDTipoMovimiento.
    ''' </summary>
    Private _LstEstadosTarea As String
    Private _LstTiposMovto As String
    Private _IDTipoIngreso As Integer
    Private _IDProducto As String
    Private _IDUbicacion As Long
    Private _IDEstacion As Integer
    Private _IDEstacionOrigen As Integer
    ''' <summary>
    ''' Value substituted for a null PrioridadPasilloSurtido by ISNULL, NVL or VALUE in both
    ''' filtering and ordering; with 99, a detail row that has no aisle priority compares and sorts
    ''' as 99.
    ''' </summary>
    Private _MaxPrioridad As Long
    Private _CadenaPrioridadReabasto As String
    ''' <summary>
    ''' Filled only by SeleccionaProceso from the TipoTarea and EstadoTarea joins, which is why
    ''' these two have no setter.
    ''' </summary>
    Private _NombreTipoTarea As String
    Private _NombreEstadoTarea As String
    ''' <summary>
    ''' Chooses the extra location filter of the consolidated picking query: "UbicacionSIProductoNO"
    ''' or "UbicacionNO"; any other non-empty value adds no condition.
    ''' </summary>
    Private _TipoConsultaSurtidoCons As String
    ''' <summary>
    ''' When set, replaces the whole default ORDER BY list of both picking-queue queries, so it must
    ''' be a complete, valid column list for that SELECT.
    ''' </summary>
    Private _CadenaPrioridadSurtido As String
    Private _NumeroPaquete As Long
    Private _PrioridadPasilloSurtido As Long
    Public Property IDTareaDiscriminar() As String
        Get
            Return _IDTareaDiscriminar
        End Get
        Set(ByVal Valor As String)
            _IDTareaDiscriminar = Valor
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
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Valor As Long)
            _IDBodega = Valor
        End Set
    End Property
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Valor As Long)
            _IDCompania = Valor
        End Set
    End Property
    Public Property IDTipoTarea() As Integer
        Get
            Return _IDTipoTarea
        End Get
        Set(ByVal Valor As Integer)
            _IDTipoTarea = Valor
        End Set
    End Property
    Public Property IDEstadoArmado() As Integer
        Get
            Return _IDEstadoArmado
        End Get
        Set(ByVal Valor As Integer)
            _IDEstadoArmado = Valor
        End Set
    End Property
    Public Property IDEquipo() As Integer
        Get
            Return _IDEquipo
        End Get
        Set(ByVal Valor As Integer)
            _IDEquipo = Valor
        End Set
    End Property
    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Valor As Date)
            _FechaHora = Valor
        End Set
    End Property
    Public Property Prioridad() As Integer
        Get
            Return _Prioridad
        End Get
        Set(ByVal Valor As Integer)
            _Prioridad = Valor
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
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Valor As String)
            _IDUsuario = Valor
        End Set
    End Property
    Public Property Mensaje() As String
        Get
            Return _Mensaje
        End Get
        Set(ByVal Valor As String)
            _Mensaje = Valor
        End Set
    End Property
    Public Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal Valor As String)
            _IDEmbarque = Valor
        End Set
    End Property
    Public Property IDDetalleEmbarque() As Long
        Get
            Return _IDDetalleEmbarque
        End Get
        Set(ByVal Valor As Long)
            _IDDetalleEmbarque = Valor
        End Set
    End Property
    Public Property IDOrdenPresurtido() As String
        Get
            Return _IDOrdenPresurtido
        End Get
        Set(ByVal Valor As String)
            _IDOrdenPresurtido = Valor
        End Set
    End Property
    Public Property SecuenciaCarga() As Long
        Get
            Return _SecuenciaCarga
        End Get
        Set(ByVal Valor As Long)
            _SecuenciaCarga = Valor
        End Set
    End Property
    Public Property LstEstadosTarea() As String
        Get
            Return _LstEstadosTarea
        End Get
        Set(ByVal Valor As String)
            _LstEstadosTarea = Valor
        End Set
    End Property
    Public Property LstTiposMovto() As String
        Get
            Return _LstTiposMovto
        End Get
        Set(ByVal Valor As String)
            _LstTiposMovto = Valor
        End Set
    End Property
    Public Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal Valor As Integer)
            _IDTipoIngreso = Valor
        End Set
    End Property
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Valor As String)
            _IDProducto = Valor
        End Set
    End Property
    Public Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal Valor As Long)
            _IDUbicacion = Valor
        End Set
    End Property
    Public Property IDEstacion() As Integer
        Get
            Return _IDEstacion
        End Get
        Set(ByVal Valor As Integer)
            _IDEstacion = Valor
        End Set
    End Property
    Public Property IDEstacionOrigen() As Integer
        Get
            Return _IDEstacionOrigen
        End Get
        Set(ByVal Valor As Integer)
            _IDEstacionOrigen = Valor
        End Set
    End Property
    Public Property MaxPrioridad() As Long
        Get
            Return _MaxPrioridad
        End Get
        Set(ByVal Valor As Long)
            _MaxPrioridad = Valor
        End Set
    End Property
    Public Property CadenaPrioridadReabasto() As String
        Get
            Return _CadenaPrioridadReabasto
        End Get
        Set(ByVal Valor As String)
            _CadenaPrioridadReabasto = Valor
        End Set
    End Property
    Public ReadOnly Property NombreTipoTarea() As String
        Get
            Return _NombreTipoTarea
        End Get
    End Property
    Public ReadOnly Property NombreEstadoTarea() As String
        Get
            Return _NombreEstadoTarea
        End Get
    End Property
    Public Property TipoConsultaSurtidoCons() As String
        Get
            Return _TipoConsultaSurtidoCons
        End Get
        Set(ByVal Valor As String)
            _TipoConsultaSurtidoCons = Valor
        End Set
    End Property
    Public Property CadenaPrioridadSurtido() As String
        Get
            Return _CadenaPrioridadSurtido
        End Get
        Set(ByVal Valor As String)
            _CadenaPrioridadSurtido = Valor
        End Set
    End Property
    Public Property NumeroPaquete() As Long
        Get
            Return _NumeroPaquete
        End Get
        Set(ByVal Valor As Long)
            _NumeroPaquete = Valor
        End Set
    End Property
    Public Property PrioridadPasilloSurtido() As Long
        Get
            Return _PrioridadPasilloSurtido
        End Get
        Set(ByVal Valor As Long)
            _PrioridadPasilloSurtido = Valor
        End Set
    End Property

    Private Enum TipoBusqueda
        IDTarea
        IDBodega
        IDCompania
        IDTipoTarea
        IDEstadoArmado
        IDEquipo
        FechaHora
        Prioridad
        IDEstadoTarea
        IDUsuario
        Mensaje
    End Enum
    ''' <summary>
    ''' Each member picks one SELECT in _CreaCadenaConsulta; the filters of that statement come from
    ''' the properties read in its branch, never from arguments.
    ''' </summary>
    Public Enum TipoConsulta
        PorProcesarXCola
        SurtidoXProcesarUsuario
        AtiendeTareaIngreso
        SecuenciaDeSurtido
        MonitoreoTarea
        DepuraResurtido
        TareaAResurtir
        TodoDeDetalleEmbarque
        PorLlave
        SurtidoAtrapadoUsuario
        TodoDeDetalleEmbarqueSTT
        SurtidoConsXProcesarUsuario
        BodegasCompanias
        PorProcesarXColaSurtidoEmbarque
        TareasPorCancelar
        TareasPorReprocesar
    End Enum
    ' Ids of the TipoTarea and EstadoTarea rows as this class's SQL uses them (picking tasks are
    ' type 5; capturada 1, en proceso 4; cancelled 10, cancellation confirmed 11).
    Public Enum TipoTarea
        Surtido = 5
    End Enum
    Public Enum EstadoTarea
        Capturada = 1
        Pendiente = 3
        Proceso = 4
        CanceladaEnAplicacion = 10
        CanceladaEnConfirmacion = 11
    End Enum
    ''' <summary>
    ''' Picks the bulk DELETE built by _CreaCadenaElimina; the parameterless Elimina instead removes
    ''' only the row whose key is IDTarea.
    ''' </summary>
    Public Enum TipoElimina
        TodoNoEnDetalleSurtido
        TodoDeDetalleEmbarque
        EliminaTareasSinDetalle
        CamionRemision
    End Enum
    ''' <summary>
    ''' Picks the bulk UPDATE returned by _CreaCadenaModificacion; the parameterless Modifica
    ''' instead rewrites every column of the row keyed by IDTarea.
    ''' </summary>
    Public Enum TipoModificacion
        ConfirmaCancelacion
        LiberacionTareas
        ApartaTarea
        TareasConfirmarCancelacion
        ReprocesaTareas
        ReporcesaTareasSinExi
        DesAsociaReabastoUsuario
        LiberaSecuenciaCarga
        DesApartaTareas
        LiberaTareasDePaqueteUsuarioEquipo
        CancelaSurtido
        ModificaPrioridad
    End Enum
    ''' <summary>
    ''' Doubles each single quote so a text value can sit between quotes in the SQL, e.g. A'B
    ''' becomes A''B; Nothing is returned unchanged and VB concatenation treats it as an empty
    ''' string.
    ''' </summary>
    Private Function _ValorTexto(ByVal Valor As String) As String
        If Valor Is Nothing Then Return Nothing
        Return Valor.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Builds one INSERT carrying all eleven Tarea columns from the current properties; numbers go
    ''' unquoted and text goes through _ValorTexto inside quotes.
    ''' </summary>
    Private Sub _Agrega()
        Dim Con As Object = TipoDB("strConnSQL")
        Dim Cadena As String

        Cadena = "INSERT INTO Tarea (IDTarea,IDBodega,IDCompania,IDTipoTarea,"
        Cadena = Cadena & " IDEstadoArmado,IDEquipo,FechaHora,Prioridad,IDEstadoTarea,IDUsuario,Mensaje)"
        Cadena = Cadena & " VALUES ('" & _ValorTexto(IDTarea) & "',"
        Cadena = Cadena & IDBodega.ToString & ","
        Cadena = Cadena & IDCompania.ToString & ","
        Cadena = Cadena & IDTipoTarea.ToString & ","
        Cadena = Cadena & IDEstadoArmado.ToString & ","
        ' Comparing a numeric value with Nothing in VB compares it with zero, so an IDEquipo of 0
        ' is stored as NULL rather than 0.
        Cadena = Cadena & IIf(IDEquipo = Nothing, "NULL", IDEquipo.ToString) & ","
        Cadena = Cadena & FormateaFechaHora(FechaHora) & ","
        Cadena = Cadena & Prioridad.ToString & ","
        Cadena = Cadena & IDEstadoTarea.ToString & ","
        ' For strings, = Nothing is true for both Nothing and an empty string, so either one is
        ' written as NULL; the same holds for Mensaje.
        Cadena = Cadena & IIf(IDUsuario = Nothing, "NULL", "'" & _ValorTexto(IDUsuario) & "'") & ","
        Cadena = Cadena & IIf(Mensaje = Nothing, "NULL", "'" & _ValorTexto(Mensaje) & "'") & ")"

        ' With Comando set, the statement runs on that command alongside the caller's other
        ' statements there; otherwise EjecutaDB receives only the text.
        If _EsTransaccion Then
            Con.EjecutaDB(Cadena, Comando)
        Else
            Con.EjecutaDB(Cadena)
        End If

        ' Failures are not raised here: the data object's flag and message are copied, so callers
        ' inspect _Err and _ErrorStr after each call instead of relying on an exception.
        _Err = Con.Err
        _ErrorStr = Con.ErrorStr

        Cadena = Nothing
        Con = Nothing
    End Sub
    ''' <summary>
    ''' Deletes only the row whose key equals IDTarea; every other property is ignored.
    ''' </summary>
    Private Sub _Elimina()
        Dim Con As Object = TipoDB("strConnSQL")
        Dim Cadena As String

        Cadena = "DELETE FROM Tarea"
        Cadena = Cadena & " WHERE IDTarea = '" & _ValorTexto(IDTarea) & "'"

        If _EsTransaccion Then
            Con.EjecutaDB(Cadena, Comando)
        Else
            Con.EjecutaDB(Cadena)
        End If

        _Err = Con.Err
        _ErrorStr = Con.ErrorStr

        Cadena = Nothing
        Con = Nothing
    End Sub
    ''' <summary>
    ''' Returns the DELETE text for the chosen variant, reading IDEmbarque, IDDetalleEmbarque,
    ''' IDBodega, IDCompania or IDTarea as each branch needs.
    ''' </summary>
    Private Function _CreaCadenaElimina( _
        ByVal TipoEliminacion As Tarea_Class.TipoElimina) As Object
        Dim StrCadena As String
        ' Takes the first value of the strDB application setting; if the key is absent, GetValues
        ' returns Nothing and the GetValue call throws.
        Dim strTipoDB As String = ConfigurationSettings.AppSettings.GetValues _
            ("strDB").GetValue(0)

        Select Case TipoEliminacion
            Case LORSANIX.Tarea_Class.TipoElimina.TodoNoEnDetalleSurtido

                ' Removes picking tasks (type 5) that have no row at all in DetalleTareaSurtido.
                StrCadena = "DELETE FROM Tarea"
                StrCadena = StrCadena & " WHERE IDTipoTarea = 5"
                StrCadena = StrCadena & " AND IDTarea NOT IN ( SELECT IDTarea"
                StrCadena = StrCadena & " FROM DetalleTareaSurtido)"

            Case LORSANIX.Tarea_Class.TipoElimina.TodoDeDetalleEmbarque

                ' SQL Server accepts the T-SQL DELETE ... FROM join form; other dialects get an
                ' equivalent IN subquery. Both remove picking tasks that have a detail row for the
                ' given shipment and shipment line.
                If strTipoDB = "SQL" Then
                    StrCadena = " DELETE Tarea"
                    StrCadena = StrCadena & " FROM  Tarea Inner Join detalletareaSurtido  "
                    StrCadena = StrCadena & " ON Tarea.IDTarea = detalletareaSurtido.IDTarea "
                    StrCadena = StrCadena & " WHERE IDTipoTarea = 5"
                    StrCadena = StrCadena & " AND   idembarque = '" & _ValorTexto(IDEmbarque) & "'"
                    StrCadena = StrCadena & " AND   iddetalleembarque =  " & IDDetalleEmbarque.ToString
                Else
                    StrCadena = "DELETE FROM Tarea"
                    StrCadena = StrCadena & " WHERE IDTipoTarea = 5"
                    StrCadena = StrCadena & " AND IDTarea IN ( SELECT IDTarea"
                    StrCadena = StrCadena & " FROM DetalleTareaSurtido"
                    StrCadena = StrCadena & " WHERE  IDEmbarque = '" & _ValorTexto(IDEmbarque) & "'"
                    StrCadena = StrCadena & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString & ")"
                End If
            Case LORSANIX.Tarea_Class.TipoElimina.EliminaTareasSinDetalle
                ' Removes type 6 tasks of the warehouse and company that have no
                ' DetalleTareaResurtido row there and are not referenced by ConjuntoTarea.
                StrCadena = " DELETE FROM Tarea "
                StrCadena = StrCadena & " WHERE idtipotarea = 6"
                StrCadena = StrCadena & " AND idbodega = " & IDBodega.ToString
                StrCadena = StrCadena & " AND idcompania = " & IDCompania.ToString
                StrCadena = StrCadena & " AND idtarea NOT IN  (SELECT idtarea "
                StrCadena = StrCadena & " FROM DetalleTareaResurtido"
                StrCadena = StrCadena & " WHERE idbodega = " & IDBodega.ToString
                StrCadena = StrCadena & " AND idcompania = " & IDCompania.ToString & ")"
                ' The IS NOT NULL guard matters: a NOT IN list containing a NULL makes the test
                ' unknown for every row, and then nothing would be deleted.
                StrCadena &= " AND IDTarea NOT IN (SELECT IDTarea FROM ConjuntoTarea where IDTarea IS NOT NULL)"

            Case LORSANIX.Tarea_Class.TipoElimina.CamionRemision
                ' Deletes the single task only while its state is 8 or 9; in any other state the
                ' statement matches no row.
                StrCadena = " DELETE FROM Tarea "
                StrCadena = StrCadena & " WHERE idtarea = '" & _ValorTexto(IDTarea) & "'"
                StrCadena = StrCadena & " AND idestadotarea in(8,9) "
        End Select


        Return StrCadena
    End Function

    ''' <summary>
    ''' Same execution and error-copy pattern as _Agrega, with the text taken from
    ''' _CreaCadenaElimina.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As Tarea_Class.TipoElimina)
        Dim Con As Object = TipoDB("strConnSQL")
        Dim Cadena As String = _CreaCadenaElimina(TipoEliminacion)

        If _EsTransaccion Then

            Con.EjecutaDB(Cadena, Comando)

        Else

            Con.EjecutaDB(Cadena)

        End If

        _Err = Con.Err
        _ErrorStr = Con.ErrorStr
        Cadena = Nothing
        Con = Nothing

    End Sub
    ''' <summary>
    ''' Rewrites every non-key column of the row keyed by IDTarea from the properties. A caller
    ''' changing one field should first load the rest, e.g. with SeleccionaProceso; otherwise unset
    ''' numbers are written as 0, IDEquipo as NULL and unset text as NULL.
    ''' </summary>
    Private Sub _Modifica()
        Dim Con As Object = TipoDB("strConnSQL")
        Dim Cadena As String

        Cadena = "UPDATE Tarea SET "
        Cadena = Cadena & " IDBodega = " & IDBodega.ToString & ","
        Cadena = Cadena & " IDCompania = " & IDCompania.ToString & ","
        Cadena = Cadena & " IDTipoTarea = " & IDTipoTarea.ToString & ","
        Cadena = Cadena & " IDEstadoArmado = " & IDEstadoArmado.ToString & ","
        Cadena = Cadena & " IDEquipo = " & IIf(IDEquipo = Nothing, "NULL", IDEquipo.ToString) & ","
        Cadena = Cadena & " FechaHora = " & FormateaFechaHora(FechaHora) & ","
        Cadena = Cadena & " Prioridad = " & Prioridad.ToString & ","
        Cadena = Cadena & " IDEstadoTarea = " & IDEstadoTarea.ToString & ","
        Cadena = Cadena & " IDUsuario = " & IIf(IDUsuario = Nothing, "NULL", "'" & _ValorTexto(IDUsuario) & "'") & ","
        Cadena = Cadena & " Mensaje = " & IIf(Mensaje = Nothing, "NULL", "'" & _ValorTexto(Mensaje) & "'")
        Cadena = Cadena & " WHERE IDTarea = '" & _ValorTexto(IDTarea) & "'"

        If _EsTransaccion Then
            Con.EjecutaDB(Cadena, Comando)
        Else
            Con.EjecutaDB(Cadena)
        End If

        _Err = Con.Err
        _ErrorStr = Con.ErrorStr

        Cadena = Nothing
        Con = Nothing
    End Sub
    ''' <summary>
    ''' Builds the statement for the SQL dialect as a T-SQL UPDATE ... FROM joined to a derived
    ''' table of task ids, assembled from the innermost subquery outward.
    ''' </summary>
    Private Function _CreaCadenaModReprocesaTareas() As String
        Dim strTipoDB As String = ConfigurationSettings.AppSettings.GetValues _
       ("strDB").GetValue(0)

        Select Case strTipoDB
            Case "SQL"

                'Modificamos las tareas que estan en estado enproceso (4) y que tengan ubicacion (no pasillo),
                'pero que no exista inventario en dicha ubicacion, para pasarla a capturada (1)
                Dim strCadena As String = " Update Tarea Set IDEstadoTarea = 1"
                strCadena &= " From "
                strCadena &= " Tarea Inner Join ("
                strCadena &= " Select"
                strCadena &= " Tareas.IDTarea"
                strCadena &= " From "
                strCadena &= " (Select "
                strCadena &= " Distinct DetalleTareasurtido.IDTarea, DetalleTareasurtido.IDEstadoTarea, DetalleTareasurtido.IDTipoMovimiento,"
                strCadena &= " DetalleTareasurtido.IDProducto, DetalleTareasurtido.IDBodega, DetalleTareasurtido.IDCompania,"
                strCadena &= " DetalleTareasurtido.IDUbicacionOrigen, DetalleTareasurtido.IDUbicacionDestino"
                strCadena &= " From "
                strCadena &= " DetalleTareasurtido Inner Join ("
                strCadena &= " Select "
                strCadena &= " Distinct PasilloSurtido.IDCompania, PasilloSurtido.IDProducto, PasilloSurtido.IDBodega"
                strCadena &= " From "
                strCadena &= " PasilloSurtido Inner Join ("
                strCadena &= " Select "
                strCadena &= " Distinct Conjunto.IDCompania, Conjunto.IDProducto, Conjunto.IDBodega, Conjunto.IDUbicacion"
                strCadena &= " From "
                ' Innermost set: stock rows in Conjunto that have a location and no ConjuntoTarea
                ' link of a type other than 5; the LEFT JOIN followed by IS NULL keeps only the
                ' unlinked rows.
                strCadena &= " Conjunto left join (Select IDConjunto from ConjuntoTarea where IDTipoTarea <> 5) ConjuntoTarea on Conjunto.IDConjunto = ConjuntoTarea.IDConjunto "
                strCadena &= " Where"
                strCadena &= " Conjunto.IDUbicacion is not Null and"
                strCadena &= " ConjuntoTarea.IDConjunto is Null) Conjunto on PasilloSurtido.IDCompania = Conjunto.IDCompania and"
                strCadena &= " PasilloSurtido.IDProducto = Conjunto.IDProducto and"
                strCadena &= " PasilloSurtido.IDBodega = Conjunto.IDBodega and "
                ' Joining that set with PasilloSurtido on company, product, warehouse and location
                ' yields the products whose picking-aisle location currently holds such stock.
                strCadena &= " PasilloSurtido.IDUbicacion = Conjunto.IDUbicacion) PasilloSurtido"
                strCadena &= " On DetalleTareasurtido.IDCompania = PasilloSurtido.IDCompania and"
                strCadena &= " DetalleTareasurtido.IDProducto = PasilloSurtido.IDProducto and "
                strCadena &= " DetalleTareasurtido.IDBodega = PasilloSurtido.IDBodega"
                strCadena &= " Where"
                ' Detail rows of those products with movement type 2 or 3 and detail state 4
                ' become the candidate tasks.
                strCadena &= " DetalleTareasurtido.idtipomovimiento in (2,3) and "
                strCadena &= " DetalleTareasurtido.idestadotarea = 4) Tareas left Join "
                ' The outer LEFT JOIN checks each candidate's origin location against the
                ' product's PasilloSurtido rows. IS NULL keeps the candidates whose origin is not
                ' one of those locations, and their Tarea rows are set to state 1.
                strCadena &= " PasilloSurtido on Tareas.IDCompania = PasilloSurtido.IDCompania and "
                strCadena &= " Tareas.IDProducto = PasilloSurtido.IDProducto and"
                strCadena &= " Tareas.IDBodega = PasilloSurtido.IDBodega and "
                strCadena &= " Tareas.IDUbicacionOrigen = PasilloSurtido.IDUbicacion"
                strCadena &= " Where"
                strCadena &= " PasilloSurtido.IDProducto is Null) Tareas On Tarea.IDTarea = Tareas.IDTarea"
                Return strCadena
            Case "ORA"

            Case "DB2"

        End Select

    End Function
    Private Function _CreaCadenaModReporcesaTareasSinExi() As String
        Dim strTipoDB As String = ConfigurationSettings.AppSettings.GetValues _
            ("strDB").GetValue(0)
        Select Case strTipoDB
            Case "SQL"
                Dim strCadena As String
                'Modificamos las tareas que estan en estado enproceso (4) y que tengan ubicacion (no pasillo),
                'pero que no exista inventario en dicha ubicacion, para pasarla a capturada (1)

                strCadena = "UPDATE Tarea"
                strCadena &= " SET IDEstadoTarea = 1"
                strCadena &= " WHERE IDTipoTarea = 5"
                strCadena &= " AND IDEstadoTarea = 4"
                strCadena &= " AND IDTarea IN "
                strCadena &= " (SELECT DTS.IDTarea"
                strCadena &= " FROM DetalleTareaSurtido AS DTS"
                ' Conjunto is left-joined to ConjuntoTarea rows of types other than 5 inside the
                ' parentheses. The outer ON then requires the same warehouse, location, company,
                ' product and quality state, a non-null location and no such link.
                strCadena &= " LEFT JOIN (Conjunto AS C LEFT JOIN ConjuntoTarea AS CT"
                strCadena &= "            ON C.IDConjunto = CT.IDConjunto "
                strCadena &= "            AND CT.IDTipoTarea <> 5)"
                strCadena &= " ON DTS.IDBodega = C.IDBodega"
                strCadena &= " AND DTS.IDUbicacionOrigen = C.IDUbicacion"
                strCadena &= " AND DTS.IDCompania = C.IDCompania"
                strCadena &= " AND DTS.IDProducto = C.IDProducto"
                strCadena &= " AND DTS.IDEstadoCalidad = C.IDEstadoCalidad"
                ' These tests sit in the ON clause, so they narrow which stock counts as a match
                ' instead of discarding detail rows; WHERE C.IDBodega IS NULL then keeps the
                ' state-4 detail rows that matched no stock at all.
                strCadena &= " AND C.IDUbicacion IS NOT NULL AND CT.IDConjunto IS NULL"
                strCadena &= " WHERE DTS.IDEstadoTarea = 4"
                strCadena &= " AND C.IDBodega IS NULL)"
                Return strCadena
            Case "ORA"

            Case "DB2"

        End Select
    End Function
    ''' <summary>
    ''' Detaches the given user from type 6 tasks in state 8; IDUsuario is both the filter and the
    ''' column being cleared, so it must hold the user to detach.
    ''' </summary>
    Private Function _CreaCadenaModDesAsociaReabastoUsuario() As String
        Dim strCadena As String = "UPDATE Tarea SET IDUsuario = NULL"
        strCadena &= " WHERE IDUsuario = '" & _ValorTexto(IDUsuario) & "'"
        strCadena &= " AND idtipotarea = 6 "
        strCadena &= " AND idestadotarea = 8"
        Return strCadena
    End Function
    ''' <summary>
    ''' Returns to state 1 the tasks in state 14 that have a detail row for the given shipment,
    ''' shipment line and SecuenciaCarga.
    ''' </summary>
    Private Function _CreaCadenaModLiberaSecuenciaCarga() As String
        Dim strCadena As String = "UPDATE Tarea SET IDEstadoTarea = 1"
        strCadena &= " WHERE IDTarea IN (SELECT IDTarea FROM DetalleTareaSurtido "
        strCadena &= " WHERE IDEmbarque = '" & _ValorTexto(IDEmbarque) & "'"
        strCadena &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        strCadena &= " AND SecuenciaCarga = " & SecuenciaCarga.ToString & ")"
        strCadena &= " AND IDEstadoTarea = 14 "
        Return strCadena
    End Function
    ''' <summary>
    ''' Picking tasks in state 5 held by the given user and equipment go back to state 4 with both
    ''' cleared; both IDUsuario and IDEquipo must match for a row to change.
    ''' </summary>
    Private Function _CreaCadenaModDesApartaTareas() As String
        Dim strCadena As String = "UPDATE Tarea SET IDEstadoTarea = 4,"
        strCadena &= " IDUsuario = NULL,"
        strCadena &= " IDEquipo = NULL"
        strCadena &= " WHERE IDTipoTarea = 5"
        strCadena &= " AND IDEstadoTarea = 5"
        strCadena &= " AND IDUsuario = '" & _ValorTexto(IDUsuario) & "'"
        strCadena &= " AND IDEquipo = " & IDEquipo.ToString
        Return strCadena
    End Function
    ''' <summary>
    ''' The target state is whatever IDEstadoTarea holds, so the caller chooses it. Tasks are found
    ''' through detail rows in state 5 for the user, the equipment and NumeroPaquete, and user and
    ''' equipment are cleared on Tarea.
    ''' </summary>
    Private Function _CreaCadenaModLiberaTareasDePaqueteUsuarioEquipo() As String
        Dim strCadena As String = "UPDATE Tarea SET IDEstadoTarea = " & IDEstadoTarea.ToString & ","
        strCadena &= " IDUsuario = NULL,"
        strCadena &= " IDEquipo = NULL"
        strCadena &= " WHERE IDTarea IN (SELECT IDTarea FROM DetalleTareaSurtido "
        strCadena &= " WHERE IDEstadoTarea = 5"
        strCadena &= " AND IDUsuario = '" & _ValorTexto(IDUsuario) & "'"
        strCadena &= " AND IDEquipo = " & IDEquipo.ToString
        strCadena &= " AND NumeroPaquete = " & NumeroPaquete.ToString & ")"
        Return strCadena
    End Function

    ''' <summary>
    ''' Marks as state 13 the picking tasks whose own state is at most 6 and that have a detail row,
    ''' also at most 6, for the shipment and shipment line; tasks already past 6 keep their state.
    ''' </summary>
    Private Function _CreaCadenaCancelaSurtido() As String
        Dim strCadena As String = "UPDATE Tarea SET IDEstadoTarea = 13"
        strCadena &= " WHERE IDTipoTarea = 5"
        strCadena &= " AND IDEstadoTarea <= 6"
        strCadena &= " AND IDTarea IN (SELECT IDTarea FROM DetalleTareaSurtido"
        strCadena &= " WHERE IDEmbarque = '" & _ValorTexto(IDEmbarque) & "'"
        strCadena &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        strCadena &= " AND IDEstadoTarea <= 6)"
        Return strCadena
    End Function

    ''' <summary>
    ''' Changes only FechaHora of the task keyed by IDTarea, which moves it within any ordering on
    ''' FechaHora, such as MonitoreoTarea's default; MinimaPrioridad supplies a date two seconds
    ''' before the earliest type 6 task.
    ''' </summary>
    Private Function _CreaCadenaModificaPrioridad() As String
        Dim cadena As String
        cadena = "UPDATE Tarea SET "
        cadena &= " FechaHora = " & FormateaFechaHora(FechaHora)
        cadena &= " WHERE IDTarea = '" & _ValorTexto(IDTarea) & "'"
        Return cadena
    End Function

    ''' <summary>
    ''' The first branches append to the "UPDATE Tarea SET " prefix, while the options delegated to
    ''' helpers return complete statements of their own and discard the prefix.
    ''' </summary>
    Private Function _CreaCadenaModificacion( _
        ByVal OpcionModifica As Tarea_Class.TipoModificacion)
        Dim Cadena As String
        Dim strTipoDB As String = ConfigurationSettings.AppSettings.GetValues _
            ("strDB").GetValue(0)

        Cadena = "UPDATE Tarea SET "

        Select Case OpcionModifica
            Case LORSANIX.Tarea_Class.TipoModificacion.ConfirmaCancelacion
                ' Moves tasks from state 10 to 11 when they have a detail row for the given
                ' shipment and shipment line.
                Cadena = Cadena & " IDEstadoTarea = 11 "
                Cadena = Cadena & " WHERE IDEstadoTarea = 10"
                Cadena = Cadena & " AND IDTarea IN ( SELECT IDTarea"
                Cadena = Cadena & " FROM DetalleTareaSurtido"
                Cadena = Cadena & " WHERE  IDEmbarque = '" & _ValorTexto(IDEmbarque) & "'"
                Cadena = Cadena & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString & ")"
                Return Cadena


            Case LORSANIX.Tarea_Class.TipoModificacion.LiberacionTareas
                ' Returns in-process tasks (state 4) to state 1 when a detail row matches the
                ' warehouse, origin location IDUbicacion, company and product.
                Cadena = Cadena & " IDEstadoTarea = 1 "
                Cadena = Cadena & " WHERE IDEstadoTarea = 4"
                Cadena = Cadena & " AND IDTarea IN ( SELECT IDTarea"
                Cadena = Cadena & " FROM DetalleTareaSurtido"
                Cadena = Cadena & " WHERE  IDBodega = " & IDBodega.ToString
                Cadena = Cadena & " AND IDUbicacionOrigen = " & IDUbicacion.ToString

                Cadena = Cadena & " AND IDCompania = " & IDCompania.ToString
                Cadena = Cadena & " AND IDProducto = '" & _ValorTexto(IDProducto) & "')"
                Return Cadena

            Case LORSANIX.Tarea_Class.TipoModificacion.ApartaTarea
                Cadena = Cadena & " IDUsuario = IDUsuario"
                Cadena = Cadena & " WHERE IDTarea = '" & _ValorTexto(IDTarea) & "'"
                Return Cadena

            Case LORSANIX.Tarea_Class.TipoModificacion.TareasConfirmarCancelacion
                ' Sets state 11 on tasks that have a detail row in state 10. That row must be
                ' short-picked (a non-null CantidadSurtida below CantidadRequerida) or belong to a
                ' shipment line with any detail row in state 7 or 8. The closing idestadotarea =
                ' 10 sits inside the IN subquery, so it tests the detail row, not Tarea.
                Cadena = Cadena & " IDEstadoTarea = 11 "
                Cadena = Cadena & " WHERE  IDTarea IN ( SELECT IDTarea"
                Cadena = Cadena & " FROM DetalleTareaSurtido"
                Cadena = Cadena & " WHERE ((CantidadSurtida IS NOT NULL"
                Cadena = Cadena & " AND CantidadSurtida < CantidadRequerida)"
                Select Case strTipoDB
                    Case "SQL"
                        Cadena = Cadena & " OR ((IDEmbarque + str(IDDetalleEmbarque)) IN (SELECT (IDEmbarque + str(IDDetalleEmbarque))"
                    Case "ORA"
                        Cadena = Cadena & " OR ((IDEmbarque,IDDetalleEmbarque) IN (SELECT IDEmbarque,IDDetalleEmbarque"
                    Case "DB2"
                        Cadena = Cadena & " OR ((IDEmbarque CONCAT CHAR(IDDetalleEmbarque)) IN (SELECT (IDEmbarque CONCAT CHAR(IDDetalleEmbarque))"
                End Select
                Cadena = Cadena & " FROM DetalleTareaSurtido AS DetTarSur"
                Cadena = Cadena & " WHERE DetTarSur.IDEstadoTarea IN (7,8))))"
                Cadena = Cadena & " AND idestadotarea = 10)"
                Return Cadena

            Case LORSANIX.Tarea_Class.TipoModificacion.ReprocesaTareas
                Return _CreaCadenaModReprocesaTareas()

            Case LORSANIX.Tarea_Class.TipoModificacion.ReporcesaTareasSinExi
                Return _CreaCadenaModReporcesaTareasSinExi()
            Case LORSANIX.Tarea_Class.TipoModificacion.DesAsociaReabastoUsuario
                Return _CreaCadenaModDesAsociaReabastoUsuario()
            Case LORSANIX.Tarea_Class.TipoModificacion.LiberaSecuenciaCarga
                Return _CreaCadenaModLiberaSecuenciaCarga()
            Case LORSANIX.Tarea_Class.TipoModificacion.DesApartaTareas
                Return _CreaCadenaModDesApartaTareas()
            Case LORSANIX.Tarea_Class.TipoModificacion.LiberaTareasDePaqueteUsuarioEquipo
                Return _CreaCadenaModLiberaTareasDePaqueteUsuarioEquipo()

            Case LORSANIX.Tarea_Class.TipoModificacion.CancelaSurtido
                Return _CreaCadenaCancelaSurtido()
            Case LORSANIX.Tarea_Class.TipoModificacion.ModificaPrioridad
                Return _CreaCadenaModificaPrioridad()
        End Select

        Return Cadena
    End Function
    ''' <summary>
    ''' Runs the option's text with the same Comando choice and error copy as the other writers.
    ''' </summary>
    Private Sub _Modifica( _
        ByVal OpcionModifica As Tarea_Class.TipoModificacion)
        Dim Con As Object = TipoDB("strConnSQL")
        Dim Cadena As String = _CreaCadenaModificacion(OpcionModifica)

        If _EsTransaccion Then
            Con.EjecutaDB(Cadena, Comando)
        Else
            Con.EjecutaDB(Cadena)
        End If

        _Err = Con.Err
        _ErrorStr = Con.ErrorStr
        Cadena = Nothing
        Con = Nothing
    End Sub
    ''' <summary>
    ''' Lists picking tasks of the warehouse whose detail company is one the user holds in
    ''' UsuarioBodegaCompania and whose detail state is at most 6, ordered by shipment, shipment
    ''' line, load sequence and state.
    ''' </summary>
    Private Function _CreaCadenaConsultaSecuenciaDeSurtido() As String
        Dim strTipoDB As String = ConfigurationSettings.AppSettings.GetValues _
            ("strDB").GetValue(0)

        Dim Cadena As String = _
        "SELECT T.IDTarea,DetTar.IDEmbarque,DetTar.IDDetalleEmbarque,"
        Cadena &= " DetTar.SecuenciaCarga,DetTar.IDEstadoTarea"
        Cadena &= " FROM Tarea AS T INNER JOIN"
        Cadena &= " DetalleTareaSurtido AS DetTar ON T.IDTarea = DetTar.IDTarea INNER JOIN"
        Cadena &= " Producto AS P ON DetTar.IDCompania = P.IDCompania AND DetTar.IDProducto = P.IDProducto"
        Cadena &= " WHERE T.IDTipoTarea = 5"
        Cadena &= " AND DetTar.IDBodega = " & IDBodega.ToString
        Cadena &= " AND DetTar.IDCompania IN (SELECT IDCompania FROM UsuarioBodegaCompania"
        Cadena &= " WHERE IDBodega = " & IDBodega.ToString
        Cadena &= " AND IDUsuario = '" & _ValorTexto(IDUsuario) & "')"
        ' The shipment filter applies only when both are set (non-empty text and a non-zero line);
        ' setting just one of them leaves the list unfiltered by shipment.
        If IDEmbarque <> Nothing And IDDetalleEmbarque <> Nothing Then
            Cadena &= " AND DetTar.IDEmbarque = '" & _ValorTexto(IDEmbarque) & "'"
            Cadena &= " AND DetTar.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        End If
        Cadena &= " AND DetTar.IDEstadoTarea <= 6"
        Cadena &= " ORDER BY DetTar.IDEmbarque ,DetTar.IDDetalleEmbarque ,DetTar.SecuenciaCarga, "
        Cadena &= " DetTar.IDEstadoTarea "
        Return Cadena
    End Function
    ''' <summary>
    ''' Builds a user's pick queue: picking tasks of the warehouse, limited to the user's companies
    ''' and to origin locations whose IDNave the user has in PermisoNave, then narrowed by each
    ''' optional property that is set. Zero or empty means unset.
    ''' </summary>
    Private Function _CreaCadConsultaSurtidoXProcesarUsuario() As String

        Dim strTipoDB As String
        Dim cadena As String

        strTipoDB = ConfigurationSettings.AppSettings.GetValues _
            ("strDB").GetValue(0)

        cadena = "SELECT T.IDTarea"
        cadena &= " FROM Tarea AS T INNER JOIN"
        cadena &= " DetalleTareaSurtido AS DetTar ON T.IDTarea = DetTar.IDTarea INNER JOIN"
        'Se quita condicion de IDBodega porque ya incluye esta condicion en llave combinada
        cadena &= " Ubicacion AS U ON DetTar.IDBodega = U.IDBodega AND DetTar.IDUbicacionOrigen = U.IDUbicacion INNER JOIN"
        cadena &= " Producto AS P ON DetTar.IDCompania = P.IDCompania AND DetTar.IDProducto = P.IDProducto"
        cadena &= " WHERE T.IDTipoTarea = 5"
        cadena &= " AND T.IDBodega = " & IDBodega.ToString
        cadena &= " AND T.IDCompania IN (SELECT IDCompania FROM UsuarioBodegaCompania"
        cadena &= " WHERE IDBodega = " & IDBodega.ToString
        cadena &= " AND IDUsuario = '" & _ValorTexto(IDUsuario) & "')"
        cadena &= " AND U.IDNave IN (SELECT IDNave FROM PermisoNave"
        cadena &= " WHERE IDBodega = " & IDBodega.ToString
        cadena &= " AND IDUsuario = '" & _ValorTexto(IDUsuario) & "')"

        ' With IDEquipo set, only rows whose task type, movement type and product sales line
        ' appear together in ConfiguracionEquipo for that equipment remain; the three dialect
        ' branches express the same triple match.
        If IDEquipo <> Nothing Then
            Select Case strTipoDB
                Case "SQL"
                    ' STR pads each number to ten characters, so the concatenated parts keep fixed
                    ' positions and, e.g., 5, 2 and 7 compare as three ten-character blocks
                    ' without running together.
                    cadena &= " AND (STR(T.IDTipoTarea) + STR(DetTar.IDTipoMovimiento)+ STR(P.IDLineaVenta))"
                    cadena &= " IN (SELECT STR(IDTipoTarea) + STR(IDTipoMovimiento)+STR(IDLineaVenta)"
                    cadena &= " FROM ConfiguracionEquipo"
                    cadena &= " WHERE IDEquipo = " & IDEquipo.ToString & ")"
                Case "ORA"
                    cadena &= " AND (T.IDTipoTarea,DetTar.IDTipoMovimiento,P.IDLineaVenta)"
                    cadena &= " IN (SELECT IDTipoTarea,IDTipoMovimiento,IDLineaVenta"
                    cadena &= " FROM ConfiguracionEquipo"
                    cadena &= " WHERE IDEquipo = " & IDEquipo.ToString & ")"
                Case "DB2"
                    cadena &= " AND (CHAR(T.IDTipoTarea) CONCAT CHAR(DetTar.IDTipoMovimiento) CONCAT CHAR(P.IDLineaVenta))"
                    cadena &= " IN (SELECT CHAR(IDTipoTarea) CONCAT CHAR(IDTipoMovimiento) CONCAT CHAR(IDLineaVenta)"
                    cadena &= " FROM ConfiguracionEquipo"
                    cadena &= " WHERE IDEquipo = " & IDEquipo.ToString & ")"
            End Select
        End If

        If IDEmbarque <> Nothing And IDDetalleEmbarque <> Nothing Then
            cadena &= " AND DetTar.IDEmbarque = '" & _ValorTexto(IDEmbarque) & "'"
            cadena &= " AND DetTar.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        End If

        ' A SecuenciaCarga of 0 means no load-sequence filter.
        If SecuenciaCarga <> Nothing Then
            cadena &= " AND DetTar.SecuenciaCarga = " & SecuenciaCarga.ToString
        End If

        ' With IDEstacion set, the detail's origin location must belong to that station in
        ' EstacionUbicacion.
        If IDEstacion <> Nothing Then
            Select Case strTipoDB
                Case "SQL"
                    cadena &= " AND (STR(DetTar.IDBodega) + STR(DetTar.IDUbicacionOrigen))"
                    cadena &= " IN (SELECT STR(IDBodega) + STR(IDUbicacion)"
                    cadena &= " FROM EstacionUbicacion"
                    cadena &= " WHERE IDBodega = " & IDBodega.ToString
                    cadena &= " AND   IDEstacion = " & IDEstacion.ToString & ")"
                Case "ORA"
                    cadena &= " AND (DetTar.IDBodega,DetTar.IDUbicacionOrigen)"
                    cadena &= " IN (SELECT IDBodega,IDUbicacion"
                    cadena &= " FROM EstacionUbicacion"
                    cadena &= " WHERE IDBodega = " & IDBodega.ToString
                    cadena &= " AND   IDEstacion = " & IDEstacion.ToString & ")"
                Case "DB2"
                    cadena &= " AND (CHAR(DetTar.IDBodega) CONCAT CHAR(DetTar.IDUbicacionOrigen))"
                    cadena &= " IN (SELECT CHAR(IDBodega) CONCAT CHAR(IDUbicacion)"
                    cadena &= " FROM EstacionUbicacion"
                    cadena &= " WHERE IDBodega = " & IDBodega.ToString
                    cadena &= " AND   IDEstacion = " & IDEstacion.ToString & ")"
            End Select
        End If

        If LstEstadosTarea <> Nothing Then
            cadena &= " AND T.IDEstadoTarea " & LstEstadosTarea
        End If

        If LstTiposMovto <> Nothing Then
            cadena &= " AND DetTar.IDTipoMovimiento " & LstTiposMovto
        End If

        ' Keeps rows whose aisle priority, with MaxPrioridad standing in for NULL, is at least
        ' PrioridadPasilloSurtido; with MaxPrioridad 99 and a filter of 5, priorities 5 to 99 and
        ' all unprioritised rows remain.
        If PrioridadPasilloSurtido <> Nothing Then
            Select Case strTipoDB
                Case "SQL"
                    cadena &= " AND ISNULL(DetTar.PrioridadPasilloSurtido,"
                    cadena &= MaxPrioridad.ToString & ") >= " & PrioridadPasilloSurtido.ToString
                Case "ORA"
                    cadena &= " AND NVL(DetTar.PrioridadPasilloSurtido,"
                    cadena &= MaxPrioridad.ToString & ") >= " & PrioridadPasilloSurtido.ToString
                Case "DB2"
                    cadena &= " AND VALUE(DetTar.PrioridadPasilloSurtido,"
                    cadena &= MaxPrioridad.ToString & ") >= " & PrioridadPasilloSurtido.ToString
            End Select
        End If

        If CadenaPrioridadSurtido <> Nothing Then
            cadena &= " ORDER BY " & CadenaPrioridadSurtido
        Else

            ' The default order walks shipment, shipment line and load sequence first, then
            ' movement type, aisle priority, state and the physical route of the origin location
            ' (sector, aisle, X, Y, side).
            Select Case strTipoDB
                Case "SQL"
                    cadena &= " ORDER BY DetTar.IDEmbarque,DetTar.IDDetalleEmbarque,DetTar.SecuenciaCarga, "
                    cadena &= " DetTar.IDTipoMovimiento, ISNULL(DetTar.PrioridadPasilloSurtido,"
                    cadena &= MaxPrioridad.ToString & ") ASC, "
                    cadena &= " DetTar.IDEstadoTarea,U.IDSector,U.IDPasillo,U.PosX,PosY,U.IDLado"
                Case "ORA"
                    cadena &= " ORDER BY DetTar.IDEmbarque,DetTar.IDDetalleEmbarque,DetTar.SecuenciaCarga, "
                    cadena &= " DetTar.IDTipoMovimiento, NVL(DetTar.PrioridadPasilloSurtido,"
                    cadena &= MaxPrioridad.ToString & ") ASC, "
                    cadena &= " DetTar.IDEstadoTarea,U.IDSector,U.IDPasillo,U.PosX,PosY,U.IDLado"
                Case "DB2"
                    cadena &= " ORDER BY DetTar.IDEmbarque,DetTar.IDDetalleEmbarque,DetTar.SecuenciaCarga, "
                    cadena &= " DetTar.IDTipoMovimiento, VALUE(DetTar.PrioridadPasilloSurtido,"
                    cadena &= MaxPrioridad.ToString & ") ASC, "
                    cadena &= " DetTar.IDEstadoTarea,U.IDSector,U.IDPasillo,U.PosX,PosY,U.IDLado"
            End Select

        End If

        Return cadena
    End Function
    ''' <summary>
    ''' Same queue as the per-user picking query but limited to details flagged
    ''' AplicaSurtidoConsolidado = 'SI', returning product, origin and company per task, and without
    ''' the shipment, sequence, movement and priority filters.
    ''' </summary>
    Private Function _CreaCadenaConsultaSurtidoConsXProcesarUsuario() As String
        Dim cadena As String
        Dim strTipoDB As String
        strTipoDB = ConfigurationSettings.AppSettings.GetValues _
            ("strDB").GetValue(0)

        cadena = "SELECT T.IDTarea,DetTar.IDProducto,DetTar.IDUbicacionOrigen,DetTar.IDCompania"
        cadena &= " FROM Tarea AS T INNER JOIN"
        cadena &= " DetalleTareaSurtido AS DetTar ON T.IDTarea = DetTar.IDTarea INNER JOIN"
        'Se quita condicion de IDBodega porque ya incluye esta condicion en llave combinada
        cadena &= " Ubicacion AS U ON DetTar.IDBodega = U.IDBodega AND DetTar.IDUbicacionOrigen = U.IDUbicacion INNER JOIN"
        cadena &= " Producto AS P ON DetTar.IDCompania = P.IDCompania AND DetTar.IDProducto = P.IDProducto"
        cadena &= " WHERE T.IDTipoTarea = 5"
        cadena &= " AND T.IDBodega = " & IDBodega.ToString
        cadena &= " AND DetTar.AplicaSurtidoConsolidado = 'SI'"
        cadena &= " AND T.IDCompania IN (SELECT IDCompania FROM UsuarioBodegaCompania"
        cadena &= " WHERE IDBodega = " & IDBodega.ToString
        cadena &= " AND IDUsuario = '" & _ValorTexto(IDUsuario) & "')"
        cadena &= " AND U.IDNave IN (SELECT IDNave FROM PermisoNave"
        cadena &= " WHERE IDBodega = " & IDBodega.ToString
        cadena &= " AND IDUsuario = '" & _ValorTexto(IDUsuario) & "')"

        If IDEquipo <> Nothing Then
            Select Case strTipoDB
                Case "SQL"
                    cadena &= " AND (STR(T.IDTipoTarea) + STR(DetTar.IDTipoMovimiento)+ STR(P.IDLineaVenta))"
                    cadena &= " IN (SELECT STR(IDTipoTarea) + STR(IDTipoMovimiento)+STR(IDLineaVenta)"
                    cadena &= " FROM ConfiguracionEquipo"
                    cadena &= " WHERE IDEquipo = " & IDEquipo.ToString & ")"
                Case "ORA"
                    cadena &= " AND (T.IDTipoTarea,DetTar.IDTipoMovimiento,P.IDLineaVenta)"
                    cadena &= " IN (SELECT IDTipoTarea,IDTipoMovimiento,IDLineaVenta"
                    cadena &= " FROM ConfiguracionEquipo"
                    cadena &= " WHERE IDEquipo = " & IDEquipo.ToString & ")"
                Case "DB2"
                    cadena &= " AND (CHAR(T.IDTipoTarea) CONCAT CHAR(DetTar.IDTipoMovimiento) CONCAT CHAR(P.IDLineaVenta))"
                    cadena &= " IN (SELECT CHAR(IDTipoTarea) CONCAT CHAR(IDTipoMovimiento) CONCAT CHAR(IDLineaVenta)"
                    cadena &= " FROM ConfiguracionEquipo"
                    cadena &= " WHERE IDEquipo = " & IDEquipo.ToString & ")"
            End Select
        End If
        If IDEstacion <> Nothing Then
            Select Case strTipoDB
                Case "SQL"
                    cadena &= " AND (STR(DetTar.IDBodega) + STR(DetTar.IDUbicacionOrigen))"
                    cadena &= " IN (SELECT STR(IDBodega) + STR(IDUbicacion)"
                    cadena &= " FROM EstacionUbicacion"
                    cadena &= " WHERE IDBodega = " & IDBodega.ToString
                    cadena &= " AND   IDEstacion = " & IDEstacion.ToString & ")"
                Case "ORA"
                    cadena &= " AND (DetTar.IDBodega,DetTar.IDUbicacionOrigen)"
                    cadena &= " IN (SELECT IDBodega,IDUbicacion"
                    cadena &= " FROM EstacionUbicacion"
                    cadena &= " WHERE IDBodega = " & IDBodega.ToString
                    cadena &= " AND   IDEstacion = " & IDEstacion.ToString & ")"
                Case "DB2"
                    cadena &= " AND (CHAR(DetTar.IDBodega) CONCAT CHAR(DetTar.IDUbicacionOrigen))"
                    cadena &= " IN (SELECT CHAR(IDBodega) CONCAT CHAR(IDUbicacion)"
                    cadena &= " FROM EstacionUbicacion"
                    cadena &= " WHERE IDBodega = " & IDBodega.ToString
                    cadena &= " AND   IDEstacion = " & IDEstacion.ToString & ")"
            End Select

        End If

        If LstEstadosTarea <> Nothing Then
            cadena &= " AND T.IDEstadoTarea " & LstEstadosTarea
        End If

        If TipoConsultaSurtidoCons <> Nothing Then

            ' Keeps details bound for location IDUbicacion in this warehouse whose
            ' company-and-product key differs from the given one. The SQL form trims
            ' STR(IDCompania) + IDProducto, so company 3 with product P1 gives '3P1', the same as
            ' IDCompania.ToString.Trim followed by the product.
            If TipoConsultaSurtidoCons = "UbicacionSIProductoNO" Then

                cadena &= " AND ((DetTar.IDBodega = " & IDBodega.ToString
                cadena &= " AND DetTar.IDUbicacionDestino = " & IDUbicacion.ToString & ")"
                Select Case strTipoDB
                    Case "SQL"
                        cadena &= " AND (RTRIM(LTRIM (STR(DetTar.IDCompania) + DetTar.IDProducto)) <> '" & IDCompania.ToString.Trim & _ValorTexto(IDProducto) & "'))"
                    Case "ORA"

                    Case "DB2"
                End Select
            Else

                ' Excludes details whose origin is location IDUbicacion.
                If TipoConsultaSurtidoCons = "UbicacionNO" Then
                    cadena &= " AND DetTar.IDUbicacionOrigen <> " & IDUbicacion.ToString
                End If

            End If

        End If

        If CadenaPrioridadSurtido <> Nothing Then
            cadena &= " ORDER BY " & CadenaPrioridadSurtido
        Else

            ' The default order puts the area ahead of sector and, in the SQL form, ends with the
            ' product.
            Select Case strTipoDB
                Case "SQL"
                    cadena &= "  ORDER BY  DetTar.IDTipoMovimiento, ISNULL(DetTar.PrioridadPasilloSurtido,"
                    cadena &= MaxPrioridad.ToString & ") ASC, "
                    cadena &= " DetTar.IDEstadoTarea,U.IDArea,U.IDSector,U.IDPasillo,U.PosX,PosY,U.IDLado,DetTar.IDProducto"
                Case "ORA"
                    cadena &= " ORDER BY DetTar.IDTipoMovimiento, NVL(DetTar.PrioridadPasilloSurtido,"
                    cadena &= MaxPrioridad.ToString & ") ASC, "

                    cadena &= " DetTar.IDEstadoTarea,U.IDArea, U.IDSector,U.IDPasillo,U.PosX,PosY,U.IDLado"
                Case "DB2"
                    cadena &= " ORDER BY DetTar.IDTipoMovimiento, VALUE(DetTar.PrioridadPasilloSurtido,"
                    cadena &= MaxPrioridad.ToString & ") ASC, "

                    cadena &= " DetTar.IDEstadoTarea,U.IDArea, U.IDSector,U.IDPasillo,U.PosX,PosY,U.IDLado"
            End Select

        End If

        Return cadena
    End Function
    ''' <summary>
    ''' Lists each warehouse and company pair that has type 6 tasks in state 4, one row per pair
    ''' through GROUP BY.
    ''' </summary>
    Private Function _CreaCadenaConsultaBodegasCompanias() As String
        Dim cadena As String

        cadena = "SELECT IDBodega,IDCompania"
        cadena &= " FROM Tarea "
        cadena &= " WHERE IDTipoTarea = 6"
        cadena &= " AND IDEstadoTarea = 4"
        cadena &= " GROUP BY IDBodega,IDCompania "

        Return cadena
    End Function
    ''' <summary>
    ''' Returns full Tarea columns for tasks in state 1, 3, 11 or 13 tied to the shipment line; a
    ''' task repeats once per matching detail row because the join has no DISTINCT.
    ''' </summary>
    Private Function _CreaCadenaConsultaPorProcesarXColaSurtidoEmbarque() As String
        Dim cadena As String

        cadena = "SELECT T.IDTarea,T.IDBodega,T.IDCompania,T.IDTipoTarea,T.IDEstadoArmado,"
        cadena &= " T.IDEquipo,T.FechaHora,T.Prioridad,T.IDEstadoTarea,T.IDUsuario,T.Mensaje"
        cadena &= " FROM Tarea AS T INNER JOIN DetalleTareaSurtido AS DTS ON T.IDTarea = DTS.IDTarea"
        cadena &= " WHERE T.IDEstadoTarea in (1,3,11,13)"
        cadena &= " AND DTS.IDEmbarque = '" & _ValorTexto(IDEmbarque) & "'"
        cadena &= " AND DTS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        Return cadena
    End Function
    ''' <summary>
    ''' State-3 tasks that have detail rows, across every warehouse, with the same repetition per
    ''' detail row.
    ''' </summary>
    Private Function _CreaCadenaConsultaTareasPorReprocesar() As String
        Dim cadena As String

        cadena = "SELECT T.IDTarea,T.IDBodega,T.IDCompania,T.IDTipoTarea,T.IDEstadoArmado,"
        cadena &= " T.IDEquipo,T.FechaHora,T.Prioridad,T.IDEstadoTarea,T.IDUsuario,T.Mensaje"
        cadena &= " FROM Tarea AS T INNER JOIN"
        cadena &= " DetalleTareaSurtido AS DTS ON T.IDTarea = DTS.IDTarea"
        cadena &= " WHERE T.IDEstadoTarea = 3"


        Return cadena
    End Function

    ''' <summary>
    ''' Tasks in state 11 or 13 that have detail rows, across every warehouse, repeated per detail
    ''' row.
    ''' </summary>
    Private Function _CreaCadenaConsultaTareasPorCancelar() As String
        Dim cadena As String

        cadena = "SELECT T.IDTarea,T.IDBodega,T.IDCompania,T.IDTipoTarea,T.IDEstadoArmado,"
        cadena &= " T.IDEquipo,T.FechaHora,T.Prioridad,T.IDEstadoTarea,T.IDUsuario,T.Mensaje"
        cadena &= " FROM Tarea AS T INNER JOIN"
        cadena &= " DetalleTareaSurtido AS DTS ON T.IDTarea = DTS.IDTarea"
        cadena &= " WHERE T.IDEstadoTarea in (11,13)"


        Return cadena
    End Function

    Private Function _CreaCadenaConsulta( _
        ByVal OpcionConsulta As Tarea_Class.TipoConsulta) As String
        Dim strTipoDB As String = ConfigurationSettings.AppSettings.GetValues _
              ("strDB").GetValue(0)
        Dim Cadena As String

        Select Case OpcionConsulta
            ' Picking tasks waiting in state 1, with no warehouse or company filter.
            Case LORSANIX.Tarea_Class.TipoConsulta.PorProcesarXCola
                Cadena = "SELECT IDTarea,IDBodega,IDCompania,IDTipoTarea,IDEstadoArmado,"
                Cadena = Cadena & " IDEquipo,FechaHora,Prioridad,IDEstadoTarea,IDUsuario,Mensaje"
                Cadena = Cadena & " FROM Tarea"
                Cadena = Cadena & " WHERE (IDTipoTarea = 5"
                Cadena = Cadena & " AND IDEstadoTarea =  1)"

            Case LORSANIX.Tarea_Class.TipoConsulta.SurtidoAtrapadoUsuario

                ' For the SQL dialect: picking tasks in state 5 held by the given user and
                ' equipment in the warehouse. Each detail row must agree with its task on
                ' warehouse, company, equipment, user and state, belong to the shipment line and
                ' still have quantity to pick, with a null CantidadSurtida counting as 0.
                Select Case strTipoDB
                    Case "SQL"
                        Cadena = "SELECT T.IDTarea "
                        Cadena = Cadena & "FROM Tarea AS T INNER JOIN DetalleTareaSurtido AS DTS ON "
                        Cadena = Cadena & " T.IDTarea = DTS.IDTarea AND "
                        Cadena = Cadena & " T.IDBodega = DTS.IDBodega AND "
                        Cadena = Cadena & " T.IDCompania = DTS.IDCompania AND "
                        Cadena = Cadena & " T.IDEquipo = DTS.IDEquipo AND "
                        Cadena = Cadena & " T.IDUsuario = DTS.IDUsuario AND "
                        Cadena = Cadena & " T.IDEstadoTarea = DTS.IDEstadoTarea "
                        Cadena = Cadena & " WHERE T.IDTipoTarea = 5"
                        Cadena = Cadena & " AND T.IDEstadoTarea = 5"
                        Cadena = Cadena & " AND T.IDUsuario = '" & _ValorTexto(IDUsuario.ToString) & "'"
                        Cadena = Cadena & " AND T.IDEquipo = " & IDEquipo.ToString
                        Cadena = Cadena & " AND T.IDBodega = " & IDBodega.ToString
                        Cadena = Cadena & " AND T.IDCompania IN"
                        Cadena = Cadena & " (SELECT DISTINCT IDCompania FROM UsuarioBodegaCompania"
                        Cadena = Cadena & " WHERE IDBodega = " & IDBodega.ToString
                        Cadena = Cadena & " AND IDUsuario = '" & _ValorTexto(IDUsuario.ToString) & "')"
                        Cadena = Cadena & " AND DTS.IDEmbarque = '" & _ValorTexto(IDEmbarque.ToString) & "'"
                        Cadena = Cadena & " AND DTS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                        Cadena = Cadena & " AND ISNULL(DTS.CantidadSurtida,0) < DTS.CantidadRequerida"

                    Case "ORA"

                    Case "DB2"

                End Select

            Case LORSANIX.Tarea_Class.TipoConsulta.SurtidoXProcesarUsuario

                Return _CreaCadConsultaSurtidoXProcesarUsuario()

            Case LORSANIX.Tarea_Class.TipoConsulta.AtiendeTareaIngreso
                ' Tasks of the warehouse and company that have a receiving detail of the given
                ' IDTipoIngreso.
                Cadena = "SELECT T.IDTarea"
                Cadena = Cadena & " FROM Tarea AS T INNER JOIN"
                Cadena = Cadena & " DetalleTareaIngreso AS DTI ON T.IDTarea = DTI.IDTarea"
                Cadena = Cadena & " WHERE T.IDBodega = " & IDBodega.ToString
                Cadena = Cadena & " AND T.IDCompania = " & IDCompania.ToString
                Cadena = Cadena & " AND DTI.IDTipoIngreso = " & IDTipoIngreso.ToString
                Cadena = Cadena & " ORDER BY T.IDTarea DESC "

            Case LORSANIX.Tarea_Class.TipoConsulta.SecuenciaDeSurtido
                Return _CreaCadenaConsultaSecuenciaDeSurtido()

            Case LORSANIX.Tarea_Class.TipoConsulta.MonitoreoTarea

                ' The LEFT OUTER JOIN keeps tasks without a picking detail, with the detail
                ' columns null; only tasks carrying a Mensaje are listed, and CampoOrdena and
                ' TipoOrdena must both be set to replace the FechaHora order.
                Cadena = "SELECT T.IDTarea, T.IDBodega, T.FechaHora, T.Mensaje, T.IDEstadoTarea,"
                Cadena = Cadena & " ET.Nombre AS NombreEstadoTarea, DTS.IDProducto, DTS.CantidadRequerida, DTS.IDEmbarque, "
                Cadena = Cadena & " DTS.IDDetalleEmbarque, DTS.IDAnden"
                Cadena = Cadena & " FROM Tarea AS T LEFT OUTER JOIN"
                Cadena = Cadena & " DetalleTareaSurtido AS DTS ON T.IDTarea = DTS.IDTarea INNER JOIN"
                Cadena = Cadena & " EstadoTarea AS ET ON T.IDEstadoTarea = ET.IDEstadoTarea"
                Cadena = Cadena & " WHERE T.IDBodega = " & IDBodega.ToString
                Cadena = Cadena & " AND T.IDCompania = " & IDCompania.ToString
                Cadena = Cadena & " AND T.Mensaje IS NOT NULL"
                If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
                    Cadena = Cadena & " ORDER BY T.FechaHora"
                Else
                    Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
                End If

            Case LORSANIX.Tarea_Class.TipoConsulta.DepuraResurtido
                ' Type 6 tasks in state 4 or lower, with no warehouse filter.
                Cadena = "SELECT IDTarea"
                Cadena = Cadena & " FROM Tarea "
                Cadena = Cadena & " WHERE IDTipoTarea = 6"
                Cadena = Cadena & " AND   IDEstadoTarea <=4"

            Case LORSANIX.Tarea_Class.TipoConsulta.TareaAResurtir

                ' Type 6 tasks in state 4 for the warehouse, with destination and, optionally,
                ' origin locations resolved to stations.
                Cadena = " SELECT T.IDTarea"
                Cadena = Cadena & " FROM Tarea AS T"
                Cadena = Cadena & "    INNER JOIN DetalleTareaResurtido DTR ON T.IDTarea = DTR.IDTarea"
                Cadena = Cadena & "    INNER JOIN Ubicacion UD ON DTR.IDBodega = UD.IDBodega  AND DTR.IDUbicacionDestino = UD.IDUbicacion"
                Cadena = Cadena & "    LEFT JOIN EstacionUbicacion EUD ON UD.IDBodega = EUD.IDBodega AND UD.IDUbicacion = EUD.IDUbicacion "
                Cadena &= " LEFT JOIN Ubicacion UO ON DTR.IDBodega = UO.IDBodega AND DTR.IDUbicacionOrigen = UO.IDUbicacion"
                Cadena &= " LEFT JOIN EstacionUbicacion EUO ON UO.IDBodega = EUO.IDBodega AND UO.IDUbicacion = EUO.IDUbicacion "
                Cadena = Cadena & " WHERE 1 = 1"
                Cadena = Cadena & " AND T.IDTipoTarea = 6 "
                Cadena = Cadena & " AND T.IDEstadoTarea = 4 "
                Cadena = Cadena & " AND T.IDBodega = " & IDBodega.ToString
                ' Testing EUD.IDEstacion in WHERE drops rows whose destination has no station
                ' whenever IDEstacion is set, even though the join is a LEFT JOIN.
                If IDEstacion <> Nothing Then
                    Cadena &= " AND EUD.IDEstacion = " & IDEstacion
                End If

                ' A detail with no origin location passes the origin-station filter.
                If IDEstacionOrigen <> Nothing Then
                    Cadena &= "  AND (DTR.IDUbicacionOrigen IS NULL OR  EUO.IDEstacion =" & IDEstacionOrigen & ")"
                End If

                ' An IDCompania of 0 lists every company of the warehouse.
                If IDCompania <> Nothing Then
                    Cadena &= " AND T.IDCompania = " & IDCompania
                End If

                ' Ordered along the destination location's layout: area, sector, aisle, X, Y,
                ' side.
                Cadena = Cadena & " ORDER BY UD.IDArea,UD.IDSector,UD.IDPasillo,UD.PosX,UD.PosY,UD.IDLado"

            Case LORSANIX.Tarea_Class.TipoConsulta.TodoDeDetalleEmbarque


                ' Cadena is still Nothing here, and VB concatenation starts from an empty string.
                Cadena = Cadena & " SELECT IDTarea FROM Tarea "
                Cadena = Cadena & " WHERE IDTipoTarea = 5 "
                Cadena = Cadena & " AND IDTarea IN ( SELECT IDTarea"
                Cadena = Cadena & " FROM DetalleTareaSurtido"
                Cadena = Cadena & " WHERE  IDEmbarque = '" & _ValorTexto(IDEmbarque) & "'"
                Cadena = Cadena & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString & ")"
                Return Cadena

            Case LORSANIX.Tarea_Class.TipoConsulta.PorLlave
                ' The (nolock) table hints are T-SQL syntax, so this text targets SQL Server; one
                ' row comes back per detail row of the task, with the station of its origin
                ' location when one exists.
                Cadena = "SELECT T.IDTarea,T.IDBodega,T.IDCompania,T.IDTipoTarea,TT.Nombre NombreTipoTarea,T.IDEstadoArmado,"
                Cadena &= " 	T.IDEquipo,T.FechaHora,T.Prioridad,T.IDEstadoTarea,ET.Nombre NombreEstadoTarea,T.IDUsuario,T.Mensaje,"
                Cadena &= " 	E.IDEstacion,E.Nombre NombreEstacion,P.IDProducto ,P.Nombre"
                Cadena &= " FROM Tarea AS T(nolock)"
                Cadena &= " 	Inner join DetalleTareaSurtido DTS(nolock)On DTS.IDBodega=T.IDBodega And DTS.IDTarea=T.IDTarea"
                Cadena &= " 	Inner Join TipoTarea TT(nolock)On T.IDTipoTarea = TT.IDTipoTarea"
                Cadena &= " 	Inner Join EstadoTarea ET(nolock)On T.IDEstadoTarea = ET.IDEstadoTarea"
                Cadena &= "   Inner Join Producto P (nolock) On P.IDCompania=T.IDCompania AND P.IDProducto= DTS.IDProducto  "
                Cadena &= " 	Left Join EstacionUbicacion EU(nolock)On EU.IDBodega=DTS.IDBodega And EU.IDUbicacion=DTS.IDUbicacionOrigen"
                Cadena &= " 	Left Join Estacion E(nolock)On E.IDBodega=EU.IDBodega And E.IDEstacion=EU.IDEstacion"
                Cadena &= " Where T.IDTarea = '" & _ValorTexto(IDTarea) & "'"
            Case LORSANIX.Tarea_Class.TipoConsulta.TodoDeDetalleEmbarqueSTT
                ' Same columns for every task with a detail on the shipment line; the custom order
                ' is prefixed with "T.", so CampoOrdena must name a Tarea column.
                Cadena = "SELECT T.IDTarea,T.IDBodega,T.IDCompania,T.IDTipoTarea,TT.Nombre NombreTipoTarea,T.IDEstadoArmado,"
                Cadena &= " 	T.IDEquipo,T.FechaHora,T.Prioridad,T.IDEstadoTarea,ET.Nombre NombreEstadoTarea,T.IDUsuario,T.Mensaje,"
                Cadena &= " 	E.IDEstacion,E.Nombre NombreEstacion,P.IDProducto ,P.Nombre"
                Cadena &= " FROM Tarea AS T(nolock)"
                Cadena &= " 	Inner join DetalleTareaSurtido DTS(nolock)On DTS.IDBodega=T.IDBodega And DTS.IDTarea=T.IDTarea"
                Cadena &= " 	Inner Join TipoTarea TT(nolock)On T.IDTipoTarea = TT.IDTipoTarea"
                Cadena &= " 	Inner Join EstadoTarea ET(nolock)On T.IDEstadoTarea = ET.IDEstadoTarea"
                Cadena &= "   Inner Join Producto P (nolock) On DTS.IDCompania=P.IDCompania AND P.IDProducto= DTS.IDProducto  "
                Cadena &= " 	Left Join EstacionUbicacion EU(nolock)On EU.IDBodega=DTS.IDBodega And EU.IDUbicacion=DTS.IDUbicacionOrigen"
                Cadena &= " 	Left Join Estacion E(nolock)On E.IDBodega=EU.IDBodega And E.IDEstacion=EU.IDEstacion"
                Cadena &= " Where DTS.IDEmbarque = '" & _ValorTexto(IDEmbarque) & "'"
                Cadena &= "  AND DTS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
                    Cadena &= " ORDER BY T.IDTarea"
                Else
                    Cadena &= " ORDER BY T." & CampoOrdena & " " & TipoOrdena
                End If
            Case LORSANIX.Tarea_Class.TipoConsulta.SurtidoConsXProcesarUsuario
                Return _CreaCadenaConsultaSurtidoConsXProcesarUsuario()
            Case LORSANIX.Tarea_Class.TipoConsulta.BodegasCompanias
                Return _CreaCadenaConsultaBodegasCompanias()
            Case LORSANIX.Tarea_Class.TipoConsulta.PorProcesarXColaSurtidoEmbarque
                Return _CreaCadenaConsultaPorProcesarXColaSurtidoEmbarque()

            Case LORSANIX.Tarea_Class.TipoConsulta.TareasPorCancelar
                Return _CreaCadenaConsultaTareasPorCancelar()
            Case LORSANIX.Tarea_Class.TipoConsulta.TareasPorReprocesar
                Return _CreaCadenaConsultaTareasPorReprocesar()
        End Select


        Return Cadena
    End Function
    ''' <summary>
    ''' Runs the chosen query into a DataSet table named "Tarea", preferring Comando, then Conexion,
    ''' then neither; the DataSet is returned even when the error flag is set, so check _Err first.
    ''' </summary>
    Private Function _Selecciona( _
        ByVal OpcionConsulta As Tarea_Class.TipoConsulta) As DataSet
        Dim Con As Object = TipoDB("strConnSQL")
        Dim Cadena As String = _CreaCadenaConsulta(OpcionConsulta)
        Dim Ds As DataSet

        If _EsTransaccion Then
            Ds = Con.SeleccionaDB(Cadena, "Tarea", Comando)

        ElseIf _ConConexion Then
            Ds = Con.SeleccionaDB(Cadena, "Tarea", Conexion)


        Else
            Ds = Con.SeleccionaDB(Cadena, "Tarea")
        End If

        _Err = Con.Err
        _ErrorStr = Con.ErrorStr
        Cadena = Nothing
        Con = Nothing
        Return Ds 'Regresamos el resultado de la consulta
    End Function
    ''' <summary>
    ''' Reads every Tarea row without a filter, ordered by IDTarea unless both CampoOrdena and
    ''' TipoOrdena are set.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim Con As Object = TipoDB("strConnSQL")
        Dim Cadena As String
        Dim Ds As DataSet

        Cadena = "SELECT IDTarea,IDBodega,IDCompania,IDTipoTarea,IDEstadoArmado,"
        Cadena = Cadena & " IDEquipo,FechaHora,Prioridad,IDEstadoTarea,IDUsuario,Mensaje"
        Cadena = Cadena & " FROM Tarea"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cadena = Cadena & " ORDER BY IDTarea"
        Else
            Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            Ds = Con.SeleccionaDB(Cadena, "Tarea", Comando)

        ElseIf _ConConexion Then
            Ds = Con.SeleccionaDB(Cadena, "Tarea", Conexion)

        Else
            Ds = Con.SeleccionaDB(Cadena, "Tarea")

        End If

        _Err = Con.Err
        _ErrorStr = Con.ErrorStr

        Cadena = Nothing
        Con = Nothing
        Return Ds
    End Function
    ''' <summary>
    ''' The inner joins with TipoTarea and EstadoTarea mean a task whose type or state has no row
    ''' there is not returned, which SeleccionaProceso reports as missing information.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim Con As Object = TipoDB("strConnSQL")
        Dim Cadena As String
        Dim Ds As DataSet

        Cadena = "SELECT  T.IDTarea, T.IDBodega, T.IDCompania, T.IDTipoTarea, TT.Nombre AS NombreTipoTarea,"
        Cadena &= " T.IDEstadoArmado, T.IDEquipo, T.FechaHora, T.Prioridad, T.IDEstadoTarea, "
        Cadena &= " ET.Nombre AS NombreEstadoTarea, T.IDUsuario, T.Mensaje"
        Cadena &= " FROM Tarea AS T INNER JOIN"
        Cadena &= " TipoTarea AS TT ON T.IDTipoTarea = TT.IDTipoTarea INNER JOIN"
        Cadena &= " EstadoTarea AS ET ON T.IDEstadoTarea = ET.IDEstadoTarea"
        Cadena &= " WHERE IDTarea = '" & _ValorTexto(IDTarea) & "'"

        If _EsTransaccion Then
            Ds = Con.SeleccionaDB(Cadena, "Tarea", Comando)

        ElseIf _ConConexion Then
            Ds = Con.SeleccionaDB(Cadena, "Tarea", Conexion)

        Else
            Ds = Con.SeleccionaDB(Cadena, "Tarea")

        End If

        _Err = Con.Err
        _ErrorStr = Con.ErrorStr
        Cadena = Nothing
        Con = Nothing
        Return Ds
    End Function
    ''' <summary>
    ''' Produces the same statement as the parameterless _Selecciona.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim Con As Object = TipoDB("strConnSQL")
        Dim Cadena As String
        Dim Ds As DataSet

        Cadena = "SELECT IDTarea,IDBodega,IDCompania,IDTipoTarea,IDEstadoArmado,"
        Cadena = Cadena & " IDEquipo,FechaHora,Prioridad,IDEstadoTarea,IDUsuario,Mensaje"
        Cadena = Cadena & " FROM Tarea"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cadena = Cadena & " ORDER BY IDTarea"
        Else
            Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        If _EsTransaccion Then
            Ds = Con.SeleccionaDB(Cadena, "Tarea", Comando)

        ElseIf _ConConexion Then
            Ds = Con.SeleccionaDB(Cadena, "Tarea", Conexion)


        Else
            Ds = Con.SeleccionaDB(Cadena, "Tarea")

        End If
        _Err = Con.Err
        _ErrorStr = Con.ErrorStr
        Cadena = Nothing
        Con = Nothing
        Return Ds
    End Function
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim Con As Object = TipoDB("strConnSQL")
        Dim Cadena As String
        Dim Ds As DataSet

        Cadena = "SELECT IDTarea,IDBodega,IDCompania,IDTipoTarea,IDEstadoArmado,"
        Cadena = Cadena & " IDEquipo,FechaHora,Prioridad,IDEstadoTarea,IDUsuario,Mensaje"
        Cadena = Cadena & " FROM Tarea"
        Cadena = Cadena & " WHERE 1 = 1"
        If IDTarea <> Nothing Then
            Cadena = Cadena & " AND IDTarea = '" & _ValorTexto(IDTarea) & "'"
        End If
        If IDBodega <> Nothing Then
            Cadena = Cadena & " AND IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> Nothing Then
            Cadena = Cadena & " AND IDCompania = " & IDCompania.ToString
        End If
        If IDTipoTarea <> Nothing Then
            Cadena = Cadena & " AND IDTipoTarea = " & IDTipoTarea.ToString
        End If
        If IDEstadoTarea <> Nothing Then
            Cadena = Cadena & " AND IDEstadoTarea = " & IDEstadoTarea.ToString
        End If
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cadena = Cadena & " ORDER BY IDTarea"
        Else
            Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        If _EsTransaccion Then
            Ds = Con.SeleccionaDB(Cadena, "Tarea", Comando)

        ElseIf _ConConexion Then
            Ds = Con.SeleccionaDB(Cadena, "Tarea", Conexion)

        Else
            Ds = Con.SeleccionaDB(Cadena, "Tarea")

        End If
        _Err = Con.Err
        _ErrorStr = Con.ErrorStr
        Cadena = Nothing
        Con = Nothing
        Return Ds
    End Function
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case 0 'ComboTareas

        End Select
    End Function
    ''' <summary>
    ''' Loads the row keyed by IDTarea into the eleven column properties and the two names. A NULL
    ''' column becomes Nothing, i.e. 0, the default date or Nothing text, and no row sets _Err with
    ''' a message. A failed query leaves the properties as they were.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim Ds As DataSet = _SeleccionaLlave()
        Dim Dt As DataTable

        If _Err = False Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                IDTarea = IIf(Dt.Rows(0).IsNull("IDTarea"), Nothing, Dt.Rows(0).Item("IDTarea"))
                IDBodega = IIf(Dt.Rows(0).IsNull("IDBodega"), Nothing, Dt.Rows(0).Item("IDBodega"))
                IDCompania = IIf(Dt.Rows(0).IsNull("IDCompania"), Nothing, Dt.Rows(0).Item("IDCompania"))
                IDTipoTarea = IIf(Dt.Rows(0).IsNull("IDTipoTarea"), Nothing, Dt.Rows(0).Item("IDTipoTarea"))

                _NombreTipoTarea = IIf(Dt.Rows(0).IsNull("NombreTipoTarea"), Nothing, Dt.Rows(0).Item("NombreTipoTarea"))
                IDEstadoArmado = IIf(Dt.Rows(0).IsNull("IDEstadoArmado"), Nothing, Dt.Rows(0).Item("IDEstadoArmado"))
                IDEquipo = IIf(Dt.Rows(0).IsNull("IDEquipo"), Nothing, Dt.Rows(0).Item("IDEquipo"))
                FechaHora = IIf(Dt.Rows(0).IsNull("FechaHora"), Nothing, Dt.Rows(0).Item("FechaHora"))
                Prioridad = IIf(Dt.Rows(0).IsNull("Prioridad"), Nothing, Dt.Rows(0).Item("Prioridad"))
                IDEstadoTarea = IIf(Dt.Rows(0).IsNull("IDEstadoTarea"), Nothing, Dt.Rows(0).Item("IDEstadoTarea"))
                _NombreEstadoTarea = IIf(Dt.Rows(0).IsNull("NombreEstadoTarea"), Nothing, Dt.Rows(0).Item("NombreEstadoTarea"))
                IDUsuario = IIf(Dt.Rows(0).IsNull("IDUsuario"), Nothing, Dt.Rows(0).Item("IDUsuario"))
                Mensaje = IIf(Dt.Rows(0).IsNull("Mensaje"), Nothing, Dt.Rows(0).Item("Mensaje"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Tarea para IDTarea " & IDTarea
            End If
        End If
        ' The DataSet and table are disposed on both outcomes, after their values have been copied
        ' into the properties.
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Clears only the eleven persisted columns; filter properties such as IDEmbarque,
    ''' LstEstadosTarea or CadenaPrioridadSurtido, and the Comando and Conexion flags, keep their
    ''' values between uses.
    ''' </summary>
    Private Sub _Reinicia()
        IDTarea = Nothing
        IDBodega = Nothing
        IDCompania = Nothing
        IDTipoTarea = Nothing
        IDEstadoArmado = Nothing
        IDEquipo = Nothing
        FechaHora = Nothing
        Prioridad = Nothing
        IDEstadoTarea = Nothing
        IDUsuario = Nothing
        Mensaje = Nothing
    End Sub

    ''' <summary>
    ''' Returns the earliest FechaHora of any type 6 task minus two seconds, e.g. 10:00:05 gives
    ''' 10:00:03; with no such task MIN is NULL and the result stays the default Date.
    ''' </summary>
    Private Function _MinimaPrioridad() As Date
        Dim Con As Object = TipoDB("strConnSQL")
        Dim Cadena As String
        Dim Ds As DataSet
        Dim Dt As DataTable
        Dim MFecha As Date

        Cadena += "SELECT MIN(FechaHora) as Prioridad FROM tarea WHERE IDTipoTarea = 6"

        If _EsTransaccion Then
            Ds = Con.SeleccionaDB(Cadena, "Tarea", Comando)
        Else
            Ds = Con.SeleccionaDB(Cadena, "Tarea")
        End If
        ' Here _Err is written only on failure, so an error left by an earlier call stays set
        ' after a successful one.
        If Not Con.err Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                If Not Dt.Rows(0).IsNull("Prioridad") Then
                    MFecha = IIf(Dt.Rows(0).IsNull("Prioridad"), Nothing, Dt.Rows(0).Item("Prioridad"))
                    MFecha = MFecha.AddSeconds(-2)
                End If
            End If
        Else
            _Err = Con.Err
            _ErrorStr = Con.ErrorStr
        End If
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If
        Return MFecha
    End Function


    ''' <summary>
    ''' The public members below only forward to the private implementations with the same
    ''' arguments.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina(ByVal TipoEliminacion As Tarea_Class.TipoElimina)
        _Elimina(TipoEliminacion)
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Sub Modifica()
        _Modifica()
    End Sub
    Public Sub Modifica( _
        ByVal OpcionModifica As Tarea_Class.TipoModificacion)
        _Modifica(OpcionModifica)
    End Sub
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    Public Function Selecciona(ByVal OpcionConsulta As Tarea_Class.TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    ''' <summary>
    ''' Passes "IDTarea" as the column for _ComboBusqueda to fill ddlBusqueda.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDTarea", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Sub Reinicia()
        _Reinicia()
    End Sub
    Public Function MinimaPrioridad() As Date
        Return _MinimaPrioridad()
    End Function

End Class
