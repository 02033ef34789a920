' Runs quality-control changes on a conjunto (the pallet named in the messages). It can reserve
' the conjunto for a user, release that reservation, check whether a quantity would cut into
' assigned stock, or move a quantity to another quality state. The main path checks the
' parameters, opens or reuses a database transaction, loads the conjunto and checks its task and
' location, and writes an internal movement document. It then moves inventory between
' quality-state rows and either splits off a new conjunto or changes the whole one, and finally
' commits or rolls back. Each step reports through the inherited _Err and _ErrorStr, and each
' later step runs only while no error is set.
Imports LORSANIX.General_Module
Imports LORSANIX.DBNew_Class
Imports LORSANIX.Common_Class

Public Class ControlCalidad_Class
    Inherits ErrorGenerica_Class
#Region "Constantes"
    ''' <summary>
    ''' Both members are -1. When a product's criteria do not apply assembly, they take the place of
    ''' the conjunto's CajaXConjunto and UnidadXCaja in the inventory key, so the lookup does not
    ''' tell assemblies apart.
    ''' </summary>
    Private Enum Armado
        'Constantes para validar el armado 
        UnidadXCajaGenerico = -1
        CajaXConjuntoGenerico = -1
    End Enum
    ''' <summary>
    ''' _ValidaUbicacion accepts a location only when its IDBloqueo equals SinBloqueo; any other
    ''' value stops the control with a message.
    ''' </summary>
    Private Enum Bloqueo
        'Constantes de la tabla Bloqueo
        'IDBloqueo
        SinBloqueo = 1
    End Enum
    ''' <summary>
    ''' EnProcesoUsuario marks a task held by one user. Reservation writes it, and the reserve,
    ''' control and reject checks compare the task's user with IDUsuario while the task is in this
    ''' state.
    ''' </summary>
    Private Enum EstadoTarea
        'Constantes de la tabla EstadoTarea
        'IDEstadoTarea
        EnProcesoUsuario = 5
    End Enum
    ''' <summary>
    ''' Only Ninguna is compared in this class. Any other level lets a split build a label and lets
    ''' the label file be written after the commit.
    ''' </summary>
    Private Enum NivelImpresionEtiqueta
        'Constantes de la tabla NivelImpresionEtiqueta 
        'IDNivelImpresionEtiqueta
        Ninguna = 1
        Contenedor = 2
        Cajas = 3
        Piezas = 4
        ContenedorCajas = 5
        ContenedorPiezas = 6
        ContenedorCajasPiezas = 7
    End Enum
    ''' <summary>
    ''' -1 replaces the conjunto's container type in the inventory key when AplicaTipoContenedor is
    ''' not "SI".
    ''' </summary>
    Private Enum TipoContenedor
        'Constantes para validar el tipo de contenedor de inventariobodega (tipo palet , tipo caja)
        Generico = -1
    End Enum
    ''' <summary>
    ''' A Surtido_ApartadoXSurtido task may be taken over for quality control. ControlCalidad is the
    ''' type this class writes, and it is the type required when rejecting.
    ''' </summary>
    Private Enum TipoTarea
        'Constantes de la tabla TipoTarea
        'IDTipoTarea
        Surtido_ApartadoXSurtido = 5
        ControlCalidad = 11
    End Enum
    ''' <summary>
    ''' Log types written to TransConjunto. A partial move logs SalidaACalidad on the original, then
    ''' CreaConjuntoPorEstadoCalidad and EntradaACalidad on the new conjunto. A full move logs
    ''' SalidaACalidad and EntradaACalidad on the same conjunto.
    ''' </summary>
    Private Enum TipoTransaccion
        'Constantes para tipo de transacciones IDTipoTransaccion
        EntradaACalidad = 14
        SalidaACalidad = 15
        CreaConjuntoPorEstadoCalidad = 51
    End Enum
#End Region
#Region "Estructuras"
    ''' <summary>
    ''' Per-product picking criteria copied from CriterioSurtido_Class. The three Aplica fields are
    ''' compared with the literal "SI" and IDTipoLote with "LoteInterno" when inventory keys are
    ''' built, so any other value, Nothing included, selects the generic part of the key.
    ''' </summary>
    Private Structure CriterioSurtido
        Public AplicaTipoContenedor As String
        Public AplicaLote As String
        Public IDTipoLote As String
        Public AplicaArmado As String

        ''' <summary>
        ''' Clears all four fields before a new copy so no value from an earlier product survives.
        ''' </summary>
        Public Sub Reinicia()
            AplicaTipoContenedor = Nothing
            AplicaLote = Nothing
            IDTipoLote = Nothing
            AplicaArmado = Nothing
        End Sub
        Public Sub AsignaCriterioSurtido(ByVal CriterioSurtido As CriterioSurtido_Class)
            AplicaTipoContenedor = CriterioSurtido.AplicaTipoContenedor
            AplicaLote = CriterioSurtido.AplicaLote
            IDTipoLote = CriterioSurtido.IDTipoLote
            AplicaArmado = CriterioSurtido.AplicaArmado
        End Sub
    End Structure

#End Region
#Region "Variables"
    ''' <summary>
    ''' Shared working copy of the conjunto. It is loaded by key, and each child component borrows
    ''' its Comando so that all writes join one transaction. Only the constructor creates it, and
    ''' each public call that passes validation sets it to Nothing at the end, so one instance
    ''' serves a single such call.
    ''' </summary>
    Private _Conjunto As Conjunto_Class
    Private _CriterioSurtido As CriterioSurtido
    Private _IDUsuario As String
    Private _IDMotivoControlCalidad As Integer
    Private _IDEstadoCalidad As String
    Private _Cantidad As Double
    Private _IDRol As Integer
    Private _Observacion As String
    Private _IDConjuntoNuevo As String
    Private _UnaEtiqueta As Boolean 'se utiliza para saber si se va a generar una etiqueta
    Private _CadenaEtiqueta As String
    Private _Extension As String
    ''' <summary>
    ''' Holds "SI" or "NO". _ControlCalidad sets "SI" only when it splits off a new conjunto, and
    ''' the _ControlCalidadConjunto variants build a label only in that case.
    ''' </summary>
    Private _NuevaEtiqueta As String
    ''' <summary>
    ''' Filled by _AgregaDocumentoMovimientoInterno with the generated document ID. Both
    ''' _AgregaTransConjunto overloads stamp it on every log record, so the document has to exist
    ''' before any log is written.
    ''' </summary>
    Private _IDDocumentoMovimientoInterno As String
    Private _IDNivelImpresionEtiqueta As Integer
    Private _IDEtiqueta As Integer
    'variables para transacción
    Private _InicioTransaccion As String
    Private _FinTransaccion As String
    ''' <summary>
    ''' Late-bound transaction object. TipoTransaccionDB creates it when InicioTransaccion is "SI";
    ''' otherwise the caller supplies it. Its cmd becomes _Conjunto.Comando, and _Procesa and
    ''' _Rollback call its commit and rollback and read its Err and ErrorStr.
    ''' </summary>
    Private _TransaccionDB As Object

#End Region
#Region "Propiedades"
    ''' <summary>
    ''' Has no field of its own: reads and writes go straight to _Conjunto, so it needs _Conjunto to
    ''' exist.
    ''' </summary>
    Private Property IDConjunto() As String
        Get
            Return _Conjunto.IDConjunto
        End Get
        Set(ByVal Value As String)
            _Conjunto.IDConjunto = Value
        End Set
    End Property
    Private Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property
    Private Property IDMotivoControlCalidad() As Integer
        Get
            Return _IDMotivoControlCalidad
        End Get
        Set(ByVal Value As Integer)
            _IDMotivoControlCalidad = Value
        End Set
    End Property
    Private Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property
    ''' <summary>
    ''' Both accessors round, so the comparison with _Conjunto.Cantidad in _ControlCalidad and every
    ''' amount written to inventory and logs use the rounded value.
    ''' </summary>
    Private Property Cantidad() As Double
        'La cantidad se redondea a nDECIMALES decimales (General_Module)
        Get
            Return System.Math.Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = System.Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Private Property IDRol() As Integer
        Get
            Return _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property
    Private Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property
    Private Property IDConjuntoNuevo() As String
        Get
            Return _IDConjuntoNuevo
        End Get
        Set(ByVal Value As String)
            _IDConjuntoNuevo = Value
        End Set
    End Property
    Private Property UnaEtiqueta() As Boolean
        Get
            Return _UnaEtiqueta
        End Get
        Set(ByVal Value As Boolean)
            _UnaEtiqueta = Value
        End Set
    End Property
    Private Property CadenaEtiqueta() As String
        Get
            Return _CadenaEtiqueta
        End Get
        Set(ByVal Value As String)
            _CadenaEtiqueta = Value
        End Set
    End Property
    Private Property Extension() As String
        Get
            Return _Extension
        End Get
        Set(ByVal Value As String)
            _Extension = Value
        End Set
    End Property
    ''' <summary>
    ''' Lets the caller read the internal movement document created by the last successful control.
    ''' On a fresh instance it stays Nothing after reserve, reject and check calls.
    ''' </summary>
    Public ReadOnly Property IDDocumentoMovimientoInterno() As String
        Get
            Return _IDDocumentoMovimientoInterno
        End Get
    End Property
    Private Property IDNivelImpresionEtiqueta() As Integer
        Get
            Return _IDNivelImpresionEtiqueta
        End Get
        Set(ByVal Value As Integer)
            _IDNivelImpresionEtiqueta = Value
        End Set
    End Property
    Private Property IDEtiqueta() As Integer
        Get
            Return _IDEtiqueta
        End Get
        Set(ByVal Value As Integer)
            _IDEtiqueta = Value
        End Set
    End Property
    'Propiedades de la transacción 
    Private Property InicioTransaccion() As String
        Get
            Return _InicioTransaccion
        End Get
        Set(ByVal Value As String)
            _InicioTransaccion = Value
        End Set
    End Property
    Private Property FinTransaccion() As String
        Get
            Return _FinTransaccion
        End Get
        Set(ByVal Value As String)
            _FinTransaccion = Value
        End Set
    End Property
    Private Property TransaccionDB() As Object
        Get
            Return _TransaccionDB
        End Get
        Set(ByVal Value As Object)
            _TransaccionDB = Value
        End Set
    End Property
#End Region
#Region "Metodos Privados"
#Region "Generar Etiqueta"
    ''' <summary>
    ''' Last step of the label chain. It hands GeneraEtiqueta_Class the new conjunto ID, the print
    ''' level, the label ID chosen by _ConfiguracionIngreso and the open transaction, together with
    ''' CadenaEtiqueta and Extension. The file step later runs only when CadenaEtiqueta is not
    ''' empty. The outcome replaces _Err and _ErrorStr.
    ''' </summary>
    Private Sub _EtiquetaControlCalidad()
        'Funcion que entrega la cadena de impresión del conjunto para surtir a un lugar de producción
        Dim EtiquetaBO As New GeneraEtiqueta_Class
        With EtiquetaBO
            .ControlCalidad(_Conjunto.IDBodega, _
                            _Conjunto.IDCompania, _
                            IDConjuntoNuevo, _
                            IDUsuario, _
                            IDNivelImpresionEtiqueta, _
                            IDEtiqueta, _
                            CadenaEtiqueta, _
                            Extension, _
                            TransaccionDB)
            If Not .Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        'liberamos recursos 
        EtiquetaBO = Nothing
    End Sub
    ''' <summary>
    ''' Looks up which label (IDEtiqueta) applies to the conjunto's warehouse, company and the given
    ''' intake type, and only then builds the label. If the lookup fails, the label is skipped and
    ''' the error is kept.
    ''' </summary>
    Private Sub _ConfiguracionIngreso(ByVal iIDTipoIngreso As Integer)
        'Funcion que carga las variables necesarias para generar la etiqueta 
        Dim ConfiguracionIngresoBO As New ConfiguracionIngreso_Class
        With ConfiguracionIngresoBO
            .IDBodega = _Conjunto.IDBodega
            .IDCompania = _Conjunto.IDCompania
            .IDTipoIngreso = iIDTipoIngreso
            .SeleccionaProceso()
            If Not .Err Then
                IDEtiqueta = .IDEtiqueta
                _EtiquetaControlCalidad()
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        'liberamos recursos 
        ConfiguracionIngresoBO = Nothing
    End Sub
    ''' <summary>
    ''' Start of the label chain. It reads the conjunto's intake document to get its IDTipoIngreso,
    ''' which selects the label configuration, so the label depends on the document the stock came
    ''' in with. It is called only after a split with a print level other than Ninguna.
    ''' </summary>
    Private Sub _ControlaEtiqueta()
        Dim DocumentoIngresoBO As New DocumentoIngreso_Class
        With DocumentoIngresoBO
            .IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
            .SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
            If Not .Err Then
                _ConfiguracionIngreso(.IDTipoIngreso)
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        'liberamos recursos
        DocumentoIngresoBO = Nothing
    End Sub
    ''' <summary>
    ''' Writes the label string to a file for the user, with the type Conjunto and the stored
    ''' extension. Callers run it only after _Procesa has committed, so a rolled-back change
    ''' produces no file.
    ''' </summary>
    Private Sub _EtiquetaArchivo()
        'Funcion que genera un archivo con la etiqueta
        Dim EtiquetaBO As New GeneraEtiqueta_Class
        With EtiquetaBO
            .GeneraArchivo(IDUsuario, IDEtiqueta, GeneraEtiqueta_Class.TipoEtiqueta.Conjunto, Extension, CadenaEtiqueta, 1)
            If Not .Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        'liberamos recursos 
        EtiquetaBO = Nothing
    End Sub
