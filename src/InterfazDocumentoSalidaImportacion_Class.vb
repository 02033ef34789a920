' Imports pending outbound documents and their detail lines from the staging entities
' DocumentoSalidaImportacion and DetalleSalidaImportacion into the system entities DocumentoSalida
' and DetalleSalida. The public entry DocumentoSalidaImportacion first cancels old staging rows.
' It then optionally initializes detail quantities, returns staging rows in error state 4 to state
' 1, and walks the selected headers up to a configured maximum per run. Each header is validated,
' then inserted or updated in one database transaction together with its lines, which are added,
' changed or deleted, or have their stock assignment undone. Every step reports through the
' inherited _Err and _ErrorStr fields and the log, so each caller tests _Err after a call, and the
' outcome held in _IDEstadoInterfaz is written back onto the staging rows.
Imports System.Configuration

Public Class InterfazDocumentoSalidaImportacion_Class
    Inherits InterfazComun_Class

    ''' <summary>
    ''' Values compared against DetalleSalida.IDEstadoAsignacion in
    ''' _ValidaEstadoCantidadDetalleSalida, where PorAsignar is handled on its own and every other
    ''' value takes the path that releases the assigned quantity.
    ''' </summary>
    Private Enum EstadoAsignacion
        PorAsignar = 1
        Asignado = 2
        AsignadoParcial = 3
        EnProceso = 4
    End Enum

    Private Enum EstadoSurtido
        PorSurtir = 1
        SurtidoParcial = 2
        SurtidoCompleto = 3
        SurtidoIncompleto = 4
        Surtiendo = 5
        Surtido = 6
    End Enum

#Region " Declaraciones y Metodos "

#Region "*** Metodos Privados ***"
    ''' <summary>
    ''' Actualiza los campos de IDEstadoInterfaz y FechaHora en la entidad DestalleSalidaImportacion
    ''' </summary>
    ''' <param name="_IDDocumentoSalida">ID del documento de Salida</param>
    ''' <param name="_FechaHoraCondicion">Fecha y Hora del registro que esta siendo consultada</param>
    ''' <remarks>Utilizado por la Interfaz de DocumentoSalidaImportacion</remarks>
    ''' Clase: DetalleSalidaImportacion_Class
    ''' Metodo: Modifica
    ''' Fecha: 29/Abril/2009
    Private Sub _MarcaDetalleSalidaImportacion(ByVal _IDDocumentoSalida As String, ByVal _FechaHoraCondicion As DateTime)
        ' Writes the run's outcome onto the staging lines of one document. The condition fields
        ' pass state 1 and the header's registration time as FechaHoraInicial, and the new values
        ' come from the inherited _IDEstadoInterfaz and _FechaHora. No Comando from _TransaccionDB
        ' is assigned here, and the caller runs it after the transaction has been committed or
        ' rolled back and released.
        Dim DetalleSalidaImportacion As New DetalleSalidaImportacion_Class

        DetalleSalidaImportacion.IDDocumentoSalida = _IDDocumentoSalida
        DetalleSalidaImportacion.IDEstadoInterfazCondicion = 1
        DetalleSalidaImportacion.FechaHoraInicial = _FechaHoraCondicion
        DetalleSalidaImportacion.IDEstadoInterfaz = _IDEstadoInterfaz
        DetalleSalidaImportacion.FechaHora = _FechaHora

        DetalleSalidaImportacion.Modifica(DetalleSalidaImportacion_Class.TipoModificacion.CondicionDoctoEdoIntFecha)

        ' A failure here only records and logs the error; the status the caller already chose for
        ' the document is not recalculated.
        If DetalleSalidaImportacion.Err Then
            _Err = DetalleSalidaImportacion.Err
            _ErrorStr = DetalleSalidaImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DetalleSalidaImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Actualiza los campos de IDEstadoInterfaz y FechaHora en la entidad DocumentoSalidaImportacion
    ''' </summary>
    ''' <param name="_IDDocumentoSalida">ID del documento de Salida</param>
    ''' <param name="_FechaHoraCondicion">Fecha y Hora del registro que esta siendo consultada</param>
    ''' <remarks>Utilizado por la Interfaz de DocumentoSalidaImportacion</remarks>
    ''' Clase: DocumentoSalidaImportacion_Class
    ''' Metodo: Modifica
    ''' Fecha: 29/Abril/2009
    Private Sub _MarcaDocumentoSalidaImportacion(ByVal _IDDocumentoSalida As String, ByVal _FechaHoraCondicion As DateTime)
        ' Uses the same condition as _MarcaDetalleSalidaImportacion, but on the header row first.
        ' The lines are marked only when the header update succeeded, so a header failure leaves
        ' the staging lines untouched.
        Dim DocumentoSalidaImportacion As New DocumentoSalidaImportacion_Class

        DocumentoSalidaImportacion.IDDocumentoSalida = _IDDocumentoSalida
        DocumentoSalidaImportacion.IDEstadoInterfazCondicion = 1
        DocumentoSalidaImportacion.FechaHoraInicial = _FechaHoraCondicion
        DocumentoSalidaImportacion.IDEstadoInterfaz = _IDEstadoInterfaz
        DocumentoSalidaImportacion.FechaHora = _FechaHora

        DocumentoSalidaImportacion.Modifica(DocumentoSalidaImportacion_Class.TipoModificacion.CondicionDoctoEdoIntFecha)

        If Not DocumentoSalidaImportacion.Err Then
            _MarcaDetalleSalidaImportacion(_IDDocumentoSalida, _FechaHoraCondicion)
            ' The state read here is the one assigned above from _IDEstadoInterfaz; 2, 4 and 9
            ' each get a log line, and any other value is marked without one.
            Select Case DocumentoSalidaImportacion.IDEstadoInterfaz
                Case 2
                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "---> Importado")

                Case 4
                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "---> Error Importacion")

                Case 9
                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "---> Cuarentena")

            End Select

        Else
            _Err = DocumentoSalidaImportacion.Err
            _ErrorStr = DocumentoSalidaImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DocumentoSalidaImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Elimina un documento de Salida sin detalles de Salida
    ''' </summary>
    ''' <param name="DetalleSalida">Entidad Detalle de Salida</param>
    ''' <param name="_IDProducto">ID del producto cuando se marco para eliminar el documento</param>
    ''' Clase:              DetalleSalida_Class
    ''' Metodos:            CuentaPorCondicion, Elimina
    Private Sub _RevisaDocumentoSalida(ByVal DetalleSalida As DetalleSalida_Class, ByVal _IDProducto As String)
        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim Cuenta As Double

        Cuenta = DetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorDocumento)

        If Not DetalleSalida.Err Then
            If Cuenta > 0 Then
                _Err = False
                _ErrorStr = Nothing

            Else
                ' The delete uses the command of the open transaction, the same one the line
                ' deletion used, so both fall under the later _Procesa or _Rollback.
                DocumentoSalida.Comando = _TransaccionDB.cmd
                DocumentoSalida.IDDocumentoSalida = DetalleSalida.IDDocumentoSalida

                DocumentoSalida.Elimina()

                If Not DocumentoSalida.Err Then
                    _Err = False
                    _ErrorStr = Nothing

                    ' Both log lines are written only on the path where the header was removed;
                    ' while lines remain, nothing is logged.
                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... Productos del documento " & DocumentoSalida.IDDocumentoSalida & " eliminados")
                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... Documento " & DocumentoSalida.IDDocumentoSalida & " eliminado")

                Else
                    _Err = DocumentoSalida.Err
                    _ErrorStr = DocumentoSalida.ErrorStr
                End If
            End If

        Else
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DocumentoSalida = Nothing
    End Sub

    ''' <summary>
    ''' Elimina un Detalle de Salida
    ''' </summary>
    ''' <param name="DetalleSalidaImportacion">Entidad DetalleSalidaImportacion</param>
    Private Sub _EliminaDetalleSalida(ByVal DetalleSalidaImportacion As DetalleSalidaImportacion_Class)
        ' Deletes the system line identified by document, line and sub-line from the staging row.
        ' It is reached when an existing line arrives without a positive imported quantity. On
        ' success it checks whether the header has become empty; on failure it sets the quarantine
        ' state.
        Dim DetalleSalida As New DetalleSalida_Class

        DetalleSalida.Comando = _TransaccionDB.cmd
        ' The document key is trimmed here and in the other helpers that build DetalleSalida keys,
        ' so trailing blanks in the staging key do not reach the queries.
        DetalleSalida.IDDocumentoSalida = DetalleSalidaImportacion.IDDocumentoSalida.Trim
        DetalleSalida.IDDetalleSalida = DetalleSalidaImportacion.IDDetalleSalida
        DetalleSalida.IDSubDetalleSalida = DetalleSalidaImportacion.IDSubDetalleSalida

        DetalleSalida.Elimina()

        If Not DetalleSalida.Err Then
            _RevisaDocumentoSalida(DetalleSalida, DetalleSalidaImportacion.IDProducto)
        Else
            ' Setting _IDEstadoInterfaz makes _ValidaDocumentoSalidaImportacion keep the
            ' quarantine state instead of replacing it with the generic import-error state after
            ' the rollback.
            _IDEstadoInterfaz = EstadoInterfaz.Cuarentena
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, _ErrorStr)
        End If

        DetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Modifica la entidad DetalleSalida
    ''' </summary>
    ''' <param name="DetalleSalidaImportacion">Entidad DetalleSalidaImportacion</param>
    ''' Clase:              DetalleSalida_Class
    ''' Metodo:             Modifica
    Private Sub _ModificaDetalleSalida(ByVal DetalleSalidaImportacion As DetalleSalidaImportacion_Class)
        ' Loads the current system line first, then overwrites only the two quantities, the
        ' observation and both notes from the staging row. Product, lot, container and every other
        ' property keep what SeleccionaProceso loaded.
        Dim DetalleSalida As New DetalleSalida_Class

        DetalleSalida.Comando = _TransaccionDB.cmd
        DetalleSalida.IDDocumentoSalida = DetalleSalidaImportacion.IDDocumentoSalida.Trim
        DetalleSalida.IDDetalleSalida = DetalleSalidaImportacion.IDDetalleSalida
        DetalleSalida.IDSubDetalleSalida = DetalleSalidaImportacion.IDSubDetalleSalida

        DetalleSalida.SeleccionaProceso()

        If Not DetalleSalida.Err Then
            DetalleSalida.CantidadImportada = DetalleSalidaImportacion.CantidadImportada
            DetalleSalida.CantidadRequerida = DetalleSalidaImportacion.CantidadRequerida
            DetalleSalida.Observacion = DetalleSalidaImportacion.Observacion
            DetalleSalida.Nota1 = DetalleSalidaImportacion.Nota1
            DetalleSalida.Nota2 = DetalleSalidaImportacion.Nota2

            ' The update runs on the transaction command, so it is committed or rolled back with
            ' the rest of the document.
            DetalleSalida.Modifica()

            If Not DetalleSalida.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = DetalleSalida.Err
                _ErrorStr = DetalleSalida.ErrorStr
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
            End If

        Else
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Registra un DetalleSalida
    ''' </summary>
    ''' <param name="DetalleSalidaImportacion">Entidad DetalleSalidaImportacion</param>
    ''' <remarks>Utilizado por la interfaz de DocumentoSalidaImportacion</remarks>
    Private Sub _RegistraDetalleSalidaImportacion(ByVal DetalleSalidaImportacion As DetalleSalidaImportacion_Class)
        ' Inserts a new system line with every field copied from the staging row. It is reached
        ' when no line with the same document, line and sub-line key exists. An insert failure
        ' sets the quarantine state, as the header insert does.
        Dim DetalleSalida As New DetalleSalida_Class

        DetalleSalida.Comando = _TransaccionDB.cmd
        DetalleSalida.IDDocumentoSalida = DetalleSalidaImportacion.IDDocumentoSalida.Trim
        DetalleSalida.IDDetalleSalida = DetalleSalidaImportacion.IDDetalleSalida
        DetalleSalida.IDSubDetalleSalida = DetalleSalidaImportacion.IDSubDetalleSalida
        DetalleSalida.IDCompania = DetalleSalidaImportacion.IDCompania
        DetalleSalida.IDProducto = DetalleSalidaImportacion.IDProducto.Trim
        DetalleSalida.IDTipoContenedor = DetalleSalidaImportacion.IDTipoContenedor
        DetalleSalida.Lote = DetalleSalidaImportacion.Lote
        DetalleSalida.IDTipoLote = DetalleSalidaImportacion.IDTipoLote
        DetalleSalida.UnidadXCaja = DetalleSalidaImportacion.UnidadXCaja
        DetalleSalida.CajaXConjunto = DetalleSalidaImportacion.CajaXConjunto
        DetalleSalida.IDMotivoCancelacion = DetalleSalidaImportacion.IDMotivoCancelacion
        DetalleSalida.IDEstadoCalidad = DetalleSalidaImportacion.IDEstadoCalidad
        DetalleSalida.IDProcedencia = DetalleSalidaImportacion.IDProcedencia
        DetalleSalida.IDEmbarque = DetalleSalidaImportacion.IDEmbarque
        DetalleSalida.IDDetalleEmbarque = DetalleSalidaImportacion.IDDetalleEmbarque
        DetalleSalida.CantidadImportada = DetalleSalidaImportacion.CantidadImportada
        DetalleSalida.CantidadRequerida = DetalleSalidaImportacion.CantidadRequerida
        DetalleSalida.CantidadAsignada = DetalleSalidaImportacion.CantidadAsignada
        DetalleSalida.CantidadCargada = DetalleSalidaImportacion.CantidadCargada
        DetalleSalida.Observacion = DetalleSalidaImportacion.Observacion
        DetalleSalida.Nota1 = DetalleSalidaImportacion.Nota1
        DetalleSalida.Nota2 = DetalleSalidaImportacion.Nota2
        DetalleSalida.FacturaCliente = DetalleSalidaImportacion.FacturaCliente

        ' On success _Err is cleared, which lets the line loop in _DatosDetalleSalidaImportacion
        ' advance to the next row.
        DetalleSalida.Agrega()

        If Not DetalleSalida.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _IDEstadoInterfaz = EstadoInterfaz.Cuarentena
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Desasigna una cantidad asignada
    ''' </summary>
    ''' <param name="_IDDocumentoSalida">ID del documento de Salida</param>
    ''' <param name="_IDDetalleSalida">ID del Detalle de Salida</param>
    ''' <param name="_IDSubDetalleSalida">ID del Sub Detalle de Salida</param>
    ''' <returns>Bandera booleana de éxito de la operación</returns>
    ''' <remarks>Utilizado por la interfaz DocumentoSalidaImportacion</remarks>
    Private Function _DesasignacionDetalleSalida(ByVal _IDDocumentoSalida As String, ByVal _IDDetalleSalida As Integer, ByVal _IDSubDetalleSalida As Integer) As Boolean
        ' Undoes the stock assignment of one line through AsignaExistencia_Class, handing it the
        ' whole _TransaccionDB object rather than only its command. It returns True only on
        ' success; on failure it leaves _Err and _ErrorStr set without writing to the log.
        Dim AsignaExistencia As New AsignaExistencia_Class
        Dim _Bandera As Boolean = False

        AsignaExistencia.IDDocumentoSalida = _IDDocumentoSalida
        AsignaExistencia.IDDetalleSalida = _IDDetalleSalida
        AsignaExistencia.IDSubDetalleSalida = _IDSubDetalleSalida

        AsignaExistencia.DesAsignaDetalleSalida(_TransaccionDB)

        If Not AsignaExistencia.Err Then
            _Err = False
            _ErrorStr = Nothing
            _Bandera = True
        Else
            _Err = AsignaExistencia.Err
            _ErrorStr = AsignaExistencia.ErrorStr
        End If

        Return _Bandera
    End Function

    ''' <summary>
    ''' Valida el estado de asignación y partido
    ''' </summary>
    ''' <param name="_IDDocumentoSalida">ID del documento de Salida</param>
    ''' <param name="_IDDetalleSalida">ID del Detalle de Salida</param>
    ''' <param name="_IDSubdetalleSalida">ID del Sub Detalle de Salida</param>
    ''' <returns>Bandera Booleana de Éxito de la operación</returns>
    ''' <remarks>Utilizado por la interfaz de DocumentoSalidaImportacion</remarks>
    ''' Clase: DetalleSalida_Class
    ''' Metodo: SeleccionaProceso
    ''' Fecha:  1/Abr/2010
    Private Function _ValidaEstadoCantidadDetalleSalida(ByVal _IDDocumentoSalida As String, ByVal _IDDetalleSalida As Long, ByVal _IDSubdetalleSalida As Integer, ByVal _IDProducto As String) As Boolean
        ' Decides whether an existing line may be changed. Examples: PorAsignar with
        ' CantidadSurtida 0 or unset returns True. PorAsignar with CantidadSurtida 5 returns False
        ' and logs it. Asignado with CantidadAsignada 12 calls _DesasignacionDetalleSalida and
        ' returns its result. Asignado with CantidadAsignada 0 returns True without releasing
        ' anything.
        Dim DetalleSalida As New DetalleSalida_Class
        Dim _Bandera As Boolean = False

        DetalleSalida.Comando = _TransaccionDB.cmd
        DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
        DetalleSalida.IDDetalleSalida = _IDDetalleSalida
        DetalleSalida.IDSubDetalleSalida = _IDSubdetalleSalida

        DetalleSalida.SeleccionaProceso()

        If Not DetalleSalida.Err Then
            _Err = False
            _ErrorStr = Nothing
            If DetalleSalida.IDEstadoAsignacion = EstadoAsignacion.PorAsignar Then
                ' An unset CantidadSurtida is taken as 0, so a line in PorAsignar with no supply
                ' recorded passes.
                If IIf(DetalleSalida.CantidadSurtida = Nothing, 0, DetalleSalida.CantidadSurtida) = 0 Then
                    _Bandera = True
                Else
                    ' This False comes with _Err already cleared. Only this line is skipped; the
                    ' loop moves on and the document can still be committed.
                    _Bandera = False
                    _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoSalidaImportacion, "...... Producto " & _IDProducto & " la cantidad surtida es mayor a cero")
                End If
            Else
                ' Any assignment state other than PorAsignar needs the assigned quantity released
                ' before the line is changed or deleted; a release failure leaves _Err set, and
                ' the whole document is rolled back.
                If DetalleSalida.CantidadAsignada > 0 Then
                    _Bandera = _DesasignacionDetalleSalida(_IDDocumentoSalida, _IDDetalleSalida, _IDSubdetalleSalida)
                Else
                    _Bandera = True
                End If
            End If
        Else
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DetalleSalida = Nothing
        Return _Bandera
    End Function
    ''' <summary>
    ''' Revisa que existe un Detalle de Salida
    ''' </summary>
    ''' <param name="_IDDocumentoSalida">ID del docuemnto de Salida</param>
    ''' <param name="_IDDetalleSalida">ID del Detalle de Salida</param>
    ''' <param name="_IDSubdetalleSalida">ID del SubDetalle de Salida</param>
    ''' <returns>Bandera Booleana de Éxito de la operación</returns>
    ''' <remarks>Utilizado por la interfaz de DocumentoSalidaImportacion</remarks>
    Private Function _ExisteDetalleSalida(ByVal _IDDocumentoSalida As String, ByVal _IDDetalleSalida As Integer, ByVal _IDSubdetalleSalida As Integer) As Boolean
        ' Counts system lines with the exact document, line and sub-line key (CuentaPorLlave); any
        ' count above zero means the line exists. On a query error it returns False with _Err set,
        ' so False alone does not prove the line is new.
        Dim DetalleSalida As DetalleSalida_Class = New DetalleSalida_Class()
        Dim _Cuenta As Double
        Dim _Bandera As Boolean = False

        DetalleSalida.Comando = _TransaccionDB.cmd
        DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida.Trim
        DetalleSalida.IDDetalleSalida = _IDDetalleSalida
        DetalleSalida.IDSubDetalleSalida = _IDSubdetalleSalida

        _Cuenta = DetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorLlave)

        If Not DetalleSalida.Err Then
            _Err = False
            _ErrorStr = Nothing

            If _Cuenta > 0 Then
                _Bandera = True
            Else
                _Bandera = False
            End If
        Else
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DetalleSalida = Nothing
        Return _Bandera

    End Function

    ''' <summary>
    ''' Normalizes one staging line and applies it to the system line in the open transaction. It
    ''' applies the configured container type and optional unit conversion and cleans the text
    ''' fields. An existing line that passes _ValidaEstadoCantidadDetalleSalida is modified when
    ''' CantidadImportada is 8 and deleted when it is 0. A line not yet in the system is inserted. A
    ''' product that fails _ExisteProducto stops the line here.
    ''' </summary>
    Private Sub _ValidaDetalleSalidaImportacion(ByVal DetalleSalidaImportacion As DetalleSalidaImportacion_Class)
        Dim _Proyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        Dim IDTipoContenedor As String = _ValorConfiguracionInterfaz("IDTipoContenedor", InterfazComun_Class.TipoIntercambio.DocumentoSalidaImportacion)
        Dim _IDTipoContenedor As Integer
        Dim AplicaFactorConversionSI As String
        Dim ValorConfig As String

        If Not _Err Then
            ' For a String, <> Nothing is False both for Nothing and for an empty string, so an
            ' empty setting leaves the default. The assignment converts the text to Integer and
            ' throws on a non-numeric value.
            If IDTipoContenedor <> Nothing Then
                _IDTipoContenedor = IDTipoContenedor
            End If

            ValorConfig = _ValorConfiguracionInterfaz("AplicaFactorConversionSI", TipoIntercambio.DocumentoSalidaImportacion)
            If Not _Err Then

                If ValorConfig <> Nothing Then
                    AplicaFactorConversionSI = ValorConfig
                End If


                ' An Integer used as a condition is True for any non-zero value, so a configured
                ' container type of 0, or none, keeps the line's own IDTipoContenedor.
                If _IDTipoContenedor Then
                    DetalleSalidaImportacion.IDTipoContenedor = _IDTipoContenedor
                End If

                ' Text passes through BuscaEliminaCadena with a single quote and is then cut with
                ' Mid: 200 characters for Observacion and 100 for each note. For example, a
                ' cleaned observation of 250 characters keeps its first 200.
                If DetalleSalidaImportacion.Observacion <> Nothing Then
                    DetalleSalidaImportacion.Observacion = Mid(General_Module.BuscaEliminaCadena("'", DetalleSalidaImportacion.Observacion), 1, 200)
                End If

                If DetalleSalidaImportacion.Nota1 <> Nothing Then
                    DetalleSalidaImportacion.Nota1 = Mid(General_Module.BuscaEliminaCadena("'", DetalleSalidaImportacion.Nota1), 1, 100)
                End If

                If DetalleSalidaImportacion.Nota2 <> Nothing Then
                    DetalleSalidaImportacion.Nota2 = Mid(General_Module.BuscaEliminaCadena("'", DetalleSalidaImportacion.Nota2), 1, 100)
                End If

                If DetalleSalidaImportacion.IDProducto <> Nothing Then
                    DetalleSalidaImportacion.IDProducto = DetalleSalidaImportacion.IDProducto.Trim
                End If

                If _ExisteProducto(DetalleSalidaImportacion.IDCompania, DetalleSalidaImportacion.IDProducto, InterfazComun_Class.TipoIntercambio.DocumentoSalidaImportacion) Then
                    ' Both quantities go through _ConversionUnidadMedida only when the setting is
                    ' exactly "SI"; for any other value, including none, _Err is set to False
                    ' before the existence checks.
                    If AplicaFactorConversionSI = "SI" Then
                        _ConversionUnidadMedida(DetalleSalidaImportacion.IDCompania, DetalleSalidaImportacion.IDProducto, False, InterfazComun_Class.TipoIntercambio.DocumentoSalidaImportacion, DetalleSalidaImportacion.CantidadImportada)
                    Else
                        _Err = False
                    End If

                    If AplicaFactorConversionSI = "SI" Then
                        _ConversionUnidadMedida(DetalleSalidaImportacion.IDCompania, DetalleSalidaImportacion.IDProducto, False, InterfazComun_Class.TipoIntercambio.DocumentoSalidaImportacion, DetalleSalidaImportacion.CantidadRequerida)
                    Else
                        _Err = False
                    End If

                    If Not _Err Then
                        If _ExisteDetalleSalida(DetalleSalidaImportacion.IDDocumentoSalida, DetalleSalidaImportacion.IDDetalleSalida, DetalleSalidaImportacion.IDSubDetalleSalida) Then
                            If _ValidaEstadoCantidadDetalleSalida(DetalleSalidaImportacion.IDDocumentoSalida, DetalleSalidaImportacion.IDDetalleSalida, DetalleSalidaImportacion.IDSubDetalleSalida, DetalleSalidaImportacion.IDProducto) Then
                                ' Only a positive imported quantity updates the line; zero or an
                                ' unset quantity deletes it. New lines reach the insert only with
                                ' a positive quantity, because of the filter in
                                ' _DatosDetalleSalidaImportacion.
                                If DetalleSalidaImportacion.CantidadImportada > 0 Then
                                    _ModificaDetalleSalida(DetalleSalidaImportacion)
                                Else
                                    _EliminaDetalleSalida(DetalleSalidaImportacion)
                                End If
                            End If
                        Else
                            _RegistraDetalleSalidaImportacion(DetalleSalidaImportacion)
                        End If
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selecciona los datos de DetalleSalidaImportacion para enviarlo a modificar, registrar o eliminar
    ''' </summary>
    ''' <param name="_IDDocumentoSalida">ID del Documento de Salida</param>
    ''' <remarks>Utilizado por la interfaz de DocumentoSalidaImportacion</remarks>
    ''' Clase: DetalleSalidaImportacion_Class
    ''' Metodo: Selecciona
    Private Sub _DatosDetalleSalidaImportacion(ByVal _IDDocumentoSalida As String)
        ' Loads the staging lines for one document and feeds each one through
        ' _ValidaDetalleSalidaImportacion. The selection asks for state 1, with FechaHora set to
        ' the cutoff from RestaDiaAFecha. An empty result sets _Err, which makes the caller roll
        ' back the header insert or update.
        Dim DetalleSalidaImportacion As New DetalleSalidaImportacion_Class
        Dim _DS As DataSet
        Dim DT As DataTable
        Dim i As Integer = 0

        DetalleSalidaImportacion.IDDocumentoSalida = _IDDocumentoSalida
        DetalleSalidaImportacion.IDEstadoInterfazCondicion = 1
        ' _DiasRegistroAntiguo must already have been loaded from configuration by
        ' DocumentoSalidaImportacion; every cutoff in this class is built from it and _FechaHora.
        DetalleSalidaImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)

        _DS = DetalleSalidaImportacion.Selecciona

        If Not DetalleSalidaImportacion.Err Then
            ' Only the first table of the returned DataSet is read.
            DT = _DS.Tables(i)
            If DT.Rows.Count > 0 Then

                For Each DR As DataRow In DT.Rows
                    DetalleSalidaImportacion.IDDocumentoSalida = DT.Rows(i).Item("IDDocumentoSalida")
                    DetalleSalidaImportacion.IDDetalleSalida = DT.Rows(i).Item("IDDetalleSalida")
                    DetalleSalidaImportacion.IDSubDetalleSalida = DT.Rows(i).Item("IDSubDetalleSalida")
                    DetalleSalidaImportacion.IDCompania = DT.Rows(i).Item("IDCompania")
                    DetalleSalidaImportacion.IDProducto = DT.Rows(i).Item("IDProducto")
                    ' IIf returns Object, and assigning Nothing to a value-type property stores
                    ' that type's default, so a null column becomes for example 0 for a numeric
                    ' field.
                    DetalleSalidaImportacion.IDTipoContenedor = IIf(DT.Rows(i).IsNull("IDTipoContenedor"), Nothing, DT.Rows(i).Item("IDTipoContenedor"))
                    DetalleSalidaImportacion.Lote = IIf(DT.Rows(i).IsNull("Lote"), Nothing, DT.Rows(i).Item("Lote"))
                    DetalleSalidaImportacion.IDTipoLote = IIf(DT.Rows(i).IsNull("IDTipoLote"), Nothing, DT.Rows(i).Item("IDTipoLote"))
                    DetalleSalidaImportacion.UnidadXCaja = IIf(DT.Rows(i).IsNull("UnidadXCaja"), Nothing, DT.Rows(i).Item("UnidadXCaja"))
                    DetalleSalidaImportacion.CajaXConjunto = IIf(DT.Rows(i).IsNull("CajaXConjunto"), Nothing, DT.Rows(i).Item("CajaXConjunto"))
                    DetalleSalidaImportacion.IDMotivoCancelacion = IIf(DT.Rows(i).IsNull("IDMotivoCancelacion"), Nothing, DT.Rows(i).Item("IDMotivoCancelacion"))
                    DetalleSalidaImportacion.IDEstadoCalidad = DT.Rows(i).Item("IDEstadoCalidad")
                    DetalleSalidaImportacion.IDProcedencia = IIf(DT.Rows(i).IsNull("IDProcedencia"), Nothing, DT.Rows(i).Item("IDProcedencia"))
                    DetalleSalidaImportacion.IDEmbarque = IIf(DT.Rows(i).IsNull("IDEmbarque"), Nothing, DT.Rows(i).Item("IDEmbarque"))
                    DetalleSalidaImportacion.IDDetalleEmbarque = IIf(DT.Rows(i).IsNull("IDDetalleEmbarque"), Nothing, DT.Rows(i).Item("IDDetalleEmbarque"))
                    DetalleSalidaImportacion.CantidadImportada = IIf(DT.Rows(i).IsNull("CantidadImportada"), Nothing, DT.Rows(i).Item("CantidadImportada"))
                    DetalleSalidaImportacion.CantidadRequerida = DT.Rows(i).Item("CantidadRequerida")
                    DetalleSalidaImportacion.CantidadAsignada = IIf(DT.Rows(i).IsNull("CantidadAsignada"), Nothing, DT.Rows(i).Item("CantidadAsignada"))
                    DetalleSalidaImportacion.CantidadCargada = IIf(DT.Rows(i).IsNull("CantidadCargada"), Nothing, DT.Rows(i).Item("CantidadCargada"))
                    DetalleSalidaImportacion.Observacion = IIf(DT.Rows(i).IsNull("Observacion"), Nothing, DT.Rows(i).Item("Observacion"))
                    DetalleSalidaImportacion.Nota1 = IIf(DT.Rows(i).IsNull("Nota1"), Nothing, DT.Rows(i).Item("Nota1"))
                    DetalleSalidaImportacion.Nota2 = IIf(DT.Rows(i).IsNull("Nota2"), Nothing, DT.Rows(i).Item("Nota2"))
                    DetalleSalidaImportacion.FacturaCliente = IIf(DT.Rows(i).IsNull("FacturaCliente"), Nothing, DT.Rows(i).Item("FacturaCliente"))

                    ' Lines with no imported quantity, including nulls read as Nothing, go on to be
                    ' validated only when the order already holds the line, which they then remove.
                    ' Otherwise they are only logged and are not written.
                    If DetalleSalidaImportacion.CantidadImportada > 0 OrElse _ExisteDetalleSalida(DetalleSalidaImportacion.IDDocumentoSalida, DetalleSalidaImportacion.IDDetalleSalida, DetalleSalidaImportacion.IDSubDetalleSalida) Then
                        _ValidaDetalleSalidaImportacion(DetalleSalidaImportacion)
                    Else
                        _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... Producto " & DetalleSalidaImportacion.IDProducto & " con cantidad importada=0")
                    End If

                    If Not _Err Then
                        i += 1
                    End If
                Next


            Else
                ' An empty line set counts as an error even for an existing header, so the header
                ' change is rolled back whenever this selection returns no rows.
                _Err = True
                _ErrorStr = "No hay detalles de Salida para importar en la entidad DetalleSalidaImportacion"
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = DetalleSalidaImportacion.Err
            _ErrorStr = DetalleSalidaImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DetalleSalidaImportacion = Nothing
        ' The DataSet and DataTable are disposed on the success path and on both error paths.
        If _DS IsNot Nothing Then
            _DS.Dispose()
            _DS = Nothing
        End If

        If DT IsNot Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Modifica la entidad DocumentoSalida
    ''' </summary>
    ''' <param name="DocumentoSalidaImportacion">Entidad DocumentoSalidaImportacion</param>
    ''' <remarks>Utilizado por la interfaz de DocumentoSalidaImportacion</remarks>
    ''' Clase:              DocumentoSalida_Class
    ''' Metodos:            Modifica, SeleccionaProceso
    ''' Fecha/Modificacion: 30/Ene/2009
    Private Sub _ModificaDocumentoSalida(ByVal DocumentoSalidaImportacion As DocumentoSalidaImportacion_Class)
        ' Updates an existing header. It loads the stored row, then replaces destination, origin,
        ' dates, observation and notes. Warehouse, company, exit type, priority, back-order type
        ' and the other fields keep their stored values, even when the staging row differs.
        Dim DocumentoSalida As New DocumentoSalida_Class

        DocumentoSalida.Comando = _TransaccionDB.cmd
        DocumentoSalida.IDDocumentoSalida = DocumentoSalidaImportacion.IDDocumentoSalida.Trim

        DocumentoSalida.SeleccionaProceso()

        If Not DocumentoSalida.Err Then
            'Los campos que pueden ser nulos del documento se asignan directamente solo si no se pide traducir algun campo
            If DocumentoSalidaImportacion.IDDestinoAux <> Nothing Then
                ' Example: with IDDestino "D01 " and an empty IDDestinoAux, the stored destination
                ' becomes "D01"; with IDDestinoAux filled, that value is used whatever IDDestino
                ' holds.
                DocumentoSalida.IDDestino = DocumentoSalidaImportacion.IDDestinoAux
            Else
                DocumentoSalida.IDDestino = DocumentoSalidaImportacion.IDDestino.Trim
            End If
            If DocumentoSalidaImportacion.IDOrigenAux <> Nothing Then
                DocumentoSalida.IDOrigen = DocumentoSalidaImportacion.IDOrigenAux
            Else
                DocumentoSalida.IDOrigen = DocumentoSalidaImportacion.IDOrigen
            End If

            DocumentoSalida.FechaDocumento = DocumentoSalidaImportacion.FechaDocumento
            DocumentoSalida.FechaInicio = DocumentoSalidaImportacion.FechaInicio
            DocumentoSalida.FechaFin = DocumentoSalidaImportacion.FechaFin
            DocumentoSalida.Observacion = DocumentoSalidaImportacion.Observacion
            DocumentoSalida.Nota1 = DocumentoSalidaImportacion.Nota1
            DocumentoSalida.Nota2 = DocumentoSalidaImportacion.Nota2

            DocumentoSalida.Modifica()

            If Not DocumentoSalida.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = DocumentoSalida.Err
                _ErrorStr = DocumentoSalida.ErrorStr
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = DocumentoSalida.Err
            _ErrorStr = DocumentoSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DocumentoSalida = Nothing
    End Sub

    ''' <summary>
    ''' Registra un DocumentoSalida
    ''' </summary>
    ''' <param name="DocumentoSalidaImportacion">Entidad DocumentoSalidaImportacion</param>
    ''' <remarks>Utilizado por la interfaz de DocumentoSalidaImportacion</remarks>
    ''' Clase:              DocumentoSalida_Class
    ''' Metodos:            Agrega
    ''' Fecha/Modificacion: 05/Mar/2009
    Private Sub _RegistraDocumentoSalidaImportacion(ByVal DocumentoSalidaImportacion As DocumentoSalidaImportacion_Class)
        ' Inserts a new header with every field from the staging row and applies the same
        ' Aux-over-raw rule to destination and origin. A failed insert sets quarantine, so after
        ' the rollback the staging rows end in the quarantine state rather than the import-error
        ' state.
        Dim DocumentoSalida As New DocumentoSalida_Class

        DocumentoSalida.Comando = _TransaccionDB.cmd
        DocumentoSalida.IDDocumentoSalida = DocumentoSalidaImportacion.IDDocumentoSalida.Trim
        DocumentoSalida.IDBodega = DocumentoSalidaImportacion.IDBodega
        DocumentoSalida.IDCompania = DocumentoSalidaImportacion.IDCompania
        DocumentoSalida.IDTipoSalida = DocumentoSalidaImportacion.IDTipoSalida
        If DocumentoSalidaImportacion.IDDestinoAux <> Nothing Then
            DocumentoSalida.IDDestino = DocumentoSalidaImportacion.IDDestinoAux
        Else
            DocumentoSalida.IDDestino = DocumentoSalidaImportacion.IDDestino.Trim
        End If
        If DocumentoSalidaImportacion.IDOrigenAux <> Nothing Then
            DocumentoSalida.IDOrigen = DocumentoSalidaImportacion.IDOrigenAux
        Else
            DocumentoSalida.IDOrigen = DocumentoSalidaImportacion.IDOrigen
        End If
        DocumentoSalida.IDProducto = DocumentoSalidaImportacion.IDProducto
        DocumentoSalida.IDPrioridad = DocumentoSalidaImportacion.IDPrioridad
        DocumentoSalida.IDTipoBackOrder = DocumentoSalidaImportacion.IDTipoBackOrder
        DocumentoSalida.DocumentoReferencia = DocumentoSalidaImportacion.DocumentoReferencia
        DocumentoSalida.DocumentoAlternativo = DocumentoSalidaImportacion.DocumentoAlternativo
        DocumentoSalida.FechaDocumento = DocumentoSalidaImportacion.FechaDocumento
        DocumentoSalida.FechaInicio = DocumentoSalidaImportacion.FechaInicio
        DocumentoSalida.FechaFin = DocumentoSalidaImportacion.FechaFin
        DocumentoSalida.Cantidad = DocumentoSalidaImportacion.Cantidad
        DocumentoSalida.FechaCaducidad = DocumentoSalidaImportacion.FechaCaducidad
        DocumentoSalida.Observacion = DocumentoSalidaImportacion.Observacion
        DocumentoSalida.Nota1 = DocumentoSalidaImportacion.Nota1
        DocumentoSalida.Nota2 = DocumentoSalidaImportacion.Nota2
        DocumentoSalida.IDRuta = DocumentoSalidaImportacion.IDRuta

        DocumentoSalida.Agrega()

        If Not DocumentoSalida.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _IDEstadoInterfaz = EstadoInterfaz.Cuarentena
            _Err = DocumentoSalida.Err
            _ErrorStr = DocumentoSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DocumentoSalida = Nothing
    End Sub

    ''' <summary>
    ''' Valida si existe un Documento de Salida en estado solicitado
    ''' </summary>
    ''' <param name="_IDDocumentoSalida">ID del Documento de Salida</param>
    ''' <returns>Bandera Booleana de Éxito de la operación</returns>
    ''' <remarks>Utilizado por la Interfaz de DocumentoSalidaImportacion</remarks>
    ''' Clase:              DocumentoSalida_Class
    ''' Metodos:            CuentaPorCondicion
    Private Function _ValidaEstadoDocumentoSalida(ByVal _IDDocumentoSalida As String) As Boolean
        ' Blocks changes to a document already in a shipment. A positive count with
        ' DocumentoSalidaEnEmbarque returns False and logs it, with _Err cleared. The caller then
        ' skips the header update and the lines and still reaches _Procesa with nothing written
        ' for this document.
        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim Cuenta As Double
        Dim _Bandera As Boolean = False

        DocumentoSalida.Comando = _TransaccionDB.cmd
        DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida.Trim

        Cuenta = DocumentoSalida.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DocumentoSalidaEnEmbarque)

        If Not DocumentoSalida.Err Then
            _Err = False
            _ErrorStr = Nothing

            If Cuenta > 0 Then
                _Bandera = False

                _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... Documento se encuentra dentro de un embarque y por lo tanto no podrá ser modificado")
            Else
                _Bandera = True
            End If
        Else
            ' Only a failure of the count query sets quarantine here.
            _IDEstadoInterfaz = EstadoInterfaz.Cuarentena
            _Err = DocumentoSalida.Err
            _ErrorStr = DocumentoSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DocumentoSalida = Nothing
        Return _Bandera
    End Function

    ''' <summary>
    ''' Revisa si existe un Documento de Salida
    ''' </summary>
    ''' <param name="_IDDocumentoSalida">ID del Documento de Salida</param>
    ''' <returns>Bandera Booleana de Éxito de la operación</returns>
    ''' <remarks>Utilizado por la Interfaz DocumentoSalidaImportacion</remarks>
    Private Function _ExisteDocumentoSalida(ByVal _IDDocumentoSalida As String) As Boolean
        ' Existence test on the trimmed key; any count above zero means the document is updated
        ' instead of inserted.
        Dim DocumentoSalida As DocumentoSalida_Class = New DocumentoSalida_Class()
        Dim Cuenta As Double
        Dim RegExiste As Boolean = False

        DocumentoSalida.Comando = _TransaccionDB.cmd
        DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida.Trim

        Cuenta = DocumentoSalida.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.PorLlave)

        If Not DocumentoSalida.Err Then
            _Err = False
            _ErrorStr = Nothing
            If Cuenta > 0 Then
                RegExiste = True    'si existe el documento
            Else
                RegExiste = False   'no existe el documento
            End If
        Else
            _Err = DocumentoSalida.Err
            _ErrorStr = DocumentoSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DocumentoSalida = Nothing
        Return RegExiste
    End Function

    ''' <summary>
    ''' Valida si para el documento existe un Detalle Salida importacion
    ''' </summary>
    ''' <param name="_IDDocumentoSalida">ID del documento de Salida</param>
    ''' <returns>Bandera Booleana de Éxito de la operación</returns>
    ''' <remarks>Utilizado por la Interfaz de DocumentoSalidaImportacion</remarks>
    ''' Clase:              DetalleSalidaImportacion_Class
    ''' Metodos:            CuentaPorCondicion, OpcionCuenta
    Private Function _ExisteDetalleSalidaImportacion(ByVal _IDDocumentoSalida As String) As Boolean
        ' Requires at least one staging line in state 1 for the document, with the same cutoff the
        ' line selection uses; none is treated as an error. This runs before the transaction is
        ' opened, so a document with no pending lines ends in the import-error state without any
        ' system table being touched.
        Dim DetalleSalidaImportacion As New DetalleSalidaImportacion_Class
        Dim Cuenta As Double
        Dim RegExiste As Boolean = False

        DetalleSalidaImportacion.IDDocumentoSalida = _IDDocumentoSalida.Trim
        DetalleSalidaImportacion.IDEstadoInterfaz = 1       'Solicitado
        DetalleSalidaImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)

        Cuenta = DetalleSalidaImportacion.CuentaPorCondicion(DetalleSalidaImportacion_Class.OpcionCuenta.CuentaPorDocumentoEstado)

        If Not DetalleSalidaImportacion.Err Then
            If Cuenta > 0 Then
                RegExiste = True    'si existe el documento
                _Err = False
                _ErrorStr = Nothing
            Else
                RegExiste = False   'no existe el documento
                _Err = True
                _ErrorStr = "...... Error, el documento no tiene detalles de salida"
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, _ErrorStr)
            End If
        Else
            _Err = DetalleSalidaImportacion.Err
            _ErrorStr = DetalleSalidaImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DetalleSalidaImportacion = Nothing
        Return RegExiste
    End Function

    ''' <summary>
    ''' Manda cargar los valores de configuración de la interfaz
    ''' </summary>
    ''' <param name="DocumentoSalidaImportacion">Objeto DocumentoSalidaImportacion</param>
    ''' <remarks>Utilizado por la Interfaz de DocumentoSalidaImportacion</remarks>
    Private Sub _ConfiguracionInterfaz(ByVal DocumentoSalidaImportacion As DocumentoSalidaImportacion_Class)
        ' Reads three interface settings and applies them to the staging header. The Try covers
        ' the conversions from text: a non-numeric IDTipoBackOrder or SumaDiasFechaFinS raises an
        ' exception, the Catch logs it, and the Finally then applies nothing.
        Dim Valor As String
        Dim BackOrderAutomatico As String
        Dim IDTipoBackOrder As Integer
        Dim SumaDiasFechaFinS As Integer

        Try
            Valor = _ValorConfiguracionInterfaz("BackOrderAutomatico", InterfazComun_Class.TipoIntercambio.DocumentoSalidaImportacion)
            If Valor <> Nothing Then
                BackOrderAutomatico = Valor
            End If

            Valor = _ValorConfiguracionInterfaz("IDTipoBackOrder", InterfazComun_Class.TipoIntercambio.DocumentoSalidaImportacion)
            If Valor <> Nothing Then
                IDTipoBackOrder = Valor
            End If

            Valor = _ValorConfiguracionInterfaz("SumaDiasFechaFinS", InterfazComun_Class.TipoIntercambio.DocumentoSalidaImportacion)
            If Valor <> Nothing Then
                SumaDiasFechaFinS = Valor
            End If

        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        Finally
            If Not _Err Then
                ' Example: with BackOrderAutomatico "SI" and IDTipoBackOrder "3", the header's
                ' back-order type is replaced by 3; any other BackOrderAutomatico value keeps the
                ' one read from the staging row.
                If BackOrderAutomatico = "SI" Then
                    DocumentoSalidaImportacion.IDTipoBackOrder = IDTipoBackOrder
                End If

                'Traduccion
                If DocumentoSalidaImportacion.FechaInicio = Nothing Then
                    ' A missing start date becomes today's date before the end date is derived
                    ' from it, so these two blocks must stay in this order.
                    DocumentoSalidaImportacion.FechaInicio = Date.Today
                End If

                If DocumentoSalidaImportacion.FechaFin = Nothing Then
                    ' The end date is filled only when it is missing and only for a positive day
                    ' count. For example, SumaDiasFechaFinS 5 passes FechaInicio and 5 to
                    ' AgregaDiaAFecha, while 0 or no setting leaves FechaFin empty.
                    If SumaDiasFechaFinS <> Nothing Then
                        If SumaDiasFechaFinS > 0 Then
                            DocumentoSalidaImportacion.FechaFin = AgregaDiaAFecha(DocumentoSalidaImportacion.FechaInicio, SumaDiasFechaFinS)
                        End If
                    End If
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Valida los campos de DocumentoSalidaImportacion para homologación e insertción o actualización en las entidades de salidas
    ''' </summary>
    ''' <param name="DocumentoSalidaImportacion">Nombre de la Entidad DocumentoSalidaImportacion_Class</param>
    ''' <remarks>Utilizado por la Interfaz de DocumentoSalidaImportacion</remarks>
    Private Sub _ValidaCamposDocumentoSalidaImportacion(ByVal DocumentoSalidaImportacion As DocumentoSalidaImportacion_Class)
        ' Runs the lookups in a fixed order and goes no further once one returns False: warehouse,
        ' company, exit type, product, origin, destination, then configuration and text cleanup.
        ' Origin and destination are trimmed before _ValidaOrigen and _ValidaDestino receive them
        ' with their Aux fields, and _Err is tested after each of those calls.
        If _ExisteBodega(DocumentoSalidaImportacion.IDBodega, TipoIntercambio.DocumentoSalidaImportacion) Then
            If _ExisteCompania(DocumentoSalidaImportacion.IDCompania, TipoIntercambio.DocumentoSalidaImportacion) Then
                If _ExisteTipoSalida(DocumentoSalidaImportacion.IDTipoSalida, TipoIntercambio.DocumentoSalidaImportacion) Then
                    If DocumentoSalidaImportacion.IDProducto <> Nothing Then
                        DocumentoSalidaImportacion.IDProducto = DocumentoSalidaImportacion.IDProducto.Trim
                    End If

                    If _ExisteProducto(DocumentoSalidaImportacion.IDCompania, DocumentoSalidaImportacion.IDProducto, TipoIntercambio.DocumentoSalidaImportacion) Then
                        If DocumentoSalidaImportacion.IDOrigen <> Nothing Then
                            DocumentoSalidaImportacion.IDOrigen = DocumentoSalidaImportacion.IDOrigen.Trim
                        End If
                        _ValidaOrigen(DocumentoSalidaImportacion.IDOrigen, DocumentoSalidaImportacion.IDOrigenAux, TipoIntercambio.DocumentoSalidaImportacion)

                        If Not _Err Then
                            If _ExisteOrigen(DocumentoSalidaImportacion.IDOrigen, DocumentoSalidaImportacion.IDOrigenAux, TipoIntercambio.DocumentoSalidaImportacion) Then
                                If DocumentoSalidaImportacion.IDDestino <> Nothing Then
                                    DocumentoSalidaImportacion.IDDestino = DocumentoSalidaImportacion.IDDestino.Trim
                                End If

                                _ValidaDestino(DocumentoSalidaImportacion.IDDestino, DocumentoSalidaImportacion.IDDestinoAux, TipoIntercambio.DocumentoSalidaImportacion)

                                If Not _Err Then
                                    If _ExisteDestino(DocumentoSalidaImportacion.IDDestino, DocumentoSalidaImportacion.IDDestinoAux, TipoIntercambio.DocumentoSalidaImportacion) Then
                                        _ConfiguracionInterfaz(DocumentoSalidaImportacion)

                                        If Not _Err Then
                                            ' Keys and references are trimmed, and the text is
                                            ' cleaned as for the lines, except that here it is
                                            ' trimmed before BuscaEliminaCadena and then cut to
                                            ' 200 or 100 characters.
                                            If DocumentoSalidaImportacion.IDDocumentoSalida <> Nothing Then
                                                DocumentoSalidaImportacion.IDDocumentoSalida = DocumentoSalidaImportacion.IDDocumentoSalida.Trim
                                            End If

                                            If DocumentoSalidaImportacion.DocumentoReferencia <> Nothing Then
                                                DocumentoSalidaImportacion.DocumentoReferencia = DocumentoSalidaImportacion.DocumentoReferencia.Trim
                                            End If

                                            If DocumentoSalidaImportacion.Observacion <> Nothing Then
                                                DocumentoSalidaImportacion.Observacion = Mid(General_Module.BuscaEliminaCadena("'", DocumentoSalidaImportacion.Observacion.Trim), 1, 200)
                                            End If

                                            If DocumentoSalidaImportacion.Nota1 <> Nothing Then
                                                DocumentoSalidaImportacion.Nota1 = Mid(General_Module.BuscaEliminaCadena("'", DocumentoSalidaImportacion.Nota1.Trim), 1, 100)
                                            End If

                                            If DocumentoSalidaImportacion.Nota2 <> Nothing Then
                                                DocumentoSalidaImportacion.Nota2 = Mid(General_Module.BuscaEliminaCadena("'", DocumentoSalidaImportacion.Nota2.Trim), 1, 100)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hace validaciones de los datos a importar en la interfaz de DocumentoSalidaImportacion en sus entidades del Sistema
    ''' </summary>
    ''' <param name="DocumentoSalidaImportacion">Nombre de la Entidad DocumentoSalidaImportacion_Class</param>
    ''' <remarks>Utilizado por la Interfaz de DocumentoSalidaImportacion</remarks>
    ''' Clase: DocumentoSalidaImportacion_Class
    ''' Metodo: _RegistraBitacora, _ValidaCamposDocumentoSalidaImportacion, _ExisteDetalleSalidaImportacion, _TransaccionBD, _ExisteDocumentoSalida, _ValidaEstadoDocumentoSalida, _ModificaDocumentoSalida, _DatosDetalleSalidaImportacion, _RegistraDocumentoSalidaImportacion, _Procesa, _Rollback, _MarcaDocumentoSalidaImportacion
    ''' Fecha:  10/Dic/2008
    Private Sub _ValidaDocumentoSalidaImportacion(ByVal DocumentoSalidaImportacion As DocumentoSalidaImportacion_Class)
        ' Processes one header. _IDEstadoInterfaz is cleared first, so only a quarantine set
        ' during this document survives to the end. A failure without quarantine becomes the
        ' import-error state, and success becomes ImportadoExportado.
        _IDEstadoInterfaz = Nothing
        _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "---> Documento Salida: " & DocumentoSalidaImportacion.IDDocumentoSalida & " Tipo Salida: " & DocumentoSalidaImportacion.IDTipoSalida)

        _ValidaCamposDocumentoSalidaImportacion(DocumentoSalidaImportacion)

        If Not _Err Then
            If _ExisteDetalleSalidaImportacion(DocumentoSalidaImportacion.IDDocumentoSalida) Then
                ' The transaction opens only after the staging checks pass; every helper below
                ' uses _TransaccionDB.cmd, so none of them may move above this point.
                _TransaccionDB = General_Module.TipoTransaccionDB("strConnSQL")

                ' Existing document: update it, unless it is in a shipment, then process its
                ' lines. New document: insert it, then process its lines. In both cases the lines
                ' run only when the header step left _Err clear.
                If _ExisteDocumentoSalida(DocumentoSalidaImportacion.IDDocumentoSalida) Then
                    If _ValidaEstadoDocumentoSalida(DocumentoSalidaImportacion.IDDocumentoSalida) Then
                        _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "---> Documento existente")
                        _ModificaDocumentoSalida(DocumentoSalidaImportacion)
                        If Not _Err Then
                            _DatosDetalleSalidaImportacion(DocumentoSalidaImportacion.IDDocumentoSalida)
                        End If
                    End If
                Else
                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "---> Documento nuevo")
                    _RegistraDocumentoSalidaImportacion(DocumentoSalidaImportacion)

                    If Not _Err Then
                        _DatosDetalleSalidaImportacion(DocumentoSalidaImportacion.IDDocumentoSalida)
                    End If
                End If

                ' Commits or rolls back the header and every line change together, based on _Err
                ' as the last step left it; the reference is then dropped, so the next document
                ' gets a new transaction.
                If Not _Err Then
                    _Procesa(_TransaccionDB)
                Else
                    _Rollback(_TransaccionDB)
                End If

                _TransaccionDB = Nothing
            End If
        End If

        If Not _Err Then
            _IDEstadoInterfaz = EstadoInterfaz.ImportadoExportado
        Else
            If _IDEstadoInterfaz = Nothing Then
                _IDEstadoInterfaz = EstadoInterfaz.ErrorImportacionExportacion
            End If
        End If

        ' Marking runs in every path, including validation failures before any transaction was
        ' opened. FechaHora here is the DateTime column read for this header.
        _MarcaDocumentoSalidaImportacion(DocumentoSalidaImportacion.IDDocumentoSalida, DocumentoSalidaImportacion.FechaHora)
    End Sub


    ''' <summary>
    ''' Obtiene los Datos de la entidad DocumentoSalidaImportacion
    ''' </summary>
    ''' <remarks>Utilizado por la Interfaz DocumentoSalidaImportacion</remarks>
    ''' Clase: DocumentoSalidaImportacion_Class
    ''' Metodo: Selecciona
    ''' Fecha: 12/Dic/2008
    Private Sub _DatosDocumentoSalidaImportacion()
        ' Selects staging headers in state Migrado within the cutoff and processes them one at a
        ' time through _ValidaDocumentoSalidaImportacion. A single staging object is reused, and
        ' its row fields are reassigned for each row.
        Dim DocumentoSalidaImportacion As New DocumentoSalidaImportacion_Class
        Dim _DS As DataSet
        Dim DT As DataTable
        Dim i As Integer = 0
        ' The _Err test below sees whatever this lookup left, so a failed configuration read skips
        ' the whole selection.
        Dim _ValorMaximoProceso As Long = _ValorConfiguracionInterfaz("ValorMaximoProceso", InterfazComun_Class.TipoIntercambio.DocumentoSalidaImportacion)

        If Not _Err Then
            DocumentoSalidaImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.Migrado
            DocumentoSalidaImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)

            _DS = DocumentoSalidaImportacion.Selecciona

            If Not DocumentoSalidaImportacion.Err Then
                DT = _DS.Tables(i)

                If DT.Rows.Count > 0 Then

                    For Each DR As DataRow In DT.Rows
                        DocumentoSalidaImportacion.IDDocumentoSalida = DR.Item("IDDocumentoSalida")
                        DocumentoSalidaImportacion.IDBodega = DR.Item("IDBodega")
                        DocumentoSalidaImportacion.IDCompania = DR.Item("IDCompania")
                        DocumentoSalidaImportacion.IDTipoSalida = DR.Item("IDTipoSalida")
                        DocumentoSalidaImportacion.IDDestino = DR.Item("IDDestino")
                        DocumentoSalidaImportacion.IDOrigen = IIf(DR.IsNull("IDOrigen"), Nothing, DR.Item("IDOrigen"))
                        DocumentoSalidaImportacion.IDProducto = IIf(DR.IsNull("IDProducto"), Nothing, DR.Item("IDProducto"))
                        DocumentoSalidaImportacion.IDPrioridad = IIf(DR.IsNull("IDPrioridad"), Nothing, DR.Item("IDPrioridad"))
                        DocumentoSalidaImportacion.IDTipoBackOrder = DR.Item("IDTipoBackOrder")
                        DocumentoSalidaImportacion.DocumentoReferencia = IIf(DR.IsNull("DocumentoReferencia"), Nothing, DR.Item("DocumentoReferencia"))
                        DocumentoSalidaImportacion.DocumentoAlternativo = IIf(DR.IsNull("DocumentoAlternativo"), Nothing, DR.Item("DocumentoAlternativo"))
                        DocumentoSalidaImportacion.FechaDocumento = IIf(DR.IsNull("FechaDocumento"), Nothing, DR.Item("FechaDocumento"))
                        DocumentoSalidaImportacion.FechaInicio = IIf(DR.IsNull("FechaInicio"), Nothing, DR.Item("FechaInicio"))
                        DocumentoSalidaImportacion.FechaFin = IIf(DR.IsNull("FechaFin"), Nothing, DR.Item("FechaFin"))
                        DocumentoSalidaImportacion.Cantidad = IIf(DR.IsNull("Cantidad"), Nothing, DR.Item("Cantidad"))
                        DocumentoSalidaImportacion.FechaCaducidad = IIf(DR.IsNull("FechaCaducidad"), Nothing, DR.Item("FechaCaducidad"))
                        DocumentoSalidaImportacion.Observacion = IIf(DR.IsNull("Observacion"), Nothing, DR.Item("Observacion"))
                        DocumentoSalidaImportacion.Nota1 = IIf(DR.IsNull("Nota1"), Nothing, DR.Item("Nota1"))
                        DocumentoSalidaImportacion.Nota2 = IIf(DR.IsNull("Nota2"), Nothing, DR.Item("Nota2"))
                        DocumentoSalidaImportacion.FechaHora = DR.Item("DateTime")      'fecha y hora en la que entro el registro a la interfaz
                        DocumentoSalidaImportacion.IDRuta = IIf(DR.IsNull("IDRuta"), Nothing, DR.Item("IDRuta"))

                        ' _Err is not tested after each document: a failed document has already
                        ' been rolled back and marked, and the loop continues with the next row.
                        _ValidaDocumentoSalidaImportacion(DocumentoSalidaImportacion)

                        i += 1

                        ' The counter is checked after the document has been processed. With
                        ' ValorMaximoProceso = 100 the loop stops after the 100th document. The
                        ' stop sets _Err, and the rest wait for the next run.
                        If i >= _ValorMaximoProceso Then
                            _Err = True
                            _ErrorStr = "Se llego al maximo numero de registros a procesar que son " & _ValorMaximoProceso.ToString & ". Ejecute de nuevo la interfaz"
                            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
                            Exit For
                        End If
                    Next

                Else
                    ' An empty selection is reported as an error, with its own message in the log.
                    _Err = True
                    _ErrorStr = "No hay documentos de Salida para importar en la entidad DocumentoSalidaImportacion"
                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
                End If
            Else
                _Err = DocumentoSalidaImportacion.Err
                _ErrorStr = DocumentoSalidaImportacion.ErrorStr
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
            End If
        End If

        DocumentoSalidaImportacion = Nothing
        ' Disposal also covers the path where the configuration test failed and Selecciona never
        ' ran; both variables are then still Nothing.
        If _DS IsNot Nothing Then
            _DS.Dispose()
            _DS = Nothing
        End If

        If DT IsNot Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reproceso entidad DetalleSalidaImportacion
    ''' </summary>
    ''' <remarks>Utilizado por la Interfaz de DocumentoSalidaImportacion</remarks>
    ''' Clase:              DetalleSalidaImportacion_Class
    ''' Metodos:            Modifica
    Private Sub _ReprocesoDetalleSalidaImportacion()
        ' Returns staging lines from state 4, which the marking step logs as import error, to
        ' state 1 within the cutoff, so the line selection, which looks for state 1, picks them up
        ' again.
        Dim DetalleSalidaImportacion As New DetalleSalidaImportacion_Class

        DetalleSalidaImportacion.IDEstadoInterfaz = 1
        DetalleSalidaImportacion.IDEstadoInterfazCondicion = 4
        DetalleSalidaImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)

        DetalleSalidaImportacion.Modifica(DetalleSalidaImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)

        If Not DetalleSalidaImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleSalidaImportacion.Err
            _ErrorStr = DetalleSalidaImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DetalleSalidaImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Reproceso entidad DocumentoSalidaImportacion
    ''' </summary>
    ''' <remarks>Utilizado por la Interfaz de DocumentoSalidaImportacion</remarks>
    ''' Clase:              DocumentoSalidaImportacion_Class
    ''' Metodos:            Modifica
    Private Sub _ReprocesoDocumentoSalidaImportacion()
        ' Same state change on the headers. The lines are reset only after the header reset
        ' succeeded, and a header failure leaves _Err set, so the caller skips the import stage.
        Dim DocumentoSalidaImportacion As New DocumentoSalidaImportacion_Class

        DocumentoSalidaImportacion.IDEstadoInterfaz = 1
        DocumentoSalidaImportacion.IDEstadoInterfazCondicion = 4
        DocumentoSalidaImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)

        DocumentoSalidaImportacion.Modifica(DocumentoSalidaImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)

        If Not DocumentoSalidaImportacion.Err Then
            _ReprocesoDetalleSalidaImportacion()
        Else
            _Err = DocumentoSalidaImportacion.Err
            _ErrorStr = DocumentoSalidaImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DocumentoSalidaImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Inicializa la entidad DetalleSalidaImportacion
    ''' </summary>
    ''' <remarks>Utilizado por la Interfaz de DocumentoSalidaImportacion</remarks>
    ''' Clase:              DetalleSalidaImportacion_Class
    ''' Metodos:            Modifica
    ''' Fecha/Modificacion: 23/Jul/2009
    Private Sub _InicializaDetalleSalidaImportacion()
        ' Calls Modifica in mode InicializaCantidadImportada on staging lines within the cutoff;
        ' what that mode writes is decided inside DetalleSalidaImportacion_Class.
        Dim DetalleSalidaImportacion As New DetalleSalidaImportacion_Class

        DetalleSalidaImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)

        DetalleSalidaImportacion.Modifica(DetalleSalidaImportacion_Class.TipoModificacion.InicializaCantidadImportada)

        If Not DetalleSalidaImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleSalidaImportacion.Err
            _ErrorStr = DetalleSalidaImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DetalleSalidaImportacion = Nothing
    End Sub
    ''' <summary>
    ''' Inicializa la entidad DoctoSalidaImportacion
    ''' </summary>
    Private Sub _InicializaDocumentoSalidaImportacion()
        ' The line reset runs only when the strProyecto setting matches one of two project names;
        ' for any other project nothing happens and _Err keeps its earlier value.
        Dim _Proyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        Dim DocumentoSalidaImportacion As New DocumentoSalidaImportacion_Class
        If _Proyecto = "SERVICIAL" Or _Proyecto = "OBVETOR" Then
            _InicializaDetalleSalidaImportacion()
        End If
    End Sub
    ''' <summary>
    ''' Mueve los datos de la tabla DocumentoSalidaImportacion a su correspondiente entidad del Sistema
    ''' </summary>
    ''' <remarks>Utilizado por la Interfaz de DocumentoSalidaImportacion</remarks>
    ''' Fecha: 27/Nov/2008
    Private Sub _ControlaDocumentoSalidaImportacion()
        ' Fixed order per run: initialize staging quantities, reset rows in error state, then
        ' import. Each later stage runs only if _Err is clear after the one before it.
        _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "//Inicializa documento//")
        _InicializaDocumentoSalidaImportacion()
        _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "//Termina inicializa documento//")
        If Not _Err Then
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "//Reproceso anterior//")
            _ReprocesoDocumentoSalidaImportacion()
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "//Termina reproceso anterior//")

            If Not _Err Then
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "//Inicia la Interfaz//")

                _DatosDocumentoSalidaImportacion()

                _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "//Termina la Interfaz//")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancela detalles de documentos de salida de más de n dias atras
    ''' </summary>
    ''' <remarks>Utilizado por la Interfaz de DocumentoSalidaImportacion</remarks>
    ''' Clase: DetalleSalidaImportacion_Class
    ''' Metodo: Modifica, _RegistraBitacora
    ''' Fecha:  014/Dic/2009
    Private Sub _CancelaDetalleSalidaImportacionAntiguo()
        ' Writes state 9, which the marking step logs as quarantine, onto staging lines through
        ' mode CancelaDoctoAntiguo with the cutoff date; which rows count as old is decided by
        ' that mode.
        Dim DetalleSalidaImportacion As New DetalleSalidaImportacion_Class

        DetalleSalidaImportacion.IDEstadoInterfaz = 9
        DetalleSalidaImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)

        DetalleSalidaImportacion.Modifica(DetalleSalidaImportacion_Class.TipoModificacion.CancelaDoctoAntiguo)

        If Not DetalleSalidaImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleSalidaImportacion.Err
            _ErrorStr = DetalleSalidaImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DetalleSalidaImportacion = Nothing
    End Sub
    ''' <summary>
    ''' Cancela documentos de salida de más de n dias atras
    ''' </summary>
    ''' <remarks>Utilizado por la Interfaz de DocumentoSalidaImportacion</remarks>
    ''' Clase: DocumentoSalidaImportacion_Class
    ''' Metodo: Modifica, _RegistraBitacora
    ''' Fecha:  14/Dic/2009
    Private Sub _CancelaDocumentoSalidaImportacionAntiguo()
        ' Headers are cancelled first, and their lines only when that succeeded; both steps use
        ' the same cutoff from _FechaHora and _DiasRegistroAntiguo.
        Dim DocumentoSalidaImportacion As New DocumentoSalidaImportacion_Class

        DocumentoSalidaImportacion.IDEstadoInterfaz = 9
        DocumentoSalidaImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)

        DocumentoSalidaImportacion.Modifica(DocumentoSalidaImportacion_Class.TipoModificacion.CancelaDoctoAntiguo)

        If Not DocumentoSalidaImportacion.Err Then
            _CancelaDetalleSalidaImportacionAntiguo()
        Else
            _Err = DocumentoSalidaImportacion.Err
            _ErrorStr = DocumentoSalidaImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & _ErrorStr)
        End If

        DocumentoSalidaImportacion = Nothing
    End Sub
