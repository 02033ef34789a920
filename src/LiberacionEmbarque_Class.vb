' Prepares a shipment detail for release in a warehouse by deleting any earlier task programming
' and then building picking tasks with their per-document breakdown for every load sequence.
' Assigned-stock documents are handled first, then unassigned ones, then weight-handled products,
' then packaging. PreparaEmbarque drives the whole chain, while EliminaProgramacion runs only the
' deletion part; both take a transaction object whose Cmd is handed to every data-access object,
' and both open ConexionDB at the start and close it at the end. Each step records failure in _Err
' and _ErrorStr, and later steps are skipped once an error is set. The fields _SecuenciaCarga and
' _SecuenciaCargaInicial, together with the inherited task objects, carry state between methods,
' so the order of calls inside _PreparaEmbarque matters.
Option Explicit On

Public Class LiberacionEmbarque_Class
    Inherits Liberacion_class

#Region " Variables Miembro "

    ''' <summary>
    ''' Shipment key read by the catalog, criterion, conversion and inventory steps, and copied onto
    ''' _Embarque and _DetalleEmbarque when preparation starts.
    ''' </summary>
    Private _IDEmbarque As String
    ''' <summary>
    ''' Shipment detail key, used together with IDEmbarque by the same steps as IDEmbarque.
    ''' </summary>
    Private _IDDetalleEmbarque As Long

    'Compuestas
    Private _SecuenciaCargaInicial As Integer

    'Objetos
    Private _Embarque As Embarque_Class
    ''' <summary>
    ''' Filled from the ID properties in _PreparaEmbarque, but EliminaProgramacion replaces it with
    ''' the caller's instance. The delete steps read their keys from this object rather than from
    ''' IDEmbarque and IDDetalleEmbarque.
    ''' </summary>
    Private _DetalleEmbarque As DetalleEmbarque_Class

#End Region

#Region " Propiedades "
#Region " Propiedades Simples "

    ''' <summary>
    ''' Must be set, together with IDDetalleEmbarque, before PreparaEmbarque, because
    ''' _PreparaEmbarque copies both onto _Embarque and _DetalleEmbarque before loading them.
    ''' </summary>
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

#End Region
#End Region