#End Region
#Region "Transconjunto"
    ''' <summary>
    ''' Log overload for the new conjunto created by a split. It copies the given conjunto, while
    ''' the command, user, role, movement document, target state and Cantidad come from this
    ''' instance's fields. The date and time are read from the local clock when the record is
    ''' written.
    ''' </summary>
    Private Sub _AgregaTransConjunto(ByVal iIDTipoTransaccion As Integer, ByVal Conjunto As Conjunto_Class)
        'Funcion que agrega la bitácora de cada conjunto
        Dim TransConjuntoBO As New TransConjunto_Class
        With TransConjuntoBO
            .Comando = _Conjunto.Comando
            .CopiaConjunto(Conjunto)
            .FechaHora = Date.Now
            .IDUsuario = IDUsuario
            .IDTipoTransaccion = iIDTipoTransaccion
            .IDDocumentoMovimientoInterno = _IDDocumentoMovimientoInterno
            .IDDocumentoSalida = Nothing
            .IDDetalleSalida = Nothing
            .IDSubdetalleSalida = Nothing
            .IDEstadoCalidad = IDEstadoCalidad
            .IDRol = IDRol
            .IDEquipo = Nothing
            .Cantidad = Cantidad
            .Agrega()
            If Not .Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        'liberamos recursos 
        TransConjuntoBO = Nothing
    End Sub
