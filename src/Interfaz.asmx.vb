' Exposes ASMX web methods that take lists of import records (inbound documents with details and
' distributions, outbound documents with details, products, origins, destinations) and write each
' one through the record's own Agrega, Modifica or Elimina methods. Each list method first
' translates incoming company, warehouse and other codes through General_ModuleWS.ReferenciaValor
' with OpcionReferencia.VALORWMS, then saves headers before their children; if a child save fails,
' Elimina is called on the header. Results are strings: "1" when a save reports success, otherwise
' text starting with a numeric prefix such as "3 : " and the message. The first non-success result
' is kept apart and returned, so a later success does not hide an earlier failure. A further
' method builds the next outbound document identifier from a per-warehouse, per-company sequence
' row.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data

''' <summary>
''' Marks the class as an ASMX service bound to WS-I Basic Profile 1.1; ToolboxItem(False) keeps it
''' out of the designer toolbox.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://tempuri.org/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<ToolboxItem(False)> _
Public Class Interfaz
    Inherits System.Web.Services.WebService

#Region "Ingreso"

    ''' <summary>
    ''' Works in three passes over the list: code translation for every document, optional
    ''' validation, then saving. An empty list skips all of them and returns Nothing.
    ''' </summary>
    <WebMethod()> _
    Public Function AgregaDocumentoIngresoImportacion(ByVal miListaDocumentoIngreso As List(Of DocumentoIngresoImport_Class)) As String

        ' i is declared outside the Try so the Catch can call Elimina on the document that was
        ' being processed when the exception was raised.
        Dim i, j As Integer
        Dim Err As String = Nothing
        ' Suffix naming the document and detail IDs, appended to logged detail and distribution
        ' errors so the log points at the failing row.
        Dim ErrorPrueba As String = ""
        Dim SalidaOK As Boolean = True
        Dim vNumeroRegistros As Integer
        ' Holds the first failing result across the whole batch; it stays Nothing while every
        ' document returns "1".
        Dim ErrFallo As String = Nothing

        Try
            ' All headers are translated before validation runs, so the validators see the mapped
            ' company and warehouse values.
            For i = 0 To miListaDocumentoIngreso.Count - 1
                miListaDocumentoIngreso(i).IDCompania = General_ModuleWS.ReferenciaValor(1, "IDCompania", miListaDocumentoIngreso(i).IDCompania, General_ModuleWS.OpcionReferencia.VALORWMS)
                miListaDocumentoIngreso(i).IDBodega = General_ModuleWS.ReferenciaValor(1, "IDBodega", miListaDocumentoIngreso(i).IDBodega, General_ModuleWS.OpcionReferencia.VALORWMS)
            Next

            For i = 0 To miListaDocumentoIngreso.Count - 1
                ' Validation runs only on the pass with i = 0. ValidaDocumentoIngreso gets the
                ' whole list, but the destination and product checks look only at the first
                ' document's details. Their messages are concatenated, and VB compares Nothing as
                ' an empty string, so only a non-empty result counts as a failure.
                If General_ModuleWS.ValidaDatos = "SI" And i = 0 Then
                    Dim vPreValidaDetalle As New DetalleIngresoImport_Class
                    Dim vPreValidaDocumento As New DocumentoIngresoImport_Class
                    Dim vPreValidaDistribucion As New DistribucionIngresoImport_Class
                    Err = vPreValidaDocumento.ValidaDocumentoIngreso(miListaDocumentoIngreso)
                    For j = 0 To miListaDocumentoIngreso(i).DetalleIngresoImportacion.Count - 1
                        Err = Err & vPreValidaDistribucion.ValidaDestino(miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).DistribucionIngresoImportacion)
                    Next
                    Err = Err & vPreValidaDetalle.ValidaProducto(miListaDocumentoIngreso(i).DetalleIngresoImportacion)
                    vPreValidaDetalle = Nothing
                    vPreValidaDistribucion = Nothing
                    If Err <> Nothing Then
                        SalidaOK = False


                        ' A validation failure sets SalidaOK to False, so the save pass is skipped
                        ' and nothing in the batch is written.
                        Err = "3 : " & Err
                        Exit For
                    End If
                End If
            Next
            If SalidaOK Then
                For i = 0 To miListaDocumentoIngreso.Count - 1
                    ' The header's Agrega returns its status as text; details are written only
                    ' when it returns "1".
                    Err = miListaDocumentoIngreso(i).Agrega
                    If Err = "1" Then
                        For j = 0 To miListaDocumentoIngreso(i).DetalleIngresoImportacion.Count - 1
                            ' Details take the header's already-translated company and warehouse
                            ' instead of being translated one by one.
                            miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).IDCompania = miListaDocumentoIngreso(i).IDCompania
                            miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).IDBodega = miListaDocumentoIngreso(i).IDBodega
                            ' The quality state is translated only when one was supplied; an unset
                            ' value is passed on untouched.
                            If miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).IDEstadoCalidad <> Nothing Then
                                miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).IDEstadoCalidad = General_ModuleWS.ReferenciaValor(1, "IDEstadoCalidad", miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).IDEstadoCalidad, General_ModuleWS.OpcionReferencia.VALORWMS)
                            End If
                            ' Built before Agrega so the identifying text is ready if the detail
                            ' fails.
                            ErrorPrueba = " IDDocumentoIngreso : " & miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).IDDocumentoIngreso & " : IDDetalleIngreso : " & miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).IDDetalleIngreso
                            miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).Agrega()
                            ' Detail failures come back through the Err and ErrorStr properties,
                            ' not a return value. The error is logged, Err becomes "3 : " plus the
                            ' message, the header's Elimina is called, and the detail loop ends.
                            If miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).Err Then
                                General_ModuleWS.ErrorInterfaz(1, miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).ErrorStr & ErrorPrueba, False)
                                Err = "3 : " & miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).ErrorStr
                                miListaDocumentoIngreso(i).Elimina()
                                Exit For
                            Else
                                ' Count is read inside its own Try so a detail with no
                                ' distribution list counts as zero distributions, instead of
                                ' ending the whole call in the outer Catch.
                                Try
                                    vNumeroRegistros = miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).DistribucionIngresoImportacion.Count
                                Catch ex As Exception
                                    vNumeroRegistros = 0
                                End Try

                                If vNumeroRegistros > 0 Then
                                    For k = 0 To miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).DistribucionIngresoImportacion.Count - 1
                                        ' Each distribution takes the header's warehouse, matching
                                        ' what was set on the detail.
                                        miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).DistribucionIngresoImportacion(k).IDBodega = miListaDocumentoIngreso(i).IDBodega
                                        miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).DistribucionIngresoImportacion(k).Agrega()
                                        If miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).DistribucionIngresoImportacion(k).Err Then
                                            General_ModuleWS.ErrorInterfaz(1, miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).DistribucionIngresoImportacion(k).ErrorStr & ErrorPrueba, False)
                                            Err = "3 : " & miListaDocumentoIngreso(i).DetalleIngresoImportacion(j).DistribucionIngresoImportacion(k).ErrorStr
                                            miListaDocumentoIngreso(i).Elimina()
                                            ' This Exit For leaves only the distribution loop; the
                                            ' Err check further down then leaves the detail loop
                                            ' too.
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                            ' Err is still "1" from the header unless a detail or distribution
                            ' replaced it, so this stops the remaining details after any failure.
                            If Err <> "1" Then Exit For
                        Next
                    End If
                    ' Later documents are still processed after a failure. Example: document A
                    ' returns "3 : x" and document B returns "1"; Err ends as "1", but ErrFallo
                    ' holds "3 : x" and that is what the method returns.
                    If Err <> "1" AndAlso ErrFallo Is Nothing Then ErrFallo = Err
                Next
            End If
        Catch ex As Exception
            ' Any exception calls Elimina on the document at the current index, logs with the flag
            ' set to True, and returns "3 : " and the exception message at once, dropping any
            ' earlier ErrFallo.
            miListaDocumentoIngreso(i).Elimina()
            General_ModuleWS.ErrorInterfaz(1, ex.Message, True)
            Return "3 : " & ex.Message
        End Try

        ' With no failure, the last document's status is returned.
        If ErrFallo IsNot Nothing Then Err = ErrFallo
        Return Err
    End Function

    ''' <summary>
    ''' Same save pattern as the inbound method, but with no validation pass and no distributions:
    ''' each document is translated and saved in a single loop.
    ''' </summary>
    <WebMethod()> _
    Public Function AgregaDocumentoSalidaImportacion(ByVal miListaDocumentoSalida As List(Of DocumentoSalidaImport_Class)) As String

        Dim i, j As Integer
        Dim Err As String = Nothing
        Dim ErrFallo As String = Nothing

        Try
            For i = 0 To miListaDocumentoSalida.Count - 1
                miListaDocumentoSalida(i).IDCompania = General_ModuleWS.ReferenciaValor(1, "IDCompania", miListaDocumentoSalida(i).IDCompania, General_ModuleWS.OpcionReferencia.VALORWMS)

                ' For IDTipoSalida 3 or 4, the warehouse comes from the first detail rather than
                ' the header. Such a document needs at least one detail, or the index raises an
                ' exception that the Catch handles.
                If miListaDocumentoSalida(i).IDTipoSalida = 3 Or miListaDocumentoSalida(i).IDTipoSalida = 4 Then
                    miListaDocumentoSalida(i).IDBodega = General_ModuleWS.ReferenciaValor(1, "IDBodega", miListaDocumentoSalida(i).DetalleSalidaImportacion(0).IDBodega, General_ModuleWS.OpcionReferencia.VALORWMS)
                Else
                    miListaDocumentoSalida(i).IDBodega = General_ModuleWS.ReferenciaValor(1, "IDBodega", miListaDocumentoSalida(i).IDBodega, General_ModuleWS.OpcionReferencia.VALORWMS)
                End If

                Err = miListaDocumentoSalida(i).Agrega

                If Err = "1" Then
                    For j = 0 To miListaDocumentoSalida(i).DetalleSalidaImportacion.Count - 1
                        miListaDocumentoSalida(i).DetalleSalidaImportacion(j).IDCompania = miListaDocumentoSalida(i).IDCompania
                        miListaDocumentoSalida(i).DetalleSalidaImportacion(j).IDBodega = miListaDocumentoSalida(i).IDBodega

                        ' Unlike the other lookups, which pass the literal 1, this one passes the
                        ' translated company of the document. It runs even when no quality state
                        ' was supplied.
                        miListaDocumentoSalida(i).DetalleSalidaImportacion(j).IDEstadoCalidad = General_ModuleWS.ReferenciaValor(miListaDocumentoSalida(i).IDCompania, "IDEstadoCalidad", miListaDocumentoSalida(i).DetalleSalidaImportacion(j).IDEstadoCalidad, General_ModuleWS.OpcionReferencia.VALORWMS)
                        miListaDocumentoSalida(i).DetalleSalidaImportacion(j).Agrega()
                        If miListaDocumentoSalida(i).DetalleSalidaImportacion(j).Err Then
                            ' Outbound errors are logged under code 3 with the flag True, while
                            ' the inbound path uses 1 and False.
                            General_ModuleWS.ErrorInterfaz(3, miListaDocumentoSalida(i).DetalleSalidaImportacion(j).ErrorStr & " : IDDetalleIngreso : " & miListaDocumentoSalida(i).DetalleSalidaImportacion(j).IDDetalleSalida, True)
                            Err = "3 : " & miListaDocumentoSalida(i).DetalleSalidaImportacion(j).ErrorStr

                            miListaDocumentoSalida(i).Elimina()
                            Exit For
                        End If
                    Next
                End If
                ' Keeps the first failing document's result, as in the inbound method.
                If Err <> "1" AndAlso ErrFallo Is Nothing Then ErrFallo = Err
            Next

        Catch ex As Exception
            ' On an exception, Elimina is called on the document at the current index before the
            ' error is logged and returned.
            miListaDocumentoSalida(i).Elimina()
            General_ModuleWS.ErrorInterfaz(3, ex.Message, True)
            Return "3 : " & ex.Message
        End Try

        If ErrFallo IsNot Nothing Then Err = ErrFallo
        Return Err
    End Function

#End Region

#Region "Elimina Documentos Salida Import"

    ''' <summary>
    ''' Deletes each outbound document, checking a record count before and after the delete. It
    ''' stops at the first problem and returns "1" only when every document's count went to zero. An
    ''' empty list returns Nothing.
    ''' </summary>
    <WebMethod()> _
    Public Function EliminaDocumentoSalidaImportacion(ByVal miListaDocumentoSalida As List(Of DocumentoSalidaImport_Class)) As String

        Dim i As Integer
        Dim Err As String = Nothing
        Dim NumeroRegistros As String = Nothing

        Try
            For i = 0 To miListaDocumentoSalida.Count - 1
                miListaDocumentoSalida(i).IDCompania = General_ModuleWS.ReferenciaValor(1, "IDCompania", miListaDocumentoSalida(i).IDCompania, General_ModuleWS.OpcionReferencia.VALORWMS)
                miListaDocumentoSalida(i).IDBodega = General_ModuleWS.ReferenciaValor(1, "IDBodega", miListaDocumentoSalida(i).IDBodega, General_ModuleWS.OpcionReferencia.VALORWMS)

                ' CuentaRegistros returns text; a numeric value is taken as the count, and any
                ' other text is treated as an error message.
                NumeroRegistros = miListaDocumentoSalida(i).CuentaRegistros
                If IsNumeric(NumeroRegistros) Then
                    If CInt(NumeroRegistros) > 0 Then
                        miListaDocumentoSalida(i).Elimina()
                    Else
                        ' "2 : No Existe" is returned when there is nothing to delete, and the
                        ' remaining documents are left alone.
                        Err = "2 : No Existe"
                        Exit For
                    End If
                Else
                    Err = "3 : " & NumeroRegistros.ToString
                    Exit For
                End If

                ' Elimina reports failure through the Err and ErrorStr properties, which are
                ' checked before the recount.
                If miListaDocumentoSalida(i).Err Then
                    Err = "3 : " & miListaDocumentoSalida(i).ErrorStr
                    Exit For
                End If

                ' The recount confirms the delete. Example: 2 rows before and 0 after gives "1";
                ' any rows left give "3 : No se borro".
                NumeroRegistros = miListaDocumentoSalida(i).CuentaRegistros
                If IsNumeric(NumeroRegistros) Then
                    If CInt(NumeroRegistros) = 0 Then
                        Err = "1"
                    Else
                        Err = "3 : No se borro"
                        Exit For
                    End If
                Else
                    Err = "3 : " & NumeroRegistros.ToString
                    Exit For
                End If

            Next
        Catch ex As Exception
            Return "3 : " & ex.Message
        End Try

        Return Err
    End Function