#Region " Métodos Privados "

    ''' <summary>
    ''' Loads two inherited lookup arrays: _CatalogoProductos, with pack sizes, weight, volume and
    ''' the GeneraMovPiezas flag of products still to be picked, and _ProductosSurteEnPC, with the
    ''' IDs of products picked in the consolidation aisle of the shipment's warehouse. It returns
    ''' True when both queries succeed, even if either query returns no rows. It returns False when
    ''' either query fails, with _Err and _ErrorStr copied from the query object, which is why the
    ''' caller needs no Else branch.
    ''' </summary>
    Private Function _CargaCatalogoProducto() As Boolean
        Dim DS As DataSet
        Dim DT As DataTable
        Dim DR As DataRow
        Dim Tablas As Integer
        Dim Tabla As Integer
        Dim Sincat As Boolean
        Dim ds1 As DetalleSalida_Class = New DetalleSalida_Class

        Sincat = False

        ' The query object shares the transaction command, so its reads run inside the caller's
        ' transaction.
        ds1.IDEmbarque = IDEmbarque
        ds1.IDDetalleEmbarque = IDDetalleEmbarque
        ds1.Comando = _TransaccionDB.Cmd

        ' This query feeds the catalog that the product handlers later index through
        ' DatosProducto.Indice.
        DS = ds1.Selecciona(DetalleSalida_Class.TipoConsulta.ProductoPorSurtirEmbarque)
        If ds1.Err = False Then
            DT = DS.Tables(0)

            If DT.Rows.Count > 0 Then

                ' ReDim takes an upper bound, so the array gets Rows.Count + 1 slots. The loop
                ' fills indexes 0 to Rows.Count - 1; for example, 3 rows give indexes 0 to 3, and
                ' index 3 keeps default values.
                ReDim _CatalogoProductos(DT.Rows.Count)

                For Tabla = 0 To DT.Rows.Count - 1
                    DR = DT.Rows(Tabla)

                    _CatalogoProductos(Tabla).IDProducto = DR("IDProducto")
                    _CatalogoProductos(Tabla).UnidadXCaja = DR("UnidadXCaja")
                    _CatalogoProductos(Tabla).CajaXConjunto = DR("CajaXConjunto")

                    ' IIf evaluates both branches, which does no harm here because reading a
                    ' DBNull column yields DBNull.Value rather than failing. A null weight or
                    ' volume becomes Nothing, the default of the field's type.
                    _CatalogoProductos(Tabla).Peso = IIf(DR.IsNull("Peso"), Nothing, DR("Peso"))
                    _CatalogoProductos(Tabla).Volumen = IIf(DR.IsNull("Volumen"), Nothing, DR("Volumen"))
                    _CatalogoProductos(Tabla).GeneraMovPiezas = DR("GeneraMovPiezas")
                Next

            Else
                ' Having no pending products still counts as success. The second query below still
                ' runs and decides the final result.
                Sincat = True
            End If

        Else
            _Err = ds1.Err
            _ErrorStr = ds1.ErrorStr
        End If

        If Not Err Then

            ' The consolidation-aisle query is filtered by warehouse, so _Embarque must already be
            ' loaded; _PreparaEmbarque loads it before calling this method.
            ds1.IDBodega = _Embarque.IDBodega

            DS = ds1.Selecciona(DetalleSalida_Class.TipoConsulta.ProductosPorSurtirPCEmbarque)
            If ds1.Err = False Then
                DT = DS.Tables(0)

                If DT.Rows.Count > 0 Then

                    ' Same upper-bound sizing as the catalog array. When the query returns no
                    ' rows, the array is left as it was.
                    ReDim _ProductosSurteEnPC(DT.Rows.Count)

                    For Tablas = 0 To DT.Rows.Count - 1
                        DR = DT.Rows(Tablas)
                        _ProductosSurteEnPC(Tablas) = DR("IDProducto")
                    Next

                End If
                ' Success of the second query alone makes the function return True, whatever the
                ' first query's row count was.
                Sincat = True

            Else
                _Err = ds1.Err
                _ErrorStr = ds1.ErrorStr
            End If

        End If

        'limpiando objetos
        If Not DS Is Nothing Then
            ' Cleanup runs on every path. DS and DT stay Nothing when a query failed before they
            ' were assigned, and the Is Nothing checks cover that case.
            DS.Dispose()
            DS = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        Return Sincat
    End Function

    ''' <summary>
    ''' Refuses release when any product of the shipment detail lacks a picking-criterion
    ''' configuration. The NoCriterioSurtido query returns those products, and any returned row
    ''' makes the function set _Err and build a message naming every one of them. It returns True
    ''' only when the query succeeds with zero rows; a failed query also returns False, with the
    ''' query's error copied.
    ''' </summary>
    Private Function _ValidaCriterioSurtidoProductos() As Boolean
        Dim ds As DataSet
        Dim dt As DataTable
        Dim ValProdCrit As Boolean
        Dim dr As DataRow
        Dim ProdNoCrit As String = Nothing
        Dim ds1 As DetalleSalida_Class = New DetalleSalida_Class

        ds1.IDEmbarque = IDEmbarque
        ds1.IDDetalleEmbarque = IDDetalleEmbarque
        ds1.Comando = _TransaccionDB.Cmd

        ' The outcome depends on the row count alone: zero rows mean there is nothing to report.
        ds = ds1.Selecciona(DetalleSalida_Class.TipoConsulta.NoCriterioSurtido)
        If ds1.Err = False Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ValProdCrit = False
                _Err = True
                For Each dr In dt.Rows
                    ' ProdNoCrit starts as Nothing, and VB compares Nothing with a string as the
                    ' empty string, so no separator comes before the first ID. Rows P1, P2 and P3
                    ' yield "P1, P2, P3".
                    If ProdNoCrit <> Nothing Then
                        ProdNoCrit &= ", "
                    End If
                    ProdNoCrit &= dr("IDProducto")
                Next
                ' The message is built only after the loop, so it names every offending product,
                ' not just the first.
                _ErrorStr = " Los siguientes productos en el embarque no tienen configuración en criterio surtido: "
                _ErrorStr += ProdNoCrit & _
                ". No se puede liberar el embarque hasta que los productos sean configurados "
            Else
                ValProdCrit = True
            End If
        Else
            _Err = ds1.Err
            _ErrorStr = ds1.ErrorStr
            ValProdCrit = False
        End If

        'limpiando objetos
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

        ds1 = Nothing

        Return ValProdCrit

    End Function

    ''' <summary>
    ''' Releases the first load sequence of a consolidated shipment. It updates the Tarea rows of
    ''' that sequence with LiberaSecuenciaCarga and, only if that succeeds, the matching
    ''' DetalleTareaSurtido rows. It depends on _SecuenciaCargaInicial, which _Prepara sets, so it
    ''' must run after task generation. Errors from either update are copied into _Err and
    ''' _ErrorStr.
    ''' </summary>
    Private Sub _LiberaPrimeraSecuencia()

        _Tarea.Reinicia()
        _Tarea.IDEmbarque = _DetalleEmbarque.IDEmbarque
        _Tarea.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
        _Tarea.SecuenciaCarga = _SecuenciaCargaInicial
        _Tarea.Modifica(Tarea_Class.TipoModificacion.LiberaSecuenciaCarga)

        'if it was successful update in Tarea table, then follow for DetalleTareaSurtido
        If Not _Tarea.Err Then

            _DetalleTareaSurtido.Reinicia()
            _DetalleTareaSurtido.IDEmbarque = _DetalleEmbarque.IDEmbarque
            _DetalleTareaSurtido.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
            _DetalleTareaSurtido.SecuenciaCarga = _SecuenciaCargaInicial
            ' The detail-task update uses the same three keys as the task update, so both tables
            ' are moved for the same sequence.
            _DetalleTareaSurtido.Modifica(DetalleTareaSurtido_Class.TipoModicacion.LiberaSecuenciaCarga)

            'checking is we weren't able to update DetalleTareaSurtido
            If _DetalleTareaSurtido.Err Then
                _Err = _DetalleTareaSurtido.Err
                _ErrorStr = _DetalleTareaSurtido.ErrorStr
            End If

        Else
            _Err = _Tarea.Err
            _ErrorStr = _Tarea.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Creates one master label per load sequence and stamps it on that sequence's
    ''' DetalleTareaSurtido rows. For each sequence it draws the next number from the warehouse's
    ''' master-label generator, adds an EtiquetaMaestra with type -1, then runs
    ''' AsignaEtiquetaMaestra on _DetalleTareaSurtido with that sequence and label. Any failure sets
    ''' _Err and stops the loop; labels already added for earlier sequences are not removed here.
    ''' </summary>
    Private Sub _AsignaEtiquetasMaestrasPorSecuencia()
        Dim DS As DataSet
        Dim DT As DataTable
        Dim DR As DataRow
        Dim NumSec As Integer
        Dim Secuencia As String
        Dim ds1 As DetalleSalida_Class = New DetalleSalida_Class
        Dim SecuenciaBl As SecuenciaB_Class = New SecuenciaB_Class(SecuenciaB_Class.Entidad.SecuenciaEtiquetaMaestra)
        Dim EtiquetaMaestra As EtiquetaMaestra_Class = New EtiquetaMaestra_Class

        SecuenciaBl.IDBodega = _Embarque.IDBodega

        ' Keys are set once before the loop. Only SecuenciaCarga and EtiquetaMaestra change per
        ' iteration, so every update reuses the same shipment keys.
        _DetalleTareaSurtido.Reinicia()
        _DetalleTareaSurtido.IDEmbarque = _DetalleEmbarque.IDEmbarque
        _DetalleTareaSurtido.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque

        ds1.IDEmbarque = _DetalleEmbarque.IDEmbarque
        ds1.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
        ds1.Comando = _TransaccionDB.cmd

        ' This is the same sequence query that _Prepara walks, so the labels follow the same
        ' sequence rows.
        DS = ds1.Selecciona(DetalleSalida_Class.TipoConsulta.SecuenciasDeCargaEmbarque)
        If ds1.Err = False Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                NumSec = DT.Rows.Count

                Dim I As Integer = 0

                EtiquetaMaestra.Comando = _TransaccionDB.cmd
                ' The loop ends after the last sequence or as soon as an error is recorded. With 3
                ' sequences and a failure on the second, only the first sequence ends up fully
                ' labelled.
                Do While I < NumSec And Not Err
                    DR = DT.Rows(I)
                    ' _SecuenciaCarga is reused as the loop value, overwriting whatever the
                    ' preparation passes left in it.
                    _SecuenciaCarga = DR("SecuenciaCarga")

                    ' The generator was scoped to the shipment's warehouse above. A generator
                    ' failure stops the loop with the generator's own message.
                    Secuencia = SecuenciaBl.GeneraSecuencia()

                    If Not SecuenciaBl.Err Then
                        EtiquetaMaestra.EtiquetaMaestra = Secuencia
                        EtiquetaMaestra.IDBodega = _Embarque.IDBodega
                        EtiquetaMaestra.IDTipoEtiquetaMaestra = -1
                        EtiquetaMaestra.Agrega()

                        If Not EtiquetaMaestra.Err Then
                            _DetalleTareaSurtido.SecuenciaCarga = _SecuenciaCarga
                            _DetalleTareaSurtido.EtiquetaMaestra = Secuencia
                            _DetalleTareaSurtido.Modifica(DetalleTareaSurtido_Class.TipoModicacion.AsignaEtiquetaMaestra)
                            If _DetalleTareaSurtido.Err Then
                                _Err = True
                                _ErrorStr = _DetalleTareaSurtido.ErrorStr
                            End If
                        Else
                            _Err = True
                            _ErrorStr = EtiquetaMaestra.ErrorStr
                        End If

                    Else
                        _Err = True
                        _ErrorStr = SecuenciaBl.ErrorStr
                    End If
                    I += 1
                Loop

            Else
                _Err = True
                ' An empty sequence list is treated as an error here, as it is in _Prepara.
                _ErrorStr = " El detalle de embarque no esta asociado a ningun detalle de salida"
            End If

        Else
            _Err = True
            _ErrorStr = ds1.ErrorStr
        End If

        'limpiando objetos
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        EtiquetaMaestra = Nothing
        ds1 = Nothing

    End Sub

    ''' <summary>
    ''' Applies one bulk update, TareaConjuntoCompletoPesarSurtidoCajas, to the DetalleTareaSurtido
    ''' rows of the shipment detail, keyed by the ID properties rather than by _DetalleEmbarque. In
    ''' _PreparaEmbarque it runs after tasks, packaging and any master labels have been created. Any
    ''' failure sets _Err.
    ''' </summary>
    Private Sub _ConvierteTareas()
        Dim DTS As New DetalleTareaSurtido_Class

        DTS.IDEmbarque = IDEmbarque
        DTS.IDDetalleEmbarque = IDDetalleEmbarque

        DTS.Comando = _TransaccionDB.cmd

        DTS.Modifica(DetalleTareaSurtido_Class.TipoModicacion.TareaConjuntoCompletoPesarSurtidoCajas)
        If DTS.Err Then
            _Err = True
            _ErrorStr = DTS.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Runs the InventarioActual update on the shipment detail's DetalleSalida rows, but only when
    ''' the strProyecto application setting equals one specific project code. For any other value it
    ''' does nothing and leaves the error state untouched.
    ''' </summary>
    Private Sub RegistraInventarioEnDetallesSalida()

        Dim DS As New DetalleSalida_Class
        Dim IDProyecto As String

        ' GetValues returns Nothing for a missing key, so the strProyecto setting must exist in
        ' the application configuration or this line throws. Only its first value is used.
        IDProyecto = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        If IDProyecto = "LANLATIX" Then

            DS.Comando = _TransaccionDB.Cmd
            DS.IDEmbarque = IDEmbarque
            ' CInt narrows the Long detail ID, so values above Integer.MaxValue raise an
            ' OverflowException here.
            DS.IDDetalleEmbarque = CInt(IDDetalleEmbarque)
            DS.Modifica(DetalleSalida_Class.TipoModificacion.InventarioActual)

            If DS.Err Then
                _Err = True
                _ErrorStr = DS.ErrorStr
            End If

        End If

        DS = Nothing

    End Sub

    ''' <summary>
    ''' Performs the full release preparation, each step running only if every earlier one
    ''' succeeded. It loads the shipment, checks picking criteria, loads the product catalogs, loads
    ''' the shipment detail and deletes prior programming. It then builds tasks for assigned and
    ''' then unassigned documents per sequence, builds tasks for weight-handled products, prepares
    ''' packaging and marks the detail with states 3 and 1. For consolidated shipments it then
    ''' releases the first sequence and labels every sequence. It finally converts tasks and
    ''' registers inventory.
    ''' </summary>
    Private Sub _PreparaEmbarque(ByVal _TransaccionDB As Object)

        ' The parameter shadows the field, so Me is needed to store it; every helper reads the
        ' field, not the parameter.
        Me._TransaccionDB = _TransaccionDB

        ' In this class ConexionDB is read only by the company-configuration lookups in the
        ' packaging steps. Every other data object goes through the transaction command.
        ConexionDB = General_Module.TipoConexionDB()

        'estableciendo comando para objetos de acceso a datos
        _Embarque.Comando = _TransaccionDB.Cmd
        _Embarque.IDEmbarque = IDEmbarque

        ' Here _DetalleEmbarque's keys come from the public ID properties, whereas the delete-only
        ' entry point hands over a ready object instead.
        _DetalleEmbarque.Comando = _TransaccionDB.Cmd
        _DetalleEmbarque.IDEmbarque = IDEmbarque
        _DetalleEmbarque.IDDetalleEmbarque = IDDetalleEmbarque

        'obteniendo datos del embarque
        _Embarque.SeleccionaProceso()
        If _Embarque.Err = False Then

            ' Validation runs before any deletion, so a shipment with unconfigured products keeps
            ' its previous programming. Neither this check nor the catalog load has an Else
            ' branch, because both set _Err themselves before returning False.
            If _ValidaCriterioSurtidoProductos() = True Then
                If _CargaCatalogoProducto() = True Then

                    'obteniendo datos del detalle de embarque
                    _DetalleEmbarque.SeleccionaProceso()
                    If _DetalleEmbarque.Err = False Then

                        'eliminando programacion anterior
                        _EliminaProgramacionAnterior()

                        If Err = False Then

                            'preparando documentos asignados
                            _Prepara("Asignados")

                            ' All sequences are walked once for documents with assigned stock,
                            ' then walked a second time for the unassigned documents.
                            If Err = False Then

                                'preparando documentos no asignados
                                _Prepara("NoAsignados")

                                If Err = False Then

                                    'preparando productos con peso
                                    _PreparaProductosConPeso()

                                    ' Weight-handled products are processed after both sequence
                                    ' passes and look up their own load sequence per document row,
                                    ' leaving _SecuenciaCarga at the last row's value.
                                    If _Err = False Then

                                        'preparando empaque
                                        _PreparaEmpaque()

                                        ' Packaging is prepared only after every kind of task has
                                        ' been generated without error.
                                        If _Err = False Then

                                            'actualizando status de detalle de embarque a Listo para Liberar
                                            _DetalleEmbarque.IDEstadoEmbarque = 3
                                            _DetalleEmbarque.IDEstadoSurtido = 1

                                            ' The detail is saved with its new states before the
                                            ' consolidated-picking steps, so those steps run
                                            ' against a detail already carrying states 3 and 1.
                                            _DetalleEmbarque.Modifica()
                                            If _DetalleEmbarque.Err = False Then

                                                'preparando etiquetas maestras por cada secuencia de tareas en el embarque solo si aplica surtido consolidado
                                                If _DetalleEmbarque.AplicaSurtidoConsolidado = "SI" Then

                                                    'liberando primera secuencia de carga
                                                    _LiberaPrimeraSecuencia()

                                                    'asignando etiquetas maestras por secuencia
                                                    If Err = False Then
                                                        ' Labels are assigned only after the first sequence
                                                        ' was released successfully. For shipments whose
                                                        ' flag is not "SI", neither step runs.
                                                        _AsignaEtiquetasMaestrasPorSecuencia()
                                                    End If

                                                End If

                                                'convirtiedo las tareas para liberarlas
                                                If Err = False Then
                                                    ' Conversion and inventory registration run for
                                                    ' every shipment, consolidated or not, as long as no
                                                    ' error has been recorded.
                                                    _ConvierteTareas()
                                                End If

                                                ' registra los inventarios entre origen y destino de las tareas
                                                If Err = False Then
                                                    RegistraInventarioEnDetallesSalida()
                                                End If

                                            Else
                                                _Err = True
                                                _ErrorStr = _DetalleEmbarque.ErrorStr
                                            End If

                                        End If

                                    End If

                                End If

                            End If

                        End If

                    Else
                        _Err = True
                        _ErrorStr = _DetalleEmbarque.ErrorStr
                    End If

                End If
            End If
        Else
            ' Failure to load the shipment skips every other step, including the deletion of prior
            ' programming.
            _Err = True
            _ErrorStr = _Embarque.ErrorStr
        End If

        ' All branches fall through to here, so the connection is closed after an error too.
        ' Nothing in this method commits or rolls back the transaction.
        ConexionDB.Close()
        ConexionDB.Dispose()

    End Sub

    ''' <summary>
    ''' Calls Reinicia on the shared _Tarea and fills the fields common to every picking task from
    ''' DatosProducto, with fixed task type 5 and priority 1. Each generator calls it before setting
    ''' IDEstadoArmado and creating tasks through _GeneraTarea.
    ''' </summary>
    Private Sub _IniciaDatosTarea(ByRef DatosProducto As DatosProducto_struc)

        _Tarea.Reinicia()
        _Tarea.IDBodega = DatosProducto.IDBodega
        _Tarea.IDCompania = DatosProducto.IDCompania
        _Tarea.IDTipoTarea = 5
        _Tarea.IDEstadoTarea = DatosProducto.IDEstadoTarea
        _Tarea.Prioridad = 1

    End Sub

    ''' <summary>
    ''' Prepares the shared _DetalleTareaSurtido template that each generator then completes with
    ''' movement type, stock flag and quantity. Product, quality, container, lot and consolidation
    ''' flag come from DatosProducto, and destination location and dock come from _DetalleEmbarque.
    ''' The sequence is read from _SecuenciaCarga, not from a parameter, so the caller must have set
    ''' it for the product being processed.
    ''' </summary>
    Private Sub _InicaDatosDetalleTareaSurtido(ByRef DatosProducto As DatosProducto_struc)
        _DetalleTareaSurtido.Reinicia()
        _DetalleTareaSurtido.IDBodega = DatosProducto.IDBodega
        _DetalleTareaSurtido.IDCompania = DatosProducto.IDCompania
        _DetalleTareaSurtido.IDEstadoTarea = DatosProducto.IDEstadoTarea
        _DetalleTareaSurtido.IDProducto = DatosProducto.IDProducto

        _DetalleTareaSurtido.IDEstadoCalidad = DatosProducto.IDEstadoCalidad
        _DetalleTareaSurtido.IDTipoContenedor = DatosProducto.IDTipoContenedor
        _DetalleTareaSurtido.IDTipoLote = DatosProducto.IDTipoLote
        _DetalleTareaSurtido.Lote = DatosProducto.Lote
        _DetalleTareaSurtido.AplicaSurtidoConsolidado = DatosProducto.AplicaSurtidoConsolidado

        ' Pack sizes are copied only for a product-specific packing; otherwise these fields are
        ' left as Reinicia leaves them.
        If DatosProducto.ArmadoEspecifico = "SI" Then
            _DetalleTareaSurtido.UnidadXCaja = DatosProducto.UnidadXCaja
            _DetalleTareaSurtido.CajaXConjunto = DatosProducto.CajaXConjunto
        End If

        _DetalleTareaSurtido.IDEmbarque = _DetalleEmbarque.IDEmbarque
        _DetalleTareaSurtido.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
        _DetalleTareaSurtido.IDUbicacionDestino = _DetalleEmbarque.IDUbicacion
        _DetalleTareaSurtido.IDAnden = _DetalleEmbarque.IDAnden
        _DetalleTareaSurtido.SecuenciaCarga = _SecuenciaCarga
        _DetalleTareaSurtido.Peso = DatosProducto.Peso
        _DetalleTareaSurtido.Volumen = DatosProducto.Volumen
        _DetalleTareaSurtido.SurtidoInterno = DatosProducto.SurtidoInterno

        _DetalleTareaSurtido.Fase = 1

    End Sub

    ''' <summary>
    ''' Delete-only entry point. It adopts the caller's shipment detail and transaction, and opens
    ''' ConexionDB because the packaging deletion reads company configuration through it. It then
    ''' runs _EliminaProgramacionAnterior and closes the connection. Unlike the preparation path it
    ''' never loads the _Embarque field, which is why _EliminaProgramacionEmpaque loads its own
    ''' copy.
    ''' </summary>
    Private Sub _EliminaProgramacion(ByVal _DetalleEmbarque As DetalleEmbarque_Class, ByVal _TransaccionDB As Object)

        ConexionDB = General_Module.TipoConexionDB()

        ' Me is required because both parameters shadow fields of the same name.
        Me._DetalleEmbarque = _DetalleEmbarque

        Me._TransaccionDB = _TransaccionDB

        _EliminaProgramacionAnterior()

        ConexionDB.Close()
        ConexionDB.Dispose()

    End Sub

    ''' <summary>
    ''' Removes packaging programming for the detail when the shipment's company packs sets, boxes
    ''' or pieces; when none of the three flags is "SI" it simply succeeds. It loads a local
    ''' Embarque by ID because, on the EliminaProgramacion path, the _Embarque field is never
    ''' loaded. On success it explicitly clears _Err and _ErrorStr.
    ''' </summary>
    Private Sub _EliminaProgramacionEmpaque()
        Dim ConfiguracionCompania As ConfiguracionCompania_Class = New ConfiguracionCompania_Class
        Dim _PreparacionEmpaque As PreparacionEmpaque_Class = New PreparacionEmpaque_Class
        ' This local shadows the _Embarque field, so the field is neither read nor changed here.
        Dim _Embarque As Embarque_Class = New Embarque_Class

        _Embarque.IDEmbarque = _DetalleEmbarque.IDEmbarque
        _Embarque.SeleccionaProceso()
        If Not _Embarque.Err Then

            'estableciendo compania a configuracion
            ConfiguracionCompania.IDCompania = _Embarque.IDCompania
            ' The configuration read uses ConexionDB rather than the transaction command, which is
            ' why both entry points open ConexionDB first.
            ConfiguracionCompania.Conexion = ConexionDB
            ConfiguracionCompania.SeleccionaProceso()

            'validando que compania empaca caja, conjunto o pieza completa
            If Not ConfiguracionCompania.Err Then
                ' VB's Or does not short-circuit, so all three flags are evaluated; a single "SI"
                ' among them is enough.
                If ConfiguracionCompania.EmpacaConjunto = "SI" Or ConfiguracionCompania.EmpacaCaja = "SI" Or _
                ConfiguracionCompania.EmpacaPieza = "SI" Then

                    'preparando empaque
                    _PreparacionEmpaque.EliminaProgramacion(_DetalleEmbarque.IDEmbarque, _DetalleEmbarque.IDDetalleEmbarque, _TransaccionDB)

                    If Not _PreparacionEmpaque.Err Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = _PreparacionEmpaque.Err
                        _ErrorStr = _PreparacionEmpaque.ErrorStr
                    End If

                Else
                    _Err = False
                    _ErrorStr = Nothing
                End If
            Else
                _Err = ConfiguracionCompania.Err
                _ErrorStr = ConfiguracionCompania.ErrorStr
            End If

        Else
            _Err = _Embarque.Err
            _ErrorStr = _Embarque.ErrorStr
        End If

        'limpiando objetos
        _Embarque = Nothing
        ConfiguracionCompania = Nothing
        _PreparacionEmpaque = Nothing

    End Sub

    ''' <summary>
    ''' Deletes the detail's master labels through the transaction command using the
    ''' EnEmbarqueLiberacion mode, copying any error. It is the first deletion step in
    ''' _EliminaProgramacionAnterior.
    ''' </summary>
    Private Sub _EliminaEtiquetasMaestras(ByVal _DetalleEmbarque As DetalleEmbarque_Class)
        Dim EtiquetaMaestra As EtiquetaMaestra_Class = New EtiquetaMaestra_Class

        EtiquetaMaestra.IDEmbarque = _DetalleEmbarque.IDEmbarque
        EtiquetaMaestra.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque

        EtiquetaMaestra.Comando = _TransaccionDB.cmd

        EtiquetaMaestra.Elimina(EtiquetaMaestra_Class.TipoElimina.EnEmbarqueLiberacion)

        If EtiquetaMaestra.Err Then
            _Err = EtiquetaMaestra.Err
            _ErrorStr = EtiquetaMaestra.ErrorStr
        End If

        EtiquetaMaestra = Nothing
    End Sub

    ''' <summary>
    ''' Clears what a previous preparation created for the shipment detail, in a fixed order: master
    ''' labels, breakdown rows, tasks, DetalleTareaSurtido rows, then packaging programming. Each
    ''' step runs only if the previous one left no error, and a failing step's error is copied into
    ''' _Err and _ErrorStr. It starts with the inherited _InciaClasesYTransaccion, which both entry
    ''' points reach only after setting _TransaccionDB.
    ''' </summary>
    Private Sub _EliminaProgramacionAnterior()

        _InciaClasesYTransaccion()

        ' 1ro se elimina de eetiquetamaestra donde la secuencia no este asociada a un surtido consolidado
        _EliminaEtiquetasMaestras(_DetalleEmbarque)

        If Not _Err Then

            ' 1ro se eliminan los detalletareasurtido desglosados del embarque, en otras palabras los que se generaron para la preparacion
            _DesgloseDetalleTareaSurtido.IDEmbarque = _DetalleEmbarque.IDEmbarque
            _DesgloseDetalleTareaSurtido.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque

            _DesgloseDetalleTareaSurtido.Elimina(DesgloseDetalleTareaSurtido_Class.TipoElimina.TodoEmbarque)

            If Not _DesgloseDetalleTareaSurtido.Err Then

                ' 2do se eliminan las tareas del embarque
                _Tarea.IDEmbarque = _DetalleEmbarque.IDEmbarque
                _Tarea.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque

                _Tarea.Elimina(Tarea_Class.TipoElimina.TodoDeDetalleEmbarque)

                If Not _Tarea.Err Then

                    ' 3ro se eliminan los detalletareasurtido consolidados del embarque para las tareas emmbarque borradas
                    _DetalleTareaSurtido.IDEmbarque = _DetalleEmbarque.IDEmbarque
                    _DetalleTareaSurtido.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                    _DetalleTareaSurtido.Elimina(DetalleTareaSurtido_Class.TipoElimina.TodoEmbarque)

                    If Not _DetalleTareaSurtido.Err Then

                        ' 4to se eliminan las programaciones de empaque
                        'SI LOS PRODUCTOS EMPACARAN ENTONCES SE GENERARA UNA PROGRAMACION DE EMPAQUE
                        _EliminaProgramacionEmpaque()

                    Else
                        _Err = _DetalleTareaSurtido.Err
                        _ErrorStr = _DetalleTareaSurtido.ErrorStr
                    End If

                Else
                    _Err = _Tarea.Err
                    _ErrorStr = _Tarea.ErrorStr
                End If

            Else
                _Err = _DesgloseDetalleTareaSurtido.Err
                _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
            End If

        End If

    End Sub

    ''' <summary>
    ''' Walks the load sequences of the shipment detail in query order, setting _SecuenciaCarga for
    ''' each before delegating to the assigned or unassigned handler. Any TipoDocumentos other than
    ''' "Asignados" selects the unassigned handler. The loop stops at the first recorded error, and
    ''' an empty sequence list is itself an error.
    ''' </summary>
    Private Sub _Prepara(ByRef TipoDocumentos As String)
        ' Sección de Variables
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim nSecuencias As Integer
        Dim I As Integer
        Dim ds1 As DetalleSalida_Class = New DetalleSalida_Class

        ' Comando destinado a obtener las secuencias de carga del embarque
        ds1.IDEmbarque = _DetalleEmbarque.IDEmbarque
        ds1.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
        ds1.Comando = _TransaccionDB.cmd
        ds = ds1.Selecciona(DetalleSalida_Class.TipoConsulta.SecuenciasDeCargaEmbarque)
        If ds1.Err = False Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                nSecuencias = dt.Rows.Count
                I = 0
                ' An Integer that was never set equals Nothing, that is 0, so the first call
                ' captures the first sequence and the second call keeps it. Nothing in this class
                ' resets the field, so on a reused instance an earlier run's value stays unless
                ' that value was 0.
                If _SecuenciaCargaInicial = Nothing Then
                    dr = dt.Rows(I)
                    _SecuenciaCargaInicial = dr("SecuenciaCarga")
                End If
                ' With sequences 10, 20 and 30 and a failure while handling 20, sequence 30 is
                ' never processed.
                Do While I < nSecuencias And Err = False
                    dr = dt.Rows(I)
                    ' _SecuenciaCarga is how the current sequence reaches the handlers and the
                    ' task template; neither takes a sequence parameter.
                    _SecuenciaCarga = dr("SecuenciaCarga")
                    If TipoDocumentos = "Asignados" Then
                        _AsignadosSecuencia()
                    Else
                        _NoAsignadosSecuencia()
                    End If
                    I += 1
                Loop
            Else
                _Err = True
                _ErrorStr = " El detalle de embarque no esta asociado a ningun detalle de salida"
            End If
        Else
            _Err = True
            _ErrorStr = ds1.ErrorStr
        End If

        'limpiando objetos
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

        ds1 = Nothing

    End Sub

    ''' <summary>
    ''' Creation counterpart of _EliminaProgramacionEmpaque. When the company packs sets, boxes or
    ''' pieces, it calls PreparaEmpaque for the detail with the transaction object; otherwise it
    ''' succeeds without doing anything. It reads IDCompania from the _Embarque field, so that field
    ''' must already be loaded, as _PreparaEmbarque ensures.
    ''' </summary>
    Private Sub _PreparaEmpaque()
        Dim ConfiguracionCompania As ConfiguracionCompania_Class = New ConfiguracionCompania_Class
        Dim _PreparacionEmpaque As PreparacionEmpaque_Class = New PreparacionEmpaque_Class

        'estableciendo compania a configuracion
        ConfiguracionCompania.IDCompania = _Embarque.IDCompania
        ConfiguracionCompania.Conexion = ConexionDB
        ConfiguracionCompania.SeleccionaProceso()

        'validando que compania empaca caja, conjunto o pieza completa
        If Not ConfiguracionCompania.Err Then
            If ConfiguracionCompania.EmpacaConjunto = "SI" Or ConfiguracionCompania.EmpacaCaja = "SI" Or _
            ConfiguracionCompania.EmpacaPieza = "SI" Then

                'preparando empaque
                _PreparacionEmpaque.PreparaEmpaque(_DetalleEmbarque.IDEmbarque, _DetalleEmbarque.IDDetalleEmbarque, 1, _TransaccionDB)

                If Not _PreparacionEmpaque.Err Then
                    ' Success clears the error state explicitly. This is reached only when no
                    ' earlier error exists, because _PreparaEmbarque checks _Err before calling.
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _PreparacionEmpaque.Err
                    _ErrorStr = _PreparacionEmpaque.ErrorStr
                End If

            Else
                _Err = False
                _ErrorStr = Nothing
            End If
        Else
            _Err = ConfiguracionCompania.Err
            _ErrorStr = ConfiguracionCompania.ErrorStr
        End If

        'limpiando objetos
        ConfiguracionCompania = Nothing
        _PreparacionEmpaque = Nothing

    End Sub