#End Region
#Region "Conjunto"
    ''' <summary>
    ''' Creates the conjunto for the split part. A sequence per warehouse and company yields the new
    ''' ID, which becomes both IDConjunto and IDContenedor, so the part is its own container.
    ''' Everything else is copied from the original, and then state, quantity, origin link and a
    ''' fixed observation are set. After the insert, two log records are written in order: creation,
    ''' then entry into the quality state.
    ''' </summary>
    Private Sub _AgregaConjunto()
        'Funcion que genera el identificador de la nueva entrada y agrega el nuevo conjunto 
        Dim SecuenciaBO As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto)
        Dim ConjuntoBO As New Conjunto_Class
        'agrega conjunto
        With SecuenciaBO
            .IDBodega = _Conjunto.IDBodega
            .IDCompania = _Conjunto.IDCompania
            IDConjuntoNuevo = .GeneraSecuencia()
            If Not .Err Then
                'datos del conjunto
                With ConjuntoBO
                    .Comando = _Conjunto.Comando
                    .Copia(_Conjunto)
                    .IDConjunto = IDConjuntoNuevo
                    'se agrega la nueva secuencia como contenedor para futuras referencias
                    .IDContenedor = IDConjuntoNuevo
                    .LoteInterno = _Conjunto.LoteInterno
                    .IDEstadoCalidad = IDEstadoCalidad
                    .Cantidad = Cantidad
                    ' Keeps the link back to the conjunto the part was taken from.
                    .ConjuntoOrigen = _Conjunto.IDConjunto
                    .Observacion = "Creacion de conjunto por estado de calidad"
                    .Agrega()
                    If Not .Err Then
                        ' At this point _Err still reflects the earlier steps, because the
                        ' insert's own error was tested just above.
                        If Not _Err Then
                            _AgregaTransConjunto(TipoTransaccion.CreaConjuntoPorEstadoCalidad, ConjuntoBO)
                            If Not Err Then
                                _AgregaTransConjunto(TipoTransaccion.EntradaACalidad, ConjuntoBO)
                            End If
                        End If
                    Else
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                End With
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        'libera recursos
        SecuenciaBO = Nothing
        ConjuntoBO = Nothing
    End Sub
    ''' <summary>
    ''' Quantity overload: it sets the value and saves with the mode Ajusta. _ControlCalidad passes
    ''' the negated quantity, so splitting 30 off a conjunto hands -30 to Modifica.
    ''' </summary>
    Private Sub _ModificaConjunto(ByVal dCantidad As Double)
        'Funcion que modifica la cantidad del conjunto
        _Conjunto.Cantidad = dCantidad
        _Conjunto.Modifica(Conjunto_Class.TipoModificacion.Ajusta)
        If Not _Conjunto.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' State overload, used when the whole quantity changes quality state. Only IDEstadoCalidad is
    ''' set and saved with the mode EstadoCalidad, so the conjunto keeps its ID and its existing
    ''' label.
    ''' </summary>
    Private Sub _ModificaConjunto(ByVal sIDEstadoCalidad As String)
        'Funcion que Modifica el estado de calidad
        _Conjunto.IDEstadoCalidad = sIDEstadoCalidad
        _Conjunto.Modifica(Conjunto_Class.TipoModificacion.EstadoCalidad)
        If Not _Conjunto.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub
#End Region
#Region "Transacciones"
    ''' <summary>
    ''' Used when the caller keeps the transaction open (FinTransaccion not "SI") and this call
    ''' failed. If the rollback itself fails, its error replaces the one that caused it.
    ''' </summary>
    Private Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Closes the transaction according to _Err: commit when no step failed, rollback otherwise.
    ''' </summary>
    Private Sub _Procesa()
        'Neceistamos Commit porque solo regresamos una transacción de PROGRAMA...
        'Si NO hubo error (regresamos True) en las subrutinas utilizamos COMMIT
        'Si Hubo error (regresamos False) en las subrutinas utilizamos ROLLBACK
        If Not _Err Then
            '*** PROCESO EXITOSO **************************************************
            'Inicia Transaccion: NO
            'Fin Transaccion: NO
            TransaccionDB.commit()
            ' If the commit itself fails, its error is recorded and a rollback is attempted. A
            ' rollback error then overwrites that message, so _ErrorStr reports the last failure.
            If TransaccionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                'En caso de error, establece variables de salida 
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
                'Inicia Transaccion: SI
                'Fin Transaccion: NO
                TransaccionDB.rollback()
                'En caso de error, establece variables de salida 
                If TransaccionDB.Err = True Then
                    _Err = TransaccionDB.Err
                    _ErrorStr = TransaccionDB.ErrorStr
                End If
            End If
        Else
            '*** PROCESO FALLIDO **************************************************
            'Inicia Transaccion: NO
            'Fin Transaccion: NO
            TransaccionDB.rollback()
            'En caso de error, establece variables de salida 
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End If
    End Sub
#End Region
#Region "Apartado de Datos"
    ''' <summary>
    ''' Reserves the conjunto by inserting a task row of type ControlCalidad in state
    ''' EnProcesoUsuario for the current user, at the conjunto's current location. The row has no
    ''' final location, equipment or quantity in transit, and later checks compare IDUsuario against
    ''' it.
    ''' </summary>
    Protected Sub _AgregaConjuntoTarea()
        Dim ConjuntoTareaBO As New ConjuntoTarea_Class
        With ConjuntoTareaBO
            .Comando = _Conjunto.Comando
            .IDConjunto = _Conjunto.IDConjunto
            .IDTipoTarea = ControlCalidad_Class.TipoTarea.ControlCalidad
            .IDBodega = _Conjunto.IDBodega
            .IDUbicacionActual = _Conjunto.IDUbicacion
            .IDUbicacionFinal = Nothing
            .IDEquipo = Nothing
            .IDEstadoTarea = ControlCalidad_Class.EstadoTarea.EnProcesoUsuario
            .CantidadTransito = Nothing
            .IDUsuario = IDUsuario
            .Agrega()
            If Not .Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        'libera recursos
        ConjuntoTareaBO = Nothing
    End Sub
    ''' <summary>
    ''' Deleting the row releases the reservation. _RechazaDatosConjuntoTarea calls this only after
    ''' checking type, state and owner.
    ''' </summary>
    Private Sub _EliminaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class)
        'Procedimiento que elimina el algún registro de la tabla ConjuntoTarea
        ConjuntoTarea.Elimina()
        If Not ConjuntoTarea.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Converts an existing task row in place. The type is forced to ControlCalidad, and state and
    ''' user come from the arguments, so a picking reservation becomes this user's quality-control
    ''' reservation.
    ''' </summary>
    Private Sub _ModificaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class, ByVal iEstadoTarea As Integer, ByVal sIDUsuario As String)
        ConjuntoTarea.IDTipoTarea = ControlCalidad_Class.TipoTarea.ControlCalidad
        ConjuntoTarea.IDEstadoTarea = iEstadoTarea
        ConjuntoTarea.IDUsuario = sIDUsuario
        ConjuntoTarea.Modifica()
        If Not ConjuntoTarea.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
    End Sub
#End Region
#Region "Inventario de bodegas"
    ''' <summary>
    ''' Creates the destination row when none exists for the new quality state. The object must
    ''' already carry the destination key, as left by _CuentaInventarioBodega. Inventario becomes
    ''' Cantidad and Asignado starts at 0; for example, moving 30 units gives a row with 30 on hand
    ''' and none assigned.
    ''' </summary>
    Private Sub _AgregaInventarioBodega(ByVal InventarioBodega As InventarioBodega_Class)
        '/*llene los datos de InventarioBodega antes de invocar a este procedimiento */
        InventarioBodega.Asignado = 0
        InventarioBodega.Inventario = Cantidad
        InventarioBodega.Agrega()
        If Not InventarioBodega.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Sets Inventario to the signed amount and saves with the mode Inventario.
    ''' _AjustaInventarioBodegaInventario passes -Cantidad for the origin row and +Cantidad for an
    ''' existing destination row.
    ''' </summary>
    Private Sub _ModificaInventarioBodegaInventario(ByVal InventarioBodega As InventarioBodega_Class, ByVal dAjuste As Double)
        InventarioBodega.Inventario = dAjuste
        InventarioBodega.Modifica(InventarioBodega_Class.TipoModificacion.Inventario)
        If Not InventarioBodega.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If
    End Sub
#End Region
#Region "TransConjunto"
    ''' <summary>
    ''' Log overload for the original conjunto. It copies _Conjunto as it is at that moment and
    ''' takes state and quantity from the arguments, so the exit record can carry the old state and
    ''' the entry record the new one before the conjunto itself is changed.
    ''' </summary>
    Private Sub _AgregaTransConjunto(ByVal iIDTipoTransaccion As Integer, ByVal sIDEstadoCalidad As String, ByVal dCantidad As Double)
        Dim TransConjuntoBO As New TransConjunto_Class
        With TransConjuntoBO
            .Comando = _Conjunto.Comando
            .CopiaConjunto(_Conjunto)
            .FechaHora = Date.Now
            .IDUsuario = IDUsuario
            .IDTipoTransaccion = iIDTipoTransaccion
            .IDDocumentoMovimientoInterno = _IDDocumentoMovimientoInterno
            .IDDocumentoSalida = Nothing
            .IDDetalleSalida = Nothing
            .IDSubdetalleSalida = Nothing
            .IDEstadoCalidad = sIDEstadoCalidad
            .IDRol = IDRol
            .IDEquipo = Nothing
            .Cantidad = dCantidad
            .Agrega()
            If Not .Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        'libera recursos 
        TransConjuntoBO = Nothing
    End Sub
