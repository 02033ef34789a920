''' <summary>
''' Moves the surtido rows behind a master label onto a new outbound document, then fulfils that
''' document, each phase inside its own database transaction. ConsultaDocto only reads the first
''' surtido row for a label. LiberaConjunto registers the label as a logical container and re-points
''' each conjunto to the destination. It adds one detail per processed row to a single new document,
''' then deletes the source tasks, the surtido records and the label. SurteConjunto walks the new
''' document's details through quality reservation, internal transfer, fulfilment registration and
''' conjunto update. Every step reports through the inherited _Err and _ErrorStr, which Procesa
''' reads last to decide between commit and rollback.
''' </summary>
Public Class CamionRemision_Class
Inherits ErrorGenerica_Class

    'Obtiene datos
    Public Sub ConsultaDocto(ByRef IDTipoSalida As Integer, _
                             ByRef IDDestino As String, _
                             ByRef IDDocumentosalida As String, _
                             ByVal EtiquetaMaestra As String)

        ' Reads the surtido data for EtiquetaMaestra and copies three columns of the first row
        ' only into the ByRef arguments. When no row comes back, the arguments keep whatever
        ' values the caller passed in. A null column maps to Nothing, which for the Integer
        ' IDTipoSalida becomes 0. No transaction is opened here, so the read runs on whatever
        ' command RegistroSurtido_Class uses by default.
        Dim oDS As System.Data.DataSet
        Dim oDT As System.Data.DataTable
        Dim oRegs As New RegistroSurtido_Class

        oDS = Nothing : oDT = Nothing

        oDS = oRegs.ObtieneDatosCamionRemision(EtiquetaMaestra)
        If Not oRegs.Err Then
            oDT = oDS.Tables(0)
            If 0 < oDT.Rows.Count Then
                ' IIf evaluates both of its arguments, so Item is read even for a null column;
                ' only the IsNull test decides which of the two values is assigned.
                IDTipoSalida = IIf(oDT.Rows(0).IsNull("IDTipoSalida"), Nothing, oDT.Rows(0).Item("IDTipoSalida"))
                IDDestino = IIf(oDT.Rows(0).IsNull("IDDestino"), Nothing, oDT.Rows(0).Item("IDDestino"))
                IDDocumentosalida = IIf(oDT.Rows(0).IsNull("IDDocumentosalida"), Nothing, oDT.Rows(0).Item("IDDocumentosalida"))
            End If
        End If

        ' The error state is copied from the registro object whether or not rows were found, so an
        ' empty result still leaves _Err False.
        _Err = oRegs.Err
        _ErrorStr = oRegs.ErrorStr

        ' Both the set and its first table are disposed, and the references are cleared so a
        ' second call starts fresh.
        If Not oDS Is Nothing Then oDS.Dispose() : oDS = Nothing
        If Not oDT Is Nothing Then oDT.Dispose() : oDT = Nothing

        oRegs = Nothing

    End Sub

    'Truncar la tabla de trabajo de los surtidos
    Public Function LiberaConjunto(ByVal EtiquetaMaestra As String, ByVal IDDoctoSalidaNvo As String, ByVal IDAnden As Long) As String

        ' All helper objects get the same command from one transaction, so their writes commit or
        ' roll back together in Procesa. IDDoctoSalidaNvo is the outbound document to extend. When
        ' it is Nothing, the first processed row creates the document, and its key is carried into
        ' the later rows, so those rows all land on that one document. IDAnden is only passed
        ' through to GeneraDocumentoSalida.
        Dim oDS As System.Data.DataSet
        Dim oDSDesEtiq As System.Data.DataSet
        Dim oDT As System.Data.DataTable
        Dim oDTDesEtiq As System.Data.DataTable
        Dim oRegs As New RegistroSurtido_Class
        Dim oDctoSalida As New DocumentoSalida_Class
        Dim oDetalleSalida As New DetalleSalida_Class
        Dim oCont As New Contenedor_Class
        Dim oEtiq As New EtiquetaMaestra_Class
        Dim oTrans As Object
        ' IndiceLOG is the row index the loop actually reads from. It starts at 0, so the
        ' container and destination data below come from the first surtido row.
        Dim IndiceLOG As Integer = 0
        Dim IDTipoSalida As Integer
        Dim IDTipoContenedor As Integer
        Dim bContenedor As Boolean = False

        ' Opens the transaction for connection key strConnSQL; every later write in this call goes
        ' through oTrans.cmd.
        oTrans = TipoTransaccionDB("strConnSQL")
        oRegs.Comando = oTrans.cmd
        oDctoSalida.Comando = oTrans.cmd
        oDetalleSalida.Comando = oTrans.cmd
        oCont.Comando = oTrans.cmd
        oEtiq.Comando = oTrans.cmd
        ' The surtido rows are read inside the transaction, so they can be read again and changed
        ' consistently within this call.
        oDS = oRegs.ObtieneDatosCamionRemision(EtiquetaMaestra)
        If Not oRegs.Err Then

            oDT = oDS.Tables(0)
            If 0 < oDT.Rows.Count Then

                ' Destination and container type come from the source document named in the first
                ' surtido row, and are applied to every row.
                oDSDesEtiq = oDctoSalida.ObtieneDestinoTipoContenedor(oDT.Rows(0).Item("IDDocumentoSalida"))
                If Not oDctoSalida.Err Then
                    oDTDesEtiq = oDSDesEtiq.Tables(0)
                    If 0 < oDTDesEtiq.Rows.Count Then
                        oDctoSalida.IDDestino = IIf(oDTDesEtiq.Rows(0).IsNull("IDDestino"), Nothing, oDTDesEtiq.Rows(0).Item("IDDestino"))
                        oDctoSalida.IDDocumentoSalida = IIf(oDTDesEtiq.Rows(0).IsNull("IDDocumentoSalida"), Nothing, oDTDesEtiq.Rows(0).Item("IDDocumentoSalida"))
                        ' A null container type falls back to 1. When the lookup returns no row,
                        ' IDDestino and IDDocumentoSalida stay unset on oDctoSalida, and
                        ' IDTipoContenedor stays 0.
                        IDTipoContenedor = IIf(oDTDesEtiq.Rows(0).IsNull("IDTipoContenedor"), 1, oDTDesEtiq.Rows(0).Item("IDTipoContenedor"))
                    End If

                    ' The logical container is keyed by the label text itself and takes its bodega
                    ' and compania from the first row.
                    oCont.IDBodega = oDT.Rows(IndiceLOG).Item("IDBodega")
                    oCont.IDCompania = oDT.Rows(IndiceLOG).Item("IDCompania")
                    oCont.IDContenedor = EtiquetaMaestra
                    oCont.IDTipoContenedor = IDTipoContenedor
                    oCont.Nombre = "Contenedor Lógico"
                    ' The container is added only when the search returns no match, so calling
                    ' again for the same label reuses the existing container instead of adding a
                    ' second one.
                    oDSDesEtiq = oCont.SeleccionaBuscaGeneral()
                    If Not oCont.Err Then
                        oDTDesEtiq = oDSDesEtiq.Tables(0)
                        If oDTDesEtiq.Rows.Count = 0 Then
                            oCont.Agrega()
                        End If

                        ' bContenedor becomes True whether the container already existed or was
                        ' just added. When the search itself fails, bContenedor stays False and
                        ' the loop below processes no row.
                        If Not oCont.Err Then
                            bContenedor = True
                        End If

                        _Err = oCont.Err
                        _ErrorStr = oCont.ErrorStr
                    End If

                    ' For each surtido row, its keys are loaded into oRegs, its conjunto is
                    ' re-pointed to the destination, and a detail line is appended to the new
                    ' document. The first failure of ActualizaConjunto stops the loop with _Err
                    ' set.
                    For Each Row As System.Data.DataRow In oDT.Rows
                        If bContenedor Then

                            ''OBTENER DATOS PARA SELECCIÓN DE DETALLE'S DE DOCTO SALIDA''
                            oRegs.IDCompania = oDT.Rows(IndiceLOG).Item("IDCompania")
                            oRegs.IDBodega = oDT.Rows(IndiceLOG).Item("IDBodega")
                            oRegs.IDAnden = oDT.Rows(IndiceLOG).Item("IDAnden")
                            oRegs.IDEmbarque = oDT.Rows(IndiceLOG).Item("IDEmbarque")
                            oRegs.IDDocumentoSalida = oDT.Rows(IndiceLOG).Item("IDDocumentoSalida")
                            oRegs.IDConjunto = oDT.Rows(IndiceLOG).Item("IDConjunto")
                            oRegs.IDDetalleSalida = oDT.Rows(IndiceLOG).Item("IDDetalleSalida")
                            oRegs.IDSubDetalleSalida = oDT.Rows(IndiceLOG).Item("IDSubDetalleSalida")
                            oRegs.IDDetalleEmbarque = oDT.Rows(IndiceLOG).Item("IDDetalleEmbarque")
                            oRegs.IDUbicacionDestino = oDT.Rows(IndiceLOG).Item("IDUbicacionDestino")
                            oRegs.IDProducto = oDT.Rows(IndiceLOG).Item("IDProducto")
                            oRegs.CantidadSurtida = oDT.Rows(IndiceLOG).Item("CantidadSurtida")
                            oRegs.IDEstadoCalidad = oDT.Rows(IndiceLOG).Item("IDEstadoCalidad")
                            oRegs.EtiquetaMaestra = oDT.Rows(IndiceLOG).Item("EtiquetaMaestra")
                            oRegs.FechaHoraSurtido = oDT.Rows(IndiceLOG).Item("FechaHoraSurtido")
                            ' The container type found above is stored on every detail line, not a
                            ' per-row value.
                            oRegs.IDTipoContenedor = IDTipoContenedor
                            IDTipoSalida = oDT.Rows(IndiceLOG).Item("IDTipoSalida")
                            ' The backorder type is read per row, but only the row that creates
                            ' the document actually uses it.
                            Dim IDTipoBackorder As Integer = oDT.Rows(IndiceLOG).Item("IDTipoBackorder")

                            ' The conjunto is re-pointed to the first row's destination using this
                            ' row's document and location. A failure sets _Err, which later skips
                            ' the deletions and forces a rollback.
                            If Not ActualizaConjunto(oRegs.IDConjunto, oDctoSalida.IDDestino, oRegs.IDDocumentoSalida, oTrans, oRegs.IDUbicacionDestino) Then
                                Exit For
                            End If

                            ' The returned key is fed back in. The first call, with Nothing, draws
                            ' a sequence number and creates the document, and later calls only add
                            ' details. A Nothing result sends the next row down the creation
                            ' branch again.
                            IDDoctoSalidaNvo = GeneraDocumentoSalida(IDDoctoSalidaNvo, oTrans, oRegs, oDctoSalida.IDDestino, IDTipoSalida, IDTipoBackorder, IDAnden)

                            IndiceLOG = IndiceLOG + 1

                        End If

                    Next

                    ' Tasks are removed for the source document read from the first row, not for
                    ' the new document, and only when no step above failed. After that the surtido
                    ' records are deleted, then the master label itself, in that order.
                    If Not _Err AndAlso EliminaTareas(oDctoSalida.IDDocumentoSalida, oTrans) Then
                        ' Mode DeEmbarque deletes using the keys oRegs still holds, which are
                        ' those of the last processed row.
                        oRegs.Elimina(RegistroSurtido_Class.TipoElimina.DeEmbarque)
                        _Err = oRegs.Err
                        _ErrorStr = oRegs.ErrorStr
                        If Not oRegs.Err Then
                            oEtiq.EtiquetaMaestra = EtiquetaMaestra
                            oEtiq.Elimina()
                            _Err = oEtiq.Err
                            _ErrorStr = oEtiq.ErrorStr
                            ' A failed label delete clears the returned key. _Err stays set, so
                            ' Procesa rolls back.
                            If oEtiq.Err Then
                                IDDoctoSalidaNvo = Nothing
                            End If
                        Else
                            IDDoctoSalidaNvo = Nothing
                        End If
                    End If
                End If
            Else
                ' No surtido rows for the label is reported as an error, so Procesa rolls back,
                ' although nothing was written.
                _Err = True
                _ErrorStr = "La etiqueta proporcionada no es valida ó no se encuentra en el anden lista para carga"
            End If
        End If

        ' Commits only when _Err is still False at this point. Otherwise every change made in this
        ' call is rolled back, so no document is returned.
        If _Err Then IDDoctoSalidaNvo = Nothing
        ' Procesa commits or rolls back based on _Err, and may itself set _Err when the commit
        ' fails.
        Procesa(oTrans)

        ' Disposes the data objects. The helper references are cleared only so they can be
        ' collected.
        If Not oDTDesEtiq Is Nothing Then oDTDesEtiq.Dispose() : oDTDesEtiq = Nothing
        If Not oDSDesEtiq Is Nothing Then oDSDesEtiq.Dispose() : oDSDesEtiq = Nothing
        If Not oDS Is Nothing Then oDS.Dispose() : oDS = Nothing
        If Not oDT Is Nothing Then oDT.Dispose() : oDT = Nothing

        oRegs = Nothing
        oDctoSalida = Nothing
        oCont = Nothing
        oEtiq = Nothing

        ' The key is returned after Procesa has run, but it is not cleared when the commit itself
        ' fails.
        Return IDDoctoSalidaNvo

    End Function

    ''' <summary>
    ''' Fulfils every detail of IDDoctoSalidaNvo in one transaction. Each detail's conjunto is
    ''' reloaded, reserved by quality control, moved by an internal transfer and recorded against
    ''' the detail, then its container and label are restored and saved. Returns True only when the
    ''' last processed row completed all steps. An empty document returns False. Any failure exits
    ''' the loop and rolls back every row.
    ''' </summary>
    Public Function SurteConjunto(ByVal IDUsuario As String, ByVal IDRol As Integer, ByVal IDDoctoSalidaNvo As String) As Boolean
        Dim oTrans As Object
        Dim oDT As System.Data.DataTable
        Dim oDS As System.Data.DataSet


        Dim oDctoSalida As New DocumentoSalida_Class
        Dim oConjunto As New Conjunto_Class

        ' iWhile starts at 0 by default and indexes oDT.Rows in step with the For Each, advancing
        ' once per completed row.
        Dim iWhile As Integer

        Dim IDDetalleSalida As Long
        Dim IDSubDetalleSalida As Long

        Dim sContenEtiq As String
        Dim sEtiqMaestra As String

        Dim bActualizo As Boolean = False

        oTrans = TipoTransaccionDB("strConnSQL")
        oConjunto.Comando = oTrans.cmd
        oDctoSalida.Comando = oTrans.cmd

        oDctoSalida.IDDocumentoSalida = IDDoctoSalidaNvo
        ' Each returned row is one detail of the document and carries the conjunto, location,
        ' quantity and detail keys used below.
        oDS = oDctoSalida.SeleccionaCamionRemision()


        If Not oDctoSalida.Err Then
            oDT = oDS.Tables(0)
            If 0 < oDT.Rows.Count Then

                For Each Row As System.Data.DataRow In oDT.Rows

                    ' The conjunto is loaded by key before anything changes, so its current
                    ' container and label can be saved first.
                    oConjunto.IDConjunto = oDT.Rows(iWhile).Item("IDConjunto")
                    oConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

                    'Estas dos variables se utilizan para resguardar el contenedor y ean del conjunto, ya que al apartarlos para surtido se tienen que obviar los datos, y no se debe de perder la infomración. A estas variables se les vuelve a asigar el valor al finalizar el surtido antes de actualizar el conjunto
                    sContenEtiq = oConjunto.IDContenedor
                    ' The label to restore falls back in order: the conjunto's own label, else its
                    ' container, else the conjunto key. For example, no label and container C1
                    ' gives C1; neither gives IDConjunto.
                    If oConjunto.EtiquetaMaestra = Nothing Then
                        If oConjunto.IDContenedor = Nothing Then
                            sEtiqMaestra = oConjunto.IDConjunto
                        Else
                            sEtiqMaestra = oConjunto.IDContenedor
                        End If
                    Else
                        sEtiqMaestra = oConjunto.EtiquetaMaestra
                    End If

                    ' The document row's bodega, compania, quantity, product and location override
                    ' what was loaded, so the reservation and transfer act on the document's
                    ' values.
                    oConjunto.IDBodega = oDT.Rows(iWhile).Item("IDBodega")
                    oConjunto.IDCompania = oDT.Rows(iWhile).Item("IDCompania")
                    oConjunto.Cantidad = oDT.Rows(iWhile).Item("Cantidad")
                    oConjunto.IDProducto = oDT.Rows(iWhile).Item("IDProducto")
                    oConjunto.IDUbicacion = oDT.Rows(iWhile).Item("IDUbicacion")
                    IDDetalleSalida = oDT.Rows(iWhile).Item("IDDetalleSalida")
                    IDSubDetalleSalida = oDT.Rows(iWhile).Item("IDSubDetalleSalida")



                    ' Each step runs only after the previous one succeeded. Every helper sets _Err
                    ' and _ErrorStr itself, so the failure branches below only stop the loop.
                    If _ApartaCalidad(oTrans, IDUsuario, IDRol, oConjunto.IDConjunto, oConjunto.Cantidad, IDDoctoSalidaNvo) Then
                        If _ApartaTraspaso(oTrans, IDUsuario, IDRol, oConjunto, IDDoctoSalidaNvo, IDDetalleSalida, IDSubDetalleSalida) Then
                            If _RegistraSurtido(oTrans, IDDoctoSalidaNvo, IDDetalleSalida, IDSubDetalleSalida, oConjunto.Cantidad) Then
                                ' Set before the conjunto update. It is reset to False if that
                                ' update or the document update fails.
                                bActualizo = True

                                oConjunto.IDContenedor = sContenEtiq
                                oConjunto.EtiquetaMaestra = sEtiqMaestra
                                ' Mode Contenedor writes back the container and label saved before
                                ' the reservation.
                                oConjunto.Modifica(Conjunto_Class.TipoModificacion.Contenedor)

                                If Not oConjunto.Err Then
                                    ' Runs once per row against the same document, so it repeats
                                    ' for every detail.
                                    oDctoSalida.ModificaAndenCargaRemision()
                                    If Not oDctoSalida.Err Then
                                        bActualizo = True
                                    Else
                                        bActualizo = False
                                        _Err = True
                                        _ErrorStr = "(SurteConjunto.DocumentoSalida) " & oDctoSalida.ErrorStr
                                        Exit For
                                    End If
                                Else
                                    bActualizo = False
                                    _Err = True
                                    _ErrorStr = "(SurteConjunto.Conjunto) " & oConjunto.ErrorStr
                                    Exit For
                                End If

                            Else
                                ' No message is set here, because _RegistraSurtido already stored
                                ' its own error.
                                bActualizo = False
                                Exit For
                            End If

                        Else
                            bActualizo = False
                            Exit For
                        End If
                    Else
                        bActualizo = False
                        Exit For
                    End If
                    iWhile = iWhile + 1
                Next

            Else
                ' A document with no details counts as a failure, and Procesa rolls back an
                ' otherwise empty transaction.
                _Err = True
                _ErrorStr = "El Documento de Salida(" & IDDoctoSalidaNvo & ") no tiene detalles para procesar"
            End If
        Else
            _Err = True
            _ErrorStr = "(SurteConjunto.DocumentoSalida) " & oDctoSalida.ErrorStr
        End If


        ' Commit happens only when _Err is still False; bActualizo is not changed by the commit
        ' result.
        Procesa(oTrans)

        If Not oDS Is Nothing Then oDS.Dispose() : oDS = Nothing
        If Not oDT Is Nothing Then oDT.Dispose() : oDT = Nothing


        Return bActualizo
    End Function

    Private Function _ApartaCalidad(ByRef oTransaccionDB As Object, ByVal IDUsuario As String, ByVal IDRol As Integer, ByVal IDConjunto As String, ByVal Cantidad As Double, ByVal IDDocumentoSalida As String) As Boolean

        Dim oCalid As New ControlCalidad_Class
        Dim IDEquipo As Integer = -1
        Dim sDestinoProducto As String = "S"
        Dim sNumeroReferencia As String = "Proceso de Traspaso Dirigido"
        Dim iNumeroLinea As Integer = 1

        Dim Valor As Boolean = False

        oCalid.ControlCalidadConjunto(IDConjunto, IDUsuario, IDEquipo, sDestinoProducto, Cantidad, _
                IDRol, sNumeroReferencia, iNumeroLinea, _
                "NO", "NO", oTransaccionDB, IDDocumentoSalida)

        If Not oCalid.Err Then
            Valor = True
        Else
            Valor = False
        End If

        _Err = oCalid.Err
        ' The message is prefixed even on success, so _ErrorStr is never left Nothing after this
        ' call.
        _ErrorStr = "(ApartaCalidad) " & oCalid.ErrorStr

        oCalid = Nothing

        Return Valor
    End Function


    ''' <summary>
    ''' First runs an internal transfer of the conjunto at its bodega and location. Only when that
    ''' succeeds does it add a reservation record linking the conjunto, its quantity and the new
    ''' document's detail keys, with quality state S and equipment -1. The detail keys narrow from
    ''' the caller's Long to Integer here, and a value beyond Integer range throws
    ''' OverflowException.
    ''' </summary>
    Private Function _ApartaTraspaso(ByRef oTransaccionDB As Object, ByVal IDUsuario As String, ByVal IDRol As Integer, ByVal Conjunto As Conjunto_Class, _
                                        ByVal IDDoctoSalidaNvo As String, ByVal IDDetalleSalida As Integer, ByVal IDSubDetalleSalida As Integer) As Boolean

        Dim oTrsoCalidad As New Traspaso_Class
        Dim oTrasConjuntoApartados As New DetalleConjuntoTraspaso_Class
        Const Calidad As String = "S" 'La calidad siempre será aprovechable
        Dim bSurtioTraspaso As Boolean = False

        ' The transfer gets the caller's transaction object, so it rolls back together with the
        ' rest of SurteConjunto.
        oTrsoCalidad.TraspasoInterno(Conjunto.IDConjunto, IDUsuario, Conjunto.IDBodega, Conjunto.IDUbicacion, IDRol, oTransaccionDB, False)

        If Not oTrsoCalidad.Err Then

            oTrasConjuntoApartados.Comando = oTransaccionDB.cmd
            oTrasConjuntoApartados.IDBodega = Conjunto.IDBodega
            oTrasConjuntoApartados.IDCompania = Conjunto.IDCompania
            oTrasConjuntoApartados.IDProducto = Conjunto.IDProducto
            oTrasConjuntoApartados.IDUbicacion = Conjunto.IDUbicacion
            oTrasConjuntoApartados.IDEstadoCalidad = Calidad
            oTrasConjuntoApartados.IDConjunto = Conjunto.IDConjunto
            oTrasConjuntoApartados.Cantidad = Conjunto.Cantidad
            oTrasConjuntoApartados.IDDocumentoSalida = IDDoctoSalidaNvo
            oTrasConjuntoApartados.IDDetalleSalida = IDDetalleSalida
            oTrasConjuntoApartados.IDSubDetalleSalida = IDSubDetalleSalida
            oTrasConjuntoApartados.IDUsuario = IDUsuario
            oTrasConjuntoApartados.IDEquipo = -1
            oTrasConjuntoApartados.Agrega()

            If Not oTrasConjuntoApartados.Err Then
                bSurtioTraspaso = True
            Else
                bSurtioTraspaso = False
            End If

        Else
            bSurtioTraspaso = False
        End If

        ' The reported status comes from the transfer when it failed, else from the reservation record object.
        If oTrsoCalidad.Err Then
            _Err = oTrsoCalidad.Err
            _ErrorStr = "(ApartaTraspaso) " & oTrsoCalidad.ErrorStr
        Else
            _Err = oTrasConjuntoApartados.Err
            _ErrorStr = "(ApartaTraspaso) " & oTrasConjuntoApartados.ErrorStr
        End If

        oTrasConjuntoApartados = Nothing

        Return bSurtioTraspaso
    End Function

    ''' <summary>
    ''' Writes the surtido quantity to the detail in PorSurtido mode with state EnProceso, then
    ''' reloads the detail and sets the final state. The state is Total when the required quantity
    ''' is at most the surtido quantity, else Parcial. For example, after the reload, required 10
    ''' with surtido 6 gives Parcial, and 10 with 10 gives Total.
    ''' </summary>
    Private Function _RegistraSurtido(ByRef oTransaccionDB As Object, ByVal sIDDocumentoSalida As String, ByVal lIDDetalleSalida As Long, ByVal lIDSubDetalleSalida As Long, ByVal dCantidad As Double) As Boolean
        Dim oDetSalida As New DetalleSalida_Class
        Dim bActualizo As Boolean = False

        'SURTE DE MANERA DIRIGIDA EL DETALLE DE DESCARGA
        oDetSalida.Comando = oTransaccionDB.cmd
        oDetSalida.IDDocumentoSalida = sIDDocumentoSalida
        oDetSalida.IDDetalleSalida = lIDDetalleSalida
        oDetSalida.IDSubDetalleSalida = lIDSubDetalleSalida
        oDetSalida.CantidadSurtida = dCantidad
        oDetSalida.IDEstadoSurtido = EstadoSurtido_Class.enumEstadoSurtido.EnProceso
        oDetSalida.Modifica(DetalleSalida_Class.TipoModificacion.PorSurtido)

        If Not oDetSalida.Err Then

            'SE VERIFICA EL ESTADO DEL SURTIDO
            oDetSalida.SeleccionaProceso()
            If Not oDetSalida.Err Then
                If oDetSalida.CantidadRequerida <= oDetSalida.CantidadSurtida Then
                    oDetSalida.IDEstadoSurtido = EstadoSurtido_Class.enumEstadoSurtido.Total
                Else
                    oDetSalida.IDEstadoSurtido = EstadoSurtido_Class.enumEstadoSurtido.Parcial
                End If

                ' This second save uses the default modification mode and persists the final state
                ' chosen above.
                oDetSalida.Modifica()
                If Not oDetSalida.Err Then
                    bActualizo = True
                Else
                    bActualizo = False
                End If

            Else
                bActualizo = False
            End If
        Else
            bActualizo = False
        End If

        ' On success the error state is cleared explicitly, replacing any message left by earlier
        ' steps in the same row.
        If oDetSalida.Err Then
            _Err = oDetSalida.Err
            _ErrorStr = "(RegistraSurtido) " & oDetSalida.ErrorStr
        Else
            _Err = False
            _ErrorStr = Nothing
        End If
        Return bActualizo

    End Function


    ''' <summary>
    ''' Deletes one embarque detail, then the embarque header, under the given transaction; the
    ''' header is deleted only after the detail delete succeeds. Only the detail object's error
    ''' state is copied into _Err and _ErrorStr.
    ''' </summary>
    Private Function EliminaEmbarque(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As Integer, ByVal TransaccionDB As Object) As Boolean

        Dim oDetEmbarq As New DetalleEmbarque_Class
        Dim oEmbarque As New Embarque_Class
        Dim bExito As Boolean = False

        oDetEmbarq.Comando = TransaccionDB.cmd
        oEmbarque.Comando = TransaccionDB.cmd

        oDetEmbarq.IDEmbarque = IDEmbarque
        oDetEmbarq.IDDetalleEmbarque = IDDetalleEmbarque

        oEmbarque.IDEmbarque = IDEmbarque

        oDetEmbarq.Elimina()
        If Not oDetEmbarq.Err Then
            oEmbarque.Elimina()
            If Not oEmbarque.Err Then bExito = True
        Else
            bExito = False
        End If

        _Err = oDetEmbarq.Err
        _ErrorStr = oDetEmbarq.ErrorStr

        oEmbarque = Nothing
        oDetEmbarq = Nothing

        Return bExito

    End Function

    ''' <summary>
    ''' Finds the tasks linked to the document. For each task it deletes, in this order, its
    ''' breakdown rows, its detail rows and the task itself, all in mode CamionRemision, so children
    ''' go before the parent. A document with no tasks counts as success. A failed select leaves the
    ''' result False.
    ''' </summary>
    Public Function EliminaTareas(ByVal IdDocumentoSalida As String, ByVal TransaccionDB As Object) As Boolean
        Dim oDesgloDetTareaSurt As New DesgloseDetalleTareaSurtido_Class
        Dim oDetTareaSurt As New DetalleTareaSurtido_Class
        Dim oTareas As New Tarea_Class

        Dim oDS As System.Data.DataSet
        Dim oDT As System.Data.DataTable
        Dim iWhile As Integer = 0
        Dim bExito As Boolean = False

        oDesgloDetTareaSurt.Comando = TransaccionDB.cmd
        oDetTareaSurt.Comando = TransaccionDB.cmd
        oTareas.Comando = TransaccionDB.cmd

        oDS = oDesgloDetTareaSurt.SeleccionaTareas(IdDocumentoSalida)

        If Not oDesgloDetTareaSurt.Err Then

            oDT = oDS.Tables(0)

            If 0 < oDT.Rows.Count Then

                For Each Row As System.Data.DataRow In oDT.Rows

                    ' The same task key is reused for all three deletions, each scoped by its own
                    ' object.
                    oDesgloDetTareaSurt.IDTarea = oDT.Rows(iWhile).Item("IDTarea")
                    oDesgloDetTareaSurt.IDDocumentoSalida = IdDocumentoSalida
                    oDesgloDetTareaSurt.Elimina(DesgloseDetalleTareaSurtido_Class.TipoElimina.CamionRemision)
                    _Err = oDesgloDetTareaSurt.Err
                    _ErrorStr = oDesgloDetTareaSurt.ErrorStr

                    If Not oDesgloDetTareaSurt.Err Then

                        oDetTareaSurt.IDTarea = oDT.Rows(iWhile).Item("IDTarea")
                        oDetTareaSurt.Elimina(DetalleTareaSurtido_Class.TipoElimina.CamionRemision)
                        _Err = oDetTareaSurt.Err
                        _ErrorStr = oDetTareaSurt.ErrorStr

                        If oDetTareaSurt.Err Then
                            bExito = False
                            Exit For
                        End If

                        ' Column lookup by name in a DataRow is case-insensitive, so IdTarea reads
                        ' the same IDTarea column as above.
                        oTareas.IDTarea = oDT.Rows(iWhile).Item("IdTarea")
                        oTareas.Elimina(Tarea_Class.TipoElimina.CamionRemision)

                        If oTareas.Err Then
                            bExito = False
                            Exit For
                        End If

                        iWhile = iWhile + 1

                    End If

                Next

                ' Success means iWhile reached the row count. For example, with 3 tasks where the
                ' second fails, iWhile stops at 1, so the result is False.
                bExito = (iWhile = oDT.Rows.Count)

            Else
                bExito = True
            End If

        End If

        ' A task-delete error overrides the messages from the earlier deletions.
        If oTareas.Err Then
            _Err = oTareas.Err
            _ErrorStr = oTareas.ErrorStr
        End If

        oDesgloDetTareaSurt = Nothing
        oDetTareaSurt = Nothing
        oTareas = Nothing

        If Not oDS Is Nothing Then oDS.Dispose() : oDS = Nothing
        If Not oDT Is Nothing Then oDT.Dispose() : oDT = Nothing

        Return bExito

    End Function

    ''' <summary>
    ''' Re-points the conjunto to the destination and location in mode CamionRemision. It then
    ''' updates its transaction record with the new document and destination, and deletes its
    ''' conjunto tasks. Each step runs only after the previous one succeeded.
    ''' </summary>
    Private Function ActualizaConjunto(ByVal IDConjunto As String, ByVal IDDestino As Integer, ByVal IDDocumentoSalida As String, ByVal TransaccionDB As Object, ByVal IDUbicacion As Long) As Boolean

        Dim oConj As New Conjunto_Class
        Dim oTrasConj As New TransConjunto_Class
        Dim oTarea As New ConjuntoTarea_Class
        Dim bExito As Boolean = False

        oConj.Comando = TransaccionDB.cmd
        oTrasConj.Comando = TransaccionDB.cmd
        oTarea.Comando = TransaccionDB.cmd

        oConj.IDConjunto = IDConjunto
        oConj.IDDestino = IDDestino
        oConj.IDUbicacion = IDUbicacion
        'TRANSACCINES CON CONJUNTOS
        oTrasConj.IDDocumentoSalida = IDDocumentoSalida
        oTrasConj.IDDestino = IDDestino

        oTrasConj.IDConjunto = IDConjunto
        oTarea.IDConjunto = IDConjunto

        oConj.Modifica(Conjunto_Class.TipoModificacion.CamionRemision)
        If Not oConj.Err Then
            oTrasConj.Modifica()
            If Not oTrasConj.Err Then
                oTarea.Elimina()
                If Not oTarea.Err Then bExito = True
            End If
        Else
            bExito = False
        End If

        ' Reports the first failing object in order: conjunto, then tasks, else the transaction
        ' record's status.
        If oConj.Err Then
            _Err = oConj.Err
            _ErrorStr = oConj.ErrorStr
        ElseIf oTarea.Err Then
            _Err = oTarea.Err
            _ErrorStr = oTarea.ErrorStr
        Else
            _Err = oTrasConj.Err
            _ErrorStr = oTrasConj.ErrorStr
        End If

        Return bExito

    End Function

    ''' <summary>
    ''' Appends one detail to an existing document. The detail number is the current maximum plus
    ''' one, the subdetail is 1, the required quantity equals the surtido quantity, and the label
    ''' field carries the conjunto key. For example, maxDetalle 4 gives detail 5. Returns the
    ''' document key on success and Nothing on failure.
    ''' </summary>
    Private Function GeneraDetalleSalida(ByVal IDDoctoSalidaNvo As String, ByVal TransaccionDB As Object, ByVal RegistroSurtido As RegistroSurtido_Class, ByRef IDDetalleSalida As Integer, ByVal IDDestino As String) As String

        Dim oDet As New DetalleSalida_Class
        Dim oDS As System.Data.DataSet
        Dim oDT As System.Data.DataTable

        oDet.Comando = TransaccionDB.cmd

        If IDDoctoSalidaNvo <> Nothing Then

            oDet.IDDocumentoSalida = IDDoctoSalidaNvo
            ' maxDetalle is called after the document key is set on oDet, and runs inside the
            ' caller's transaction.
            oDet.IDDetalleSalida = oDet.maxDetalle() + 1
            oDet.IDSubDetalleSalida = 1
            oDet.IDDestino = IDDestino
            oDet.IDBodega = RegistroSurtido.IDBodega
            oDet.IDCompania = RegistroSurtido.IDCompania
            oDet.IDEstadoCalidad = RegistroSurtido.IDEstadoCalidad
            oDet.IDProducto = RegistroSurtido.IDProducto
            oDet.IDTipoContenedor = RegistroSurtido.IDTipoContenedor
            oDet.EtiquetaMaestra = RegistroSurtido.IDConjunto
            oDet.CantidadRequerida = RegistroSurtido.CantidadSurtida
            oDet.IDMotivoCancelacion = -1
            oDet.Agrega()

            _Err = oDet.Err
            _ErrorStr = oDet.ErrorStr

            If Not oDet.Err Then
                Return IDDoctoSalidaNvo
            Else
                Return Nothing
            End If

        End If

        If Not oDS Is Nothing Then oDS.Dispose() : oDS = Nothing
        If Not oDT Is Nothing Then oDT.Dispose() : oDT = Nothing

        oDet = Nothing
        RegistroSurtido = Nothing

    End Function

    ''' <summary>
    ''' With an existing key, only adds a detail. Without one, it draws the next key from the
    ''' document-sequence for the row's bodega and compania. It then creates the header, with
    ''' DocumentoReferencia pointing at the source document, and adds the first detail.
    ''' </summary>
    Private Function GeneraDocumentoSalida(ByVal IDDoctoSalidaNvo As String, ByVal TransaccionDB As Object, ByVal RegistroSurtido As RegistroSurtido_Class, ByVal IDDestino As String, ByVal IDTipoSalida As Integer, ByVal IDTipoBackorder As Integer, ByVal IdAnden As Long) As String

        Dim oDctoSalida As New DocumentoSalida_Class
        Dim oSec As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoSalida)

        oDctoSalida.Comando = TransaccionDB.cmd

        If IDDoctoSalidaNvo <> Nothing Then

            IDDoctoSalidaNvo = GeneraDetalleSalida(IDDoctoSalidaNvo, TransaccionDB, RegistroSurtido, 0, IDDestino)

        Else

            'OBTENER SECUENCIA
            oSec.IDBodega = RegistroSurtido.IDBodega
            oSec.IDCompania = RegistroSurtido.IDCompania
            ' The sequence object has no command assigned here, so it does not run on the
            ' transaction's command.
            IDDoctoSalidaNvo = oSec.GeneraSecuencia()
            _Err = oSec.Err
            _ErrorStr = oSec.ErrorStr
            If Not oSec.Err Then

                _Err = oSec.Err
                _ErrorStr = oSec.ErrorStr

                'AGREGAR DOCUMENTO DE SALIDA
                oDctoSalida.DocumentoAlternativo = Nothing
                oDctoSalida.IDDocumentoSalida = IDDoctoSalidaNvo
                oDctoSalida.IDDestino = IDDestino
                oDctoSalida.IDCompania = RegistroSurtido.IDCompania
                oDctoSalida.IDBodega = RegistroSurtido.IDBodega
                oDctoSalida.IDEstadoCalidad = RegistroSurtido.IDEstadoCalidad
                oDctoSalida.DocumentoReferencia = RegistroSurtido.IDDocumentoSalida
                oDctoSalida.FechaDocumento = RegistroSurtido.FechaHoraSurtido
                ' The surtido timestamp serves as document, start and end date alike.
                oDctoSalida.FechaInicio = RegistroSurtido.FechaHoraSurtido
                oDctoSalida.FechaFin = RegistroSurtido.FechaHoraSurtido
                oDctoSalida.IDTipoSalida = IDTipoSalida
                oDctoSalida.IDTipoBackOrder = IDTipoBackorder
                oDctoSalida.Agrega()

                _ErrorStr = oDctoSalida.ErrorStr
                _Err = oDctoSalida.Err

                If Not oDctoSalida.Err Then

                    IDDoctoSalidaNvo = GeneraDetalleSalida(IDDoctoSalidaNvo, TransaccionDB, RegistroSurtido, 1, IDDestino)
                    ' Checks the inherited error flag left by GeneraDetalleSalida, so a failed
                    ' first detail also drops the new key.
                    If Err Then IDDoctoSalidaNvo = Nothing

                End If
            End If
        End If

        oDctoSalida = Nothing
        RegistroSurtido = Nothing
        oSec = Nothing

        Return IDDoctoSalidaNvo

    End Function

    ''' <summary>
    ''' Links the document to the dock only when the AndenRemision query finds no link yet, then
    ''' sets that dock's state to Cargando. No transaction is used here. Returns False only when the
    ''' select reports an error.
    ''' </summary>
    Public Function GuardaAnden(ByVal IDDoctoSalidaNvo As String, ByVal IdAnden As Long, ByVal IdBodega As Long) As Boolean

        Dim oDctoSalida As New DocumentoSalida_Class
        Dim oAnden As New Anden_Class
        Dim bExito As Boolean = False
        Dim oDS As System.Data.DataSet
        Dim oDT As System.Data.DataTable

        oDctoSalida.IDDocumentoSalida = IDDoctoSalidaNvo
        oDctoSalida.IDBodega = IdBodega

        oDS = oDctoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.AndenRemision)
        oDT = oDS.Tables(0)

        If Not oDctoSalida.Err Then

            If oDT.Rows.Count = 0 Then
                oDctoSalida.AgregaAndenDocto(IdAnden)
                If Not oDctoSalida.Err Then
                    oAnden.IDEstadoAnden = EstadoAnden_Class.enumEstadoAnden.Cargando
                    oAnden.IDBodega = IdBodega
                    oAnden.IDAnden = IdAnden
                    oAnden.Modifica(Anden_Class.TipoModificacion.EstadoAnden)
                    bExito = True
                End If
            End If

            bExito = True

        End If

        If Not oDS Is Nothing Then oDS.Dispose() : oDS = Nothing
        If Not oDT Is Nothing Then oDT.Dispose() : oDT = Nothing

        Return bExito

    End Function

    '*************************************************************************************
    '*************************************************************************************
    Private Sub Procesa(ByVal TransaccionDB As Object)
        ' Ends the transaction according to the shared _Err flag: commits when it is clear,
        ' otherwise rolls back. A failed commit is followed by a rollback, and if that rollback
        ' fails too, its message replaces the commit message. A failed rollback after an earlier
        ' error appends its message after a double slash.
        If Not _Err Then
            Call TransaccionDB.commit
            If TransaccionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = TransaccionDB.ErrorStr
                Call TransaccionDB.rollback
                If TransaccionDB.Err = True Then
                    _Err = True
                    _ErrorStr = "(Procesa.commit) " + TransaccionDB.ErrorStr
                End If
            End If
        Else
            Call TransaccionDB.rollback
            If TransaccionDB.Err = True Then
                _Err = True
                _ErrorStr = _ErrorStr.Trim() + " // " + "(Procesa.Rollback) " + TransaccionDB.ErrorStr
            End If
        End If
    End Sub

End Class
