' Runs consolidated picking: claiming pick tasks for a user and device and numbering them into
' packages, registering quantities taken, reserving, splitting and packaging pick records at
' staging, and moving them to the dock while updating shipments. Public methods at the end forward
' to underscore workers, storing DatosSurtir in _DatosSurtir first when the worker reads that
' field. Writes that must succeed together share one TransaccionDB.Cmd and end in a single Commit
' or RollBack chosen by the error state. Failures go to the inherited _Err and _ErrorStr, which no
' worker clears on entry, so a leftover error can skip or roll back later calls.
Imports Microsoft.VisualBasic

Public Class SurtidoConsolidado_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Input for the workers that take no DatosSurtir parameter. The public wrappers set it,
    ''' _ObtieneDatosSurtidoPaquete, _ObtienePaqueteSurtido and _ApartaTareas overwrite some of its
    ''' fields, and _ValidaConjuntoSurtido and _AsignaProductoSurtido set it to Nothing when they
    ''' finish.
    ''' </summary>
    Private _DatosSurtir As DatosSurtir_Class
    ''' <summary>
    ''' Output of product assignment. _ActualizaAsignacionProducto and _AsignaProductoRestosPasSurt
    ''' write into it without creating it, so an instance has to be assigned through the
    ''' DatosSurtido property before AsignaProductoSurtido runs.
    ''' </summary>
    Private _DatosSurtido As DatosSurtido_Class

    ''' <summary>
    ''' Nothing is initialised here, so both fields start as Nothing until a caller sets
    ''' DatosSurtido or passes DatosSurtir to a public method.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Gives access to the object that the assignment workers fill: after AsignaProductoSurtido it
    ''' carries the product, the amount to take and its split into boxes and pieces.
    ''' </summary>
    Public Property DatosSurtido() As DatosSurtido_Class
        Get
            Return _DatosSurtido
        End Get
        Set(ByVal Value As DatosSurtido_Class)
            _DatosSurtido = Value
        End Set
    End Property

#Region "Surtido Consolidado"

    ''' <summary>
    ''' Walks the shipment rows loaded by _CargaEmbarques and, for each one, loads the shipment
    ''' detail and asks SurteTarea_Class to update the detail states and then re-check the shipment
    ''' state, all inside the caller's transaction. An empty table is treated as an error, which
    ''' makes _UbicaEnAnden roll back everything done in the earlier steps.
    ''' </summary>
    Private Sub _ActualizaEstadosDeEmbarque(ByVal TablaDatos As DataTable, ByVal TransaccionDB As Object)
        Dim Posicion, PosicionTope As Integer
        Dim Registro As DataRow
        Dim ClaseDetalleEmbarque As DetalleEmbarque_Class
        Dim ClaseEmbarque As SurteTarea_Class

        ' One SurteTarea_Class instance serves every row, while a new DetalleEmbarque_Class is
        ' built for each row and released at the end of the iteration.
        ClaseEmbarque = New SurteTarea_Class

        If TablaDatos.Rows.Count > 0 Then
            Posicion = 0
            PosicionTope = TablaDatos.Rows.Count
            ' Err is part of the condition, so the first row that fails ends the walk and the
            ' remaining rows are left for the rollback in _UbicaEnAnden.
            While Posicion < PosicionTope And Err = False
                Registro = TablaDatos.Rows(Posicion)
                ClaseDetalleEmbarque = New DetalleEmbarque_Class
                ClaseDetalleEmbarque.IDEmbarque = Registro("IDEmbarque")
                ClaseDetalleEmbarque.IDDetalleEmbarque = Registro("IDDetalleEmbarque")
                ' The detail is read through the same command object as the earlier writes, which
                ' keeps the read inside the caller's transaction.
                ClaseDetalleEmbarque.Comando = TransaccionDB.Cmd
                ClaseDetalleEmbarque.SeleccionaProceso()
                If ClaseDetalleEmbarque.Err = False Then
                    ' VerificaEstadoEmbarque runs only after AfectaEstadosDetalleEmbarque
                    ' succeeded for the same detail; both receive the whole TransaccionDB object
                    ' rather than only its command.
                    ClaseEmbarque.AfectaEstadosDetalleEmbarque(ClaseDetalleEmbarque, TransaccionDB)
                    If ClaseEmbarque.Err = False Then
                        ClaseEmbarque.VerificaEstadoEmbarque(ClaseDetalleEmbarque, TransaccionDB)
                        If ClaseEmbarque.Err = True Then
                            _Err = True
                            _ErrorStr = ClaseEmbarque.ErrorStr
                        End If
                    Else
                        _Err = True
                        _ErrorStr = ClaseEmbarque.ErrorStr
                    End If
                Else
                    _Err = True
                    _ErrorStr = ClaseDetalleEmbarque.ErrorStr
                End If
                ClaseDetalleEmbarque = Nothing
                Posicion = Posicion + 1
            End While
        Else
            ' Reaching this branch means the subpackage had no shipments, and the message set here
            ' is what the caller sees after its rollback.
            _Err = True
            _ErrorStr = "No Existen Detalle de Embarque asociados a los registros por ubicar en el anden"
        End If
        ClaseDetalleEmbarque = Nothing
        ClaseEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Moves the subpackage's pick records to the dock with two updates on one object, first
    ''' UbicaEnAndenRegistrosConCarga and then UbicaEnAndenRegistrosSinCarga. The second runs only
    ''' when the first reports no error, and both go through the caller's command, so they commit or
    ''' roll back together with the rest of _UbicaEnAnden.
    ''' </summary>
    Private Sub _ubicaRegistrosEnAnden(ByVal IDUsuario As String, ByVal NumeroSubPaquete As Long, ByVal EtiquetaMaestra As String, ByVal TransaccionDB As Object)
        Dim ClaseRegistroResurtido As New RegistroSurtido_Class


        ClaseRegistroResurtido.IDUsuario = IDUsuario
        ClaseRegistroResurtido.NumeroSubpaquete = NumeroSubPaquete
        ClaseRegistroResurtido.EtiquetaMaestra = EtiquetaMaestra
        ClaseRegistroResurtido.Comando = TransaccionDB.Cmd
        ClaseRegistroResurtido.Modifica(RegistroSurtido_Class.TipoModificacion.UbicaEnAndenRegistrosConCarga)
        If ClaseRegistroResurtido.Err = False Then
            ClaseRegistroResurtido.Modifica(RegistroSurtido_Class.TipoModificacion.UbicaEnAndenRegistrosSinCarga)
            If ClaseRegistroResurtido.Err = True Then
                _Err = True
                _ErrorStr = ClaseRegistroResurtido.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = ClaseRegistroResurtido.ErrorStr
        End If
        ClaseRegistroResurtido = Nothing
    End Sub

    ''' <summary>
    ''' Reads the shipments tied to the subpackage with EmbarquesDeSubpaqueteParaUbicar and hands
    ''' back the first table through the ByRef TablaDatos. _UbicaEnAnden calls it before
    ''' _ubicaRegistrosEnAnden changes those records, and the table returned is the one
    ''' _ActualizaEstadosDeEmbarque iterates afterwards. On failure TablaDatos keeps the value it
    ''' had on entry and only the error state changes.
    ''' </summary>
    Private Sub _CargaEmbarques(ByVal IDUsuario As String, ByVal NumeroSubPaquete As String, ByRef TablaDatos As DataTable, ByVal TransaccionDB As Object)
        Dim Registros As Integer
        Dim ClaseRegistroResurtido As New RegistroSurtido_Class
        Dim DS As DataSet


        ClaseRegistroResurtido.Comando = TransaccionDB.Cmd
        ClaseRegistroResurtido.IDUsuario = IDUsuario
        ClaseRegistroResurtido.NumeroSubpaquete = NumeroSubPaquete
        ' The query is bound to the caller's command, so it runs in the same transaction as the
        ' set transactions written just before it.
        DS = ClaseRegistroResurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.EmbarquesDeSubpaqueteParaUbicar)
        If ClaseRegistroResurtido.Err = False Then
            TablaDatos = DS.Tables(0)
        Else
            _Err = True
            _ErrorStr = ClaseRegistroResurtido.ErrorStr
        End If
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        ClaseRegistroResurtido = Nothing
    End Sub

    ''' <summary>
    ''' Writes one set-transaction record: the set's data copied from Conjunto, plus user, current
    ''' time, transaction type, role, and the exit document, detail, subdetail and CantidadSurtida
    ''' taken from the query row. The result is Not _Err, so it is also False when an error was
    ''' already set before the call; _RegistraTransaccionUbicaEnAnden ignores this value and relies
    ''' on the Err test in its loop.
    ''' </summary>
    Private Function _RegistraTransaccionConjunto(ByVal IDUsuario As String, ByVal Conjunto As Conjunto_Class, ByVal Registro As DataRow, ByVal IDRol As Integer, ByVal IDTipoTransaccion As Integer, ByRef TransaccionDB As Object) As Boolean
        Dim ClaseTransConjunto As New TransConjunto_Class

        ClaseTransConjunto.CopiaConjunto(Conjunto)
        ClaseTransConjunto.IDUsuario = IDUsuario
        ClaseTransConjunto.FechaHora = Now()
        ClaseTransConjunto.IDTipoTransaccion = IDTipoTransaccion
        ClaseTransConjunto.IDDocumentoSalida = Registro("IDDocumentoSalida")
        ClaseTransConjunto.IDDetalleSalida = Registro("IDDetalleSalida")
        ClaseTransConjunto.IDSubdetalleSalida = Registro("IDSubdetalleSalida")
        ClaseTransConjunto.Cantidad = Registro("CantidadSurtida")
        ClaseTransConjunto.IDRol = IDRol
        ClaseTransConjunto.Comando = TransaccionDB.Cmd
        ClaseTransConjunto.Agrega()
        If ClaseTransConjunto.Err = True Then
            _Err = ClaseTransConjunto.Err
            _ErrorStr = ClaseTransConjunto.ErrorStr
        End If
        ClaseTransConjunto = Nothing
        Return Not _Err
    End Function

    ''' <summary>
    ''' Lists the sets in the subpackage with ConjuntosDeSubpaqueteParaUbicar and, for each one,
    ''' reloads the set by key and records a transaction of type 58 through
    ''' _RegistraTransaccionConjunto, all in the caller's transaction. No rows counts as an error,
    ''' so _UbicaEnAnden rolls back and never reaches the shipment steps.
    ''' </summary>
    Private Sub _RegistraTransaccionUbicaEnAnden(ByVal IDUsuario As String, ByVal NumeroSubPaquete As String, ByVal EtiquetaMaestra As String, ByVal IDRol As Integer, ByVal TransaccionDB As Object)
        Dim Registros As Integer
        Dim TablaDatos As DataTable
        Dim Registro As DataRow
        Dim ClaseConjunto As Conjunto_Class
        Dim ClaseRegistroResurtido As New RegistroSurtido_Class
        Dim DS As DataSet


        ClaseRegistroResurtido.Comando = TransaccionDB.Cmd
        ClaseRegistroResurtido.IDUsuario = IDUsuario
        ClaseRegistroResurtido.NumeroSubpaquete = NumeroSubPaquete
        ' The listing uses the caller's command like every write that follows it in this method.
        DS = ClaseRegistroResurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.ConjuntosDeSubpaqueteParaUbicar)
        If ClaseRegistroResurtido.Err = False Then
            TablaDatos = DS.Tables(0)
            If TablaDatos.Rows.Count > 0 Then
                Registros = 0
                ' With Err in the condition, the loop stops at the first set that fails to load or
                ' to be recorded.
                While Registros < TablaDatos.Rows.Count And Err = False
                    Registro = TablaDatos.Rows(Registros)
                    ClaseConjunto = New Conjunto_Class
                    ClaseConjunto.IDConjunto = Registro("IDConjunto")
                    ClaseConjunto.Comando = TransaccionDB.Cmd
                    ClaseConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                    If ClaseConjunto.Err = False Then
                        ' Every set moved to the dock is logged with IDTipoTransaccion 58, and the
                        ' quantity recorded comes from the row's CantidadSurtida column.
                        _RegistraTransaccionConjunto(IDUsuario, ClaseConjunto, Registro, IDRol, 58, TransaccionDB)
                    Else
                        _Err = True
                        _ErrorStr = ClaseConjunto.ErrorStr
                    End If
                    ClaseConjunto = Nothing
                    Registros = Registros + 1
                End While
            Else
                _Err = True
                _ErrorStr = "No existen conjuntos por ubicar en el anden"
            End If
        Else
            _Err = True
            _ErrorStr = ClaseRegistroResurtido.ErrorStr
        End If
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not TablaDatos Is Nothing Then
            TablaDatos.Dispose()
            TablaDatos = Nothing
        End If
        ClaseRegistroResurtido = Nothing
    End Sub

    ''' <summary>
    ''' Runs dock placement as one database transaction in four ordered steps: log set transactions,
    ''' read the affected shipments, move the records, then update shipment states. Each step runs
    ''' only if no error is set, and the final Commit or RollBack follows _Err, so a failure at any
    ''' step undoes the earlier ones. An error left from an earlier call on the same instance skips
    ''' every step and ends in a rollback.
    ''' </summary>
    Private Sub _UbicaEnAnden(ByVal IDUsuario As String, ByVal NumeroSubPaquete As String, ByVal EtiquetaMaestra As String, ByVal IDRol As Integer)
        Dim TablaDatos As DataTable
        ' The transaction is opened before the first step and is closed on both paths at the end,
        ' including when the very first step fails.
        Dim TransaccionDB As Object = TipoTransaccionDB("strConnSQL")

        '************************REGISTRO DE TRANSACCION DE UBICAR EN EL ANDEN DE CONJUNTOS ENCONTRADOS EN EL SUBPAQUETE**********************
        _RegistraTransaccionUbicaEnAnden(IDUsuario, NumeroSubPaquete, EtiquetaMaestra, IDRol, TransaccionDB)
        If _Err = False Then
            ' TablaDatos is filled here and read only by the last step; when this step fails it
            ' stays Nothing, and the guards that follow keep it from being used.
            _CargaEmbarques(IDUsuario, NumeroSubPaquete, TablaDatos, TransaccionDB)
            If Not _Err Then
                _ubicaRegistrosEnAnden(IDUsuario, NumeroSubPaquete, EtiquetaMaestra, TransaccionDB)
                If Not _Err Then
                    _ActualizaEstadosDeEmbarque(TablaDatos, TransaccionDB)
                End If
            End If
        End If
        If Not _Err Then
            TransaccionDB.Commit()
        Else
            TransaccionDB.RollBack()
        End If
    End Sub

#End Region

#Region "Validacion inicial de etiqueta para ubicar en el anden una subsecuencia"

    ''' <summary>
    ''' Looks up the pick-task detail for a shipment, shipment detail and load sequence and returns
    ''' the master label of the first row. It returns Nothing in three cases: no row, with an error
    ''' that names the three keys; a failed query, with that error copied; or a row whose
    ''' EtiquetaMaestra is null, with no error. Err is what tells the first two cases from the
    ''' third.
    ''' </summary>
    Private Function _ObtieneEtiquetaDeSecuenciaCargaEmbarque(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As Int64, ByVal SecuenciaCarga As Int64) As String
        Dim ClaseDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim Tabla As New DataTable
        Dim DS As New DataSet
        Dim EtiquetaMaestra As String = Nothing


        ClaseDetalleTareaSurtido.IDEmbarque = IDEmbarque
        ClaseDetalleTareaSurtido.IDDetalleEmbarque = IDDetalleEmbarque
        ClaseDetalleTareaSurtido.SecuenciaCarga = SecuenciaCarga
        ' No Comando is assigned, so this read is not bound to any TransaccionDB.
        DS = ClaseDetalleTareaSurtido.SeleccionaBuscaGeneral
        If ClaseDetalleTareaSurtido.Err = False Then
            Tabla = DS.Tables(0)
            If Tabla.Rows.Count > 0 Then
                ' IIf evaluates both branches, and reading a null column from a DataRow yields
                ' DBNull rather than throwing, so only the choice between Nothing and the value
                ' matters.
                EtiquetaMaestra = IIf(Tabla.Rows(0).IsNull("EtiquetaMaestra"), Nothing, Tabla.Rows(0)("EtiquetaMaestra"))
            Else
                _Err = True
                _ErrorStr = "No existe etiqueta de secuencia para el IDEmbarque, IDDetalleEmbarque y SecuenciaCarga "
                ' The keys are appended in the order IDEmbarque, IDDetalleEmbarque,
                ' SecuenciaCarga, matching the text of the message.
                _ErrorStr &= IDEmbarque & "," & IDDetalleEmbarque.ToString & "," & SecuenciaCarga.ToString
            End If
        Else
            _Err = ClaseDetalleTareaSurtido.Err
            _ErrorStr = ClaseDetalleTareaSurtido.ErrorStr
        End If
        ClaseDetalleTareaSurtido = Nothing
        Return EtiquetaMaestra
    End Function