#End Region
#Region "DocumentoMovimientoInterno"
    ''' <summary>
    ''' Creates the internal movement document that ties together all records of one control. Its ID
    ''' comes from the movement sequence per warehouse and company, its reason is
    ''' IDMotivoControlCalidad, and the generated ID is stored only after a successful insert.
    ''' </summary>
    Private Sub _AgregaDocumentoMovimientoInterno()
        Dim SecuenciaBO As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaMovimientoInterno)
        Dim DocumentoBO As New DocumentoMovimientoInterno_Class
        'agrega documento 
        With SecuenciaBO
            .IDBodega = _Conjunto.IDBodega
            .IDCompania = _Conjunto.IDCompania
            DocumentoBO.IDDocumentoMovimientoInterno = .GeneraSecuencia()
            If Not .Err Then
                'datos del documento 
                With DocumentoBO
                    .Comando = _Conjunto.Comando
                    .IDBodega = _Conjunto.IDBodega
                    .IDCompania = _Conjunto.IDCompania
                    .IDMotivoAjuste = Nothing
                    .IDMotivoControlCalidad = Me.IDMotivoControlCalidad
                    .DocumentoReferencia = Nothing
                    .FechaDocumento = Date.Now
                    ' An empty observation is replaced by a default that names the conjunto. The
                    ' field itself is overwritten, so the default stays for the rest of the call.
                    If Observacion = Nothing Then Observacion = "Control de calidad del pallet: " & _Conjunto.IDConjunto
                    .Observacion = Observacion
                    .Nota1 = Nothing
                    .Nota2 = Nothing
                    .Agrega()
                    If Not .Err Then
                        Me._IDDocumentoMovimientoInterno = .IDDocumentoMovimientoInterno
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                End With
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        'libera recursos
        SecuenciaBO = Nothing
        DocumentoBO = Nothing
    End Sub
#End Region
#Region "Inventario de bodegas"
    ''' <summary>
    ''' Counts InventarioBodega rows that match the key built from the conjunto and the product
    ''' criteria for the given quality state. It writes that key into the passed object, so
    ''' afterwards the object points at that state's row; _AjustaInventarioBodegaInventario relies
    ''' on this to reach the destination row.
    ''' </summary>
    Private Function _CuentaInventarioBodega(ByRef InventarioBodega As InventarioBodega_Class, ByVal sIDEstadoCalidad As String) As Double
        'Funcion que entrega la cantidad de registros que hay en la tabla InventarioBodega
        InventarioBodega.Comando = _Conjunto.Comando
        InventarioBodega.IDBodega = _Conjunto.IDBodega
        InventarioBodega.IDCompania = _Conjunto.IDCompania
        InventarioBodega.IDProducto = _Conjunto.IDProducto
        'aplica caja
        'el campo IDTipoContenedor es "SI" para movimientos realizados por pallet y para movimientos en los que se harán traslados por piezas
        If _CriterioSurtido.AplicaTipoContenedor = "SI" Then
            InventarioBodega.IDTipoContenedor = _Conjunto.IDTipoContenedor
        Else
            InventarioBodega.IDTipoContenedor = TipoContenedor.Generico
        End If
        'estados de calidad 
        InventarioBodega.IDEstadoCalidad = sIDEstadoCalidad
        ' The lot enters the key only when the lot applies and its type is LoteInterno. Any other
        ' combination uses the literal "GENERICO"; for example, AplicaLote "SI" with another lot
        ' type still matches the generic row.
        If _CriterioSurtido.AplicaLote = "SI" And _CriterioSurtido.IDTipoLote = "LoteInterno" Then
            InventarioBodega.LoteInterno = _Conjunto.LoteInterno
        Else
            InventarioBodega.LoteInterno = "GENERICO"
        End If
        ' Without assembly, both the boxes per conjunto and the units per box become -1 in the
        ' key.
        If _CriterioSurtido.AplicaArmado = "SI" Then
            InventarioBodega.CajaXConjunto = _Conjunto.CajaXConjunto
            InventarioBodega.UnidadXCaja = _Conjunto.UnidadXCaja
        Else
            InventarioBodega.CajaXConjunto = Armado.CajaXConjuntoGenerico
            InventarioBodega.UnidadXCaja = Armado.UnidadXCajaGenerico
        End If
        _CuentaInventarioBodega = InventarioBodega.CuentaPorCondicion(InventarioBodega_Class.OpcionCuenta.CuentaPorLlave)
        If Not InventarioBodega.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If
    End Function
    ''' <summary>
    ''' Uses the same key rules as _CuentaInventarioBodega, but selects the row so that its
    ''' Inventario and Asignado can be read. It sets no Comando of its own.
    ''' </summary>
    Private Sub _DatosInventarioBodega(ByVal sIDEstadoCalidad As String, ByRef InventarioBodega As InventarioBodega_Class)
        'Funcion que carga los datos en la estructura para futuras consultas
        InventarioBodega.IDBodega = _Conjunto.IDBodega
        InventarioBodega.IDCompania = _Conjunto.IDCompania
        InventarioBodega.IDProducto = _Conjunto.IDProducto
        'aplica caja
        'el campo IDTipoContenedor es "SI" para movimientos realizados por pallet y para movimientos en los que se harán traslados por piezas
        If _CriterioSurtido.AplicaTipoContenedor = "SI" Then
            InventarioBodega.IDTipoContenedor = _Conjunto.IDTipoContenedor
        Else
            InventarioBodega.IDTipoContenedor = TipoContenedor.Generico
        End If
        'estados de calidad 
        InventarioBodega.IDEstadoCalidad = sIDEstadoCalidad
        If _CriterioSurtido.AplicaLote = "SI" And _CriterioSurtido.IDTipoLote = "LoteInterno" Then
            InventarioBodega.LoteInterno = _Conjunto.LoteInterno
        Else
            InventarioBodega.LoteInterno = "GENERICO"
        End If
        If _CriterioSurtido.AplicaArmado = "SI" Then
            InventarioBodega.CajaXConjunto = _Conjunto.CajaXConjunto
            InventarioBodega.UnidadXCaja = _Conjunto.UnidadXCaja
        Else
            InventarioBodega.CajaXConjunto = Armado.CajaXConjuntoGenerico
            InventarioBodega.UnidadXCaja = Armado.UnidadXCajaGenerico
        End If
        'Select
        InventarioBodega.SeleccionaProceso()
        If Not InventarioBodega.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Moves Cantidad between quality states. The origin row (the conjunto's current state) is
    ''' reduced by Cantidad, then the destination row for IDEstadoCalidad is increased if it exists
    ''' or created if not. This must run before the conjunto's state changes, because the origin key
    ''' is read from _Conjunto.IDEstadoCalidad.
    ''' </summary>
    Private Sub _AjustaInventarioBodegaInventario(ByRef InventarioBodega As InventarioBodega_Class)
        Dim dAjuste As Double
        Dim dNumeroRegistros As Double
        'Quitamos del inventario(-)
        dAjuste = -1 * Cantidad
        InventarioBodega.Comando = _Conjunto.Comando
        _DatosInventarioBodega(_Conjunto.IDEstadoCalidad, InventarioBodega)
        If Not Err Then
            'Ajuste a INVENTARIO DEL LUGAR DE ORIGEN 
            Call _ModificaInventarioBodegaInventario(InventarioBodega, dAjuste)
            If Not Err Then
                ' The same object now receives the destination key, overwriting the origin key
                ' loaded above.
                dNumeroRegistros = _CuentaInventarioBodega(InventarioBodega, IDEstadoCalidad)
                If Not Err Then
                    If dNumeroRegistros > 0 Then
                        'hay que modificar la ubicación de destino inventario
                        InventarioBodega.SeleccionaProceso()
                        If Not InventarioBodega.Err Then
                            'Ajuste a INVENTARIO DEL LUGAR DE DESTINO 
                            Call _ModificaInventarioBodegaInventario(InventarioBodega, Cantidad)
                        Else
                            _Err = InventarioBodega.Err
                            _ErrorStr = InventarioBodega.ErrorStr
                        End If
                    Else
                        'hay que agregar la ubicacion de destino inventario
                        'Ajuste a INVENTARIO DEL LUGAR DE DESTINO 
                        Call _AgregaInventarioBodega(InventarioBodega)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Frees assigned stock so that Cantidad fits. The available amount is Inventario minus
    ''' Asignado, and the shortfall is Cantidad minus that amount. Example: Inventario 100, Asignado
    ''' 80 and Cantidad 50 give 20 available and a shortfall of 30, so -30 is sent with the mode
    ''' Asignado.
    ''' </summary>
    Private Sub _ModificaInventarioBodegaAsignado(ByVal InventarioBodega As InventarioBodega_Class, ByVal dAjuste As Double)
        'Función que modifica la cantidad de un registro determinado de la tabla InventarioBodega
        Dim dDisponible As Double
        Dim Resultado As Double

        dDisponible = InventarioBodega.Inventario - InventarioBodega.Asignado
        Resultado = dAjuste - dDisponible
        InventarioBodega.Asignado = -1 * Resultado
        InventarioBodega.Modifica(InventarioBodega_Class.TipoModificacion.Asignado)
        If Not InventarioBodega.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Makes sure Cantidad is available on the origin row. When Cantidad is at most Inventario
    ''' minus Asignado, nothing changes (for example 100 on hand, 60 assigned, 30 requested).
    ''' Otherwise assigned stock is reduced through _ModificaInventarioBodegaAsignado. It runs
    ''' before the inventory move, which reloads the row.
    ''' </summary>
    Private Sub _AjustaAsignadoInventarioBodega(ByRef InventarioBodega As InventarioBodega_Class)
        Dim Disponible As Double

        InventarioBodega.Comando = _Conjunto.Comando
        _DatosInventarioBodega(_Conjunto.IDEstadoCalidad, InventarioBodega)
        If Not Err Then
            Disponible = InventarioBodega.Inventario - InventarioBodega.Asignado
            If Cantidad <= Disponible Then
                _Err = False
                _ErrorStr = Nothing
            Else
                Call _ModificaInventarioBodegaAsignado(InventarioBodega, Cantidad)
            End If
        End If
    End Sub
#End Region
#Region "Criterios de surtido"
    ''' <summary>
    ''' Loads the product's picking criteria into _CriterioSurtido. Every inventory key built later
    ''' depends on them, so this runs before any inventory read. On failure the previous criteria
    ''' are kept and _Err is set.
    ''' </summary>
    Private Sub _DatosCriterioSurtido()
        'Procedimiento que recupera los criterios de surtido del producto
        Dim CriterioSurtidoBO As New CriterioSurtido_Class
        With CriterioSurtidoBO
            .IDCompania = _Conjunto.IDCompania
            .IDProducto = _Conjunto.IDProducto
            .SeleccionaProceso()
            If Not .Err Then
                _CriterioSurtido.Reinicia()
                _CriterioSurtido.AsignaCriterioSurtido(CriterioSurtidoBO)
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        'liberamos recursos 
        CriterioSurtidoBO = Nothing
    End Sub