#Region "Manejo de documentos asignados"

    ''' <summary>
    ''' Creates one piece-movement task, type 3, for a product's loose pieces in the current load
    ''' sequence and spreads its quantity over assigned-stock document rows. After _GeneraTarea
    ''' runs, it queries PreparaSurtidoDetalles filtered by shipment, sequence, product, quality,
    ''' container, lot and, for specific packings, pack sizes. It then adds one breakdown row per
    ''' usable document row until the quantity is used up.
    ''' </summary>
    Private Sub _GeneraMovtoPiezasAsigSecProd(ByRef DatosProducto As DatosProducto_struc)
        Dim _DetalleAsignaExistencia As New DetalleAsignaExistencia_Class
        Dim CantidadDisponible As Double
        Dim CantidadRequerida As Double
        Dim CantidadAsignada As Double
        Dim CantidadAsignadaDesglose As Double
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim nSubDetalles As Integer
        Dim ContinuaAsignacion As Boolean
        ContinuaAsignacion = True

        ' Order matters: _Tarea and _DetalleTareaSurtido must be filled before _GeneraTarea.
        ' IDEstadoArmado is set after _IniciaDatosTarea because that call begins with Reinicia.
        _IniciaDatosTarea(DatosProducto)
        _Tarea.IDEstadoArmado = 2
        _InicaDatosDetalleTareaSurtido(DatosProducto)

        _DetalleTareaSurtido.IDTipoMovimiento = 3
        _DetalleTareaSurtido.AsignaExistencias = "SI"
        _DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadPiezas

        _GeneraTarea(DatosProducto)
        ' CantidadDisponible is the part of the task quantity not yet split across documents; it
        ' starts at the full piece count.
        CantidadDisponible = DatosProducto.CantidadPiezas

        ' _GeneraTarea reports failure through _Err. When it fails, no breakdown rows are
        ' attempted and its error is kept.
        If _Err = False Then

            _DetalleAsignaExistencia.Comando = _TransaccionDB.Cmd
            _DetalleAsignaExistencia.IDEmbarque = _DetalleEmbarque.IDEmbarque
            _DetalleAsignaExistencia.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
            _DetalleAsignaExistencia.SecuenciaCarga = _SecuenciaCarga
            _DetalleAsignaExistencia.IDCompania = DatosProducto.IDCompania
            _DetalleAsignaExistencia.IDProducto = DatosProducto.IDProducto
            _DetalleAsignaExistencia.IDEstadoCalidad = DatosProducto.IDEstadoCalidad
            _DetalleAsignaExistencia.IDTipoContenedor = DatosProducto.IDTipoContenedor
            _DetalleAsignaExistencia.IDTipoLote = DatosProducto.IDTipoLote
            _DetalleAsignaExistencia.Lote = DatosProducto.Lote

            If DatosProducto.ArmadoEspecifico = "SI" Then
                _DetalleAsignaExistencia.UnidadXCaja = DatosProducto.UnidadXCaja
                _DetalleAsignaExistencia.CajaXConjunto = DatosProducto.CajaXConjunto
            End If

            'buscando documentos asignados para preparar la secuencia en cuestion
            _DetalleAsignaExistencia.SurtidoInterno = DatosProducto.SurtidoInterno

            ds = _DetalleAsignaExistencia.Selecciona(DetalleAsignaExistencia_Class.TipoConsulta.PreparaSurtidoDetalles)
            If _DetalleAsignaExistencia.Err = False Then
                dt = ds.Tables(0)
                nSubDetalles = dt.Rows.Count
                If nSubDetalles > 0 Then
                    ' Every breakdown row below is linked to the current _Tarea.IDTarea, set once
                    ' before the loop.
                    _DesgloseDetalleTareaSurtido.IDTarea = _Tarea.IDTarea
                    Dim I2 As Integer = 0
                    ' The loop stops at the end of the rows, when the quantity is fully split, or
                    ' after an insert failure. If the rows run out first, the leftover stays
                    ' unsplit and no error is raised.
                    Do While I2 < nSubDetalles And CantidadDisponible > 0 And _
                    ContinuaAsignacion = True
                        CantidadRequerida = 0
                        dr = dt.Rows(I2)
                        ' The breakdown object is shared, and only its document keys and quantity
                        ' change per row, so the IDTarea set earlier stays on every row.
                        _DesgloseDetalleTareaSurtido.IDDocumentoSalida = dr("IDDocumentoSalida")
                        _DesgloseDetalleTareaSurtido.IDDetalleSalida = dr("IDDetalleSalida")
                        _DesgloseDetalleTareaSurtido.IDSubDetalleSalida = dr("IDSubDetalleSalida")
                        _DetalleAsignaExistencia.CantidadAsignada = dr("CantidadAsignada")
                        CantidadAsignadaDesglose = dr("CantidadDetalle")

                        ' CantidadAsignadaDS minus CantidadDetalle is what the document row still
                        ' has unsplit. Rows with nothing left are skipped without using any
                        ' quantity.
                        If dr("CantidadAsignadaDS") - CantidadAsignadaDesglose > 0 Then
                            ' CantidadAsignada becomes the smaller of that remainder and the row's
                            ' assigned stock, and CantidadRequerida the smaller of that and the
                            ' amount still available. Example with 10 available: DS 8, detail 2,
                            ' assigned 5 gives min(6,5)=5, leaving 5; DS 4, detail 0, assigned 7
                            ' gives 4, leaving 1; the next usable row takes 1 and the loop ends.
                            If dr("CantidadAsignadaDS") - CantidadAsignadaDesglose >= _DetalleAsignaExistencia.CantidadAsignada Then
                                CantidadAsignada = _DetalleAsignaExistencia.CantidadAsignada
                            Else
                                CantidadAsignada = dr("CantidadAsignadaDS") - CantidadAsignadaDesglose
                            End If
                            If CantidadAsignada >= CantidadDisponible Then
                                CantidadRequerida = CantidadDisponible
                            Else
                                CantidadRequerida = CantidadAsignada
                            End If
                            _DesgloseDetalleTareaSurtido.CantidadRequerida = CantidadRequerida
                            ' Agrega adds one breakdown row from the fields currently set on the
                            ' shared _DesgloseDetalleTareaSurtido.
                            _DesgloseDetalleTareaSurtido.Agrega()
                            If _DesgloseDetalleTareaSurtido.Err Then
                                ContinuaAsignacion = False
                                _Err = True
                                _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
                            End If
                            ' The decrement also happens after a failed insert, but the cleared
                            ' ContinuaAsignacion ends the loop anyway.
                            CantidadDisponible -= CantidadRequerida
                        End If
                        I2 += 1
                    Loop
                Else
                    ContinuaAsignacion = False
                    _Err = True
                    ' Finding no matching document rows is an error, because the task just created
                    ' would have no breakdown.
                    _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                End If
            Else
                ContinuaAsignacion = False
                _Err = True
                _ErrorStr = _DetalleAsignaExistencia.ErrorStr
            End If
        Else
            ContinuaAsignacion = False
        End If

        'limpiando objetos
        _DetalleAsignaExistencia = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Box counterpart of the piece generator. It creates one task of movement type 2 for
    ''' CantidadCajas, which may already include leftover units folded in by
    ''' _AsignadosSecuenciaProducto. The quantity is split over assigned-stock rows with the same
    ''' remainder rule.
    ''' </summary>
    Private Sub _GeneraMovtoCajasAsigSecProd(ByRef DatosProducto As DatosProducto_struc)
        Dim _DetalleAsignaExistencia As New DetalleAsignaExistencia_Class
        Dim CantidadDisponible As Double
        Dim CantidadRequerida As Double
        Dim CantidadAsignada As Double
        Dim CantidadAsignadaDesglose As Double
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim nSubDetalles As Integer
        Dim ContinuaAsignacion As Boolean
        ContinuaAsignacion = True

        _IniciaDatosTarea(DatosProducto)
        _Tarea.IDEstadoArmado = 2
        _InicaDatosDetalleTareaSurtido(DatosProducto)

        _DetalleTareaSurtido.IDTipoMovimiento = 2
        _DetalleTareaSurtido.AsignaExistencias = "SI"
        ' For example, 2 whole boxes of 12 plus 6 folded-in units give a required quantity of 30
        ' for this single task.
        _DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadCajas

        _GeneraTarea(DatosProducto)
        CantidadDisponible = DatosProducto.CantidadCajas

        If _Err = False Then

            _DetalleAsignaExistencia.Comando = _TransaccionDB.cmd
            _DetalleAsignaExistencia.IDEmbarque = _DetalleEmbarque.IDEmbarque
            _DetalleAsignaExistencia.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
            _DetalleAsignaExistencia.SecuenciaCarga = _SecuenciaCarga
            _DetalleAsignaExistencia.IDCompania = DatosProducto.IDCompania
            _DetalleAsignaExistencia.IDProducto = DatosProducto.IDProducto
            _DetalleAsignaExistencia.IDEstadoCalidad = DatosProducto.IDEstadoCalidad
            _DetalleAsignaExistencia.IDTipoContenedor = DatosProducto.IDTipoContenedor
            _DetalleAsignaExistencia.IDTipoLote = DatosProducto.IDTipoLote
            _DetalleAsignaExistencia.Lote = DatosProducto.Lote

            If DatosProducto.ArmadoEspecifico = "SI" Then
                _DetalleAsignaExistencia.UnidadXCaja = DatosProducto.UnidadXCaja
                _DetalleAsignaExistencia.CajaXConjunto = DatosProducto.CajaXConjunto
            End If

            'buscando documentos asignados para preparar la secuencia en cuestion
            _DetalleAsignaExistencia.SurtidoInterno = DatosProducto.SurtidoInterno

            ds = _DetalleAsignaExistencia.Selecciona(DetalleAsignaExistencia_Class.TipoConsulta.PreparaSurtidoDetalles)
            If _DetalleAsignaExistencia.Err = False Then
                dt = ds.Tables(0)
                nSubDetalles = dt.Rows.Count
                If nSubDetalles > 0 Then
                    _DesgloseDetalleTareaSurtido.IDTarea = _Tarea.IDTarea
                    Dim I2 As Integer = 0
                    ' The stopping rules match the piece generator: if the required quantity
                    ' exceeds the documents' remainders, the excess stays unsplit without an
                    ' error.
                    Do While I2 < nSubDetalles And CantidadDisponible > 0 And _
                    ContinuaAsignacion = True
                        CantidadRequerida = 0
                        dr = dt.Rows(I2)
                        _DesgloseDetalleTareaSurtido.IDDocumentoSalida = dr("IDDocumentoSalida")
                        _DesgloseDetalleTareaSurtido.IDDetalleSalida = dr("IDDetalleSalida")
                        _DesgloseDetalleTareaSurtido.IDSubDetalleSalida = dr("IDSubDetalleSalida")
                        _DetalleAsignaExistencia.CantidadAsignada = dr("CantidadAsignada")
                        CantidadAsignadaDesglose = dr("CantidadDetalle")

                        ' Example with 30 available: DS 20, detail 5, assigned 18 gives
                        ' min(15,18)=15, leaving 15; DS 10 with detail 10 is skipped; DS 40,
                        ' detail 0, assigned 25 is capped at the remaining 15, leaving 0.
                        If dr("CantidadAsignadaDS") - CantidadAsignadaDesglose > 0 Then
                            If dr("CantidadAsignadaDS") - CantidadAsignadaDesglose >= _DetalleAsignaExistencia.CantidadAsignada Then
                                CantidadAsignada = _DetalleAsignaExistencia.CantidadAsignada
                            Else
                                CantidadAsignada = dr("CantidadAsignadaDS") - CantidadAsignadaDesglose
                            End If
                            If CantidadAsignada >= CantidadDisponible Then
                                CantidadRequerida = CantidadDisponible
                            Else
                                CantidadRequerida = CantidadAsignada
                            End If
                            _DesgloseDetalleTareaSurtido.CantidadRequerida = CantidadRequerida
                            _DesgloseDetalleTareaSurtido.Agrega()
                            If _DesgloseDetalleTareaSurtido.Err Then
                                ContinuaAsignacion = False
                                _Err = True
                                _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
                            End If
                            CantidadDisponible -= CantidadRequerida
                        End If
                        I2 += 1
                    Loop
                Else
                    ContinuaAsignacion = False
                    _Err = True
                    _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                End If
            Else
                ContinuaAsignacion = False
                _Err = True
                _ErrorStr = _DetalleAsignaExistencia.ErrorStr
            End If
        Else
            ContinuaAsignacion = False
        End If

        'limpiando objetos
        _DetalleAsignaExistencia = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates nConjuntos separate set tasks, movement type 1 with IDEstadoArmado 1, each for
    ''' CantidadXConjunto units, and splits each one on its own over assigned-stock rows. The
    ''' document query is re-run for every set, after the breakdown rows of the previous sets have
    ''' been added.
    ''' </summary>
    Private Sub _GenMovtosConjuntoAsigSecProd(ByRef DatosProducto As DatosProducto_struc)
        Dim _DetalleAsignaExistencia As New DetalleAsignaExistencia_Class
        Dim CantidadDisponible As Double
        Dim CantidadRequerida As Double
        Dim CantidadAsignada As Double
        Dim CantidadAsignadaDesglose As Double
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim nSubDetalles As Integer
        ' nConjunto counts from 1, so without errors the loop runs nConjuntos times; with 130
        ' units and 60 per set, two tasks of 60 are created.
        Dim nConjunto As Integer = 1
        Dim ContinuaAsignacion As Boolean
        ContinuaAsignacion = True

        _IniciaDatosTarea(DatosProducto)
        _Tarea.IDEstadoArmado = 1
        _InicaDatosDetalleTareaSurtido(DatosProducto)

        _DetalleTareaSurtido.IDTipoMovimiento = 1
        _DetalleTareaSurtido.AsignaExistencias = "SI"
        ' The template quantity is set once, outside the loop, because every set task has the same
        ' size.
        _DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadXConjunto

        ' ContinuaAsignacion turns False on any failure, which stops the remaining sets. Tasks
        ' already created for earlier sets are not undone here.
        Do While nConjunto <= DatosProducto.nConjuntos And ContinuaAsignacion = True
            _GeneraTarea(DatosProducto)
            CantidadDisponible = DatosProducto.CantidadXConjunto

            If _Err = False Then

                ' Reinicia is called on every pass and all filter fields are then set again, so
                ' each set's query starts from the same filter.
                _DetalleAsignaExistencia.Reinicia()
                _DetalleAsignaExistencia.Comando = _TransaccionDB.Cmd
                _DetalleAsignaExistencia.IDEmbarque = _DetalleEmbarque.IDEmbarque
                _DetalleAsignaExistencia.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                _DetalleAsignaExistencia.SecuenciaCarga = _SecuenciaCarga
                _DetalleAsignaExistencia.IDCompania = DatosProducto.IDCompania
                _DetalleAsignaExistencia.IDProducto = DatosProducto.IDProducto
                _DetalleAsignaExistencia.IDEstadoCalidad = DatosProducto.IDEstadoCalidad
                _DetalleAsignaExistencia.IDTipoContenedor = DatosProducto.IDTipoContenedor
                _DetalleAsignaExistencia.IDTipoLote = DatosProducto.IDTipoLote
                _DetalleAsignaExistencia.Lote = DatosProducto.Lote

                If DatosProducto.ArmadoEspecifico = "SI" Then
                    _DetalleAsignaExistencia.UnidadXCaja = DatosProducto.UnidadXCaja
                    _DetalleAsignaExistencia.CajaXConjunto = DatosProducto.CajaXConjunto
                End If

                'buscando documentos asignados para preparar la secuencia en cuestion
                _DetalleAsignaExistencia.SurtidoInterno = DatosProducto.SurtidoInterno

                ds = _DetalleAsignaExistencia.Selecciona(DetalleAsignaExistencia_Class.TipoConsulta.PreparaSurtidoDetalles)
                If _DetalleAsignaExistencia.Err = False Then
                    dt = ds.Tables(0)
                    nSubDetalles = dt.Rows.Count
                    If nSubDetalles > 0 Then
                        _DesgloseDetalleTareaSurtido.IDTarea = _Tarea.IDTarea
                        Dim I2 As Integer = 0
                        Do While I2 < nSubDetalles And CantidadDisponible > 0 And _
                        ContinuaAsignacion = True
                            CantidadRequerida = 0
                            dr = dt.Rows(I2)
                            _DesgloseDetalleTareaSurtido.IDDocumentoSalida = dr("IDDocumentoSalida")
                            _DesgloseDetalleTareaSurtido.IDDetalleSalida = dr("IDDetalleSalida")
                            _DesgloseDetalleTareaSurtido.IDSubDetalleSalida = dr("IDSubDetalleSalida")
                            _DetalleAsignaExistencia.CantidadAsignada = dr("CantidadAsignada")
                            CantidadAsignadaDesglose = dr("CantidadDetalle")

                            If dr("CantidadAsignadaDS") - CantidadAsignadaDesglose > 0 Then
                                If dr("CantidadAsignadaDS") - CantidadAsignadaDesglose >= _DetalleAsignaExistencia.CantidadAsignada Then
                                    CantidadAsignada = _DetalleAsignaExistencia.CantidadAsignada
                                Else
                                    CantidadAsignada = dr("CantidadAsignadaDS") - CantidadAsignadaDesglose
                                End If
                                If CantidadAsignada >= CantidadDisponible Then
                                    CantidadRequerida = CantidadDisponible
                                Else
                                    CantidadRequerida = CantidadAsignada
                                End If
                                _DesgloseDetalleTareaSurtido.CantidadRequerida = CantidadRequerida
                                _DesgloseDetalleTareaSurtido.Agrega()
                                If _DesgloseDetalleTareaSurtido.Err Then
                                    ContinuaAsignacion = False
                                    _Err = True
                                    _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
                                End If
                                CantidadDisponible -= CantidadRequerida
                            End If
                            I2 += 1
                        Loop
                    Else
                        ContinuaAsignacion = False
                        _Err = True
                        _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                    End If
                Else
                    ContinuaAsignacion = False
                    _Err = True
                    _ErrorStr = _DetalleAsignaExistencia.ErrorStr
                End If

            Else
                ContinuaAsignacion = False
            End If

            nConjunto += 1
        Loop

        'limpiando objetos
        _DetalleAsignaExistencia = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Turns one assigned-stock product line into set, box and piece tasks for the current load
    ''' sequence. It first settles the packing, using the row's pack sizes or the product
    ''' presentation when either size is 0. It then splits CantidadTotal into whole sets, whole
    ''' boxes and a remainder, and chooses the task state. Finally it calls the set, box and piece
    ''' generators in that order, each only while no error is recorded.
    ''' </summary>
    Private Sub _AsignadosSecuenciaProducto(ByRef DatosProducto As DatosProducto_struc)
        Dim CantidadCajasSobrantes As Double
        Dim LiberaTodoParaMultiAnden As String

        ' GetValues returns Nothing for a missing key, so the LiberaTodoParaMultiAnden setting
        ' must exist in the configuration; it is read again for every product.
        LiberaTodoParaMultiAnden = System.Configuration.ConfigurationSettings.AppSettings.GetValues("LiberaTodoParaMultiAnden").GetValue(0)

        ' Null pack sizes arrive as 0, because the caller maps DBNull to Nothing, which converts
        ' to 0. A missing size therefore also triggers the presentation lookup.
        If DatosProducto.UnidadXCaja = 0 Or DatosProducto.CajaXConjunto = 0 Then
            DatosProducto.ArmadoEspecifico = "NO"
            _ConsultaPresentacionProducto(DatosProducto)
        Else
            DatosProducto.ArmadoEspecifico = "SI"
        End If


        ' A missing packing is an error on the assigned path and stops the sequence loop, whereas
        ' the unassigned path skips the product silently.
        If DatosProducto.ArmadoEspecifico = "NO" And _
        (DatosProducto.UnidadXCaja = 0 Or DatosProducto.CajaXConjunto = 0) Then
            _Err = True
            _ErrorStr = "No existe un armado para generar las tareas para el producto " & DatosProducto.IDProducto
        ElseIf DatosProducto.ArmadoEspecifico = "NO" And _
        DatosProducto.UnidadXCaja <> 0 And DatosProducto.CajaXConjunto <> 0 Then
            ' When the lookup supplied both sizes, the error state is cleared, overriding any
            ' error state set before this point.
            _Err = False
            _ErrorStr = Nothing
        End If

        If Err = False Then

            'obteniendo unidad x caja
            _ConsultaDatosProducto(DatosProducto)
            ' CantidadXConjunto is the number of units per set; 12 units per box and 5 boxes per
            ' set give 60.
            DatosProducto.CantidadXConjunto = DatosProducto.UnidadXCaja * DatosProducto.CajaXConjunto

            'obteniendo cantidad de cunjuntos requeridos a preparar y asignando cantidad que se tenga que preparar en conjuntos
            'a variables de cajas x conjuntos y piezas
            DatosProducto.nConjuntos = CInt(Fix(DatosProducto.CantidadTotal / DatosProducto.CantidadXConjunto))
            ' Fix truncated nConjuntos above, so with CantidadTotal 130 and 60 per set it is 2 and
            ' this line gives 120. The divisions rely on both pack sizes being nonzero at this
            ' point.
            DatosProducto.CantidadConjuntos = DatosProducto.nConjuntos * DatosProducto.CantidadXConjunto

            'obteniendo cantidad de CajasSobrantes
            CantidadCajasSobrantes = DatosProducto.CantidadTotal - DatosProducto.CantidadConjuntos
            ' The 10 units left after the sets give Fix(10 / 12) = 0 whole boxes. With
            ' CantidadTotal 150, the 30 left give 2 boxes of 12 (24) and leave 6.
            DatosProducto.nCajas = CInt(Fix(CantidadCajasSobrantes / DatosProducto.UnidadXCaja))
            DatosProducto.CantidadCajas = DatosProducto.nCajas * DatosProducto.UnidadXCaja

            'obteniendo sobrante en piezas
            CantidadCajasSobrantes -= DatosProducto.CantidadCajas

            ' From here, CantidadCajasSobrantes holds the loose units left after whole sets and
            ' whole boxes.
            If Not DatosProducto.Indice < 0 Then

                'estableciendo el manejo de la cantidad sobrante en cajas  como un movimiento de piezas
                If _CatalogoProductos(DatosProducto.Indice).GeneraMovPiezas = "SI" Then
                    ' With GeneraMovPiezas "SI", the remainder becomes a separate piece task, so
                    ' 130 units give 2 sets and a 10-piece task.
                    DatosProducto.nPiezas = CantidadCajasSobrantes
                    DatosProducto.CantidadPiezas = CantidadCajasSobrantes
                    'obteniendo numero de piezas sobrantes y asumiendo como un movimiento de cajas incompletas la cantidad sobrante en pieza
                Else
                    DatosProducto.nPiezas = 0
                    DatosProducto.CantidadPiezas = 0
                    ' Otherwise the remainder is added to the box quantity, and with no whole
                    ' boxes nCajas is forced to 1 so that a box task still gets created. So 130
                    ' units give 2 sets and one box task of 10, and 150 units give 2 sets and one
                    ' box task of 30.
                    If DatosProducto.nCajas = 0 And CantidadCajasSobrantes > 0 Then
                        DatosProducto.nCajas = 1
                    End If
                    DatosProducto.CantidadCajas += CantidadCajasSobrantes
                End If
            Else
                DatosProducto.nPiezas = 0
                DatosProducto.CantidadPiezas = 0
                'obteniendo numero de piezas sobrantes y asumiendo como un movimiento de cajas incompletas la cantidad sobrante en pieza
                If DatosProducto.nCajas = 0 And CantidadCajasSobrantes > 0 Then
                    DatosProducto.nCajas = 1
                End If
                DatosProducto.CantidadCajas += CantidadCajasSobrantes
            End If

            'obteniendo tipo de surtido para la tarea
            If _BuscaProductoSurteEnPC(DatosProducto.IDProducto) >= 0 Then
                'El producto surtira en pasillo de consolidado
                DatosProducto.AplicaSurtidoConsolidado = "NO"
                DatosProducto.IDEstadoTarea = 12 'en embarque liberación al surtido consolidado
            Else
                'El productono surtira en pasillo de consolidado
                DatosProducto.AplicaSurtidoConsolidado = _DetalleEmbarque.AplicaSurtidoConsolidado
                ' Products outside the consolidation aisle follow the detail's flag: "NO" gives
                ' state 1. State 14 is used only when LiberaTodoParaMultiAnden is "NO" and
                ' LiberaTareasSecuencias is empty or "NO"; every other combination gives state 1.
                If _DetalleEmbarque.AplicaSurtidoConsolidado = "NO" Then
                    DatosProducto.IDEstadoTarea = 1 'Pendiente
                Else
                    If LiberaTodoParaMultiAnden = "NO" Then
                        ' VB compares a String with Nothing as the empty string, so an empty
                        ' LiberaTareasSecuencias also counts as not set.
                        If _DetalleEmbarque.LiberaTareasSecuencias = Nothing Or _
                        _DetalleEmbarque.LiberaTareasSecuencias = "NO" Then
                            DatosProducto.IDEstadoTarea = 14 'en embarque liberación al surtido consolidado
                        Else
                            DatosProducto.IDEstadoTarea = 1 'Pendiente
                        End If
                    Else
                        DatosProducto.IDEstadoTarea = 1 'Pendiente
                    End If
                End If
            End If

            ' Generators run sets, then boxes, then pieces. The set call needs no error check,
            ' because this block is entered only when no error exists.
            If DatosProducto.nConjuntos > 0 Then
                _GenMovtosConjuntoAsigSecProd(DatosProducto)
            End If
            ' nCajas is only tested for being greater than 0 here; the box generator creates a
            ' single task covering all of CantidadCajas.
            If Err = False And DatosProducto.nCajas > 0 Then
                _GeneraMovtoCajasAsigSecProd(DatosProducto)
            End If
            If Err = False And DatosProducto.nPiezas > 0 Then
                _GeneraMovtoPiezasAsigSecProd(DatosProducto)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads the assigned-stock product lines for the current _SecuenciaCarga and hands each active
    ''' one to _AsignadosSecuenciaProducto through DatosProducto. Rows whose ProductoActivo is
    ''' "DESCONTINUADO" are skipped, and an empty result is not an error. The loop ends at the first
    ''' recorded error.
    ''' </summary>
    Private Sub _AsignadosSecuencia()

        Dim DS As DataSet
        Dim DT As DataTable
        Dim DR As DataRow
        Dim NumDetSal As Integer
        Dim DSA As New DetalleAsignaExistencia_Class
        Dim DatosProducto As DatosProducto_struc
        DSA.Comando = _TransaccionDB.Cmd
        DSA.IDEmbarque = _DetalleEmbarque.IDEmbarque
        DSA.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
        DSA.SecuenciaCarga = _SecuenciaCarga
        DS = DSA.Selecciona(DetalleAsignaExistencia_Class.TipoConsulta.PreparaSurtido)

        If DSA.Err = False Then

            DT = DS.Tables(0)

            If DT.Rows.Count > 0 Then

                NumDetSal = DT.Rows.Count

                ' Assigning Nothing to an Integer gives 0, so iteration starts at the first row.
                Dim I As Integer = Nothing

                Do While I < NumDetSal And Err = False

                    DR = DT.Rows(I)

                    ' ProductoActivo is compared as text, so only the exact value "DESCONTINUADO"
                    ' is skipped.
                    If DR.Item("ProductoActivo") <> "DESCONTINUADO" Then
                        ' The same structure serves every row, and Iniciliza is called before it
                        ' is filled again for the next product.
                        DatosProducto.Iniciliza()

                        DatosProducto.IDCompania = _Embarque.IDCompania
                        DatosProducto.IDBodega = _Embarque.IDBodega
                        DatosProducto.IDProducto = DR("IDProducto")
                        DatosProducto.IDEstadoCalidad = DR("IDEstadoCalidad")
                        ' For assigned documents, the quantity to prepare is the assigned
                        ' quantity, not the requested one.
                        DatosProducto.CantidadTotal = DR("CantidadAsignada")

                        DatosProducto.IDTipoContenedor = IIf(DR.IsNull("IDTipoContenedor"), Nothing, DR("IDTipoContenedor"))
                        DatosProducto.IDTipoLote = IIf(DR.IsNull("IDTipoLote"), Nothing, DR("IDTipoLote"))
                        DatosProducto.Lote = IIf(DR.IsNull("Lote"), Nothing, DR("Lote"))

                        ' DBNull pack sizes become Nothing, that is 0, which the product handler
                        ' treats as a request to look up the presentation.
                        DatosProducto.UnidadXCaja = IIf(DR.IsNull("UnidadXCaja"), Nothing, DR("UnidadXCaja"))
                        DatosProducto.CajaXConjunto = IIf(DR.IsNull("CajaXConjunto"), Nothing, DR("CajaXConjunto"))

                        DatosProducto.SurtidoInterno = IIf(DR.IsNull("SurtidoInterno"), Nothing, DR("SurtidoInterno"))

                        ' This index is later used to read GeneraMovPiezas from
                        ' _CatalogoProductos. A negative value skips that read, and any remainder
                        ' is then folded into boxes.
                        DatosProducto.Indice = _BuscaProducto(DatosProducto.IDProducto)

                        _AsignadosSecuenciaProducto(DatosProducto)
                    End If

                    I += 1

                Loop

            End If

        Else
            _Err = True
            _ErrorStr = DSA.ErrorStr
        End If

        DSA = Nothing

        'limpiando objetos
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

    End Sub

