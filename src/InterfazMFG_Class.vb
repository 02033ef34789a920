' Maps warehouse receipts, dispatches and internal stock movements onto request objects for a set
' of service proxy classes, sends them and records the result. Each public method builds a
' one-entry session context and To/ReplyTo addressing from configuration, copies the documents
' into request arrays, often writes an XML copy of one record, calls the service, and on a success
' or warning result passes the documents to a CambiaEstadoInterfaz method; most also open and
' close a logServicios row around the call. Service rejections and exceptions raised inside each
' Try block are stored in the shared _Err and _ErrorStr fields, which callers read through the Err
' and ErrorStr properties.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Public Class InterfazMFG_Class
    ''' <summary>
    ''' _Err becomes True when a service call returns neither success nor warning, or when a step
    ''' inside a Try block throws. Only IngresoDePuerto2 sets it back to False at its start, so on a
    ''' reused instance it stays True after the first failure until that method runs.
    ''' </summary>
    Protected _Err As Boolean
    ''' <summary>
    ''' _ErrorStr holds either an exception message or the description of the first exception in the
    ''' service response, sometimes followed by a document identifier. IngresoDePuerto2 alone builds
    ''' it up one segment per failed line; every other method overwrites it.
    ''' </summary>
    Protected _ErrorStr As String
    ''' <summary>
    ''' Sends the documents as one transfer request: one header per document and, under each header,
    ''' detail entries in which a line can become a received entry plus a pending entry, and
    ''' consecutive matching lines can fold into one entry. The list is only read here and then
    ''' handed to CambiaEstadoInterfaz; the method never assigns the parameter, so ByRef has no
    ''' visible effect.
    ''' </summary>
    Public Sub IngresoEntreBodegas(ByRef _DocumentoIngresoExportacion As List(Of DocumentoIngresoExport_Class))
        Dim obj As New IngresoTRType
        Dim s01 As New IngresosEntreBodegas_Class
        Dim salidaPrevio As New IngresoTRResponseType
        Dim cabecera As New List(Of CabeceraTRType)
        Dim detalle As New List(Of DetalleTRType)
        ' w is the customs quantity minus the imported quantity of the line being processed; a
        ' positive w together with a non-zero imported quantity produces an extra pending entry of
        ' size w.
        Dim w As Double
        ' k indexes the entry last appended to detalle and k1 the source line being read; both are
        ' reset for every document before any entry is built.
        Dim k As Integer = 0
        Dim k1 As Integer = 0
        Dim j As Integer
        Dim ToOP As New ToType
        Dim ReplyToOP As New ReplyToType
        Dim ReferenceParametersOP As New ReferenceParametersType
        ' A one-element array; its single context entry is created inside the Try and only when
        ' the list holds at least one document.
        Dim propertiesOP(0) As TtContext
        Dim _docIngreso As New DocumentoIngresoExport_Class
        Dim _StrConexionTemp As String
        Dim _MsgStr As String
        Dim _IDLogServicio As Long
        ' The Catch block runs its log update through this same object whether or not
        ' CambiaCadenaConexionInterfaz has been called by then.
        Dim _DBLocal As New DBNew_ClassWS
        Try

            ' An empty list skips the whole body: no XML file, no log row, no service call, and
            ' _Err and _ErrorStr keep whatever values they had.
            If _DocumentoIngresoExportacion.Count > 0 Then

                propertiesOP(0) = New TtContext
                propertiesOP(0).propertyName = "version"
                propertiesOP(0).propertyQualifier = "QAD"
                ' The context value comes from the propertyValueTREntreBodegas configuration key,
                ' which UpdateTraslado also reads; DevolucionFactura reads
                ' propertyValueDevolucionFactura and every other method reads propertyValue.
                propertiesOP(0).propertyValue = _LeerConfiguracion("propertyValueTREntreBodegas")

                ' Reply address and destination both come from the single configuration key
                ' Address; the To header takes it wrapped in a one-element string array.
                ReplyToOP.Address = _LeerConfiguracion("Address")
                ToOP.Text = {_LeerConfiguracion("Address")}
                ReferenceParametersOP.suppressResponseDetail = False
                ' The proxy receives the addressing objects before any request is built; each
                ' method in this class wires its own proxy instance the same way.
                s01.To = ToOP
                s01.ReplyTo = ReplyToOP
                s01.ReferenceParameters = ReferenceParametersOP

                ' Exactly one header is appended per document, so cabecera(j) is always the header
                ' just added.
                For j = 0 To _DocumentoIngresoExportacion.Count - 1

                    cabecera.Add(New CabeceraTRType())
                    ' The header carries the document ID, warehouse and timestamp. The detail list
                    ' is rebuilt for every document so entries never carry over between headers.
                    cabecera(j).vtraslado = _DocumentoIngresoExportacion(j).IDDocumentoIngreso
                    cabecera(j).vsite = _DocumentoIngresoExportacion(j).IDBodega
                    cabecera(j).vfecha = _DocumentoIngresoExportacion(j).FechaHora
                    detalle = New List(Of DetalleTRType)

                    ' These resets keep the detalle index and the source-line index aligned with
                    ' the fresh list of this document.
                    k = 0
                    k1 = 0

                    ' A document with no lines still gets a header, and its DetalleTR becomes an
                    ' empty array.
                    If _DocumentoIngresoExportacion(j).DetalleIngresoExportacion.Count > 0 Then

                        detalle.Add(New DetalleTRType())
                        detalle(k).vproducto = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).IDProducto
                        detalle(k).vubicacion = "T-TRANOR"
                        detalle(k).vlote = ObtieneLote(_DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).LoteProveedor)
                        detalle(k).vref = ObtieneMarca(_DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).LoteProveedor)
                        detalle(k).vcalidad = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).IDEstadoCalidad
                        ' Examples: customs 10 and imported 7 give w = 3; customs 6 and imported 9
                        ' give w = -3; customs 5 and imported 0 give w = 5.
                        w = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).CantidadAduana - _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).CantidadImportada
                        ' The first branch sends the imported quantity when something was imported
                        ' and CantidadAduana otherwise. The other two send CantidadAduana. All three
                        ' set ventr True. They differ in vrmks: Nothing when nothing was imported or
                        ' customs exceeds imported, left unset when the two are equal, and the
                        ' line's observation when imported exceeds customs. VB Or evaluates both
                        ' sides.
                        If _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).CantidadImportada = 0 Or _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).CantidadAduana > _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).CantidadImportada Then
                            ' IIf evaluates both value arguments and returns Object, which is
                            ' converted to the type of vcantidad. Trace: customs 10 with imported
                            ' 7 takes this branch and sends 7; customs 5 with imported 0 also
                            ' lands here and sends 5.
                            detalle(k).vcantidad = IIf(_DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).CantidadImportada = 0, _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).CantidadAduana, _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).CantidadImportada)
                            detalle(k).vrmks = vbNullString
                            detalle(k).ventr = True
                        ElseIf _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).CantidadAduana = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).CantidadImportada Then
                            detalle(k).vcantidad = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).CantidadAduana
                            detalle(k).ventr = True
                        Else
                            detalle(k).vcantidad = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).CantidadAduana
                            detalle(k).vrmks = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).Observacion
                            detalle(k).ventr = True
                        End If

                        If w > 0 And Not _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadImportada = 0 Then

                            k1 = 1
                            k = k + 1

                            detalle.Add(New DetalleTRType())
                            detalle(k).vproducto = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).IDProducto
                            detalle(k).vubicacion = "T-TRANOR"
                            detalle(k).vlote = ObtieneLote(_DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).LoteProveedor)
                            detalle(k).vref = ObtieneMarca(_DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).LoteProveedor)
                            detalle(k).vcalidad = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).IDEstadoCalidad
                            detalle(k).vcantidad = w
                            detalle(k).vrmks = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(0).Observacion
                            detalle(k).ventr = False

                        End If

                        For k1 = k1 To _DocumentoIngresoExportacion(j).DetalleIngresoExportacion.Count - 1
                            If k1 > 0 Then
                                ' A line folds into the previous entry only when it has the same
                                ' product, quality status, supplier lot and manufacturer lot as
                                ' the line just before it, a non-zero imported quantity, and the
                                ' last entry is a received one (ventr True). Only
                                ' adjacent lines are compared, so equal keys merge only when the
                                ' input is ordered with them next to each other. VB And evaluates
                                ' every operand.
                                If _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).IDProducto = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1 - 1).IDProducto And _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).IDEstadoCalidad = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1 - 1).IDEstadoCalidad And _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).LoteProveedor = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1 - 1).LoteProveedor And _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).LoteFabricante = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1 - 1).LoteFabricante And _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).IDEstadoCalidad = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1 - 1).IDEstadoCalidad And _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadImportada > 0 And detalle(k).ventr Then
                                    ' detalle(k) is the entry appended last, a received entry
                                    ' (ventr True).
                                    detalle(k).vcantidad += _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadAduana
                                Else
                                    k = k + 1
                                    detalle.Add(New DetalleTRType())
                                    detalle(k).vproducto = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).IDProducto
                                    detalle(k).vubicacion = "T-TRANOR"
                                    detalle(k).vlote = ObtieneLote(_DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).LoteProveedor)
                                    detalle(k).vref = ObtieneMarca(_DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).LoteProveedor)
                                    detalle(k).vcalidad = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).IDEstadoCalidad

                                    w = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadAduana - _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadImportada
                                    If _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadImportada = 0 Or _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadAduana > _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadImportada Then
                                        ' All three IIf calls test CantidadImportada = 0. Trace:
                                        ' customs 5, imported 0 gives vcantidad 5, vrmks the
                                        ' observation, ventr False; customs 10, imported 7 gives
                                        ' vcantidad 7, vrmks Nothing, ventr True.
                                        detalle(k).vcantidad = IIf(_DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadImportada = 0, _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadAduana, _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadImportada)
                                        detalle(k).vrmks = IIf(_DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadImportada = 0, _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).Observacion, vbNullString)
                                        detalle(k).ventr = IIf(_DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadImportada = 0, False, True)
                                    ElseIf _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadAduana = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadImportada Then
                                        ' Equal quantities send the shared amount as received and
                                        ' leave vrmks as the new DetalleTRType starts it.
                                        detalle(k).vcantidad = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadAduana
                                        detalle(k).ventr = True
                                    Else
                                        ' Imported above customs sends only the customs amount,
                                        ' marked received, with the line's observation; w is
                                        ' negative, so no pending entry follows.
                                        detalle(k).vcantidad = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadAduana
                                        detalle(k).vrmks = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).Observacion
                                        detalle(k).ventr = True
                                    End If

                                    If w > 0 And Not _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).CantidadImportada = 0 Then
                                        k = k + 1
                                        detalle.Add(New DetalleTRType())
                                        detalle(k).vproducto = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).IDProducto
                                        detalle(k).vubicacion = "T-TRANOR"
                                        detalle(k).vlote = ObtieneLote(_DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).LoteProveedor)
                                        detalle(k).vref = ObtieneMarca(_DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).LoteProveedor)
                                        detalle(k).vcalidad = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).IDEstadoCalidad
                                        detalle(k).vcantidad = w
                                        detalle(k).vrmks = _DocumentoIngresoExportacion(j).DetalleIngresoExportacion(k1).Observacion
                                        detalle(k).ventr = False
                                    End If

                                End If
                            End If
                        Next
                    End If
                    ' The header takes an array snapshot of the entries; the list variable is then
                    ' dropped and recreated for the next document.
                    cabecera(j).DetalleTR = detalle.ToArray
                    detalle = Nothing
                Next
                ' Only the first header is written to disk, named after the first document's ID.
                ' The write happens before the service call, and any I/O or serialization error is
                ' swallowed inside the helper.
                GenerateXMLIngresoTRType(cabecera(0), "IngresoTREntreBodegas" & _DocumentoIngresoExportacion(0).IDDocumentoIngreso)
                obj.dsSessionContext = propertiesOP
                obj.dsCabeceraTR = cabecera.ToArray
                Randomize()
                ' Rnd returns a value in [0, 1), so the expression runs from 1000000 (Rnd = 0)
                ' down to just above 1, and CLng rounds to the nearest integer with ties to even:
                ' Rnd = 0.5 gives 500000.5, which becomes 500000. Randomize seeds Rnd from the
                ' system timer first.
                _IDLogServicio = CLng(-999999 * Rnd() + 1000000)
                ' The connection is switched to the interface database before the log insert and
                ' stays switched for the update after the call.
                _DBLocal.CambiaCadenaConexionInterfaz()
                ' Single quotes in vtraslado are doubled so the value stays inside its SQL string
                ' literal; the description names only the first document even when several are
                ' sent.
                _DBLocal.EjecutaQuery("INSERT INTO logServicios(id,descripcioninicio,fechainicio)values(" & _IDLogServicio.ToString & ",'IngresoTREntreBodegas_" & Replace(cabecera(0).vtraslado, "'", "''") & "',getdate());")
                ' The whole batch goes out in one call with a single result, so either every
                ' document is flagged or none is.
                salidaPrevio = s01.IngresoTR(obj)
                Dim _mensaje As String = salidaPrevio.result

                ' Only the literal strings success and warning count as accepted; any other result
                ' takes the failure branch. On acceptance the log row receives the result text and
                ' all documents go to CambiaEstadoInterfaz together.
                If salidaPrevio.result = "success" Or salidaPrevio.result = "warning" Then
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & salidaPrevio.result & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _docIngreso.CambiaEstadoInterfaz(_DocumentoIngresoExportacion)
                Else
                    ' Both the log row and _ErrorStr take the description of the first element of
                    ' dsExceptions; if that array is empty or missing, the indexing throws and the
                    ' Catch block records that exception's message instead.
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(salidaPrevio.dsExceptions(0).tt_msg_desc, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _Err = True
                    _ErrorStr = salidaPrevio.dsExceptions(0).tt_msg_desc
                End If
            End If
        Catch ex As Exception
            ' Exceptions from mapping, configuration, the database or the service call all land
            ' here. If one occurs before the log ID is drawn, _IDLogServicio is still 0 and the
            ' update targets id 0; an exception raised by this update is not caught inside the
            ' method.
            _Err = True
            _ErrorStr = ex.Message
            _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(_ErrorStr, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
        End Try
        ' The locals are set to Nothing on both paths after the Try block; nothing here is
        ' disposed or closed explicitly.
        _DBLocal = Nothing
        _docIngreso = Nothing
        s01 = Nothing
        obj = Nothing
        cabecera = Nothing
        detalle = Nothing
        salidaPrevio = Nothing

        ToOP = Nothing
        ReplyToOP = Nothing
        ReferenceParametersOP = Nothing
        propertiesOP = Nothing
    End Sub
    ''' <summary>
    ''' Sends each document as one purchase order receipt carrying one line-detail record per
    ''' document line, all in a single receivePurchaseOrder call. Quantities come from
    ''' CantidadAduana alone; the imported quantity plays no part. No XML copy of the request is
    ''' written.
    ''' </summary>
    Public Sub OrdenCompraNacional(ByRef _DocumentoIngresoExportacion As List(Of DocumentoIngresoExport_Class))
        Dim objSchema As New ReceivePurchaseOrderType
        Dim s01 As New OrdenCompraNacional_Class
        Dim objPurchaseOrderReceiveType As New List(Of PurchaseOrderReceiveType)
        Dim objLineDetailType As New List(Of LineDetailType)
        Dim assign As New ReceivePurchaseOrderResponseType
        Dim ToOP As New ToType
        Dim ReplyToOP As New ReplyToType
        Dim ReferenceParametersOP As New ReferenceParametersType
        Dim propertiesOP(0) As TtContext
        Dim i As Integer
        Dim j As Integer
        Dim _docIngreso As New DocumentoIngresoExport_Class
        Dim _StrConexionTemp As String
        Dim _MsgStr As String
        Dim _IDLogServicio As Long
        Dim _DBLocal As New DBNew_ClassWS
        Try
            If _DocumentoIngresoExportacion.Count > 0 Then

                propertiesOP(0) = New TtContext
                propertiesOP(0).propertyName = "version"
                propertiesOP(0).propertyQualifier = "QAD"
                propertiesOP(0).propertyValue = _LeerConfiguracion("propertyValue")

                ReplyToOP.Address = _LeerConfiguracion("Address")
                ToOP.Text = {_LeerConfiguracion("Address")}
                ReferenceParametersOP.suppressResponseDetail = False
                s01.To = ToOP
                s01.ReplyTo = ReplyToOP
                s01.ReferenceParameters = ReferenceParametersOP

                For i = 0 To _DocumentoIngresoExportacion.Count - 1

                    objPurchaseOrderReceiveType.Add(New PurchaseOrderReceiveType())
                    ' effDate and shipDate both take the document's FechaHora; psNbr takes
                    ' DocumentoAlternativo.
                    objPurchaseOrderReceiveType(i).ordernum = _DocumentoIngresoExportacion(i).IDDocumentoIngreso
                    objPurchaseOrderReceiveType(i).effDate = _DocumentoIngresoExportacion(i).FechaHora
                    objPurchaseOrderReceiveType(i).shipDate = _DocumentoIngresoExportacion(i).FechaHora
                    objPurchaseOrderReceiveType(i).psNbr = _DocumentoIngresoExportacion(i).DocumentoAlternativo
                    objLineDetailType = New List(Of LineDetailType)
                    ' The detail list is recreated per document and the loop index restarts at 0,
                    ' so objLineDetailType(j) is always the record just appended.
                    For j = 0 To _DocumentoIngresoExportacion(i).DetalleIngresoExportacion.Count - 1
                        objLineDetailType.Add(New LineDetailType())
                        ' Each detail's ordernum is the line's own IDDocumentoIngreso, not the
                        ' header's, and its location is the line's quality status; lot serial and
                        ' lot reference are both derived from LoteProveedor.
                        objLineDetailType(j).ordernum = _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).IDDocumentoIngreso
                        objLineDetailType(j).site = _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).IDBodega
                        objLineDetailType(j).line = _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).IDDetalleIngreso
                        objLineDetailType(j).lotserial = ObtieneLote(_DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).LoteProveedor)
                        objLineDetailType(j).lotref = ObtieneMarca(_DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).LoteProveedor)
                        objLineDetailType(j).lotserialQty = _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).CantidadAduana
                        objLineDetailType(j).location = _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).IDEstadoCalidad
                        objLineDetailType(j).cancelBo = False
                    Next

                    ' objPurchaseOrderReceiveType(i) is the header just added, since one is
                    ' appended per document.
                    objPurchaseOrderReceiveType(i).lineDetail = objLineDetailType.ToArray
                    objLineDetailType = Nothing
                Next

                objSchema.dsSessionContext = propertiesOP
                objSchema.dsPurchaseOrderReceive = objPurchaseOrderReceiveType.ToArray
                Randomize()
                _IDLogServicio = CLng(-999999 * Rnd() + 1000000)
                _DBLocal.CambiaCadenaConexionInterfaz()
                ' The log description uses the first order number only, with single quotes
                ' doubled.
                _DBLocal.EjecutaQuery("INSERT INTO logServicios(id,descripcioninicio,fechainicio)values(" & _IDLogServicio.ToString & ",'ReceivePurchaseOrder_" & Replace(objPurchaseOrderReceiveType(0).ordernum, "'", "''") & "',getdate());")
                assign = s01.receivePurchaseOrder(objSchema)
                Dim _mensaje As String = assign.result
                If assign.result = "success" Or assign.result = "warning" Then
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & assign.result & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    ' Acceptance flags every document of the batch with a single call.
                    _docIngreso.CambiaEstadoInterfaz(_DocumentoIngresoExportacion)
                Else
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(assign.dsExceptions(0).tt_msg_desc, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _Err = True
                    ' The message is the first exception description alone, without a document
                    ' identifier.
                    _ErrorStr = assign.dsExceptions(0).tt_msg_desc
                End If

            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(_ErrorStr, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
        End Try
        _DBLocal = Nothing
        _docIngreso = Nothing
        objSchema = Nothing
        s01 = Nothing
        objPurchaseOrderReceiveType = Nothing
        objLineDetailType = Nothing
        assign = Nothing
        ToOP = Nothing
        ReplyToOP = Nothing
        ReferenceParametersOP = Nothing
        propertiesOP = Nothing
    End Sub
    ''' <summary>
    ''' Builds one inventory transfer per document line, flattening all documents into one list,
    ''' writes an XML copy of every transfer and sends them in a single transferInventory call. Each
    ''' transfer holds one detail record whose quantity, origin lot and extra reference fields
    ''' depend on how the customs and imported quantities compare.
    ''' </summary>
    Public Sub IngresoDePuerto(ByRef _DocumentoIngresoExportacion As List(Of DocumentoIngresoExport_Class))
        Dim objSchema As New TransferInventoryType
        Dim s01 As New transferInventory_Class
        Dim objInventoryTransferType As New List(Of InventoryTransferType)
        Dim objInventoryDetailType As New List(Of InventoryDetailType)
        Dim salidaPrevio As New TransferInventoryResponseType
        Dim ToOP As New ToType
        Dim ReplyToOP As New ReplyToType
        Dim ReferenceParametersOP As New ReferenceParametersType
        Dim propertiesOP(0) As TtContext
        Dim i As Integer
        ' j counts transfers across all documents and is never reset, so it always indexes the
        ' entry just appended.
        Dim j As Integer = 0
        Dim k As Integer
        Dim _docIngreso As New DocumentoIngresoExport_Class
        Dim _cant1 As Double = 0
        Dim _cant2 As Double = 0
        Dim _StrConexionTemp As String
        Dim _MsgStr As String
        Dim _IDLogServicio As Long
        Dim _DBLocal As New DBNew_ClassWS
        Try
            If _DocumentoIngresoExportacion.Count > 0 Then
                propertiesOP(0) = New TtContext
                propertiesOP(0).propertyName = "version"
                propertiesOP(0).propertyQualifier = "QAD"
                propertiesOP(0).propertyValue = _LeerConfiguracion("propertyValue")


                ReplyToOP.Address = _LeerConfiguracion("Address")
                ToOP.Text = {_LeerConfiguracion("Address")}
                ReferenceParametersOP.suppressResponseDetail = False
                s01.To = ToOP
                s01.ReplyTo = ReplyToOP
                s01.ReferenceParameters = ReferenceParametersOP

                For i = 0 To _DocumentoIngresoExportacion.Count - 1
                    For k = 0 To _DocumentoIngresoExportacion(i).DetalleIngresoExportacion.Count - 1
                        objInventoryTransferType.Add(New InventoryTransferType())
                        ' The IIf maps zero to zero and otherwise keeps the value, so _cant1 is
                        ' simply the imported quantity and _cant2 the customs quantity, both as
                        ' Double.
                        _cant1 = IIf(_DocumentoIngresoExportacion(i).DetalleIngresoExportacion(k).CantidadImportada = 0, 0, _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(k).CantidadImportada)
                        _cant2 = IIf(_DocumentoIngresoExportacion(i).DetalleIngresoExportacion(k).CantidadAduana = 0, 0, _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(k).CantidadAduana)
                        objInventoryTransferType(j).part = _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(k).IDProducto
                        objInventoryTransferType(j).effDate = _DocumentoIngresoExportacion(i).FechaHora
                        objInventoryDetailType = New List(Of InventoryDetailType)
                        objInventoryDetailType.Add(New InventoryDetailType())
                        objInventoryDetailType(0).part = _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(k).IDProducto
                        ' When both quantities are non-zero the smaller one is sent: customs 10
                        ' with imported 8 sends 8, and customs 8 with imported 10 also sends 8.
                        ' Equal quantities send that amount.
                        If _cant2 = _cant1 Then
                            objInventoryDetailType(0).lotserialQty = _cant2
                            objInventoryTransferType(j).lotserialQty = _cant2
                        ElseIf _cant2 > _cant1 Then
                            ' With imported 0 and customs above 0 neither lotserialQty is
                            ' assigned, so both keep the value a new InventoryDetailType and
                            ' InventoryTransferType start with.
                            If _cant1 > 0 Then
                                objInventoryDetailType(0).lotserialQty = _cant1
                                objInventoryTransferType(j).lotserialQty = _cant1
                            End If

                        Else
                            objInventoryDetailType(0).lotserialQty = _cant2
                            objInventoryTransferType(j).lotserialQty = _cant2
                        End If
                        objInventoryDetailType(0).effDate = _DocumentoIngresoExportacion(i).FechaHora
                        ' nbr starts as the document ID but is replaced further down when nothing
                        ' was imported.
                        objInventoryDetailType(0).nbr = _DocumentoIngresoExportacion(i).IDDocumentoIngreso

                        objInventoryDetailType(0).siteFrom = _DocumentoIngresoExportacion(i).IDBodega
                        ' Origin location, lot and lot reference are filled only when something
                        ' was imported, with locFrom set to an empty string; otherwise they stay
                        ' unset.
                        If _cant1 > 0 Then
                            objInventoryDetailType(0).locFrom = ""
                            objInventoryDetailType(0).lotserFrom = ObtieneLote(_DocumentoIngresoExportacion(i).DetalleIngresoExportacion(k).LoteProveedor)
                            objInventoryDetailType(0).lotrefFrom = ObtieneMarca(_DocumentoIngresoExportacion(i).DetalleIngresoExportacion(k).LoteProveedor)
                        End If


                        ' Origin and destination site are the same warehouse; the destination
                        ' location is the line's quality status, and the destination lot fields
                        ' come from LoteProveedor.
                        objInventoryDetailType(0).siteTo = _DocumentoIngresoExportacion(i).IDBodega
                        objInventoryDetailType(0).locTo = _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(k).IDEstadoCalidad
                        objInventoryDetailType(0).lotserTo = ObtieneLote(_DocumentoIngresoExportacion(i).DetalleIngresoExportacion(k).LoteProveedor)
                        objInventoryDetailType(0).lotrefTo = ObtieneMarca(_DocumentoIngresoExportacion(i).DetalleIngresoExportacion(k).LoteProveedor)
                        ' With nothing imported, nbr carries the customs quantity as text: customs
                        ' 10 gives "10". Otherwise soJob gets Nothing for equal quantities or
                        ' customs minus imported: 10 and 8 give 2, 8 and 10 give -2.
                        If _cant1 = 0 Then
                            objInventoryDetailType(0).nbr = CStr(_cant2)
                        Else
                            objInventoryDetailType(0).soJob = IIf(_cant2 = _cant1, vbNullString, _cant2 - _cant1)
                        End If
                        objInventoryDetailType(0).rmks = _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(k).Observacion

                        ' The one-record detail array is attached, j moves past the entry just
                        ' filled, and the detail list is recreated on the next line.
                        objInventoryTransferType(j).inventoryDetail = objInventoryDetailType.ToArray
                        j = j + 1
                        objInventoryDetailType = Nothing
                    Next
                Next
                ' One XML file per transfer, named with the first document's ID and the 1-based
                ' position in the flattened list, so the second transfer of a batch is written as
                ' transferInventory_<ID>_2.
                For i = 0 To objInventoryTransferType.Count - 1
                    GenerateXMLInventoryTransferType(objInventoryTransferType(i), "transferInventory_" & _DocumentoIngresoExportacion(0).IDDocumentoIngreso & "_" & (i + 1).ToString)
                Next
                objSchema.dsSessionContext = propertiesOP
                objSchema.dsInventoryTransfer = objInventoryTransferType.ToArray
                Randomize()
                _IDLogServicio = CLng(-999999 * Rnd() + 1000000)
                _DBLocal.CambiaCadenaConexionInterfaz()
                ' The log description names only the first document's ID, with single quotes
                ' doubled.
                _DBLocal.EjecutaQuery("INSERT INTO logServicios(id,descripcioninicio,fechainicio)values(" & _IDLogServicio.ToString & ",'transferInventory_" & Replace(_DocumentoIngresoExportacion(0).IDDocumentoIngreso, "'", "''") & "',getdate());")
                salidaPrevio = s01.transferInventory(objSchema)
                Dim _mensaje As String = salidaPrevio.result

                If salidaPrevio.result = "success" Or salidaPrevio.result = "warning" Then
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & salidaPrevio.result & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    ' Acceptance flags every document in the list through one CambiaEstadoInterfaz
                    ' call.
                    _docIngreso.CambiaEstadoInterfaz(_DocumentoIngresoExportacion)
                Else
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(salidaPrevio.dsExceptions(0).tt_msg_desc, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _Err = True
                    _ErrorStr = salidaPrevio.dsExceptions(0).tt_msg_desc
                End If

            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(_ErrorStr, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
        End Try
        _DBLocal = Nothing
        _docIngreso = Nothing
        objSchema = Nothing
        s01 = Nothing
        objInventoryTransferType = Nothing
        objInventoryDetailType = Nothing
        salidaPrevio = Nothing
        ToOP = Nothing
        ReplyToOP = Nothing
        ReferenceParametersOP = Nothing
        propertiesOP = Nothing
    End Sub
    ''' <summary>
    ''' Same mapping as IngresoDePuerto, except that each document line goes out in its own
    ''' transferInventory call with its own log row and XML file, and an accepted line is flagged
    ''' alone through CambiaEstadoInterfazDetalle. A rejected line appends a segment to _ErrorStr
    ''' and the loop moves on; only an exception stops the remaining lines.
    ''' </summary>
    Public Sub IngresoDePuerto2(ByRef _DocumentoIngresoExportacion As List(Of DocumentoIngresoExport_Class))
        Dim objSchema As New TransferInventoryType
        Dim s01 As New transferInventory_Class
        Dim objInventoryTransferType As New List(Of InventoryTransferType)
        Dim objInventoryDetailType As New List(Of InventoryDetailType)
        Dim salidaPrevio As New TransferInventoryResponseType
        Dim ToOP As New ToType
        Dim ReplyToOP As New ReplyToType
        Dim ReferenceParametersOP As New ReferenceParametersType
        Dim propertiesOP(0) As TtContext
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim _docIngreso As New DocumentoIngresoExport_Class
        Dim _cant1 As Double = 0
        Dim _cant2 As Double = 0
        Dim _StrConexionTemp As String
        Dim _MsgStr As String
        Dim _IDLogServicio As Long
        Dim _DBLocal As New DBNew_ClassWS

        ' Clearing the error fields first is needed here because rejections below append to
        ' _ErrorStr instead of replacing it.
        _Err = False
        _ErrorStr = ""
        Try
            If _DocumentoIngresoExportacion.Count > 0 Then
                propertiesOP(0) = New TtContext
                propertiesOP(0).propertyName = "version"
                propertiesOP(0).propertyQualifier = "QAD"
                propertiesOP(0).propertyValue = _LeerConfiguracion("propertyValue")


                ReplyToOP.Address = _LeerConfiguracion("Address")
                ToOP.Text = {_LeerConfiguracion("Address")}
                ReferenceParametersOP.suppressResponseDetail = False
                s01.To = ToOP
                s01.ReplyTo = ReplyToOP
                s01.ReferenceParameters = ReferenceParametersOP

                For i = 0 To _DocumentoIngresoExportacion.Count - 1
                    For j = 0 To _DocumentoIngresoExportacion(i).DetalleIngresoExportacion.Count - 1
                        ' The transfer list is recreated for every line, so each request carries
                        ' exactly one transfer at index 0.
                        objInventoryTransferType = New List(Of InventoryTransferType)
                        objInventoryTransferType.Add(New InventoryTransferType())
                        _cant1 = IIf(_DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).CantidadImportada = 0, 0, _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).CantidadImportada)
                        _cant2 = IIf(_DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).CantidadAduana = 0, 0, _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).CantidadAduana)
                        objInventoryTransferType(0).part = _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).IDProducto

                        objInventoryTransferType(0).effDate = _DocumentoIngresoExportacion(i).FechaHora
                        objInventoryDetailType = New List(Of InventoryDetailType)
                        objInventoryDetailType.Add(New InventoryDetailType())
                        objInventoryDetailType(0).part = _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).IDProducto
                        If _cant2 = _cant1 Then
                            objInventoryDetailType(0).lotserialQty = _cant2
                            objInventoryTransferType(0).lotserialQty = _cant2
                        ElseIf _cant2 > _cant1 Then
                            If _cant1 > 0 Then
                                objInventoryDetailType(0).lotserialQty = _cant1
                                objInventoryTransferType(0).lotserialQty = _cant1
                            End If
                        Else
                            objInventoryDetailType(0).lotserialQty = _cant2
                            objInventoryTransferType(0).lotserialQty = _cant2
                        End If
                        objInventoryDetailType(0).effDate = _DocumentoIngresoExportacion(i).FechaHora
                        objInventoryDetailType(0).nbr = _DocumentoIngresoExportacion(i).IDDocumentoIngreso

                        objInventoryDetailType(0).siteFrom = _DocumentoIngresoExportacion(i).IDBodega
                        If _cant1 > 0 Then
                            objInventoryDetailType(0).locFrom = ""
                            objInventoryDetailType(0).lotserFrom = ObtieneLote(_DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).LoteProveedor)
                            objInventoryDetailType(0).lotrefFrom = ObtieneMarca(_DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).LoteProveedor)
                        End If


                        objInventoryDetailType(0).siteTo = _DocumentoIngresoExportacion(i).IDBodega
                        objInventoryDetailType(0).locTo = _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).IDEstadoCalidad
                        objInventoryDetailType(0).lotserTo = ObtieneLote(_DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).LoteProveedor)
                        objInventoryDetailType(0).lotrefTo = ObtieneMarca(_DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).LoteProveedor)
                        ' Unlike IngresoDePuerto, a line with nothing imported sends the customs
                        ' quantity in both lotserialQty fields as well as in nbr. Customs 10,
                        ' imported 0 sends 10 with nbr "10" and no origin lot.
                        If _cant1 = 0 Then
                            objInventoryDetailType(0).nbr = CStr(_cant2)
                            objInventoryDetailType(0).lotserialQty = _cant2
                            objInventoryTransferType(0).lotserialQty = _cant2
                        Else
                            objInventoryDetailType(0).soJob = IIf(_cant2 = _cant1, vbNullString, _cant2 - _cant1)
                        End If
                        objInventoryDetailType(0).rmks = _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).Observacion

                        objInventoryTransferType(0).inventoryDetail = objInventoryDetailType.ToArray
                        ' File names combine the first document's ID with the line's
                        ' IDDetalleIngreso, so lines of later documents in the same call are filed
                        ' under the first document's ID.
                        GenerateXMLInventoryTransferType(objInventoryTransferType(0), "transferInventory_" & _DocumentoIngresoExportacion(0).IDDocumentoIngreso & "_" & _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).IDDetalleIngreso.ToString)
                        ' objSchema is shared by all calls; both of its fields are overwritten for
                        ' each line before sending.
                        objSchema.dsSessionContext = propertiesOP
                        objSchema.dsInventoryTransfer = objInventoryTransferType.ToArray
                        Randomize()
                        ' A new log ID and log row are produced for every line, while the
                        ' description is the same for all of them, built from the first document's
                        ' ID.
                        _IDLogServicio = CLng(-999999 * Rnd() + 1000000)
                        _DBLocal.CambiaCadenaConexionInterfaz()
                        _DBLocal.EjecutaQuery("INSERT INTO logServicios(id,descripcioninicio,fechainicio)values(" & _IDLogServicio.ToString & ",'transferInventory_" & Replace(_DocumentoIngresoExportacion(0).IDDocumentoIngreso, "'", "''") & "',getdate());")
                        salidaPrevio = s01.transferInventory(objSchema)
                        Dim _mensaje As String = salidaPrevio.result

                        If salidaPrevio.result = "success" Or salidaPrevio.result = "warning" Then
                            _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & salidaPrevio.result & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                            ' Only this line is flagged, identified by its document ID and its
                            ' line ID as text, so a later failure does not affect lines already
                            ' accepted.
                            _docIngreso.CambiaEstadoInterfazDetalle(_DocumentoIngresoExportacion(i).IDDocumentoIngreso, _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).IDDetalleIngreso.ToString)
                        Else
                            _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(salidaPrevio.dsExceptions(0).tt_msg_desc, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                            _Err = True
                            ' Example: rejected lines for products A and B leave _ErrorStr as
                            ' "IDProducto: A msg1 | IDProducto: B msg2 | ".
                            _ErrorStr &= "IDProducto: " & _DocumentoIngresoExportacion(i).DetalleIngresoExportacion(j).IDProducto & " " & salidaPrevio.dsExceptions(0).tt_msg_desc & " | "
                        End If
                        objInventoryDetailType = Nothing
                        objInventoryTransferType = Nothing
                    Next
                Next
            End If
        Catch ex As Exception
            ' An exception replaces the accumulated _ErrorStr with its own message, and the lines
            ' after the failing one are not sent.
            _Err = True
            _ErrorStr = ex.Message
            _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(_ErrorStr, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
        End Try
        _DBLocal = Nothing
        _docIngreso = Nothing
        objSchema = Nothing
        s01 = Nothing
        objInventoryTransferType = Nothing
        objInventoryDetailType = Nothing
        salidaPrevio = Nothing
        ToOP = Nothing
        ReplyToOP = Nothing
        ReferenceParametersOP = Nothing
        propertiesOP = Nothing
    End Sub
    ''' <summary>
    ''' Sends each document as one return record whose details are runs of consecutive lines sharing
    ''' product, quality status and supplier lot, with the summed customs quantity sent as a
    ''' negative number. Returns True only when the service answers success or warning; an empty
    ''' list, a rejection or an exception leaves the default False. _IDValidaInterfase is copied
    ''' unchanged into every return record.
    ''' </summary>
    Public Function DevolucionFactura(ByRef _DocumentoIngresoExportacion As List(Of DocumentoIngresoExport_Class), Optional ByRef _IDValidaInterfase As Boolean = False) As Boolean
        Dim objSchema As New MFGDevolucionType
        Dim s01 As New DevolucionFactura_Class
        Dim objDevolucion As New List(Of DevolucionType)
        Dim objDetalle As New List(Of DetallesType)
        Dim salidaPrevio As New MFGDevolucionResponseType
        Dim ToOP As New ToType
        Dim ReplyToOP As New ReplyToType
        Dim ReferenceParametersOP As New ReferenceParametersType
        Dim propertiesOP(0) As TtContext
        Dim j As Integer = 0
        ' _Documento ends up holding the last document's reference and is appended to the error
        ' message on rejection.
        Dim _Documento As String = Nothing
        Dim _CantProducto As Double = 0
        ' _Producto, _EstadoCalidad and _Lote hold the key of the run being summed. They live
        ' outside the document loop and keep their values from one document to the next; the i > 0
        ' guard stops a leftover key from closing a run at a document's first line.
        Dim _Producto As String = Nothing
        Dim _EstadoCalidad As String = Nothing
        Dim _Lote As String = Nothing
        Dim i As Integer
        Dim k As Integer
        Dim _docIngreso As New DocumentoIngresoExport_Class
        Dim _StrConexionTemp As String
        Dim _MsgStr As String
        Dim _IDLogServicio As Long
        Dim _DBLocal As New DBNew_ClassWS
        Try
            If _DocumentoIngresoExportacion.Count > 0 Then
                propertiesOP(0) = New TtContext
                propertiesOP(0).propertyName = "version"
                propertiesOP(0).propertyQualifier = "QAD"
                propertiesOP(0).propertyValue = _LeerConfiguracion("propertyValueDevolucionFactura")

                ReplyToOP.Address = _LeerConfiguracion("Address")
                ToOP.Text = {_LeerConfiguracion("Address")}
                ReferenceParametersOP.suppressResponseDetail = False
                s01.To = ToOP
                s01.ReplyTo = ReplyToOP
                s01.ReferenceParameters = ReferenceParametersOP

                For k = 0 To _DocumentoIngresoExportacion.Count - 1
                    objDevolucion.Add(New DevolucionType())
                    ' The concept and currency are fixed literals; the customer comes from Nota1,
                    ' the site from IDBodega, and the invoice reference from DocumentoReferencia.
                    objDevolucion(k).wsConcepto = "DEVO.INVENTA"
                    objDevolucion(k).idvalidainterfase = _IDValidaInterfase
                    objDevolucion(k).xxcncEffDate = _DocumentoIngresoExportacion(k).FechaHora
                    objDevolucion(k).docref = _DocumentoIngresoExportacion(k).DocumentoAlternativo
                    objDevolucion(k).xxcncCust = _DocumentoIngresoExportacion(k).Nota1
                    objDevolucion(k).xxcncSite = _DocumentoIngresoExportacion(k).IDBodega
                    objDevolucion(k).xxcncMoneda = "COP"
                    objDevolucion(k).xxcncObservacion1 = _DocumentoIngresoExportacion(k).Observacion
                    _Documento = _DocumentoIngresoExportacion(k).DocumentoReferencia
                    objDevolucion(k).wsFactura = _DocumentoIngresoExportacion(k).DocumentoReferencia
                    objDetalle = New List(Of DetallesType)
                    ' j indexes the detail being written for this document and restarts at 0 with
                    ' each fresh list.
                    j = 0

                    For i = 0 To _DocumentoIngresoExportacion(k).DetalleIngresoExportacion.Count - 1

                        If (_Producto <> _DocumentoIngresoExportacion(k).DetalleIngresoExportacion(i).IDProducto Or _EstadoCalidad <> _DocumentoIngresoExportacion(k).DetalleIngresoExportacion(i).IDEstadoCalidad Or _Lote <> _DocumentoIngresoExportacion(k).DetalleIngresoExportacion(i).LoteProveedor) And i > 0 Then
                            objDetalle.Add(New DetallesType)
                            objDetalle(j).wsPart = _Producto
                            objDetalle(j).xxcnpQty = _CantProducto * -1
                            objDetalle(j).xxcnpSite = _DocumentoIngresoExportacion(k).IDBodega
                            objDetalle(j).xxcnpUbic = _EstadoCalidad
                            ' xxcnpLote is derived from the run's supplier lot through
                            ' ObtieneLote; returns set no lot reference field.
                            objDetalle(j).xxcnpLote = ObtieneLote(_Lote)
                            _CantProducto = 0
                            j = j + 1
                        End If
                        _Producto = _DocumentoIngresoExportacion(k).DetalleIngresoExportacion(i).IDProducto
                        _EstadoCalidad = _DocumentoIngresoExportacion(k).DetalleIngresoExportacion(i).IDEstadoCalidad
                        _Lote = _DocumentoIngresoExportacion(k).DetalleIngresoExportacion(i).LoteProveedor
                        ' Runs sum CantidadAduana only; the imported quantity is ignored.
                        _CantProducto = _CantProducto + _DocumentoIngresoExportacion(k).DetalleIngresoExportacion(i).CantidadAduana

                        ' The last line always closes the open run, so the trace above ends by
                        ' emitting B with -4. A single-line document yields one detail and a
                        ' document with no lines yields an empty array. Resetting _CantProducto
                        ' here makes the next document start from zero.
                        If i = _DocumentoIngresoExportacion(k).DetalleIngresoExportacion.Count - 1 Then
                            objDetalle.Add(New DetallesType)
                            objDetalle(j).wsPart = _Producto
                            objDetalle(j).xxcnpQty = _CantProducto * -1
                            objDetalle(j).xxcnpSite = _DocumentoIngresoExportacion(k).IDBodega
                            objDetalle(j).xxcnpUbic = _EstadoCalidad
                            objDetalle(j).xxcnpLote = ObtieneLote(_Lote)
                            _CantProducto = 0
                        End If
                    Next
                    objDevolucion(k).Detalles = objDetalle.ToArray
                    objDetalle = Nothing
                Next
                ' Only the first return record is written, and the file name depends only on the
                ' fixed concept, so every call overwrites the same file.
                GenerateXMLMFGDevolucionType(objDevolucion(0), "DevolucionType" & objDevolucion(0).wsConcepto.ToString)
                objSchema.dsSessionContext = propertiesOP
                objSchema.dsDevolucion = objDevolucion.ToArray
                Randomize()
                _IDLogServicio = CLng(-999999 * Rnd() + 1000000)
                _DBLocal.CambiaCadenaConexionInterfaz()
                ' The log description is the fixed concept text, not a document identifier.
                _DBLocal.EjecutaQuery("INSERT INTO logServicios(id,descripcioninicio,fechainicio)values(" & _IDLogServicio.ToString & ",'DevolucionType" & objDevolucion(0).wsConcepto.ToString & "',getdate());")
                salidaPrevio = s01.MFGDevolucion(objSchema)
                Dim _mensaje As String = salidaPrevio.result

                If salidaPrevio.result = "success" Or salidaPrevio.result = "warning" Then
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & salidaPrevio.result & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _docIngreso.CambiaEstadoInterfaz(_DocumentoIngresoExportacion)
                    ' Assigning to the function name sets the return value; no other path assigns
                    ' it.
                    DevolucionFactura = True
                Else
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(salidaPrevio.dsExceptions(0).tt_msg_desc, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _Err = True
                    ' The message ends with the reference of the last document processed, even
                    ' when several were sent.
                    _ErrorStr = salidaPrevio.dsExceptions(0).tt_msg_desc & " : Factura=" & _Documento
                End If

            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(_ErrorStr, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
        End Try
        _DBLocal = Nothing
        _docIngreso = Nothing
        objSchema = Nothing
        s01 = Nothing
        objDevolucion = Nothing
        objDetalle = Nothing
        salidaPrevio = Nothing
        ToOP = Nothing
        ReplyToOP = Nothing
        ReferenceParametersOP = Nothing
        propertiesOP = Nothing

    End Function
    ''' <summary>
    ''' Sends every line of every document as one work order receipt in a single receiveWorkOrder
    ''' call. Unlike most methods here it neither switches the database connection nor touches
    ''' logServicios, so the outcome is visible only through the error fields and the status update.
    ''' </summary>
    Public Sub ReempaqueEntrada(ByRef _DocumentoIngresoExportacion As List(Of DocumentoIngresoExport_Class))
        Dim objSchema As New ReceiveWorkOrderType
        Dim s01 As New ReempaqueEntrada_Class
        Dim objWorkOrderReceiptType As New List(Of WorkOrderReceiptType)
        Dim assign As New ReceiveWorkOrderResponseType
        Dim ToOP As New ToType
        Dim ReplyToOP As New ReplyToType
        Dim ReferenceParametersOP As New ReferenceParametersType
        Dim propertiesOP(0) As TtContext
        ' j counts receipts across all documents and is never reset, so it always indexes the
        ' entry just appended.
        Dim j As Integer = 0
        Dim _IDDocIngreso As String = Nothing
        Dim i As Integer
        Dim k As Integer
        Dim _docIngreso As New DocumentoIngresoExport_Class
        Dim _StrConexionTemp As String
        Dim _MsgStr As String

        Try
            If _DocumentoIngresoExportacion.Count > 0 Then

                propertiesOP(0) = New TtContext
                propertiesOP(0).propertyName = "version"
                propertiesOP(0).propertyQualifier = "QAD"
                propertiesOP(0).propertyValue = _LeerConfiguracion("propertyValue")


                ReplyToOP.Address = _LeerConfiguracion("Address")
                ToOP.Text = {_LeerConfiguracion("Address")}
                ReferenceParametersOP.suppressResponseDetail = False
                s01.To = ToOP
                s01.ReplyTo = ReplyToOP
                s01.ReferenceParameters = ReferenceParametersOP

                For k = 0 To _DocumentoIngresoExportacion.Count - 1
                    For i = 0 To _DocumentoIngresoExportacion(k).DetalleIngresoExportacion.Count - 1
                        objWorkOrderReceiptType.Add(New WorkOrderReceiptType())
                        ' _IDDocIngreso keeps the last line's document ID for the error message.
                        _IDDocIngreso = _DocumentoIngresoExportacion(k).DetalleIngresoExportacion(i).IDDocumentoIngreso
                        ' The work order number is the line's own IDDocumentoIngreso, and the
                        ' quantity is CantidadAduana.
                        objWorkOrderReceiptType(j).woNbr = _DocumentoIngresoExportacion(k).DetalleIngresoExportacion(i).IDDocumentoIngreso
                        objWorkOrderReceiptType(j).yn = True
                        objWorkOrderReceiptType(j).lotserialQty = _DocumentoIngresoExportacion(k).DetalleIngresoExportacion(i).CantidadAduana
                        objWorkOrderReceiptType(j).site = _DocumentoIngresoExportacion(k).DetalleIngresoExportacion(i).IDBodega
                        objWorkOrderReceiptType(j).location = _DocumentoIngresoExportacion(k).DetalleIngresoExportacion(i).IDEstadoCalidad
                        objWorkOrderReceiptType(j).lotserial = ObtieneLote(_DocumentoIngresoExportacion(k).DetalleIngresoExportacion(i).LoteProveedor)
                        ' lotref takes LoteFabricante directly, while lotserial is still derived
                        ' from LoteProveedor through ObtieneLote; the other receipt methods derive
                        ' both fields from LoteProveedor.
                        objWorkOrderReceiptType(j).lotref = _DocumentoIngresoExportacion(k).DetalleIngresoExportacion(i).LoteFabricante
                        objWorkOrderReceiptType(j).multiEntry = False
                        ' Remarks and effective date come from the document header and repeat on
                        ' each of its lines; closeWo and the three yes flags are always True and
                        ' multiEntry always False.
                        objWorkOrderReceiptType(j).rmks = _DocumentoIngresoExportacion(k).Observacion
                        objWorkOrderReceiptType(j).effDate = _DocumentoIngresoExportacion(k).FechaHora
                        objWorkOrderReceiptType(j).closeWo = True
                        objWorkOrderReceiptType(j).yn1 = True
                        objWorkOrderReceiptType(j).yn2 = True
                        j = j + 1
                    Next
                Next
                ' If no document has lines, indexing element 0 throws here and the Catch block
                ' records it before anything is sent.
                GenerateXMLReceiveWorkOrderType(objWorkOrderReceiptType(0), "ReceiveWorkOrderType_" & objWorkOrderReceiptType(0).woNbr.ToString)
                objSchema.dsSessionContext = propertiesOP
                objSchema.dsWorkOrderReceipt = objWorkOrderReceiptType.ToArray
                ' The call is made directly, with no log row before or after it.
                assign = s01.receiveWorkOrder(objSchema)
                Dim _mensaje As String = assign.result

                If assign.result = "success" Or assign.result = "warning" Then
                    _docIngreso.CambiaEstadoInterfaz(_DocumentoIngresoExportacion)
                Else
                    _Err = True
                    ' The message names the work order of the last line built, whichever line the
                    ' service rejected.
                    _ErrorStr = assign.dsExceptions(0).tt_msg_desc & " : DocumentoIngreso=" & _IDDocIngreso
                End If

            End If

        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        End Try
        _docIngreso = Nothing
        s01 = Nothing
        s01 = Nothing
        objWorkOrderReceiptType = Nothing
        assign = Nothing
        ToOP = Nothing
        ReplyToOP = Nothing
        ReferenceParametersOP = Nothing
        propertiesOP = Nothing
    End Sub

    ''' <summary>
    ''' Sends each dispatch document as a header keyed by its ID with one detail per line holding
    ''' the line ID and the loaded quantity, all in one UpdateTraslado call. It reads the same
    ''' configuration key as IngresoEntreBodegas for the session context.
    ''' </summary>
    Public Sub UpdateTraslado(ByRef _DocumentoSalidaExportacion As List(Of DocumentoSalidaExport_Class))
        Dim obj As New UpdateTrasladoType
        Dim s01 As New UpdateTraslado_Class
        Dim salidaPrevio As New UpdateTrasladoResponseType
        Dim cabecera As New List(Of CabeceraType)
        Dim detalle As New List(Of DetalleType)
        Dim i As Integer
        Dim j As Integer = 0
        Dim k As Integer
        Dim ToOP As New ToType
        Dim ReplyToOP As New ReplyToType
        Dim ReferenceParametersOP As New ReferenceParametersType
        Dim propertiesOP(0) As TtContext
        Dim _docSalida As New DocumentoSalidaExport_Class
        Dim _StrConexionTemp As String
        Dim _MsgStr As String
        Dim _IDLogServicio As Long
        Dim _DBLocal As New DBNew_ClassWS

        Try
            If _DocumentoSalidaExportacion.Count > 0 Then

                propertiesOP(0) = New TtContext
                propertiesOP(0).propertyName = "version"
                propertiesOP(0).propertyQualifier = "QAD"
                propertiesOP(0).propertyValue = _LeerConfiguracion("propertyValueTREntreBodegas")

                ReplyToOP.Address = _LeerConfiguracion("Address")
                ToOP.Text = {_LeerConfiguracion("Address")}
                ReferenceParametersOP.suppressResponseDetail = False
                s01.To = ToOP
                s01.ReplyTo = ReplyToOP
                s01.ReferenceParameters = ReferenceParametersOP

                For i = 0 To _DocumentoSalidaExportacion.Count - 1

                    cabecera.Add(New CabeceraType())
                    ' j always equals i here, since both start at 0 and each advances once per
                    ' document.
                    cabecera(j).wsFolio = _DocumentoSalidaExportacion(i).IDDocumentoSalida
                    detalle = New List(Of DetalleType)
                    For k = 0 To _DocumentoSalidaExportacion(i).DetalleSalidaExportacion.Count - 1


                        detalle.Add(New DetalleType())
                        detalle(k).linea = _DocumentoSalidaExportacion(i).DetalleSalidaExportacion(k).IDDetalleSalida
                        ' Only the line ID and CantidadCargada are sent; product, lot and location
                        ' are not part of this request.
                        detalle(k).rtrsItradInsCajas = _DocumentoSalidaExportacion(i).DetalleSalidaExportacion(k).CantidadCargada

                    Next
                    cabecera(j).Detalle = detalle.ToArray
                    detalle = Nothing
                    j = j + 1
                Next
                ' XML copy of the first header only, named after its folio.
                GenerateXMLUpdateTraspasoType(cabecera(0), "UpdateTraslado_" & cabecera(0).wsFolio)
                obj.dsSessionContext = propertiesOP
                obj.dsCabecera = cabecera.ToArray
                Randomize()
                _IDLogServicio = CLng(-999999 * Rnd() + 1000000)
                _DBLocal.CambiaCadenaConexionInterfaz()
                _DBLocal.EjecutaQuery("INSERT INTO logServicios(id,descripcioninicio,fechainicio)values(" & _IDLogServicio.ToString & ",'UpdateTraslado_" & Replace(cabecera(0).wsFolio, "'", "''") & "',getdate());")
                salidaPrevio = s01.UpdateTraslado(obj)
                Dim _mensaje As String = salidaPrevio.result

                If salidaPrevio.result = "success" Or salidaPrevio.result = "warning" Then
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & salidaPrevio.result & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _docSalida.CambiaEstadoInterfaz(_DocumentoSalidaExportacion)
                Else
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(salidaPrevio.dsExceptions(0).tt_msg_desc, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _Err = True
                    ' The message names only the first document's folio.
                    _ErrorStr = salidaPrevio.dsExceptions(0).tt_msg_desc & " : IDDocumentoSalida : " & cabecera(0).wsFolio
                End If

            End If

        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(_ErrorStr, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
        End Try
        _DBLocal = Nothing
        _docSalida = Nothing
        obj = Nothing
        s01 = Nothing
        cabecera = Nothing
        detalle = Nothing
        salidaPrevio = Nothing

        ToOP = Nothing
        ReplyToOP = Nothing
        ReferenceParametersOP = Nothing
        propertiesOP = Nothing
    End Sub

    ''' <summary>
    ''' Sends each dispatch document as an order fulfilment record keyed by its ID, with one detail
    ''' per line repeating that ID and adding the line ID and loaded quantity, all in one xxipreccvt
    ''' call.
    ''' </summary>
    Public Sub VentaCreditoContado(ByRef _DocumentoSalidaExportacion As List(Of DocumentoSalidaExport_Class))
        Dim obj As New XxipreccvtType
        Dim s01 As New VentaCreditoContado_Class
        Dim salidaPrevio As New XxipreccvtResponseType
        Dim cabecera As New List(Of SurtidoPedidoType)
        Dim detalle As New List(Of DetallePedidoType)
        Dim i As Integer
        Dim j As Integer = 0
        Dim k As Integer
        Dim ToOP As New ToType
        Dim ReplyToOP As New ReplyToType
        Dim ReferenceParametersOP As New ReferenceParametersType
        Dim propertiesOP(0) As TtContext
        Dim _docSalida As New DocumentoSalidaExport_Class
        Dim _StrConexionTemp As String
        Dim _MsgStr As String
        Dim _IDLogServicio As Long
        Dim _DBLocal As New DBNew_ClassWS

        Try
            If _DocumentoSalidaExportacion.Count > 0 Then

                propertiesOP(0) = New TtContext
                propertiesOP(0).propertyName = "version"
                propertiesOP(0).propertyQualifier = "QAD"
                propertiesOP(0).propertyValue = _LeerConfiguracion("propertyValue")

                ReplyToOP.Address = _LeerConfiguracion("Address")
                ToOP.Text = {_LeerConfiguracion("Address")}
                ReferenceParametersOP.suppressResponseDetail = False
                s01.To = ToOP
                s01.ReplyTo = ReplyToOP
                s01.ReferenceParameters = ReferenceParametersOP

                For i = 0 To _DocumentoSalidaExportacion.Count - 1

                    cabecera.Add(New SurtidoPedidoType())
                    cabecera(j).cotiza = _DocumentoSalidaExportacion(i).IDDocumentoSalida
                    detalle = New List(Of DetallePedidoType)
                    For k = 0 To _DocumentoSalidaExportacion(i).DetalleSalidaExportacion.Count - 1


                        detalle.Add(New DetallePedidoType())
                        detalle(k).cotiza = _DocumentoSalidaExportacion(i).IDDocumentoSalida
                        detalle(k).linea = _DocumentoSalidaExportacion(i).DetalleSalidaExportacion(k).IDDetalleSalida
                        detalle(k).rvtaCvtdQty = _DocumentoSalidaExportacion(i).DetalleSalidaExportacion(k).CantidadCargada

                    Next
                    cabecera(j).DetallePedido = detalle.ToArray
                    detalle = Nothing
                    j = j + 1
                Next
                ' XML copy of the first record only, named after its cotiza value.
                GenerateXMLSurtidoPedidoType(cabecera(0), "SurtidoPedidoType_" & cabecera(0).cotiza)
                obj.dsSessionContext = propertiesOP
                obj.dsSurtidoPedido = cabecera.ToArray
                Randomize()
                _IDLogServicio = CLng(-999999 * Rnd() + 1000000)
                _DBLocal.CambiaCadenaConexionInterfaz()
                _DBLocal.EjecutaQuery("INSERT INTO logServicios(id,descripcioninicio,fechainicio)values(" & _IDLogServicio.ToString & ",'SurtidoPedidoType_" & Replace(cabecera(0).cotiza, "'", "''") & "',getdate());")
                salidaPrevio = s01.xxipreccvt(obj)
                Dim _mensaje As String = salidaPrevio.result

                If salidaPrevio.result = "success" Or salidaPrevio.result = "warning" Then
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & salidaPrevio.result & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _docSalida.CambiaEstadoInterfaz(_DocumentoSalidaExportacion)
                Else
                    ' The error fields are set before the log update here, so if that update
                    ' throws, the Catch block replaces _ErrorStr with the database exception's
                    ' message.
                    _Err = True
                    _ErrorStr = salidaPrevio.dsExceptions(0).tt_msg_desc & " : IDDocumentoSalida : " & cabecera(0).cotiza
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(salidaPrevio.dsExceptions(0).tt_msg_desc, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                End If

            End If

        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(_ErrorStr, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
        End Try
        _DBLocal = Nothing
        _docSalida = Nothing
        obj = Nothing
        s01 = Nothing
        cabecera = Nothing
        detalle = Nothing
        salidaPrevio = Nothing

        ToOP = Nothing
        ReplyToOP = Nothing
        ReferenceParametersOP = Nothing
        propertiesOP = Nothing
    End Sub
    ''' <summary>
    ''' Sends each dispatch document as one work order component issue with one item per line, in a
    ''' single issueWorkOrderComponent call. Like ReempaqueEntrada it writes no log row, and it
    ''' writes no XML copy either.
    ''' </summary>
    Public Sub ReempaqueSalida(ByRef _DocumentoSalidaExportacion As List(Of DocumentoSalidaExport_Class))
        Dim objSchema As New IssueWorkOrderComponentType
        Dim s01 As New ReempaqueSalida_Class
        Dim objWorkOrderComponentType As New List(Of WorkOrderComponentType)
        Dim objDetalle As New List(Of ItemDetailType)
        Dim assign As New IssueWorkOrderComponentResponseType
        Dim ToOP As New ToType
        Dim ReplyToOP As New ReplyToType
        Dim ReferenceParametersOP As New ReferenceParametersType
        Dim propertiesOP(0) As TtContext
        Dim j As Integer = 0
        Dim i As Integer
        Dim k As Integer
        Dim _docSalida As New DocumentoSalidaExport_Class
        Dim _StrConexionTemp As String
        Dim _MsgStr As String


        Try
            If _DocumentoSalidaExportacion.Count > 0 Then

                propertiesOP(0) = New TtContext
                propertiesOP(0).propertyName = "version"
                propertiesOP(0).propertyQualifier = "QAD"
                propertiesOP(0).propertyValue = _LeerConfiguracion("propertyValue")


                ReplyToOP.Address = _LeerConfiguracion("Address")
                ToOP.Text = {_LeerConfiguracion("Address")}
                ReferenceParametersOP.suppressResponseDetail = False
                s01.To = ToOP
                s01.ReplyTo = ReplyToOP
                s01.ReferenceParameters = ReferenceParametersOP

                For i = 0 To _DocumentoSalidaExportacion.Count - 1

                    objWorkOrderComponentType.Add(New WorkOrderComponentType())
                    objWorkOrderComponentType(j).woNbr = _DocumentoSalidaExportacion(i).IDDocumentoSalida
                    ' woNbr and woOp both take the document ID; each item repeats woNbr and uses
                    ' the fixed operation 10.
                    objWorkOrderComponentType(j).woOp = _DocumentoSalidaExportacion(i).IDDocumentoSalida
                    objWorkOrderComponentType(j).effDate = _DocumentoSalidaExportacion(i).FechaHora
                    objDetalle = New List(Of ItemDetailType)
                    For k = 0 To _DocumentoSalidaExportacion(i).DetalleSalidaExportacion.Count - 1
                        objDetalle.Add(New ItemDetailType())
                        objDetalle(k).woNbr = _DocumentoSalidaExportacion(i).IDDocumentoSalida
                        objDetalle(k).part = _DocumentoSalidaExportacion(i).DetalleSalidaExportacion(k).IDProducto
                        objDetalle(k).op = 10
                        objDetalle(k).lotserialQty = _DocumentoSalidaExportacion(i).DetalleSalidaExportacion(k).CantidadCargada
                        objDetalle(k).site = _DocumentoSalidaExportacion(i).DetalleSalidaExportacion(k).IDBodega
                        objDetalle(k).location = _DocumentoSalidaExportacion(i).DetalleSalidaExportacion(k).IDEstadoCalidad
                        ' Lot and lot reference come from the line's Lote field rather than
                        ' LoteProveedor.
                        objDetalle(k).lotserial = ObtieneLote(_DocumentoSalidaExportacion(i).DetalleSalidaExportacion(k).Lote)
                        objDetalle(k).lotref = ObtieneMarca(_DocumentoSalidaExportacion(i).DetalleSalidaExportacion(k).Lote)
                    Next
                    objWorkOrderComponentType(j).itemDetail = objDetalle.ToArray
                    objDetalle = Nothing
                    j = j + 1
                Next
                objSchema.dsSessionContext = propertiesOP
                objSchema.dsWorkOrderComponent = objWorkOrderComponentType.ToArray
                assign = s01.issueWorkOrderComponent(objSchema)
                Dim _mensaje As String = assign.result

                If assign.result = "success" Or assign.result = "warning" Then
                    _docSalida.CambiaEstadoInterfaz(_DocumentoSalidaExportacion)
                Else
                    _Err = True
                    ' The message is the first exception description alone, without a document
                    ' identifier.
                    _ErrorStr = assign.dsExceptions(0).tt_msg_desc
                End If

            End If

        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        End Try
        _docSalida = Nothing
        objSchema = Nothing
        s01 = Nothing
        objWorkOrderComponentType = Nothing
        objDetalle = Nothing
        assign = Nothing

        ToOP = Nothing
        ReplyToOP = Nothing
        ReferenceParametersOP = Nothing
        propertiesOP = Nothing
    End Sub
    ''' <summary>
    ''' Moves stock between quality statuses: each internal movement becomes one inventory transfer
    ''' within the same warehouse and the same lot and lot reference, from IDEstadoCalidadSale to
    ''' IDEstadoCalidadEntra, with the movement's Cantidad on both the transfer and its single
    ''' detail. All movements go out in one transferInventory call.
    ''' </summary>
    Public Sub CambioEstadoCalidad(ByRef _MovimientoInternoExportacion As List(Of MovimientoInternoExport_Class))
        Dim objSchema As New TransferInventoryType
        Dim s01 As New transferInventory_Class
        Dim objInventoryTransferType As New List(Of InventoryTransferType)
        Dim objInventoryDetailType As New List(Of InventoryDetailType)
        Dim salidaPrevio As New TransferInventoryResponseType
        Dim ToOP As New ToType
        Dim ReplyToOP As New ReplyToType
        Dim ReferenceParametersOP As New ReferenceParametersType
        Dim propertiesOP(0) As TtContext
        Dim i As Integer
        Dim _movInterno As New MovimientoInternoExport_Class
        Dim _StrConexionTemp As String
        Dim _MsgStr As String
        Dim _IDLogServicio As Long
        Dim _DBLocal As New DBNew_ClassWS
        Try
            If _MovimientoInternoExportacion.Count > 0 Then

                propertiesOP(0) = New TtContext
                propertiesOP(0).propertyName = "version"
                propertiesOP(0).propertyQualifier = "QAD"
                propertiesOP(0).propertyValue = _LeerConfiguracion("propertyValue")

                ReplyToOP.Address = _LeerConfiguracion("Address")
                ToOP.Text = {_LeerConfiguracion("Address")}
                ReferenceParametersOP.suppressResponseDetail = False
                s01.To = ToOP
                s01.ReplyTo = ReplyToOP
                s01.ReferenceParameters = ReferenceParametersOP


                For i = 0 To _MovimientoInternoExportacion.Count - 1

                    objInventoryTransferType.Add(New InventoryTransferType())
                    ' One transfer per movement, so objInventoryTransferType(i) is the entry just
                    ' appended.
                    objInventoryTransferType(i).part = _MovimientoInternoExportacion(i).IDProducto
                    objInventoryTransferType(i).lotserialQty = _MovimientoInternoExportacion(i).Cantidad
                    objInventoryTransferType(i).effDate = _MovimientoInternoExportacion(i).FechaHora
                    objInventoryDetailType = New List(Of InventoryDetailType)
                    objInventoryDetailType.Add(New InventoryDetailType())
                    objInventoryDetailType(0).part = _MovimientoInternoExportacion(i).IDProducto
                    objInventoryDetailType(0).lotserialQty = _MovimientoInternoExportacion(i).Cantidad
                    objInventoryDetailType(0).effDate = _MovimientoInternoExportacion(i).FechaHora
                    objInventoryDetailType(0).siteFrom = _MovimientoInternoExportacion(i).IDBodega
                    objInventoryDetailType(0).locFrom = _MovimientoInternoExportacion(i).IDEstadoCalidadSale
                    objInventoryDetailType(0).lotserFrom = ObtieneLote(_MovimientoInternoExportacion(i).LoteProveedor)
                    objInventoryDetailType(0).lotrefFrom = ObtieneMarca(_MovimientoInternoExportacion(i).LoteProveedor)
                    objInventoryDetailType(0).siteTo = _MovimientoInternoExportacion(i).IDBodega
                    objInventoryDetailType(0).locTo = _MovimientoInternoExportacion(i).IDEstadoCalidadEntra
                    objInventoryDetailType(0).lotserTo = ObtieneLote(_MovimientoInternoExportacion(i).LoteProveedor)
                    objInventoryDetailType(0).lotrefTo = ObtieneMarca(_MovimientoInternoExportacion(i).LoteProveedor)

                    objInventoryTransferType(i).inventoryDetail = objInventoryDetailType.ToArray
                    objInventoryDetailType = Nothing


                Next
                ' XML copy of the first transfer under a fixed name, overwritten on every call.
                GenerateXMLInventoryTransferType(objInventoryTransferType(0), "InventoryTransferType_CambioCalidad")
                objSchema.dsSessionContext = propertiesOP
                objSchema.dsInventoryTransfer = objInventoryTransferType.ToArray
                Randomize()
                _IDLogServicio = CLng(-999999 * Rnd() + 1000000)
                _DBLocal.CambiaCadenaConexionInterfaz()
                ' The log description is fixed text with no movement identifier.
                _DBLocal.EjecutaQuery("INSERT INTO logServicios(id,descripcioninicio,fechainicio)values(" & _IDLogServicio.ToString & ",'InventoryTransferType_CambioCalidad',getdate());")
                salidaPrevio = s01.transferInventory(objSchema)
                Dim _mensaje As String = salidaPrevio.result

                If salidaPrevio.result = "success" Or salidaPrevio.result = "warning" Then
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & salidaPrevio.result & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _movInterno.CambiaEstadoInterfaz(_MovimientoInternoExportacion)
                Else
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(salidaPrevio.dsExceptions(0).tt_msg_desc, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _Err = True
                    _ErrorStr = salidaPrevio.dsExceptions(0).tt_msg_desc
                End If

            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(_ErrorStr, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
        End Try
        _DBLocal = Nothing
        _movInterno = Nothing
        objSchema = Nothing
        s01 = Nothing
        objInventoryTransferType = Nothing
        objInventoryDetailType = Nothing
        salidaPrevio = Nothing
        ToOP = Nothing
        ReplyToOP = Nothing
        ReferenceParametersOP = Nothing
        propertiesOP = Nothing
    End Sub
    ''' <summary>
    ''' Sends each internal movement as one inventory receipt with a single receipt detail, in one
    ''' receiveInventory call. The order number is the fixed value 1, the order line is the
    ''' movement's detail ID, the remark is the adjustment reason ID and crAcct the movement's
    ''' CuentaContable. No XML copy is written.
    ''' </summary>
    Public Sub EntradasNoPlaneadas(ByRef _MovimientoInternoExportacion As List(Of MovimientoInternoExport_Class))
        Dim objSchema As New ReceiveInventoryType
        Dim s01 As New EntradasNoPlaneadas_Class
        Dim objReceiveInventoryType As New List(Of InventoryReceiptType)
        Dim objReceiptDetailType As New List(Of ReceiptDetailType)
        Dim salidaPrevio As New ReceiveInventoryResponseType
        Dim ToOP As New ToType
        Dim ReplyToOP As New ReplyToType
        Dim ReferenceParametersOP As New ReferenceParametersType
        Dim propertiesOP(0) As TtContext
        Dim i As Integer
        Dim _movInterno As New MovimientoInternoExport_Class
        Dim _StrConexionTemp As String
        Dim _MsgStr As String
        Dim _IDLogServicio As Long
        Dim _DBLocal As New DBNew_ClassWS
        Try
            If _MovimientoInternoExportacion.Count > 0 Then
                propertiesOP(0) = New TtContext
                propertiesOP(0).propertyName = "version"
                propertiesOP(0).propertyQualifier = "QAD"
                propertiesOP(0).propertyValue = _LeerConfiguracion("propertyValue")


                ReplyToOP.Address = _LeerConfiguracion("Address")
                ToOP.Text = {_LeerConfiguracion("Address")}
                ReferenceParametersOP.suppressResponseDetail = False
                s01.To = ToOP
                s01.ReplyTo = ReplyToOP
                s01.ReferenceParameters = ReferenceParametersOP

                For i = 0 To _MovimientoInternoExportacion.Count - 1
                    objReceiveInventoryType.Add(New InventoryReceiptType())
                    objReceiveInventoryType(i).ordernbr = 1
                    objReceiveInventoryType(i).site = _MovimientoInternoExportacion(i).IDBodega
                    objReceiveInventoryType(i).ptPart = _MovimientoInternoExportacion(i).IDProducto
                    objReceiveInventoryType(i).lotserialQty = _MovimientoInternoExportacion(i).Cantidad
                    objReceiveInventoryType(i).location = _MovimientoInternoExportacion(i).IDEstadoCalidad
                    objReceiveInventoryType(i).lotserial = ObtieneLote(_MovimientoInternoExportacion(i).LoteProveedor)
                    objReceiveInventoryType(i).lotref = ObtieneMarca(_MovimientoInternoExportacion(i).LoteProveedor)
                    objReceiveInventoryType(i).orderline = _MovimientoInternoExportacion(i).IDDetalleMovimientoInterno
                    objReceiveInventoryType(i).rmks = _MovimientoInternoExportacion(i).IDMotivoAjuste
                    objReceiveInventoryType(i).effDate = _MovimientoInternoExportacion(i).FechaHora
                    objReceiveInventoryType(i).crAcct = _MovimientoInternoExportacion(i).CuentaContable
                    objReceiptDetailType = New List(Of ReceiptDetailType)
                    objReceiptDetailType.Add(New ReceiptDetailType())
                    ' The detail repeats the header's order number, line, quantity, location and
                    ' lot fields, so both must change together.
                    objReceiptDetailType(0).ordernum = 1

                    objReceiptDetailType(0).line = _MovimientoInternoExportacion(i).IDDetalleMovimientoInterno
                    objReceiptDetailType(0).lotserialQty = _MovimientoInternoExportacion(i).Cantidad

                    objReceiptDetailType(0).location = _MovimientoInternoExportacion(i).IDEstadoCalidad
                    objReceiptDetailType(0).lotserial = ObtieneLote(_MovimientoInternoExportacion(i).LoteProveedor)
                    objReceiptDetailType(0).lotref = ObtieneMarca(_MovimientoInternoExportacion(i).LoteProveedor)

                    objReceiveInventoryType(i).receiptDetail = objReceiptDetailType.ToArray
                    objReceiptDetailType = Nothing
                Next
                objSchema.dsSessionContext = propertiesOP
                objSchema.dsInventoryReceipt = objReceiveInventoryType.ToArray
                Randomize()
                _IDLogServicio = CLng(-999999 * Rnd() + 1000000)
                _DBLocal.CambiaCadenaConexionInterfaz()
                _DBLocal.EjecutaQuery("INSERT INTO logServicios(id,descripcioninicio,fechainicio)values(" & _IDLogServicio.ToString & ",'InventoryReceiptType',getdate());")
                salidaPrevio = s01.receiveInventory(objSchema)
                Dim _mensaje As String = salidaPrevio.result

                If salidaPrevio.result = "success" Or salidaPrevio.result = "warning" Then
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & salidaPrevio.result & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _movInterno.CambiaEstadoInterfaz(_MovimientoInternoExportacion)
                Else
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(salidaPrevio.dsExceptions(0).tt_msg_desc, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _Err = True
                    _ErrorStr = salidaPrevio.dsExceptions(0).tt_msg_desc
                End If

            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(_ErrorStr, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
        End Try
        _DBLocal = Nothing
        _movInterno = Nothing
        objSchema = Nothing
        s01 = Nothing
        objReceiveInventoryType = Nothing
        objReceiptDetailType = Nothing
        salidaPrevio = Nothing
        ToOP = Nothing
        ReplyToOP = Nothing
        ReferenceParametersOP = Nothing
        propertiesOP = Nothing
    End Sub
    ''' <summary>
    ''' Same receipt request as EntradasNoPlaneadas, built from receipt documents instead of
    ''' movements: every line of every document becomes one receipt in a flattened list, with
    ''' quantity from CantidadAduana and site, reason and account from the document header.
    ''' </summary>
    Public Sub EntradasNoPlaneadas2(ByRef _DocumentoIngresoExport As List(Of DocumentoIngresoExport_Class))
        Dim objSchema As New ReceiveInventoryType
        Dim s01 As New EntradasNoPlaneadas_Class
        Dim objReceiveInventoryType As New List(Of InventoryReceiptType)
        Dim objReceiptDetailType As New List(Of ReceiptDetailType)
        Dim salidaPrevio As New ReceiveInventoryResponseType
        Dim ToOP As New ToType
        Dim ReplyToOP As New ReplyToType
        Dim ReferenceParametersOP As New ReferenceParametersType
        Dim propertiesOP(0) As TtContext
        Dim i As Integer
        ' j counts receipts across all documents and is never reset, so it always indexes the
        ' entry just appended.
        Dim j As Integer = 0
        Dim k As Integer
        ' Despite its name, _movInterno is a DocumentoIngresoExport_Class here, so the success
        ' path flags the receipt documents through that class.
        Dim _movInterno As New DocumentoIngresoExport_Class()
        Dim _StrConexionTemp As String
        Dim _MsgStr As String
        Dim _IDLogServicio As Long
        Dim _DBLocal As New DBNew_ClassWS
        Try
            If _DocumentoIngresoExport.Count > 0 Then
                propertiesOP(0) = New TtContext
                propertiesOP(0).propertyName = "version"
                propertiesOP(0).propertyQualifier = "QAD"
                propertiesOP(0).propertyValue = _LeerConfiguracion("propertyValue")


                ReplyToOP.Address = _LeerConfiguracion("Address")
                ToOP.Text = {_LeerConfiguracion("Address")}
                ReferenceParametersOP.suppressResponseDetail = False
                s01.To = ToOP
                s01.ReplyTo = ReplyToOP
                s01.ReferenceParameters = ReferenceParametersOP

                For i = 0 To _DocumentoIngresoExport.Count - 1
                    For k = 0 To _DocumentoIngresoExport(i).DetalleIngresoExportacion.Count - 1
                        objReceiveInventoryType.Add(New InventoryReceiptType())
                        objReceiveInventoryType(j).ordernbr = 1
                        objReceiveInventoryType(j).site = _DocumentoIngresoExport(i).IDBodega
                        objReceiveInventoryType(j).ptPart = _DocumentoIngresoExport(i).DetalleIngresoExportacion(k).IDProducto
                        objReceiveInventoryType(j).lotserialQty = _DocumentoIngresoExport(i).DetalleIngresoExportacion(k).CantidadAduana
                        objReceiveInventoryType(j).location = _DocumentoIngresoExport(i).DetalleIngresoExportacion(k).IDEstadoCalidad
                        objReceiveInventoryType(j).lotserial = ObtieneLote(_DocumentoIngresoExport(i).DetalleIngresoExportacion(k).LoteProveedor)
                        objReceiveInventoryType(j).lotref = ObtieneMarca(_DocumentoIngresoExport(i).DetalleIngresoExportacion(k).LoteProveedor)
                        objReceiveInventoryType(j).orderline = _DocumentoIngresoExport(i).DetalleIngresoExportacion(k).IDDetalleIngreso
                        objReceiveInventoryType(j).rmks = _DocumentoIngresoExport(i).IDMotivoAjuste
                        objReceiveInventoryType(j).effDate = _DocumentoIngresoExport(i).FechaHora
                        objReceiveInventoryType(j).crAcct = _DocumentoIngresoExport(i).CuentaContable
                        objReceiptDetailType = New List(Of ReceiptDetailType)
                        objReceiptDetailType.Add(New ReceiptDetailType())
                        objReceiptDetailType(0).ordernum = 1

                        objReceiptDetailType(0).line = _DocumentoIngresoExport(i).DetalleIngresoExportacion(k).IDDetalleIngreso
                        objReceiptDetailType(0).lotserialQty = _DocumentoIngresoExport(i).DetalleIngresoExportacion(k).CantidadAduana

                        objReceiptDetailType(0).location = _DocumentoIngresoExport(i).DetalleIngresoExportacion(k).IDEstadoCalidad
                        objReceiptDetailType(0).lotserial = ObtieneLote(_DocumentoIngresoExport(i).DetalleIngresoExportacion(k).LoteProveedor)
                        objReceiptDetailType(0).lotref = ObtieneMarca(_DocumentoIngresoExport(i).DetalleIngresoExportacion(k).LoteProveedor)

                        objReceiveInventoryType(j).receiptDetail = objReceiptDetailType.ToArray
                        objReceiptDetailType = Nothing
                        j = j + 1
                    Next
                Next
                objSchema.dsSessionContext = propertiesOP
                objSchema.dsInventoryReceipt = objReceiveInventoryType.ToArray
                Randomize()
                _IDLogServicio = CLng(-999999 * Rnd() + 1000000)
                _DBLocal.CambiaCadenaConexionInterfaz()
                ' The log description is the same fixed text used by EntradasNoPlaneadas, so rows
                ' from the two methods share it.
                _DBLocal.EjecutaQuery("INSERT INTO logServicios(id,descripcioninicio,fechainicio)values(" & _IDLogServicio.ToString & ",'InventoryReceiptType',getdate());")
                salidaPrevio = s01.receiveInventory(objSchema)
                Dim _mensaje As String = salidaPrevio.result

                If salidaPrevio.result = "success" Or salidaPrevio.result = "warning" Then
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & salidaPrevio.result & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _movInterno.CambiaEstadoInterfaz(_DocumentoIngresoExport)
                Else
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(salidaPrevio.dsExceptions(0).tt_msg_desc, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _Err = True
                    _ErrorStr = salidaPrevio.dsExceptions(0).tt_msg_desc
                End If

            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(_ErrorStr, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
        End Try
        _DBLocal = Nothing
        _movInterno = Nothing
        objSchema = Nothing
        s01 = Nothing
        objReceiveInventoryType = Nothing
        objReceiptDetailType = Nothing
        salidaPrevio = Nothing
        ToOP = Nothing
        ReplyToOP = Nothing
        ReferenceParametersOP = Nothing
        propertiesOP = Nothing
    End Sub
    ''' <summary>
    ''' Sends each internal movement as one inventory issue in one issueInventory call, with the
    ''' debit account from CuentaContable, the adjustment reason as remark, order number fixed at 1
    ''' and both yes flags True. Unlike the receipt version, the issue record carries no nested
    ''' detail list.
    ''' </summary>
    Public Sub SalidasNoPlaneadas(ByRef _MovimientoInternoExportacion As List(Of MovimientoInternoExport_Class))
        Dim objSchema As New IssueInventoryType
        Dim s01 As New SalidasNoPlaneadas_Class
        Dim objIssueInventoryType As New List(Of InventoryIssueType)
        Dim objIssueDetailType As New List(Of IssueDetailType)
        Dim salidaPrevio As New IssueInventoryResponseType
        Dim ToOP As New ToType
        Dim ReplyToOP As New ReplyToType
        Dim ReferenceParametersOP As New ReferenceParametersType
        Dim propertiesOP(0) As TtContext
        Dim i As Integer
        Dim _movInterno As New MovimientoInternoExport_Class
        Dim _StrConexionTemp As String
        Dim _MsgStr As String
        Dim _IDLogServicio As Long
        Dim _DBLocal As New DBNew_ClassWS

        Try
            If _MovimientoInternoExportacion.Count > 0 Then
                propertiesOP(0) = New TtContext
                propertiesOP(0).propertyName = "version"
                propertiesOP(0).propertyQualifier = "QAD"
                propertiesOP(0).propertyValue = _LeerConfiguracion("propertyValue")

                ReplyToOP.Address = _LeerConfiguracion("Address")
                ToOP.Text = {_LeerConfiguracion("Address")}
                ReferenceParametersOP.suppressResponseDetail = False
                s01.To = ToOP
                s01.ReplyTo = ReplyToOP
                s01.ReferenceParameters = ReferenceParametersOP
                For i = 0 To _MovimientoInternoExportacion.Count - 1

                    objIssueInventoryType.Add(New InventoryIssueType())
                    objIssueInventoryType(i).ptPart = _MovimientoInternoExportacion(i).IDProducto
                    objIssueInventoryType(i).lotserialQty = _MovimientoInternoExportacion(i).Cantidad
                    objIssueInventoryType(i).site = _MovimientoInternoExportacion(i).IDBodega
                    objIssueInventoryType(i).location = _MovimientoInternoExportacion(i).IDEstadoCalidad
                    objIssueInventoryType(i).lotserial = ObtieneLote(_MovimientoInternoExportacion(i).LoteProveedor)
                    objIssueInventoryType(i).lotref = ObtieneMarca(_MovimientoInternoExportacion(i).LoteProveedor)
                    objIssueInventoryType(i).multiEntry = False
                    objIssueInventoryType(i).ordernbr = 1
                    objIssueInventoryType(i).orderline = _MovimientoInternoExportacion(i).IDDetalleMovimientoInterno
                    objIssueInventoryType(i).rmks = _MovimientoInternoExportacion(i).IDMotivoAjuste
                    objIssueInventoryType(i).effDate = _MovimientoInternoExportacion(i).FechaHora
                    objIssueInventoryType(i).drAcct = _MovimientoInternoExportacion(i).CuentaContable
                    objIssueInventoryType(i).yn = True
                    objIssueInventoryType(i).yn1 = True

                Next

                ' XML copy of the first issue under a fixed name, overwritten on every call.
                GenerateXMLInventoryIssueType(objIssueInventoryType(0), "InventoryIssueType_AjusteACero")
                objSchema.dsSessionContext = propertiesOP
                objSchema.dsInventoryIssue = objIssueInventoryType.ToArray
                Randomize()
                _IDLogServicio = CLng(-999999 * Rnd() + 1000000)
                _DBLocal.CambiaCadenaConexionInterfaz()
                _DBLocal.EjecutaQuery("INSERT INTO logServicios(id,descripcioninicio,fechainicio)values(" & _IDLogServicio.ToString & ",'issueInventory',getdate());")
                salidaPrevio = s01.issueInventory(objSchema)
                Dim _mensaje As String = salidaPrevio.result

                If salidaPrevio.result = "success" Or salidaPrevio.result = "warning" Then
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & salidaPrevio.result & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _movInterno.CambiaEstadoInterfaz(_MovimientoInternoExportacion)
                Else
                    _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(salidaPrevio.dsExceptions(0).tt_msg_desc, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
                    _Err = True
                    _ErrorStr = salidaPrevio.dsExceptions(0).tt_msg_desc
                End If

            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            _DBLocal.EjecutaQuery("update logServicios set descripcionfin='" & Replace(_ErrorStr, "'", "''") & "', fechafin=getdate() where id=" & _IDLogServicio.ToString)
        End Try

        _DBLocal = Nothing
        _movInterno = Nothing
        objSchema = Nothing
        s01 = Nothing
        objIssueInventoryType = Nothing
        salidaPrevio = Nothing

        ToOP = Nothing
        ReplyToOP = Nothing
        ReferenceParametersOP = Nothing
        propertiesOP = Nothing
    End Sub

#Region "GenerateSchemasXML"

    ''' <summary>
    ''' Writes Arr as XML to modRutaXML &amp; Nombre &amp; ".xml", replacing any existing file. The
    ''' prefix is joined without a separator, so it must already end with one if it names a folder.
    ''' Arr must be a CabeceraTRType, since XmlSerializer rejects other types; every exception is
    ''' swallowed so a failed copy never stops the caller's service call. Nombre is read but never
    ''' changed.
    ''' </summary>
    Sub GenerateXMLIngresoTRType(Arr As Object, ByRef Nombre As String)
        Dim ArrSerialiser As New XmlSerializer(GetType(CabeceraTRType))
        Dim writer As StreamWriter
        Try
            writer = New StreamWriter(modRutaXML & Nombre & ".xml")
            ArrSerialiser.Serialize(writer, Arr)
            writer.Close()
            writer.Dispose()
        Catch ex As Exception
        Finally
            writer = Nothing
            ArrSerialiser = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern with the serializer fixed to CabeceraType; UpdateTraslado calls it with its
    ''' first header.
    ''' </summary>
    Sub GenerateXMLUpdateTraspasoType(Arr As Object, ByRef Nombre As String)
        Dim ArrSerialiser As New XmlSerializer(GetType(CabeceraType))
        Dim writer As StreamWriter
        Try
            writer = New StreamWriter(modRutaXML & Nombre & ".xml")
            ArrSerialiser.Serialize(writer, Arr)
            writer.Close()
            writer.Dispose()
        Catch ex As Exception
        Finally
            writer = Nothing
            ArrSerialiser = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern with the serializer fixed to SurtidoPedidoType; VentaCreditoContado calls it
    ''' with its first record.
    ''' </summary>
    Sub GenerateXMLSurtidoPedidoType(Arr As Object, ByRef Nombre As String)
        Dim ArrSerialiser As New XmlSerializer(GetType(SurtidoPedidoType))
        Dim writer As StreamWriter
        Try
            writer = New StreamWriter(modRutaXML & Nombre & ".xml")
            ArrSerialiser.Serialize(writer, Arr)
            writer.Close()
            writer.Dispose()
        Catch ex As Exception
        Finally
            writer = Nothing
            ArrSerialiser = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern with the serializer fixed to DevolucionType; DevolucionFactura calls it with
    ''' its first return record.
    ''' </summary>
    Sub GenerateXMLMFGDevolucionType(Arr As Object, ByRef Nombre As String)
        Dim ArrSerialiser As New XmlSerializer(GetType(DevolucionType))
        Dim writer As StreamWriter
        Try
            writer = New StreamWriter(modRutaXML & Nombre & ".xml")
            ArrSerialiser.Serialize(writer, Arr)
            writer.Close()
            writer.Dispose()
        Catch ex As Exception
        Finally
            writer = Nothing
            ArrSerialiser = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern with the serializer fixed to InventoryTransferType; IngresoDePuerto,
    ''' IngresoDePuerto2 and CambioEstadoCalidad call it.
    ''' </summary>
    Sub GenerateXMLInventoryTransferType(Arr As Object, ByRef Nombre As String)
        Dim ArrSerialiser As New XmlSerializer(GetType(InventoryTransferType))
        Dim writer As StreamWriter
        Try
            writer = New StreamWriter(modRutaXML & Nombre & ".xml")
            ArrSerialiser.Serialize(writer, Arr)
            writer.Close()
            writer.Dispose()
        Catch ex As Exception
        Finally
            writer = Nothing
            ArrSerialiser = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern with the serializer fixed to PurchaseOrderReceiveType.
    ''' </summary>
    Sub GenerateXMLPurchaseOrderReceiveType(Arr As Object, ByRef Nombre As String)
        Dim ArrSerialiser As New XmlSerializer(GetType(PurchaseOrderReceiveType))
        Dim writer As StreamWriter
        Try
            writer = New StreamWriter(modRutaXML & Nombre & ".xml")
            ArrSerialiser.Serialize(writer, Arr)
            writer.Close()
            writer.Dispose()
        Catch ex As Exception
        Finally
            writer = Nothing
            ArrSerialiser = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern with the serializer fixed to InventoryReceiptType.
    ''' </summary>
    Sub GenerateXMLInventoryReceiptType(Arr As Object, ByRef Nombre As String)
        Dim ArrSerialiser As New XmlSerializer(GetType(InventoryReceiptType))
        Dim writer As StreamWriter
        Try
            writer = New StreamWriter(modRutaXML & Nombre & ".xml")
            ArrSerialiser.Serialize(writer, Arr)
            writer.Close()
            writer.Dispose()
        Catch ex As Exception
        Finally
            writer = Nothing
            ArrSerialiser = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern with the serializer fixed to InventoryIssueType; SalidasNoPlaneadas calls it.
    ''' </summary>
    Sub GenerateXMLInventoryIssueType(Arr As Object, ByRef Nombre As String)
        Dim ArrSerialiser As New XmlSerializer(GetType(InventoryIssueType))
        Dim writer As StreamWriter
        Try
            writer = New StreamWriter(modRutaXML & Nombre & ".xml")
            ArrSerialiser.Serialize(writer, Arr)
            writer.Close()
            writer.Dispose()
        Catch ex As Exception
        Finally
            writer = Nothing
            ArrSerialiser = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern with the serializer fixed to WorkOrderComponentType.
    ''' </summary>
    Sub GenerateXMLWorkOrderComponentType(Arr As Object, ByRef Nombre As String)
        Dim ArrSerialiser As New XmlSerializer(GetType(WorkOrderComponentType))
        Dim writer As StreamWriter
        Try
            writer = New StreamWriter(modRutaXML & Nombre & ".xml")
            ArrSerialiser.Serialize(writer, Arr)
            writer.Close()
            writer.Dispose()
        Catch ex As Exception
        Finally
            writer = Nothing
            ArrSerialiser = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern with the serializer fixed to WorkOrderReceiptType; ReempaqueEntrada calls it
    ''' with its first receipt.
    ''' </summary>
    Sub GenerateXMLReceiveWorkOrderType(Arr As Object, ByRef Nombre As String)
        Dim ArrSerialiser As New XmlSerializer(GetType(WorkOrderReceiptType))
        Dim writer As StreamWriter
        Try
            writer = New StreamWriter(modRutaXML & Nombre & ".xml")
            ArrSerialiser.Serialize(writer, Arr)
            writer.Close()
            writer.Dispose()
        Catch ex As Exception
        Finally
            writer = Nothing
            ArrSerialiser = Nothing
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Indica si se ha producido algún error durante el envío
    ''' </summary>
    Public ReadOnly Property Err() As Boolean
        Get
            ' Reflects every failure recorded since the field was last cleared, which only
            ' IngresoDePuerto2 does.
            Return _Err
        End Get
    End Property

    ''' <summary>
    ''' Returns the last stored message; on a new instance it is Nothing until something fails or
    ''' IngresoDePuerto2 clears it to an empty string.
    ''' </summary>
    Public ReadOnly Property ErrorStr() As String
        Get
            Return _ErrorStr
        End Get
    End Property

End Class