#End Region

#Region "Crear paquetes para surtidoentrega (subpaquetes)"

    ''' <summary>
    ''' Groups the user's pick records with AgrupaSubPaquetesEntrega and gives each grouping row its
    ''' own subpackage number, counting from 1 in query order, by applying
    ''' AsignaSubPaqueteProcesarUbicarEnAnden with that row's warehouse, dock, company, product,
    ''' quality, container, lot and packing. All updates share one transaction that commits only if
    ''' every row succeeded. With no grouping rows no transaction is opened, nothing changes and no
    ''' error is set.
    ''' </summary>
    Private Sub _CreaSubpaquetesParaEntregar(ByVal IDUsuario As String)
        Dim DS As DataSet
        Dim Tabla As DataTable
        Dim Registros As Integer
        Dim Registro As DataRow
        Dim Posicion, PosicionTope As Integer
        Dim ClaseRegistroSurtido As New RegistroSurtido_Class
        Dim TransaccionDB As Object
        Dim NumeroPaquete As Integer


        ClaseRegistroSurtido.IDUsuario = IDUsuario
        ' The grouping query uses an object without Comando, so it runs before and outside the
        ' transaction opened below.
        DS = ClaseRegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.AgrupaSubPaquetesEntrega)
        If ClaseRegistroSurtido.Err = False Then
            Tabla = DS.Tables(0)
            If Tabla.Rows.Count > 0 Then
                ' The transaction is opened only once there is at least one row to number.
                TransaccionDB = TipoTransaccionDB("strConnSQL")
                Registros = Tabla.Rows.Count
                Posicion = 0
                ' Numbering restarts at 1 on every call; for example three grouping rows get
                ' subpackages 1, 2 and 3 whatever numbers earlier calls used.
                NumeroPaquete = 1
                While Posicion < Registros And Err = False
                    Registro = Tabla.Rows(Posicion)
                    ' The object used for the grouping query is replaced for each row by one bound
                    ' to the transaction command, and null columns below are passed as Nothing
                    ' instead of DBNull.
                    ClaseRegistroSurtido = Nothing
                    ClaseRegistroSurtido = New RegistroSurtido_Class
                    ClaseRegistroSurtido.Comando = TransaccionDB.Cmd
                    ClaseRegistroSurtido.IDUsuario = IDUsuario
                    ClaseRegistroSurtido.IDBodega = Registro("IDBodega")
                    ClaseRegistroSurtido.IDAnden = Registro("IDAnden")
                    ClaseRegistroSurtido.IDCompania = Registro("IDCompania")
                    ClaseRegistroSurtido.IDProducto = Registro("IDProducto")
                    ClaseRegistroSurtido.IDEstadoCalidad = Registro("IDEstadoCalidad")
                    ClaseRegistroSurtido.IDTipoContenedor = IIf(Registro.IsNull("IDTipoContenedor"), Nothing, Registro("IDTipoContenedor"))
                    ClaseRegistroSurtido.IDTipoLote = IIf(Registro.IsNull("IDTipoLote"), Nothing, Registro("IDTipoLote"))
                    ClaseRegistroSurtido.Lote = IIf(Registro.IsNull("Lote"), Nothing, Registro("Lote"))
                    ClaseRegistroSurtido.UnidadXCaja = IIf(Registro.IsNull("UnidadXCaja"), Nothing, Registro("UnidadXCaja"))
                    ClaseRegistroSurtido.CajaXConjunto = IIf(Registro.IsNull("CajaXConjunto"), Nothing, Registro("CajaXConjunto"))
                    ' Units per box come from the column named Pzas por caja here, while the
                    ' equivalent step in _ArmaPaquetesParaUbicar reads UnidadXCajaConjunto.
                    ClaseRegistroSurtido.UnidadXCajaConjunto = Registro("Pzas por caja")
                    ClaseRegistroSurtido.NumeroSubpaquete = NumeroPaquete
                    ClaseRegistroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.AsignaSubPaqueteProcesarUbicarEnAnden)
                    If ClaseRegistroSurtido.Err = True Then
                        _Err = True
                        _ErrorStr = ClaseRegistroSurtido.ErrorStr
                    End If
                    Posicion = Posicion + 1
                    NumeroPaquete = NumeroPaquete + 1
                End While
                ' A single failed row rolls back the numbering of every row, so subpackages are
                ' assigned all together or not at all.
                If Not _Err Then
                    TransaccionDB.Commit()
                Else
                    TransaccionDB.RollBack()
                End If
            End If
        Else
            _Err = ClaseRegistroSurtido.Err
            _ErrorStr = ClaseRegistroSurtido.ErrorStr
        End If
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
        ClaseRegistroSurtido = Nothing
    End Sub

#End Region

#Region "Crear paquete unico para ubicar/distribuir en el anden"

    ''' <summary>
    ''' Applies AsignaSubPaqueteUnico to the user's records as one update with no TransaccionDB, so
    ''' there is no commit or rollback step here; on failure only the error state is copied.
    ''' </summary>
    Private Sub _AsignaSubPaqueteUnico(ByVal IDUsuario As String)
        Dim ClaseRegistroSurtido As New RegistroSurtido_Class


        ClaseRegistroSurtido.IDUsuario = IDUsuario
        ClaseRegistroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.AsignaSubPaqueteUnico)
        If ClaseRegistroSurtido.Err = True Then
            _Err = ClaseRegistroSurtido.Err
            _ErrorStr = ClaseRegistroSurtido.ErrorStr
        End If
        ClaseRegistroSurtido = Nothing
    End Sub

#End Region