#End Region

#Region "Manejo de documentos No asigandos"

    ''' <summary>
    ''' Piece task for documents without assigned stock. It follows the assigned piece generator,
    ''' but with AsignaExistencias "NO", a DetalleSalida PreparaSurtidoDetalles query, and splitting
    ''' by each row's CantidadRequerida minus what its breakdown already holds.
    ''' </summary>
    Private Sub _GeneraMovtoPiezasNoAsigSecProd(ByRef DatosProducto As DatosProducto_struc)
        Dim _DetalleSalida As New DetalleSalida_Class
        Dim CantidadDisponible As Double
        Dim CantidadRequerida As Double
        Dim CantidadSubDetalle As Double
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim nSubDetalles As Integer
        Dim ContinuaAsignacion As Boolean
        ContinuaAsignacion = True

        _IniciaDatosTarea(DatosProducto)
        _Tarea.IDEstadoArmado = 2
        _InicaDatosDetalleTareaSurtido(DatosProducto)
        _DetalleTareaSurtido.IDTipoMovimiento = 3
        _DetalleTareaSurtido.AsignaExistencias = "NO"
        _DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadPiezas
        _GeneraTarea(DatosProducto)
        CantidadDisponible = DatosProducto.CantidadPiezas

        If _Err = False Then

            'buscando documentos asignados para preparar la secuencia en cuestion
            _DetalleSalida.Comando = _TransaccionDB.Cmd
            _DetalleSalida.IDEmbarque = _DetalleEmbarque.IDEmbarque
            _DetalleSalida.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
            _DetalleSalida.SecuenciaCarga = _SecuenciaCarga
            _DetalleSalida.IDCompania = DatosProducto.IDCompania
            _DetalleSalida.IDProducto = DatosProducto.IDProducto
            _DetalleSalida.IDEstadoCalidad = DatosProducto.IDEstadoCalidad
            _DetalleSalida.IDTipoContenedor = DatosProducto.IDTipoContenedor
            _DetalleSalida.Lote = DatosProducto.Lote
            _DetalleSalida.IDTipoLote = DatosProducto.IDTipoLote

            If DatosProducto.ArmadoEspecifico = "SI" Then
                _DetalleSalida.UnidadXCaja = DatosProducto.UnidadXCaja
                _DetalleSalida.CajaXConjunto = DatosProducto.CajaXConjunto
            End If

            'buscando documentos asignados para preparar la secuencia en cuestion
            _DetalleSalida.SurtidoInterno = DatosProducto.SurtidoInterno

            ds = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.PreparaSurtidoDetalles)
            If _DetalleSalida.Err = False Then
                dt = ds.Tables(0)
                nSubDetalles = dt.Rows.Count
                If nSubDetalles > 0 Then
                    _DesgloseDetalleTareaSurtido.IDTarea = _Tarea.IDTarea
                    Dim I2 As Integer = 0
                    Do While I2 < nSubDetalles And CantidadDisponible > 0 And _
                    ContinuaAsignacion = True
                        CantidadRequerida = 0
                        dr = dt.Rows(I2)
                        _DesgloseDetalleTareaSurtido.IDDocumentoSalida = dr("IDDocumentoSalida")
                        _DesgloseDetalleTareaSurtido.IDDetalleSalida = dr("IDDetalleSalida")
                        _DesgloseDetalleTareaSurtido.IDSubDetalleSalida = dr("IDSubDetalleSalida")
                        ' The _DetalleSalida property is used here only to hold the current row's
                        ' required quantity for the comparisons below.
                        _DetalleSalida.CantidadRequerida = dr("CantidadRequerida")
                        CantidadSubDetalle = dr("CantidadDetalle")

                        ' Each row takes the smaller of its unsplit requirement and the amount
                        ' still available. Example with 12 available: required 10 with 4 split
                        ' gives 6, leaving 6; required 3 with 3 split is skipped; required 20 with
                        ' 0 split takes the last 6.
                        If _DetalleSalida.CantidadRequerida - CantidadSubDetalle > 0 Then

                            If _DetalleSalida.CantidadRequerida - CantidadSubDetalle >= CantidadDisponible Then
                                CantidadRequerida = CantidadDisponible
                            Else
                                CantidadRequerida = _DetalleSalida.CantidadRequerida - CantidadSubDetalle
                            End If

                            _DesgloseDetalleTareaSurtido.CantidadRequerida = CantidadRequerida
                            _DesgloseDetalleTareaSurtido.Agrega()
                            If _DesgloseDetalleTareaSurtido.Err Then
                                ContinuaAsignacion = False
                                _Err = True
                                _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
                            End If
                            CantidadDisponible -= CantidadRequerida

                        End If
                        I2 += 1
                    Loop
                Else
                    ContinuaAsignacion = False
                    _Err = True
                    _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                End If
            Else
                ContinuaAsignacion = False
                _Err = True
                _ErrorStr = _DetalleSalida.ErrorStr
            End If
        Else
            ContinuaAsignacion = False
        End If

        'limpiando objetos
        _DetalleSalida = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Box task for unassigned documents, movement type 2, covering all of CantidadCajas in one
    ''' task and split with the same remainder rule as the unassigned piece generator.
    ''' </summary>
    Private Sub _GeneraMovtoCajasNoAsigSecProd(ByRef DatosProducto As DatosProducto_struc)
        Dim _DetalleSalida As New DetalleSalida_Class
        Dim CantidadDisponible As Double
        Dim CantidadRequerida As Double
        Dim CantidadSubDetalle As Double
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim nSubDetalles As Integer
        Dim ContinuaAsignacion As Boolean
        ContinuaAsignacion = True

        _IniciaDatosTarea(DatosProducto)
        _Tarea.IDEstadoArmado = 2
        _InicaDatosDetalleTareaSurtido(DatosProducto)
        _DetalleTareaSurtido.IDTipoMovimiento = 2
        _DetalleTareaSurtido.AsignaExistencias = "NO"
        _DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadCajas
        _GeneraTarea(DatosProducto)
        CantidadDisponible = DatosProducto.CantidadCajas

        If _Err = False Then

            'buscando documentos asignados para preparar la secuencia en cuestion
            _DetalleSalida.Comando = _TransaccionDB.Cmd
            _DetalleSalida.IDEmbarque = _DetalleEmbarque.IDEmbarque
            _DetalleSalida.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
            _DetalleSalida.SecuenciaCarga = _SecuenciaCarga
            _DetalleSalida.IDCompania = DatosProducto.IDCompania
            _DetalleSalida.IDProducto = DatosProducto.IDProducto
            _DetalleSalida.IDEstadoCalidad = DatosProducto.IDEstadoCalidad
            _DetalleSalida.IDTipoContenedor = DatosProducto.IDTipoContenedor
            _DetalleSalida.Lote = DatosProducto.Lote
            _DetalleSalida.IDTipoLote = DatosProducto.IDTipoLote

            If DatosProducto.ArmadoEspecifico = "SI" Then
                _DetalleSalida.UnidadXCaja = DatosProducto.UnidadXCaja
                _DetalleSalida.CajaXConjunto = DatosProducto.CajaXConjunto
            End If

            'buscando documentos asignados para preparar la secuencia en cuestion
            _DetalleSalida.SurtidoInterno = DatosProducto.SurtidoInterno

            ds = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.PreparaSurtidoDetalles)
            If _DetalleSalida.Err = False Then
                dt = ds.Tables(0)
                nSubDetalles = dt.Rows.Count
                If nSubDetalles > 0 Then
                    _DesgloseDetalleTareaSurtido.IDTarea = _Tarea.IDTarea
                    Dim I2 As Integer = 0
                    Do While I2 < nSubDetalles And CantidadDisponible > 0 And _
                    ContinuaAsignacion = True
                        CantidadRequerida = 0
                        dr = dt.Rows(I2)
                        _DesgloseDetalleTareaSurtido.IDDocumentoSalida = dr("IDDocumentoSalida")
                        _DesgloseDetalleTareaSurtido.IDDetalleSalida = dr("IDDetalleSalida")
                        _DesgloseDetalleTareaSurtido.IDSubDetalleSalida = dr("IDSubDetalleSalida")
                        _DetalleSalida.CantidadRequerida = dr("CantidadRequerida")
                        CantidadSubDetalle = dr("CantidadDetalle")

                        ' With 24 available, a row requiring 30 with 10 split takes 20, and a row
                        ' requiring 8 with 0 split takes the remaining 4.
                        If _DetalleSalida.CantidadRequerida - CantidadSubDetalle > 0 Then

                            If _DetalleSalida.CantidadRequerida - CantidadSubDetalle >= CantidadDisponible Then
                                CantidadRequerida = CantidadDisponible
                            Else
                                CantidadRequerida = _DetalleSalida.CantidadRequerida - CantidadSubDetalle
                            End If

                            _DesgloseDetalleTareaSurtido.CantidadRequerida = CantidadRequerida
                            _DesgloseDetalleTareaSurtido.Agrega()
                            If _DesgloseDetalleTareaSurtido.Err Then
                                ContinuaAsignacion = False
                                _Err = True
                                _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
                            End If
                            CantidadDisponible -= CantidadRequerida

                        End If
                        I2 += 1
                    Loop
                Else
                    ContinuaAsignacion = False
                    _Err = True
                    _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                End If
            Else
                ContinuaAsignacion = False
                _Err = True
                _ErrorStr = _DetalleSalida.ErrorStr
            End If
        Else
            ContinuaAsignacion = False
        End If

        'limpiando objetos
        _DetalleSalida = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Set tasks for unassigned documents: nConjuntos tasks of CantidadXConjunto each. Every set is
    ''' split separately over DetalleSalida rows, with the query repeated after the previous sets'
    ''' breakdown rows were added.
    ''' </summary>
    Private Sub _GenMovtosConjuntoNoAsigSecProd(ByRef DatosProducto As DatosProducto_struc)
        Dim _DetalleSalida As New DetalleSalida_Class
        Dim CantidadDisponible As Double
        Dim CantidadRequerida As Double
        Dim CantidadSubDetalle As Double
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim nSubDetalles As Integer
        Dim nConjunto As Integer = 1
        Dim ContinuaAsignacion As Boolean
        ContinuaAsignacion = True

        _IniciaDatosTarea(DatosProducto)
        _Tarea.IDEstadoArmado = 1
        _InicaDatosDetalleTareaSurtido(DatosProducto)
        _DetalleTareaSurtido.IDTipoMovimiento = 1
        _DetalleTareaSurtido.AsignaExistencias = "NO"
        _DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadXConjunto

        Do While nConjunto <= DatosProducto.nConjuntos And ContinuaAsignacion = True
            _GeneraTarea(DatosProducto)
            CantidadDisponible = DatosProducto.CantidadXConjunto

            If _Err = False Then

                'buscando documentos asignados para preparar la secuencia en cuestion
                _DetalleSalida.Reinicia()
                _DetalleSalida.Comando = _TransaccionDB.Cmd
                _DetalleSalida.IDEmbarque = _DetalleEmbarque.IDEmbarque
                _DetalleSalida.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                _DetalleSalida.SecuenciaCarga = _SecuenciaCarga
                _DetalleSalida.IDCompania = DatosProducto.IDCompania
                _DetalleSalida.IDProducto = DatosProducto.IDProducto
                _DetalleSalida.IDEstadoCalidad = DatosProducto.IDEstadoCalidad
                _DetalleSalida.IDTipoContenedor = DatosProducto.IDTipoContenedor
                _DetalleSalida.Lote = DatosProducto.Lote
                _DetalleSalida.IDTipoLote = DatosProducto.IDTipoLote

                If DatosProducto.ArmadoEspecifico = "SI" Then
                    _DetalleSalida.UnidadXCaja = DatosProducto.UnidadXCaja
                    _DetalleSalida.CajaXConjunto = DatosProducto.CajaXConjunto
                End If

                'buscando documentos asignados para preparar la secuencia en cuestion
                _DetalleSalida.SurtidoInterno = DatosProducto.SurtidoInterno

                ds = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.PreparaSurtidoDetalles)
                If _DetalleSalida.Err = False Then
                    dt = ds.Tables(0)
                    nSubDetalles = dt.Rows.Count
                    If nSubDetalles > 0 Then
                        _DesgloseDetalleTareaSurtido.IDTarea = _Tarea.IDTarea
                        Dim I2 As Integer = 0
                        Do While I2 < nSubDetalles And CantidadDisponible > 0 And _
                        ContinuaAsignacion = True
                            CantidadRequerida = 0
                            dr = dt.Rows(I2)
                            _DesgloseDetalleTareaSurtido.IDDocumentoSalida = dr("IDDocumentoSalida")
                            _DesgloseDetalleTareaSurtido.IDDetalleSalida = dr("IDDetalleSalida")
                            _DesgloseDetalleTareaSurtido.IDSubDetalleSalida = dr("IDSubDetalleSalida")
                            _DetalleSalida.CantidadRequerida = dr("CantidadRequerida")
                            CantidadSubDetalle = dr("CantidadDetalle")

                            If _DetalleSalida.CantidadRequerida - CantidadSubDetalle > 0 Then

                                ' Within one set of 60, rows with remainders of 45 and 50 give 45
                                ' from the first row and 15 from the second.
                                If _DetalleSalida.CantidadRequerida - CantidadSubDetalle >= CantidadDisponible Then
                                    CantidadRequerida = CantidadDisponible
                                Else
                                    CantidadRequerida = _DetalleSalida.CantidadRequerida - CantidadSubDetalle
                                End If

                                _DesgloseDetalleTareaSurtido.CantidadRequerida = CantidadRequerida
                                _DesgloseDetalleTareaSurtido.Agrega()
                                If _DesgloseDetalleTareaSurtido.Err Then
                                    ContinuaAsignacion = False
                                    _Err = True
                                    _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
                                End If
                                CantidadDisponible -= CantidadRequerida

                            End If
                            I2 += 1
                        Loop
                    Else
                        ContinuaAsignacion = False
                        _Err = True
                        _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                    End If
                Else
                    ContinuaAsignacion = False
                    _Err = True
                    _ErrorStr = _DetalleSalida.ErrorStr
                End If

            Else
                ContinuaAsignacion = False
            End If

            nConjunto += 1
        Loop

        'limpiando objetos
        _DetalleSalida = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Unassigned counterpart of _AsignadosSecuenciaProducto, with the same packing resolution,
    ''' set, box and piece split, and task-state choice. The difference is that a product with no
    ''' usable packing is skipped without an error, leaving GeneraCaja False, instead of stopping
    ''' the run.
    ''' </summary>
    Private Sub _NoAsignadosSecuenciaProducto(ByRef DatosProducto As DatosProducto_struc)
        Dim CantidadCajasSobrantes As Double
        Dim GeneraCaja As Boolean
        Dim LiberaTodoParaMultiAnden As String

        LiberaTodoParaMultiAnden = System.Configuration.ConfigurationSettings.AppSettings.GetValues("LiberaTodoParaMultiAnden").GetValue(0)

        'if boxforunitofmeasure from product or boxforconjunction from catprox are 0 can't be handled as a specific cnfiguration for preparing
        If DatosProducto.UnidadXCaja = 0 Or DatosProducto.CajaXConjunto = 0 Then

            'all values are set as 0 so an specific config can be found and assigned according to fouded results
            DatosProducto.ArmadoEspecifico = "NO"
            _ConsultaPresentacionProducto(DatosProducto)
        Else
            DatosProducto.ArmadoEspecifico = "SI"
        End If

        'checking whether or not any value was founded for boxforunitofmeasure or boxforconjunction
        If DatosProducto.ArmadoEspecifico = "NO" And _
        (DatosProducto.UnidadXCaja = 0 Or DatosProducto.CajaXConjunto = 0) Then
            ' With no packing found, this product is skipped and the loop in _NoAsignadosSecuencia
            ' moves on to the next row.
            GeneraCaja = False
        ElseIf DatosProducto.ArmadoEspecifico = "SI" Then
            GeneraCaja = True
        ElseIf DatosProducto.ArmadoEspecifico = "NO" And _
        DatosProducto.UnidadXCaja <> 0 And DatosProducto.CajaXConjunto <> 0 Then
            GeneraCaja = True
        End If

        If GeneraCaja = True And Err = False Then

            'obteniendo unidad x caja
            _ConsultaDatosProducto(DatosProducto)
            ' The arithmetic matches the assigned path: 250 units with 10 per box and 4 boxes per
            ' set give 6 sets (240), 10 left, 1 whole box and a remainder of 0.
            DatosProducto.CantidadXConjunto = DatosProducto.UnidadXCaja * DatosProducto.CajaXConjunto

            'obteniendo cantidad de cunjuntos requeridos a preparar y asignando cantidad que se tenga que preparar en conjuntos
            'a variables de cajas x conjuntos y piezas
            DatosProducto.nConjuntos = CInt(Fix(DatosProducto.CantidadTotal / DatosProducto.CantidadXConjunto))
            DatosProducto.CantidadConjuntos = DatosProducto.nConjuntos * DatosProducto.CantidadXConjunto

            'obteniendo cantidad de CajasSobrantes
            CantidadCajasSobrantes = DatosProducto.CantidadTotal - DatosProducto.CantidadConjuntos
            DatosProducto.nCajas = CInt(Fix(CantidadCajasSobrantes / DatosProducto.UnidadXCaja))
            DatosProducto.CantidadCajas = DatosProducto.nCajas * DatosProducto.UnidadXCaja

            'obteniendo sobrante en piezas
            CantidadCajasSobrantes -= DatosProducto.CantidadCajas

            If Not DatosProducto.Indice < 0 Then

                'estableciendo el manejo de la cantidad sobrante en cajas como un movimiento de piezas
                If _CatalogoProductos(DatosProducto.Indice).GeneraMovPiezas = "SI" Then
                    DatosProducto.nPiezas = CantidadCajasSobrantes
                    DatosProducto.CantidadPiezas = CantidadCajasSobrantes

                Else
                    DatosProducto.nPiezas = 0
                    DatosProducto.CantidadPiezas = 0

                    ' For example, 247 units give 6 sets, 7 left and 0 whole boxes, so the 7
                    ' become one box task of 7 units.
                    If DatosProducto.nCajas = 0 And CantidadCajasSobrantes > 0 Then
                        'obteniendo numero de piezas sobrantes y asumiendo como un movimiento de cajas incompletas la cantidad sobrante en pieza
                        DatosProducto.nCajas = 1
                    End If

                    DatosProducto.CantidadCajas += CantidadCajasSobrantes
                End If

            Else
                DatosProducto.nPiezas = 0
                DatosProducto.CantidadPiezas = 0

                If DatosProducto.nCajas = 0 And CantidadCajasSobrantes > 0 Then
                    'obteniendo numero de piezas sobrantes y asumiendo como un movimiento de cajas incompletas la cantidad sobrante en pieza
                    DatosProducto.nCajas = 1
                End If

                DatosProducto.CantidadCajas += CantidadCajasSobrantes
            End If

            'obteniendo tipo de surtido para la tarea
            If _BuscaProductoSurteEnPC(DatosProducto.IDProducto) >= 0 Then
                'El producto surtira en pasillo de consolidado
                DatosProducto.AplicaSurtidoConsolidado = "NO"
                DatosProducto.IDEstadoTarea = 12 'en embarque liberación al surtido consolidado
            Else
                'El productono surtira en pasillo de consolidado
                DatosProducto.AplicaSurtidoConsolidado = _DetalleEmbarque.AplicaSurtidoConsolidado
                If _DetalleEmbarque.AplicaSurtidoConsolidado = "NO" Then
                    DatosProducto.IDEstadoTarea = 1 'Pendiente
                Else
                    If LiberaTodoParaMultiAnden = "NO" Then
                        If _DetalleEmbarque.LiberaTareasSecuencias = Nothing Or _
                        _DetalleEmbarque.LiberaTareasSecuencias = "NO" Then
                            DatosProducto.IDEstadoTarea = 14 'en embarque liberación al surtido consolidado
                        Else
                            DatosProducto.IDEstadoTarea = 1 'Pendiente
                        End If
                    Else
                        DatosProducto.IDEstadoTarea = 1 'Pendiente
                    End If
                End If
            End If

            ' Sets, then boxes, then pieces, each later kind skipped once an error is recorded.
            If DatosProducto.nConjuntos > 0 Then
                _GenMovtosConjuntoNoAsigSecProd(DatosProducto)
            End If
            If Err = False And DatosProducto.nCajas > 0 Then
                _GeneraMovtoCajasNoAsigSecProd(DatosProducto)
            End If
            If Err = False And DatosProducto.nPiezas > 0 Then
                _GeneraMovtoPiezasNoAsigSecProd(DatosProducto)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads the product lines without assigned stock for the current load sequence and feeds each
    ''' non-discontinued one to _NoAsignadosSecuenciaProducto. An empty result is accepted silently,
    ''' while a failed query sets _Err.
    ''' </summary>
    Private Sub _NoAsignadosSecuencia()

        Dim DS As DataSet
        Dim DT As DataTable
        Dim DR As DataRow
        Dim NumDetSal As Integer
        Dim DetalleSalida As New DetalleSalida_Class
        Dim DatosProducto As DatosProducto_struc

        DetalleSalida.Comando = _TransaccionDB.Cmd
        DetalleSalida.IDEmbarque = _DetalleEmbarque.IDEmbarque
        DetalleSalida.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
        DetalleSalida.SecuenciaCarga = _SecuenciaCarga

        DS = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.PreparaSurtido)

        If DetalleSalida.Err = False Then

            DT = DS.Tables(0)

            If DT.Rows.Count > 0 Then

                NumDetSal = DT.Rows.Count

                Dim I As Integer = Nothing

                Do While I < NumDetSal And Err = False

                    DR = DT.Rows(I)

                    If DR.Item("ProductoActivo") <> "DESCONTINUADO" Then
                        DatosProducto.Iniciliza()

                        DatosProducto.IDCompania = _Embarque.IDCompania
                        DatosProducto.IDBodega = _Embarque.IDBodega
                        DatosProducto.IDProducto = DR("IDProducto")
                        DatosProducto.IDEstadoCalidad = DR("IDEstadoCalidad")
                        ' Here the amount to prepare is CantidadRequerida, because no stock has
                        ' been assigned.
                        DatosProducto.CantidadTotal = DR("CantidadRequerida")

                        DatosProducto.IDTipoContenedor = IIf(DR.IsNull("IDTipoContenedor"), Nothing, DR("IDTipoContenedor"))
                        DatosProducto.Lote = IIf(DR.IsNull("Lote"), Nothing, DR("Lote"))
                        DatosProducto.IDTipoLote = IIf(DR.IsNull("IDTipoLote"), Nothing, DR("IDTipoLote"))

                        DatosProducto.UnidadXCaja = IIf(DR.IsNull("UnidadXCaja"), Nothing, DR("UnidadXCaja"))
                        DatosProducto.CajaXConjunto = IIf(DR.IsNull("CajaXConjunto"), Nothing, DR("CajaXConjunto"))

                        DatosProducto.SurtidoInterno = IIf(DR.IsNull("SurtidoInterno"), Nothing, DR("SurtidoInterno"))

                        DatosProducto.Indice = _BuscaProducto(DatosProducto.IDProducto)

                        _NoAsignadosSecuenciaProducto(DatosProducto)
                    End If

                    I += 1

                Loop

            End If

        Else
            _Err = True
            _ErrorStr = DetalleSalida.ErrorStr
        End If

        DetalleSalida = Nothing

        'limpiando objetos
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Runs the weight-handled preparation for assigned documents, then for unassigned ones only if
    ''' the first part recorded no error.
    ''' </summary>
    Private Sub _PreparaProductosConPeso()

        _PreparaProductosConPesoAsignados()

        If Not Err Then
            _PreparaProductosConPesoNoAsignados()
        End If

    End Sub

    ''' <summary>
    ''' Reads the assigned-stock lines of weight-handled products for the whole shipment detail,
    ''' without a sequence filter. Each active row carries its document, detail and subdetail IDs
    ''' into DatosProducto. _AsignadosSecuenciaProductoConPeso uses those IDs to look up the row's
    ''' load sequence and to filter its breakdown queries.
    ''' </summary>
    Private Sub _PreparaProductosConPesoAsignados()

        Dim DSA As DetalleAsignaExistencia_Class = New DetalleAsignaExistencia_Class

        DSA.Comando = _TransaccionDB.Cmd
        DSA.IDEmbarque = _DetalleEmbarque.IDEmbarque
        DSA.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque

        Dim DS As DataSet = DSA.Selecciona(DetalleAsignaExistencia_Class.TipoConsulta.PreparaSurtidoConPeso)
        Dim DT As DataTable
        If DSA.Err = False Then

            DT = DS.Tables(0)

            If DT.Rows.Count > 0 Then

                Dim nSubDetalles As Integer = DT.Rows.Count

                Dim I As Integer = Nothing

                Dim DR As DataRow

                Dim DatosProducto As DatosProducto_struc

                Do While I < nSubDetalles And Err = False

                    DR = DT.Rows(I)

                    If DR.Item("ProductoActivo") <> "DESCONTINUADO" Then
                        DatosProducto.Iniciliza()

                        ' The three document keys set this path apart: later queries filter by
                        ' them instead of by load sequence.
                        DatosProducto.IDDocumentoSalida = DR("IDDocumentoSalida")
                        DatosProducto.IDDetalleSalida = DR("IDDetalleSalida")
                        DatosProducto.IDSubDetalleSalida = DR("IDSubDetalleSalida")

                        DatosProducto.IDCompania = _Embarque.IDCompania
                        DatosProducto.IDBodega = _Embarque.IDBodega
                        DatosProducto.IDProducto = DR("IDProducto")
                        DatosProducto.IDEstadoCalidad = DR("IDEstadoCalidad")
                        DatosProducto.CantidadTotal = DR("CantidadAsignada")

                        DatosProducto.IDTipoContenedor = IIf(DR.IsNull("IDTipoContenedor"), Nothing, DR("IDTipoContenedor"))
                        DatosProducto.IDTipoLote = IIf(DR.IsNull("IDTipoLote"), Nothing, DR("IDTipoLote"))
                        DatosProducto.Lote = IIf(DR.IsNull("Lote"), Nothing, DR("Lote"))

                        DatosProducto.UnidadXCaja = IIf(DR.IsNull("UnidadXCaja"), Nothing, DR("UnidadXCaja"))
                        DatosProducto.CajaXConjunto = IIf(DR.IsNull("CajaXConjunto"), Nothing, DR("CajaXConjunto"))

                        DatosProducto.SurtidoInterno = IIf(DR.IsNull("SurtidoInterno"), Nothing, DR("SurtidoInterno"))

                        DatosProducto.Indice = _BuscaProducto(DatosProducto.IDProducto)

                        _AsignadosSecuenciaProductoConPeso(DatosProducto)
                    End If

                    I += 1

                Loop

            End If

        Else
            _Err = True
            _ErrorStr = DSA.ErrorStr
        End If

        'limpiando objetos
        DSA = Nothing

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Weight-handled version for the assigned stock of one document line. It first reads the
    ''' DetalleSalida row by its three keys to put its load sequence into _SecuenciaCarga, which the
    ''' task template then uses. Packing resolution and the split follow
    ''' _AsignadosSecuenciaProducto, but the consolidation flag is always "NO" and the generators
    ''' filter by document keys.
    ''' </summary>
    Private Sub _AsignadosSecuenciaProductoConPeso(ByRef DatosProducto As DatosProducto_struc)
        Dim CantidadCajasSobrantes As Double
        Dim DS As New DetalleSalida_Class
        Dim LiberaTodoParaMultiAnden As String

        LiberaTodoParaMultiAnden = System.Configuration.ConfigurationSettings.AppSettings.GetValues("LiberaTodoParaMultiAnden").GetValue(0)

        'obteniendo secuencia de carga o ola
        DS.IDDocumentoSalida = DatosProducto.IDDocumentoSalida
        DS.IDDetalleSalida = DatosProducto.IDDetalleSalida
        DS.IDSubDetalleSalida = DatosProducto.IDSubDetalleSalida
        DS.Comando = _TransaccionDB.Cmd
        DS.SeleccionaProceso()
        If DS.Err = False Then
            ' _SecuenciaCarga is overwritten per document row, so after this pass it holds the
            ' sequence of the last weight-handled row processed.
            _SecuenciaCarga = DS.SecuenciaCarga
        Else
            _Err = True
            _ErrorStr = DS.ErrorStr
        End If

        ' A failed sequence lookup skips everything below, and, because the caller's loop checks
        ' Err, all remaining rows as well.
        If Err = False Then

            If DatosProducto.UnidadXCaja = 0 Or DatosProducto.CajaXConjunto = 0 Then
                DatosProducto.ArmadoEspecifico = "NO"
                _ConsultaPresentacionProducto(DatosProducto)
            Else
                DatosProducto.ArmadoEspecifico = "SI"
            End If


            If DatosProducto.ArmadoEspecifico = "NO" And _
            (DatosProducto.UnidadXCaja = 0 Or DatosProducto.CajaXConjunto = 0) Then
                _Err = True
                _ErrorStr = "No existe un armado para generar las tareas para el producto " & DatosProducto.IDProducto
            ElseIf DatosProducto.ArmadoEspecifico = "NO" And _
            DatosProducto.UnidadXCaja <> 0 And DatosProducto.CajaXConjunto <> 0 Then
                _Err = False
                _ErrorStr = Nothing
            End If

        End If

        If Err = False Then

            'obteniendo unidad x caja
            _ConsultaDatosProducto(DatosProducto)
            DatosProducto.CantidadXConjunto = DatosProducto.UnidadXCaja * DatosProducto.CajaXConjunto

            'obteniendo cantidad de cunjuntos requeridos a preparar y asignando cantidad que se tenga que preparar en conjuntos
            'a variables de cajas x conjuntos y piezas
            DatosProducto.nConjuntos = CInt(Fix(DatosProducto.CantidadTotal / DatosProducto.CantidadXConjunto))
            DatosProducto.CantidadConjuntos = DatosProducto.nConjuntos * DatosProducto.CantidadXConjunto

            'obteniendo cantidad de CajasSobrantes
            CantidadCajasSobrantes = DatosProducto.CantidadTotal - DatosProducto.CantidadConjuntos
            DatosProducto.nCajas = CInt(Fix(CantidadCajasSobrantes / DatosProducto.UnidadXCaja))
            DatosProducto.CantidadCajas = DatosProducto.nCajas * DatosProducto.UnidadXCaja

            'obteniendo sobrante en piezas
            CantidadCajasSobrantes -= DatosProducto.CantidadCajas

            If Not DatosProducto.Indice < 0 Then

                'estableciendo el manejo de la cantidad sobrante en cajas  como un movimiento de piezas
                If _CatalogoProductos(DatosProducto.Indice).GeneraMovPiezas = "SI" Then
                    DatosProducto.nPiezas = CantidadCajasSobrantes
                    DatosProducto.CantidadPiezas = CantidadCajasSobrantes
                    'obteniendo numero de piezas sobrantes y asumiendo como un movimiento de cajas incompletas la cantidad sobrante en pieza
                Else
                    DatosProducto.nPiezas = 0
                    DatosProducto.CantidadPiezas = 0
                    If DatosProducto.nCajas = 0 And CantidadCajasSobrantes > 0 Then
                        DatosProducto.nCajas = 1
                    End If
                    DatosProducto.CantidadCajas += CantidadCajasSobrantes
                End If
            Else
                DatosProducto.nPiezas = 0
                DatosProducto.CantidadPiezas = 0
                'obteniendo numero de piezas sobrantes y asumiendo como un movimiento de cajas incompletas la cantidad sobrante en pieza
                If DatosProducto.nCajas = 0 And CantidadCajasSobrantes > 0 Then
                    DatosProducto.nCajas = 1
                End If
                DatosProducto.CantidadCajas += CantidadCajasSobrantes
            End If

            'obteniendo tipo de surtido para la tarea
            DatosProducto.AplicaSurtidoConsolidado = "NO"

            ' The state choice matches the other paths: 12 for consolidation-aisle products,
            ' otherwise 1 or 14 by the detail and configuration flags. Even so, the template's
            ' consolidation flag stays "NO" when the detail applies consolidated picking.
            If _BuscaProductoSurteEnPC(DatosProducto.IDProducto) >= 0 Then
                'El producto surtira en pasillo de consolidado
                DatosProducto.IDEstadoTarea = 12 'en embarque liberación al surtido consolidado
            ElseIf _DetalleEmbarque.AplicaSurtidoConsolidado = "NO" Then
                'El productono surtira en pasillo de consolidado
                DatosProducto.IDEstadoTarea = 1 'Pendiente
            ElseIf LiberaTodoParaMultiAnden = "NO" Then
                If _DetalleEmbarque.LiberaTareasSecuencias = Nothing Or _
                _DetalleEmbarque.LiberaTareasSecuencias = "NO" Then
                    DatosProducto.IDEstadoTarea = 14 'en embarque liberación al surtido consolidado
                Else
                    DatosProducto.IDEstadoTarea = 1 'Pendiente
                End If
            Else
                DatosProducto.IDEstadoTarea = 1 'Pendiente
            End If

            If DatosProducto.nConjuntos > 0 Then
                _GenMovtosConjuntoAsigProdConPeso(DatosProducto)
            End If
            If Err = False And DatosProducto.nCajas > 0 Then
                _GeneraMovtoCajasAsigProdConPeso(DatosProducto)
            End If
            If Err = False And DatosProducto.nPiezas > 0 Then
                _GeneraMovtoPiezasAsigProdConPeso(DatosProducto)
            End If

        End If

        'limpiando objetos
        DS = Nothing

    End Sub

    ''' <summary>
    ''' Piece task for one weight-handled document line with assigned stock. The allocation matches
    ''' _GeneraMovtoPiezasAsigSecProd, but the PreparaSurtidoDetallesConPeso query is filtered by
    ''' the document, detail and subdetail IDs instead of the load sequence.
    ''' </summary>
    Private Sub _GeneraMovtoPiezasAsigProdConPeso(ByRef DatosProducto As DatosProducto_struc)
        Dim _DetalleAsignaExistencia As New DetalleAsignaExistencia_Class
        Dim CantidadDisponible As Double
        Dim CantidadRequerida As Double
        Dim CantidadAsignada As Double
        Dim CantidadAsignadaDesglose As Double
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim nSubDetalles As Integer
        Dim ContinuaAsignacion As Boolean
        ContinuaAsignacion = True

        _IniciaDatosTarea(DatosProducto)
        _Tarea.IDEstadoArmado = 2
        _InicaDatosDetalleTareaSurtido(DatosProducto)

        _DetalleTareaSurtido.IDTipoMovimiento = 3
        _DetalleTareaSurtido.AsignaExistencias = "SI"
        _DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadPiezas

        _GeneraTarea(DatosProducto)
        CantidadDisponible = DatosProducto.CantidadPiezas

        If _Err = False Then

            _DetalleAsignaExistencia.Comando = _TransaccionDB.Cmd
            _DetalleAsignaExistencia.IDEmbarque = _DetalleEmbarque.IDEmbarque
            _DetalleAsignaExistencia.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
            ' The filter uses the three document keys and sets no SecuenciaCarga.
            _DetalleAsignaExistencia.IDDocumentoSalida = DatosProducto.IDDocumentoSalida
            _DetalleAsignaExistencia.IDDetalleSalida = DatosProducto.IDDetalleSalida
            _DetalleAsignaExistencia.IDSubDetalleSalida = DatosProducto.IDSubDetalleSalida
            _DetalleAsignaExistencia.IDCompania = DatosProducto.IDCompania
            _DetalleAsignaExistencia.IDProducto = DatosProducto.IDProducto
            _DetalleAsignaExistencia.IDEstadoCalidad = DatosProducto.IDEstadoCalidad
            _DetalleAsignaExistencia.IDTipoContenedor = DatosProducto.IDTipoContenedor
            _DetalleAsignaExistencia.IDTipoLote = DatosProducto.IDTipoLote
            _DetalleAsignaExistencia.Lote = DatosProducto.Lote

            If DatosProducto.ArmadoEspecifico = "SI" Then
                _DetalleAsignaExistencia.UnidadXCaja = DatosProducto.UnidadXCaja
                _DetalleAsignaExistencia.CajaXConjunto = DatosProducto.CajaXConjunto
            End If

            _DetalleAsignaExistencia.SurtidoInterno = DatosProducto.SurtidoInterno

            ds = _DetalleAsignaExistencia.Selecciona(DetalleAsignaExistencia_Class.TipoConsulta.PreparaSurtidoDetallesConPeso)
            If _DetalleAsignaExistencia.Err = False Then
                dt = ds.Tables(0)
                nSubDetalles = dt.Rows.Count
                If nSubDetalles > 0 Then
                    _DesgloseDetalleTareaSurtido.IDTarea = _Tarea.IDTarea
                    Dim I2 As Integer = 0
                    Do While I2 < nSubDetalles And CantidadDisponible > 0 And _
                    ContinuaAsignacion = True
                        CantidadRequerida = 0
                        dr = dt.Rows(I2)
                        _DesgloseDetalleTareaSurtido.IDDocumentoSalida = dr("IDDocumentoSalida")
                        _DesgloseDetalleTareaSurtido.IDDetalleSalida = dr("IDDetalleSalida")
                        _DesgloseDetalleTareaSurtido.IDSubDetalleSalida = dr("IDSubDetalleSalida")
                        _DetalleAsignaExistencia.CantidadAsignada = dr("CantidadAsignada")
                        CantidadAsignadaDesglose = dr("CantidadDetalle")

                        ' For example, 4 pieces available and a row with DS 9, detail 7 and
                        ' assigned 3 give min(2,3)=2, leaving 2 for the next row.
                        If dr("CantidadAsignadaDS") - CantidadAsignadaDesglose > 0 Then
                            If dr("CantidadAsignadaDS") - CantidadAsignadaDesglose >= _DetalleAsignaExistencia.CantidadAsignada Then
                                CantidadAsignada = _DetalleAsignaExistencia.CantidadAsignada
                            Else
                                CantidadAsignada = dr("CantidadAsignadaDS") - CantidadAsignadaDesglose
                            End If
                            If CantidadAsignada >= CantidadDisponible Then
                                CantidadRequerida = CantidadDisponible
                            Else
                                CantidadRequerida = CantidadAsignada
                            End If
                            _DesgloseDetalleTareaSurtido.CantidadRequerida = CantidadRequerida
                            _DesgloseDetalleTareaSurtido.Agrega()
                            If _DesgloseDetalleTareaSurtido.Err Then
                                ContinuaAsignacion = False
                                _Err = True
                                _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
                            End If
                            CantidadDisponible -= CantidadRequerida
                        End If
                        I2 += 1
                    Loop
                Else
                    ContinuaAsignacion = False
                    _Err = True
                    _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                End If
            Else
                ContinuaAsignacion = False
                _Err = True
                _ErrorStr = _DetalleAsignaExistencia.ErrorStr
            End If
        Else
            ContinuaAsignacion = False
        End If

        'limpiando objetos
        _DetalleAsignaExistencia = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Box task for one weight-handled document line with assigned stock: a single task for all of
    ''' CantidadCajas, split with the assigned-stock remainder rule over rows filtered by the
    ''' document keys.
    ''' </summary>
    Private Sub _GeneraMovtoCajasAsigProdConPeso(ByRef DatosProducto As DatosProducto_struc)
        Dim _DetalleAsignaExistencia As New DetalleAsignaExistencia_Class
        Dim CantidadDisponible As Double
        Dim CantidadRequerida As Double
        Dim CantidadAsignada As Double
        Dim CantidadAsignadaDesglose As Double
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim nSubDetalles As Integer
        Dim ContinuaAsignacion As Boolean
        ContinuaAsignacion = True

        _IniciaDatosTarea(DatosProducto)
        _Tarea.IDEstadoArmado = 2
        _InicaDatosDetalleTareaSurtido(DatosProducto)

        _DetalleTareaSurtido.IDTipoMovimiento = 2
        _DetalleTareaSurtido.AsignaExistencias = "SI"
        _DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadCajas

        _GeneraTarea(DatosProducto)
        CantidadDisponible = DatosProducto.CantidadCajas

        If _Err = False Then

            _DetalleAsignaExistencia.Comando = _TransaccionDB.cmd
            _DetalleAsignaExistencia.IDEmbarque = _DetalleEmbarque.IDEmbarque
            _DetalleAsignaExistencia.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
            _DetalleAsignaExistencia.IDDocumentoSalida = DatosProducto.IDDocumentoSalida
            _DetalleAsignaExistencia.IDDetalleSalida = DatosProducto.IDDetalleSalida
            _DetalleAsignaExistencia.IDSubDetalleSalida = DatosProducto.IDSubDetalleSalida
            _DetalleAsignaExistencia.IDCompania = DatosProducto.IDCompania
            _DetalleAsignaExistencia.IDProducto = DatosProducto.IDProducto
            _DetalleAsignaExistencia.IDEstadoCalidad = DatosProducto.IDEstadoCalidad
            _DetalleAsignaExistencia.IDTipoContenedor = DatosProducto.IDTipoContenedor
            _DetalleAsignaExistencia.IDTipoLote = DatosProducto.IDTipoLote
            _DetalleAsignaExistencia.Lote = DatosProducto.Lote

            If DatosProducto.ArmadoEspecifico = "SI" Then
                _DetalleAsignaExistencia.UnidadXCaja = DatosProducto.UnidadXCaja
                _DetalleAsignaExistencia.CajaXConjunto = DatosProducto.CajaXConjunto
            End If

            _DetalleAsignaExistencia.SurtidoInterno = DatosProducto.SurtidoInterno

            ds = _DetalleAsignaExistencia.Selecciona(DetalleAsignaExistencia_Class.TipoConsulta.PreparaSurtidoDetallesConPeso)
            If _DetalleAsignaExistencia.Err = False Then
                dt = ds.Tables(0)
                nSubDetalles = dt.Rows.Count
                If nSubDetalles > 0 Then
                    _DesgloseDetalleTareaSurtido.IDTarea = _Tarea.IDTarea
                    Dim I2 As Integer = 0
                    Do While I2 < nSubDetalles And CantidadDisponible > 0 And _
                    ContinuaAsignacion = True
                        CantidadRequerida = 0
                        dr = dt.Rows(I2)
                        _DesgloseDetalleTareaSurtido.IDDocumentoSalida = dr("IDDocumentoSalida")
                        _DesgloseDetalleTareaSurtido.IDDetalleSalida = dr("IDDetalleSalida")
                        _DesgloseDetalleTareaSurtido.IDSubDetalleSalida = dr("IDSubDetalleSalida")
                        _DetalleAsignaExistencia.CantidadAsignada = dr("CantidadAsignada")
                        CantidadAsignadaDesglose = dr("CantidadDetalle")

                        ' Rows whose assigned stock is already fully split, with DS equal to
                        ' detail, are passed over without using any quantity.
                        If dr("CantidadAsignadaDS") - CantidadAsignadaDesglose > 0 Then
                            If dr("CantidadAsignadaDS") - CantidadAsignadaDesglose >= _DetalleAsignaExistencia.CantidadAsignada Then
                                CantidadAsignada = _DetalleAsignaExistencia.CantidadAsignada
                            Else
                                CantidadAsignada = dr("CantidadAsignadaDS") - CantidadAsignadaDesglose
                            End If
                            If CantidadAsignada >= CantidadDisponible Then
                                CantidadRequerida = CantidadDisponible
                            Else
                                CantidadRequerida = CantidadAsignada
                            End If
                            _DesgloseDetalleTareaSurtido.CantidadRequerida = CantidadRequerida
                            _DesgloseDetalleTareaSurtido.Agrega()
                            If _DesgloseDetalleTareaSurtido.Err Then
                                ContinuaAsignacion = False
                                _Err = True
                                _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
                            End If
                            CantidadDisponible -= CantidadRequerida
                        End If
                        I2 += 1
                    Loop
                Else
                    ContinuaAsignacion = False
                    _Err = True
                    _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                End If
            Else
                ContinuaAsignacion = False
                _Err = True
                _ErrorStr = _DetalleAsignaExistencia.ErrorStr
            End If
        Else
            ContinuaAsignacion = False
        End If

        'limpiando objetos
        _DetalleAsignaExistencia = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates nConjuntos set tasks for one weight-handled document line with assigned stock, each
    ''' of CantidadXConjunto units, re-running the document-filtered query for every set.
    ''' </summary>
    Private Sub _GenMovtosConjuntoAsigProdConPeso(ByRef DatosProducto As DatosProducto_struc)
        Dim _DetalleAsignaExistencia As New DetalleAsignaExistencia_Class
        Dim CantidadDisponible As Double
        Dim CantidadRequerida As Double
        Dim CantidadAsignada As Double
        Dim CantidadAsignadaDesglose As Double
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim nSubDetalles As Integer
        Dim nConjunto As Integer = 1
        Dim ContinuaAsignacion As Boolean
        ContinuaAsignacion = True

        _IniciaDatosTarea(DatosProducto)
        _Tarea.IDEstadoArmado = 1
        _InicaDatosDetalleTareaSurtido(DatosProducto)

        _DetalleTareaSurtido.IDTipoMovimiento = 1
        _DetalleTareaSurtido.AsignaExistencias = "SI"
        _DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadXConjunto

        ' With CantidadTotal 125 and 60 per set, two set tasks are made here, and the 5 units left
        ' go to the box or piece generator.
        Do While nConjunto <= DatosProducto.nConjuntos And ContinuaAsignacion = True
            _GeneraTarea(DatosProducto)
            CantidadDisponible = DatosProducto.CantidadXConjunto

            If _Err = False Then

                _DetalleAsignaExistencia.Reinicia()
                _DetalleAsignaExistencia.Comando = _TransaccionDB.Cmd
                _DetalleAsignaExistencia.IDEmbarque = _DetalleEmbarque.IDEmbarque
                _DetalleAsignaExistencia.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                _DetalleAsignaExistencia.IDDocumentoSalida = DatosProducto.IDDocumentoSalida
                _DetalleAsignaExistencia.IDDetalleSalida = DatosProducto.IDDetalleSalida
                _DetalleAsignaExistencia.IDSubDetalleSalida = DatosProducto.IDSubDetalleSalida
                _DetalleAsignaExistencia.IDCompania = DatosProducto.IDCompania
                _DetalleAsignaExistencia.IDProducto = DatosProducto.IDProducto
                _DetalleAsignaExistencia.IDEstadoCalidad = DatosProducto.IDEstadoCalidad
                _DetalleAsignaExistencia.IDTipoContenedor = DatosProducto.IDTipoContenedor
                _DetalleAsignaExistencia.IDTipoLote = DatosProducto.IDTipoLote
                _DetalleAsignaExistencia.Lote = DatosProducto.Lote

                If DatosProducto.ArmadoEspecifico = "SI" Then
                    _DetalleAsignaExistencia.UnidadXCaja = DatosProducto.UnidadXCaja
                    _DetalleAsignaExistencia.CajaXConjunto = DatosProducto.CajaXConjunto
                End If

                _DetalleAsignaExistencia.SurtidoInterno = DatosProducto.SurtidoInterno

                ds = _DetalleAsignaExistencia.Selecciona(DetalleAsignaExistencia_Class.TipoConsulta.PreparaSurtidoDetallesConPeso)
                If _DetalleAsignaExistencia.Err = False Then
                    dt = ds.Tables(0)
                    nSubDetalles = dt.Rows.Count
                    If nSubDetalles > 0 Then
                        _DesgloseDetalleTareaSurtido.IDTarea = _Tarea.IDTarea
                        Dim I2 As Integer = 0
                        Do While I2 < nSubDetalles And CantidadDisponible > 0 And _
                        ContinuaAsignacion = True
                            CantidadRequerida = 0
                            dr = dt.Rows(I2)
                            _DesgloseDetalleTareaSurtido.IDDocumentoSalida = dr("IDDocumentoSalida")
                            _DesgloseDetalleTareaSurtido.IDDetalleSalida = dr("IDDetalleSalida")
                            _DesgloseDetalleTareaSurtido.IDSubDetalleSalida = dr("IDSubDetalleSalida")
                            _DetalleAsignaExistencia.CantidadAsignada = dr("CantidadAsignada")
                            CantidadAsignadaDesglose = dr("CantidadDetalle")

                            If dr("CantidadAsignadaDS") - CantidadAsignadaDesglose > 0 Then
                                If dr("CantidadAsignadaDS") - CantidadAsignadaDesglose >= _DetalleAsignaExistencia.CantidadAsignada Then
                                    CantidadAsignada = _DetalleAsignaExistencia.CantidadAsignada
                                Else
                                    CantidadAsignada = dr("CantidadAsignadaDS") - CantidadAsignadaDesglose
                                End If
                                If CantidadAsignada >= CantidadDisponible Then
                                    CantidadRequerida = CantidadDisponible
                                Else
                                    CantidadRequerida = CantidadAsignada
                                End If
                                _DesgloseDetalleTareaSurtido.CantidadRequerida = CantidadRequerida
                                _DesgloseDetalleTareaSurtido.Agrega()
                                If _DesgloseDetalleTareaSurtido.Err Then
                                    ContinuaAsignacion = False
                                    _Err = True
                                    _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
                                End If
                                CantidadDisponible -= CantidadRequerida
                            End If
                            I2 += 1
                        Loop
                    Else
                        ContinuaAsignacion = False
                        _Err = True
                        _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                    End If
                Else
                    ContinuaAsignacion = False
                    _Err = True
                    _ErrorStr = _DetalleAsignaExistencia.ErrorStr
                End If
            Else
                ContinuaAsignacion = False
            End If

            nConjunto += 1
        Loop

        'limpiando objetos
        _DetalleAsignaExistencia = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Processes weight-handled lines without assigned stock across the whole detail, making one
    ''' _NoAsignadosProductoConPeso call per active row with the requested quantity. An empty result
    ''' is not an error.
    ''' </summary>
    Private Sub _PreparaProductosConPesoNoAsignados()

        Dim DS As New DetalleSalida_Class
        Dim DatosProducto As DatosProducto_struc

        DS.Comando = _TransaccionDB.Cmd
        DS.IDEmbarque = _DetalleEmbarque.IDEmbarque
        DS.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque

        ' DSDs holds the DataSet because DS already names the DetalleSalida object in this method.
        Dim DSDs As DataSet = DS.Selecciona(DetalleSalida_Class.TipoConsulta.PreparaSurtidoConPeso)
        Dim DT As DataTable

        If DS.Err = False Then

            DT = DSDs.Tables(0)

            If DT.Rows.Count > 0 Then

                Dim nSubDetalles As Integer = DT.Rows.Count

                Dim I As Integer = Nothing

                Dim DR As DataRow

                Do While I < nSubDetalles And Err = False

                    DR = DT.Rows(I)

                    If DR.Item("ProductoActivo") <> "DESCONTINUADO" Then
                        DatosProducto.Iniciliza()

                        DatosProducto.IDDocumentoSalida = DR("IDDocumentoSalida")
                        DatosProducto.IDDetalleSalida = DR("IDDetalleSalida")
                        DatosProducto.IDSubDetalleSalida = DR("IDSubDetalleSalida")

                        DatosProducto.IDCompania = _Embarque.IDCompania
                        DatosProducto.IDBodega = _Embarque.IDBodega
                        DatosProducto.IDProducto = DR("IDProducto")
                        DatosProducto.IDEstadoCalidad = DR("IDEstadoCalidad")
                        DatosProducto.CantidadTotal = DR("CantidadRequerida")

                        DatosProducto.IDTipoContenedor = IIf(DR.IsNull("IDTipoContenedor"), Nothing, DR("IDTipoContenedor"))
                        DatosProducto.Lote = IIf(DR.IsNull("Lote"), Nothing, DR("Lote"))
                        DatosProducto.IDTipoLote = IIf(DR.IsNull("IDTipoLote"), Nothing, DR("IDTipoLote"))

                        DatosProducto.UnidadXCaja = IIf(DR.IsNull("UnidadXCaja"), Nothing, DR("UnidadXCaja"))
                        DatosProducto.CajaXConjunto = IIf(DR.IsNull("CajaXConjunto"), Nothing, DR("CajaXConjunto"))

                        DatosProducto.SurtidoInterno = IIf(DR.IsNull("SurtidoInterno"), Nothing, DR("SurtidoInterno"))

                        DatosProducto.Indice = _BuscaProducto(DatosProducto.IDProducto)

                        _NoAsignadosProductoConPeso(DatosProducto)

                    End If

                    I += 1

                Loop

            End If

        Else
            _Err = True
            _ErrorStr = DS.ErrorStr
        End If

        DS = Nothing

        'limpiando objetos
        If Not DSDs Is Nothing Then
            DSDs.Dispose()
            DSDs = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Unassigned, weight-handled version for one document line. It looks up the line's load
    ''' sequence and resolves packing, skipping the product silently when none is found. It then
    ''' splits the quantity and generates set, box and piece tasks filtered by the document keys,
    ''' with the consolidation flag forced to "NO".
    ''' </summary>
    Private Sub _NoAsignadosProductoConPeso(ByRef DatosProducto As DatosProducto_struc)
        Dim CantidadCajasSobrantes As Double
        Dim DS As New DetalleSalida_Class
        Dim LiberaTodoParaMultiAnden As String

        LiberaTodoParaMultiAnden = System.Configuration.ConfigurationSettings.AppSettings.GetValues("LiberaTodoParaMultiAnden").GetValue(0)

        'obteniendo secuencia de carga o ola
        DS.IDDocumentoSalida = DatosProducto.IDDocumentoSalida
        DS.IDDetalleSalida = DatosProducto.IDDetalleSalida
        DS.IDSubDetalleSalida = DatosProducto.IDSubDetalleSalida
        DS.Comando = _TransaccionDB.Cmd
        DS.SeleccionaProceso()
        If DS.Err = False Then
            _SecuenciaCarga = DS.SecuenciaCarga
        Else
            _Err = True
            _ErrorStr = DS.ErrorStr
        End If

        ' GeneraCaja keeps its default of False when the sequence lookup failed, because the
        ' packing block below is then skipped.
        Dim GeneraCaja As Boolean

        'if boxforunitofmeasure from product or boxforconjunction from catprox are 0 can't be handled as a specific cnfiguration for preparing
        If Not Err Then
            If DatosProducto.UnidadXCaja = 0 Or DatosProducto.CajaXConjunto = 0 Then

                'all values are set as 0 so an specific config can be found and assigned according to fouded results
                DatosProducto.ArmadoEspecifico = "NO"
                _ConsultaPresentacionProducto(DatosProducto)
            Else
                DatosProducto.ArmadoEspecifico = "SI"
            End If

            'checking whether or not any value was founded for boxforunitofmeasure or boxforconjunction
            If DatosProducto.ArmadoEspecifico = "NO" And _
            (DatosProducto.UnidadXCaja = 0 Or DatosProducto.CajaXConjunto = 0) Then
                GeneraCaja = False
            ElseIf DatosProducto.ArmadoEspecifico = "SI" Then
                GeneraCaja = True
            ElseIf DatosProducto.ArmadoEspecifico = "NO" And _
            DatosProducto.UnidadXCaja <> 0 And DatosProducto.CajaXConjunto <> 0 Then
                GeneraCaja = True
            End If
        End If

        If GeneraCaja = True And Err = False Then

            'obteniendo unidad x caja
            _ConsultaDatosProducto(DatosProducto)
            DatosProducto.CantidadXConjunto = DatosProducto.UnidadXCaja * DatosProducto.CajaXConjunto

            'obteniendo cantidad de cunjuntos requeridos a preparar y asignando cantidad que se tenga que preparar en conjuntos
            'a variables de cajas x conjuntos y piezas
            DatosProducto.nConjuntos = CInt(Fix(DatosProducto.CantidadTotal / DatosProducto.CantidadXConjunto))
            DatosProducto.CantidadConjuntos = DatosProducto.nConjuntos * DatosProducto.CantidadXConjunto

            'obteniendo cantidad de CajasSobrantes
            CantidadCajasSobrantes = DatosProducto.CantidadTotal - DatosProducto.CantidadConjuntos
            ' For example, 100 units with 8 per box and 3 boxes per set give 4 sets (96), 4 left,
            ' 0 whole boxes and a remainder of 4.
            DatosProducto.nCajas = CInt(Fix(CantidadCajasSobrantes / DatosProducto.UnidadXCaja))
            DatosProducto.CantidadCajas = DatosProducto.nCajas * DatosProducto.UnidadXCaja

            'obteniendo sobrante en piezas
            CantidadCajasSobrantes -= DatosProducto.CantidadCajas

            If Not DatosProducto.Indice < 0 Then

                'estableciendo el manejo de la cantidad sobrante en cajas como un movimiento de piezas
                If _CatalogoProductos(DatosProducto.Indice).GeneraMovPiezas = "SI" Then
                    DatosProducto.nPiezas = CantidadCajasSobrantes
                    DatosProducto.CantidadPiezas = CantidadCajasSobrantes

                Else
                    DatosProducto.nPiezas = 0
                    DatosProducto.CantidadPiezas = 0

                    If DatosProducto.nCajas = 0 And CantidadCajasSobrantes > 0 Then
                        'obteniendo numero de piezas sobrantes y asumiendo como un movimiento de cajas incompletas la cantidad sobrante en pieza
                        DatosProducto.nCajas = 1
                    End If

                    DatosProducto.CantidadCajas += CantidadCajasSobrantes
                End If

            Else
                DatosProducto.nPiezas = 0
                DatosProducto.CantidadPiezas = 0

                If DatosProducto.nCajas = 0 And CantidadCajasSobrantes > 0 Then
                    'obteniendo numero de piezas sobrantes y asumiendo como un movimiento de cajas incompletas la cantidad sobrante en pieza
                    DatosProducto.nCajas = 1
                End If

                DatosProducto.CantidadCajas += CantidadCajasSobrantes
            End If

            'obteniendo tipo de surtido para la tarea
            DatosProducto.AplicaSurtidoConsolidado = "NO"

            If _BuscaProductoSurteEnPC(DatosProducto.IDProducto) >= 0 Then
                'El producto surtira en pasillo de consolidado
                DatosProducto.IDEstadoTarea = 12 'en embarque liberación al surtido consolidado
            ElseIf _DetalleEmbarque.AplicaSurtidoConsolidado = "NO" Then
                'El productono surtira en pasillo de consolidado
                DatosProducto.IDEstadoTarea = 1 'Pendiente
            ElseIf LiberaTodoParaMultiAnden = "NO" Then
                If _DetalleEmbarque.LiberaTareasSecuencias = Nothing Or _
                _DetalleEmbarque.LiberaTareasSecuencias = "NO" Then
                    DatosProducto.IDEstadoTarea = 14 'en embarque liberación al surtido consolidado
                Else
                    DatosProducto.IDEstadoTarea = 1 'Pendiente
                End If
            Else
                DatosProducto.IDEstadoTarea = 1 'Pendiente
            End If

            If DatosProducto.nConjuntos > 0 Then
                _GenMovtosConjuntoNoAsigProdConPeso(DatosProducto)
            End If
            If Err = False And DatosProducto.nCajas > 0 Then
                _GeneraMovtoCajasNoAsigProdConPeso(DatosProducto)
            End If
            If Err = False And DatosProducto.nPiezas > 0 Then
                _GeneraMovtoPiezasNoAsigProdConPeso(DatosProducto)
            End If

        End If

        'limpiando objetos
        DS = Nothing

    End Sub

    ''' <summary>
    ''' Piece task for one weight-handled line without assigned stock, split by CantidadRequerida
    ''' minus CantidadDetalle over rows filtered by the document keys.
    ''' </summary>
    Private Sub _GeneraMovtoPiezasNoAsigProdConPeso(ByRef DatosProducto As DatosProducto_struc)
        Dim _DetalleSalida As New DetalleSalida_Class
        Dim CantidadDisponible As Double
        Dim CantidadRequerida As Double
        Dim CantidadSubDetalle As Double
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim nSubDetalles As Integer
        Dim ContinuaAsignacion As Boolean
        ContinuaAsignacion = True

        _IniciaDatosTarea(DatosProducto)
        _Tarea.IDEstadoArmado = 2
        _InicaDatosDetalleTareaSurtido(DatosProducto)
        _DetalleTareaSurtido.IDTipoMovimiento = 3
        _DetalleTareaSurtido.AsignaExistencias = "NO"
        _DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadPiezas
        _GeneraTarea(DatosProducto)
        CantidadDisponible = DatosProducto.CantidadPiezas

        If _Err = False Then

            _DetalleSalida.Comando = _TransaccionDB.Cmd
            _DetalleSalida.IDEmbarque = _DetalleEmbarque.IDEmbarque
            _DetalleSalida.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
            _DetalleSalida.IDDocumentoSalida = DatosProducto.IDDocumentoSalida
            _DetalleSalida.IDDetalleSalida = DatosProducto.IDDetalleSalida
            _DetalleSalida.IDSubDetalleSalida = DatosProducto.IDSubDetalleSalida
            _DetalleSalida.IDCompania = DatosProducto.IDCompania
            _DetalleSalida.IDProducto = DatosProducto.IDProducto
            _DetalleSalida.IDEstadoCalidad = DatosProducto.IDEstadoCalidad
            _DetalleSalida.IDTipoContenedor = DatosProducto.IDTipoContenedor
            _DetalleSalida.Lote = DatosProducto.Lote
            _DetalleSalida.IDTipoLote = DatosProducto.IDTipoLote

            If DatosProducto.ArmadoEspecifico = "SI" Then

                _DetalleSalida.UnidadXCaja = DatosProducto.UnidadXCaja
                _DetalleSalida.CajaXConjunto = DatosProducto.CajaXConjunto

            End If

            'buscando documentos asignados para preparar la secuencia en cuestion
            _DetalleSalida.SurtidoInterno = DatosProducto.SurtidoInterno

            ds = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.PreparaSurtidoDetallesConPeso)
            If _DetalleSalida.Err = False Then
                dt = ds.Tables(0)
                nSubDetalles = dt.Rows.Count
                If nSubDetalles > 0 Then
                    _DesgloseDetalleTareaSurtido.IDTarea = _Tarea.IDTarea
                    Dim I2 As Integer = 0
                    Do While I2 < nSubDetalles And CantidadDisponible > 0 And _
                    ContinuaAsignacion = True
                        CantidadRequerida = 0
                        dr = dt.Rows(I2)
                        _DesgloseDetalleTareaSurtido.IDDocumentoSalida = dr("IDDocumentoSalida")
                        _DesgloseDetalleTareaSurtido.IDDetalleSalida = dr("IDDetalleSalida")
                        _DesgloseDetalleTareaSurtido.IDSubDetalleSalida = dr("IDSubDetalleSalida")
                        _DetalleSalida.CantidadRequerida = dr("CantidadRequerida")
                        CantidadSubDetalle = dr("CantidadDetalle")

                        ' With 5 available and a row requiring 12 with 9 already split, the
                        ' remainder 3 is smaller, so 3 is taken and 2 stay available for the next
                        ' row.
                        If _DetalleSalida.CantidadRequerida - CantidadSubDetalle > 0 Then

                            If _DetalleSalida.CantidadRequerida - CantidadSubDetalle >= CantidadDisponible Then
                                CantidadRequerida = CantidadDisponible
                            Else
                                CantidadRequerida = _DetalleSalida.CantidadRequerida - CantidadSubDetalle
                            End If

                            _DesgloseDetalleTareaSurtido.CantidadRequerida = CantidadRequerida
                            _DesgloseDetalleTareaSurtido.Agrega()
                            If _DesgloseDetalleTareaSurtido.Err Then
                                ContinuaAsignacion = False
                                _Err = True
                                _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
                            End If
                            CantidadDisponible -= CantidadRequerida

                        End If
                        I2 += 1
                    Loop
                Else
                    ContinuaAsignacion = False
                    _Err = True
                    _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                End If
            Else
                ContinuaAsignacion = False
                _Err = True
                _ErrorStr = _DetalleSalida.ErrorStr
            End If
        Else
            ContinuaAsignacion = False
        End If

        'limpiando objetos
        _DetalleSalida = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

    End Sub

    ''' <summary>
    ''' A single box task for all of CantidadCajas of a weight-handled line without assigned stock,
    ''' split the same way as the piece version.
    ''' </summary>
    Private Sub _GeneraMovtoCajasNoAsigProdConPeso(ByRef DatosProducto As DatosProducto_struc)
        Dim _DetalleSalida As New DetalleSalida_Class
        Dim CantidadDisponible As Double
        Dim CantidadRequerida As Double
        Dim CantidadSubDetalle As Double
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim nSubDetalles As Integer
        Dim ContinuaAsignacion As Boolean
        ContinuaAsignacion = True

        _IniciaDatosTarea(DatosProducto)
        _Tarea.IDEstadoArmado = 2
        _InicaDatosDetalleTareaSurtido(DatosProducto)
        _DetalleTareaSurtido.IDTipoMovimiento = 2
        _DetalleTareaSurtido.AsignaExistencias = "NO"
        _DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadCajas
        _GeneraTarea(DatosProducto)
        CantidadDisponible = DatosProducto.CantidadCajas

        If _Err = False Then

            _DetalleSalida.Comando = _TransaccionDB.Cmd
            _DetalleSalida.IDEmbarque = _DetalleEmbarque.IDEmbarque
            _DetalleSalida.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
            _DetalleSalida.IDDocumentoSalida = DatosProducto.IDDocumentoSalida
            _DetalleSalida.IDDetalleSalida = DatosProducto.IDDetalleSalida
            _DetalleSalida.IDSubDetalleSalida = DatosProducto.IDSubDetalleSalida
            _DetalleSalida.IDCompania = DatosProducto.IDCompania
            _DetalleSalida.IDProducto = DatosProducto.IDProducto
            _DetalleSalida.IDEstadoCalidad = DatosProducto.IDEstadoCalidad
            _DetalleSalida.IDTipoContenedor = DatosProducto.IDTipoContenedor
            _DetalleSalida.Lote = DatosProducto.Lote
            _DetalleSalida.IDTipoLote = DatosProducto.IDTipoLote

            If DatosProducto.ArmadoEspecifico = "SI" Then
                _DetalleSalida.UnidadXCaja = DatosProducto.UnidadXCaja
                _DetalleSalida.CajaXConjunto = DatosProducto.CajaXConjunto
            End If

            'buscando documentos asignados para preparar la secuencia en cuestion
            _DetalleSalida.SurtidoInterno = DatosProducto.SurtidoInterno

            ds = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.PreparaSurtidoDetallesConPeso)
            If _DetalleSalida.Err = False Then
                dt = ds.Tables(0)
                nSubDetalles = dt.Rows.Count
                If nSubDetalles > 0 Then
                    _DesgloseDetalleTareaSurtido.IDTarea = _Tarea.IDTarea
                    Dim I2 As Integer = 0
                    Do While I2 < nSubDetalles And CantidadDisponible > 0 And _
                    ContinuaAsignacion = True
                        CantidadRequerida = 0
                        dr = dt.Rows(I2)
                        _DesgloseDetalleTareaSurtido.IDDocumentoSalida = dr("IDDocumentoSalida")
                        _DesgloseDetalleTareaSurtido.IDDetalleSalida = dr("IDDetalleSalida")
                        _DesgloseDetalleTareaSurtido.IDSubDetalleSalida = dr("IDSubDetalleSalida")
                        _DetalleSalida.CantidadRequerida = dr("CantidadRequerida")
                        CantidadSubDetalle = dr("CantidadDetalle")

                        ' Once CantidadDisponible reaches 0 the loop ends, even if rows remain.
                        If _DetalleSalida.CantidadRequerida - CantidadSubDetalle > 0 Then

                            If _DetalleSalida.CantidadRequerida - CantidadSubDetalle >= CantidadDisponible Then
                                CantidadRequerida = CantidadDisponible
                            Else
                                CantidadRequerida = _DetalleSalida.CantidadRequerida - CantidadSubDetalle
                            End If

                            _DesgloseDetalleTareaSurtido.CantidadRequerida = CantidadRequerida
                            _DesgloseDetalleTareaSurtido.Agrega()
                            If _DesgloseDetalleTareaSurtido.Err Then
                                ContinuaAsignacion = False
                                _Err = True
                                _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
                            End If
                            CantidadDisponible -= CantidadRequerida

                        End If
                        I2 += 1
                    Loop
                Else
                    ContinuaAsignacion = False
                    _Err = True
                    _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                End If
            Else
                ContinuaAsignacion = False
                _Err = True
                _ErrorStr = _DetalleSalida.ErrorStr
            End If
        Else
            ContinuaAsignacion = False
        End If

        'limpiando objetos
        _DetalleSalida = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Creates nConjuntos set tasks for a weight-handled line without assigned stock. Each set
    ''' calls _GeneraTarea again and repeats the document-filtered query after Reinicia.
    ''' </summary>
    Private Sub _GenMovtosConjuntoNoAsigProdConPeso(ByRef DatosProducto As DatosProducto_struc)
        Dim _DetalleSalida As New DetalleSalida_Class
        Dim CantidadDisponible As Double
        Dim CantidadRequerida As Double
        Dim CantidadSubDetalle As Double
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim nSubDetalles As Integer
        Dim nConjunto As Integer = 1
        Dim ContinuaAsignacion As Boolean
        ContinuaAsignacion = True

        _IniciaDatosTarea(DatosProducto)
        _Tarea.IDEstadoArmado = 1
        _InicaDatosDetalleTareaSurtido(DatosProducto)
        _DetalleTareaSurtido.IDTipoMovimiento = 1
        _DetalleTareaSurtido.AsignaExistencias = "NO"
        _DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadXConjunto

        ' A failure in any set stops the remaining sets; a failure inside _GeneraTarea is detected
        ' through _Err.
        Do While nConjunto <= DatosProducto.nConjuntos And ContinuaAsignacion = True
            _GeneraTarea(DatosProducto)
            CantidadDisponible = DatosProducto.CantidadXConjunto

            If _Err = False Then

                _DetalleSalida.Reinicia()
                _DetalleSalida.Comando = _TransaccionDB.Cmd
                _DetalleSalida.IDEmbarque = _DetalleEmbarque.IDEmbarque
                _DetalleSalida.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                _DetalleSalida.IDDocumentoSalida = DatosProducto.IDDocumentoSalida
                _DetalleSalida.IDDetalleSalida = DatosProducto.IDDetalleSalida
                _DetalleSalida.IDSubDetalleSalida = DatosProducto.IDSubDetalleSalida
                _DetalleSalida.IDCompania = DatosProducto.IDCompania
                _DetalleSalida.IDProducto = DatosProducto.IDProducto
                _DetalleSalida.IDEstadoCalidad = DatosProducto.IDEstadoCalidad
                _DetalleSalida.IDTipoContenedor = DatosProducto.IDTipoContenedor
                _DetalleSalida.Lote = DatosProducto.Lote
                _DetalleSalida.IDTipoLote = DatosProducto.IDTipoLote

                If DatosProducto.ArmadoEspecifico = "SI" Then
                    _DetalleSalida.UnidadXCaja = DatosProducto.UnidadXCaja
                    _DetalleSalida.CajaXConjunto = DatosProducto.CajaXConjunto
                End If

                'buscando documentos asignados para preparar la secuencia en cuestion
                _DetalleSalida.SurtidoInterno = DatosProducto.SurtidoInterno

                ds = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.PreparaSurtidoDetallesConPeso)
                If _DetalleSalida.Err = False Then
                    dt = ds.Tables(0)
                    nSubDetalles = dt.Rows.Count
                    If nSubDetalles > 0 Then
                        _DesgloseDetalleTareaSurtido.IDTarea = _Tarea.IDTarea
                        Dim I2 As Integer = 0
                        Do While I2 < nSubDetalles And CantidadDisponible > 0 And _
                        ContinuaAsignacion = True
                            CantidadRequerida = 0
                            dr = dt.Rows(I2)
                            _DesgloseDetalleTareaSurtido.IDDocumentoSalida = dr("IDDocumentoSalida")
                            _DesgloseDetalleTareaSurtido.IDDetalleSalida = dr("IDDetalleSalida")
                            _DesgloseDetalleTareaSurtido.IDSubDetalleSalida = dr("IDSubDetalleSalida")
                            _DetalleSalida.CantidadRequerida = dr("CantidadRequerida")
                            CantidadSubDetalle = dr("CantidadDetalle")

                            If _DetalleSalida.CantidadRequerida - CantidadSubDetalle > 0 Then

                                If _DetalleSalida.CantidadRequerida - CantidadSubDetalle >= CantidadDisponible Then
                                    CantidadRequerida = CantidadDisponible
                                Else
                                    CantidadRequerida = _DetalleSalida.CantidadRequerida - CantidadSubDetalle
                                End If

                                _DesgloseDetalleTareaSurtido.CantidadRequerida = CantidadRequerida
                                _DesgloseDetalleTareaSurtido.Agrega()
                                If _DesgloseDetalleTareaSurtido.Err Then
                                    ContinuaAsignacion = False
                                    _Err = True
                                    _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
                                End If
                                CantidadDisponible -= CantidadRequerida

                            End If
                            I2 += 1
                        Loop
                    Else
                        ContinuaAsignacion = False
                        _Err = True
                        _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                    End If
                Else
                    ContinuaAsignacion = False
                    _Err = True
                    _ErrorStr = _DetalleSalida.ErrorStr
                End If

            Else
                ContinuaAsignacion = False
            End If

            nConjunto += 1
        Loop

        'limpiando objetos
        _DetalleSalida = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

    End Sub

#End Region
#Region " Métodos Públicos "

    ''' <summary>
    ''' Public entry that removes what a previous preparation created for the given detail, within
    ''' the caller's transaction.
    ''' </summary>
    Public Sub EliminaProgramacion(ByVal _DetalleEmbarque As DetalleEmbarque_Class, ByVal _TransaccionDB As Object)
        _EliminaProgramacion(_DetalleEmbarque, _TransaccionDB)
    End Sub

    ''' <summary>
    ''' Public entry for the full preparation; IDEmbarque and IDDetalleEmbarque must be set first.
    ''' </summary>
    Public Sub PreparaEmbarque(ByVal _TransaccionDB As Object)
        _PreparaEmbarque(_TransaccionDB)
    End Sub

#End Region

    ''' <summary>
    ''' Only the shipment and detail objects are created here. The task, detail-task and breakdown
    ''' objects used throughout are not declared in this class.
    ''' </summary>
    Public Sub New()

        'creando instancia de clases
        _Embarque = New Embarque_Class
        _DetalleEmbarque = New DetalleEmbarque_Class

    End Sub

End Class
