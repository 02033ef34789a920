''' <summary>
''' Confirms where warehouse sets (Conjunto records) are placed, either one set at a time or for
''' every set of a receipt document or receipt line. Public methods check their arguments and copy
''' them into shared state such as IDConjunto, IDUsuario, InicioTransaccion and TransaccionDB, then
''' hand off to _ApartaConjunto, _ConfirmaUbicacion, _RechazaConjunto or the automatic path. The
''' automatic path opens or reuses a database transaction and reads the document's company and
''' receipt type. It then loads the receipt configuration and runs the sets in task type 3 one by
''' one through location lookup, task removal, placement and transaction logging. Afterwards it
''' calls _Procesa and may print labels. Each step reports through _Err and _ErrorStr, and later
''' steps run only while _Err is False.
''' </summary>
Public Class ConfirmaUbica_Class
    Inherits ConfirmaUbicaComun_Class

#Region "Metodos privados"

    ''' <summary>
    ''' Prints labels for the whole receipt document, with no line number and no printer argument,
    ''' through GeneraEtiqueta_Class.
    ''' </summary>
    Private Sub _EtiquetaDocto()
        ' Para DocumentoIngreso
        Dim GenEtiq As New GeneraEtiqueta_Class

        ' The literal 4 is the same value that _ConfirmaUbicacionAutomatica assigns to
        ' IDTipoTransaccion before calling this method.
        GenEtiq.DocumentoIngreso(IDBodega, IDCompania, IDTipoIngreso, IDDocumentoIngreso, IDUsuario, 4, IDNivelImpresionEtiqueta)

        ' Replaces the class error state with the generator's result, so a successful print clears
        ' _Err and _ErrorStr.
        If Not GenEtiq.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = GenEtiq.Err
            _ErrorStr = GenEtiq.ErrorStr
        End If

        GenEtiq = Nothing
    End Sub
    ''' <summary>
    ''' Prints labels for a single receipt line; unlike _EtiquetaDocto it also passes
    ''' IDDetalleIngreso and the optional IDImpresora.
    ''' </summary>
    Private Sub _EtiquetaDetalle()
        ' Para DetallleIngreso
        Dim GenEtiq As New GeneraEtiqueta_Class

        GenEtiq.DetalleIngreso(IDBodega, IDCompania, IDTipoIngreso, IDDocumentoIngreso, IDDetalleIngreso, IDUsuario, 4, IDNivelImpresionEtiqueta, IDImpresora)

        If Not GenEtiq.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = GenEtiq.Err
            _ErrorStr = GenEtiq.ErrorStr
        End If

        GenEtiq = Nothing
    End Sub

    ''' <summary>
    ''' Loads the sets that sit in task type 3 for the current warehouse and places them one after
    ''' another. sDocumento "Documento" filters by document, and any other value filters by receipt
    ''' line; the document and line IDs must already be on _Conjunto. The single _Conjunto object is
    ''' reused, so each row overwrites the values left by the previous row.
    ''' </summary>
    Private Sub _Conjuntos(ByVal sDocumento As String)
        ' Busca los Conjuntos 
        Dim dtConjunto As DataTable = Nothing
        ' x indexes the same row as r, because it rises by one at the end of every pass that does
        ' not exit.
        Dim x As Integer = 0
        Dim iPosicion As Integer
        Dim iUbicacion As Integer
        Dim dsConjunto As DataSet

        ' IDTipoTarea 3 chooses which task's sets are selected.
        _Conjunto.IDBodega = IDBodega
        _Conjunto.IDTipoTarea = 3

        If sDocumento = "Documento" Then
            dsConjunto = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaDoctoIngreso)
        Else
            dsConjunto = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaDetIngreso)
        End If

        If Not _Conjunto.Err Then
            dtConjunto = dsConjunto.Tables(0)
            If dtConjunto.Rows.Count > 0 Then
                For Each r As DataRow In dtConjunto.Rows
                    ' The error state is cleared at the start of each row. Any failure leaves the
                    ' loop, so a later row is reached only after the earlier rows have all
                    ' succeeded.
                    _Err = False
                    _ErrorStr = Nothing
                    ' Columns read without an IsNull check, such as IDConjunto, Posicion,
                    ' LoteInterno, Cantidad and FechaCaducidad, must be non-null in the result.
                    _Conjunto.IDConjunto = dtConjunto.Rows(x)("IDConjunto")
                    _Conjunto.IDBodega = dtConjunto.Rows(x)("IDBodega")
                    _Conjunto.IDCompania = dtConjunto.Rows(x)("IDCompania")
                    _Conjunto.IDTipoContenedor = dtConjunto.Rows(x)("IDTipoContenedor")
                    _Conjunto.IDContenedor = dtConjunto.Rows(x)("IDContenedor")
                    _Conjunto.IDDocumentoIngreso = dtConjunto.Rows(x)("IDDocumentoIngreso")
                    _Conjunto.IDDetalleIngreso = dtConjunto.Rows(x)("IDDetalleIngreso")
                    _Conjunto.IDEstadoCalidad = dtConjunto.Rows(x)("IDEstadoCalidad")
                    _Conjunto.IDProducto = dtConjunto.Rows(x)("IDProducto")
                    ' Nullable columns become Nothing instead of DBNull. For example, a row with
                    ' no IDUbicacion leaves _Conjunto.IDUbicacion as Nothing.
                    _Conjunto.IDUnidadMedida = IIf(dtConjunto.Rows(x).IsNull("IDUnidadMedida"), Nothing, dtConjunto.Rows(x)("IDUnidadMedida"))
                    _Conjunto.IDUbicacion = IIf(dtConjunto.Rows(x).IsNull("IDUbicacion"), Nothing, dtConjunto.Rows(x)("IDUbicacion"))
                    _Conjunto.IDDestino = IIf(dtConjunto.Rows(x).IsNull("IDDestino"), Nothing, dtConjunto.Rows(x)("IDDestino"))
                    _Conjunto.ConjuntoOrigen = IIf(dtConjunto.Rows(x).IsNull("ConjuntoOrigen"), Nothing, dtConjunto.Rows(x)("ConjuntoOrigen"))
                    _Conjunto.EtiquetaMaestra = IIf(dtConjunto.Rows(x).IsNull("EtiquetaMaestra"), Nothing, dtConjunto.Rows(x)("EtiquetaMaestra"))
                    _Conjunto.Posicion = dtConjunto.Rows(x)("Posicion")
                    _Conjunto.LoteInterno = dtConjunto.Rows(x)("LoteInterno")
                    _Conjunto.LoteFabricante = IIf(dtConjunto.Rows(x).IsNull("LoteFabricante"), Nothing, dtConjunto.Rows(x)("LoteFabricante"))
                    _Conjunto.LoteProveedor = IIf(dtConjunto.Rows(x).IsNull("LoteProveedor"), Nothing, dtConjunto.Rows(x)("LoteProveedor"))
                    _Conjunto.CajaXConjunto = dtConjunto.Rows(x)("CajaXConjunto")
                    _Conjunto.UnidadXCaja = dtConjunto.Rows(x)("UnidadXCaja")
                    _Conjunto.Cantidad = dtConjunto.Rows(x)("Cantidad")
                    _Conjunto.FechaReanalisis = IIf(dtConjunto.Rows(x).IsNull("FechaReanalisis"), Nothing, dtConjunto.Rows(x)("FechaReanalisis"))
                    _Conjunto.FechaCaducidad = dtConjunto.Rows(x)("FechaCaducidad")
                    _Conjunto.Observacion = IIf(dtConjunto.Rows(x).IsNull("Observacion"), Nothing, dtConjunto.Rows(x)("Observacion"))
                    _Conjunto.Nota1 = IIf(dtConjunto.Rows(x).IsNull("Nota1"), Nothing, dtConjunto.Rows(x)("Nota1"))
                    _Conjunto.Nota2 = IIf(dtConjunto.Rows(x).IsNull("Nota2"), Nothing, dtConjunto.Rows(x)("Nota2"))

                    ' Steps for each set, in order: read its location data, remove it from the
                    ' task, place it, then record the transaction. Any failure ends the whole batch.
                    If _Conjunto.Cantidad > 0 Then
                        ' The same iUbicacion and iPosicion variables are passed to
                        ' _DatosUbicacion and then to _PosicionConjunto.
                        _DatosUbicacion(iUbicacion, iPosicion)
                        If _Err Then Exit For
                        _EliminaConjuntoTarea()
                        If _Err Then Exit For
                        _PosicionConjunto(iUbicacion, iPosicion)
                        If _Err Then Exit For
                        _AgregaTransConjunto()
                        If _Err Then Exit For
                    Else
                        ' A quantity of zero or less stops the batch. Sets that were already
                        ' handled in this loop are not undone here.
                        _Err = True
                        _ErrorStr = "La cantidad no es válida en la entidad Conjunto para el IDConjunto " & _Conjunto.IDConjunto & " IDDocumentoIngreso " & IDDocumentoIngreso & " IDDetalleIngreso " & IDDetalleIngreso.ToString & " o no se encuentra el conjunto en un tipo de tarea " & 3
                        Exit For
                    End If
                    x = x + 1
                Next
            Else
                ' An empty result counts as an error, so a document or line with no sets in task 3
                ' cannot be confirmed. The message shows whatever IDs _Conjunto and the class
                ' currently hold.
                _Err = True
                _ErrorStr = "Falta información en la entidad Conjunto para el IDConjunto " & _Conjunto.IDConjunto & " IDDocumentoIngreso " & IDDocumentoIngreso & " IDDetalleIngreso " & IDDetalleIngreso.ToString
            End If
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If

        ' Both the DataSet and its table are disposed on every path, including error paths.
        If Not dsConjunto Is Nothing Then
            dsConjunto.Dispose()
            dsConjunto = Nothing
        End If
        If Not dtConjunto Is Nothing Then
            dtConjunto.Dispose()
            dtConjunto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Looks up the receipt configuration by warehouse, company and receipt type. It must run after
    ''' _DatosDocumentoIngreso, which fills IDCompania and IDTipoIngreso. A successful lookup leaves
    ''' _Err unchanged.
    ''' </summary>
    Protected Sub _DatosConfiguracionIngreso()
        ' Busca la ConfiguracionIngreso que coincida con el Documento
        Dim ConfIngreso As New ConfiguracionIngreso_Class

        ConfIngreso.IDBodega = IDBodega
        ConfIngreso.IDCompania = IDCompania
        ConfIngreso.IDTipoIngreso = IDTipoIngreso

        ConfIngreso.SeleccionaProceso()

        If Not ConfIngreso.Err Then
            ' The configuration is reset before the copy, so no values from an earlier run remain.
            ' Its DistribucionIngreso later decides whether labels are printed.
            _ConfiguracionIngreso.Reinicia()
            _ConfiguracionIngreso.Asigna(ConfIngreso)
        Else
            _Err = ConfIngreso.Err
            _ErrorStr = ConfIngreso.ErrorStr
        End If

        ConfIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Reads the company and receipt type of the document named in _Conjunto.IDDocumentoIngreso.
    ''' </summary>
    Protected Sub _DatosDocumentoIngreso()
        ' Selecciona llave el Documento 
        Dim oDocumentoIngreso As New DocumentoIngreso_Class

        ' Sharing _Conjunto's command runs this query on the same transaction as the rest of the
        ' batch.
        oDocumentoIngreso.Comando = _Conjunto.Comando
        oDocumentoIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso

        oDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If Not oDocumentoIngreso.Err Then
            IDCompania = oDocumentoIngreso.IDCompania
            IDTipoIngreso = oDocumentoIngreso.IDTipoIngreso
        Else
            _Err = oDocumentoIngreso.Err
            _ErrorStr = oDocumentoIngreso.ErrorStr
        End If

        oDocumentoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Runs the automatic confirmation for a document or a receipt line. The order matters:
    ''' document key, then configuration, then sets, and each later step runs only if the earlier
    ''' ones left no error.
    ''' </summary>
    Private Sub _ConfirmaUbicacionAutomatica(ByVal sDocumento As String)
        ' Confirma los Detalles 
        IDTipoTransaccion = 4

        ' With "SI" a new transaction is opened on the "strConnSQL" connection; with any other
        ' value the caller's TransaccionDB is used as given.
        If InicioTransaccion = "SI" Then
            TransaccionDB = General_Module.TipoTransaccionDB("strConnSQL")
        End If

        ' Every query made through _Conjunto from here on goes through this transaction's command.
        _Conjunto.Comando = TransaccionDB.cmd

        ' Selecciona llave el Documento 
        _DatosDocumentoIngreso()

        If Not _Err Then
            ' Carga la configuracion del Ingreso
            _DatosConfiguracionIngreso()

            If Not _Err Then
                ' Selecciona los Conjuntos que están en una tarea 3
                _Conjuntos(sDocumento)
            End If
        End If

        ' _Procesa is called whether or not an earlier step failed, so it sees the current _Err.
        _Procesa()

        If Not (_Err) Then
            ' Labels are printed only when there is no error, the label level is not 1 and the
            ' configuration's DistribucionIngreso is "NO".
            If Not IDNivelImpresionEtiqueta = 1 Then
                If _ConfiguracionIngreso.DistribucionIngreso = "NO" Then
                    If sDocumento = "Documento" Then
                        ' Para DocumentoIngreso
                        _EtiquetaDocto()
                    Else
                        ' Para DetallleIngreso
                        _EtiquetaDetalle()
                    End If
                End If
            End If
        End If

        ' A fresh Conjunto_Class is set so the next call starts without this run's field values or
        ' command.
        _Conjunto = New Conjunto_Class
    End Sub