#End Region
#Region "Rutinas de Control de Calidad"
    ''' <summary>
    ''' Inventory half of a control: criteria first, then availability on the origin row, then the
    ''' move to the destination state. Each step runs only if the previous one left no error, and
    ''' one InventarioBodega object is shared across them.
    ''' </summary>
    Private Sub _ControlaInventarioBodega()
        Dim InventarioBodegaBO As New InventarioBodega_Class


        'recuperamos parametros 
        _DatosCriterioSurtido()
        If Not _Err Then
            Call _AjustaAsignadoInventarioBodega(InventarioBodegaBO)
            If Not _Err Then
                Call _AjustaInventarioBodegaInventario(InventarioBodegaBO)
            End If
        End If
        'liberamos recursos
        InventarioBodegaBO = Nothing
    End Sub
    ''' <summary>
    ''' The order of steps matters. The movement document comes first because its ID goes on every
    ''' log record. The inventory move follows while _Conjunto still holds the old state, then the
    ''' split or state change, and last the external interface call. Example with a conjunto of 100:
    ''' Cantidad 30 splits off 30, Cantidad 100 changes the state in place, and Cantidad 120 fails.
    ''' </summary>
    Private Sub _ControlCalidad()
        'Funcion que cambia el estado de calidad del pallet (si es toda la cantida del conjunto)
        'Si el estado de calidad solicitado es diferente al del conjunto, se procede a mandar a un nuevo estado de calidad
        'Crear conjunto con el nuevo estado de calidad y modificar  el estado de calidad del conjunto actual 
        Dim CommonBO As New Common_Class
        Dim DBNewBO As New DBNew_Class

        'genera documento de movimiento de inventario interno
        _AgregaDocumentoMovimientoInterno()
        If Not Err Then
            Call _ControlaInventarioBodega()
            If Not Err Then
                If Cantidad <> _Conjunto.Cantidad Then
                    'No es TODA la cantidad de pallet hay que ramificar el pallet 
                    'Si la cantidad del control de calidad es MENOR que la cantidad disponible por estado de calidad en el pallet
                    If Cantidad < _Conjunto.Cantidad Then
                        _NuevaEtiqueta = "SI" 'Se tiene que generar una nueva etiqueta
                        '1) Agrega una entrada por cada ramificación
                        _AgregaTransConjunto(TipoTransaccion.SalidaACalidad, _Conjunto.IDEstadoCalidad, Cantidad)
                        If Not Err Then
                            ' The split conjunto is created before the original is reduced, so a
                            ' failure here stops the call before the original is modified.
                            _AgregaConjunto()
                            If Not Err Then
                                '2)modifica la cantidad del conjunto original
                                Me._ModificaConjunto(-1 * Cantidad)
                            End If
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "La cantidad para mandar a estado de calidad no puede ser mayor a la cantidad del pallet"
                    End If
                Else
                    'Si que es TODA la cantidad del pallet
                    'modificar el estado de calidad 
                    Me._NuevaEtiqueta = "NO" 'Si es toda la cantidad del pallet no es necesario generar una nueva etiqueta
                    ' Whole-quantity path: both log records describe the same conjunto, first
                    ' leaving the old state and then entering the new one, before the state itself
                    ' is changed.
                    _AgregaTransConjunto(TipoTransaccion.SalidaACalidad, _Conjunto.IDEstadoCalidad, Cantidad)
                    If Not Err Then
                        _AgregaTransConjunto(TipoTransaccion.EntradaACalidad, IDEstadoCalidad, Cantidad)
                        'si el conjunto ya ha tenido estado de calidad, verificamos que el estado de calidad actual tenga un cambio permitido con el estado de calidad destino
                        If Not Err Then
                            'hay que ver si el conjunto ya tenido un estado de calidad
                            'si lo ha tenido, tenemos que usar cambios de calidad 
                            If _CuentaEstadoCalidad(_Conjunto.IDEstadoCalidad) > 0 Then
                                ' When CambiosCalidad lists any transition out of the current
                                ' state, the target must be one of them; when it lists none, the
                                ' state changes without this check. Example: with a single rule
                                ' from A to B, a move from A to C fails with "Cambio de Calidad no
                                ' permitido".
                                If _SeleccionaExistencia(_Conjunto.IDEstadoCalidad, IDEstadoCalidad).Tables(0).Rows.Count > 0 Then
                                    Me._ModificaConjunto(IDEstadoCalidad)
                                Else
                                    _Err = True
                                    _ErrorStr = "Cambio de Calidad no permitido"
                                End If
                            ElseIf Not Err Then
                                _ModificaConjunto(IDEstadoCalidad)
                            End If

                        End If
                    End If
                End If

                'Para el subproyecto indicado se genera el documento de cambio de calidad en la interfaz; continua solo si regresa "1"
                If Not Err Then
                    ' The external interface is called only for one fixed location code within one
                    ' specific subproject, and ObtieneSubProyecto is evaluated only when the
                    ' location matches. Any reply other than "1" becomes the error text, which
                    ' leads _Procesa or _Rollback to undo the transaction.
                    If _Conjunto.IDUbicacion = "100000" AndAlso ObtieneSubProyecto(_Conjunto.IDCompania) = "LORMETIX" Then
                        Dim Continuar As String
                        Continuar = _GeneraDocumentoCST()
                        If Not Continuar = "1" Then
                            _Err = True
                            _ErrorStr = Continuar
                        End If
                    End If
                End If
            End If
        End If
    End Sub
#End Region
#Region "Estado de Calidad"
    ''' <summary>
    ''' Returns the CambiosCalidad rows for one origin-to-destination pair; callers only test
    ''' whether the first table has rows. Quotes in both values are doubled so that they stay inside
    ''' the SQL literals. The connection's error state is copied unconditionally, so a successful
    ''' query here resets _Err.
    ''' </summary>
    Private Function _SeleccionaExistencia(ByVal EdoCalOrigen As String, ByVal EdoDestino As String) As DataSet
        Dim strConn As Object
        Dim strSql As String

        strConn = TipoDB("strConnSQL")
        strSql = "SELECT IDEstadoCalidadDestino from CambiosCalidad where IDEstadoCalidadOrigen='" & Replace(EdoCalOrigen, "'", "''") & "' "
        strSql = strSql & "AND IDEstadoCalidadDestino = '" & Replace(EdoDestino, "'", "''") & "'"
        _SeleccionaExistencia = strConn.SeleccionaDB(strSql, "CambioCalidad")
        'Si hubo error, salir 
        Me._Err = strConn.Err
        Me._ErrorStr = strConn.ErrorStr
        'Liberar recursos 
        strConn = Nothing
    End Function
    ''' <summary>
    ''' Counts the CambiosCalidad rules that leave the given state; 0 means the state has no
    ''' restrictions. A null count becomes Nothing, which is 0 for a Double. On error the result
    ''' stays 0 and _Err and _ErrorStr are set.
    ''' </summary>
    Private Function _CuentaEstadoCalidad(ByVal EdoCal As String) As Double
        Dim SelectRS As DataSet
        Dim SelectDT As DataTable
        Dim strConn As Object
        Dim strSql As String

        'Inicializa valores por omision
        _CuentaEstadoCalidad = 0

        'Inicializar variables locales
        strConn = TipoDB("strConnSQL")
        '/* Obtener conjuntos *****************************************************/
        strSql = "SELECT Count(*) AS nRegistros"
        strSql = strSql & " FROM CambiosCalidad"
        strSql = strSql & " WHERE IDEstadoCalidadOrigen = '" & Replace(EdoCal, "'", "''") & "'"
        SelectRS = strConn.SeleccionaDB(strSql, "CambioCalidad")

        'Si No Hubo Error Entonces...
        If Not strConn.err Then
            'Obtene referencia a la tabla provista
            SelectDT = SelectRS.Tables(0)

            'Si el Select Trajo Informacion
            If SelectDT.Rows.Count > 0 Then
                'Obtiene la informacion requerida
                _CuentaEstadoCalidad = IIf(SelectDT.Rows(0).IsNull("nRegistros"), Nothing, SelectDT.Rows(0)("nRegistros"))
            End If
        Else
            'En caso de error, establece variables de salida 
            Me._Err = strConn.Err
            Me._ErrorStr = strConn.ErrorStr
        End If

        'Libera Recursos 
        If Not SelectRS Is Nothing Then
            SelectRS.Dispose()
            SelectRS = Nothing
        End If
        If Not SelectDT Is Nothing Then
            SelectDT.Dispose()
            SelectDT = Nothing
        End If
    End Function