#Region "Ubicar en el anden: Apartar productos y conformar el paquete para su distribucion"

    ''' <summary>
    ''' Releases one pick record, identified by exit document, detail, subdetail and pick timestamp,
    ''' from the dock-placement reservation with LiberaDeProcesoParaUbicarEnAnden inside the
    ''' caller's transaction. _ApartaRegistrosParaUbicar calls it for the rows left over once the
    ''' quantity taken is covered.
    ''' </summary>
    Private Sub _LiberaRegistro(ByVal IDDocumentoSalida As String, ByVal IDDetalleSalida As Int64, ByVal IDSubDetalleSalida As Int64, ByVal FechaHoraSurtido As Date, ByVal TransaccionDB As Object)
        Dim ClaseRegistroSurtido As New RegistroSurtido_Class

        ClaseRegistroSurtido.IDDocumentoSalida = IDDocumentoSalida
        ClaseRegistroSurtido.IDDetalleSalida = IDDetalleSalida
        ClaseRegistroSurtido.IDSubDetalleSalida = IDSubDetalleSalida
        ClaseRegistroSurtido.FechaHoraSurtido = FechaHoraSurtido
        ClaseRegistroSurtido.Comando = TransaccionDB.Cmd
        ClaseRegistroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.LiberaDeProcesoParaUbicarEnAnden)
        If ClaseRegistroSurtido.Err = True Then
            _Err = True
            _ErrorStr = ClaseRegistroSurtido.ErrorStr
        End If
        ClaseRegistroSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Sets one pick record, identified by the same four values as _LiberaRegistro, to state 9
    ''' through the EstadoRegistroSurtido update inside the caller's transaction. State 9 is also
    ''' the value passed in the second pass of _DesapartaRegistrosPorProcesaroUbicar.
    ''' </summary>
    Private Sub _ApartaRegistroParaUbicar(ByVal IDDocumentoSalida As String, ByVal IDDetalleSalida As Int64, ByVal IDSubDetalleSalida As Int64, ByVal FechaHoraSurtido As Date, ByVal TransaccionDB As Object)
        Dim ClaseRegistroSurtido As New RegistroSurtido_Class

        ClaseRegistroSurtido.IDDocumentoSalida = IDDocumentoSalida
        ClaseRegistroSurtido.IDDetalleSalida = IDDetalleSalida
        ClaseRegistroSurtido.IDSubDetalleSalida = IDSubDetalleSalida
        ClaseRegistroSurtido.FechaHoraSurtido = FechaHoraSurtido
        ClaseRegistroSurtido.IDEstadoRegistroSurtido = 9
        ClaseRegistroSurtido.Comando = TransaccionDB.Cmd
        ClaseRegistroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.EstadoRegistroSurtido)
        If ClaseRegistroSurtido.Err = True Then
            _Err = True
            _ErrorStr = ClaseRegistroSurtido.ErrorStr
        End If
        ClaseRegistroSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Splits one pick record so that exactly CantidadFinal stays on the original: it reloads the
    ''' record, lowers its CantidadSurtida to CantidadFinal and inserts a copy carrying the rest.
    ''' For a record of 15 with CantidadFinal 10, the original keeps 10 and a new record with 5 is
    ''' added in state 8, with package and user cleared and the current time as pick timestamp. Both
    ''' writes use the caller's transaction, so a failed insert is undone together with the
    ''' reduction.
    ''' </summary>
    Private Sub _FragmentaRegistro(ByVal IDDocumentoSalida As String, ByVal IDDetalleSalida As Int64, ByVal IDSubDetalleSalida As Int64, ByVal FechaHoraSurtido As Date, ByVal CantidadFinal As Double, ByVal TransaccionDB As Object)
        Dim ClaseRegistroSurtido As New RegistroSurtido_Class
        Dim ClaseRegistroSurtidoNuevo As New RegistroSurtido_Class
        Dim CantidadOriginal As Double

        ClaseRegistroSurtido.IDDocumentoSalida = IDDocumentoSalida
        ClaseRegistroSurtido.IDDetalleSalida = IDDetalleSalida
        ClaseRegistroSurtido.IDSubDetalleSalida = IDSubDetalleSalida
        ClaseRegistroSurtido.FechaHoraSurtido = FechaHoraSurtido
        ClaseRegistroSurtido.Comando = TransaccionDB.Cmd
        ' The record is reloaded in the transaction so the quantity used for the split is the
        ' stored one, not the value from the caller's query row.
        ClaseRegistroSurtido.SeleccionaProceso()
        If ClaseRegistroSurtido.Err = False Then
            ' CantidadOriginal receives the remainder, the stored quantity minus CantidadFinal,
            ' and it has to be taken before CantidadSurtida is overwritten on the next line.
            CantidadOriginal = ClaseRegistroSurtido.CantidadSurtida - CantidadFinal
            ClaseRegistroSurtido.CantidadSurtida = CantidadFinal
            ClaseRegistroSurtido.Modifica()
            If ClaseRegistroSurtido.Err = False Then
                ' The copy is taken after the update, so it starts from the record as just saved;
                ' its new timestamp gives it a different value in one of the four fields this
                ' class uses to identify a record.
                ClaseRegistroSurtidoNuevo.Copia(ClaseRegistroSurtido)
                ClaseRegistroSurtidoNuevo.NumeroPaquete = Nothing
                ClaseRegistroSurtidoNuevo.IDUsuario = Nothing
                ClaseRegistroSurtidoNuevo.IDEstadoRegistroSurtido = 8
                ClaseRegistroSurtidoNuevo.CantidadSurtida = CantidadOriginal
                ClaseRegistroSurtidoNuevo.FechaHoraSurtido = Now()
                ClaseRegistroSurtidoNuevo.Comando = TransaccionDB.Cmd
                ClaseRegistroSurtidoNuevo.Agrega()
                If ClaseRegistroSurtidoNuevo.Err Then
                    _Err = True
                    _ErrorStr = ClaseRegistroSurtidoNuevo.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = ClaseRegistroSurtido.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = ClaseRegistroSurtido.ErrorStr
        End If

        ClaseRegistroSurtido = Nothing
        ClaseRegistroSurtidoNuevo = Nothing
    End Sub

    ''' <summary>
    ''' Reserves enough pick records of the user's package at a location to cover
    ''' DatosSurtir.CantidadTomada, splitting the last record when it holds more than is still
    ''' needed, and releases the records not needed. With 30 taken and records of 20, 15 and 10: the
    ''' first is reserved whole, leaving 10; the second is split into 10 reserved plus 5 in a new
    ''' record; the third is released. Everything after the query runs in one transaction that
    ''' commits only without error.
    ''' </summary>
    Public Sub _ApartaRegistrosParaUbicar(ByVal DatosSurtir As DatosSurtir_Class)
        Dim ClaseRegistroSurtido As New RegistroSurtido_Class
        Dim DS As New DataSet
        Dim Tabla As New DataTable
        Dim Registros, PosicionTope As Integer
        Dim Registro As DataRow
        Dim CantidadRequerida As Double
        Dim CantidaATomar As Double
        Dim TransaccionDB As Object

        ClaseRegistroSurtido.IDUsuario = DatosSurtir.IDUsuario
        ClaseRegistroSurtido.IDBodega = DatosSurtir.IDBodega
        ClaseRegistroSurtido.IDUbicacionActual = DatosSurtir.IDUbicacion
        ClaseRegistroSurtido.IDCompania = DatosSurtir.IDCompania
        ClaseRegistroSurtido.IDProducto = DatosSurtir.IDProducto
        ClaseRegistroSurtido.NumeroPaquete = DatosSurtir.NumeroPaquete
        ClaseRegistroSurtido.IDDocumentoSalida = DatosSurtir.IDDocumentoSalida
        ' The selection runs before the transaction exists, through an object with no Comando.
        DS = ClaseRegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.RegistrosDePaquetePorUbicar)
        If ClaseRegistroSurtido.Err = False Then
            Tabla = DS.Tables(0)
            If Tabla.Rows.Count > 0 Then
                ' PosicionTope is fixed to the rows loaded here; records created by splits in this
                ' call are not part of the table.
                PosicionTope = Tabla.Rows.Count
                'Asignamos en variable independiente la cantidad a CantidadRequerida a la cantidad a tomar (la cantidad que nos interesa)
                'para que la propiedad CantidadRequerida no se altere y me permita hacer el ciclo de registro a registro automaticamente
                CantidadRequerida = DatosSurtir.CantidadTomada
                Registros = 0
                TransaccionDB = TipoTransaccionDB("strConnSQL")
                'Recorremos cada uno de los registros del pasillo, stage,ubicacion obtenidos
                While Registros < PosicionTope And CantidadRequerida > 0 And Err = False
                    Registro = Tabla.Rows(Registros)
                    'Controlamos que la cantidad a tomar del registro iterado no sea mayor a lo que se requiere surtir
                    If CantidadRequerida > Registro("CantidadSurtida") Then
                        CantidaATomar = Registro("CantidadSurtida")
                    Else
                        CantidaATomar = CantidadRequerida
                    End If
                    'Validamos si nos es necesario fragmentar el registro o si nos lleva a todo
                    If CantidaATomar < Registro("CantidadSurtida") Then
                        ' A split can only happen when the need falls below the record's quantity,
                        ' which drops the need to zero and ends the loop, so at most one record
                        ' per call is fragmented; the reserve below then applies to the original
                        ' record, now holding exactly CantidaATomar.
                        _FragmentaRegistro(Registro("IDDocumentoSalida"), Registro("IDDetalleSalida"), Registro("IDSubDetalleSalida"), Registro("FechaHoraSurtido"), CantidaATomar, TransaccionDB)
                    End If
                    'Apartamos el registro para ubicar en el anden
                    If Not Err Then
                        ' The reserve is skipped once an error is set; the subtraction and
                        ' increment still run, and the loop then ends through Err.
                        _ApartaRegistroParaUbicar(Registro("IDDocumentoSalida"), Registro("IDDetalleSalida"), Registro("IDSubDetalleSalida"), Registro("FechaHoraSurtido"), TransaccionDB)
                    End If
                    CantidadRequerida = CantidadRequerida - CantidaATomar
                    Registros = Registros + 1
                End While
                ' The leftover records are released only when the need was covered exactly before
                ' the rows ran out; if the rows ran out first, CantidadRequerida stays above zero,
                ' nothing is released and the partial reservation is still committed.
                If CantidadRequerida = 0 And Registros < PosicionTope And Not Err Then
                    While Registros < PosicionTope And Not Err
                        Registro = Tabla.Rows(Registros)
                        _LiberaRegistro(Registro("IDDocumentoSalida"), Registro("IDDetalleSalida"), Registro("IDSubDetalleSalida"), Registro("FechaHoraSurtido"), TransaccionDB)
                        'Lo que significa que ya no es necesarios liberarlos y se toda la lista de registros disponibles en la ubicación para su surtido
                        'por completo
                        Registros = Registros + 1
                    End While
                End If
                If Not _Err Then
                    TransaccionDB.Commit()
                Else
                    TransaccionDB.RollBack()
                End If
            Else
                _Err = True
                _ErrorStr = "No existen registros por ubicar en el anden para el usuario,bodega,ubicacionactual,compañia,producto,"
                _ErrorStr &= " numeropaquete "
                _ErrorStr &= DatosSurtir.IDUsuario & ","
                _ErrorStr &= DatosSurtir.IDBodega.ToString & ","
                _ErrorStr &= DatosSurtir.IDUbicacion.ToString & ","
                _ErrorStr &= DatosSurtir.IDCompania.ToString & ","
                _ErrorStr &= DatosSurtir.IDProducto & ","
                _ErrorStr &= DatosSurtir.NumeroPaquete.ToString
            End If
        Else
            _Err = True
            _ErrorStr = ClaseRegistroSurtido.ErrorStr
        End If
        ClaseRegistroSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Undoes the user's processing reservation at a warehouse and location by applying
    ''' DesApartaParaProcesarUbicarenAnden with state 10, in a transaction of its own. Unlike
    ''' _DesapartaRegistrosPorProcesaroUbicar it does not run a second pass with state 9.
    ''' </summary>
    Private Sub _DesapartaRegistrosPorProcesar(ByVal DatosSurtir As DatosSurtir_Class)
        Dim ClaseRegistroSurtido As New RegistroSurtido_Class
        Dim TransaccionDB As Object

        ClaseRegistroSurtido.IDUsuario = DatosSurtir.IDUsuario
        ClaseRegistroSurtido.IDBodega = DatosSurtir.IDBodega
        ClaseRegistroSurtido.IDUbicacionActual = DatosSurtir.IDUbicacion
        TransaccionDB = TipoTransaccionDB("strConnSQL")
        ClaseRegistroSurtido.IDEstadoRegistroSurtido = 10
        ClaseRegistroSurtido.Comando = TransaccionDB.Cmd
        ClaseRegistroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.DesApartaParaProcesarUbicarenAnden)
        If ClaseRegistroSurtido.Err = True Then
            _Err = True
            _ErrorStr = ClaseRegistroSurtido.ErrorStr
        End If
        If Not _Err Then
            TransaccionDB.Commit()
        Else
            TransaccionDB.RollBack()
        End If
        ClaseRegistroSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Runs the same un-reservation twice on one object inside one transaction, first with state 10
    ''' and then with state 9, so either both passes are kept or neither is. The second pass runs
    ''' only when the first reported no error.
    ''' </summary>
    Private Sub _DesapartaRegistrosPorProcesaroUbicar(ByVal DatosSurtir As DatosSurtir_Class)
        Dim ClaseRegistroSurtido As New RegistroSurtido_Class
        Dim TransaccionDB As Object


        ClaseRegistroSurtido.IDUsuario = DatosSurtir.IDUsuario
        ClaseRegistroSurtido.IDBodega = DatosSurtir.IDBodega
        ClaseRegistroSurtido.IDUbicacionActual = DatosSurtir.IDUbicacion
        TransaccionDB = TipoTransaccionDB("strConnSQL")
        'Primero los registros a los cuales no se les ha acumulado la cantidadPTL y otro usuario los esta procesando
        ClaseRegistroSurtido.IDEstadoRegistroSurtido = 10
        ClaseRegistroSurtido.Comando = TransaccionDB.Cmd
        ClaseRegistroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.DesApartaParaProcesarUbicarenAnden)
        If ClaseRegistroSurtido.Err = False Then
            'Luego los reg a los cuales la CantPTL= 0 y otro usuario los esta procesando
            ClaseRegistroSurtido.IDEstadoRegistroSurtido = 9
            ' Only IDEstadoRegistroSurtido changes between the passes; user, warehouse, location
            ' and command stay as set for the first one.
            ClaseRegistroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.DesApartaParaProcesarUbicarenAnden)
            If ClaseRegistroSurtido.Err = True Then
                _Err = True
                _ErrorStr = ClaseRegistroSurtido.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = ClaseRegistroSurtido.ErrorStr
        End If
        If Not _Err Then
            TransaccionDB.Commit()
        Else
            TransaccionDB.RollBack()
        End If
        ClaseRegistroSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Returns one more than the MaxPaquetesActual count for the filters already set on
    ''' RegistroSurtido: with no package yet (0) it returns 1, with a maximum of 7 it returns 8.
    ''' _ArmaPaquetesParaUbicar numbers its packages starting from this value.
    ''' </summary>
    Private Function ObtienePaqueteActual(ByVal RegistroSurtido As RegistroSurtido_Class) As Int64
        Dim Paquete As Int64


        Paquete = RegistroSurtido.CuentaPorCondicion(RegistroSurtido_Class.OpcionCuenta.MaxPaquetesActual)
        If Paquete = 0 Then
            Paquete = 1
        Else
            Paquete = Paquete + 1
        End If
        Return Paquete
    End Function

    ''' <summary>
    ''' Lists the product groups the user has to process at the location with
    ''' DatosProductoPorProcesarUbicarAnden and stamps each group with a new package number through
    ''' AsignaPaqueteProcesarUbicarEnAnden. Numbers continue after the highest existing one, so with
    ''' 4 already in use three rows get 5, 6 and 7. All updates commit or roll back together; when
    ''' the query returns no rows nothing changes and no error is set.
    ''' </summary>
    Private Sub _ArmaPaquetesParaUbicar()
        Dim DS As DataSet
        Dim Tabla As DataTable
        Dim ClaseRegistroSurtido As New RegistroSurtido_Class
        Dim TransaccionDB As Object
        Dim Registros, PosicionTope, Paquete As Integer
        Dim Registro As DataRow


        ClaseRegistroSurtido.IDBodega = _DatosSurtir.IDBodega
        ClaseRegistroSurtido.IDUbicacionActual = _DatosSurtir.IDUbicacion
        ClaseRegistroSurtido.IDCompania = _DatosSurtir.IDCompania
        ClaseRegistroSurtido.IDProducto = _DatosSurtir.IDProducto
        ClaseRegistroSurtido.IDUsuario = _DatosSurtir.IDUsuario
        DS = ClaseRegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.DatosProductoPorProcesarUbicarAnden)
        If ClaseRegistroSurtido.Err = False Then
            Tabla = DS.Tables(0)
            If Tabla.Rows.Count > 0 Then
                ' The transaction is opened only when there are groups to number.
                TransaccionDB = TipoTransaccionDB("strConnSQL")
                PosicionTope = Tabla.Rows.Count
                Registros = 0
                ' The starting number is computed with the same filters as the query, before the
                ' object is replaced inside the loop.
                Paquete = ObtienePaqueteActual(ClaseRegistroSurtido)
                While Registros < PosicionTope And Err = False
                    Registro = Tabla.Rows(Registros)
                    ' Each row gets a new object bound to the transaction; the warehouse comes
                    ' from the row while user and location come from _DatosSurtir.
                    ClaseRegistroSurtido = Nothing
                    ClaseRegistroSurtido = New RegistroSurtido_Class
                    ClaseRegistroSurtido.Comando = TransaccionDB.Cmd
                    ClaseRegistroSurtido.IDUsuario = _DatosSurtir.IDUsuario
                    ClaseRegistroSurtido.IDBodega = Registro("IDBodega")
                    ClaseRegistroSurtido.IDUbicacionActual = _DatosSurtir.IDUbicacion
                    ClaseRegistroSurtido.IDCompania = Registro("IDCompania")
                    ClaseRegistroSurtido.IDProducto = Registro("IDProducto")
                    ClaseRegistroSurtido.IDEstadoCalidad = Registro("IDEstadoCalidad")
                    ClaseRegistroSurtido.IDTipoContenedor = IIf(Registro.IsNull("IDTipoContenedor"), Nothing, Registro("IDTipoContenedor"))
                    ClaseRegistroSurtido.IDTipoLote = IIf(Registro.IsNull("IDTipoLote"), Nothing, Registro("IDTipoLote"))
                    ClaseRegistroSurtido.Lote = IIf(Registro.IsNull("Lote"), Nothing, Registro("Lote"))
                    ClaseRegistroSurtido.UnidadXCaja = IIf(Registro.IsNull("UnidadXCaja"), Nothing, Registro("UnidadXCaja"))
                    ClaseRegistroSurtido.CajaXConjunto = IIf(Registro.IsNull("CajaXConjunto"), Nothing, Registro("CajaXConjunto"))
                    ClaseRegistroSurtido.UnidadXCajaConjunto = Registro("UnidadXCajaConjunto")
                    ClaseRegistroSurtido.NumeroPaquete = Paquete
                    ClaseRegistroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.AsignaPaqueteProcesarUbicarEnAnden)
                    If ClaseRegistroSurtido.Err = True Then
                        _Err = True
                        _ErrorStr = ClaseRegistroSurtido.ErrorStr
                    End If
                    Registros = Registros + 1
                    Paquete = Paquete + 1
                End While
                If Not _Err Then
                    TransaccionDB.Commit()
                Else
                    TransaccionDB.RollBack()
                End If
            End If
        Else
            _Err = ClaseRegistroSurtido.Err
            _ErrorStr = ClaseRegistroSurtido.ErrorStr
        End If
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
        ClaseRegistroSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Builds a new DatosSurtido from the first product row the user has to process at the
    ''' location, splits its total into whole boxes and loose pieces, and adds the names of quality
    ''' state, product and container type. The row's NumeroPaquete is written back into the
    ''' DatosSurtir argument. It returns True only when a row was found; no row returns False with a
    ''' message but the error flag cleared, and a query failure returns False with the flag set.
    ''' </summary>
    Public Function _ObtieneDatosProductoPorProcesar(ByVal DatosSurtir As DatosSurtir_Class, ByRef DatosSurtido As DatosSurtido_Class) As Boolean
        Dim DS As DataSet
        Dim Tabla As DataTable
        Dim ClaseRegistroSurtido As New RegistroSurtido_Class
        Dim Cantidad, CantidadUnidadUsoUbicacion As Double
        Dim ClaseEstadoCalidad As EstadoCalidad_Class
        Dim ClaseProducto As Producto_Class
        Dim ClaseEntidadABC As EntidadABC_Class
        Dim Ok As Boolean = False


        ClaseRegistroSurtido.IDUsuario = DatosSurtir.IDUsuario
        ClaseRegistroSurtido.IDBodega = DatosSurtir.IDBodega
        ClaseRegistroSurtido.IDUbicacionActual = DatosSurtir.IDUbicacion
        ClaseRegistroSurtido.IDCompania = DatosSurtir.IDCompania
        ClaseRegistroSurtido.IDProducto = DatosSurtir.IDProducto
        ' This is the same query _ArmaPaquetesParaUbicar uses, so the first row here is the first
        ' of the groups that were numbered there.
        DS = ClaseRegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.DatosProductoPorProcesarUbicarAnden)
        If ClaseRegistroSurtido.Err = False Then
            Tabla = DS.Tables(0)
            If Tabla.Rows.Count > 0 Then
                ' A new object replaces whatever the caller passed in DatosSurtido, and only when
                ' a row exists; otherwise the caller's reference is left as it was.
                DatosSurtido = New DatosSurtido_Class

                DatosSurtido.IDProducto = Tabla.Rows(0)("IDProducto")
                DatosSurtido.IDEstadoCalidad = Tabla.Rows(0)("IDEstadoCalidad")
                DatosSurtido.IDTipoContenedor = IIf(Tabla.Rows(0).IsNull("IDTipoContenedor"), Nothing, Tabla.Rows(0)("IDTipoContenedor"))
                DatosSurtido.Lote = IIf(Tabla.Rows(0).IsNull("Lote"), Nothing, Tabla.Rows(0)("Lote"))
                DatosSurtido.IDTipoLote = IIf(Tabla.Rows(0).IsNull("IDTipoLote"), Nothing, Tabla.Rows(0)("IDTipoLote"))
                DatosSurtido.UnidadXCaja = IIf(Tabla.Rows(0).IsNull("UnidadXCaja"), Nothing, Tabla.Rows(0)("UnidadXCaja"))
                DatosSurtido.CajaXConjunto = IIf(Tabla.Rows(0).IsNull("CajaXConjunto"), Nothing, Tabla.Rows(0)("CajaXConjunto"))
                DatosSurtido.CantidadTotal = Tabla.Rows(0)("CantidadSurtida")
                CantidadUnidadUsoUbicacion = Tabla.Rows(0)("UnidadXCajaConjunto")
                ' Fix drops the fraction: a total of 53 with 12 per box gives 4 boxes and, below,
                ' 53 - 48 = 5 pieces with UnidadesXCaja 12.
                DatosSurtido.CantidadCajas = Fix(DatosSurtido.CantidadTotal / CantidadUnidadUsoUbicacion)
                DatosSurtido.IDDestino = Tabla.Rows(0)("IDDestino")
                DatosSurtido.NombreDestino = Tabla.Rows(0)("NombreDestino")
                DatosSurtido.IDDocumentoSalida = Tabla.Rows(0)("IDDocumentoSalida")
                '*****************************************************************************************************************************
                If DatosSurtido.CantidadCajas > 0 Then
                    DatosSurtido.CantidadPiezas = DatosSurtido.CantidadTotal - DatosSurtido.CantidadCajas * CantidadUnidadUsoUbicacion
                    DatosSurtido.UnidadesXCaja = CantidadUnidadUsoUbicacion
                Else
                    DatosSurtido.CantidadCajas = 0.0
                    DatosSurtido.CantidadPiezas = 0.0
                    DatosSurtido.UnidadesXCaja = 0.0
                End If
                '**********************************************************************
                ClaseEstadoCalidad = New EstadoCalidad_Class
                ClaseEstadoCalidad.IDEstadoCalidad = DatosSurtido.IDEstadoCalidad
                ClaseEstadoCalidad.SeleccionaProceso()
                If ClaseEstadoCalidad.Err = False Then
                    DatosSurtido.NombreEstadoCalidad = ClaseEstadoCalidad.Nombre
                End If
                ClaseProducto = New Producto_Class
                ClaseProducto.IDCompania = DatosSurtir.IDCompania
                ClaseProducto.IDProducto = DatosSurtir.IDProducto
                ClaseProducto.SeleccionaProceso()
                If ClaseProducto.Err = False Then
                    DatosSurtido.IDProducto = ClaseProducto.IDProducto
                    DatosSurtido.NombreProducto = ClaseProducto.Nombre
                End If
                ' A null container type arrives here as Nothing, which compares equal to 0, so no
                ' container lookup is made for it.
                If Not DatosSurtido.IDTipoContenedor = 0 Then
                    ClaseEntidadABC = New EntidadABC_Class(EntidadABC_Class.Entidad.TipoContenedor)
                    ClaseEntidadABC.ID = DatosSurtido.IDTipoContenedor
                    ClaseEntidadABC.SeleccionaProceso()
                    If ClaseEntidadABC.Err = False Then
                        DatosSurtido.NombreTipoContenedor = ClaseEntidadABC.Nombre
                    End If
                End If
                ' The package number is stored on the DatosSurtir object the caller passed in.
                DatosSurtir.NumeroPaquete = Tabla.Rows(0)("NumeroPaquete")
                Ok = True
            Else
                _Err = False
                _ErrorStr = "Ya no hay tareas por apartadas por el usuario y el equipo para surtir"
            End If
        Else
            _Err = True
            _ErrorStr = ClaseRegistroSurtido.ErrorStr
        End If
        ClaseEstadoCalidad = Nothing
        ClaseProducto = Nothing
        ClaseRegistroSurtido = Nothing
        ClaseEntidadABC = Nothing
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
        Return Ok
    End Function


    ''' <summary>
    ''' Tries to reserve the product at the location in _DatosSurtir for the user with
    ''' ApartaParaProcesarUbicarenAnden; nRegistros tells how many records the update affected. Zero
    ''' is reported with the other-user message; otherwise the reserved records are grouped into
    ''' packages by _ArmaPaquetesParaUbicar. The reserve itself is not bound to a TransaccionDB, so
    ''' it stands outside the packaging transaction.
    ''' </summary>
    Private Sub _ApartaProductoEnUbicacionParaProceso()
        Dim ClaseRegistroSurtido As New RegistroSurtido_Class


        ClaseRegistroSurtido.IDBodega = _DatosSurtir.IDBodega
        ClaseRegistroSurtido.IDUbicacionActual = _DatosSurtir.IDUbicacion
        ClaseRegistroSurtido.IDCompania = _DatosSurtir.IDCompania
        ClaseRegistroSurtido.IDProducto = _DatosSurtir.IDProducto
        ClaseRegistroSurtido.IDUsuario = _DatosSurtir.IDUsuario
        ClaseRegistroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.ApartaParaProcesarUbicarenAnden)
        If ClaseRegistroSurtido.Err = False Then
            If ClaseRegistroSurtido.nRegistros > 0 Then
                _ArmaPaquetesParaUbicar()
                _Err = False
            Else
                _Err = True
                _ErrorStr = "No se logro apartar el producto. Otro usuario lo esta procesando en este momento"
            End If
        Else
            _Err = True
            _ErrorStr = ClaseRegistroSurtido.ErrorStr
        End If
        ClaseRegistroSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Accepts a master label only if it has at most 15 characters, no pick-task detail uses it
    ''' (CuentaTareasDeEtiqMtra is 0), and ExistenRegistros reports exactly 1 for
    ''' EnUbicacionParaUbicarEnAnden with that label, warehouse and user. Rejections set only
    ''' _ErrorStr; the error flag is not touched and the answer is the Boolean result.
    ''' EtiquetaMaestra must not be Nothing, because its Length is read first.
    ''' </summary>
    Public Function _ValidaEtiquetaMtraParaUbicar(ByVal IDBodega As Int64,
                                                  ByVal EtiquetaMaestra As String,
                                                  ByVal IDUsuario As String) As Boolean

        Dim RegistroSurtido As New RegistroSurtido_Class
        Dim DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim DS As DataSet
        Dim Tabla As DataTable
        Dim Aceptada As Boolean = False

        If EtiquetaMaestra.Length <= 15 Then
            DetalleTareaSurtido.EtiquetaMaestra = EtiquetaMaestra
            ' The in-use test comes before the record check, so a label used by a multi-dock task
            ' is refused even when records exist for it.
            If DetalleTareaSurtido.CuentaPorCondicion(DetalleTareaSurtido_Class.OpcionCuenta.CuentaTareasDeEtiqMtra) = 0 Then
                RegistroSurtido.EtiquetaMaestra = EtiquetaMaestra
                RegistroSurtido.IDBodega = IDBodega
                RegistroSurtido.IDUsuario = IDUsuario
                If RegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.EnUbicacionParaUbicarEnAnden) = 1 Then
                    Aceptada = True
                Else
                    _ErrorStr = "No hay producto por distribuir asociado a la etiqueta " & EtiquetaMaestra
                End If
            Else
                _ErrorStr = "La etiqueta se encuentra en uso para surtido multianden"
            End If
        Else
            _ErrorStr = "La longitud de la etiqueta maestra no debe exceder los 15 caracteres"
        End If
        RegistroSurtido = Nothing
        DetalleTareaSurtido = Nothing
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
        Return Aceptada
    End Function

    ''' <summary>
    ''' Accepts the location only when it exists in the warehouse, its IDUsoUbicacion is 6
    ''' (otherwise the not-staging message), and ExistenRegistros reports exactly 1 for
    ''' EnUbicacionParaUbicarEnAnden at that location for the user. As in the label check, a
    ''' rejection sets only _ErrorStr and the answer is the Boolean result.
    ''' </summary>
    Public Function _ValidaUbicacionStaging(ByVal IDBodega As Int64,
                                            ByVal IDUbicacion As Int64,
                                            ByVal IDUsuario As String) As Boolean

        Dim Ubicacion As New Ubicacion_Class
        Dim RegistroSurtido As New RegistroSurtido_Class
        Dim Aceptada As Boolean = False

        Ubicacion.IDBodega = IDBodega
        Ubicacion.IDUbicacion = IDUbicacion
        Ubicacion.SeleccionaProceso()
        If Ubicacion.Err = False Then
            If Ubicacion.IDUsoUbicacion = 6 Then
                RegistroSurtido.IDBodega = IDBodega
                RegistroSurtido.IDUbicacionActual = IDUbicacion
                RegistroSurtido.IDUsuario = IDUsuario
                If RegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.EnUbicacionParaUbicarEnAnden) = 1 Then
                    Aceptada = True
                Else
                    _ErrorStr = "No hay producto por distribuir en la ubicación indicada"
                End If
            Else
                _ErrorStr = "La ubicacion indicada no es de staging"
            End If
        Else
            ' The location's own error text is appended so the reason for the failed lookup
            ' reaches the caller.
            _ErrorStr = "No existe la ubicación indicada en el sistema. " & Ubicacion.ErrorStr
        End If
        Ubicacion = Nothing
        RegistroSurtido = Nothing
        Return Aceptada
    End Function