#End Region

#Region "Producto Importacion"

    ''' <summary>
    ''' Has no Try block, so an exception raised while translating or saving a product leaves the
    ''' method, and ASMX returns it to the caller as a SOAP fault.
    ''' </summary>
    <WebMethod()> _
    Public Function AgregaProductoImportacion(ByVal miListaProducto As List(Of ProductoImportacion_ClassWS)) As String

        Dim i As Integer
        Dim strError As String = Nothing
        Dim strFallo As String = Nothing

        For i = 0 To miListaProducto.Count - 1

            miListaProducto(i).IDCompania = General_ModuleWS.ReferenciaValor(1, "IDCompania", miListaProducto(i).IDCompania, General_ModuleWS.OpcionReferencia.VALORWMS)


            ' Each optional classification code is translated within the product's own company. If
            ' the lookup returns text that is not numeric, the field is cleared to Nothing rather
            ' than stored as that text.
            If miListaProducto(i).IDUnidadProducto <> Nothing Then
                miListaProducto(i).IDUnidadProducto = General_ModuleWS.ReferenciaValor(miListaProducto(i).IDCompania, "IDUnidadProducto", miListaProducto(i).IDUnidadProducto, General_ModuleWS.OpcionReferencia.VALORWMS)
                If miListaProducto(i).IDUnidadProducto <> Nothing Then
                    If Not IsNumeric(miListaProducto(i).IDUnidadProducto) Then
                        miListaProducto(i).IDUnidadProducto = Nothing
                    End If
                End If
            End If

            If miListaProducto(i).IDDivisionProducto <> Nothing Then
                miListaProducto(i).IDDivisionProducto = General_ModuleWS.ReferenciaValor(miListaProducto(i).IDCompania, "IDDivisionProducto", miListaProducto(i).IDDivisionProducto, General_ModuleWS.OpcionReferencia.VALORWMS)
                If miListaProducto(i).IDDivisionProducto <> Nothing Then
                    If Not IsNumeric(miListaProducto(i).IDDivisionProducto) Then
                        miListaProducto(i).IDDivisionProducto = Nothing
                    End If
                End If
            End If
            If miListaProducto(i).IDFamiliaProducto <> Nothing Then
                miListaProducto(i).IDFamiliaProducto = General_ModuleWS.ReferenciaValor(miListaProducto(i).IDCompania, "IDFamiliaProducto", miListaProducto(i).IDFamiliaProducto, General_ModuleWS.OpcionReferencia.VALORWMS)
                If miListaProducto(i).IDFamiliaProducto <> Nothing Then
                    If Not IsNumeric(miListaProducto(i).IDFamiliaProducto) Then
                        miListaProducto(i).IDFamiliaProducto = Nothing
                    End If
                End If
            End If

            If miListaProducto(i).IDGrupoProducto <> Nothing Then
                miListaProducto(i).IDGrupoProducto = General_ModuleWS.ReferenciaValor(miListaProducto(i).IDCompania, "IDGrupoProducto", miListaProducto(i).IDGrupoProducto, General_ModuleWS.OpcionReferencia.VALORWMS)
                If miListaProducto(i).IDGrupoProducto <> Nothing Then
                    If Not IsNumeric(miListaProducto(i).IDGrupoProducto) Then
                        miListaProducto(i).IDGrupoProducto = Nothing
                    End If
                End If
            End If

            ' Keeps at most the first 99 characters of the name.
            miListaProducto(i).Nombre = Mid(miListaProducto(i).Nombre, 1, 99)

            ' "A" adds, "C" modifies and "X" deletes. Any other value runs no operation, and
            ' strError keeps the previous product's result.
            If miListaProducto(i).IDTipoAfectacion = "A" Then
                strError = miListaProducto(i).Agrega
            ElseIf miListaProducto(i).IDTipoAfectacion = "C" Then
                strError = miListaProducto(i).Modifica
            ElseIf miListaProducto(i).IDTipoAfectacion = "X" Then
                strError = miListaProducto(i).Elimina()
            End If
            ' Both "1" and "0" count as non-failures here; any other result is kept as the first
            ' failure.
            If strError <> "1" AndAlso strError <> "0" AndAlso strFallo Is Nothing Then strFallo = strError
        Next
        ' When modProductoConfig is "SI", the product configuration is reloaded once, after the
        ' whole batch.
        If General_ModuleWS.modProductoConfig = "SI" Then

            General_ModuleWS.CargaConfiguracionProducto()
        End If

        If strFallo IsNot Nothing Then strError = strFallo
        Return strError

    End Function