#End Region
#End Region
#Region "Apartar conjunto para control de calidad"
#Region "datos de entrada"
    ''' <summary>
    ''' Reserves the conjunto for the user. With no task row, one is created; a picking task is
    ''' taken over. A quality-control task already in process by the same user is accepted as is, so
    ''' repeating the reservation succeeds. Any other owner, state or task type stops with a
    ''' message.
    ''' </summary>
    Private Sub _ApartaDatosConjuntoTarea()
        Dim ConjuntoTareaBO As New ConjuntoTarea_Class
        Dim Cuenta As Integer
        With ConjuntoTareaBO
            .Comando = _Conjunto.Comando
            .IDConjunto = _Conjunto.IDConjunto
            'verificamos si existe el registro para ver si es un nuevo registro 
            Cuenta = .CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave)
            If Not .Err Then
                If Cuenta = 0 Then
                    'no existe el registro, hay que crearlo 
                    _AgregaConjuntoTarea()
                Else
                    'si existe el registro trae el registro 
                    .SeleccionaProceso()
                    If Not .Err Then
                        If .IDTipoTarea = ControlCalidad_Class.TipoTarea.Surtido_ApartadoXSurtido Then
                            'es un tipo de tarea de surtido, se cambia a tarea de control de calidad
                            _ModificaConjuntoTarea(ConjuntoTareaBO, ControlCalidad_Class.EstadoTarea.EnProcesoUsuario, IDUsuario)
                        ElseIf .IDTipoTarea = ControlCalidad_Class.TipoTarea.ControlCalidad Then
                            If .IDEstadoTarea = ControlCalidad_Class.EstadoTarea.EnProcesoUsuario Then
                                If .IDUsuario = IDUsuario Then
                                    _Err = False
                                    _ErrorStr = Nothing
                                Else
                                    _Err = True
                                    _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & .IDUsuario
                                End If
                            Else
                                _Err = True
                                _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " no se encuentra en un estado de tarea " & ControlCalidad_Class.EstadoTarea.EnProcesoUsuario.ToString
                            End If
                        Else
                            _Err = True
                            _ErrorStr = "No hay control de calidad porque el pallet " & _Conjunto.IDConjunto & " no se encuentra en un tipo de tarea " & ControlCalidad_Class.TipoTarea.ControlCalidad.ToString
                        End If
                    Else
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        'libera recursos
        ConjuntoTareaBO = Nothing
    End Sub
    ''' <summary>
    ''' Loads the conjunto by key through the transaction's command, then checks its task.
    ''' </summary>
    Private Sub _ApartaDatosConjunto()
        _Conjunto.IDConjunto = IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then
            _ApartaDatosConjuntoTarea()
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub

#End Region
#Region "Apartar Conjunto"
    ''' <summary>
    ''' The reservation runs in its own transaction: it is created here when InicioTransaccion is
    ''' "SI" and is committed or rolled back by _Procesa at the end.
    ''' </summary>
    Private Sub _ApartaConjunto()
        'Funcion que aparta el conjunto para control de calidad 
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _Conjunto.Comando = TransaccionDB.cmd
        'entradas
        _ApartaDatosConjunto()
        'proceso de transaccion
        Me._Procesa()
    End Sub
#End Region
#End Region
#Region "Revisa Inventario bodega asignado"
    ''' <summary>
    ''' Returns True when taking Cantidad out of the current-state row would leave less on hand than
    ''' is assigned. Example: Inventario 100, Asignado 80 and Cantidad 30 give 70, which is less
    ''' than 80, so True; Cantidad 20 gives 80, not less, so False. On any error it returns False
    ''' with _Err set.
    ''' </summary>
    Private Function _RevisaInventarioBodegaAsignado() As Boolean
        Dim InventarioBodegaBO As New InventarioBodega_Class

        'valida si hay diferencia entre El Inventario y Asignado
        _RevisaInventarioBodegaAsignado = False
        _DatosCriterioSurtido()
        If Not _Err Then
            _DatosInventarioBodega(_Conjunto.IDEstadoCalidad, InventarioBodegaBO)
            If Not Err Then
                If InventarioBodegaBO.Inventario - Cantidad < InventarioBodegaBO.Asignado Then
                    _RevisaInventarioBodegaAsignado = True
                Else
                    _RevisaInventarioBodegaAsignado = False
                End If
            End If
        End If
        InventarioBodegaBO = Nothing
    End Function
#End Region
#Region "revisa el control de calidad de un conjunto"
#Region "datos de entrada"
    ''' <summary>
    ''' Check path behind RevisaControlCalidadConjunto. It loads the conjunto, applies the same task
    ''' and location checks as the control itself, then runs the assigned-stock test.
    ''' </summary>
    Private Function _RevisaControlCalidadConjunto() As Boolean
        _RevisaControlCalidadConjunto = False
        _DatosConjunto()
        If Not _Err Then
            _RevisaControlCalidadConjunto = _RevisaInventarioBodegaAsignado()
        End If
        'liberamos recursos
        _Conjunto = Nothing
    End Function
    ''' <summary>
    ''' The location is looked up by the conjunto's warehouse and its current IDUbicacion.
    ''' </summary>
    Private Sub _ValidaUbicacion()
        Dim UbicacionBO As New Ubicacion_Class
        'validamos si la ubicacion esta bloqueada o no
        With UbicacionBO
            .IDBodega = _Conjunto.IDBodega
            .IDUbicacion = _Conjunto.IDUbicacion
            .SeleccionaProceso()
            If Not .Err Then
                If .IDBloqueo = Bloqueo.SinBloqueo Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "No se puede realizar el control de calidad porque la ubicacion se encuentra bloqueada"
                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        'liberamos recursos
        UbicacionBO = Nothing
    End Sub
    ''' <summary>
    ''' Task check for the control. No row, or a picking task, lets it proceed. Any other task type
    ''' is accepted only while it is EnProcesoUsuario and owned by the same user, so a conjunto this
    ''' user has reserved passes.
    ''' </summary>
    Private Sub _DatosConjuntoTarea()
        Dim ConjuntoTareaBO As New ConjuntoTarea_Class
        Dim Cuenta As Integer
        With ConjuntoTareaBO
            .IDConjunto = _Conjunto.IDConjunto
            'verificamos si existe el registro para ver si es un nuevo registro 
            Cuenta = .CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave)
            If Not .Err Then
                If Cuenta = 0 Then
                    'no hay registro en la tabla ConjuntoTarea, el pallet esta en un buen estado
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    'si existe el registro trae el registro 
                    .SeleccionaProceso()
                    If Not .Err Then
                        If .IDTipoTarea = ControlCalidad_Class.TipoTarea.Surtido_ApartadoXSurtido Then
                            'hay registro en la tabla ConjuntoTarea , es de surtido , el pallet esta en un buen estado
                            _Err = False
                            _ErrorStr = Nothing
                        Else
                            'hay registro en la tabla ConjuntoTarea
                            If .IDEstadoTarea = ControlCalidad_Class.EstadoTarea.EnProcesoUsuario Then
                                If .IDUsuario = IDUsuario Then
                                    _Err = False
                                    _ErrorStr = Nothing
                                Else
                                    _Err = True
                                    _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & .IDUsuario
                                End If
                            Else
                                _Err = True
                                _ErrorStr = "No hay control de calidad porque el pallet " & _Conjunto.IDConjunto & " esta en movimiento en conjunto tarea"
                            End If
                        End If
                    Else
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        'libera recursos
        ConjuntoTareaBO = Nothing
    End Sub
    ''' <summary>
    ''' Loads the conjunto, then checks its task and its location; both must pass before
    ''' _ControlCalidad runs.
    ''' </summary>
    Private Sub _DatosConjunto()
        _Conjunto.IDConjunto = IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then
            _DatosConjuntoTarea()
            If Not _Err Then
                Call _ValidaUbicacion()
            End If
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub

#End Region
#Region "Control de Calidad de Conjunto"
    ''' <summary>
    ''' Variant that does its own closing. Processing runs, then _Procesa closes the transaction
    ''' whatever FinTransaccion holds, and the label file is written only after a successful commit.
    ''' </summary>
    Private Sub _ControlCalidadConjunto(ByVal bUnConjunto As Boolean)
        'Funcion que implementa el proceso de control de calidad 
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        _Conjunto.Comando = TransaccionDB.cmd
        _DatosConjunto()
        If Not _Err Then
            'El pallet esta disponible
            _ControlCalidad()
            If Not _Err Then
                'Creando un nuevo conjunto 
                If Me._NuevaEtiqueta = "SI" Then
                    If IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna Then
                        _ControlaEtiqueta()
                    End If
                End If
            End If
        End If
        _Procesa()

        'GENERA ARCHIVO DONDE ESTE CAMPO NO SEA NULO
        If (Not _Err) AndAlso (IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna) AndAlso (CadenaEtiqueta <> Nothing) Then
            _EtiquetaArchivo()
        End If
    End Sub
    ''' <summary>
    ''' Variant for a transaction the caller controls. The control runs only when FinTransaccion is
    ''' "NO"; it leaves the transaction open and rolls it back on error. With "SI" this call does no
    ''' processing: it only commits or rolls back, then writes the label file from the
    ''' CadenaEtiqueta the caller passed in.
    ''' </summary>
    Private Sub _ControlCalidadConjunto()
        'Funcion que implementa el proceso de control de calidad 
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        If FinTransaccion = "NO" Then
            _Conjunto.Comando = TransaccionDB.cmd
            _DatosConjunto()
            If Not _Err Then
                'El pallet esta disponible
                _ControlCalidad()
                If Not _Err Then
                    'Creando un nuevo conjunto 
                    If Me._NuevaEtiqueta = "SI" Then
                        If IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna Then
                            _ControlaEtiqueta()
                        End If
                    End If
                End If
            End If
        End If

        If FinTransaccion = "SI" Then
            _Procesa()
            '//GENERA ARCHIVO DONDE ESTE CAMPO NO SEA NULO
            If (Not _Err) AndAlso (IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna) AndAlso (CadenaEtiqueta <> Nothing) Then
                _EtiquetaArchivo()
            End If
        Else
            If _Err Then
                _Rollback()
            End If
        End If
    End Sub
#End Region
#End Region
#Region "Revisa Control Calidad"
    ''' <summary>
    ''' Sends the quality change for this conjunto and product to the external interface, with the
    ''' target state and a fixed "A" argument. It returns the reply text unchanged, and
    ''' _ControlCalidad treats "1" as success.
    ''' </summary>
    Private Function _GeneraDocumentoCST() As String
        Dim EasywmsBO As InterfazEasyWMS = New InterfazEasyWMS
        _GeneraDocumentoCST = EasywmsBO.CambioCalidad(_Conjunto.IDProducto, _Conjunto.IDConjunto, IDEstadoCalidad, "A")
    End Function
