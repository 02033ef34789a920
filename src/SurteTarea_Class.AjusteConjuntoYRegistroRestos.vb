' Records the picking of a taken quantity against a picking task inside one database transaction,
' passing control from _RegistraSurtidoRestos down to per-pallet and per-document steps.
' _RegistraSurtidoRestos chooses a path by the origin location's use: for use 2 it walks every
' available conjunto at that location, otherwise it picks from the single conjunto in
' DatosSurtido.IDConjunto; both paths end in _RegistraSurtidoTarima. That method spreads the
' quantity over the task's unpicked document rows, writing a conjunto transaction, a picking
' record, the output detail and the task breakdown for each row. All helpers share the _Err and
' _ErrorStr fields: a failing step sets them, and later steps are skipped by checking Err. The
' transaction is committed or rolled back here only when no outer transaction exists in
' oTransaccionDB.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web

Partial Public Class SurteTarea_Class
    Inherits ErrorGenerica_Class



    ''' <summary>
    ''' Recomputes shipment-detail states from three counts: all tasks of the shipment detail
    ''' (nRTS), those counted by TotalTareasEmbarqueCanTer (nRTSTerminadas), and picking records
    ''' still returned by the PorUbicarEnAnden query (nRPUA). All three queries run on the caller's
    ''' transaction command, so they see rows written earlier in the same transaction.
    ''' </summary>
    Private Sub _VerificaEstadoEmbarque(ByVal _DetalleEmbarque As DetalleEmbarque_Class, ByRef _TransaccionDB As Object)
        Dim objDetalleTareaSurtido As DetalleTareaSurtido_Class
        Dim objRegistroSurtido As RegistroSurtido_Class
        Dim nRTS As Integer
        Dim nRTSTerminadas As Integer
        Dim nRPUA As Integer

        objRegistroSurtido = New RegistroSurtido_Class
        objDetalleTareaSurtido = New DetalleTareaSurtido_Class

        objDetalleTareaSurtido.IDEmbarque = _DetalleEmbarque.IDEmbarque
        objDetalleTareaSurtido.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
        objDetalleTareaSurtido.Comando = _TransaccionDB.cmd
        nRTS = objDetalleTareaSurtido.TotalTareasEmbarque()
        nRTSTerminadas = objDetalleTareaSurtido.TotalTareasEmbarqueCanTer()

        objRegistroSurtido.IDEmbarque = _DetalleEmbarque.IDEmbarque
        objRegistroSurtido.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
        objRegistroSurtido.Comando = _TransaccionDB.cmd
        nRPUA = objRegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.PorUbicarEnAnden)

        ' With no tasks at all, nothing is modified and the step is reported as a state-validation
        ' error instead.
        If nRTS > 0 Then
            ' Example: nRTS 4, nRTSTerminadas 4 and nRPUA 0 set both states to 6. nRTS 4 with
            ' nRTSTerminadas 3, or any pending record, sets surtido to 5 and embarque to 4.
            If nRTS = nRTSTerminadas And nRPUA = 0 Then
                _DetalleEmbarque.IDEstadoEmbarque = 6
                _DetalleEmbarque.IDEstadoSurtido = 6

                ' Load state 3 is set only for truck-loading details with no records left by the
                ' SinCargarParaEmbarque query; otherwise IDEstadoCarga keeps whatever value the
                ' object already holds.
                If _DetalleEmbarque.CargaCamion = "SI" Then
                    If objRegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.SinCargarParaEmbarque) = 0 Then
                        _DetalleEmbarque.IDEstadoCarga = 3
                    End If
                End If
            Else
                _DetalleEmbarque.IDEstadoSurtido = 5
                _DetalleEmbarque.IDEstadoEmbarque = 4 'se actualiza el estado de embarque
            End If

            _DetalleEmbarque.Comando = _TransaccionDB.cmd
            _DetalleEmbarque.Modifica()

            ' This log entry is written before the Modifica error is checked, so it records the
            ' attempted states even if the update failed.
            Bitacora_Class.EscribeBitacora(IDBodega, BITACORASURTIDO, IDUsuario, IDEquipo, Nothing, "SurteTarea_Class.UbicaSurtidoEnAnden._UbicaSurtidoEnAnden._VerificaEstadoEmbarque._DetalleEmbarque.Modifica", _
            "Embarque: " & _DetalleEmbarque.IDEmbarque & " DetalleEmbarque: " & _DetalleEmbarque.IDDetalleEmbarque & " Etiqueta Maestra: " & EtiquetaMaestra & " IDEstadoSurtido: " & _DetalleEmbarque.IDEstadoSurtido.ToString & " IDEstadoEmbarque: " & _DetalleEmbarque.IDEstadoEmbarque.ToString & " Afecta el estado de surtido y estado de embarque del detalle de embarque", _
            Nothing)

            If _DetalleEmbarque.Err Then
                _Err = _DetalleEmbarque.Err
                _ErrorStr = _DetalleEmbarque.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = "Ocurrio un error en la validación de los estados del embarque"
        End If

        ' Written on every path, including the no-tasks error; ErrorStr may carry a message from
        ' this step or from an earlier one.
        Bitacora_Class.EscribeBitacora(IDBodega, BITACORASURTIDO, IDUsuario, IDEquipo, Nothing, "SurteTarea_Class.UbicaSurtidoEnAnden._UbicaSurtidoEnAnden._VerificaEstadoEmbarque", _
        "Embarque: " & _DetalleEmbarque.IDEmbarque & " DetalleEmbarque: " & _DetalleEmbarque.IDDetalleEmbarque & " Etiqueta Maestra: " & EtiquetaMaestra, _
        ErrorStr)

        ' The parameter is ByVal, so this only drops the local reference; the caller's object is
        ' unchanged.
        _DetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Caps the task record's CantidadTransito at the conjunto's current Cantidad; for example,
    ''' transit 10 with quantity 7 becomes 7. No update is made when transit is already within the
    ''' quantity.
    ''' </summary>
    Private Sub _AplicaAjusteConjunto(ByVal _Conjunto As Conjunto_Class, ByRef _TransaccionDB As Object)
        Dim objConjuntoLocal As Conjunto_Class
        Dim objConjuntoTarea As ConjuntoTarea_Class

        objConjuntoLocal = New Conjunto_Class
        objConjuntoTarea = New ConjuntoTarea_Class

        objConjuntoTarea.Comando = _TransaccionDB.cmd
        objConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        objConjuntoTarea.SeleccionaProceso()
        ' If the task record cannot be read, the method returns without setting _Err, so a missing
        ' record is not reported here.
        If objConjuntoTarea.Err = False Then
            objConjuntoLocal.Comando = _TransaccionDB.cmd
            objConjuntoLocal.IDConjunto = _Conjunto.IDConjunto
            objConjuntoLocal.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
            If objConjuntoLocal.Err = False Then
                If objConjuntoTarea.CantidadTransito > objConjuntoLocal.Cantidad Then
                    objConjuntoTarea.CantidadTransito = objConjuntoLocal.Cantidad
                    objConjuntoTarea.Modifica()
                    If objConjuntoTarea.Err Then
                        _Err = objConjuntoTarea.Err
                        _ErrorStr = objConjuntoTarea.ErrorStr
                    End If
                End If
            Else
                _Err = objConjuntoLocal.Err
                _ErrorStr = objConjuntoLocal.ErrorStr
            End If
        End If

        objConjuntoLocal = Nothing
        objConjuntoTarea = Nothing
    End Sub

    ''' <summary>
    ''' Marks the conjunto's task record with type 8 and state 9, creating it when none exists. A
    ''' failed SeleccionaProceso is taken to mean there is no record: a new one is added at the
    ''' task's destination location, and the conjunto itself is moved there. When the record exists
    ''' it is only retyped and given the new state; neither its location nor the conjunto's location
    ''' is changed.
    ''' </summary>
    Private Sub _AplicaEliminarConjunto(ByVal _Conjunto As Conjunto_Class, ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _TransaccionDB As Object)
        Dim objConjuntoTarea As ConjuntoTarea_Class
        Dim objConjunto As Conjunto_Class

        objConjuntoTarea = New ConjuntoTarea_Class
        objConjunto = New Conjunto_Class

        objConjuntoTarea.Comando = _TransaccionDB.cmd
        objConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        objConjuntoTarea.SeleccionaProceso()
        If objConjuntoTarea.Err = True Then
            objConjuntoTarea.IDTipoTarea = 8
            objConjuntoTarea.IDBodega = _Conjunto.IDBodega
            objConjuntoTarea.IDUbicacionActual = _DetalleTareaSurtido.IDUbicacionDestino
            objConjuntoTarea.IDEstadoTarea = 9
            objConjuntoTarea.Agrega()
            If Not objConjuntoTarea.Err Then
                objConjunto.Comando = _TransaccionDB.cmd
                objConjunto.IDUbicacion = _DetalleTareaSurtido.IDUbicacionDestino
                objConjunto.IDConjunto = _Conjunto.IDConjunto
                objConjunto.Modifica(Conjunto_Class.TipoModificacion.Ubicacion)
                If objConjunto.Err Then
                    _Err = objConjunto.Err
                    _ErrorStr = objConjunto.ErrorStr
                End If
            Else
                _Err = objConjuntoTarea.Err
                _ErrorStr = objConjuntoTarea.ErrorStr
            End If
        Else
            objConjuntoTarea.IDTipoTarea = 8
            objConjuntoTarea.IDEstadoTarea = 9
            objConjuntoTarea.Modifica()
            If objConjuntoTarea.Err Then
                _Err = objConjuntoTarea.Err
                _ErrorStr = objConjuntoTarea.ErrorStr
            End If
        End If

        objConjuntoTarea = Nothing
        objConjunto = Nothing
    End Sub

    ''' <summary>
    ''' Applies a negative adjustment to a conjunto's quantity through the Ajusta modification, so a
    ''' document quantity of 5 is sent as -5. Returns true when no error flag is set afterwards.
    ''' </summary>
    Private Function _AjustaConjunto(ByVal _IDConjunto As String, ByVal _CantidadDocumento As Double, ByRef _TransaccionDB As Object) As Boolean
        Dim objConjunto As Conjunto_Class

        objConjunto = New Conjunto_Class
        objConjunto.Comando = _TransaccionDB.Cmd
        objConjunto.IDConjunto = _IDConjunto
        objConjunto.Cantidad = _CantidadDocumento * -1
        objConjunto.Modifica(Conjunto_Class.TipoModificacion.Ajusta)
        If objConjunto.Err Then
            _Err = objConjunto.Err
            _ErrorStr = objConjunto.ErrorStr
        End If

        objConjunto = Nothing

        Return Not Err
    End Function

    ''' <summary>
    ''' Adds the picked quantity to the task breakdown row, identified by the document keys in
    ''' _Registro and by the task ID, using the AgregaSurtida modification.
    ''' </summary>
    Private Function _AfectaDesgloseDetTarSurt(ByVal _Registro As DataRow, ByVal _CantidadDocumento As Double, ByRef _TransaccionDB As Object) As Boolean
        Dim objDesgloseDetalleTareaSurtido As DesgloseDetalleTareaSurtido_Class

        objDesgloseDetalleTareaSurtido = New DesgloseDetalleTareaSurtido_Class
        objDesgloseDetalleTareaSurtido.Comando = _TransaccionDB.Cmd
        objDesgloseDetalleTareaSurtido.IDDocumentoSalida = _Registro.Item("IDDocumentoSalida")
        objDesgloseDetalleTareaSurtido.IDDetalleSalida = _Registro.Item("IDDetalleSalida")
        objDesgloseDetalleTareaSurtido.IDSubDetalleSalida = _Registro.Item("IDSubdetalleSalida")
        objDesgloseDetalleTareaSurtido.IDTarea = _Registro.Item("IDTarea")
        objDesgloseDetalleTareaSurtido.CantidadSurtida = _CantidadDocumento
        objDesgloseDetalleTareaSurtido.Modifica(DesgloseDetalleTareaSurtido_Class.TipoModificacion.AgregaSurtida)
        If objDesgloseDetalleTareaSurtido.Err Then
            _Err = objDesgloseDetalleTareaSurtido.Err
            _ErrorStr = objDesgloseDetalleTareaSurtido.ErrorStr
        End If

        objDesgloseDetalleTareaSurtido = Nothing

        Return Not Err
    End Function

    ''' <summary>
    ''' Updates one output detail line for a picked quantity and sets its picking state from the
    ''' running total.
    ''' </summary>
    Private Function _AfectaDetalleSalida(ByVal _Registro As DataRow, ByVal _CantidadDocumento As Double, ByRef _TransaccionDB As Object) As Boolean
        Dim objDetalleDocumentoSalida As DetalleSalida_Class

        objDetalleDocumentoSalida = New DetalleSalida_Class
        objDetalleDocumentoSalida.Comando = _TransaccionDB.Cmd
        objDetalleDocumentoSalida.IDDocumentoSalida = _Registro.Item("IDDocumentoSalida")
        objDetalleDocumentoSalida.IDDetalleSalida = _Registro.Item("IDDetalleSalida")
        objDetalleDocumentoSalida.IDSubDetalleSalida = _Registro.Item("IDSubdetalleSalida")
        objDetalleDocumentoSalida.SeleccionaProceso()
        If objDetalleDocumentoSalida.Err = False Then
            ' The state is chosen from the stored total plus this pass. For example, surtida 6
            ' plus this pass 4 against requerida 10 gives state 3, while this pass 3 gives 9 of 10
            ' and state 2. The test must run before CantidadSurtida is overwritten on the next
            ' line.
            If objDetalleDocumentoSalida.CantidadSurtida + _CantidadDocumento >= objDetalleDocumentoSalida.CantidadRequerida Then
                objDetalleDocumentoSalida.IDEstadoSurtido = 3
            Else
                objDetalleDocumentoSalida.IDEstadoSurtido = 2
            End If
            ' From here on, CantidadSurtida holds only this pass's quantity, and that is the value
            ' the PorSurtido modification receives.
            objDetalleDocumentoSalida.CantidadSurtida = _CantidadDocumento
            objDetalleDocumentoSalida.Modifica(DetalleSalida_Class.TipoModificacion.PorSurtido)
            If objDetalleDocumentoSalida.Err Then
                _Err = objDetalleDocumentoSalida.Err
                _ErrorStr = objDetalleDocumentoSalida.ErrorStr
            End If
        Else
            _Err = objDetalleDocumentoSalida.Err
            _ErrorStr = objDetalleDocumentoSalida.ErrorStr
        End If

        objDetalleDocumentoSalida = Nothing

        Return Not Err
    End Function

    'Paso 13: Metodos que generan la Etiqueta Contendor
    Private Function _GeneraEtiquetaContenedor(ByVal _Conjunto As Conjunto_Class, ByVal _Registro As DataRow) As String
        ' Returns the master label to stamp on a picking record and, when output distribution is
        ' on, also stores it in the EtiquetaMaestra property. The label comes from the conjunto's
        ' IDContenedor: an existing label with that value is reused; otherwise one is added with
        ' type -1, and after a failed add a second lookup is tried. Every failure along the chain,
        ' and any configuration without distribution, falls back to the current EtiquetaMaestra.
        Dim objEtiquetaMaestra As EtiquetaMaestra_Class
        Dim objDocumentoSalida As DocumentoSalida_Class
        Dim objConfiguracionSurtido As ConfiguracionSurtido_Class
        Dim cEtiquetaMaestra As String

        objEtiquetaMaestra = New EtiquetaMaestra_Class
        objDocumentoSalida = New DocumentoSalida_Class
        objConfiguracionSurtido = New ConfiguracionSurtido_Class

        objDocumentoSalida.IDDocumentoSalida = _Registro.Item("IDDocumentoSalida") 'como se traerá en la tarea, pero se puede hacer un cambio
        objDocumentoSalida.SeleccionaProceso()
        If objDocumentoSalida.Err = False Then
            objConfiguracionSurtido.IDBodega = objDocumentoSalida.IDBodega
            objConfiguracionSurtido.IDCompania = objDocumentoSalida.IDCompania
            objConfiguracionSurtido.IDTipoSalida = objDocumentoSalida.IDTipoSalida
            objConfiguracionSurtido.SeleccionaProceso()
            If Not objConfiguracionSurtido.Err Then
                ' Only the exact value "SI" enables distribution; any other value keeps the
                ' current label.
                If objConfiguracionSurtido.DistribucionSalida = "SI" Then
                    objEtiquetaMaestra.EtiquetaMaestra = _Conjunto.IDContenedor
                    objEtiquetaMaestra.SeleccionaProceso()
                    If Not objEtiquetaMaestra.Err Then
                        cEtiquetaMaestra = objEtiquetaMaestra.EtiquetaMaestra
                    Else
                        objEtiquetaMaestra.IDBodega = _Conjunto.IDBodega
                        objEtiquetaMaestra.IDTipoEtiquetaMaestra = -1
                        objEtiquetaMaestra.Agrega()
                        If Not objEtiquetaMaestra.Err Then
                            cEtiquetaMaestra = objEtiquetaMaestra.EtiquetaMaestra
                        Else
                            objEtiquetaMaestra.SeleccionaProceso()
                            If Not objEtiquetaMaestra.Err Then
                                cEtiquetaMaestra = objEtiquetaMaestra.EtiquetaMaestra
                            Else
                                cEtiquetaMaestra = EtiquetaMaestra
                            End If
                        End If
                    End If
                    ' Only the distribution path writes the result back to EtiquetaMaestra; the
                    ' other paths return the property's value unchanged.
                    EtiquetaMaestra = cEtiquetaMaestra
                Else
                    cEtiquetaMaestra = EtiquetaMaestra
                End If
            Else
                cEtiquetaMaestra = EtiquetaMaestra
            End If
        Else
            cEtiquetaMaestra = EtiquetaMaestra
        End If

        objEtiquetaMaestra = Nothing
        objDocumentoSalida = Nothing
        objConfiguracionSurtido = Nothing

        Return cEtiquetaMaestra
    End Function

    ''' <summary>
    ''' Builds and inserts one picking record for a document row and quantity. Lot, container,
    ''' destination and dock data are copied from the task detail, and key data from the conjunto.
    ''' Weight and volume are derived from the product's per-piece values times the quantity.
    ''' </summary>
    Private Function _GuardaRegistroSurtido(ByVal _Conjunto As Conjunto_Class, ByVal _Registro As DataRow, ByVal _CantidadDocumento As Double, ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _TransaccionDB As Object) As Boolean
        Dim objRegistroSurtido As RegistroSurtido_Class
        Dim objProducto As Producto_Class
        Dim dPesoProducto As Double
        Dim dVolumenProducto As Double

        objRegistroSurtido = New RegistroSurtido_Class
        objProducto = New Producto_Class

        objRegistroSurtido.IDDocumentoSalida = _Registro.Item("IDDocumentoSalida")
        objRegistroSurtido.IDDetalleSalida = _Registro.Item("IDDetalleSalida")
        objRegistroSurtido.IDSubDetalleSalida = _Registro.Item("IDSubdetalleSalida")
        objRegistroSurtido.FechaHoraSurtido = Now
        objRegistroSurtido.IDCompania = _Conjunto.IDCompania
        objRegistroSurtido.IDProducto = _Conjunto.IDProducto
        objRegistroSurtido.IDBodega = _Conjunto.IDBodega
        objRegistroSurtido.IDUbicacionActual = 0
        ' Manual picking ("SI") gets record state 7 with no user and equipment 0; all other
        ' picking gets state 1, stamped with the current user and equipment.
        If _DatosSurtido.SurtidoManual = "SI" Then
            objRegistroSurtido.IDEstadoRegistroSurtido = 7
            objRegistroSurtido.IDUsuario = Nothing
            objRegistroSurtido.IDEquipo = 0
        Else
            objRegistroSurtido.IDEstadoRegistroSurtido = 1
            objRegistroSurtido.IDUsuario = IDUsuario
            objRegistroSurtido.IDEquipo = IDEquipo
        End If
        objRegistroSurtido.IDEmbarque = _DetalleTareaSurtido.IDEmbarque
        objRegistroSurtido.IDDetalleEmbarque = _DetalleTareaSurtido.IDDetalleEmbarque
        objRegistroSurtido.CantidadSurtida = _CantidadDocumento

        ' With no master label set, only TipoSurtido 1 copies the task's label, and other types
        ' leave the record's label unset; with a label set, _GeneraEtiquetaContenedor decides it.
        If EtiquetaMaestra = Nothing Then
            If _TipoSurtido = 1 Then
                objRegistroSurtido.EtiquetaMaestra = _DetalleTareaSurtido.EtiquetaMaestra 'Asignamos la etiqueta maestra de la tarea
            End If
        Else
            objRegistroSurtido.EtiquetaMaestra = _GeneraEtiquetaContenedor(_Conjunto, _Registro)
        End If

        objRegistroSurtido.EtiquetaEmpaque = Nothing

        objProducto.IDCompania = objRegistroSurtido.IDCompania
        objProducto.IDProducto = objRegistroSurtido.IDProducto
        objProducto.SeleccionaProceso()
        If objProducto.Err = False Then
            dPesoProducto = objProducto.PesoPieza
            ' A zero VolumenPieza falls back to length × width × height. Example: quantity 3,
            ' PesoPieza 2.5, volume 0 and sides 10, 20 and 5 give weight 7.5 and volume 3 × 1000 =
            ' 3000.
            If objProducto.VolumenPieza <> 0 Then
                dVolumenProducto = objProducto.VolumenPieza
            Else
                dVolumenProducto = objProducto.LargoPieza * objProducto.AnchoPieza * objProducto.AltoPieza
            End If
            objRegistroSurtido.Peso = objRegistroSurtido.CantidadSurtida * dPesoProducto
            objRegistroSurtido.Volumen = objRegistroSurtido.CantidadSurtida * dVolumenProducto
        Else
            ' If the product cannot be read, the task detail's weight and volume are copied as
            ' they are, without scaling by this record's quantity.
            objRegistroSurtido.Peso = _DetalleTareaSurtido.Peso
            objRegistroSurtido.Volumen = _DetalleTareaSurtido.Volumen
        End If

        objRegistroSurtido.IDEstadoCalidad = _DetalleTareaSurtido.IDEstadoCalidad
        objRegistroSurtido.IDTipoContenedor = _DetalleTareaSurtido.IDTipoContenedor
        objRegistroSurtido.IDTipoLote = _DetalleTareaSurtido.IDTipoLote
        objRegistroSurtido.Lote = _DetalleTareaSurtido.Lote
        objRegistroSurtido.UnidadXCaja = _DetalleTareaSurtido.UnidadXCaja
        objRegistroSurtido.CajaXConjunto = _DetalleTareaSurtido.CajaXConjunto
        objRegistroSurtido.AsignaExistencias = _DetalleTareaSurtido.AsignaExistencias
        objRegistroSurtido.SurtidoInterno = _DetalleTareaSurtido.SurtidoInterno
        objRegistroSurtido.IDUbicacionDestino = _DetalleTareaSurtido.IDUbicacionDestino
        objRegistroSurtido.IDAnden = _DetalleTareaSurtido.IDAnden
        objRegistroSurtido.IDConjunto = _Conjunto.IDConjunto
        objRegistroSurtido.Comando = _TransaccionDB.Cmd
        objRegistroSurtido.Agrega()
        If objRegistroSurtido.Err Then
            _Err = objRegistroSurtido.Err
            _ErrorStr = objRegistroSurtido.ErrorStr
        End If

        objRegistroSurtido = Nothing

        ' Returns true only while _Err is clear. _Err is not reset here, so an error flagged
        ' earlier in the same chain also yields false.
        Return Not _Err
    End Function

    'Paso 12 Metodos que generan la transaccion del conjunto
    Private Function _RegistraTransaccionConjunto(ByVal _Conjunto As Conjunto_Class, ByVal _Registro As DataRow, ByVal _CantidadDocumento As Double, ByVal _IDTipoTransaccion As Integer, ByRef _TransaccionDB As Object) As Boolean
        ' Inserts one conjunto transaction for a document row. The conjunto's data is copied
        ' first, and then user, time, transaction type, document keys and quantity are assigned.
        ' _RegistraSurtidoTarima calls it with type 5 before any other write for a row, and a
        ' false return skips the rest of that row's steps.
        Dim objTransConjunto As TransConjunto_Class

        objTransConjunto = New TransConjunto_Class

        objTransConjunto.CopiaConjunto(_Conjunto)
        objTransConjunto.IDUsuario = IDUsuario
        objTransConjunto.FechaHora = Now
        objTransConjunto.IDTipoTransaccion = _IDTipoTransaccion
        objTransConjunto.IDDocumentoSalida = _Registro.Item("IDDocumentoSalida")
        objTransConjunto.IDDetalleSalida = _Registro.Item("IDDetalleSalida")
        objTransConjunto.IDSubdetalleSalida = _Registro.Item("IDSubdetalleSalida")
        objTransConjunto.Cantidad = _CantidadDocumento
        objTransConjunto.IDRol = IDRol
        objTransConjunto.IDEquipo = IDEquipo
        objTransConjunto.Comando = _TransaccionDB.Cmd
        objTransConjunto.Agrega()
        If objTransConjunto.Err Then
            _Err = objTransConjunto.Err
            _ErrorStr = objTransConjunto.ErrorStr
        End If

        objTransConjunto = Nothing

        Return Not _Err
    End Function

    ''' <summary>
    ''' Performs the same insertion as _RegistraTransaccionConjunto but does not set the document
    ''' keys, so only conjunto data, user, time, type, quantity, role and equipment are assigned.
    ''' </summary>
    Private Function _RegistraTransaccionConjuntoNvo(ByVal _Conjunto As Conjunto_Class, ByVal _CantidadDocumento As Double, ByVal _IDTipoTransaccion As Integer, ByRef _TransaccionDB As Object) As Boolean
        Dim objTransConjunto As TransConjunto_Class

        objTransConjunto = New TransConjunto_Class

        objTransConjunto.CopiaConjunto(_Conjunto)
        objTransConjunto.IDUsuario = IDUsuario
        objTransConjunto.FechaHora = Now
        objTransConjunto.IDTipoTransaccion = _IDTipoTransaccion
        objTransConjunto.Cantidad = _CantidadDocumento
        objTransConjunto.IDRol = IDRol
        objTransConjunto.IDEquipo = IDEquipo
        objTransConjunto.Comando = _TransaccionDB.Cmd
        objTransConjunto.Agrega()
        If objTransConjunto.Err Then
            _Err = objTransConjunto.Err
            _ErrorStr = objTransConjunto.ErrorStr
        End If

        objTransConjunto = Nothing

        Return Not _Err
    End Function


    ''' <summary>
    ''' Picking-location path. It finds the conjuntos at the task's origin location that match
    ''' product, quality state, container type, lot and pack sizes, then feeds them one at a time to
    ''' _RegistraSurtidoTarima until the taken quantity is used up.
    ''' </summary>
    Private Sub _RegistraSurtidoRestosPasSurt(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _Ubicacion As Ubicacion_Class, ByVal _TransaccionDB As Object)
        Dim objConjunto As Conjunto_Class
        Dim dcantidadARestar As Double
        Dim dsSurtirRegistros As DataSet
        Dim dtSurtirRegistros As DataTable
        Dim drSurtirRegistros As DataRow
        Dim nCuenta As Integer
        Dim nRegistros As Integer

        objConjunto = New Conjunto_Class

        ' The remaining quantity starts at the taken amount and is passed ByRef to each pallet
        ' pass, which subtracts what it picked. Example: 12 taken over conjuntos holding 5 and 10
        ' picks 5 from the first, leaving 7, and then 7 from the second.
        dcantidadARestar = DatosSurtido.CantidadTomada
        objConjunto.IDBodega = _DetalleTareaSurtido.IDBodega
        objConjunto.IDCompania = _DetalleTareaSurtido.IDCompania
        objConjunto.IDProducto = _DetalleTareaSurtido.IDProducto
        objConjunto.IDEstadoCalidad = _DetalleTareaSurtido.IDEstadoCalidad
        objConjunto.IDUbicacion = _DetalleTareaSurtido.IDUbicacionOrigen
        objConjunto.IDTipoContenedor = _DetalleTareaSurtido.IDTipoContenedor
        objConjunto.CondicionesBusqueda.IDTipoLote = _DetalleTareaSurtido.IDTipoLote
        objConjunto.CondicionesBusqueda.Lote = _DetalleTareaSurtido.Lote
        objConjunto.UnidadXCaja = _DetalleTareaSurtido.UnidadXCaja
        objConjunto.CajaXConjunto = _DetalleTareaSurtido.CajaXConjunto
        ' The search is given the transaction command only when TipoSurtido is 1.
        If TipoSurtido = 1 Then
            objConjunto.Comando = _TransaccionDB.cmd
        End If
        ' Any return value other than 1 is treated as no stock at the location.
        If objConjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.DisponiblesSurtido, dtSurtirRegistros, drSurtirRegistros) = 1 Then
            nCuenta = 0
            nRegistros = dtSurtirRegistros.Rows.Count

            _DetalleTareaSurtido.Comando = _TransaccionDB.cmd
            Tarea.Comando = _TransaccionDB.cmd

            ' The loop ends when the quantity reaches zero, when the rows run out, or when any
            ' pass sets Err. If the rows run out first, the remainder is left without an error.
            While dcantidadARestar > 0 And nCuenta < nRegistros And Not Err
                drSurtirRegistros = dtSurtirRegistros.Rows(nCuenta)
                ' _RegistraSurtidoTarima reads the conjunto to pick from through
                ' DatosSurtido.IDConjunto, so this must be set before each call.
                DatosSurtido.IDConjunto = drSurtirRegistros.Item("IDConjunto")
                _RegistraSurtidoTarima(_DetalleTareaSurtido, dcantidadARestar, _TransaccionDB, "Resto")

                nCuenta += 1
            End While
        Else
            _Err = True
            _ErrorStr = "No hay existencia del producto en la ubicacion, se asignara una nueva ubicacion de donde surtir"
        End If

        objConjunto = Nothing

        If dsSurtirRegistros IsNot Nothing Then
            dsSurtirRegistros.Dispose()
            dsSurtirRegistros = Nothing
        End If
        If dtSurtirRegistros IsNot Nothing Then
            dtSurtirRegistros.Dispose()
            dtSurtirRegistros = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Picks from the conjunto in DatosSurtido.IDConjunto. The amount is the smaller of the
    ''' conjunto's quantity and _CantidadADescontar, and it is spread across the task's unpicked
    ''' breakdown rows in table order. For each row, steps 12 to 16 run as a chain, each only if the
    ''' previous one returned true. The caller's remainder is reduced through the ByRef parameter,
    ''' and the conjunto is then updated once with the total picked.
    ''' </summary>
    Private Sub _RegistraSurtidoTarima(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _CantidadADescontar As Double, ByRef _TransaccionDB As Object, ByVal _TipoSurtido As String)
        Dim objConjunto As Conjunto_Class
        Dim dCantidadConjunto As Double
        Dim dCantidadADescontar As Double
        Dim dCantidadSurtirDet As Double
        Dim dCantidadSurtida As Double
        Dim objDesgErrgloseDetalleTareaSurtido As DesgloseDetalleTareaSurtido_Class
        Dim dsSurtirRegistros As DataSet
        Dim dtSurtirRegistros As DataTable
        Dim drSurtirRegistros As DataRow
        Dim nCuenta As Integer
        Dim nRegistros As Integer

        objConjunto = New Conjunto_Class
        objDesgErrgloseDetalleTareaSurtido = New DesgloseDetalleTareaSurtido_Class

        objConjunto.IDConjunto = DatosSurtido.IDConjunto
        objConjunto.Comando = _TransaccionDB.cmd
        objConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave) '//3 Busca el conjunto a surtir
        If Not objConjunto.Err Then
            dCantidadConjunto = objConjunto.Cantidad

            ' Example: 12 requested from a conjunto holding 8 limits this pass to 8, leaving 4 for
            ' the caller's next conjunto.
            If dCantidadConjunto < _CantidadADescontar Then
                dCantidadADescontar = dCantidadConjunto 'se le asigna la cantidad restante para completar la cantidad total a surtir
            Else
                dCantidadADescontar = _CantidadADescontar 'para una sola iteracion, la cantidad total a descontar ya esta completa
            End If

            objDesgErrgloseDetalleTareaSurtido.Comando = _TransaccionDB.Cmd
            objDesgErrgloseDetalleTareaSurtido.IDTarea = _DetalleTareaSurtido.IDTarea
            dsSurtirRegistros = objDesgErrgloseDetalleTareaSurtido.Selecciona(DesgloseDetalleTareaSurtido_Class.TipoConsulta.DeTareaNoSurtidos)
            If Not objDesgErrgloseDetalleTareaSurtido.Err Then
                dtSurtirRegistros = dsSurtirRegistros.Tables(0)
                If dtSurtirRegistros.Rows.Count > 0 Then
                    nRegistros = dtSurtirRegistros.Rows.Count
                    nCuenta = 0
                    dCantidadSurtida = 0
                    _DetalleTareaSurtido.Comando = _TransaccionDB.cmd
                    While dCantidadADescontar > 0 And nCuenta < nRegistros And Not Err 'Paso 7: Inicia a recorrer los registros, debe ser siempre menor que el numero total de registros
                        drSurtirRegistros = dtSurtirRegistros.Rows(nCuenta)
                        ' Each row takes what it still needs, capped by what is left. For example,
                        ' rows needing 5 and 6 against an amount of 8 take 5, then 3.
                        dCantidadSurtirDet = drSurtirRegistros.Item("CantidadRequerida") - drSurtirRegistros.Item("CantidadSurtida")
                        If dCantidadSurtirDet > dCantidadADescontar Then
                            dCantidadSurtirDet = dCantidadADescontar
                        End If
                        General_Module.Sleep(1)
                        If _RegistraTransaccionConjunto(objConjunto, drSurtirRegistros, dCantidadSurtirDet, 5, _TransaccionDB) Then 'Paso 12
                            If _GuardaRegistroSurtido(objConjunto, drSurtirRegistros, dCantidadSurtirDet, _DetalleTareaSurtido, _TransaccionDB) Then ' Paso 13
                                If _AfectaDetalleSalida(drSurtirRegistros, dCantidadSurtirDet, _TransaccionDB) Then 'Paso 14
                                    If _AfectaDesgloseDetTarSurt(drSurtirRegistros, dCantidadSurtirDet, _TransaccionDB) Then 'Paso 15
                                        _AfectaDetalleTarea(_DetalleTareaSurtido, dCantidadSurtirDet, _TransaccionDB) ' Paso 16
                                    End If
                                End If
                            End If
                        End If

                        ' All three counters move even when a step in the chain failed; the loop
                        ' then stops on Err. Rounding to nDECIMALES keeps binary fraction
                        ' leftovers, such as those from 0.1 steps, from leaving a tiny positive
                        ' amount that would run another row.
                        _CantidadADescontar = Math.Round(_CantidadADescontar - dCantidadSurtirDet, nDECIMALES)
                        dCantidadADescontar = Math.Round(dCantidadADescontar - dCantidadSurtirDet, nDECIMALES)
                        dCantidadSurtida = Math.Round(dCantidadSurtida + dCantidadSurtirDet, nDECIMALES)

                        nCuenta += 1
                    End While

                    ' The conjunto is reduced once, by the rounded sum over all rows, and only
                    ' when no row failed.
                    If Not Err Then
                        _AfectaConjunto(objConjunto, dCantidadSurtida, _DetalleTareaSurtido, _TransaccionDB, _TipoSurtido)
                    End If
                Else
                    _Err = True
                    _ErrorStr = "No hay documentos por afectar con la tarea"
                End If
            Else
                _Err = True
                _ErrorStr = objDesgErrgloseDetalleTareaSurtido.ErrorStr
            End If
        Else
            ' Any failure to read the conjunto is reported as the pallet no longer existing.
            _Err = True
            _ErrorStr = "La tarima indicada ya no existe. Se asignará una nueva tarima para surtir"
        End If

        objConjunto = Nothing
        objDesgErrgloseDetalleTareaSurtido = Nothing
        If dsSurtirRegistros IsNot Nothing Then
            dsSurtirRegistros.Dispose()
            dsSurtirRegistros = Nothing
        End If

        If dtSurtirRegistros IsNot Nothing Then
            dtSurtirRegistros.Dispose()
            dtSurtirRegistros = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Requests replenishment of the task's origin location for its product, with RellenaPS "NO"
    ''' and mode "A". Any exception is caught and discarded, so a failed request changes neither
    ''' _Err nor the already committed picking.
    ''' </summary>
    Private Sub _RegistraTareaResurtidoProducto(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class)
        Dim objResurtido As Resurtido_Class
        Dim cIDTarea As String

        objResurtido = New Resurtido_Class

        Try
            objResurtido.RellenaPS = "NO"
            objResurtido.SolicitaResurtido(Nothing, _
                                           _DetalleTareaSurtido.IDBodega, _
                                           _DetalleTareaSurtido.IDUbicacionOrigen, _
                                           _DetalleTareaSurtido.IDCompania, _
                                           _DetalleTareaSurtido.IDProducto, _
                                           cIDTarea, _
                                           "A")
        Catch ex As Exception

        End Try

        objResurtido = Nothing
    End Sub

    ''' <summary>
    ''' Entry point for recording leftover picking of DatosSurtido.CantidadTomada against one task
    ''' detail and its origin location. It reuses oTransaccionDB when one is open and leaves commit
    ''' and rollback to its owner. Otherwise it opens a transaction from the "strConnSQL" setting,
    ''' runs every step, and either commits with Procesa or rolls back on the first error.
    ''' </summary>
    Private Sub _RegistraSurtidoRestos(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _ubicacion As Ubicacion_Class)
        Dim dcantidadARestar As Double
        Dim TransaccionDB As Object

        ' Zero or negative taken quantities are rejected before any transaction is opened.
        If DatosSurtido.CantidadTomada > 0 Then
            If oTransaccionDB IsNot Nothing Then
                TransaccionDB = oTransaccionDB
            Else
                TransaccionDB = TipoTransaccionDB("strConnSQL")
            End If

            ' Origin locations with use 2 go through the multi-conjunto search and, on success,
            ' flag a replenishment request; all others pick from the single conjunto already set
            ' in DatosSurtido.IDConjunto.
            If _ubicacion.IDUsoUbicacion = 2 Then
                _RegistraSurtidoRestosPasSurt(_DetalleTareaSurtido, _ubicacion, TransaccionDB)
                If Not Err Then
                    _RegistraTareaResurtido = True
                End If
            Else
                _DetalleTareaSurtido.Comando = TransaccionDB.cmd
                _Tarea.Comando = TransaccionDB.cmd
                dcantidadARestar = DatosSurtido.CantidadTomada

                _RegistraSurtidoTarima(_DetalleTareaSurtido, dcantidadARestar, TransaccionDB, "Restos")
            End If

            ' The follow-up steps run in this order, each only while no error is set: task and
            ' detail states, cancellation confirmation, shipment state, then location effects.
            If Not Err Then
                _AfectaEstadosTareaYDetalle(_DetalleTareaSurtido, TransaccionDB)
            End If
            If Not Err Then
                _ConfirmaCancelacionTareas(_DetalleTareaSurtido)
            End If
            If Not Err Then
                _VerificaEstadoEmbarque(_DetalleTareaSurtido, TransaccionDB)
            End If
            If Not Err Then
                _AfectacionesUbicacion(_ubicacion, _DetalleTareaSurtido, TransaccionDB)
            End If

            ' Commit, rollback and every step after the commit happen only for a transaction
            ' opened here; with an outer transaction, these are left to its owner.
            If oTransaccionDB Is Nothing Then
                If Not Err Then
                    Procesa(TransaccionDB)
                    If Not Err Then

                        ' The subproject is read from the company value in the current web
                        ' session, so this path needs an HttpContext with a session. One
                        ' subproject value gets an extra sorter call with the taken quantity.
                        Dim cSubProyecto As String = Common_Class.ObtieneSubProyecto(HttpContext.Current.Session("Cia"))
                        If cSubProyecto = "GALVAREL" Then
                            SorterGalvarel(_DetalleTareaSurtido, DatosSurtido.CantidadTomada)
                        End If
                        ' Releasing the origin location and requesting replenishment run after the
                        ' commit, so their outcome does not lead to a rollback of the picking.
                        Call LiberaUbicacion(_DetalleTareaSurtido.IDBodega, _DetalleTareaSurtido.IDUbicacionOrigen)

                        If _RegistraTareaResurtido Then
                            _RegistraTareaResurtidoProducto(_DetalleTareaSurtido)
                        End If
                    End If
                Else
                    ' Any error from the picking or the follow-up steps discards all writes made
                    ' in this transaction.
                    Rollback(TransaccionDB)
                End If
            End If
        Else
            _Err = True
            _ErrorStr = "La cantidad a descontar no puede ser menor o igual a cero"
        End If
    End Sub

End Class