#End Region

#Region "*** Metodos Publicos ***"
    ''' <summary>
    ''' Inicia la interfaz de DocumentoSalidaImportacion
    ''' </summary>
    ''' <remarks>Utilizado por el programa principal de Interfaces y el Servicio de Windows de Interfaces</remarks>
    ''' Clase: DocumentoSalidaImportacion_Class
    ''' Metodo: _InicializaBitacora, Modifica, _RegistraBitacora, DocumentoSalidaImportacion
    ''' Fecha:  10/Dic/2008
    Public Sub IniciaInterfazSalidaImportacion()
        ' Moves staging headers, then staging lines, from the import-error state to quarantine.
        ' The lines are updated only if the header update succeeded. Failures are kept only in
        ' _Err and _ErrorStr, and nothing is written to the log.
        Dim DocumentoSalidaImportacion As New DocumentoSalidaImportacion_Class
        Dim DetalleSalidaImportacion As New DetalleSalidaImportacion_Class

        _InicializaBitacora(TipoIntercambio.DocumentoSalidaImportacion)

        DocumentoSalidaImportacion.IDEstadoInterfaz = EstadoInterfaz.Cuarentena
        DocumentoSalidaImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.ErrorImportacionExportacion

        DocumentoSalidaImportacion.Modifica(DocumentoSalidaImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)

        If Not DocumentoSalidaImportacion.Err Then
            DetalleSalidaImportacion.IDEstadoInterfaz = EstadoInterfaz.Cuarentena
            DetalleSalidaImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.ErrorImportacionExportacion

            DetalleSalidaImportacion.Modifica(DetalleSalidaImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)

            If Not DetalleSalidaImportacion.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = DetalleSalidaImportacion.Err
                _ErrorStr = DetalleSalidaImportacion.ErrorStr
            End If
        Else
            _Err = DocumentoSalidaImportacion.Err
            _ErrorStr = DocumentoSalidaImportacion.ErrorStr
        End If

        DetalleSalidaImportacion = Nothing
        DocumentoSalidaImportacion = Nothing
    End Sub


    ''' <summary>
    ''' Cuando la bandera viene como "B" entra a actualizar los datos en diferentes tablas "Storage"
    ''' </summary>
    ''' <remarks>Utilizado por el programa principal y el servicio de Windows de Interfaces</remarks>
    ''' Clase: DocumentoSalidaImportacion_Class
    ''' Metodo: _ValorConfiguracionInterfaz, _ControlaDocumentoSalidaImportacion, _RegistraBitacora, _CancelaDocumentoSalidaImportacionAntiguo
    ''' Fecha:  10/Dic/2008
    Public Sub DocumentoSalidaImportacion()
        Dim _RutaAccesoPlano As String = ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)

        _InicializaBitacora(TipoIntercambio.DocumentoSalidaImportacion)

        ' _DiasRegistroAntiguo feeds every RestaDiaAFecha cutoff in this class, so it has to be
        ' loaded before the cancellation and import steps below.
        _DiasRegistroAntiguo = _ValorConfiguracionInterfaz("RestaDiasRegistroAntiguo", InterfazComun_Class.TipoIntercambio.DocumentoSalidaImportacion)

        _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "//Cancela documento antiguo//")
        _CancelaDocumentoSalidaImportacionAntiguo()
        _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "//Termina cancela documento antiguo//")

        ' A cancellation failure is logged but does not stop the run.
        If _Err Then
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... Error, no se realizo la cancelacion de documentos antiguos de " & _DiasRegistroAntiguo & " dias del dia de hoy hacia atras")
        End If

        ' _Err may still hold a cancellation failure at this point. Initialization changes _Err
        ' only for the two matching projects, so for any other project a failed cancellation also
        ' skips the reset and import stages.
        _ControlaDocumentoSalidaImportacion()
    End Sub

#End Region
#End Region

End Class