#End Region
#Region "Rechaza conjunto para control de calidad"
#Region "datos de entrada"
    ''' <summary>
    ''' Release check: the task row must be a quality-control task in EnProcesoUsuario owned by this
    ''' user, and only then is it deleted. Otherwise the message names the owner, or the expected
    ''' type or state.
    ''' </summary>
    Private Sub _RechazaDatosConjuntoTarea()
        Dim ConjuntoTareaBO As New ConjuntoTarea_Class
        With ConjuntoTareaBO
            .Comando = _Conjunto.Comando
            .IDConjunto = _Conjunto.IDConjunto
            .SeleccionaProceso()
            If Not .Err Then
                If .IDTipoTarea = ControlCalidad_Class.TipoTarea.ControlCalidad Then
                    If .IDEstadoTarea = ControlCalidad_Class.EstadoTarea.EnProcesoUsuario Then
                        If .IDUsuario = IDUsuario Then
                            _EliminaConjuntoTarea(ConjuntoTareaBO)
                        Else
                            _Err = True
                            _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & .IDUsuario
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " no se encuentra en un estado de tarea " & ControlCalidad_Class.EstadoTarea.EnProcesoUsuario.ToString
                    End If
                Else
                    _Err = True
                    _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " no se encuentra en un tipo de tarea " & ControlCalidad_Class.TipoTarea.ControlCalidad.ToString
                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        'libera recursos
        ConjuntoTareaBO = Nothing
    End Sub
    ''' <summary>
    ''' Loads the conjunto by key through the transaction's command before checking its task.
    ''' </summary>
    Private Sub _RechazaDatosConjunto()
        _Conjunto.IDConjunto = IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then
            _RechazaDatosConjuntoTarea()
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub
#End Region
#Region "Rechaza Conjunto"
    ''' <summary>
    ''' Follows the same transaction pattern as _ApartaConjunto: create the transaction when "SI",
    ''' load and delete the task, then commit or roll back.
    ''' </summary>
    Private Sub _RechazaConjunto()
        'Funcion que rechaza el conjunto para control de calidad 
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _Conjunto.Comando = TransaccionDB.cmd
        'entradas
        _RechazaDatosConjunto()
        'proceso de transaccion
        Me._Procesa()
        'liberamos recursos
        _Conjunto = Nothing
    End Sub