#End Region

#Region "Metodos publicos"

    ''' <summary>
    ''' Reserves a single set for placement confirmation and always opens its own transaction.
    ''' </summary>
    Public Sub ApartaConjuntoParaConfirmaUbica(ByVal sIDConjunto As String, _
                                               ByVal sIDUsuario As String)
        _Err = False
        _ErrorStr = Nothing

        ' In Visual Basic, comparing a String with Nothing is also True for an empty string, so ""
        ' is rejected too. When several checks fail, _ErrorStr keeps only the last message.
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If

        If Not _Err Then
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            InicioTransaccion = "SI"

            _ApartaConjunto()
        End If
    End Sub
    ''' <summary>
    ''' Confirms one set inside a transaction that this call starts itself.
    ''' </summary>
    Public Sub ConfirmaUbicacion(ByVal sIDConjunto As String, _
                                 ByVal sIDUsuario As String, _
                                 ByVal iIDRol As Integer, _
                                 Optional ByVal iIDEquipo As Integer = 0)
        _Err = False
        _ErrorStr = Nothing

        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        ' For an Integer, Nothing is 0, so a role of 0 counts as missing.
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If

        If Not _Err Then
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDEquipo = iIDEquipo
            InicioTransaccion = "SI"

            _ConfirmaUbicacion(True)
        End If
    End Sub
    ''' <summary>
    ''' Confirms one set under a transaction the caller controls through sInicioTransaccion,
    ''' sFinTransaccion and oTransaccionDB.
    ''' </summary>
    Public Sub ConfirmaUbicacion(ByVal sIDConjunto As String, _
                                 ByVal sIDUsuario As String, _
                                 ByVal iIDRol As Integer, _
                                 ByVal sInicioTransaccion As String, _
                                 ByVal sFinTransaccion As String, _
                                 ByRef oTransaccionDB As Object, _
                                 Optional ByVal iIDEquipo As Integer = 0)
        _Err = False
        _ErrorStr = Nothing

        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        ' An existing transaction is demanded only when sInicioTransaccion is exactly "NO"; any
        ' other non-empty value passes this check.
        If sInicioTransaccion = "NO" Then
            If oTransaccionDB Is Nothing Then
                _Err = True
                _ErrorStr = "Falta el valor de TransaccionDB"
            End If
        End If

        If Not _Err Then
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDEquipo = iIDEquipo
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB

            _ConfirmaUbicacion()

            ' Returns TransaccionDB through the ByRef argument, so the caller gets the transaction
            ' object as it stands after _ConfirmaUbicacion.
            oTransaccionDB = TransaccionDB
        End If
    End Sub
    ''' <summary>
    ''' Rejects a set for placement confirmation and always opens its own transaction.
    ''' </summary>
    Public Sub RechazaConjuntoParaConfirmaUbica(ByVal sIDConjunto As String, _
                                                ByVal sIDUsuario As String)
        _Err = False
        _ErrorStr = Nothing

        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If

        If Not _Err Then
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            InicioTransaccion = "SI"

            _RechazaConjunto()
        End If
    End Sub
    ''' <summary>
    ''' Confirms every task-3 set of one receipt line and may print labels for that line.
    ''' </summary>
    Public Sub ConfirmaUbicacionDetalleIngreso(ByVal sIDDocumentoIngreso As String, _
                                               ByVal iIDDetalleIngreso As Integer, _
                                               ByVal lIDBodega As Long, _
                                               ByVal sIDUsuario As String, _
                                               ByVal iIDRol As Integer, _
                                               ByVal iIDNivelImpresionEtiqueta As Integer, _
                                               ByVal sInicioTransaccion As String, _
                                               ByRef oTransaccionDB As Object, _
                                               Optional ByVal iIDEquipo As Integer = 0, _
                                               Optional ByVal iIDImpresora As String = Nothing)
        ' Confirma el DetalleIngreso
        _Err = False
        _ErrorStr = Nothing

        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If Not IsNumeric(iIDDetalleIngreso) Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleIngreso"
        End If
        ' For a Long, Nothing is 0, so warehouse 0 is rejected; a label level of 0 is rejected the
        ' same way.
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        ' Here, unlike the single-set overload, any value other than "SI" requires a transaction
        ' from the caller.
        If sInicioTransaccion <> "SI" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If Not _Err Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDDetalleIngreso = iIDDetalleIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            IDEquipo = iIDEquipo
            InicioTransaccion = sInicioTransaccion
            TransaccionDB = oTransaccionDB
            ' The printer is optional and is used only when line labels are printed.
            IDImpresora = iIDImpresora

            If Not _Err Then
                ' These IDs are what _DatosDocumentoIngreso reads and what the line-level set
                ' query filters on.
                _Conjunto.IDDocumentoIngreso = IDDocumentoIngreso
                _Conjunto.IDDetalleIngreso = IDDetalleIngreso

                _ConfirmaUbicacionAutomatica("Detalle")
            End If

        End If

    End Sub
    ''' <summary>
    ''' Confirms every task-3 set of a whole receipt document and may print labels for the document.
    ''' </summary>
    Public Sub ConfirmaUbicacionDocumentoIngreso(ByVal sIDDocumentoIngreso As String, _
                                                 ByVal lIDBodega As Long, _
                                                 ByVal sIDUsuario As String, _
                                                 ByVal iIDRol As Integer, _
                                                 ByVal iIDNivelImpresionEtiqueta As Integer, _
                                                 ByVal sInicioTransaccion As String, _
                                                 ByRef oTransaccionDB As Object, _
                                                 Optional ByVal iIDEquipo As Integer = 0)
        ' Confima los Detalles del Documento
        _Err = False
        _ErrorStr = Nothing

        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sInicioTransaccion <> "SI" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If Not _Err Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            IDEquipo = iIDEquipo
            InicioTransaccion = sInicioTransaccion
            TransaccionDB = oTransaccionDB

            ' Only the document ID is set, and the document-level query is used. After the
            ' constructor or an earlier automatic run, _Conjunto is a fresh object.
            _Conjunto.IDDocumentoIngreso = IDDocumentoIngreso

            _ConfirmaUbicacionAutomatica("Documento")
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Creates _Conjunto up front, so the public methods can set fields on it before the first
    ''' automatic run.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        _Conjunto = New Conjunto_Class
    End Sub
End Class