#End Region

#Region "Liberar secuencia de surtido por terminar"

    ''' <summary>
    ''' Releases a load sequence of a shipment detail on both the task and the task-detail tables in
    ''' a transaction of its own; the detail update runs only after the task update succeeded. It
    ''' commits on Err = False, so an error still set from an earlier step makes it roll back even
    ''' when both updates worked.
    ''' </summary>
    Private Sub _LiberaSecuencia(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As Int64, ByVal SecuenciaCarga As Int64)
        Dim ClaseTarea As New Tarea_Class
        Dim ClaseDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim TransaccionDB As Object


        TransaccionDB = TipoTransaccionDB("strConnSQL")
        ClaseTarea.Comando = TransaccionDB.cmd
        ClaseTarea.IDEmbarque = IDEmbarque
        ClaseTarea.IDDetalleEmbarque = IDDetalleEmbarque
        ClaseTarea.SecuenciaCarga = SecuenciaCarga
        ClaseTarea.Modifica(Tarea_Class.TipoModificacion.LiberaSecuenciaCarga)
        If ClaseTarea.Err = False Then
            ClaseDetalleTareaSurtido.Comando = TransaccionDB.cmd
            ClaseDetalleTareaSurtido.IDEmbarque = IDEmbarque
            ClaseDetalleTareaSurtido.IDDetalleEmbarque = IDDetalleEmbarque
            ClaseDetalleTareaSurtido.SecuenciaCarga = SecuenciaCarga
            ClaseDetalleTareaSurtido.Modifica(DetalleTareaSurtido_Class.TipoModicacion.LiberaSecuenciaCarga)
            If ClaseDetalleTareaSurtido.Err = True Then
                _Err = ClaseDetalleTareaSurtido.Err
                _ErrorStr = ClaseDetalleTareaSurtido.ErrorStr
            End If
        Else
            _Err = ClaseTarea.Err
            _ErrorStr = ClaseTarea.ErrorStr
        End If
        If Not Err Then
            TransaccionDB.Commit()
        Else
            TransaccionDB.RollBack()
        End If
        ClaseTarea = Nothing
        ClaseDetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' For each shipment detail and sequence waiting to be released, examines the sequence before
    ''' it: when that previous sequence has tasks, Tareas equals TareasCanTer, and no record of it
    ''' is still PorUbicarEnAnden, the waiting sequence is released through _LiberaSecuencia. For a
    ''' sequence whose previous is reported as 2 with 5 tasks, 5 counted and 0 pending records, it
    ''' is freed; with 4 counted it stays for a later run. Each release commits separately, so
    ''' earlier releases remain when a later row fails.
    ''' </summary>
    Private Sub _LiberaSecuenciasSurtido()
        Dim ClaseDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim ClaseRegistroSurtido As New RegistroSurtido_Class
        Dim DS As DataSet
        Dim Tabla As DataTable
        Dim Registros, PosicionTope As Integer
        Dim Registro As DataRow
        Dim SecuenciaAnterior As Int64
        Dim Tareas, TareasCanTer, RegEnUbicacion As Integer


        ' This read uses no transaction; each release below opens its own.
        DS = ClaseDetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.DetalleEmbarqueSecuenciaPorLiberar)
        If ClaseDetalleTareaSurtido.Err = False Then
            Tabla = DS.Tables(0)
            If Tabla.Rows.Count > 0 Then
                PosicionTope = Tabla.Rows.Count
                Registros = 0
                While Registros < PosicionTope And Err = False
                    Registro = Tabla.Rows(Registros)
                    ' The previous sequence obtained here, not the row's own SecuenciaCarga,
                    ' drives the task counts and the pending-record check that follow.
                    ClaseDetalleTareaSurtido.ObtieneSecuenciaAnterior(Registro("IDEmbarque"), Registro("IDDetalleEmbarque"), Registro("SecuenciaCarga"), SecuenciaAnterior)
                    If ClaseDetalleTareaSurtido.Err = False Then
                        ClaseDetalleTareaSurtido.IDEmbarque = Registro("IDEmbarque")
                        ClaseDetalleTareaSurtido.IDDetalleEmbarque = Registro("IDDetalleEmbarque")
                        ClaseDetalleTareaSurtido.SecuenciaCarga = SecuenciaAnterior
                        Tareas = ClaseDetalleTareaSurtido.TotalTareasEmbarque
                        TareasCanTer = ClaseDetalleTareaSurtido.TotalTareasEmbarqueCanTer
                        ClaseRegistroSurtido.IDEmbarque = Registro("IDEmbarque")
                        ClaseRegistroSurtido.IDDetalleEmbarque = Registro("IDDetalleEmbarque")
                        ClaseRegistroSurtido.SecuenciaCarga = SecuenciaAnterior
                        RegEnUbicacion = ClaseRegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.PorUbicarEnAnden)
                        ' A previous sequence with no tasks is an error and stops the loop, so
                        ' rows after it are not examined in this run.
                        If Tareas > 0 Then
                            If Tareas = TareasCanTer And RegEnUbicacion = 0 Then
                                ' The release targets the row's own SecuenciaCarga, the one that
                                ' was waiting, not the previous sequence that was checked.
                                _LiberaSecuencia(Registro("IDEmbarque"), Registro("IDDetalleEmbarque"), Registro("SecuenciaCarga"))
                            End If
                        Else
                            _Err = True
                            _ErrorStr = "No existen tareas para la secuencia"
                        End If
                    Else
                        _Err = True
                        _ErrorStr = ClaseDetalleTareaSurtido.ErrorStr
                    End If
                    Registros = Registros + 1
                End While
            End If
        Else
            _Err = True
            _ErrorStr = ClaseDetalleTareaSurtido.ErrorStr
        End If
        ClaseDetalleTareaSurtido = Nothing
        ClaseRegistroSurtido = Nothing
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub

#End Region

#Region "Deja el surtido en area staging"

    ''' <summary>
    ''' Leaves the picked product at the staging location in _DatosSurtir: the user's records for
    ''' the device and master label get that location and state 8 through the UbicaEnAnden update,
    ''' in a transaction of their own. A location of 0 is refused before any transaction is opened.
    ''' </summary>
    Private Sub _UbicaSurtidoEnAreaStaging()
        Dim ClaseRegistroSurtido As New RegistroSurtido_Class
        Dim TransaccionDB As Object


        If _DatosSurtir.IDUbicacion <> 0 Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
            ClaseRegistroSurtido.Comando = TransaccionDB.Cmd
            ClaseRegistroSurtido.IDUsuario = _DatosSurtir.IDUsuario
            ClaseRegistroSurtido.IDEquipo = _DatosSurtir.IDEquipo
            ClaseRegistroSurtido.IDBodega = _DatosSurtir.IDBodega
            ClaseRegistroSurtido.IDUbicacionActual = _DatosSurtir.IDUbicacion
            ClaseRegistroSurtido.EtiquetaMaestra = _DatosSurtir.EtiquetaMaestra
            ClaseRegistroSurtido.IDEstadoRegistroSurtido = 8
            ClaseRegistroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.UbicaEnAnden)
            If ClaseRegistroSurtido.Err = False Then
                If Not Err Then
                    TransaccionDB.Commit()
                Else
                    _Err = ClaseRegistroSurtido.Err
                    _ErrorStr = ClaseRegistroSurtido.ErrorStr
                    TransaccionDB.RollBack()
                End If
            Else
                _Err = ClaseRegistroSurtido.Err
                _ErrorStr = ClaseRegistroSurtido.ErrorStr
                TransaccionDB.RollBack()
            End If
        Else
            _Err = True
            _ErrorStr = "No se ha especificado la ubicación para dejar el producto"
        End If
        ClaseRegistroSurtido = Nothing
    End Sub

#End Region

#Region "Libera el paquete de trabajo y cierra la tarea"
    ''' <summary>
    ''' Releases the package of tasks held by the user and device, setting state 4 on the tasks and
    ''' then on their details in one transaction. _RegistraSurtido calls it only after its own
    ''' transaction has committed, so the two are settled separately.
    ''' </summary>
    Private Sub _DesApartaTareasDePaquete()
        Dim ClaseTarea As New Tarea_Class
        Dim ClaseDetalleTarea As New DetalleTareaSurtido_Class
        Dim TransaccionDB As Object

        TransaccionDB = TipoTransaccionDB("strConnSQL")
        ClaseTarea.Comando = TransaccionDB.Cmd
        ClaseDetalleTarea.Comando = TransaccionDB.Cmd
        ClaseTarea.IDUsuario = _DatosSurtir.IDUsuario
        ClaseTarea.IDEquipo = _DatosSurtir.IDEquipo
        ClaseTarea.NumeroPaquete = _DatosSurtir.NumeroPaquete
        ' Task and detail receive the same state value, and the detail update runs only when the
        ' task update succeeded.
        ClaseTarea.IDEstadoTarea = 4
        ClaseTarea.Modifica(Tarea_Class.TipoModificacion.LiberaTareasDePaqueteUsuarioEquipo)
        If ClaseTarea.Err = False Then
            ClaseDetalleTarea.IDUsuario = _DatosSurtir.IDUsuario
            ClaseDetalleTarea.IDEquipo = _DatosSurtir.IDEquipo
            ClaseDetalleTarea.NumeroPaquete = _DatosSurtir.NumeroPaquete
            ClaseDetalleTarea.IDEstadoTarea = 4
            ClaseDetalleTarea.Modifica(DetalleTareaSurtido_Class.TipoModicacion.LiberaTareasDePaqueteUsuarioEquipo)
            If ClaseDetalleTarea.Err = True Then
                _Err = ClaseDetalleTarea.Err
                _ErrorStr = ClaseDetalleTarea.ErrorStr
            End If
        Else
            _Err = ClaseTarea.Err
            _ErrorStr = ClaseTarea.ErrorStr
        End If
        'Control transacciones DB
        If Not Err Then
            TransaccionDB.Commit()
        Else
            TransaccionDB.rollback()
        End If
        ClaseTarea = Nothing
        ClaseDetalleTarea = Nothing
    End Sub
#End Region