#End Region
#End Region
#Region "Metodos Publicos"
    ''' <summary>
    ''' Checks both IDs, then reserves in a new transaction that this call also commits. Each
    ''' failing check overwrites _ErrorStr, so with both IDs empty the reported message is "Falta el
    ''' IDUsuario". An empty string counts as Nothing here.
    ''' </summary>
    Public Sub ApartaConjuntoParaControlCalidad(ByVal sIDConjunto As String, ByVal sIDUsuario As String)
        Me._Err = False
        Me._ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If Not _Err Then
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            Call _ApartaConjunto()
            'liberamos recursos
            _Conjunto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Reports whether the control would cut into assigned stock. It returns False both when there
    ''' is no conflict and on any error, so a False result must be read together with the error
    ''' state. No transaction is opened.
    ''' </summary>
    Public Function RevisaControlCalidadConjunto(ByVal sIDConjunto As String, ByVal dCantidad As Double) As Boolean
        RevisaControlCalidadConjunto = False
        Me._Err = False
        Me._ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If dCantidad = Nothing And dCantidad <> Nothing Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If
        ' SI No Hubo Error...
        If Not _Err Then
            Me.IDConjunto = sIDConjunto
            Me.Cantidad = dCantidad
            RevisaControlCalidadConjunto = _RevisaControlCalidadConjunto()
            _Conjunto = Nothing
        End If
    End Function
    ''' <summary>
    ''' Simplest control overload: it opens and commits its own transaction and clears
    ''' CadenaEtiqueta first. For Integer parameters, Nothing means 0, so a role or print level of 0
    ''' is rejected; the last failing check sets the message.
    ''' </summary>
    Public Sub ControlCalidadConjunto(ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal iIDMotivoControlCalidad As Integer, ByVal sIDEstadoCalidad As String, ByVal dCantidad As Double, _
                                        ByVal iIDRol As Integer, ByVal sObservacion As String, ByVal iIDNivelImpresionEtiqueta As Integer)
        Me._Err = False
        Me._ErrorStr = Nothing
        'valida si el parámetro está vacío 
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDMotivoControlCalidad = Nothing And iIDMotivoControlCalidad <> Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDMotivoControlCalidad"
        End If
        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If
        If dCantidad = Nothing And dCantidad <> Nothing Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        ' SI No Hubo Error...
        If Not _Err Then
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.IDMotivoControlCalidad = iIDMotivoControlCalidad
            Me.IDEstadoCalidad = sIDEstadoCalidad
            Me.Cantidad = dCantidad
            Me.IDRol = iIDRol
            Me.Observacion = sObservacion
            Me.CadenaEtiqueta = Nothing
            Me.IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            Call _ControlCalidadConjunto(True)
            _Conjunto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Overload that chains into a caller's transaction; with InicioTransaccion "NO" the caller
    ''' must pass TransaccionDB. The label string and extension go in and come back ByRef. A
    ''' finishing call with FinTransaccion "SI" can therefore write the file for a label built in an
    ''' earlier call.
    ''' </summary>
    Public Sub ControlCalidadConjunto(ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal iIDMotivoControlCalidad As Integer, ByVal sIDEstadoCalidad As String, ByVal dCantidad As Double, _
                                        ByVal iIDRol As Integer, ByVal sObservacion As String, ByVal iIDNivelImpresionEtiqueta As Integer, ByRef sCadenaEtiqueta As String, ByRef sExtension As String, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)
        Me._Err = False
        Me._ErrorStr = Nothing
        'valida si el parámetro está vacío 
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDMotivoControlCalidad = Nothing And iIDMotivoControlCalidad <> Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDMotivoControlCalidad"
        End If
        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If
        If dCantidad = Nothing And dCantidad <> Nothing Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If

        'valida si los parámetros de la transacción son correctos 
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        If sInicioTransaccion = "NO" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        ' SI No Hubo Error...
        If Not _Err Then
            'pasa parámetros 
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.IDMotivoControlCalidad = iIDMotivoControlCalidad
            Me.IDEstadoCalidad = sIDEstadoCalidad
            Me.Cantidad = dCantidad
            Me.IDRol = iIDRol
            Me.Observacion = sObservacion
            Me.CadenaEtiqueta = sCadenaEtiqueta
            Me.Extension = sExtension
            Me.IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            Me.InicioTransaccion = sInicioTransaccion
            Me.FinTransaccion = sFinTransaccion
            Me.TransaccionDB = oTransaccionDB
            _ControlCalidadConjunto()
            ' The transaction, label string and extension are copied back so that the caller can
            ' continue or close the same transaction.
            oTransaccionDB = Me.TransaccionDB
            sCadenaEtiqueta = Me.CadenaEtiqueta
            sExtension = Me.Extension
            _Conjunto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Overload that always runs the control with the caller's transaction settings. It commits
    ''' only when FinTransaccion is "SI"; otherwise it leaves the transaction open and rolls back
    ''' only on error. The label string starts empty and is not returned.
    ''' </summary>
    Public Sub ControlCalidadConjunto(ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal iIDMotivoControlCalidad As Integer, ByVal sIDEstadoCalidad As String, ByVal dCantidad As Double, _
                                        ByVal iIDRol As Integer, ByVal sObservacion As String, ByVal iIDNivelImpresionEtiqueta As Integer, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object, Optional ByVal sDocumentoReferencia As String = Nothing)
        Me._Err = False
        Me._ErrorStr = Nothing
        'valida si el parámetro está vacío 
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDMotivoControlCalidad = Nothing And iIDMotivoControlCalidad <> Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDMotivoControlCalidad"
        End If
        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If
        If dCantidad = Nothing And dCantidad <> Nothing Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If

        'valida si los parámetros de la transacción son correctos
        If sInicioTransaccion = "NO" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        ' SI No Hubo Error...
        If Not _Err Then
            'pasa parámetros 
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.IDMotivoControlCalidad = iIDMotivoControlCalidad
            Me.IDEstadoCalidad = sIDEstadoCalidad
            Me.Cantidad = dCantidad
            Me.IDRol = iIDRol
            Me.Observacion = sObservacion
            Me.CadenaEtiqueta = Nothing
            Me.IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            Me.InicioTransaccion = sInicioTransaccion
            Me.FinTransaccion = sFinTransaccion
            Me.TransaccionDB = oTransaccionDB
            Call _ControlCalidadConjunto(True, True)
            oTransaccionDB = Me.TransaccionDB
            _Conjunto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Works like the single-flag variant, but closing depends on FinTransaccion. "SI" commits or
    ''' rolls back and may write the label file; any other value keeps the transaction open and
    ''' rolls back only on error.
    ''' </summary>
    Private Sub _ControlCalidadConjunto(ByVal bUnConjunto As Boolean, ByVal bTransaccion As Boolean)
        'Funcion que implementa el proceso de control de calidad 
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        _Conjunto.Comando = TransaccionDB.cmd
        _DatosConjunto()

        If Not _Err Then
            'El pallet esta disponible
            _ControlCalidad()
            If Not _Err Then
                'Creando un nuevo conjunto 
                If Me._NuevaEtiqueta = "SI" Then
                    If IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna Then
                        _ControlaEtiqueta()
                    End If
                End If
            End If
        End If

        If FinTransaccion = "SI" Then
            _Procesa()
            '//GENERA ARCHIVO DONDE ESTE CAMPO NO SEA NULO
            If (Not _Err) AndAlso (IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna) AndAlso (CadenaEtiqueta <> Nothing) Then
                _EtiquetaArchivo()
            End If
        Else
            If _Err Then
                _Rollback()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks both IDs, then releases the reservation in its own committed transaction; the last
    ''' failing check sets the message.
    ''' </summary>
    Public Sub RechazaConjuntoParaControlCalidad(ByVal sIDConjunto As String, ByVal sIDUsuario As String)

        Me._Err = False
        Me._ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If Not _Err Then
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            Call _RechazaConjunto()
            _Conjunto = Nothing
        End If

    End Sub
#End Region
#Region "Constructor"
    ''' <summary>
    ''' Creates the only _Conjunto this instance will have; the public methods release it.
    ''' </summary>
    Public Sub New()
        _Conjunto = New Conjunto_Class
    End Sub
#End Region
End Class