#End Region


#Region "Origen Importacion"

    ''' <summary>
    ''' Same A/C/X dispatch and first-failure rule as the product method, with only the company code
    ''' translated.
    ''' </summary>
    <WebMethod()> _
    Public Function AgregaOrigenImportacion(ByVal miListaOrigen As List(Of OrigenImportacion_ClassWS)) As String

        Dim i As Integer
        Dim Err As String = Nothing
        Dim ErrFallo As String = Nothing

        For i = 0 To miListaOrigen.Count - 1
            miListaOrigen(i).IDCompania = General_ModuleWS.ReferenciaValor(1, "IDCompania", miListaOrigen(i).IDCompania, General_ModuleWS.OpcionReferencia.VALORWMS)


            If miListaOrigen(i).IDTipoAfectacion = "A" Then
                Err = miListaOrigen(i).Agrega
            ElseIf miListaOrigen(i).IDTipoAfectacion = "C" Then
                Err = miListaOrigen(i).Modifica
            ElseIf miListaOrigen(i).IDTipoAfectacion = "X" Then
                Err = miListaOrigen(i).Elimina()
            End If
            If Err <> "1" AndAlso Err <> "0" AndAlso ErrFallo Is Nothing Then ErrFallo = Err
        Next

        If ErrFallo IsNot Nothing Then Err = ErrFallo
        Return Err

    End Function