#Region "Terminar el proceso de surtido (registrar surtido)"

    ''' <summary>
    ''' Spreads the quantity taken over the tasks of the user's package in query order, giving each
    ''' task at most what it still lacks, and registers each part through SurteTarea_Class in
    ''' multi-dock mode inside one shared transaction. Taking 25 over tasks needing 10 with 4 picked
    ''' and 30 with 0 picked registers 6 on the first and 19 on the second. After the commit the
    ''' package's tasks are released by _DesApartaTareasDePaquete in a second transaction, so the
    ''' pick stays committed even if that release fails.
    ''' </summary>
    Public Sub _RegistraSurtido()
        Dim ClaseDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim DS As DataSet
        Dim Tabla As DataTable
        Dim Tareas, PosicionTope As Integer
        Dim Registro As DataRow
        Dim CantidadATomar, CantidadPendiente As Double
        Dim CantidadRequerida, CantidadSurtida As Double
        Dim ClaseSurteTarea As SurteTarea_Class
        Dim TransaccionDB As Object


        ClaseDetalleTareaSurtido.IDUsuario = _DatosSurtir.IDUsuario
        ClaseDetalleTareaSurtido.IDEquipo = _DatosSurtir.IDEquipo
        ClaseDetalleTareaSurtido.NumeroPaquete = _DatosSurtir.NumeroPaquete
        ' The task list is read before the transaction is opened and is not reloaded while
        ' quantities are registered.
        DS = ClaseDetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.TareasDePaqueteUsuarioEquipo)
        If ClaseDetalleTareaSurtido.Err = False Then
            Tabla = DS.Tables(0)
            If Tabla.Rows.Count > 0 Then
                Tareas = Tabla.Rows.Count
                PosicionTope = 0
                ' A local copy is consumed in the loop, so _DatosSurtir.CantidadTomada keeps the
                ' full amount.
                Dim CantidadTomada As Double = _DatosSurtir.CantidadTomada
                TransaccionDB = TipoTransaccionDB("strConnSQL")
                ' The loop ends when the quantity is used up, the tasks run out or an error is
                ' set; any amount left after the last task is not registered anywhere.
                While PosicionTope < Tareas And Err = False And CantidadTomada > 0
                    Registro = Tabla.Rows(PosicionTope)
                    ' Both quantities are rounded to nDECIMALES places before subtracting, so the
                    ' pending amount is computed on rounded values.
                    CantidadRequerida = Math.Round(Registro("CantidadRequerida"), nDECIMALES)
                    CantidadSurtida = Math.Round(Registro("CantidadSurtida"), nDECIMALES)
                    ' A task that is already complete gives a pending amount of 0, and that zero
                    ' is still passed to RegistraSurtido.
                    If (CantidadRequerida - CantidadSurtida) >= CantidadTomada Then
                        CantidadATomar = CantidadTomada
                    Else
                        CantidadATomar = CantidadRequerida - CantidadSurtida
                    End If
                    ClaseSurteTarea = New SurteTarea_Class
                    ' Handing over the whole TransaccionDB puts each SurteTarea_Class write in the
                    ' transaction that is committed or rolled back after the loop.
                    ClaseSurteTarea.oTransaccionDB = TransaccionDB
                    ClaseSurteTarea.TipoSurtido = SurteTarea_Class.TiposSurtido.MultiAnden
                    ClaseSurteTarea.DatosSurtido = New DatosSurtido_Class
                    ClaseSurteTarea.IDUsuario = _DatosSurtir.IDUsuario
                    ClaseSurteTarea.Tarea.IDTarea = Registro("IDTarea")
                    ClaseSurteTarea.IDEquipo = _DatosSurtir.IDEquipo
                    ClaseSurteTarea.DatosSurtido.IDConjunto = _DatosSurtir.IDConjunto
                    ClaseSurteTarea.DatosSurtido.CantidadTomada = CantidadATomar
                    ClaseSurteTarea.EtiquetaMaestra = _DatosSurtir.EtiquetaMaestra
                    ClaseSurteTarea.IDRol = _DatosSurtir.IDRol
                    ClaseSurteTarea.RegistraSurtido()
                    If ClaseSurteTarea.Err = True Then
                        _Err = ClaseSurteTarea.Err
                        _ErrorStr = ClaseSurteTarea.ErrorStr
                    End If
                    ClaseSurteTarea = Nothing
                    CantidadTomada = CantidadTomada - CantidadATomar
                    PosicionTope = PosicionTope + 1
                End While

                If Not Err Then
                    TransaccionDB.Commit()
                Else
                    TransaccionDB.RollBack()
                End If

                ' The package is released only when the pick committed; after a rollback the tasks
                ' stay held by the user and device.
                If Not Err Then
                    _DesApartaTareasDePaquete()
                End If
            Else
                _Err = True
                _ErrorStr = "No existen las tareas a surtir"
            End If
        Else
            _Err = True
            _ErrorStr = ClaseDetalleTareaSurtido.ErrorStr
        End If
        ClaseDetalleTareaSurtido = Nothing
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub

#End Region

#Region "Valida Conjunto antes de surtirse"

    ''' <summary>
    ''' Reloads the package data into _DatosSurtir, then checks the scanned set against it in this
    ''' order: warehouse, company, product, quality and location; container type; packing; lot; and
    ''' finally that the set's task has IDTipoTarea 5 and IDEstadoTarea 4. Optional checks apply
    ''' only when the package defines that value, and the first failed check sets the message and
    ''' skips the rest. A mismatch returns False with only _ErrorStr set, while an unknown set also
    ''' sets the error flag.
    ''' </summary>
    Private Function _ValidaConjuntoSurtido(ByVal _IDConjunto As String) As Boolean
        Dim COnjunto As New Conjunto_Class
        Dim COnjuntoTarea As New ConjuntoTarea_Class
        Dim Ok As Boolean = True


        ' Most fields of _DatosSurtir are overwritten with the package's stored values here, so
        ' the comparisons use those; IDUbicacion is not among them and keeps the caller's value.
        _ObtieneDatosSurtidoPaquete()
        If Err = False Then
            COnjunto.IDConjunto = _IDConjunto
            COnjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
            If COnjunto.Err = False Then
                If _DatosSurtir.IDBodega <> COnjunto.IDBodega Or _
                        _DatosSurtir.IDCompania <> COnjunto.IDCompania Or _
                        _DatosSurtir.IDProducto <> COnjunto.IDProducto Or _
                        _DatosSurtir.IDEstadoCalidad <> COnjunto.IDEstadoCalidad Or _
                        _DatosSurtir.IDUbicacion <> COnjunto.IDUbicacion Then

                    Ok = False
                    _ErrorStr = "El conjunto indicado no coincide con la bodega, la compañia, el producto, estado de calidad,"
                    _ErrorStr &= " o ubicación indicados para el surtido "
                End If
                If Ok Then
                    ' A container type of 0 means the package did not fix one, and any container
                    ' on the set is accepted.
                    If Not _DatosSurtir.IDTipoContenedor = 0 Then
                        Ok = (_DatosSurtir.IDTipoContenedor = COnjunto.IDTipoContenedor)
                        If Not Ok Then
                            _ErrorStr = "El tipo contenedor del conjunto no es el indicado para surtido"
                        End If
                    End If
                End If
                If Ok Then
                    ' Packing is compared only when both units per box and boxes per set are
                    ' non-zero, and then both must match.
                    If Not _DatosSurtir.UnidadXCaja = 0 And Not _DatosSurtir.CajaXConjunto = 0 Then
                        Ok = (_DatosSurtir.UnidadXCaja = COnjunto.UnidadXCaja And _DatosSurtir.CajaXConjunto = COnjunto.CajaXConjunto)
                        If Not Ok Then
                            _ErrorStr = "El armado del conjunto no es el indicado para el surtido"
                        End If
                    End If
                End If
                If Ok Then
                    If Not _DatosSurtir.IDTipoLote = Nothing And Not _DatosSurtir.Lote = Nothing Then
                        ' The lot type name is uppercased before matching; a type other than the
                        ' three names leaves Ok True, so the lot is not compared at all.
                        Select Case _DatosSurtir.IDTipoLote.ToUpper
                            Case "LOTEINTERNO"
                                Ok = (_DatosSurtir.Lote = COnjunto.LoteInterno)
                            Case "LOTEPROVEEDOR"
                                Ok = (_DatosSurtir.Lote = COnjunto.LoteProveedor)
                            Case "LOTEFABRICANTE"
                                Ok = (_DatosSurtir.Lote = COnjunto.LoteFabricante)
                        End Select
                        If Not Ok Then
                            _ErrorStr = "El lote no es el indicado para el surtido"
                        End If
                    End If
                End If
                If Ok Then
                    COnjuntoTarea.IDConjunto = _IDConjunto
                    COnjuntoTarea.SeleccionaProceso()
                    ' If the task lookup for the set reports an error, this check is skipped and
                    ' Ok keeps its value.
                    If COnjuntoTarea.Err = False Then
                        If Not (COnjuntoTarea.IDTipoTarea = 5 And COnjuntoTarea.IDEstadoTarea = 4) Then
                            Ok = False
                            _ErrorStr = "El conjunto indicado no puede surtirse porque esta pendiente de otro proceso"
                        End If
                    End If
                End If
            Else
                Ok = False
                _Err = COnjunto.Err
                _ErrorStr = "El conjunto indicado no existe en el sistema. " & COnjunto.ErrorStr
            End If
        Else
            Ok = False
        End If
        COnjunto = Nothing
        COnjuntoTarea = Nothing
        ' _DatosSurtir is cleared whatever the outcome, so the next worker call needs a wrapper
        ' that sets it again.
        _DatosSurtir = Nothing
        Return Ok
    End Function

#End Region

