' Runs warehouse picking (surtido) work by delegating each operation to a short-lived helper
' object and recording any failure in the inherited _Err and _ErrorStr instead of throwing. Most
' public methods forward to a private underscore twin. That twin creates a fresh SurteTarea_Class,
' or another domain object, fills it from its arguments and from this object's properties, makes
' one call, and copies the helper's Err and ErrorStr back. Batch routines load pending rows into a
' DataSet, walk them in order, and act on each row, in several cases stopping at the first
' failure. Many methods only ever set _Err to True, while a few copy a helper's Err back on every
' call, so callers should check Err right after each call.
Imports LORSANIX.General_Module

''' <summary>
''' The properties below carry context into the helpers this class creates. Task and product
''' assignment read them, the task-processing methods read and replace Tarea, and the pick methods
''' write DatosSurtido.
''' </summary>
Public Class ColaTarea_Class
    Inherits ErrorGenerica_Class

    '  Propiedades heredadas de ErrorGenerica_Class
    '	_Err As Boolean:    Variable para identificar si hubo un error en la ejecución del proceso
    '	_ErrorStr As String:    Variable para alojar el mensaje de error que señala _Err 

    '  Propiedades de la clase ColaTarea_Class

    Private _IDEstacion As Int32
    Private _SecuenciaCarga As Int32
    ''' <summary>
    ''' Starts as an empty Tarea_Class. The batch loops replace it with a new object for each row
    ''' and set it to Nothing afterwards, so after a batch run Tarea is Nothing until it is assigned
    ''' again.
    ''' </summary>
    Private _Tarea As New Tarea_Class
    ''' <summary>
    ''' Stays Nothing until _RegistraSurtido, _RegistraSurtidoConPeso or _AsignaProductoSurtido
    ''' succeeds. It then holds the DatosSurtido the helper exposed.
    ''' </summary>
    Private _DatosSurtido As Global.LORSANIX.DatosSurtido_Class
    Private _sIDConjunto As String
    Private _PrioridadPasilloSurtido As Long


    ''' <summary>
    ''' Read by _AsignaProductoSurtido and by both _AsignaTareaSurtido overloads, which push it into
    ''' the helper, so set it before asking for an assignment.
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
    ''' Read by both _AsignaTareaSurtido overloads. _ValidaEtiquetaMaestra has a parameter with the
    ''' same name as the field, so inside that function the parameter is used instead.
    ''' </summary>
    Public Property SecuenciaCarga() As Int32
        Get
            Return _SecuenciaCarga
        End Get
        Set(ByVal Value As Int32)
            _SecuenciaCarga = Value
        End Set
    End Property

    ''' <summary>
    ''' This is the task that _ProcesaTarea loads and dispatches. _CancelaTareaSurtido and
    ''' _ProcesaTareaSurtido pass this same object to their helper, so it must be loaded before they
    ''' run.
    ''' </summary>
    Public Property Tarea() As Global.LORSANIX.Tarea_Class
        Get
            Return _Tarea
        End Get
        Set(ByVal Value As Global.LORSANIX.Tarea_Class)
            _Tarea = Value
        End Set
    End Property

    ''' <summary>
    ''' Written only after a successful pick registration or product assignment. A failed call
    ''' leaves the previous value in place.
    ''' </summary>
    Public Property DatosSurtido() As DatosSurtido_Class
        Get
            Return _DatosSurtido
        End Get
        Set(ByVal Value As DatosSurtido_Class)
            _DatosSurtido = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only by _AsignaProductoSurtido, which passes it to the helper as the set to assign
    ''' products for.
    ''' </summary>
    Public Property sIDConjunto() As String
        Get
            Return _sIDConjunto
        End Get
        Set(ByVal Value As String)
            _sIDConjunto = Value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is a Long, the same type as Int64. Both _AsignaTareaSurtido overloads copy
    ''' it into the helper.
    ''' </summary>
    Public Property PrioridadPasilloSurtido() As Int64
        Get
            Return _PrioridadPasilloSurtido
        End Get
        Set(ByVal Value As Int64)
            _PrioridadPasilloSurtido = Value
        End Set
    End Property

    ''' <summary>
    ''' The parameter is untyped, so rollback, Err and ErrorStr are resolved at run time; this
    ''' relies on late binding being allowed in this project. Any exception from rollback is
    ''' discarded, but the Finally block still reads the transaction's own error flag.
    ''' </summary>
    Private Sub Rollback(ByVal TransaccionDB)
        Try
            TransaccionDB.rollback()
        Catch e As Exception
            '  En caso de que la transacción ya haya terminado. No es necesario manejar el error.
        Finally
            ' Uses += rather than =, so text already in _ErrorStr, for example from a failed
            ' commit in Procesa, is kept in front of the transaction's message.
            If TransaccionDB.Err Then
                _Err = True
                _ErrorStr += TransaccionDB.ErrorStr
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Commits the late-bound transaction and returns True only when the transaction reports no
    ''' error afterwards. When Err is set, whether or not commit threw, it falls back to Rollback
    ''' and returns False.
    ''' </summary>
    Private Function Procesa(ByVal TransaccionDB) As Boolean
        Dim blnRet

        blnRet = False

        Try
            ' Example: if commit throws and the transaction marks Err, the Catch appends its
            ' ErrorStr, the Finally calls Rollback (which appends again if Err is still set), and
            ' the function returns False.
            TransaccionDB.commit()
        Catch e As Exception
            _Err = True
            _ErrorStr += TransaccionDB.ErrorStr
        Finally
            ' The decision rests on the transaction's own Err flag, not on whether commit threw. A
            ' commit that records an error without throwing therefore still leads to a rollback
            ' and a False result.
            If TransaccionDB.Err Then
                Me.Rollback(TransaccionDB)
            Else
                blnRet = True
            End If
        End Try

        Procesa = blnRet
    End Function

    ''' <summary>
    ''' Assigns stock to every output document that the AsignaExistencias query returns, after
    ''' setting AsignaExistenciaAutomatico to SI on the query object. It uses a new
    ''' AsignaExistencia_Class per document and stops the walk at the first document that fails.
    ''' </summary>
    Private Sub _AsignaExistenciasAutomatico()

        '---------------------------------------------------
        '  Selecciona las salidas que deben asignar existencias de manera automática.
        '----------------------------------------------------
        Dim DS As DataSet
        Dim DT As DataTable
        Dim i As Integer, X As Integer
        Dim DR As DataRow

        '  3. Variable de proceso
        Dim Documentos As New Global.LORSANIX.DocumentoSalida_Class()
        Dim AsignaExistencias As Global.LORSANIX.AsignaExistencia_Class
        Dim Continua As Boolean = True

        '  Código de proceso

        Documentos.AsignaExistenciaAutomatico = "SI"
        ' The only input given to the query object before Selecciona is the property set just
        ' above. DS is read only when Documentos.Err is False.
        DS = Documentos.Selecciona(DocumentoSalida_Class.TipoConsulta.AsignaExistencias)

        If Not Documentos.Err Then

            DT = DS.Tables(0)

            If DT.Rows.Count > 0 Then

                X = DT.Rows.Count
                i = 0

                ' The loop ends after the last row or as soon as Continua turns False. Example:
                ' with 5 rows and a failure on the third (i = 2), rows 0, 1 and 2 are tried, and
                ' rows 3 and 4 are left for a later run.
                While i < X And Continua

                    DR = DT.Rows(i)

                    '  Asigna las existencias del documento
                    AsignaExistencias = New Global.LORSANIX.AsignaExistencia_Class
                    With AsignaExistencias
                        ' Only the IDDocumentoSalida column of the row is used. The assignment
                        ' itself happens inside AsignaDocumento on this new instance.
                        .IDDocumentoSalida = DR("IDDocumentoSalida")
                        .AsignaDocumento()

                        If .Err Then
                            Continua = False
                            _Err = True
                            ' Replaces rather than appends, so the message of the failing document
                            ' overwrites any earlier text in _ErrorStr.
                            _ErrorStr = .ErrorStr
                        End If
                    End With

                    i += 1
                End While

            End If
        Else
            _Err = True
            _ErrorStr = Documentos.ErrorStr
        End If

        ' DT is set to Nothing before the dispose block, so the DataTable check further down finds
        ' Nothing and only DS.Dispose actually runs here.
        DT = Nothing
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
        Documentos = Nothing

    End Sub

    ''' <summary>
    ''' Builds a shipment for one output document. It loads the document and its picking
    ''' configuration for warehouse, company and output type, then creates a shipment, creates
    ''' detail 1 under it, attaches the document to that detail, and, when LiberaEmbarqueAutomatico
    ''' is SI, takes a free dock and releases the shipment there. The same TransaccionDB variable
    ''' goes to every step and is finally handed to Procesa or Rollback. The return value is the
    ''' Continua flag that chose between the two.
    ''' </summary>
    Private Function _ArmaYLiberaEmbarqueConDocumento(ByVal IDDocumentoSalida As String) As Boolean

        Dim Documento As New Global.LORSANIX.DocumentoSalida_Class()
        Dim Configuracion As New Global.LORSANIX.ConfiguracionSurtido_Class()
        Dim Anden As New Global.LORSANIX.Anden_Class()
        Dim EmbarqueSalida As Global.LORSANIX.Salida_Class
        Dim iIDTipoEmbarque As Int32
        Dim sIDEmbarque As String
        Dim iIDDetalleEmbarque As Int64
        Dim strAfirmativo As String = "SI"
        Dim strDefault As String
        Dim strNegativo As String
        Dim TransaccionDB

        Dim Continua As Boolean = False

        Documento.IDDocumentoSalida = IDDocumentoSalida
        ' Document and configuration are loaded before any shipment call, because their warehouse,
        ' company and output type select the configuration, and the configuration supplies
        ' CierraEmbarqueAutomatico and LiberaEmbarqueAutomatico.
        Documento.SeleccionaProceso()
        If Not Documento.Err Then

            Configuracion.IDBodega = Documento.IDBodega
            Configuracion.IDCompania = Documento.IDCompania
            Configuracion.IDTipoSalida = Documento.IDTipoSalida
            Configuracion.SeleccionaProceso()

            If Not Configuracion.Err Then

                ' Fixed values for every automatic shipment: detail id 1, shipment type id 3, and
                ' SI/NO strings passed as flag arguments. strDefault is changed to NO before the
                ' detail step and keeps that value for the later steps.
                iIDDetalleEmbarque = 1
                iIDTipoEmbarque = 3
                strDefault = "SI"
                strNegativo = "NO"

                '  Crea embarque
                EmbarqueSalida = New Global.LORSANIX.Salida_Class(Salida_Class.TipoConstructor.Embarque)
                ' sIDEmbarque has no value yet. The same variable is then passed unchanged to the
                ' detail, assignment and release calls.
                EmbarqueSalida.CreaEmbarque(Documento.IDBodega, _
                   Documento.IDCompania, _
                   iIDTipoEmbarque, _
                   strDefault, _
                   strNegativo, _
                   TransaccionDB, _
                   sIDEmbarque, _
                   Nothing, Nothing, Nothing, Nothing, Nothing)

                ' If creating the shipment fails, only the error is stored. Neither Procesa nor
                ' Rollback is called on this path.
                If Not EmbarqueSalida.Err Then

                    '  Crea detalle de embarque
                    strDefault = "NO"
                    EmbarqueSalida = Nothing
                    ' Each step gets its own Salida_Class, built with the TipoConstructor value
                    ' matching the operation it will call, and the previous instance is released
                    ' first.
                    EmbarqueSalida = New Global.LORSANIX.Salida_Class(Salida_Class.TipoConstructor.DetalleEmbarque)
                    EmbarqueSalida.CreaDetalleEmbarque(sIDEmbarque, _
                            iIDTipoEmbarque, _
                            iIDDetalleEmbarque, _
                            Documento.IDBodega, _
                            Documento.IDCompania, _
                            strDefault, _
                            strNegativo, _
                            TransaccionDB, _
                            0, 1, 0, 0, 0, 0, Nothing, Nothing, "NO", _
                            Configuracion.CierraEmbarqueAutomatico, _
                            Nothing, Nothing, Nothing)

                    If Not EmbarqueSalida.Err Then

                        '  Asigna documento a detalle de embarque
                        EmbarqueSalida = Nothing
                        EmbarqueSalida = New Global.LORSANIX.Salida_Class(Salida_Class.TipoConstructor.AsignaEmbarque)
                        ' strAfirmativo (SI) is passed only to AsignaEmbarque. The other steps
                        ' receive strDefault and strNegativo.
                        EmbarqueSalida.AsignaEmbarque(IDDocumentoSalida, _
                                   Documento.IDCompania, _
                                   sIDEmbarque, _
                                   iIDDetalleEmbarque, _
                                   strAfirmativo, _
                                   strDefault, _
                                   strNegativo, _
                                   TransaccionDB)
                        If Not EmbarqueSalida.Err Then

                            ' When release is not configured, the document stays attached to an
                            ' unreleased shipment, and the transaction is still handed to Procesa
                            ' because the assignment step succeeded.
                            If Configuracion.LiberaEmbarqueAutomatico = "SI" Then

                                '  Ubica embarque en Andén
                                If Anden.ObtenAndenLibre(Documento.IDBodega, _
                                      4) Then
                                    '  Libera el embarque en proceso
                                    EmbarqueSalida = Nothing
                                    ' ObtenAndenLibre was called with the warehouse and the fixed
                                    ' value 4. On success Anden.IDAnden becomes the dock passed to
                                    ' LiberaEmbarque.
                                    EmbarqueSalida = New Global.LORSANIX.Salida_Class(Salida_Class.TipoConstructor.LiberaEmbarque)
                                    EmbarqueSalida.LiberaEmbarque(sIDEmbarque, _
                                            iIDDetalleEmbarque, _
                                            Documento.IDBodega, _
                                            Anden.IDAnden, _
                                            strDefault, _
                                            strNegativo, _
                                            TransaccionDB, _
                                            0, 0)
                                    If EmbarqueSalida.Err Then
                                        _Err = True
                                        _ErrorStr = EmbarqueSalida.ErrorStr
                                    End If
                                Else
                                    _Err = True
                                    _ErrorStr = Anden.ErrorStr
                                End If
                            End If

                            ' This checks the most recently created Salida_Class: the
                            ' LiberaEmbarque instance when release ran, otherwise the
                            ' AsignaEmbarque instance. The commit decision follows that object's
                            ' Err.
                            If Not EmbarqueSalida.Err Then
                                Continua = True
                            End If

                        Else
                            _Err = True
                            _ErrorStr = EmbarqueSalida.ErrorStr
                        End If
                    Else
                        _Err = True
                        _ErrorStr = EmbarqueSalida.ErrorStr
                    End If

                    ' Procesa's Boolean result is not used here. A failed commit shows only
                    ' through _Err and _ErrorStr, not through the return value.
                    If Continua Then
                        Procesa(TransaccionDB)
                    Else
                        Rollback(TransaccionDB)
                    End If

                Else
                    _Err = True
                    _ErrorStr = EmbarqueSalida.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = Configuracion.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = Documento.ErrorStr
        End If

        ' Cleanup runs on every path. Continua is still False for any failure before the
        ' assignment step succeeds, so the return value is False there.
        Documento = Nothing
        Configuracion = Nothing
        Anden = Nothing
        EmbarqueSalida = Nothing

        Return Continua

    End Function

    ''' <summary>
    ''' Finds documents pending shipment (query PorEmbarcar, with ArmaEmbarqueAutomatico set to SI)
    ''' and builds each one's shipment through _ArmaYLiberaEmbarqueConDocumento. Each document gets
    ''' its own Procesa or Rollback call, and the walk stops at the first document that returns
    ''' False.
    ''' </summary>
    Private Sub _ArmaYLiberaEmbarquesAutomatico()

        '---------------------------------------------------
        '  Selecciona las documentos por embarcar que deben armarse y liberarse de manera automática.
        '----------------------------------------------------
        Dim DS As DataSet
        Dim DT As DataTable
        Dim i As Integer, X As Integer
        Dim DR As DataRow

        '  3. Variable de proceso
        Dim Documentos As New Global.LORSANIX.DocumentoSalida_Class()
        Dim Continua As Boolean = True

        '  Código de proceso

        Documentos.ArmaEmbarqueAutomatico = "SI"
        DS = Documentos.Selecciona(DocumentoSalida_Class.TipoConsulta.PorEmbarcar)

        If Not Documentos.Err Then

            DT = DS.Tables(0)

            If DT.Rows.Count > 0 Then

                X = DT.Rows.Count
                i = 0

                While i < X And Continua

                    ' Example: for documents D1, D2, D3, where D2 returns False, D1 keeps its
                    ' committed shipment, D2 is rolled back or left with its error, and D3 waits
                    ' for the next run.
                    DR = DT.Rows(i)

                    '  Arma y libera el embarque del documento
                    Continua = _ArmaYLiberaEmbarqueConDocumento(DR("IDDocumentoSalida"))

                    i += 1
                End While

            End If
        Else
            _Err = True
            _ErrorStr = Documentos.ErrorStr
        End If

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
        DR = Nothing
        Documentos = Nothing

    End Sub

    ''' <summary>
    ''' Loads the shipment header to learn its company, then closes one detail with a Salida_Class
    ''' built for CierraEmbarque. The fixed user string and the values -1, 0, 0 are passed
    ''' unchanged. blnRet defaults to False, so a failed load or close returns False.
    ''' </summary>
    Private Function _CierraDetalleEmbarque(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As Int64) As Boolean
        Dim blnRet As Boolean
        Dim Embarque As New Global.LORSANIX.Embarque_Class()
        Dim EmbarqueSalida As Global.LORSANIX.Salida_Class

        Embarque.IDEmbarque = IDEmbarque
        Embarque.SeleccionaProceso()

        If Not Embarque.Err Then
            EmbarqueSalida = New Global.LORSANIX.Salida_Class(Salida_Class.TipoConstructor.CierraEmbarque)
            EmbarqueSalida.CierraEmbarque(IDEmbarque, IDDetalleEmbarque, Embarque.IDCompania, _
                         "LORSANIX", -1, 0, 0)
            If EmbarqueSalida.Err Then
                _Err = True
                _ErrorStr = EmbarqueSalida.ErrorStr
            Else
                blnRet = True
            End If
        Else
            _Err = True
            _ErrorStr = Embarque.ErrorStr
        End If
        Embarque = Nothing
        EmbarqueSalida = Nothing

        Return blnRet

    End Function

    ''' <summary>
    ''' Closes shipment details marked for automatic closing (query PorCerrar, with
    ''' CierraEmbarqueAutomatico set to SI), one at a time in the order returned, stopping at the
    ''' first detail that fails to close.
    ''' </summary>
    Private Sub _CierraEmbarquesAutomatico()

        '---------------------------------------------------
        '  Selecciona los detalles de embarque que deben cerrarse de manera automática.
        '----------------------------------------------------
        Dim DS As DataSet
        Dim DT As DataTable
        Dim i As Integer, X As Integer
        Dim DR As DataRow

        '  3. Variable de proceso
        Dim DetalleEmbarque As New Global.LORSANIX.DetalleEmbarque_Class()
        Dim Continua As Boolean = True

        '  Código de proceso

        DetalleEmbarque.CierraEmbarqueAutomatico = "SI"
        DS = DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.PorCerrar)

        If Not DetalleEmbarque.Err Then

            DT = DS.Tables(0)

            If DT.Rows.Count > 0 Then

                X = DT.Rows.Count
                i = 0

                While i < X And Continua

                    ' Example: if details A, B and C come back and B fails to close, A is closed,
                    ' B's error is stored, and C is not attempted in this run.
                    DR = DT.Rows(i)

                    '  Cierra el detalle del embarque
                    Continua = _CierraDetalleEmbarque(DR("IDEmbarque"), DR("IDDetalleEmbarque"))

                    i += 1
                End While

            End If
        Else
            _Err = True
            _ErrorStr = DetalleEmbarque.ErrorStr
        End If

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
        DetalleEmbarque = Nothing

    End Sub

    ''' <summary>
    ''' Runs task picking for one shipment detail. The argument order differs from this method's
    ''' parameter order: SurtidoTareas receives the warehouse before the dock. A failure is recorded
    ''' but not returned, so the caller cannot react to it.
    ''' </summary>
    Private Sub _SurteTareasEmbarque(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As Int64, ByVal IDAnden As Int64, ByVal IDBodega As Int64, ByVal IDCompania As Int64)
        Dim EmbarqueSalida As New Global.LORSANIX.Salida_Class(Salida_Class.TipoConstructor.SurtidoTareas)

        EmbarqueSalida.SurtidoTareas(IDEmbarque, IDDetalleEmbarque, IDBodega, IDAnden, IDCompania, "LORSANIX", -1)
        If EmbarqueSalida.Err Then
            _Err = True
            _ErrorStr = EmbarqueSalida.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Picks every shipment detail returned by EmbarquePorSurtirAutomatico, with no filter property
    ''' set beforehand. Continua is never changed here, so every row is attempted, and each failure
    ''' overwrites the previous message in _ErrorStr.
    ''' </summary>
    Private Sub _SurteEmbarqueAutomatico()

        '---------------------------------------------------
        '  Selecciona los embarques que deben surtirse de manera automática.
        '----------------------------------------------------
        Dim DS As DataSet
        Dim DT As DataTable
        Dim i As Integer, X As Integer
        Dim DR As DataRow

        '  3. Variable de proceso
        Dim DetalleEmbarque As New Global.LORSANIX.DetalleEmbarque_Class()
        Dim Continua As Boolean = True

        '  Código de proceso

        DS = DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.EmbarquePorSurtirAutomatico)

        If Not DetalleEmbarque.Err Then

            DT = DS.Tables(0)

            If DT.Rows.Count > 0 Then

                X = DT.Rows.Count
                i = 0

                While i < X And Continua

                    ' The dock, warehouse and company for each call come from the row itself, not
                    ' from this object's properties.
                    DR = DT.Rows(i)

                    '  Surte las tareas del embarque
                    Call _SurteTareasEmbarque(DR("IDEmbarque"), DR("IDDetalleEmbarque"), DR("IDAnden"), DR("IDBodega"), DR("IDCompania"))

                    i += 1
                End While

            End If
        Else
            _Err = True
            _ErrorStr = DetalleEmbarque.ErrorStr
        End If

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
        DR = Nothing
        DetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Runs the four automatic stages in a fixed order: stock assignment, shipment build and
    ''' release, shipment picking, then closing. Each stage runs even when an earlier one set _Err,
    ''' because stages report through _Err instead of throwing. Only an exception escaping a stage
    ''' skips the remaining ones, and its source and message replace _ErrorStr.
    ''' </summary>
    Private Sub _TareasAutomaticasParaSurtido()

        '----------------------------------------------------------------------
        '  Genera las tareas automáticas para resurtido
        '----------------------------------------------------------------------

        Try

            Call _AsignaExistenciasAutomatico()
            Call _ArmaYLiberaEmbarquesAutomatico()
            Call _SurteEmbarqueAutomatico()
            Call _CierraEmbarquesAutomatico()

        Catch e As Exception
            _Err = True
            _ErrorStr = e.Source + " " + e.Message
        End Try

    End Sub

    ''' <summary>
    ''' The helper is declared as Object, so ValidaSurtidoAdicional, err and ErrorStr are resolved
    ''' at run time. On success nothing is written, so Err keeps whatever value it already had.
    ''' </summary>
    Private Sub _ValidaSurtidoAdicional(ByVal _IDTarea As String, _
                                              ByVal _CantidadTomada As Double)
        Dim Tareas As Object

        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            .ValidaSurtidoAdicional(_IDTarea, _CantidadTomada)
            If .err Then
                Me._Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Tareas = Nothing

    End Sub


    ''' <summary>
    ''' Resets tasks for reprocessing in four ordered updates that share one transaction command:
    ''' tasks without stock, then their pick details, then the ReprocesaTareas change on tasks, then
    ''' on details. The batch commits only when all four succeed, and the first failure rolls
    ''' everything back. _Err and _ErrorStr are left unchanged on every outcome.
    ''' </summary>
    Private Sub _ReprocesaTareas()
      Dim Tarea As New Global.LORSANIX.Tarea_Class
      Dim DetalleTareaSurtido As New Global.LORSANIX.DetalleTareaSurtido_Class
      Dim TransaccionDB
      TransaccionDB = General_Module.TipoTransaccionDB("strConnSQL")
      ' Both objects use the transaction's Cmd, so all four Modifica calls fall under the single
      ' Commit or RollBack below.
      Tarea.Comando = TransaccionDB.Cmd
      DetalleTareaSurtido.Comando = TransaccionDB.Cmd

      Tarea.Modifica(Tarea_Class.TipoModificacion.ReporcesaTareasSinExi)
      If Not Tarea.Err Then
        DetalleTareaSurtido.Modifica(DetalleTareaSurtido_Class.TipoModicacion.ReprocesaTareasSinExi)
        If Not DetalleTareaSurtido.Err Then
          Tarea.Modifica(Tarea_Class.TipoModificacion.ReprocesaTareas)
          If Not Tarea.Err Then
            DetalleTareaSurtido.Modifica(DetalleTareaSurtido_Class.TipoModicacion.ReprocesaTareas)
            If Not DetalleTareaSurtido.Err Then
              TransaccionDB.Commit()
            Else
              TransaccionDB.RollBack()
            End If
          Else
            TransaccionDB.RollBack()
          End If
        Else
          TransaccionDB.RollBack()
        End If
      Else
        TransaccionDB.RollBack()
      End If

      Tarea = Nothing
      DetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Purging of replenishment tasks is done entirely by Resurtido_Class. Its error text is kept
    ''' only when it fails.
    ''' </summary>
    Private Sub _DepuraTareasResurtido()

        Dim Resurtido As New Global.LORSANIX.Resurtido_Class()

        Resurtido.DepuraTareas()
        If Resurtido.Err Then
            _Err = True
            _ErrorStr = Resurtido.ErrorStr
        End If

        Resurtido = Nothing

    End Sub

    ''' <summary>
    ''' Err and ErrorStr are copied unconditionally, so a successful call clears an earlier error on
    ''' this object and replaces its message.
    ''' </summary>
    Private Sub _LiberaSecuenciasSurtido()
        Dim Surtido As New SurtidoConsolidado_Class()
        Surtido.LiberaSecuenciasSurtido()
        _Err = Surtido.Err
        _ErrorStr = Surtido.ErrorStr
        Surtido = Nothing
    End Sub

    ''' <summary>
    ''' Cancels a task by id through a new SurteTarea_Class and copies its error only on failure.
    ''' </summary>
    Private Sub _CancelaTarea(ByVal _IDTarea As String)
        Dim Tareas As Global.LORSANIX.SurteTarea_Class
        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            .CancelaTarea(_IDTarea)
            If .Err Then
                Me._Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Tareas = Nothing
    End Sub


    ''' <summary>
    ''' Looks up a set to find its inbound document, and that document to get warehouse, company and
    ''' inbound type. It then queries matching tasks and deletes the first task's detail and the
    ''' task itself through the caller's transaction command. The detail is deleted before the task,
    ''' and a failed detail delete leaves the task in place. Committing or rolling back is left to
    ''' the caller who owns _TransaccionDB.
    ''' </summary>
    Private Sub _AtiendeTareaIngreso(ByVal _IDConjunto As String, ByVal _TransaccionDB As Object)
        Dim Conjunto As New Global.LORSANIX.Conjunto_Class
        Dim Tareas As New Global.LORSANIX.Tarea_Class
        Dim DetalleTareaIngreso As New Global.LORSANIX.DetalleTareaIngreso_Class
        Dim DS As Data.DataSet
        Dim DT As Data.DataTable
        Dim DR As Data.DataRow
        Dim DocumentoIngreso As New Global.LORSANIX.DocumentoIngreso_Class

        Conjunto.IDConjunto = _IDConjunto
        Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not Conjunto.Err Then
            With DocumentoIngreso
                .IDDocumentoIngreso = Conjunto.IDDocumentoIngreso
                .SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
                If Not .Err Then
                    With Tareas
                        .IDBodega = DocumentoIngreso.IDBodega
                        .IDCompania = DocumentoIngreso.IDCompania
                        .IDTipoIngreso = DocumentoIngreso.IDTipoIngreso
                        ' The warehouse, company and inbound type copied just above are the only
                        ' filters set on the query object before Selecciona.
                        DS = .Selecciona(Tarea_Class.TipoConsulta.AtiendeTareaIngreso)
                        If Not .Err Then
                            DT = DS.Tables(0)
                            If DT.Rows.Count > 0 Then
                                ' Only the first returned task is attended. Any further rows are
                                ' ignored, and an empty result records a fixed message instead.
                                DR = DT.Rows(0)
                                With DetalleTareaIngreso
                                    .IDTarea = DR("IDTarea")
                                    ' Both deletes run on the caller's Cmd, so they take effect or
                                    ' are undone together with the rest of the caller's
                                    ' transaction.
                                    .Comando = _TransaccionDB.Cmd
                                    .Elimina()
                                    If Not .Err Then
                                        ' Reuses the query object for the delete, switching it to
                                        ' the caller's command and the id read from the row.
                                        With Tareas
                                            .IDTarea = DR("IDTarea")
                                            .Comando = _TransaccionDB.Cmd
                                            .Elimina()
                                            If .Err Then
                                                Me._Err = .Err
                                                _ErrorStr = .ErrorStr
                                            End If
                                        End With
                                    Else
                                        Me._Err = .Err
                                        _ErrorStr = .ErrorStr
                                    End If
                                End With
                            Else
                                _Err = True
                                _ErrorStr = "No existen tareas para asociar al conjunto"
                            End If
                        Else
                            Me._Err = .Err
                            _ErrorStr = .ErrorStr
                        End If
                    End With
                Else
                    Me._Err = .Err
                    _ErrorStr = .ErrorStr
                End If
            End With
        Else
            Me._Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If

        Conjunto = Nothing
        Tareas = Nothing
        DetalleTareaIngreso = Nothing
        DocumentoIngreso = Nothing

        ' DS and DT stay Nothing when an earlier lookup failed, which these checks allow for. They
        ' are disposed after the domain objects are released.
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
    ''' Err and ErrorStr are overwritten with the helper's values even on success, so this call can
    ''' clear an earlier error.
    ''' </summary>
    Private Sub _ConfirmaSalidaConjuntos()
        Dim Tareas As Object
        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            .ConfirmaSalidaConjuntos()
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
        Tareas = Nothing
    End Sub

    ''' <summary>
    ''' One-argument form: the state the task ends in is decided by SurteTarea_Class.
    ''' </summary>
    Private Sub _LiberaTarea(ByVal _IDTarea As String)
        Dim Tareas As Global.LORSANIX.SurteTarea_Class
        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            .LiberaTarea(_IDTarea)
            If .Err Then
                Me._Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Tareas = Nothing
    End Sub
    ''' <summary>
    ''' Two-argument form: passes an explicit state id through to the helper unchanged.
    ''' </summary>
    Private Sub _LiberaTarea(ByVal _IDTarea As String, ByVal _IDEstadoTarea As Int32)
        Dim Tareas As Global.LORSANIX.SurteTarea_Class
        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            .LiberaTarea(_IDTarea, _IDEstadoTarea)
            If .Err Then
                Me._Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Tareas = Nothing
    End Sub

    ''' <summary>
    ''' Hands this object's Tarea to the helper, so Tarea must already be loaded with its id and
    ''' state. _ProcesaTarea and _ProcesaTareasCanceladas do this through SeleccionaProceso before
    ''' calling here.
    ''' </summary>
    Private Sub _CancelaTareaSurtido()
        Dim Tareas As Global.LORSANIX.SurteTarea_Class
        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            .Tarea = Me.Tarea
            .CancelaTareaSurtido()
            If .Err Then
                Me._Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Tareas = Nothing
    End Sub

    ''' <summary>
    ''' Checks a master label against a shipment detail, load sequence and user. The helper is
    ''' Object, so the choice among its ValidaEtiquetaMaestra overloads is made at run time from the
    ''' five arguments given.
    ''' </summary>
    Private Function _ValidaEtiquetaMaestra(ByVal _EtiquetaMaestra As String, _
                                            ByVal _IDEmbarque As String, _
                                            ByVal _IDDetalleEmbarque As Int64, _
                                           ByVal _SecuenciaCarga As Int32, _
                                           ByVal _IDUsuario As String) As Boolean
        Dim blnRet As Boolean
        Dim Tareas As Object

        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            blnRet = .ValidaEtiquetaMaestra(_EtiquetaMaestra, _IDEmbarque, _IDDetalleEmbarque, _SecuenciaCarga, _IDUsuario)
            ' On False, the helper's Err is copied as is. A False result with no helper error
            ' therefore sets this object's Err to False.
            If Not blnRet Then
                Me._Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Tareas = Nothing

        Return blnRet
    End Function
    ' Sobrecarga para validar etiqueta en el ingreso
    Private Function _ValidaEtiquetaMaestra(ByVal _EtiquetaMaestra As String) As Boolean
        Dim blnRet As Boolean
        Dim Tareas As Object

        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            ' Same pattern with a single argument, so run-time binding selects the helper's
            ' one-argument ValidaEtiquetaMaestra.
            blnRet = .ValidaEtiquetaMaestra(_EtiquetaMaestra)
            If Not blnRet Then
                Me._Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Tareas = Nothing

        Return blnRet
    End Function

    ''' <summary>
    ''' Validates a label for loading through the helper's ValidaEtiquetaMaestraCarga. As with the
    ''' other validations, error state is copied only when the result is False.
    ''' </summary>
    Private Function _ValidaEtiquetaMaestraCarga(ByVal _EtiquetaMaestra As String) As Boolean
        Dim blnRet As Boolean
        Dim Tareas As Object

        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            blnRet = .ValidaEtiquetaMaestraCarga(_EtiquetaMaestra)
            If Not blnRet Then
                Me._Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Tareas = Nothing

        Return blnRet
    End Function

    ''' <summary>
    ''' Records a pick on a fresh helper, filled with user, task, equipment, role, set, quantity and
    ''' label. On success the helper's label is written back through the ByRef _EtiquetaMaestra and
    ''' its DatosSurtido is kept. On failure neither changes and only the error is stored.
    ''' </summary>
    Private Sub _RegistraSurtido(ByVal _IDUsuario As String, _
                            ByVal _IDTarea As String, _
                            ByVal _IDEquipo As Int64, _
                            ByVal _IDConjunto As String, _
                            ByVal _CantidadTomada As Double, _
                            ByRef _EtiquetaMaestra As String, _
                            ByVal _IDRol As Int32, Optional ByRef IDTipoLote As String = Nothing, Optional ByRef Lote As String = Nothing)
        Dim Tareas As Object
        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            ' A new DatosSurtido is attached first, so set, quantity and lot fields are written
            ' onto an object created for this pick alone.
            .DatosSurtido = New DatosSurtido_Class
            ' Lot data is copied only when both values are supplied. If either is omitted, neither
            ' is set.
            If IDTipoLote <> Nothing And Lote <> Nothing Then
                .DatosSurtido.IDTipoLote = IDTipoLote
                .DatosSurtido.Lote = Lote
            End If

            .IDUsuario = _IDUsuario
            .Tarea.IDTarea = _IDTarea
            .IDEquipo = _IDEquipo
            .DatosSurtido.IDConjunto = _IDConjunto
            .DatosSurtido.CantidadTomada = _CantidadTomada
            .EtiquetaMaestra = _EtiquetaMaestra
            .IDRol = _IDRol
            .RegistraSurtido()
            If Not .Err Then
                _EtiquetaMaestra = .EtiquetaMaestra
                _DatosSurtido = .DatosSurtido
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Tareas = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as _RegistraSurtido but calls RegistraSurtidoConPeso. The label is taken ByVal, so
    ''' any label the helper produces is not returned, and only DatosSurtido is kept on success.
    ''' </summary>
    Private Sub _RegistraSurtidoConPeso(ByVal _IDUsuario As String, _
                          ByVal _IDTarea As String, _
                          ByVal _IDEquipo As Int64, _
                          ByVal _IDConjunto As String, _
                          ByVal _CantidadTomada As Double, _
                          ByVal _EtiquetaMaestra As String, _
                          ByVal _IDRol As Int32, Optional ByRef IDTipoLote As String = Nothing, Optional ByRef Lote As String = Nothing)
        Dim Tareas As Object
        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            .DatosSurtido = New DatosSurtido_Class
            If IDTipoLote <> Nothing And Lote <> Nothing Then
                .DatosSurtido.IDTipoLote = IDTipoLote
                .DatosSurtido.Lote = Lote
            End If

            .IDUsuario = _IDUsuario
            .Tarea.IDTarea = _IDTarea
            .IDEquipo = _IDEquipo
            .DatosSurtido.IDConjunto = _IDConjunto
            .DatosSurtido.CantidadTomada = _CantidadTomada
            .EtiquetaMaestra = _EtiquetaMaestra
            .IDRol = _IDRol
            .RegistraSurtidoConPeso()
            If Not .Err Then
                _DatosSurtido = .DatosSurtido
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Tareas = Nothing
    End Sub

    ''' <summary>
    ''' Station and set come from this object's IDEstacion and sIDConjunto properties, not from
    ''' parameters, so set them before calling. On success DatosSurtido holds the helper's result.
    ''' </summary>
    Private Sub _AsignaProductoSurtido(ByVal _IDUsuario As String,
                                      ByVal _IDTarea As String)
        Dim Tareas As Object
        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            .IDUsuario = _IDUsuario
            .Tarea.IDTarea = _IDTarea
            .IDEstacion = Me.IDEstacion
            .sIDConjunto = Me.sIDConjunto
            .AsignaProductoSurtido()
            If Not .Err Then
                _DatosSurtido = .DatosSurtido
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Tareas = Nothing
    End Sub
    '  _AsignaTareaSurtido (Función privada):
    '   Descripción: Esta función asigna a un usuario una tarea de surtido
    '       de acuerdo a la estación que yo le indique
    '   Parámetros de entrada: _IDUsuario, _IDBodega, _IDEquipo, _IDTareaAnterior, IDEstacion (Propiedad)
    '   Clases utilizadas: SurteTarea_Class
    '------------------------------------------------------------------------------
    Private Function _AsignaTareaSurtido(ByVal _IDUsuario As String, _
                                        ByVal _IDBodega As Int64, ByVal _IDEquipo As Int64, _
                                        ByVal _IDTareaAnterior As String) As String
        Dim Tareas As Global.LORSANIX.SurteTarea_Class

        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            .IDUsuario = _IDUsuario
            .IDBodega = _IDBodega
            .IDEquipo = _IDEquipo
            ' Station, load sequence and aisle priority are read from this object's properties, so
            ' all three must be set before the public AsignaTareaSurtido is called.
            .IDEstacion = Me.IDEstacion
            .SecuenciaCarga = Me.SecuenciaCarga
            .IDTareaAnterior = _IDTareaAnterior
            .PrioridadPasilloSurtido = Me.PrioridadPasilloSurtido
            .AsignaTareaSurtido()
            ' Returns the assigned IDTarea. On error the result is Nothing and the helper's error
            ' is copied, so check Err rather than relying on the id alone.
            If Not .Err Then
                _AsignaTareaSurtido = .Tarea.IDTarea
            Else
                _AsignaTareaSurtido = Nothing
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With

        Tareas = Nothing

    End Function
    Private Function _AsignaTareaSurtido(ByVal _IDUsuario As String, _
                                       ByVal _IDBodega As Int64, ByVal _IDEquipo As Int64, _
                                       ByVal _IDTareaAnterior As String, _
                                       ByVal _IDEmbarque As String, _
                                       ByVal _IDDetalleEmbarque As Int64) As String
        ' Same assignment as the four-argument version, narrowed to one shipment and detail. The
        ' Nothing result on error is also the same.
        Dim Tareas As Global.LORSANIX.SurteTarea_Class
  Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            .IDUsuario = _IDUsuario
            .IDBodega = _IDBodega
            .IDEquipo = _IDEquipo
            .IDEstacion = Me.IDEstacion
            .SecuenciaCarga = Me.SecuenciaCarga
            .IDTareaAnterior = _IDTareaAnterior
            .IDEmbarque = _IDEmbarque
            .IDDetalleEmbarque = _IDDetalleEmbarque
            .PrioridadPasilloSurtido = Me.PrioridadPasilloSurtido
            .AsignaTareaSurtido()
            If Not .Err Then
                _AsignaTareaSurtido = .Tarea.IDTarea
            Else
                _AsignaTareaSurtido = Nothing
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With

        Tareas = Nothing

    End Function
    '  _ProcesaTareaSurtido:
    '   Procesa una tarea que haya surtido y elimina los surtidos
    '  cuyo andén ya está siendo utilizado por un equipo
    '-------------------------------------------------------------------------------
    Private Sub _ProcesaTareaSurtido(ByVal ConexionDB)
        Dim Tareas As Global.LORSANIX.SurteTarea_Class
        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            ' The helper works on this object's current Tarea and on the connection the caller
            ' opened. It does not open its own connection here.
            .Tarea = Tarea
            .ProcesaTareaSurtido(ConexionDB)
            If .Err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Tareas = Nothing
    End Sub
    '  _ProcesaTarea (Procedimiento público):
    '  Procesa una tarea dependiendo del tipo del que se trate
    '    Parámetros de entrada:    ConexionDB; la propiedad Tarea debe tener sus datos llenos.
    '    Procedimientos utilizados: _ProcesaTareaSurtido, _CancelaTareaSurtido
    '**********************************************************************************************
    Public Sub _ProcesaTarea(ByVal ConexionDB)
        ' Loads the task on the caller's connection to learn its type and state. IDTarea, and in
        ' the batch loops IDBodega and IDCompania, must already be filled on Tarea.
        Tarea.Conexion = ConexionDB
        Tarea.SeleccionaProceso()
        If Not Tarea.Err Then
            ' Only picking tasks are acted on; other task types, and picking tasks in states not
            ' listed, pass through with no change and no error. Nuevo and Cancelada go to
            ' _ProcesaTareaSurtido, while SurtidoParcial and CanceladaConSurtidoParcial go to
            ' _CancelaTareaSurtido. Example: a picking task in SurtidoParcial is cancelled, not
            ' processed.
            Select Case Tarea.IDTipoTarea
                Case Tarea_Class.TipoTarea.Surtido
                    Select Case Tarea.IDEstadoTarea
                        Case EstadoTarea_Class.Estado.Nuevo, EstadoTarea_Class.Estado.Cancelada
                            If Not Tarea.Err Then
                                Call _ProcesaTareaSurtido(ConexionDB)
                            Else
                                _Err = Tarea.Err
                                _ErrorStr = Tarea.ErrorStr
                            End If
                        Case EstadoTarea_Class.Estado.SurtidoParcial
                            Call _CancelaTareaSurtido()

                        Case EstadoTarea_Class.Estado.CanceladaConSurtidoParcial
                            Call _CancelaTareaSurtido()

                    End Select
            End Select
        Else
            _Err = Tarea.Err
            _ErrorStr = Tarea.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Processes every task queued for one shipment detail on a single connection from
    ''' General_Module.TipoConexionDB. Each row gets a new Tarea carrying warehouse, company and id,
    ''' and _ProcesaTarea dispatches it. Per-task failures only set _Err. An exception stops the
    ''' loop, and the Finally block closes and disposes the connection either way.
    ''' </summary>
    Private Sub _ProcesaTareas(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As Int64)

        Dim DS As DataSet
        Dim DT As DataTable
        Dim DR As DataRow
        Dim oTareas As New Global.LORSANIX.Tarea_Class
        Dim ConexionDB

        Try
            ConexionDB = General_Module.TipoConexionDB
            oTareas.Conexion = ConexionDB
            oTareas.IDEmbarque = IDEmbarque
            oTareas.IDDetalleEmbarque = IDDetalleEmbarque
            DS = oTareas.Selecciona(Tarea_Class.TipoConsulta.PorProcesarXColaSurtidoEmbarque)
            If Not oTareas.Err Then
                DT = DS.Tables(0)
                If DT.Rows.Count > 0 Then
                    For Each DR In DT.Rows
                        ' Me.Tarea is replaced for every row because _ProcesaTarea and its helpers
                        ' read this shared property. It is cleared afterwards, so when the loop
                        ' ends Tarea refers to no task.
                        Me.Tarea = New Global.LORSANIX.Tarea_Class
                        Tarea.IDBodega = DR("IDBodega")
                        Tarea.IDCompania = DR("IDCompania")
                        Tarea.IDTarea = DR("IDTarea")

                        Call _ProcesaTarea(ConexionDB)
                        Me.Tarea = Nothing
                    Next
                End If
            End If
        Catch e As Exception
            _Err = True
            ' Example: exception message X while task T1 is current gives X T1. With Tarea Nothing
            ' only X is stored.
            _ErrorStr = If(Tarea Is Nothing, e.Message, e.Message + " " + Tarea.IDTarea)
        Finally
            oTareas = Nothing

            If Not DS Is Nothing Then
                DS.Dispose()
                DS = Nothing
            End If
            If Not DT Is Nothing Then
                DT.Dispose()
                DT = Nothing
            End If
            ConexionDB.Close()
            ConexionDB.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Works through the general queue (PorProcesarXCola). It loads each task itself and sends only
    ''' tasks whose state is Nuevo to _ProcesaTareaSurtido, without looking at the task type. Rows
    ''' in any other state are skipped.
    ''' </summary>
    Private Sub _ProcesaTareas()

        Dim DS As DataSet
        Dim DT As DataTable
        Dim DR As DataRow
        Dim oTareas As New Global.LORSANIX.Tarea_Class
        Dim ConexionDB

        Try
            ConexionDB = General_Module.TipoConexionDB
            oTareas.Conexion = ConexionDB
            DS = oTareas.Selecciona(Tarea_Class.TipoConsulta.PorProcesarXCola)
            If Not oTareas.Err Then
                DT = DS.Tables(0)
                If DT.Rows.Count > 0 Then
                    For Each DR In DT.Rows
                        Me.Tarea = New Global.LORSANIX.Tarea_Class
                        Tarea.IDBodega = DR("IDBodega")
                        Tarea.IDCompania = DR("IDCompania")
                        Tarea.IDTarea = DR("IDTarea")
                        ' Tarea uses the same connection as the query, and that one connection is
                        ' closed once in Finally after all rows.
                        Tarea.Conexion = ConexionDB
                        Tarea.SeleccionaProceso()

                        If Tarea.IDEstadoTarea = EstadoTarea_Class.Estado.Nuevo Then
                            Call _ProcesaTareaSurtido(ConexionDB)
                        End If

                        Me.Tarea = Nothing
                    Next
                End If
            End If
        Catch e As Exception
            _Err = True
            _ErrorStr = If(Tarea Is Nothing, e.Message, e.Message + " " + Tarea.IDTarea)
        Finally
            oTareas = Nothing

            If Not DS Is Nothing Then
                DS.Dispose()
                DS = Nothing
            End If
            If Not DT Is Nothing Then
                DT.Dispose()
                DT = Nothing
            End If
            ConexionDB.Close()
            ConexionDB.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Selects tasks to cancel, loads each on the shared connection, and calls _CancelaTareaSurtido
    ''' only for tasks with partial picking, cancelled or not. Tasks in other states are left
    ''' untouched.
    ''' </summary>
    Private Sub _ProcesaTareasCanceladas()

        Dim DS As DataSet
        Dim DT As DataTable
        Dim DR As DataRow
        Dim oTareas As New Global.LORSANIX.Tarea_Class
        Dim ConexionDB

        Try
            ConexionDB = General_Module.TipoConexionDB
            oTareas.Conexion = ConexionDB
            DS = oTareas.Selecciona(Tarea_Class.TipoConsulta.TareasPorCancelar)
            If Not oTareas.Err Then
                DT = DS.Tables(0)
                If DT.Rows.Count > 0 Then
                    For Each DR In DT.Rows
                        Me.Tarea = New Global.LORSANIX.Tarea_Class
                        Tarea.IDBodega = DR("IDBodega")
                        Tarea.IDCompania = DR("IDCompania")
                        Tarea.IDTarea = DR("IDTarea")
                        Tarea.Conexion = ConexionDB
                        Tarea.SeleccionaProceso()

                        ' Uses Or, so both comparisons are evaluated. Either state is enough to
                        ' cancel the partial pick.
                        If Tarea.IDEstadoTarea = EstadoTarea_Class.Estado.SurtidoParcial Or _
           Tarea.IDEstadoTarea = EstadoTarea_Class.Estado.CanceladaConSurtidoParcial Then
                            Call _CancelaTareaSurtido()
                        End If

                        Me.Tarea = Nothing
                    Next
                End If
            End If
        Catch e As Exception
            _Err = True
            _ErrorStr = If(Tarea Is Nothing, e.Message, e.Message + " " + Tarea.IDTarea)
        Finally
            oTareas = Nothing

            If Not DS Is Nothing Then
                DS.Dispose()
                DS = Nothing
            End If
            If Not DT Is Nothing Then
                DT.Dispose()
                DT = Nothing
            End If
            ConexionDB.Close()
            ConexionDB.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Selects tasks to reprocess and sends only those in state Cancelada back through
    ''' _ProcesaTareaSurtido on the shared connection.
    ''' </summary>
    Private Sub _ProcesaTareasPorReprocesar()

        Dim DS As DataSet
        Dim DT As DataTable
        Dim DR As DataRow
        Dim oTareas As New Global.LORSANIX.Tarea_Class
        Dim ConexionDB

        Try
            ConexionDB = General_Module.TipoConexionDB
            oTareas.Conexion = ConexionDB
            DS = oTareas.Selecciona(Tarea_Class.TipoConsulta.TareasPorReprocesar)

            If Not oTareas.Err Then
                DT = DS.Tables(0)
                If DT.Rows.Count > 0 Then
                    For Each DR In DT.Rows
                        Me.Tarea = New Global.LORSANIX.Tarea_Class
                        Tarea.IDBodega = DR("IDBodega")
                        Tarea.IDCompania = DR("IDCompania")
                        Tarea.IDTarea = DR("IDTarea")
                        Tarea.Conexion = ConexionDB
                        Tarea.SeleccionaProceso()

                        If Tarea.IDEstadoTarea = EstadoTarea_Class.Estado.Cancelada Then
                            Call _ProcesaTareaSurtido(ConexionDB)
                        End If

                        Me.Tarea = Nothing
                    Next
                End If
            End If
        Catch e As Exception
            _Err = True
            _ErrorStr = If(Tarea Is Nothing, e.Message, e.Message + " " + Tarea.IDTarea)
        Finally
            oTareas = Nothing

            If Not DS Is Nothing Then
                DS.Dispose()
                DS = Nothing
            End If
            If Not DT Is Nothing Then
                DT.Dispose()
                DT = Nothing
            End If
            ConexionDB.Close()
            ConexionDB.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Places picked goods at a dock through a late-bound helper, forwarding _IDCompania ByRef with
    ''' its default of -1. After success the same master label is passed to
    ''' InsertaEtiquetaMaestraCarga. On failure only the helper's error is copied.
    ''' </summary>
    Private Sub _UbicaSurtidoEnAnden(ByVal _IDUsuario As String, _
                                    ByVal _IDEquipo As Int64, _
                                    ByVal _IDBodega As Int64, _
                                    ByVal _IDUbicacion As Int64, _
                                    ByVal _IDAnden As Int32, _
                                    ByVal _EtiquetaMaestra As String, _
                                    Optional ByRef _IDCompania As Int32 = -1)

        Dim ColaTareas As Object = New Global.LORSANIX.SurteTarea_Class()

        ColaTareas.UbicaSurtidoEnAnden(_IDUsuario, _
                                        _IDEquipo, _
                                        _IDBodega, _
                                        _IDUbicacion, _
                                    _IDAnden, _
                                    _EtiquetaMaestra, _
                                        _IDCompania)

        If Not ColaTareas.err Then
            Call InsertaEtiquetaMaestraCarga(_EtiquetaMaestra)
        Else
            _Err = ColaTareas.Err
            _ErrorStr = ColaTareas.ErrorStr
        End If

        ColaTareas = Nothing

    End Sub

    '****************************************************************
    '*****  Procedimiento _ValidaConjuntoSurtido  ************
    '****************************************************************
    Private Function _ValidaConjuntoSurtido(ByVal _IDTarea As String, _
                                             ByVal _IDConjunto As String) As Boolean
        ' Validates a set against a task through a late-bound helper. It returns that Boolean and
        ' copies error state only when the result is False.
        Dim TareaTemp As Object = New Global.LORSANIX.SurteTarea_Class
        Dim blnRet As Boolean
        blnRet = TareaTemp.ValidaConjuntoSurtido(_IDTarea, _IDConjunto)
        If Not blnRet Then
            Me._Err = TareaTemp.Err
            _ErrorStr = TareaTemp.ErrorStr
        End If
        TareaTemp = Nothing

        Return blnRet
    End Function

    ''' <summary>
    ''' _IDEmbarque and _IDDetalleEmbarque are ByRef and are forwarded to the helper, so values it
    ''' writes through them reach the caller. The detail id is Int32 here, while most other methods
    ''' use Int64.
    ''' </summary>
    Private Sub _ValidaAnden(ByVal _IDUsuario As String, _
                             ByVal _IDBodega As Int32, _
                             ByVal _IDAnden As Int32, _
                             ByRef _IDEmbarque As String, _
                             ByRef _IDDetalleEmbarque As Int32)
        Dim Anden As Object
        Anden = New Global.LORSANIX.SurteTarea_Class
        With Anden
            .ValidaAnden(_IDUsuario, _
                         _IDBodega, _
                         _IDAnden, _
                         _IDEmbarque, _
                         _IDDetalleEmbarque)
            If .err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Anden = Nothing

    End Sub
    ''' <summary>
    ''' Validates a dock for outbound use through a strongly typed helper, recording its error only
    ''' on failure.
    ''' </summary>
    Private Sub _ValidaAndenSalida(ByVal _IDUsuario As String, _
                     ByVal _IDBodega As Int32, _
                     ByVal _IDAnden As Int32)
        Dim Anden As Global.LORSANIX.SurteTarea_Class
        Anden = New Global.LORSANIX.SurteTarea_Class
        With Anden
            .ValidaAndenSalida(_IDUsuario, _
                         _IDBodega, _
                         _IDAnden)
            If .Err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Anden = Nothing
    End Sub

    ''' <summary>
    ''' Copies the helper's Err and ErrorStr even on success, so an earlier error on this object is
    ''' cleared.
    ''' </summary>
    Private Sub _ConfirmacionCancelacionTareas()
        Dim Tareas As Object
        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            .ConfirmacionCancelacionTareas()
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
        Tareas = Nothing
    End Sub

    ''' <summary>
    ''' Records a manual pick against a specific output document line and sub-line, without any task
    ''' id. The error is copied only on failure.
    ''' </summary>
    Private Sub _RegistraSurtidoManual(ByVal _IDDocumentoSalida As String, _
                                    ByVal _IDDetalleSalida As Int64, _
                                    ByVal _IDSubDetalleSalida As Int64, _
                                    ByVal _CantidadSurtida As Double, _
                                    ByVal _IDUsuario As String, _
                                    ByVal _IDRol As Int32)
        Dim Tareas As Object
        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            .RegistraSurtidoManual(_IDDocumentoSalida, _
                                 _IDDetalleSalida, _
                                 _IDSubDetalleSalida, _
                                 _CantidadSurtida, _
                                 _IDUsuario, _
                                 _IDRol)
            If .Err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Tareas = Nothing
    End Sub

    ''' <summary>
    ''' Closes the manual pick for the same document line and sub-line keys used by
    ''' _RegistraSurtidoManual.
    ''' </summary>
    Private Sub _CierraSurtidoManual(ByVal _IDDocumentoSalida As String, _
                                     ByVal _IDDetalleSalida As Int64, _
                                     ByVal _IDSubDetalleSalida As Int64)
        Dim Tareas As Object
        Tareas = New Global.LORSANIX.SurteTarea_Class
        With Tareas
            .CierraSurtidoManual(_IDDocumentoSalida, _
                                 _IDDetalleSalida, _
                                 _IDSubDetalleSalida)
            If .Err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Tareas = Nothing


    End Sub

    '  Métodos de proceso Public
    Public Function ValidaConjuntoSurtido(ByVal _IDTarea As String, _
                                             ByVal _IDConjunto As String) As Boolean
        ' The public methods from here on forward every argument unchanged to their underscore
        ' twins. ByRef parameters stay ByRef through both layers.
        Return _ValidaConjuntoSurtido(_IDTarea, _IDConjunto)
    End Function

    Public Sub ProcesaTareas()
        Call _ProcesaTareas()
    End Sub

    Public Sub ProcesaTarea(ByVal ConexionDB)
        Call _ProcesaTarea(ConexionDB)
    End Sub

    Public Function AsignaTareaSurtido(ByVal _IDUsuario As String, ByVal _IDBodega As Int64, ByVal _IDEquipo As Int64, _
                                     ByVal _IDTareaAnterior As String) As String
        ' Returns the assigned task id, or Nothing on failure. IDEstacion, SecuenciaCarga and
        ' PrioridadPasilloSurtido must be set first.
        AsignaTareaSurtido = _AsignaTareaSurtido(_IDUsuario, _IDBodega, _IDEquipo, _IDTareaAnterior)
    End Function
    Public Sub AsignaProductoSurtido(ByVal _IDUsuario As String,
                                           ByVal _IDTarea As String)
        ' IDEstacion and sIDConjunto must be set beforehand. The result appears in DatosSurtido.
        Call _AsignaProductoSurtido(_IDUsuario, _IDTarea)
    End Sub
    Public Sub RegistraSurtido(ByVal _IDUsuario As String, _
                      ByVal _IDTarea As String, _
                      ByVal _IDEquipo As Int64, _
                      ByVal _IDConjunto As String, _
                      ByVal _CantidadTomada As Double, _
                      ByRef _EtiquetaMaestra As String, _
                      ByVal _IDRol As Int32, Optional ByRef IDTipoLote As String = Nothing, Optional ByRef Lote As String = Nothing)

        ' _EtiquetaMaestra stays ByRef through both layers, so the caller's variable receives the
        ' helper's label after a successful pick.
        Call _RegistraSurtido(_IDUsuario, _
                            _IDTarea, _
                            _IDEquipo, _
                            _IDConjunto, _
                            _CantidadTomada, _
                            _EtiquetaMaestra, _
                            _IDRol, IDTipoLote, Lote)

    End Sub
    Public Sub RegistraSurtidoConPeso(ByVal _IDUsuario As String, _
               ByVal _IDTarea As String, _
               ByVal _IDEquipo As Int64, _
               ByVal _IDConjunto As String, _
               ByVal _CantidadTomada As Double, _
               ByVal _EtiquetaMaestra As String, _
               ByVal _IDRol As Int32, Optional ByRef IDTipoLote As String = Nothing, Optional ByRef Lote As String = Nothing)

        ' The label is ByVal here, so unlike RegistraSurtido the caller's label variable is never
        ' updated.
        Call _RegistraSurtidoConPeso(_IDUsuario, _
                                 _IDTarea, _
                                 _IDEquipo, _
                                 _IDConjunto, _
                                 _CantidadTomada, _
                                 _EtiquetaMaestra, _
                                 _IDRol, IDTipoLote, Lote)

    End Sub
    Public Sub ConfirmaSalidaConjuntos()
        ' Overwrites Err and ErrorStr with the helper's values even on success.
        Call _ConfirmaSalidaConjuntos()
    End Sub

    Public Sub LiberaTarea(ByVal _IDTarea As String, ByVal _IDEstadoTarea As Int32)
        Call _LiberaTarea(_IDTarea, _IDEstadoTarea)
    End Sub
    Public Sub LiberaTarea(ByVal _IDTarea As String)

        Call _LiberaTarea(_IDTarea)

    End Sub
    Public Sub UbicaSurtidoEnAnden(ByVal _IDUsuario As String, _
                                    ByVal _IDEquipo As Int64, _
                                    ByVal _IDBodega As Int64, _
                                    ByVal _IDUbicacion As Int64, _
                                    ByVal _IDAnden As Int32, _
                                    ByVal _EtiquetaMaestra As String, _
                                    Optional ByRef _IDCompania As Int32 = -1)

        ' _IDCompania keeps the same default of -1 and ByRef passing in both layers.
        Call _UbicaSurtidoEnAnden(_IDUsuario, _
                                _IDEquipo, _
                                _IDBodega, _
                                _IDUbicacion, _
                                _IDAnden, _
                                _EtiquetaMaestra, _
                                _IDCompania)

    End Sub
    Public Function ValidaEtiquetaMaestra(ByVal _EtiquetaMaestra As String) As Boolean
        ' Single-label validation. Compare with ValidaEtiquetaMaestraCarga for loading.
        Return _ValidaEtiquetaMaestra(_EtiquetaMaestra)
    End Function
    Public Function ValidaEtiquetaMaestraCarga(ByVal _EtiquetaMaestra As String) As Boolean
        Return _ValidaEtiquetaMaestraCarga(_EtiquetaMaestra)
    End Function
    Public Function ValidaEtiquetaMaestra(ByVal _EtiquetaMaestra As String, _
                                            ByVal _IDEmbarque As String, _
                                            ByVal _IDDetalleEmbarque As Int64, _
                                            ByVal _SecuenciaCarga As Int32, _
                                           ByVal _IDUsuario As String) As Boolean
        ' Five-argument validation tied to a shipment detail, load sequence and user.
        Return _ValidaEtiquetaMaestra(_EtiquetaMaestra, _
                                     _IDEmbarque, _
                                     _IDDetalleEmbarque, _
                                     _SecuenciaCarga, _
                                     _IDUsuario)
    End Function
    Public Sub ValidaAnden(ByVal _IDUsuario As String, _
                           ByVal _IDBodega As Int32, _
                           ByVal _IDAnden As Int32, _
                           ByRef _IDEmbarque As String, _
                           ByRef _IDDetalleEmbarque As Int32)

        ' Shipment and detail are returned through the ByRef arguments.
        Call _ValidaAnden(_IDUsuario, _
                            _IDBodega, _
                            _IDAnden, _
                          _IDEmbarque, _
                          _IDDetalleEmbarque)
    End Sub
    Public Sub ValidaAndenSalida(ByVal _IDUsuario As String, _
                           ByVal _IDBodega As Int32, _
                           ByVal _IDAnden As Int32)

        Call _ValidaAndenSalida(_IDUsuario, _
                            _IDBodega, _
                            _IDAnden)
    End Sub

    Public Sub AtiendeTareaIngreso(ByVal _IDConjunto As String, ByVal _TransaccionDB As Object)
        ' The caller owns the transaction and must commit or roll it back after checking Err.
        Call _AtiendeTareaIngreso(_IDConjunto, _TransaccionDB)
    End Sub

    Public Function AsignaTareaSurtido(ByVal _IDUsuario As String, ByVal _IDBodega As Int64, ByVal _IDEquipo As Int64, _
                                       ByVal _IDTareaAnterior As String, ByVal _IDEmbarque As String, _
                                       ByVal IDDetalleEmbarque As Int64) As String
        ' Shipment-scoped assignment, with the same property prerequisites as the four-argument
        ' form.
        AsignaTareaSurtido = _AsignaTareaSurtido(_IDUsuario, _IDBodega, _IDEquipo, _IDTareaAnterior, _IDEmbarque, IDDetalleEmbarque)
    End Function

    Public Sub ConfirmacionCancelacionTareas()
        ' Overwrites Err and ErrorStr even on success.
        Call _ConfirmacionCancelacionTareas()
    End Sub

    Public Sub CancelaTarea(ByVal _IDTarea As String)
        Call _CancelaTarea(_IDTarea)
    End Sub

    Public Sub DepuraTareasResurtido()

        ' Errors from the purge are kept only when it fails.
        Call _DepuraTareasResurtido()

    End Sub

    Public Sub RegistraSurtidoManual(ByVal _IDDocumentoSalida As String, _
                                    ByVal _IDDetalleSalida As Int64, _
                                    ByVal _IDSubDetalleSalida As Int64, _
                                    ByVal _CantidadSurtida As Double, _
                                    ByVal _IDUsuario As String, _
                                    ByVal _IDRol As Int32)

        Call _RegistraSurtidoManual(_IDDocumentoSalida, _
                              _IDDetalleSalida, _
                              _IDSubDetalleSalida, _
                              _CantidadSurtida, _
                              _IDUsuario, _
                              _IDRol)

    End Sub

    Public Sub CierraSurtidoManual(ByVal _IDDocumentoSalida As String, _
                                     ByVal _IDDetalleSalida As Int64, _
                                     ByVal _IDSubDetalleSalida As Int64)

        Call _CierraSurtidoManual(_IDDocumentoSalida, _
                              _IDDetalleSalida, _
                              _IDSubDetalleSalida)


    End Sub

    Public Sub ValidaSurtidoAdicional(ByVal _IDTarea As String, _
                                              ByVal _CantidadTomada As Double)
        Call _ValidaSurtidoAdicional(_IDTarea, _CantidadTomada)
    End Sub

    Public Sub LiberaSecuenciasSurtido()

        ' Overwrites Err and ErrorStr even on success.
        Call _LiberaSecuenciasSurtido()

    End Sub

    Public Sub TareasAutomaticasParaSurtido()
        ' Runs the whole automatic pipeline in one call. Stage failures do not stop later stages,
        ' so check Err afterwards.
        Call _TareasAutomaticasParaSurtido()
    End Sub

    Public Sub ProcesaTareas(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As Int64)
        ' Processes only the tasks of the given shipment detail and opens and closes its own
        ' connection.
        Call _ProcesaTareas(IDEmbarque, IDDetalleEmbarque)
    End Sub

    Public Sub ProcesaTareasCanceladas()
        ' Cancels partial picks for tasks queued for cancellation, on a connection it opens and
        ' closes itself.
        Call _ProcesaTareasCanceladas()
    End Sub

    Public Sub ProcesaTareasPorReprocesar()
        ' Reprocesses tasks in state Cancelada, on a connection it opens and closes itself.
        Call _ProcesaTareasPorReprocesar()
    End Sub

    '  Métodos de declaración
    Public Sub New()

        '  No hago nada por el momento.

    End Sub
End Class