#End Region

#Region "Destino Importacion"

    ''' <summary>
    ''' Same A/C/X dispatch and first-failure rule as the origin method, applied to destination
    ''' records.
    ''' </summary>
    <WebMethod()> _
    Public Function AgregaDestinoImportacion(ByVal miListaDestino As List(Of DestinoImportacion_ClassWS)) As String

        Dim i As Integer
        Dim Err As String = Nothing
        Dim ErrFallo As String = Nothing

        For i = 0 To miListaDestino.Count - 1
            miListaDestino(i).IDCompania = General_ModuleWS.ReferenciaValor(1, "IDCompania", miListaDestino(i).IDCompania, General_ModuleWS.OpcionReferencia.VALORWMS)


            If miListaDestino(i).IDTipoAfectacion = "A" Then
                Err = miListaDestino(i).Agrega
            ElseIf miListaDestino(i).IDTipoAfectacion = "C" Then
                Err = miListaDestino(i).Modifica
            ElseIf miListaDestino(i).IDTipoAfectacion = "X" Then
                Err = miListaDestino(i).Elimina()
            End If
            If Err <> "1" AndAlso Err <> "0" AndAlso ErrFallo Is Nothing Then ErrFallo = Err
        Next

        If ErrFallo IsNot Nothing Then Err = ErrFallo
        Return Err

    End Function