#Region "Reproceso del paquete de trabajo"

    ''' <summary>
    ''' Returns the user's package to state 1 in two stages within one transaction: tasks and
    ''' details tied to user, device and package first, then LiberacionTareas on tasks and details
    ''' for the warehouse, location, company and product in _DatosSurtir. Each update runs only
    ''' after the previous one succeeded, and any failure rolls back all of them.
    ''' </summary>
    Private Sub _LiberaTareasDePaquete()
        Dim ClaseTarea As New Tarea_Class
        Dim ClaseDetalleTarea As New DetalleTareaSurtido_Class
        Dim TransaccionDB As Object


        TransaccionDB = TipoTransaccionDB("strConnSQL")
        ClaseTarea.Comando = TransaccionDB.Cmd
        ClaseDetalleTarea.Comando = TransaccionDB.Cmd
        ClaseTarea.IDUsuario = _DatosSurtir.IDUsuario
        ClaseTarea.IDEquipo = _DatosSurtir.IDEquipo
        ClaseTarea.NumeroPaquete = _DatosSurtir.NumeroPaquete
        ClaseTarea.IDEstadoTarea = 1
        ClaseTarea.Modifica(Tarea_Class.TipoModificacion.LiberaTareasDePaqueteUsuarioEquipo)
        If ClaseTarea.Err = False Then
            ClaseDetalleTarea.IDUsuario = _DatosSurtir.IDUsuario
            ClaseDetalleTarea.IDEquipo = _DatosSurtir.IDEquipo
            ClaseDetalleTarea.NumeroPaquete = _DatosSurtir.NumeroPaquete
            ClaseDetalleTarea.IDEstadoTarea = 1
            ClaseDetalleTarea.Modifica(DetalleTareaSurtido_Class.TipoModicacion.LiberaTareasDePaqueteUsuarioEquipo)
            If ClaseDetalleTarea.Err = False Then
                ClaseTarea.IDBodega = _DatosSurtir.IDBodega
                ClaseTarea.IDUbicacion = _DatosSurtir.IDUbicacion
                ClaseTarea.IDCompania = _DatosSurtir.IDCompania
                ClaseTarea.IDProducto = _DatosSurtir.IDProducto
                ' The same task object is reused, so user, device, package and state set for the
                ' first update are still on it when LiberacionTareas runs with the added location
                ' filters.
                ClaseTarea.Modifica(Tarea_Class.TipoModificacion.LiberacionTareas)
                If ClaseTarea.Err = False Then
                    ClaseDetalleTarea.IDBodega = _DatosSurtir.IDBodega
                    ClaseDetalleTarea.IDUbicacionOrigen = _DatosSurtir.IDUbicacion
                    ClaseDetalleTarea.IDCompania = _DatosSurtir.IDCompania
                    ClaseDetalleTarea.IDProducto = _DatosSurtir.IDProducto
                    ClaseDetalleTarea.Modifica(DetalleTareaSurtido_Class.TipoModicacion.LiberacionTareas)
                    If ClaseDetalleTarea.Err = True Then
                        _Err = ClaseDetalleTarea.Err
                        _ErrorStr = ClaseDetalleTarea.ErrorStr
                    End If
                Else
                    _Err = ClaseTarea.Err
                    _ErrorStr = ClaseTarea.ErrorStr
                End If
            Else
                _Err = ClaseDetalleTarea.Err
                _ErrorStr = ClaseDetalleTarea.ErrorStr
            End If
        Else
            _Err = ClaseTarea.Err
            _ErrorStr = ClaseTarea.ErrorStr
        End If
        'Control transacciones DB
        If Not Err Then
            TransaccionDB.Commit()
        Else
            TransaccionDB.rollback()
        End If
        ClaseTarea = Nothing
        ClaseDetalleTarea = Nothing
    End Sub

    ''' <summary>
    ''' Reloads one task and its detail, clears user and device on both and the package number on
    ''' the detail, sets the given state, and then applies LiberacionTareas scoped by the detail's
    ''' warehouse, origin location, company and product. All steps share one transaction and each
    ''' runs only if the one before it succeeded.
    ''' </summary>
    Private Sub _LiberaTareaParaReproceso(ByVal _IDTarea As String, ByVal _IDEstadoTarea As Integer)
        Dim ClaseTarea As New Tarea_Class
        Dim ClaseDetalleTarea As New DetalleTareaSurtido_Class
        Dim TransaccionDB As Object


        TransaccionDB = TipoTransaccionDB("strConnSQL")
        ClaseTarea.Comando = TransaccionDB.Cmd
        ClaseDetalleTarea.Comando = TransaccionDB.Cmd
        ClaseTarea.IDTarea = _IDTarea
        ClaseTarea.SeleccionaProceso()
        If ClaseTarea.Err = False Then
            ClaseDetalleTarea.IDTarea = _IDTarea
            ClaseDetalleTarea.SeleccionaProceso()
            If ClaseDetalleTarea.Err = False Then
                ClaseTarea.IDUsuario = Nothing
                ClaseTarea.IDEquipo = Nothing
                ClaseTarea.IDEstadoTarea = _IDEstadoTarea
                ClaseTarea.Modifica()
                If ClaseTarea.Err = False Then
                    ClaseDetalleTarea.IDUsuario = Nothing
                    ClaseDetalleTarea.IDEquipo = Nothing
                    ClaseDetalleTarea.IDEstadoTarea = _IDEstadoTarea
                    ClaseDetalleTarea.NumeroPaquete = Nothing
                    ClaseDetalleTarea.Modifica()
                    If ClaseDetalleTarea.Err = False Then
                        ' The scope for LiberacionTareas is taken from the detail just loaded, not
                        ' from _DatosSurtir.
                        ClaseTarea.IDBodega = ClaseDetalleTarea.IDBodega
                        ClaseTarea.IDUbicacion = ClaseDetalleTarea.IDUbicacionOrigen
                        ClaseTarea.IDCompania = ClaseDetalleTarea.IDCompania
                        ClaseTarea.IDProducto = ClaseDetalleTarea.IDProducto
                        ClaseTarea.Modifica(Tarea_Class.TipoModificacion.LiberacionTareas)
                        If ClaseTarea.Err = False Then
                            ClaseDetalleTarea.Modifica(DetalleTareaSurtido_Class.TipoModicacion.LiberacionTareas)
                            If ClaseDetalleTarea.Err = True Then
                                _Err = ClaseDetalleTarea.Err
                                _ErrorStr = ClaseDetalleTarea.ErrorStr
                            End If
                        Else
                            _Err = ClaseTarea.Err
                            _ErrorStr = ClaseTarea.ErrorStr
                        End If
                    Else
                        _Err = ClaseDetalleTarea.Err
                        _ErrorStr = ClaseDetalleTarea.ErrorStr
                    End If
                Else
                    _Err = ClaseTarea.Err
                    _ErrorStr = ClaseTarea.ErrorStr
                End If
            Else
                _Err = ClaseDetalleTarea.Err
                _ErrorStr = ClaseDetalleTarea.ErrorStr
            End If
        Else
            _Err = ClaseTarea.Err
            _ErrorStr = ClaseTarea.ErrorStr
        End If
        'Control transacciones DB
        If Not Err Then
            TransaccionDB.Commit()
        Else
            TransaccionDB.rollback()
        End If
        ClaseTarea = Nothing
        ClaseDetalleTarea = Nothing
    End Sub

    ''' <summary>
    ''' TipoPaquete "Tarea", set by _ObtienePaqueteSurtido when the user holds a task without a
    ''' package, releases that single task to state 1; any other value, such as "Paquete", releases
    ''' the whole package through _LiberaTareasDePaquete.
    ''' </summary>
    Private Sub _LiberaPaqueteParaReproceso()
        If _DatosSurtir.TipoPaquete = "Tarea" Then
            _LiberaTareaParaReproceso(_DatosSurtir.IDTarea, 1)
        Else
            _LiberaTareasDePaquete()
        End If
    End Sub

#End Region

#Region "Búsqueda de Producto a Surtir"


    ''' <summary>
    ''' Fills _DatosSurtido from the set row chosen by _AsignaProductoAlmGral: names come from the
    ''' row, IDs from _DatosSurtir, and container, lot and packing are copied only when the package
    ''' set them. The amount to take is the smaller of the pending quantity and the set's Cantidad,
    ''' split into whole boxes of the row's UnidadXCaja plus loose pieces. With 100 required, 40
    ''' picked, a set holding 45 and 12 per box, it takes 45: 3 boxes and 9 pieces.
    ''' </summary>
    Private Sub _ActualizaAsignacionProducto(ByVal _Registro As DataRow)

        _DatosSurtido.IDProducto = _DatosSurtir.IDProducto
        _DatosSurtido.NombreProducto = _Registro("NombreProducto")
        _DatosSurtido.IDEstadoCalidad = _DatosSurtir.IDEstadoCalidad
        _DatosSurtido.NombreEstadoCalidad = _Registro("NombreEstadoCalidad")
        'Mantener si ya se indico el tipo de contenedor(TarimaXCamara)
        If Not _DatosSurtir.IDTipoContenedor = 0 Then
            _DatosSurtido.IDTipoContenedor = _DatosSurtir.IDTipoContenedor
            _DatosSurtido.NombreTipoContenedor = _Registro("NombreTipoContenedor")
        End If
        If Not _DatosSurtir.IDTipoLote = Nothing Then
            _DatosSurtido.IDTipoLote = _DatosSurtir.IDTipoLote
            _DatosSurtido.Lote = _DatosSurtir.Lote
        End If
        If Not _DatosSurtir.UnidadXCaja = 0 And Not _DatosSurtir.CajaXConjunto = 0 Then
            _DatosSurtido.UnidadXCaja = _DatosSurtir.UnidadXCaja
            _DatosSurtido.CajaXConjunto = _DatosSurtir.CajaXConjunto
        End If
        _DatosSurtido.IDConjunto = _Registro("IDConjunto")
        ' Pending is CantidadRequerida minus CantidadSurtida; when it exceeds the set's Cantidad
        ' only the set's amount is taken and the rest is left for another set.
        If (_DatosSurtir.CantidadRequerida - _DatosSurtir.CantidadSurtida) > _Registro("Cantidad") Then
            _DatosSurtido.CantidadATomar = _Registro("Cantidad")
        Else
            _DatosSurtido.CantidadATomar = _DatosSurtir.CantidadRequerida - _DatosSurtir.CantidadSurtida
        End If
        ' When the take is below one box, boxes, pieces and units per box are all set to 0, as in
        ' the other split calculations of this class.
        _DatosSurtido.CantidadCajas = Fix(_DatosSurtido.CantidadATomar / _Registro("UnidadXCaja"))
        If _DatosSurtido.CantidadCajas > 0 Then
            _DatosSurtido.CantidadPiezas = _DatosSurtido.CantidadATomar - (_DatosSurtido.CantidadCajas * _Registro("UnidadXCaja"))
            _DatosSurtido.UnidadesXCaja = _Registro("UnidadXCaja")
        Else
            _DatosSurtido.CantidadCajas = 0.0
            _DatosSurtido.CantidadPiezas = 0.0
            _DatosSurtido.UnidadesXCaja = 0.0
        End If

    End Sub

    ''' <summary>
    ''' Handles a location with IDUsoUbicacion 2: it reads the quantity available there from the set
    ''' and, if any, fills _DatosSurtido with quality, product and container names, optional lot and
    ''' packing, the amount to take (the smaller of pending and available) and its box and piece
    ''' split. Nothing available is an error with the no-product message.
    ''' </summary>
    Private Sub _AsignaProductoRestosPasSurt(ByRef _Conjunto As Conjunto_Class)
        Dim DisponibleLocalidad As Double
        Dim ClaseEstadoCalidad As EstadoCalidad_Class
        Dim ClaseTipoContenedor As EntidadABC_Class
        Dim ClaseProducto As Producto_Class
        Dim CantidadUnidadUso As Double


        DisponibleLocalidad = _Conjunto.DisponibleLocalidad
        If DisponibleLocalidad > 0 Then
            ClaseEstadoCalidad = New EstadoCalidad_Class
            ClaseEstadoCalidad.IDEstadoCalidad = _DatosSurtir.IDEstadoCalidad
            ClaseEstadoCalidad.SeleccionaProceso()
            If ClaseEstadoCalidad.Err = False Then
                _DatosSurtido.IDEstadoCalidad = _DatosSurtir.IDEstadoCalidad
                _DatosSurtido.NombreEstadoCalidad = ClaseEstadoCalidad.Nombre
            End If
            ClaseProducto = New Producto_Class
            ClaseProducto.IDCompania = _DatosSurtir.IDCompania
            ClaseProducto.IDProducto = _DatosSurtir.IDProducto
            ClaseProducto.SeleccionaProceso()
            If ClaseProducto.Err = False Then
                _DatosSurtido.IDProducto = _DatosSurtir.IDProducto
                _DatosSurtido.NombreProducto = ClaseProducto.Nombre
            End If
            'Mantener si ya se indico el tipo de contenedor(TarimaXCamara)
            If Not _DatosSurtir.IDTipoContenedor = 0 Then
                ClaseTipoContenedor = New EntidadABC_Class(EntidadABC_Class.Entidad.TipoContenedor)
                ClaseTipoContenedor.ID = _DatosSurtir.IDTipoContenedor
                ClaseTipoContenedor.SeleccionaProceso()
                ' The container ID is copied even when its name lookup fails; only the name
                ' depends on the lookup.
                _DatosSurtido.IDTipoContenedor = _DatosSurtir.IDTipoContenedor
                If ClaseTipoContenedor.Err = False Then
                    _DatosSurtido.NombreTipoContenedor = ClaseTipoContenedor.Nombre
                End If
            End If
            If Not _DatosSurtir.IDTipoLote = Nothing Then
                _DatosSurtido.IDTipoLote = _DatosSurtir.IDTipoLote
                _DatosSurtido.Lote = _DatosSurtir.Lote
            End If
            If Not _DatosSurtir.UnidadXCaja = 0 And Not _DatosSurtir.CajaXConjunto = 0 Then
                _DatosSurtido.UnidadXCaja = _DatosSurtir.UnidadXCaja
                _DatosSurtido.CajaXConjunto = _DatosSurtir.CajaXConjunto
            End If
            If (_DatosSurtir.CantidadRequerida - _DatosSurtir.CantidadSurtida) > DisponibleLocalidad Then
                _DatosSurtido.CantidadATomar = DisponibleLocalidad
            Else
                _DatosSurtido.CantidadATomar = _DatosSurtir.CantidadRequerida - _DatosSurtir.CantidadSurtida
            End If
            ' The divisor for boxes is CantidadUnidadUso as it stands after this call; for example
            ' 30 to take with 8 per box gives 3 boxes and 6 pieces.
            Call ObtienePresentacionActualRF(CantidadUnidadUso, Nothing, _Conjunto)
            _DatosSurtido.CantidadCajas = Fix(_DatosSurtido.CantidadATomar / CantidadUnidadUso)
            If _DatosSurtido.CantidadCajas > 0 Then
                _DatosSurtido.CantidadPiezas = _DatosSurtido.CantidadATomar - _DatosSurtido.CantidadCajas * CantidadUnidadUso
                _DatosSurtido.UnidadesXCaja = CantidadUnidadUso
            Else
                _DatosSurtido.CantidadCajas = 0.0
                _DatosSurtido.CantidadPiezas = 0.0
                _DatosSurtido.UnidadesXCaja = 0.0
            End If
        Else
            _Err = True
            _ErrorStr = "Ya no hay producto disponible en la ubicacion"
        End If
        ClaseEstadoCalidad = Nothing
        ClaseProducto = Nothing
        ClaseTipoContenedor = Nothing
        ClaseProducto = Nothing
    End Sub

    ''' <summary>
    ''' Chooses the set to take from in a general storage location. Sets are ordered by expiry date
    ''' then internal lot when IndicaCaducidad is "SI", otherwise by internal lot only.
    ''' SurtirGeneralApartadas is queried first and SurtirGeneral only if that finds nothing; only a
    ''' return of exactly 1 counts as found, and the returned row then feeds
    ''' _ActualizaAsignacionProducto. Finding nothing in both sets the no-product error.
    ''' </summary>
    Private Sub _AsignaProductoAlmGral(ByRef _Conjunto As Conjunto_Class)
        Dim DS As DataSet
        Dim Tabla As DataTable
        Dim Cantidad As Double
        Dim Ok As Boolean = False
        Dim Registro As DataRow


        'Indicamos el orden en el que se van a tomar los conjuntos
        If _Conjunto.CondicionesBusqueda.IndicaCaducidad = "SI" Then
            _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.LoteInterno ASC"
        Else
            _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"
        End If
        ' Tabla and Registro are filled by SeleccionaSurtir; Registro is the row handed to
        ' _ActualizaAsignacionProducto.
        Cantidad = _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneralApartadas, Tabla, Registro)
        If Cantidad = 1 Then
            Ok = True
            _ActualizaAsignacionProducto(Registro)
        End If
        If Ok = False Then
            Cantidad = _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, Tabla, Registro)
            If Cantidad = 1 Then
                Ok = True
                _ActualizaAsignacionProducto(Registro)
            End If
        End If
        If Ok = False Then
            _Err = True
            _ErrorStr = "Ya no hay producto disponible en la ubicacion"
        End If
    End Sub

    ''' <summary>
    ''' Builds the search for sets matching the package in _DatosSurtir, adds the product's expiry
    ''' criteria and dispatches by location use. A product is assigned only when SurtidoInterno is
    ''' "NO" and IDTipoMovimiento is 2 or 3: a location with IDUsoUbicacion 2 goes to
    ''' _AsignaProductoRestosPasSurt, any other to _AsignaProductoAlmGral. Other combinations leave
    ''' _DatosSurtido unchanged without an error, and _DatosSurtir is cleared at the end in every
    ''' case.
    ''' </summary>
    Private Sub _AsignaProductoSurtido()
        Dim Conjunto As New Conjunto_Class
        Dim ClaseCriterioSurtido As New CriterioSurtido_Class
        Dim ClaseUbicacion As New Ubicacion_Class
        Dim tiempo As TimeSpan


        Conjunto.IDBodega = _DatosSurtir.IDBodega
        Conjunto.IDCompania = _DatosSurtir.IDCompania
        Conjunto.IDProducto = _DatosSurtir.IDProducto
        Conjunto.IDEstadoCalidad = _DatosSurtir.IDEstadoCalidad
        Conjunto.CondicionesBusqueda.Lote = _DatosSurtir.Lote
        Conjunto.CondicionesBusqueda.IDTipoLote = _DatosSurtir.IDTipoLote
        Conjunto.IDTipoContenedor = _DatosSurtir.IDTipoContenedor
        Conjunto.UnidadXCaja = _DatosSurtir.UnidadXCaja
        Conjunto.IDUbicacion = _DatosSurtir.IDUbicacion
        Conjunto.CajaXConjunto = _DatosSurtir.CajaXConjunto

        'Parámetros de búsqueda estándar, en el caso de NO mantener condiciones archivos
        'Tomar lo mas proximo a caducar
        ClaseCriterioSurtido.IDCompania = _DatosSurtir.IDCompania
        ClaseCriterioSurtido.IDProducto = _DatosSurtir.IDProducto
        ClaseCriterioSurtido.SeleccionaProceso()
        ' When the criteria lookup reports an error, the search continues without expiry
        ' conditions.
        If ClaseCriterioSurtido.Err = False Then
            Conjunto.CondicionesBusqueda.IndicaCaducidad = ClaseCriterioSurtido.AplicaCaducidad
            Conjunto.CondicionesBusqueda.DiasCaducidad = ClaseCriterioSurtido.DiasCaducidad
            ' The cut-off date is now plus DiasCaducidad whole days, for example 30 gives a date
            ' 30 days ahead.
            tiempo = New TimeSpan(ClaseCriterioSurtido.DiasCaducidad, 0, 0, 0)
            Conjunto.CondicionesBusqueda.FechaCaducidad = Now.Add(tiempo)
        End If

        ClaseUbicacion.IDUbicacion = _DatosSurtir.IDUbicacion
        ClaseUbicacion.IDBodega = _DatosSurtir.IDBodega
        ClaseUbicacion.SeleccionaProceso()
        If ClaseUbicacion.Err = False Then
            If _DatosSurtir.SurtidoInterno = "NO" Then
                ' Movement types 2 and 3 share the same dispatch by location use.
                Select Case _DatosSurtir.IDTipoMovimiento
                    Case 2
                        If ClaseUbicacion.IDUsoUbicacion = 2 Then
                            _AsignaProductoRestosPasSurt(Conjunto)
                        Else
                            _AsignaProductoAlmGral(Conjunto)
                        End If
                    Case 3
                        If ClaseUbicacion.IDUsoUbicacion = 2 Then
                            _AsignaProductoRestosPasSurt(Conjunto)
                        Else
                            _AsignaProductoAlmGral(Conjunto)
                        End If
                End Select
            End If
        Else
            ' Only a failed location lookup sets the error here; an unsupported combination ends
            ' silently.
            _Err = True
            _ErrorStr = ClaseUbicacion.ErrorStr
        End If
        _DatosSurtir = Nothing
        Conjunto = Nothing
        ClaseCriterioSurtido = Nothing
        ClaseUbicacion = Nothing
    End Sub

#End Region

#Region "Surtir un paquete de un Multipaquete (búsqueda)"

    ''' <summary>
    ''' Loads the first row of data for the tasks packaged for the user and device into
    ''' _DatosSurtir, overwriting package number, warehouse, company, product, movement type,
    ''' quality, optional container, lot and packing, and the required and picked quantities.
    ''' Success clears the error flag; no row or a failed query sets it.
    ''' </summary>
    Private Sub _ObtieneDatosSurtidoPaquete()
        Dim DS As DataSet
        Dim Tabla As DataTable
        Dim ClaseDetalleTareaSurtido As New DetalleTareaSurtido_Class


        ClaseDetalleTareaSurtido.IDUsuario = _DatosSurtir.IDUsuario
        ClaseDetalleTareaSurtido.IDEquipo = _DatosSurtir.IDEquipo
        ClaseDetalleTareaSurtido.NumeroPaquete = _DatosSurtir.NumeroPaquete
        DS = ClaseDetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.DatosSurtidoTareasConPaqueteApartadasUsuarioEquipo)
        If ClaseDetalleTareaSurtido.Err = False Then
            Tabla = DS.Tables(0)
            If Tabla.Rows.Count > 0 Then
                _DatosSurtir.NumeroPaquete = Tabla.Rows(0)("NumeroPaquete")
                _DatosSurtir.IDBodega = Tabla.Rows(0)("IDBodega")
                _DatosSurtir.IDCompania = Tabla.Rows(0)("IDCompania")
                _DatosSurtir.IDProducto = Tabla.Rows(0)("IDProducto")
                _DatosSurtir.IDTipoMovimiento = Tabla.Rows(0)("IDTipoMovimiento")
                _DatosSurtir.IDEstadoCalidad = Tabla.Rows(0)("IDEstadoCalidad")
                _DatosSurtir.IDTipoContenedor = IIf(Tabla.Rows(0).IsNull("IDTipoContenedor"), Nothing, Tabla.Rows(0)("IDTipoContenedor"))
                _DatosSurtir.Lote = IIf(Tabla.Rows(0).IsNull("Lote"), Nothing, Tabla.Rows(0)("Lote"))
                _DatosSurtir.IDTipoLote = IIf(Tabla.Rows(0).IsNull("IDTipoLote"), Nothing, Tabla.Rows(0)("IDTipoLote"))
                _DatosSurtir.UnidadXCaja = IIf(Tabla.Rows(0).IsNull("UnidadXCaja"), Nothing, Tabla.Rows(0)("UnidadXCaja"))
                _DatosSurtir.CajaXConjunto = IIf(Tabla.Rows(0).IsNull("CajaXConjunto"), Nothing, Tabla.Rows(0)("CajaXConjunto"))
                _DatosSurtir.SurtidoInterno = Tabla.Rows(0)("SurtidoInterno")
                _DatosSurtir.AsignaExistencias = Tabla.Rows(0)("AsignaExistencias")
                _DatosSurtir.CantidadRequerida = Tabla.Rows(0)("CantidadRequerida")
                _DatosSurtir.CantidadSurtida = Tabla.Rows(0)("CantidadSurtida")
                _Err = False
            Else
                _Err = True
                _ErrorStr = "No existen los datos de surtido para el paquete"
            End If
        Else
            _Err = True
            _ErrorStr = ClaseDetalleTareaSurtido.ErrorStr
        End If
        ClaseDetalleTareaSurtido = Nothing
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Decides what the user and device are working on. A task held without a package makes
    ''' TipoPaquete "Tarea" with its IDTarea; otherwise the first packaged row fills _DatosSurtir as
    ''' in _ObtieneDatosSurtidoPaquete and TipoPaquete becomes "Paquete". It returns True in those
    ''' two cases; with neither it returns False with a message and the error flag cleared, and a
    ''' failed query returns False with the flag set.
    ''' </summary>
    Private Function _ObtienePaqueteSurtido() As Boolean
        Dim DS As DataSet
        Dim Tabla As DataTable
        Dim ClaseDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim TareasPorSurtir As Integer
        Dim Ok As Boolean = False


        ClaseDetalleTareaSurtido.IDUsuario = _DatosSurtir.IDUsuario
        ClaseDetalleTareaSurtido.IDEquipo = _DatosSurtir.IDEquipo
        DS = ClaseDetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.TareasSinPaqueteApartadasUsuarioEquipo)
        If ClaseDetalleTareaSurtido.Err = False Then
            Tabla = DS.Tables(0)
            If Tabla.Rows.Count > 0 Then
                _DatosSurtir.TipoPaquete = "Tarea"
                _DatosSurtir.IDTarea = Tabla.Rows(0)("IDTarea")
                Ok = True
            Else
                ' The packaged-task query is tried only when no unpackaged task exists, so a
                ' single held task takes precedence over a package.
                DS = ClaseDetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.DatosSurtidoTareasConPaqueteApartadasUsuarioEquipo)
                If ClaseDetalleTareaSurtido.Err = False Then
                    Tabla = DS.Tables(0)
                    If Tabla.Rows.Count > 0 Then
                        _DatosSurtir.TipoPaquete = "Paquete"
                        _DatosSurtir.NumeroPaquete = Tabla.Rows(0)("NumeroPaquete")
                        _DatosSurtir.IDBodega = Tabla.Rows(0)("IDBodega")
                        _DatosSurtir.IDCompania = Tabla.Rows(0)("IDCompania")
                        _DatosSurtir.IDProducto = Tabla.Rows(0)("IDProducto")
                        _DatosSurtir.IDTipoMovimiento = Tabla.Rows(0)("IDTipoMovimiento")
                        _DatosSurtir.IDEstadoCalidad = Tabla.Rows(0)("IDEstadoCalidad")
                        _DatosSurtir.IDTipoContenedor = IIf(Tabla.Rows(0).IsNull("IDTipoContenedor"), Nothing, Tabla.Rows(0)("IDTipoContenedor"))
                        _DatosSurtir.Lote = IIf(Tabla.Rows(0).IsNull("Lote"), Nothing, Tabla.Rows(0)("Lote"))
                        _DatosSurtir.IDTipoLote = IIf(Tabla.Rows(0).IsNull("IDTipoLote"), Nothing, Tabla.Rows(0)("IDTipoLote"))
                        _DatosSurtir.UnidadXCaja = IIf(Tabla.Rows(0).IsNull("UnidadXCaja"), Nothing, Tabla.Rows(0)("UnidadXCaja"))
                        _DatosSurtir.CajaXConjunto = IIf(Tabla.Rows(0).IsNull("CajaXConjunto"), Nothing, Tabla.Rows(0)("CajaXConjunto"))
                        _DatosSurtir.SurtidoInterno = Tabla.Rows(0)("SurtidoInterno")
                        _DatosSurtir.AsignaExistencias = Tabla.Rows(0)("AsignaExistencias")
                        _DatosSurtir.CantidadRequerida = Tabla.Rows(0)("CantidadRequerida")
                        _DatosSurtir.CantidadSurtida = Tabla.Rows(0)("CantidadSurtida")
                        Ok = True
                    Else
                        _Err = False
                        _ErrorStr = "Ya no hay tareas por apartadas por el usuario y el equipo para surtir"
                    End If
                Else
                    _Err = True
                    _ErrorStr = ClaseDetalleTareaSurtido.ErrorStr
                End If
            End If
        Else
            _Err = True
            _ErrorStr = ClaseDetalleTareaSurtido.ErrorStr
        End If
        ClaseDetalleTareaSurtido = Nothing
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
        Return Ok
    End Function