#End Region

    ''' <summary>
    ''' Reads the sequence row for the warehouse and company, moves the sequence forward or resets
    ''' it, writes the row back, and returns the prefix plus today's date as yyyymmdd plus a
    ''' zero-padded number. Returns Nothing if there is no row, the update fails, or the stored
    ''' start date is after today.
    ''' </summary>
    <WebMethod()> _
    Public Function RegresaIDDocumentoSalida(ByVal IDBodega As Integer, ByVal IDCompania As Integer) As String


        Dim db As DBNew_ClassWS

        db = New DBNew_ClassWS


        Dim vQuery As String
        vQuery = "SELECT S.IDBodega, B.Nombre NombreBodega, S.IDCompania, C.Nombre NombreCompania,"
        vQuery = vQuery & " S.IDPeriodoSecuencia, PS.Nombre NombrePeriodo,"
        vQuery = vQuery & " Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial"
        vQuery = vQuery & " FROM secuenciaDocumentoSalida S, Bodega B, Compania C, PeriodoSecuencia PS"
        ' Both IDs are Integer parameters, so only digits are concatenated into the SQL text.
        vQuery = vQuery & " WHERE S.IDBodega = " & IDBodega.ToString
        vQuery = vQuery & " AND S.IDCompania = " & IDCompania.ToString
        vQuery = vQuery & " AND S.IDBodega = B.IDBodega"
        vQuery = vQuery & " AND S.IDCompania = C.IDCompania"
        vQuery = vQuery & " AND S.IDPeriodoSecuencia = PS.IDPeriodoSecuencia"

        Dim dt As System.Data.DataTable

        ' ObtienConsulta returns a DataSet; only its first table is used.
        dt = db.ObtienConsulta(vQuery).Tables(0)

        Dim vIDPeriodo As String
        Dim vFechaInicio As String
        Dim vSecuencia As String
        Dim vPrefijo As String
        Dim vValorInicial As String

        Dim vResultado As String
        Dim vFecha As String
        Dim vFechaActual As Date
        Dim vNumero As String


        If dt.Rows.Count > 0 Then
            ' The columns are read into String variables; the arithmetic and comparisons below
            ' rely on VB converting between strings, numbers and dates implicitly.
            vIDPeriodo = dt.Rows(0).Item("IDPeriodoSecuencia")
            vFechaInicio = dt.Rows(0).Item("FechaInicioSecuencia")
            vSecuencia = dt.Rows(0).Item("Secuencia")
            vPrefijo = dt.Rows(0).Item("Prefijo")
            vValorInicial = dt.Rows(0).Item("ValorInicial")

            vFechaActual = Today()

            ' Three cases from today's date against the stored start date. Same day: increment.
            ' Later day: reset to ValorInicial and make today the start. Start date after today:
            ' nothing is written and the result stays Nothing.
            If vFechaActual >= vFechaInicio Then
                If vFechaActual = CDate(vFechaInicio).Date Then
                    vSecuencia = vSecuencia + 1
                    ' The prefix length sets the number width. A one-character prefix uses 6
                    ' digits and rolls over at 999999 to 1 with prefix "0"; a longer prefix uses 5
                    ' digits and rolls over at 99999 to 1 with prefix "00".
                    If vPrefijo.Length = 1 Then
                        If vSecuencia = 999999 Then
                            vSecuencia = 1
                            vPrefijo = "0"
                        End If
                    Else
                        If vSecuencia = 99999 Then
                            vSecuencia = 1
                            vPrefijo = "00"
                        End If
                    End If
                    ' Every column is written back, but on this path only Secuencia, and Prefijo
                    ' after a rollover, differ from what was read.
                    vQuery = "UPDATE SecuenciaDocumentoSalida SET "
                    vQuery = vQuery & " IDPeriodoSecuencia = " & vIDPeriodo.ToString & ","
                    vQuery = vQuery & " Secuencia = " & vSecuencia.ToString & ","
                    vQuery = vQuery & " FechaInicioSecuencia = " & General_Module.FormateaFecha(vFechaInicio) & ","
                    vQuery = vQuery & " Prefijo = '" & vPrefijo & "',"
                    vQuery = vQuery & " ValorInicial = " & vValorInicial.ToString
                    vQuery = vQuery & " WHERE IDBodega = " & IDBodega.ToString
                    vQuery = vQuery & " AND IDCompania = " & IDCompania.ToString

                    db.EjecutaQuery(vQuery)
                    Dim vError As Boolean = db.Err
                    Dim vErrorStr As String = db.ErrorStr

                    ' The identifier is built only when the update succeeded; after a database
                    ' error the method returns Nothing.
                    If vError = False Then
                        Dim misDatos As Date

                        misDatos = Today

                        If vPrefijo.Length = 1 Then
                            ' Example: prefix "0" and stored Secuencia 41 give 42, padded to
                            ' "000042", so the result is "0" followed by today's yyyymmdd and
                            ' "000042".
                            vNumero = vSecuencia.PadLeft(6, "0"c)
                        Else
                            vNumero = vSecuencia.PadLeft(5, "0"c)
                        End If

                        vFecha = FormatoYYYYMMDD(misDatos)
                        vResultado = vPrefijo & vFecha & vNumero
                    End If
                Else 'pone en cero la secuencia al cambio de fecha
                    ' On a new day the first number is ValorInicial itself, with no increment.
                    ' Example: ValorInicial 1 and a one-character prefix give "000001".
                    vSecuencia = vValorInicial
                    vFechaInicio = Today()

                    vQuery = "UPDATE SecuenciaDocumentoSalida SET "
                    vQuery = vQuery & " IDPeriodoSecuencia = " & vIDPeriodo.ToString & ","
                    vQuery = vQuery & " Secuencia = " & vSecuencia.ToString & ","
                    vQuery = vQuery & " FechaInicioSecuencia = " & General_Module.FormateaFecha(vFechaInicio) & ","
                    vQuery = vQuery & " Prefijo = '" & vPrefijo & "',"
                    vQuery = vQuery & " ValorInicial = " & vValorInicial.ToString
                    vQuery = vQuery & " WHERE IDBodega = " & IDBodega.ToString
                    vQuery = vQuery & " AND IDCompania = " & IDCompania.ToString

                    db.EjecutaQuery(vQuery)
                    Dim vError As Boolean = db.Err
                    Dim vErrorStr As String = db.ErrorStr

                    If vError = False Then
                        Dim misDatos As Date

                        misDatos = Today

                        If vPrefijo.Length = 1 Then
                            vNumero = vSecuencia.PadLeft(6, "0"c)
                        Else
                            vNumero = vSecuencia.PadLeft(5, "0"c)
                        End If

                        vFecha = FormatoYYYYMMDD(misDatos)
                        vResultado = vPrefijo & vFecha & vNumero
                    End If
                End If
            Else
                Dim vFechaError As String
                vFechaError = "Alguna estación tiene adelantada la fecha " & _
                              "o bien ésta estación tiene fecha atrasada, " & _
                              "fecha de la estación: " & DateTime.Today
            End If
        End If

        vSecuencia = Nothing

        ' Still Nothing when no sequence row matched or no identifier was built.
        Return vResultado

    End Function

    ''' <summary>
    ''' Builds a date string of the year's digits followed by the month and day, each padded to two
    ''' digits. Example: month 3 and day 7 end in "0307".
    ''' </summary>
    Private Function FormatoYYYYMMDD(ByVal Fecha As Date) As String

        Return Microsoft.VisualBasic.Year(Fecha) & Format(Microsoft.VisualBasic.Month(Fecha), "00") & Format(Microsoft.VisualBasic.Day(Fecha), "00")

    End Function

End Class