#End Region

#Region "Asigna un paquete de tareas de surtido"

#Region "Desaparta tareas en anterior anden asignado "
    ''' <summary>
    ''' Releases the tasks and task details held by the user and device, applying DesApartaTareas to
    ''' both in one transaction. The commit happens only after both updates succeed; either failure
    ''' rolls back and copies that object's error.
    ''' </summary>
    Private Sub _DesApartaTareas(ByVal IDUsuario As String, ByVal IDEquipo As Int64)
        Dim ClaseTarea As New Tarea_Class
        Dim ClaseDetalleTarea As New DetalleTareaSurtido_Class
        Dim TransaccionDB As Object


        TransaccionDB = TipoTransaccionDB("strConnSQL")
        ClaseTarea.Comando = TransaccionDB.Cmd
        ClaseTarea.IDUsuario = IDUsuario
        ClaseTarea.IDEquipo = IDEquipo
        ClaseTarea.Modifica(Tarea_Class.TipoModificacion.DesApartaTareas)
        If ClaseTarea.Err = False Then
            ClaseDetalleTarea.Comando = TransaccionDB.Cmd
            ClaseDetalleTarea.IDUsuario = IDUsuario
            ClaseDetalleTarea.IDEquipo = IDEquipo
            ClaseDetalleTarea.Modifica(LORSANIX.DetalleTareaSurtido_Class.TipoModicacion.DesApartaTareas)
            If ClaseDetalleTarea.Err = False Then
                TransaccionDB.Commit()
            Else
                TransaccionDB.Rollback()
                _Err = ClaseDetalleTarea.Err
                _ErrorStr = ClaseDetalleTarea.ErrorStr
            End If
        Else
            TransaccionDB.rollback()
            _Err = ClaseTarea.Err
            _ErrorStr = ClaseTarea.ErrorStr
        End If
        ClaseTarea = Nothing
        ClaseDetalleTarea = Nothing
    End Sub
#End Region

#Region "Conformar el PAQUETEMF"

    ''' <summary>
    ''' Groups the tasks held by the user and device with AgrupaPaqueteTareas and gives each
    ''' grouping row its own package number, counting from 1 in query order; the row's warehouse,
    ''' company, product, quality, optional container, lot and packing, AsignaExistencias,
    ''' SurtidoInterno and movement type select the tasks updated. All numbering updates commit or
    ''' roll back together; no rows means no transaction and no error.
    ''' </summary>
    Private Sub _ArmaPaquetesTareas()
        Dim DS As DataSet
        Dim Tabla As DataTable
        Dim ClaseDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim TransaccionDB As Object
        Dim Tareas, PosicionTope, Paquete As Integer
        Dim Registro As DataRow


        ClaseDetalleTareaSurtido.IDUsuario = _DatosSurtir.IDUsuario
        ClaseDetalleTareaSurtido.IDEquipo = _DatosSurtir.IDEquipo
        DS = ClaseDetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.AgrupaPaqueteTareas)
        If ClaseDetalleTareaSurtido.Err = False Then
            Tabla = DS.Tables(0)
            If Tabla.Rows.Count > 0 Then
                TransaccionDB = TipoTransaccionDB("strConnSQL")
                PosicionTope = Tabla.Rows.Count
                Tareas = 0
                Paquete = 1
                While Tareas < PosicionTope And Err = False
                    Registro = Tabla.Rows(Tareas)
                    ' One object serves the query and every update; Reinicia is called before each
                    ' row's values are set, and the command is assigned again after it.
                    ClaseDetalleTareaSurtido.Reinicia()
                    ClaseDetalleTareaSurtido.Comando = TransaccionDB.Cmd
                    ClaseDetalleTareaSurtido.IDUsuario = _DatosSurtir.IDUsuario
                    ClaseDetalleTareaSurtido.IDEquipo = _DatosSurtir.IDEquipo
                    ClaseDetalleTareaSurtido.IDBodega = Registro("IDBodega")
                    ClaseDetalleTareaSurtido.IDCompania = Registro("IDCompania")
                    ClaseDetalleTareaSurtido.IDProducto = Registro("IDProducto")
                    ClaseDetalleTareaSurtido.IDEstadoCalidad = Registro("IDEstadoCalidad")
                    ClaseDetalleTareaSurtido.IDTipoContenedor = IIf(Registro.IsNull("IDTipoContenedor"), Nothing, Registro("IDTipoContenedor"))
                    ClaseDetalleTareaSurtido.IDTipoLote = IIf(Registro.IsNull("IDTipoLote"), Nothing, Registro("IDTipoLote"))
                    ClaseDetalleTareaSurtido.Lote = IIf(Registro.IsNull("Lote"), Nothing, Registro("Lote"))
                    ClaseDetalleTareaSurtido.UnidadXCaja = IIf(Registro.IsNull("UnidadXCaja"), Nothing, Registro("UnidadXCaja"))
                    ClaseDetalleTareaSurtido.CajaXConjunto = IIf(Registro.IsNull("CajaXConjunto"), Nothing, Registro("CajaXConjunto"))
                    ClaseDetalleTareaSurtido.AsignaExistencias = Registro("AsignaExistencias")
                    ClaseDetalleTareaSurtido.SurtidoInterno = Registro("SurtidoInterno")
                    ClaseDetalleTareaSurtido.IDTipoMovimiento = Registro("IDTipoMovimiento")
                    ClaseDetalleTareaSurtido.NumeroPaquete = Paquete
                    ClaseDetalleTareaSurtido.Modifica(LORSANIX.DetalleTareaSurtido_Class.TipoModicacion.AsignaPaqueteAgrupaPaqueteTareas)
                    If ClaseDetalleTareaSurtido.Err = True Then
                        _Err = True
                        _ErrorStr = ClaseDetalleTareaSurtido.ErrorStr
                    End If
                    Tareas = Tareas + 1
                    Paquete = Paquete + 1
                End While
                If Not _Err Then
                    TransaccionDB.Commit()
                Else
                    TransaccionDB.RollBack()
                End If
            End If
        Else
            _Err = ClaseDetalleTareaSurtido.Err
            _ErrorStr = ClaseDetalleTareaSurtido.ErrorStr
        End If
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
        ClaseDetalleTareaSurtido = Nothing
    End Sub

#End Region

#Region "Apartamos el paquete de tareas por el usuario y el equipo"

    ''' <summary>
    ''' Walks the candidate tasks in order until one can be claimed, each attempt in its own
    ''' transaction. A task is claimed only when, after ApartaTarea and a reload, it has no user,
    ''' device 0 and state 4 or 6; task and detail then get state 5 with this user and device. The
    ''' claimed objects come back through Tarea and DetalleTareaSurtido, which stay untouched when
    ''' nothing is claimed. A task held by someone else has its transaction committed and the next
    ''' row is tried, while any read or update failure sets the error and stops the walk.
    ''' </summary>
    Private Sub _ApartaPrimeraTarea(ByVal _TablaDatos As DataTable, ByRef Tarea As Tarea_Class, ByRef DetalleTareaSurtido As DetalleTareaSurtido_Class)
        Dim ClaseTarea As New Tarea_Class
        Dim TransaccionDB As Object
        Dim ClaseDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim Registro As DataRow
        Dim Posicion As Integer = 0
        Dim Registros As Integer = _TablaDatos.Rows.Count
        Dim Ok As Boolean = False


        While Posicion < Registros And Ok = False And Err = False
            Registro = _TablaDatos.Rows(Posicion)
            ' A new transaction per row means each attempt is settled before the next row is
            ' tried; every branch below ends it with Commit or RollBack.
            TransaccionDB = TipoTransaccionDB("strConnSQL")
            ClaseTarea.IDTarea = Registro("IDTarea")
            ClaseTarea.Comando = TransaccionDB.Cmd
            ' ApartaTarea is applied before the reload and the ownership check, and that change is
            ' committed even when the task turns out to belong to someone else.
            ClaseTarea.Modifica(Tarea_Class.TipoModificacion.ApartaTarea)
            If ClaseTarea.Err = False Then
                ClaseTarea.SeleccionaProceso()
                If ClaseTarea.Err = False Then
                    ' The check uses the values just reloaded, not those from _TablaDatos.
                    If ClaseTarea.IDUsuario = Nothing And ClaseTarea.IDEquipo = 0 _
                            And (ClaseTarea.IDEstadoTarea = 4 Or ClaseTarea.IDEstadoTarea = 6) Then
                        ClaseDetalleTareaSurtido.IDTarea = Registro("IDTarea")
                        ClaseDetalleTareaSurtido.Comando = TransaccionDB.Cmd
                        ClaseDetalleTareaSurtido.SeleccionaProceso()
                        If ClaseDetalleTareaSurtido.Err = False Then
                            ClaseTarea.IDEstadoTarea = 5
                            ClaseTarea.IDUsuario = _DatosSurtir.IDUsuario
                            ClaseTarea.IDEquipo = _DatosSurtir.IDEquipo
                            ClaseTarea.Modifica()
                            If ClaseTarea.Err = False Then
                                ClaseDetalleTareaSurtido.IDEstadoTarea = 5
                                ClaseDetalleTareaSurtido.IDUsuario = _DatosSurtir.IDUsuario
                                ClaseDetalleTareaSurtido.IDEquipo = _DatosSurtir.IDEquipo
                                ClaseDetalleTareaSurtido.Modifica()
                                If ClaseDetalleTareaSurtido.Err = False Then
                                    TransaccionDB.Commit()
                                    Ok = True
                                    DetalleTareaSurtido = ClaseDetalleTareaSurtido 'Si se apartó la tarea, se retorna una instancia del objeto DetalleTareaSurtido
                                    Tarea = ClaseTarea 'Si se apartó la tarea, se retorna una instancia del objeto Tarea
                                Else
                                    TransaccionDB.RollBack()
                                    _Err = True
                                    _ErrorStr = ClaseDetalleTareaSurtido.ErrorStr
                                End If
                            Else
                                TransaccionDB.RollBack()
                                _Err = True
                                _ErrorStr = ClaseTarea.ErrorStr
                            End If
                        Else
                            TransaccionDB.Commit()
                            _Err = True
                            _ErrorStr = ClaseDetalleTareaSurtido.ErrorStr
                        End If
                    Else
                        'La tarea ya fue apartada por otro usuario
                        TransaccionDB.Commit()
                    End If
                Else
                    TransaccionDB.Commit()
                    _Err = True
                    _ErrorStr = ClaseTarea.ErrorStr
                End If
            Else
                TransaccionDB.Commit()
                _Err = True
                _ErrorStr = ClaseTarea.ErrorStr
            End If
            Posicion = Posicion + 1
        End While
        ClaseTarea = Nothing
        ClaseDetalleTareaSurtido = Nothing
        TransaccionDB = Nothing
    End Sub

    ''' <summary>
    ''' Applies the same claim as one attempt of _ApartaPrimeraTarea to a single row: task and
    ''' detail get state 5 with this user and device when the reloaded task has no user, device 0
    ''' and state 4 or 6. A task held by someone else is left alone without error, while read or
    ''' update failures set the error.
    ''' </summary>
    Private Sub _ApartaTarea(ByVal _Registro As DataRow)
        Dim ClaseTarea As New Tarea_Class
        Dim TransaccionDB As Object
        Dim ClaseDetalleTareaSurtido As New DetalleTareaSurtido_Class

        TransaccionDB = TipoTransaccionDB("strConnSQL")
        ClaseTarea.IDTarea = _Registro("IDTarea")
        ClaseTarea.Comando = TransaccionDB.Cmd
        ClaseTarea.Modifica(Tarea_Class.TipoModificacion.ApartaTarea)
        If ClaseTarea.Err = False Then
            ClaseTarea.SeleccionaProceso()
            If ClaseTarea.Err = False Then
                If ClaseTarea.IDUsuario = Nothing And ClaseTarea.IDEquipo = 0 _
                        And (ClaseTarea.IDEstadoTarea = 4 Or ClaseTarea.IDEstadoTarea = 6) Then
                    ClaseDetalleTareaSurtido.IDTarea = _Registro("IDTarea")
                    ClaseDetalleTareaSurtido.Comando = TransaccionDB.Cmd
                    ClaseDetalleTareaSurtido.SeleccionaProceso()
                    If ClaseDetalleTareaSurtido.Err = False Then
                        ClaseTarea.IDEstadoTarea = 5
                        ClaseTarea.IDUsuario = _DatosSurtir.IDUsuario
                        ClaseTarea.IDEquipo = _DatosSurtir.IDEquipo
                        ClaseTarea.Modifica()
                        If ClaseTarea.Err = False Then
                            ClaseDetalleTareaSurtido.IDEstadoTarea = 5
                            ClaseDetalleTareaSurtido.IDUsuario = _DatosSurtir.IDUsuario
                            ClaseDetalleTareaSurtido.IDEquipo = _DatosSurtir.IDEquipo
                            ClaseDetalleTareaSurtido.Modifica()
                            If ClaseDetalleTareaSurtido.Err = False Then
                                TransaccionDB.Commit()
                            Else
                                TransaccionDB.RollBack()
                                _Err = True
                                _ErrorStr = ClaseDetalleTareaSurtido.ErrorStr
                            End If

                        Else
                            TransaccionDB.RollBack()
                            _Err = True
                            _ErrorStr = ClaseTarea.ErrorStr
                        End If
                    Else
                        TransaccionDB.Commit()
                        _Err = True
                        _ErrorStr = ClaseDetalleTareaSurtido.ErrorStr
                    End If
                Else
                    TransaccionDB.Commit()
                End If
            Else
                TransaccionDB.Commit()
                _Err = True
                _ErrorStr = ClaseTarea.ErrorStr
            End If
        Else
            TransaccionDB.Commit()
            _Err = True
            _ErrorStr = ClaseTarea.ErrorStr
        End If
        ClaseTarea = Nothing
        ClaseDetalleTareaSurtido = Nothing
        TransaccionDB = Nothing
    End Sub

    ''' <summary>
    ''' Claims the first available task, copies its company, product and origin location into
    ''' _DatosSurtir, then tries to claim every other candidate row at that location for the same
    ''' company and product. _Tarea comes back Nothing when no task could be claimed, which is the
    ''' signal _AsignaTareasASurtir tests.
    ''' </summary>
    Private Sub _ApartaTareas(ByRef _Tarea As Tarea_Class, ByVal _TablaDatos As DataTable)
        Dim Registro As DataRow
        Dim Registros As Integer
        Dim Posicion As Integer
        Dim TransaccionDB As Object
        Dim FiltroTareas As String
        Dim ArregloDatosFiltrados() As DataRow
        Dim PosicionTope As Integer
        Dim Registro2 As DataRow
        Dim DetalleTareaSurtido As DetalleTareaSurtido_Class


        _ApartaPrimeraTarea(_TablaDatos, _Tarea, DetalleTareaSurtido)
        If Not _Tarea Is Nothing Then
            _DatosSurtir.IDCompania = DetalleTareaSurtido.IDCompania.ToString
            _DatosSurtir.IDProducto = DetalleTareaSurtido.IDProducto
            _DatosSurtir.IDUbicacion = DetalleTareaSurtido.IDUbicacionOrigen
            If _Err = False Then
                'Apartamos tareas de la misma ubicacion, producto, compañia, sin necesidad de repetir las validaciones ya señaladas
                FiltroTareas = "  IDTarea <> '" & DetalleTareaSurtido.IDTarea & "'"
                FiltroTareas &= " AND IDUbicacionOrigen = " & DetalleTareaSurtido.IDUbicacionOrigen.ToString
                FiltroTareas &= " AND IDCompania = " & DetalleTareaSurtido.IDCompania.ToString
                FiltroTareas &= " AND IDProducto = '" & DetalleTareaSurtido.IDProducto & "'"
                ' The filter keeps rows with the claimed task's origin location, company and
                ' product except that task itself, e.g. IDTarea <> 'T1' AND IDUbicacionOrigen = 15
                ' AND IDCompania = 2 AND IDProducto = 'P9', with the values written into the
                ' expression as they are.
                ArregloDatosFiltrados = _TablaDatos.Select(FiltroTareas)
                PosicionTope = ArregloDatosFiltrados.GetLength(0)
                If PosicionTope > 0 Then
                    Posicion = 0
                    While Posicion < PosicionTope And Err = False
                        Registro2 = ArregloDatosFiltrados(Posicion)
                        'Aparte de apartar la tarea, apartamos la sec de la carga a surtir
                        _ApartaTarea(Registro2)
                        Posicion = Posicion + 1
                    End While
                End If
            End If
        Else
            _Err = True
            ' The message appends whatever ErrorStr holds, such as the failure text left by
            ' _ApartaPrimeraTarea.
            _ErrorStr = "Por el momento no hay tareas listas para surtir. " & ErrorStr
        End If
        DetalleTareaSurtido = Nothing
    End Sub


    ''' <summary>
    ''' Finds tasks in states 4 or 6 for the warehouse, user, device and station, claims a group of
    ''' them and numbers their packages. With a previous pick location, the search runs first in
    ''' mode UbicacionSIProductoNO with that location and product, then in mode UbicacionNO; without
    ''' one it runs with no mode. When rows are found, _ApartaTareas claims tasks and, if one was
    ''' claimed, _ArmaPaquetesTareas numbers the packages. Ok is already True by then, so the result
    ''' only says candidates were found; a failed claim shows in the error state.
    ''' </summary>
    Private Function _AsignaTareasASurtir() As Boolean
        Dim ClaseTarea As New Tarea_Class
        Dim DS As DataSet
        Dim Tabla As DataTable
        Dim TareasPorSurtir As Integer
        Dim Ok As Boolean = False
        Dim Paquete As Int64
        Dim ClasePasilloSurtido As New PasilloSurtido_Class
        Dim UbicacionAnterior As Boolean = False


        ClasePasilloSurtido.IDBodega = _DatosSurtir.IDBodega
        ' The highest priority among the warehouse's aisles is the base for the MaxPrioridad
        ' passed to the task query.
        Paquete = ClasePasilloSurtido.CuentaPorCondicion(LORSANIX.PasilloSurtido_Class.OpcionCuenta.MaxPrioridad)
        Paquete = Paquete + 50000 'Para colocar las del surtidoconsolidado con prioridad por encima de cualquier otra tarea
        ClaseTarea.IDBodega = _DatosSurtir.IDBodega
        ClaseTarea.IDUsuario = _DatosSurtir.IDUsuario
        ClaseTarea.IDEquipo = _DatosSurtir.IDEquipo
        ClaseTarea.IDEstacion = _DatosSurtir.IDEstacion
        ClaseTarea.LstEstadosTarea = " IN (4,6)"
        ClaseTarea.MaxPrioridad = Paquete
        If Not _DatosSurtir.IDUbicacionSurtidoAnterior = Nothing Then
            'Detectar si lo ocurre en la ubicación (en consolidados)
            ClaseTarea.TipoConsultaSurtidoCons = "UbicacionSIProductoNO"
            ClaseTarea.IDUbicacion = _DatosSurtir.IDUbicacionSurtidoAnterior
            ClaseTarea.IDProducto = _DatosSurtir.IDProductoSurtidoAnterior
            DS = ClaseTarea.Selecciona(Tarea_Class.TipoConsulta.SurtidoConsXProcesarUsuario)
            If ClaseTarea.Err = False Then
                Tabla = DS.Tables(0)
                If Tabla.Rows.Count > 0 Then
                    Ok = True
                End If
            End If
            If Ok = False Then
                ' The fallback keeps IDProducto from the first attempt and changes only the mode.
                ClaseTarea.TipoConsultaSurtidoCons = "UbicacionNO"
                ClaseTarea.IDUbicacion = _DatosSurtir.IDUbicacionSurtidoAnterior
                DS = ClaseTarea.Selecciona(Tarea_Class.TipoConsulta.SurtidoConsXProcesarUsuario)
                If ClaseTarea.Err = False Then
                    Tabla = DS.Tables(0)
                    If Tabla.Rows.Count > 0 Then
                        Ok = True
                    End If
                End If
            End If
        Else
            ClaseTarea.TipoConsultaSurtidoCons = Nothing
            DS = ClaseTarea.Selecciona(Tarea_Class.TipoConsulta.SurtidoConsXProcesarUsuario)
            If ClaseTarea.Err = False Then
                Tabla = DS.Tables(0)
                If Tabla.Rows.Count > 0 Then
                    Ok = True
                End If
            End If
        End If
        If Ok = True Then
            ' ClaseTarea is set to Nothing so that a non-Nothing value after _ApartaTareas means a
            ' task was claimed; the table from the successful query is what gets passed.
            ClaseTarea = Nothing
            _ApartaTareas(ClaseTarea, Tabla)
            If Not ClaseTarea Is Nothing Then
                _ArmaPaquetesTareas()
                Ok = True
            End If
        Else
            ' Here ClaseTarea is still the query object, so its error, if any, is reported;
            ' otherwise the no-tasks message is set together with the error flag.
            If ClaseTarea.Err = True Then
                _Err = True
                _ErrorStr = ClaseTarea.ErrorStr
            Else
                _Err = True
                _ErrorStr = "Por el momento no hay tareas listas para surtir"
            End If
        End If
        ClaseTarea = Nothing
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
        Return Ok
    End Function

#End Region

#End Region

#Region "Acceso a los metodos de la clase"


    ''' <summary>
    ''' The public methods below forward to the private workers; those whose worker takes no
    ''' parameters first store DatosSurtir in _DatosSurtir.
    ''' </summary>
    Public Sub UbicaEnAnden(ByVal IDUsuario As String, ByVal NumeroSubPaquete As String, ByVal EtiquetaMaestra As String, ByVal IDRol As Integer)
        _UbicaEnAnden(IDUsuario, NumeroSubPaquete, EtiquetaMaestra, IDRol)
    End Sub

    Public Function ObtieneEtiquetaDeSecuenciaCargaEmbarque(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As Int64, ByVal SecuenciaCarga As Int64) As String
        Return _ObtieneEtiquetaDeSecuenciaCargaEmbarque(IDEmbarque, IDDetalleEmbarque, SecuenciaCarga)
    End Function

    Public Sub CreaSubpaquetesParaEntregar(ByVal IDUsuario As String)
        _CreaSubpaquetesParaEntregar(IDUsuario)
    End Sub
    Public Sub AsignaSubPaqueteUnico(ByVal IDUsuario As String)
        _AsignaSubPaqueteUnico(IDUsuario)
    End Sub

    ''' <summary>
    ''' The argument is forwarded directly; _ApartaRegistrosParaUbicar reads only its parameter, so
    ''' _DatosSurtir is not set.
    ''' </summary>
    Public Sub ApartaRegistrosParaUbicar(ByVal DatosSurtir As DatosSurtir_Class)
        _ApartaRegistrosParaUbicar(DatosSurtir)
    End Sub

    Public Sub DesapartaRegistrosPorProcesar(ByVal DatosSurtir As DatosSurtir_Class)
        _DesapartaRegistrosPorProcesar(DatosSurtir)
    End Sub
    Public Sub DesapartaRegistrosPorProcesaroUbicar(ByVal DatosSurtir As DatosSurtir_Class)
        _DesapartaRegistrosPorProcesaroUbicar(DatosSurtir)
    End Sub

    Public Function ObtieneDatosProductoPorProcesar(ByVal DatosSurtir As DatosSurtir_Class, ByRef DatosSurtido As DatosSurtido_Class) As Boolean
        Return _ObtieneDatosProductoPorProcesar(DatosSurtir, DatosSurtido)
    End Function

    ''' <summary>
    ''' DatosSurtir is stored because both _ApartaProductoEnUbicacionParaProceso and
    ''' _ArmaPaquetesParaUbicar read the field.
    ''' </summary>
    Public Sub ApartaProductoEnUbicacionParaProceso(ByVal DatosSurtir As DatosSurtir_Class)
        _DatosSurtir = DatosSurtir
        _ApartaProductoEnUbicacionParaProceso()
    End Sub

    Public Function ValidaEtiquetaMtraParaUbicar(ByVal IDBodega As Int64,
                                               ByVal EtiquetaMaestra As String,
                                               ByVal IDUsuario As String) As Boolean
        Return _ValidaEtiquetaMtraParaUbicar(IDBodega,
                                                EtiquetaMaestra,
                                                IDUsuario)
    End Function

    Public Function ValidaUbicacionStaging(ByVal IDBodega As Int64,
                                           ByVal IDUbicacion As Int64,
                                           ByVal IDUsuario As String) As Boolean
        Return _ValidaUbicacionStaging(IDBodega,
                                       IDUbicacion,
                                       IDUsuario)
    End Function

    Public Sub LiberaSecuenciasSurtido()
        _LiberaSecuenciasSurtido()
    End Sub

    Public Sub UbicaSurtidoEnAreaStaging(ByVal DatosSurtir As DatosSurtir_Class)
        _DatosSurtir = DatosSurtir
        _UbicaSurtidoEnAreaStaging()
    End Sub

    ''' <summary>
    ''' _RegistraSurtido and the _DesApartaTareasDePaquete call that follows it both read
    ''' _DatosSurtir, so it is set before the call.
    ''' </summary>
    Public Sub RegistraSurtido(ByVal DatosSurtir As DatosSurtir_Class)
        _DatosSurtir = DatosSurtir
        _RegistraSurtido()
    End Sub
    ''' <summary>
    ''' Declared without As, so the Boolean from _ValidaConjuntoSurtido is returned as Object;
    ''' _DatosSurtir is set here and cleared by the worker.
    ''' </summary>
    Public Function ValidaConjuntoSurtido(ByVal DatosSurtir As DatosSurtir_Class, ByVal IDConjunto As String)
        _DatosSurtir = DatosSurtir
        Return _ValidaConjuntoSurtido(IDConjunto)
    End Function
    Public Sub LiberaPaqueteParaReproceso(ByVal DatosSurtir As DatosSurtir_Class)
        _DatosSurtir = DatosSurtir
        _LiberaPaqueteParaReproceso()
    End Sub
    ''' <summary>
    ''' DatosSurtido has to be assigned before this call because the worker writes into
    ''' _DatosSurtido without creating it; _DatosSurtir is cleared afterwards.
    ''' </summary>
    Public Sub AsignaProductoSurtido(ByVal DatosSurtir As DatosSurtir_Class)
        _DatosSurtir = DatosSurtir
        _AsignaProductoSurtido()
    End Sub

    Public Sub ObtieneDatosSurtidoPaquete(ByVal DatosSurtir As DatosSurtir_Class)
        _DatosSurtir = DatosSurtir
        _ObtieneDatosSurtidoPaquete()
    End Sub

    ''' <summary>
    ''' TipoPaquete and IDTarea written by the worker land on the object passed in, which
    ''' _LiberaPaqueteParaReproceso reads.
    ''' </summary>
    Public Function ObtienePaqueteSurtido(ByVal DatosSurtir As DatosSurtir_Class) As Boolean
        _DatosSurtir = DatosSurtir
        Return _ObtienePaqueteSurtido()
    End Function

    Public Sub DesApartaTareas(ByVal IDUsuario As String, ByVal IDEquipo As Int64)
        _DesApartaTareas(IDUsuario, IDEquipo)
    End Sub
    ''' <summary>
    ''' The claimed task's company, product and origin location are written back to the DatosSurtir
    ''' passed in.
    ''' </summary>
    Public Function AsignaTareasASurtir(ByVal DatosSurtir As DatosSurtir_Class) As Boolean
        _DatosSurtir = DatosSurtir
        Return _AsignaTareasASurtir()
    End Function
#End Region

End Class
