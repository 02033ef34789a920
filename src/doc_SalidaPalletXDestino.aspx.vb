' Lists a warehouse's pallets and containers for the session company, filtered by the ID text
' boxes and sorted by the state held in lblSort. It turns the checked rows into one outbound
' document, or into one document per group when partial load applies. The generate click runs the
' configuration and validation chain, then CreaDocumentoSalida writes the header and lines in one
' transaction and commits it through Procesa. PorCrearEmbarque then opens a second transaction for
' stock assignment, shipment building and release. For companies linked to TMS,
' ExportaDocumentoSalida and CreaEmbarque push each document out afterwards. The steps share a
' late-bound transaction object and the "SI"/"NO" flags _InicioTransaccion and _FinTransaccion,
' passed ByRef; a step that succeeds sets the start flag to "NO" so the later steps join the
' transaction it opened.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Web.HttpServerUtility


Public Class doc_SalidaPalletXDestino
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' PedidosCompletos is the back-order type that InicializaForma writes into txtIDTipoBackorder
    ''' on first load.
    ''' </summary>
    Private Enum TipoBackOrder
        PedidosCompletos = 1
    End Enum
    Private Enum Procedencia
        CapturadoPorElUsuario = 2
    End Enum
    Private Enum EstadoEmbarque
        Creado = 1
        Programado = 2
        Liberado = 3
        Surtiendo = 4
        Empacando = 5
        SurtidoCargandoListoCierre = 6
        Cerrado = 7
    End Enum
    Private Enum EstadoSurtido
        PorSurtir = 1
    End Enum
    Private Enum EstadoEmpaque
        SinEmpacar = 1
    End Enum
    Private Enum EstadoCarga
        PorCargar = 1
    End Enum
    Private Enum EstadoAsignacion
        PorAsignar = 1
    End Enum
    ''' <summary>
    ''' ObtieneAnden uses SalidaVirtualProcesoAutomatico as the dock use when it searches for a dock
    ''' to release a shipment on.
    ''' </summary>
    Private Enum UsoAnden
        SalidaVirtualProcesoAutomatico = 4
    End Enum
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Grid columns are read by position: Cells(0) holds the container ID and Cells(2) the grouping
    ''' value for partial documents. Controls(1) of column Count-3 is the selection checkbox and
    ''' column Count-4 holds the row's destination. The last column is shown only for TMS-linked
    ''' companies.
    ''' </summary>
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the sort as "&lt;column&gt; &lt;ASC|DESC&gt;", for example "IDContenedor ASC".
    ''' refreshGrid and OrdenaGrid split it at the first space, so the text must always contain that
    ''' space.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDestino As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdGeneraSalida As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtClienteDestinoID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtClienteDestinoDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdConjunto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdContenedor As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdUbicacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdOrigen As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtDocumentoReferencia As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDocumentoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdDocumentoReferencia As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreEdoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEdoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdEdoCalidad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreDestinoSalida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDestinoSalida As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdDestinoSalida As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreTipoSalida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoSalida As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoSalida As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDTipoBackorder As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoBackorder As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdGeneraSalida1 As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' When filled, this becomes the ID of the new outbound document, and ValidaDocumentoSalida
    ''' rejects it if it already exists. When blank, the partial-load path may be taken instead.
    ''' </summary>
    Protected WithEvents txtIDDocumentoSalida As System.Web.UI.WebControls.TextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Stored Procedures"

#End Region

#Region " Funciones "

    ''' <summary>
    ''' Sends the built TMS documents, as an array, to GenerarBitacora together with the outbound
    ''' document ID. Callers treat the returned string "1" as success and anything else as failure.
    ''' </summary>
    Private Function CreaEmbarque(ByVal _listaDocumento As List(Of LORSANIX.TMS.Documento_Class), ByVal _IDDocumentoSalida As String) As String
        Dim Bitacora1 As New TMS.ActualizaBitacora
        Return Bitacora1.GenerarBitacora(_listaDocumento.ToArray, _IDDocumentoSalida)
    End Function

    ''' <summary>
    ''' Builds one TMS.Documento_Class from the outbound header, its destination client and its
    ''' detail lines, pricing each line. It then sends the document with AgregaDocumentos and, on
    ''' "1", marks the outbound document as exported and refreshes the grid. Every problem is
    ''' collected into DatosDefault, and any non-empty text there is shown as an error. Returns True
    ''' only when AgregaDocumentos answers "1".
    ''' </summary>
    Private Function ExportaDocumentoSalida(ByRef _IDDOcumentoSalida As String, ByRef _listaDocumento As List(Of TMS.Documento_Class)) As Boolean
        Dim DocumentoSalida1 As New DocumentoSalida_Class
        Dim Detallesalida1 As New DetalleSalida_Class
        Dim Cliente As New ClienteDestino_Class
        Dim cobroDoble As Boolean
        Dim ListaDetalleDocumento As New List(Of TMS.DetalleDocumento_Class)
        Dim Producto1 As New Producto_Class
        Dim cantidadDefault As Double = 0
        Dim DatosDefault As String
        Dim ActualizaBitacora1 As New TMS.ActualizaBitacora
        Dim EsquemaFacturacion As DataSet
        Dim esquemaFacturacionId As Integer = 0
        Dim CantidadDetalles As Integer = 0
        Dim DS As DataSet
        Dim cont As Integer
        Dim unidadventaId As Integer
        Dim facturar As Double
        Dim totalFacturar As Double = 0
        Dim inout As Double
        ' Grid row count, captured once; the inner loop below scans these rows to pair each detail
        ' line with a checked row.
        Dim j As Long = Me.DGDatos.Items.Count
        Dim i As Long
        Dim seleccion As CheckBox
        Dim volumenTotal As Double
        Dim cantidadRequeridaDetalle As Double
        Dim docnullo As Boolean
        Dim respuesta As Boolean = False

        ' Replaces whatever list the caller passed. After the call the caller's list holds only
        ' this document, which is what CreaEmbarque then sends.
        _listaDocumento = New List(Of TMS.Documento_Class)

        DocumentoSalida1.IDDocumentoSalida = _IDDOcumentoSalida
        DocumentoSalida1.SeleccionaProceso()
        ' A Nothing result means the company has no billing scheme, and the export stops with that
        ' message.
        EsquemaFacturacion = ActualizaBitacora1.RegresaEsquemaFacturacion(Session("Cia"))
        If EsquemaFacturacion Is Nothing Then
            DatosDefault = "La compañia no tiene configurado un esquema de facturacion en TMS"
        Else
            If DocumentoSalida1.Err = False Then

                Cliente.IDClienteDestino = DocumentoSalida1.IDClienteDestino
                Cliente.SeleccionaLlave()

                If Cliente.Err = False Then

                    'Obtiene el esquema por default de la compania solo si la bodega es vinculado TMS
                    esquemaFacturacionId = EsquemaFacturacion.Tables(0).Rows(0).Item("IDEsquema")
                    ' The first row of the scheme supplies both the scheme ID and the sales unit.
                    ' The sales unit is reused on the header and on every detail line.
                    unidadventaId = EsquemaFacturacion.Tables(0).Rows(0).Item("IDUnidadVenta")

                    ' CantidadDetalles never moves from 0, so only one header, at index 0, is
                    ' built and filled.
                    _listaDocumento.Add(New TMS.Documento_Class)
                    _listaDocumento(CantidadDetalles).fechaHoraEntrada = DocumentoSalida1.FechaDocumento
                    _listaDocumento(CantidadDetalles).fechaEntrega = DocumentoSalida1.FechaFin
                    _listaDocumento(CantidadDetalles).IDBodega = CLng(txtIDBodega.Text)
                    _listaDocumento(CantidadDetalles).IDClienteRemitente = Session("Cia")
                    _listaDocumento(CantidadDetalles).IDClienteDestino = Cliente.IDClienteDestino
                    _listaDocumento(CantidadDetalles).IDDestinatario = DocumentoSalida1.IDDestino
                    ' The TMS locality is looked up from the outbound document's destination.
                    _listaDocumento(CantidadDetalles).IDLocalidad = ActualizaBitacora1.RegresaLocalidad(DocumentoSalida1.IDDestino)
                    _listaDocumento(CantidadDetalles).Documento = DocumentoSalida1.IDDocumentoSalida
                    _listaDocumento(CantidadDetalles).IDUnidadVenta = unidadventaId
                    _listaDocumento(CantidadDetalles).Observaciones = DocumentoSalida1.Observacion

                    _listaDocumento(CantidadDetalles).IDTipoDocumento = 1
                    ' The same inout value is written on the header and on every detail line.
                    inout = ActualizaBitacora1.regresaInOut(Session("Cia"))

                    _listaDocumento(CantidadDetalles).inout = inout
                    _listaDocumento(CantidadDetalles).IDEstatusDocumento = 1
                    _listaDocumento(CantidadDetalles).EsquemaFacturacion = esquemaFacturacionId
                    Detallesalida1.IDDocumentoSalida = _IDDOcumentoSalida
                    DS = Detallesalida1.Selecciona()
                    If Not Detallesalida1.Err Then

                        ' One TMS detail is built per outbound detail row, and the header's
                        ' DetalleDocumento array is rebuilt after each one.
                        For cont = 0 To DS.Tables(0).Rows.Count - 1
                            'Validar si esta seleccionado para poder generarlo en el grid
                            For i = 0 To j - 1
                                seleccion = DGDatos.Items(i).FindControl("Checkbox2")
                                If seleccion.Checked = True Then
                                    seleccion.Checked = False
                                    If DirectCast(DGDatos.Items(i).FindControl("ckbCobroDoble"), CheckBox).Checked Then
                                        cobroDoble = True
                                    Else
                                        cobroDoble = False
                                    End If
                                    Exit For
                                End If
                            Next
                            ListaDetalleDocumento.Add(New TMS.DetalleDocumento_Class)
                            ListaDetalleDocumento(cont).IDBodega = _listaDocumento(CantidadDetalles).IDBodega
                            ListaDetalleDocumento(cont).IDDetalleDocumento = DS.Tables(0).Rows(cont)("IDDetalleSalida").ToString
                            ListaDetalleDocumento(cont).IDUnidadVenta = unidadventaId
                            ListaDetalleDocumento(cont).Cantidad = DS.Tables(0).Rows(cont)("CantidadRequerida").ToString
                            ListaDetalleDocumento(cont).CantidadReal = DS.Tables(0).Rows(cont)("CantidadRequerida").ToString
                            ListaDetalleDocumento(cont).InOut = inout
                            docnullo = DS.Tables(0).Rows(cont).IsNull("Volumen")
                            ' A null Volumen counts as 0. Otherwise the unit volume is multiplied
                            ' by the required quantity at 209; for example, Volumen 0.5 and
                            ' CantidadRequerida 4 give VolumenM3 2.
                            volumenTotal = IIf(docnullo.ToString, 0, DS.Tables(0).Rows(cont)("Volumen").ToString)
                            cantidadRequeridaDetalle = DS.Tables(0).Rows(cont)("CantidadRequerida").ToString
                            ListaDetalleDocumento(cont).VolumenM3 = volumenTotal * cantidadRequeridaDetalle
                            docnullo = DS.Tables(0).Rows(cont).IsNull("Peso")
                            ' Weight is copied as stored, with null as 0, and is not multiplied by
                            ' quantity.
                            ListaDetalleDocumento(cont).PesoKg = IIf(docnullo.ToString, 0, DS.Tables(0).Rows(cont)("Peso").ToString)
                            _listaDocumento(CantidadDetalles).cantidadReal = DS.Tables(0).Rows(cont)("CantidadRequerida").ToString
                            If cobroDoble Then
                                ' The charge is doubled when the paired grid row asks for double
                                ' charging; for example, 150 becomes 300.
                                facturar = ActualizaBitacora1.calculaMontoFacturar(_listaDocumento.ToArray) * 2
                            Else
                                facturar = ActualizaBitacora1.calculaMontoFacturar(_listaDocumento.ToArray)
                            End If

                            ListaDetalleDocumento(cont).Facturacion = facturar
                            totalFacturar = totalFacturar + facturar
                            _listaDocumento(CantidadDetalles).DetalleDocumento = ListaDetalleDocumento.ToArray
                            ' Running total of required quantities; for example, lines of 3 and 5
                            ' give cantidad and cantidadReal of 8.
                            cantidadDefault = cantidadDefault + CDbl(DS.Tables(0).Rows(cont)("CantidadRequerida"))
                        Next
                        _listaDocumento(CantidadDetalles).cantidad = cantidadDefault
                        _listaDocumento(CantidadDetalles).cantidadReal = cantidadDefault
                        _listaDocumento(CantidadDetalles).totalFacturar = totalFacturar
                    Else
                        DatosDefault = DatosDefault & Detallesalida1.ErrorStr
                    End If
                Else
                    DatosDefault = DatosDefault & Cliente.ErrorStr
                End If
            Else
                DatosDefault = DatosDefault & DocumentoSalida1.ErrorStr
            End If
        End If

        ' Comparing a string with Nothing also treats "" as equal, so an empty message counts as
        ' no error.
        If DatosDefault = Nothing Then
            ' AgregaDocumentos answers "1" on success. Any other answer is shown as a plain
            ' message, and respuesta stays False.
            DatosDefault = ActualizaBitacora1.AgregaDocumentos(_listaDocumento.ToArray, _IDDOcumentoSalida)
            If DatosDefault = "1" Then
                modificaDocumentoSalida(_listaDocumento)
                DatosDefault = "Exito en la exportación de los documentos"
                respuesta = True
                ' Rebinds the grid so the exported rows reflect their new state.
                AplicaFiltro()
            End If
            DisplayMsg(Me, "Documento", DatosDefault, False)
        Else
            DisplayError(Me, DatosDefault, False)
        End If
        Cliente = Nothing
        DocumentoSalida1 = Nothing
        Detallesalida1 = Nothing
        Return respuesta
    End Function
    ''' <summary>
    ''' Reloads each listed document, stamps Nota2 and IDEstadoExportacion 1, and saves it. A single
    ''' DocumentoSalida_Class instance is reused across the loop.
    ''' </summary>
    Private Sub modificaDocumentoSalida(ByVal _ListaDocumentosSalida As List(Of LORSANIX.TMS.Documento_Class))
        Dim DocumentoSalida1 As New DocumentoSalida_Class
        Dim i As Integer
        For i = 0 To _ListaDocumentosSalida.Count - 1
            DocumentoSalida1.IDDocumentoSalida = _ListaDocumentosSalida.Item(i).Documento
            DocumentoSalida1.SeleccionaProceso()
            DocumentoSalida1.Nota2 = "Exportado a TMS"
            DocumentoSalida1.IDEstadoExportacion = 1
            DocumentoSalida1.Modifica()

        Next
        DocumentoSalida1 = Nothing
    End Sub
    ''' <summary>
    ''' Queries the grid data from the warehouse, the company, every non-empty filter box and the
    ''' sort in lblSort. It binds the result and re-enables both generate buttons.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Agrupador As New Conjunto_Class
        Dim DS As DataSet

        ' CLng requires a numeric warehouse; an empty or non-numeric value throws here.
        Agrupador.IDBodega = CLng(txtIDBodega.Text.Trim)
        Agrupador.IDCompania = CLng(Session("Cia"))

        ' Only filters with text are set; empty boxes leave the matching property at its default,
        ' so they don't restrict the query.
        If txtIDConjunto.Text <> Nothing Then Agrupador.IDConjunto = txtIDConjunto.Text.Trim
        If txtIDProducto.Text <> Nothing Then Agrupador.IDProducto = Trim(txtIDProducto.Text)
        If txtIDContenedor.Text <> Nothing Then Agrupador.IDContenedor = txtIDContenedor.Text.Trim
        If txtIDUbicacion.Text <> Nothing Then Agrupador.IDUbicacion = txtIDUbicacion.Text
        If txtIDOrigen.Text <> Nothing Then Agrupador.IDOrigen = txtIDOrigen.Text.Trim
        If txtIDDestino.Text <> Nothing Then Agrupador.IDDestino = txtIDDestino.Text.Trim
        If txtIDDocumentoIngreso.Text <> Nothing Then Agrupador.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim
        If txtIDEdoCalidad.Text <> Nothing Then Agrupador.IDEstadoCalidad = txtIDEdoCalidad.Text.Trim

        ' Splits lblSort at its first space; for example, "IDContenedor DESC" gives the column
        ' "IDContenedor" and the direction "DESC".
        Agrupador.CampoOrdena = Mid(lblSort.Text, 1, InStr(lblSort.Text, " ") - 1)
        ' ASC is chosen whenever "ASC" appears anywhere in the text; otherwise DESC.
        Agrupador.TipoOrdena = IIf(InStr(lblSort.Text, "ASC") > 0, "ASC", "DESC")
        DS = Agrupador.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPalletsXSinMovPendAgrupadoContenedor)

        If Agrupador.Err Then
            DisplayError(Me, Agrupador.ErrorStr, False)
        Else
            DGDatos.DataSource = DS
            ' If the current page no longer exists for a smaller result, the first bind fails. The
            ' Catch returns to page 0 and binds again.
            Try
                cmdGeneraSalida.Disabled = False
                cmdGeneraSalida1.Disabled = False
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' An empty result is rebound to Nothing so the grid shows no rows.
                If DGDatos.Items.Count <= 0 Then
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

        Agrupador = Nothing
    End Sub
    ''' <summary>
    ''' Refreshes the description boxes from their ID boxes, then reloads the grid. Every filter,
    ''' sort and export path ends here.
    ''' </summary>
    Private Sub AplicaFiltro()

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text.Trim)
        Else
            txtNombreBodega.Text = Nothing
        End If

        If txtIDDestino.Text <> Nothing Then
            txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)

            ' Filtering by a destination also makes it the destination of the document to
            ' generate. Without a destination filter, the existing outbound destination is kept.
            txtIDDestinoSalida.Text = txtIDDestino.Text
            txtNombreDestinoSalida.Text = Destino_Class.readIndex(txtIDDestinoSalida.Text.Trim)
        Else
            txtNombreDestino.Text = Nothing
        End If

        If txtIDTipoSalida.Text.Trim <> Nothing Then
            txtNombreTipoSalida.Text = TipoSalida_Class.readIndex(txtIDTipoSalida.Text)
        Else
            txtNombreTipoSalida.Text = Nothing
        End If

        ' Runs after the copy at 325, so the outbound destination name always matches its ID box.
        If txtIDDestinoSalida.Text.Trim <> Nothing Then
            txtNombreDestinoSalida.Text = Destino_Class.readIndex(txtIDDestinoSalida.Text.Trim)
        Else
            txtNombreDestinoSalida.Text = Nothing
        End If

        refreshGrid()
    End Sub
    Private Sub OrdenaGrid(ByVal _Sort As String)
        Dim s As String

        ' Only a sort key equal to the current sort column toggles the direction. Any other key
        ' restarts at ASC.
        If Mid(lblSort.Text, 1, InStr(lblSort.Text, " ") - 1) = _Sort Then
            ' For example, with lblSort "IDContenedor ASC", sorting on IDContenedor gives
            ' "IDContenedor DESC" and sorting on IDProducto gives "IDProducto ASC".
            If InStr(lblSort.Text, " ASC") > 0 Then
                s = _Sort & " DESC"
            Else
                s = _Sort & " ASC"
            End If
        Else
            s = _Sort & " ASC"
        End If

        lblSort.Text = s
        ' Re-queries the data with the new sort, because refreshGrid reads lblSort.
        AplicaFiltro()

    End Sub

#Region "Transaccion"

    ''' <summary>
    ''' Late-bound rollback; any exception is ignored. This includes the case where no step ever
    ''' opened the transaction and TransaccionDB is still Nothing.
    ''' </summary>
    Private Sub Rollback(ByVal TransaccionDB)
        Try
            TransaccionDB.rollback()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Commits the late-bound transaction. Success requires the commit to complete and
    ''' TransaccionDB.Err to stay unset. An exception from commit is displayed and gives False.
    ''' </summary>
    Private Function Procesa(ByVal TransaccionDB) As Boolean
        Dim Ok As Boolean = False

        Try
            TransaccionDB.commit()
            Ok = True
        Catch ex As Exception
            DisplayError(Me, ex.Message, False)
        Finally
            ' Checked in Finally, so even a commit that returned normally is reversed and reported
            ' when the object flags an error.
            If TransaccionDB.Err Then
                DisplayError(Me, TransaccionDB.ErrorStr, False)
                Rollback(TransaccionDB)
                Ok = False
            End If
        End Try

        Return Ok
    End Function
#End Region

#Region "Embarque"
    ''' <summary>
    ''' Stores the result of AndenLibreParaCargaVirtualSP in _IDAnden as the dock to use, where 0
    ''' means no free dock. The return value reflects only whether the query itself failed.
    ''' </summary>
    Private Function ObtieneAnden(ByRef _IDAnden As Long) As Boolean
        Dim Anden1 As New Anden_Class
        Dim Bodega As Long = txtIDBodega.Text.Trim
        Dim Compania As Long = CLng(Session("Cia"))
        Dim Ok As Boolean = False

        Anden1.IDBodega = CLng(txtIDBodega.Text)
        Anden1.IDCompania = Compania
        ' Limits the search to docks for automatic virtual outbound use in this warehouse and
        ' company.
        Anden1.IDUsoAnden = UsoAnden.SalidaVirtualProcesoAutomatico

        _IDAnden = Anden1.CuentaPorCondicion(Anden_Class.OpcionCuenta.AndenLibreParaCargaVirtualSP)
        If Anden1.Err Then
            DisplayError(Me, Anden1.ErrorStr, False)
        Else
            Ok = True
        End If
        Anden1 = Nothing

        Return Ok
    End Function
    ''' <summary>
    ''' Releases the shipment on a free virtual dock inside the shared transaction. On success it
    ''' leaves the flags as start "NO" and end "SI", unlike the other shipment steps, which leave
    ''' both at "NO".
    ''' </summary>
    Private Function LiberacionEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim DetalleEmbarque1 As New Salida_Class(Salida_Class.TipoConstructor.LiberaEmbarque)
        Dim Bodega As Long = txtIDBodega.Text.Trim
        Dim IDAnden As Long
        Dim Ok As Boolean = False

        Ok = ObtieneAnden(IDAnden)
        ' With IDAnden 0 no dock is free, so the release is skipped and False is returned.
        If Ok AndAlso IDAnden <> 0 Then
            DetalleEmbarque1.LiberaEmbarque(_IDEmbarque, _IDDetalleEmbarque, Bodega, IDAnden, _InicioTransaccion, _FinTransaccion, _TransaccionDB, 0, 0)
            If DetalleEmbarque1.Err Then
                DisplayError(Me, DetalleEmbarque1.ErrorStr, False)
            Else
                _InicioTransaccion = "NO"
                _FinTransaccion = "SI"
                Ok = True
            End If
        Else
            Ok = False
        End If
        DetalleEmbarque1 = Nothing

        Return Ok
    End Function
    ''' <summary>
    ''' Attaches one outbound document to the shipment detail inside the shared transaction, passing
    ''' the stock-assignment setting through.
    ''' </summary>
    Private Function AsignaEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByVal _IDDocumentoSalida As String, ByVal _AsignaExistencias As String, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim AsignaEmbarque1 As New Salida_Class(Salida_Class.TipoConstructor.AsignaEmbarque)
        Dim compania As Long = CLng(Session("Cia"))
        Dim Ok As Boolean = False

        AsignaEmbarque1.AsignaEmbarque(_IDDocumentoSalida, compania, _IDEmbarque, _IDDetalleEmbarque, _AsignaExistencias, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
        If AsignaEmbarque1.Err Then
            DisplayError(Me, AsignaEmbarque1.ErrorStr, False)
        Else
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            Ok = True
        End If
        AsignaEmbarque1 = Nothing

        Return Ok
    End Function
    ''' <summary>
    ''' Creates the shipment's detail line. Its description is the destination ID followed by the
    ''' destination name, for example "D01 " plus the name; the module type is the constant 2.
    ''' </summary>
    Private Function DetalleEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByVal _IDTipoEmbarque As Integer, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim DetalleEmbarque1 As New Salida_Class(Salida_Class.TipoConstructor.DetalleEmbarque)
        Dim Bodega As Long = txtIDBodega.Text.Trim
        Dim compania As Long = CLng(Session("Cia"))
        ' TipoModulo 2 is passed unchanged to CreaDetalleEmbarque.
        Dim TipoModulo As Integer = 2
        Dim Destino As String
        Dim Descripcion As String
        Dim Existencia As String = "Embarque automatico generado por salida de pallet a un destino"
        Dim Ok As Boolean = False


        Destino = txtIDDestinoSalida.Text
        Descripcion = Destino & " " & Destino_Class.readIndex(Destino)
        DetalleEmbarque1.CreaDetalleEmbarque(_IDEmbarque, _IDTipoEmbarque, _IDDetalleEmbarque, Bodega, compania, _InicioTransaccion, _FinTransaccion, _TransaccionDB, TipoModulo, 0, 0, 0, 0, 0, Nothing, Nothing, "NO", "NO", Descripcion, Existencia, Nothing)
        If DetalleEmbarque1.Err Then
            DisplayError(Me, DetalleEmbarque1.ErrorStr, False)
        Else
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            Ok = True
        End If
        DetalleEmbarque1 = Nothing

        Return Ok
    End Function
    ''' <summary>
    ''' Creates the shipment header for the warehouse and company, using the same destination-based
    ''' description as the detail. _IDEmbarque goes to CreaEmbarque and is then used by the detail,
    ''' assignment and release steps.
    ''' </summary>
    Private Function Embarque(ByVal _IDTipoEmbarque As Integer, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _IDEmbarque As String) As Boolean
        Dim Embarque1 As New Salida_Class(Salida_Class.TipoConstructor.Embarque)
        Dim Bodega As Long = txtIDBodega.Text.Trim
        Dim Compania As Long = CLng(Session("Cia"))
        Dim Destino As String
        Dim Descripcion As String
        Dim Observaciones As String = "Embarque automatico generado por salida de pallet a un destino"
        Dim Ok As Boolean = False


        Destino = txtIDDestinoSalida.Text
        Descripcion = Destino & " " & Destino_Class.readIndex(Destino)

        Embarque1.CreaEmbarque(Bodega, Compania, _IDTipoEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB, _IDEmbarque, Nothing, Nothing, Descripcion, Observaciones, Nothing)
        If Embarque1.Err Then
            DisplayError(Me, Embarque1.ErrorStr, False)
        Else
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            Ok = True
        End If
        Embarque1 = Nothing

        Return Ok
    End Function
    ''' <summary>
    ''' Builds a shipment for one document in order: header, then detail, then assignment. Each step
    ''' needs the earlier step's IDEmbarque, and the chain stops at the first failure.
    ''' </summary>
    Private Function ArmadoEmbarque(ByVal _IDTipoEmbarque As Integer, ByVal _IDDetalleEmbarque As Integer, ByVal _IDDocumentoSalida As String, ByVal _AsignaExistencias As String, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _IDEmbarque As String) As Boolean
        Dim Ok As Boolean = False

        Ok = Embarque(_IDTipoEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB, _IDEmbarque)
        If Ok Then
            Ok = DetalleEmbarque(_IDEmbarque, _IDDetalleEmbarque, _IDTipoEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
            If Ok Then
                Ok = AsignaEmbarque(_IDEmbarque, _IDDetalleEmbarque, _IDDocumentoSalida, _AsignaExistencias, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
            End If
        End If

        Return Ok
    End Function
    ''' <summary>
    ''' Same chain as the single-document version, but one header and one detail line serve every
    ''' document in the list.
    ''' </summary>
    Private Function ArmadoEmbarque(ByVal _IDTipoEmbarque As Integer, ByVal _IDDetalleEmbarque As Integer, ByVal _IDDocumentoSalida As List(Of String), ByVal _AsignaExistencias As String, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _IDEmbarque As String) As Boolean
        Dim Ok As Boolean = False
        Dim id As String = Nothing
        Dim c As Integer = 0
        Ok = Embarque(_IDTipoEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB, _IDEmbarque)

        If Ok Then
            Ok = DetalleEmbarque(_IDEmbarque, _IDDetalleEmbarque, _IDTipoEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

            If Ok Then
                ' Every document is assigned to the same shipment and detail. The loop stops at
                ' the first failed assignment.
                For Each id In _IDDocumentoSalida
                    ' c advances only after a successful assignment, so Item(c) is the same
                    ' element the For Each has just produced.
                    id = _IDDocumentoSalida.Item(c)
                    Ok = AsignaEmbarque(_IDEmbarque, _IDDetalleEmbarque, id, _AsignaExistencias, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
                    If Not Ok Then Exit For
                    c = c + 1
                Next

            End If
        End If

        Return Ok
    End Function
#End Region

    ''' <summary>
    ''' Assigns stock to the whole document, but only when the DoctosFalAsignacion count for it is
    ''' above zero. A count of 0 returns True without touching the transaction or its flags. A
    ''' failed count or assignment shows the error and returns False.
    ''' </summary>
    Private Function AsignaExistencias(ByVal _IDDocumentoSalida As String, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim DetalleSalida As New Salida_Class(Salida_Class.TipoConstructor.AsignaExistencias)
        Dim Bodega As Long = txtIDBodega.Text
        Dim Compania As Long = CLng(Session("Cia"))
        Dim cantidad As Double
        Dim Ok As Boolean = False

        DocumentoSalida.IDBodega = Bodega
        DocumentoSalida.IDCompania = Compania
        DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida

        cantidad = DocumentoSalida.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosFalAsignacion)
        If DocumentoSalida.Err Then
            DisplayError(Me, DocumentoSalida.ErrorStr, False)
        ElseIf cantidad > 0 Then
            DetalleSalida.AsignaExistenciasDocumentoCompleto(_IDDocumentoSalida, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
            If DetalleSalida.Err Then
                DisplayError(Me, DetalleSalida.ErrorStr, False)
            Else
                _InicioTransaccion = "NO"
                _FinTransaccion = "NO"
                Ok = True
            End If
        Else
            Ok = True
        End If

        DocumentoSalida = Nothing
        DetalleSalida = Nothing

        Return Ok
    End Function
    ''' <summary>
    ''' Runs the post-commit shipment steps for one document in a fresh transaction; the start flag
    ''' "SI" lets the first step that runs open it. Each step runs only when its setting is "SI".
    ''' For example, assignment "SI" with building "NO" only assigns stock and then commits.
    ''' IDDetalleEmbarque is always 1.
    ''' </summary>
    Private Function PorCrearEmbarque(ByVal _IDDocumentoSalida As String, ByVal _IDTipoEmbarque As Integer, ByVal _AsignaExistencias As String, ByVal _ArmadoEmbaque As String, ByVal _LiberacionEmbarque As String, ByRef _IDEmbarque As String) As Boolean
        Dim IDDetalleEmbarque As Integer = 1
        Dim _InicioTransaccion As String = "SI"
        Dim _FinTransaccion As String = "NO"
        Dim _TransaccionDB
        Dim Ok As Boolean = False

        If _AsignaExistencias = "SI" Then
            Ok = AsignaExistencias(_IDDocumentoSalida, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
        Else
            Ok = True
        End If

        If Ok AndAlso _ArmadoEmbaque = "SI" Then
            Ok = ArmadoEmbarque(_IDTipoEmbarque, IDDetalleEmbarque, _IDDocumentoSalida, _AsignaExistencias, _InicioTransaccion, _FinTransaccion, _TransaccionDB, _IDEmbarque)
            If Ok AndAlso _LiberacionEmbarque = "SI" Then
                Ok = LiberacionEmbarque(_IDEmbarque, IDDetalleEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
            End If
        End If


        ' The outbound document and its lines were already committed by the caller, so a failure
        ' here rolls back only the assignment and shipment steps. Procesa runs only when a step
        ' opened the transaction, and its result is assigned to Ok.
        If Ok Then
            If Not _TransaccionDB Is Nothing Then Ok = Procesa(_TransaccionDB)
        Else
            Rollback(_TransaccionDB)
        End If
        Return Ok
    End Function

    ''' <summary>
    ''' List version of PorCrearEmbarque: every document is assigned stock in the same transaction,
    ''' then all of them share one shipment.
    ''' </summary>
    Private Function PorCrearEmbarque(ByVal _IDDocumentoSalida As List(Of String), ByVal _IDTipoEmbarque As Integer, ByVal _AsignaExistencias As String, ByVal _ArmadoEmbaque As String, ByVal _LiberacionEmbarque As String, ByRef _IDEmbarque As String, ByVal _CargaParcial As String) As Boolean
        Dim IDDetalleEmbarque As Integer = 1
        Dim _InicioTransaccion As String = "SI"
        Dim _FinTransaccion As String = "NO"
        Dim _TransaccionDB
        Dim Ok As Boolean = False
        Dim Identificador As String = Nothing

        ' Starts as True, so an empty list or an assignment setting other than "SI" still allows
        ' the shipment to be built.
        Ok = True
        If _AsignaExistencias = "SI" Then
            ' Stops at the first document that fails, leaving Ok False so the whole transaction is
            ' rolled back below.
            For Each Identificador In _IDDocumentoSalida
                Ok = AsignaExistencias(Identificador, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
                If Not Ok Then Exit For
            Next
        End If

        If Ok AndAlso _ArmadoEmbaque = "SI" Then
            Ok = ArmadoEmbarque(_IDTipoEmbarque, IDDetalleEmbarque, _IDDocumentoSalida, _AsignaExistencias, _InicioTransaccion, _FinTransaccion, _TransaccionDB, _IDEmbarque)
            ' As in the single-document overload, release needs the IDEmbarque produced by
            ' ArmadoEmbarque, so it is only attempted after the shipment is built.
            If Ok AndAlso _LiberacionEmbarque = "SI" Then
                Ok = LiberacionEmbarque(_IDEmbarque, IDDetalleEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
            End If
        End If


        If Ok Then
            If Not _TransaccionDB Is Nothing Then Ok = Procesa(_TransaccionDB)
        Else
            Rollback(_TransaccionDB)
        End If
        Return Ok
    End Function

    ''' <summary>
    ''' Writes one outbound line inside the caller's transaction. The flags are passed ByVal, so the
    ''' caller updates them. The transaction is ByRef, so the first line of a new transaction can
    ''' open it. The lot field name "LoteInterno" and lot type 1 are fixed.
    ''' </summary>
    Private Function DetalleSalida(ByVal _IDDocumentoSalida As String, ByVal _IDEstadoCalidad As String, ByVal _IDProducto As String, ByVal _LoteInterno As String, ByVal _Cantidad As Double, ByVal _IDDetalleSalida As Long, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim Detallesalida1 As New Salida_Class(Salida_Class.TipoConstructor.DetalleSalida)
        ' The outbound type comes from its text box and must be numeric.
        Dim TipoSalida As Integer = txtIDTipoSalida.Text
        Dim Cia As Long = CLng(Session("Cia"))
        Dim lote As String = "LoteInterno"
        Dim tipolote As Integer = 1

        Detallesalida1.CreaDetalleSalida(_IDDocumentoSalida, TipoSalida, _IDDetalleSalida, Cia, _IDProducto, _IDEstadoCalidad, _Cantidad, _InicioTransaccion, _FinTransaccion, _TransaccionDB, _LoteInterno, lote, tipolote, 0, 0, 0, Nothing)

        If Detallesalida1.Err Then
            DisplayError(Me, Detallesalida1.ErrorStr, False)
            Detallesalida1 = Nothing
            Return False
        Else
            Detallesalida1 = Nothing
            Return True
        End If

    End Function
    Private Function RecorreProducto(ByVal _IDDocumentoSalida As String, ByVal _IDEstadoCalidad As String, ByVal _IDContenedor As String, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _IDDetalleSalida As Long) As Boolean
        Dim Detalle As New Conjunto_Class
        Dim DS As DataSet
        Dim DT As DataTable
        Dim c As Integer = 0
        Dim producto As String
        Dim lote As String
        Dim cantidad As Double
        Dim ok As Boolean = False

        Detalle.IDContenedor = _IDContenedor
        DS = Detalle.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorContenedor)

        If Detalle.Err = False Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then

                For Each dr As DataRow In DT.Rows
                    ' c tracks the current row: it moves on for skipped zero rows and after each
                    ' written line, so DT.Rows(c) is the same row as dr.
                    producto = DT.Rows(c)("IDProducto")
                    lote = DT.Rows(c)("LoteInterno")
                    cantidad = DT.Rows(c)("Cantidad")

                    If cantidad > 0 Then
                        ok = DetalleSalida(_IDDocumentoSalida, _IDEstadoCalidad, producto, lote, cantidad, _IDDetalleSalida, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
                        If ok = False Then
                            Exit For
                        Else
                            _IDDetalleSalida = _IDDetalleSalida + 1
                            c = c + 1
                        End If
                    Else
                        c = c + 1
                    End If
                Next

            Else

                ' A container with no rows returns False, which makes the caller roll back the
                ' whole document.
                DisplayError(Me, "Falta información en la entidad Conjunto para el IDContenedor " & Detalle.IDContenedor, False)
            End If
        Else
            DisplayError(Me, Detalle.ErrorStr, False)
        End If

        Detalle = Nothing
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
        Return ok
    End Function
    ''' <summary>
    ''' Creates a single outbound document for all checked rows. The header and its lines share one
    ''' transaction that is committed before the shipment steps run. If the commit succeeds, the
    ''' document stays even when the shipment or TMS steps fail, and the closing message then shows
    ''' the document ID instead of the shipment ID.
    ''' </summary>
    Private Sub CreaDocumentoSalida(ByVal _IDEstadoCalidad As String, ByVal _IDTipoEmbarque As Integer, ByVal _AsignaExistencias As String, ByVal _ArmadoEmbaque As String, ByVal _LiberacionEmbarque As String)
        Dim DocumentoSalida1 As New Salida_Class(Salida_Class.TipoConstructor.DocumentoSalida)
        Dim i As Long
        Dim j As Long = DGDatos.Items.Count
        Dim Bodega As Long = txtIDBodega.Text.Trim
        Dim Compania As Long = CLng(Session("Cia"))
        Dim TipoSalida As Integer = txtIDTipoSalida.Text
        Dim IDDestinoSalida As String = txtIDDestinoSalida.Text.Trim
        Dim ClienteDestino As String = txtClienteDestinoID.Text.Trim
        Dim TipoBackorderID As Integer = txtIDTipoBackorder.Text
        Dim IDDocumentoSalida As String = txtIDDocumentoSalida.Text.Trim
        Dim IDDetalleSalida As Long = 1
        Dim IDContenedor As String
        Dim IDEmbarque As String
        Dim _InicioTransaccion As String = "SI"
        Dim _FinTransaccion As String = "NO"
        Dim _TransaccionDB
        Dim Ok As Boolean = False
        Dim listaDocumento As New List(Of TMS.Documento_Class)
        Dim configCompania As New ConfiguracionCompania_Class

        ' Start flag "SI" lets this call open the transaction that every following line joins.
        DocumentoSalida1.CreaDocumentoSalida(Bodega, Compania, TipoSalida, IDDestinoSalida, TipoBackorderID, IDDocumentoSalida, _InicioTransaccion, _FinTransaccion, _TransaccionDB, Nothing, Nothing, Nothing, ClienteDestino)
        If DocumentoSalida1.Err = False Then
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"

            For i = 0 To j - 1
                'Verificar que este checkeada
                If CType(DGDatos.Items(i).Cells(DGDatos.Columns.Count - 3).Controls(1), CheckBox).Checked Then
                    IDContenedor = DGDatos.Items(i).Cells(0).Text
                    ' IDDetalleSalida is carried across containers, so line numbers stay unique
                    ' within the document.
                    Ok = RecorreProducto(IDDocumentoSalida, _IDEstadoCalidad, IDContenedor, _InicioTransaccion, _FinTransaccion, _TransaccionDB, IDDetalleSalida)
                    If Ok = True Then
                        _InicioTransaccion = "NO"
                        _FinTransaccion = "NO"
                    Else
                        Ok = False
                        Exit For
                    End If
                End If
            Next

            ' Ok becomes True only after at least one checked row is processed successfully; with
            ' no checked row the transaction is rolled back.
            If Ok = True Then
                Ok = Procesa(_TransaccionDB)
                If Ok Then
                    Ok = PorCrearEmbarque(IDDocumentoSalida, _IDTipoEmbarque, _AsignaExistencias, _ArmadoEmbaque, _LiberacionEmbarque, IDEmbarque)
                    If Ok Then
                        configCompania.IDCompania = Session("Cia")
                        configCompania.SeleccionaProceso()
                        If Not configCompania.Err AndAlso configCompania.VinculadoTMS = "SI" Then
                            Ok = ExportaDocumentoSalida(IDDocumentoSalida, listaDocumento)
                            ' The TMS shipment is created only after the export succeeded, and an
                            ' answer other than "1" counts as failure.
                            If Ok AndAlso CreaEmbarque(listaDocumento, IDDocumentoSalida) <> "1" Then
                                Ok = False
                            End If
                        End If
                    End If
                    ' The buttons are disabled after AplicaFiltro because refreshGrid re-enables
                    ' them. Reversing the order would leave them active for a second submit.
                    AplicaFiltro()
                    cmdGeneraSalida.Disabled = True
                    cmdGeneraSalida1.Disabled = True
                    If Ok = True Then
                        DisplayMsg(Me, "Documento de Salida de Pallet/Contenedor", "Exito en la liberacion del embarque: " & IDEmbarque, False)

                    Else
                        DisplayMsg(Me, "Documento de Salida de Pallet/Contenedor", "Exito en la generación del documento de salida: " & IDDocumentoSalida, False)

                    End If
                End If
            Else
                Rollback(_TransaccionDB)
            End If
        Else
            DisplayError(Me, DocumentoSalida1.ErrorStr, False)
        End If

        DocumentoSalida1 = Nothing

    End Sub
    ''' <summary>
    ''' Partial-load version: checked rows are grouped by Cells(2), and each run of equal values
    ''' gets its own outbound document in the same transaction. For example, checked rows with
    ''' values A, A, B give one document with two containers and a second with one. The comparison
    ''' is with the grid row directly above, checked or not.
    ''' </summary>
    Private Sub CreaDocumentoSalida(ByVal _IDEstadoCalidad As String, ByVal _IDTipoEmbarque As Integer, ByVal _AsignaExistencias As String, ByVal _ArmadoEmbaque As String, ByVal _LiberacionEmbarque As String, ByVal _CargaParcial As String)
        Dim DocumentoSalida1 As New Salida_Class(Salida_Class.TipoConstructor.DocumentoSalida)
        Dim j As Long = DGDatos.Items.Count
        Dim i As Long = 0
        Dim Bodega As Long = txtIDBodega.Text.Trim
        Dim Compania As Long = CLng(Session("Cia"))
        Dim TipoSalida As Integer = txtIDTipoSalida.Text
        Dim IDDestinoSalida As String = txtIDDestinoSalida.Text.Trim
        Dim ClienteDestino As String = txtClienteDestinoID.Text.Trim
        Dim TipoBackorderID As Integer = txtIDTipoBackorder.Text
        Dim IDDocumentoSalida As String = txtIDDocumentoSalida.Text.Trim
        Dim IDDetalleSalida As Long = 1
        Dim IDContenedor As String = Nothing
        Dim IDEmbarque As String = Nothing
        Dim _InicioTransaccion As String = "SI"
        Dim _FinTransaccion As String = "NO"
        Dim _TransaccionDB
        Dim Ok As Boolean = False
        Dim String1 As String = Nothing
        Dim String2 As String = Nothing
        Dim PrimeraFila As Long = 0
        Dim ListaDocumentosSalida As New List(Of String)
        Dim listaDocumento As New List(Of TMS.Documento_Class)
        Dim configCompania As New ConfiguracionCompania_Class

        '--------------------------------------------Inicio Documentos Parciales----------------------
        String1 = DGDatos.Items(0).Cells(2).Text
        For i = 0 To j - 1
            If CType(DGDatos.Items(i).Cells(DGDatos.Columns.Count - 3).Controls(1), CheckBox).Checked Then
                String1 = DGDatos.Items(i).Cells(2).Text
                ' PrimeraFila marks the row already covered by the first header, so the main loop
                ' doesn't start a new document for it.
                PrimeraFila = i
                Exit For
            End If
        Next

        ' The first header takes Cells(2) of the first checked grid row.
        DocumentoSalida1.CreaDocumentoSalidas(Bodega, Compania, TipoSalida, IDDestinoSalida, TipoBackorderID, IDDocumentoSalida, _InicioTransaccion, _FinTransaccion, _TransaccionDB, String1, Nothing, Nothing, Nothing, ClienteDestino)
        ListaDocumentosSalida.Add(IDDocumentoSalida)
        '--------------------------------------------Fin Documentos----------------------------------
        If DocumentoSalida1.Err = False Then
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            For i = 0 To j - 1


                If CType(DGDatos.Items(i).Cells(DGDatos.Columns.Count - 3).Controls(1), CheckBox).Checked Then

                    If i <> PrimeraFila Then
                        String1 = DGDatos.Items(i).Cells(2).Text
                        String2 = DGDatos.Items(i - 1).Cells(2).Text

                        If String1 <> String2 Then
                            ' A fresh object is used for each extra header. IDDocumentoSalida is
                            ' cleared and then passed into CreaDocumentoSalidas, and the list
                            ' stores the value the call leaves in it.
                            DocumentoSalida1 = New Salida_Class(Salida_Class.TipoConstructor.DocumentoSalida)
                            IDDocumentoSalida = Nothing
                            ' Start flag "NO" makes the extra header join the transaction that the
                            ' first header opened.
                            DocumentoSalida1.CreaDocumentoSalidas(Bodega, Compania, TipoSalida, IDDestinoSalida, TipoBackorderID, IDDocumentoSalida, "NO", _FinTransaccion, _TransaccionDB, String1, Nothing, Nothing, Nothing, ClienteDestino)
                            ListaDocumentosSalida.Add(IDDocumentoSalida)
                            ' Line numbering restarts at 1 for each new document.
                            IDDetalleSalida = 1

                        End If
                    End If
                    IDContenedor = DGDatos.Items(i).Cells(0).Text
                    Ok = RecorreProducto(IDDocumentoSalida, _IDEstadoCalidad, IDContenedor, _InicioTransaccion, _FinTransaccion, _TransaccionDB, IDDetalleSalida)

                    If Ok = True Then
                        _InicioTransaccion = "NO"
                        _FinTransaccion = "NO"

                    Else
                        Ok = False
                        Exit For
                    End If
                End If
            Next

            If Ok = True Then
                Ok = Procesa(_TransaccionDB)
                If Ok Then
                    ' All documents created above go through stock assignment and share one
                    ' shipment.
                    Ok = PorCrearEmbarque(ListaDocumentosSalida, _IDTipoEmbarque, _AsignaExistencias, _ArmadoEmbaque, _LiberacionEmbarque, IDEmbarque, "SI")

                    If Ok Then
                        configCompania.IDCompania = Session("Cia")
                        configCompania.SeleccionaProceso()

                        If Not configCompania.Err AndAlso configCompania.VinculadoTMS = "SI" Then
                            ' Every document created in the loop is exported to TMS, stopping
                            ' at the first failure.
                            For Each IDDocumentoTMS As String In ListaDocumentosSalida
                                Ok = ExportaDocumentoSalida(IDDocumentoTMS, listaDocumento)
                                If Ok AndAlso CreaEmbarque(listaDocumento, IDDocumentoTMS) <> "1" Then
                                    Ok = False
                                End If
                                If Not Ok Then Exit For
                            Next
                        End If
                    End If
                    AplicaFiltro()
                    cmdGeneraSalida.Disabled = True
                    cmdGeneraSalida1.Disabled = True
                    If Ok = True Then
                        DisplayMsg(Me, "Documento de Salida de Pallet/Contenedor", "Exito en la liberacion del embarque: " & IDEmbarque, False)

                    Else
                        ' On failure the message names only the last document created in the loop.
                        DisplayMsg(Me, "Documento de Salida de Pallet/Contenedor", "Exito en la generación del documento de salida: " & IDDocumentoSalida, False)

                    End If
                End If
            Else
                Rollback(_TransaccionDB)
            End If
        Else
            DisplayError(Me, DocumentoSalida1.ErrorStr, False)
        End If

        DocumentoSalida1 = Nothing

    End Sub
    ''' <summary>
    ''' Validates every pallet of a container by checking its lot against the outbound lines, and
    ''' stops at the first pallet already used. A container with no pallets shows an error and
    ''' returns False.
    ''' </summary>
    Private Function ValidaConjuntos(ByVal _IDContenedor As String) As Boolean
        Dim Agrupador As New Conjunto_Class
        Dim DS As DataSet
        Dim DT As DataTable
        Dim c As Integer = 0
        Dim ok As Boolean = False

        Agrupador.IDContenedor = _IDContenedor
        DS = Agrupador.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPalletsXContenedor)
        If Agrupador.Err = False Then
            DT = DS.Tables(c)

            If DT.Rows.Count > 0 Then

                For Each dr As DataRow In DT.Rows
                    Agrupador.IDConjunto = DT.Rows(c)("IDConjunto")
                    Agrupador.LoteInterno = DT.Rows(c)("LoteInterno")
                    ok = ValidaDetalleSalida(Agrupador.IDConjunto, _IDContenedor, Agrupador.LoteInterno)

                    If ok = False Then
                        Exit For
                    Else
                        c = c + 1
                    End If
                Next

            Else
                DisplayError(Me, "No existen conjuntos con el contenedor asociado " & _IDContenedor, False)
            End If
        Else
            DisplayError(Me, Agrupador.ErrorStr, False)
        End If
        Agrupador = Nothing
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
        Return ok
    End Function
    ''' <summary>
    ''' Returns True only when the container key exists. A zero count returns False without a
    ''' message; a query error shows its message.
    ''' </summary>
    Private Function ValidaContenedor(ByVal _IDContenedor As String)
        Dim Contenedor1 As New Contenedor_Class
        Dim c As Double
        Dim ok As Boolean = False

        Contenedor1.IDContenedor = _IDContenedor
        c = Contenedor1.CuentaPorCondicion(Contenedor_Class.OpcionCuenta.CuentaPorLlave)

        If Contenedor1.Err = False Then

            If c > 0 Then
                ok = True
            Else
                ok = False
            End If

        Else
            DisplayError(Me, Contenedor1.ErrorStr, False)
        End If
        Contenedor1 = Nothing

        Return ok
    End Function
    ''' <summary>
    ''' A lot is valid only when no outbound line carries it yet. When one does, the error names the
    ''' first document found, and the message leaves out the container when the pallet ID equals it.
    ''' </summary>
    Private Function ValidaDetalleSalida(ByVal _IDConjunto As String, ByVal _IDContenedor As String, ByVal _Lote As String) As Boolean
        Dim DetalleSalida1 As New DetalleSalida_Class
        Dim DS As DataSet
        Dim DT As DataTable
        Dim c As Double
        Dim i As Integer = 0
        Dim ok As Boolean = False

        DetalleSalida1.Lote = _Lote

        c = DetalleSalida1.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorLote)
        If DetalleSalida1.Err = False Then
            'c es 0, no existe el lote en la tabla de DetalleSalida, por lo tanto es valido
            'c es nbo cero, existe el lote en la tabla de detallesalida, por lo tanto no es valido
            If c > 0 Then
                ok = False
                DS = DetalleSalida1.SeleccionaBuscaGeneral()
                If DetalleSalida1.Err = False Then
                    DT = DS.Tables(i)
                    If DT.Rows.Count > 0 Then

                        ' Only the first row is read; its IDDocumentoSalida goes into the message.
                        For Each dr As DataRow In DT.Rows
                            DetalleSalida1.IDDocumentoSalida = DT.Rows(i)("IDDocumentoSalida")
                            Exit For
                        Next
                        If _IDConjunto = _IDContenedor Then
                            DisplayError(Me, "El pallet " & _IDConjunto & " ya esta asociado al documento de salida " & DetalleSalida1.IDDocumentoSalida, False)
                        Else
                            DisplayError(Me, "El pallet " & _IDConjunto & " del contenedor " & _IDContenedor & " ya esta asociado al documento de salida " & DetalleSalida1.IDDocumentoSalida, False)

                        End If
                    Else
                        DisplayError(Me, "No existen detalles de salida con el lote " & _Lote, False)
                    End If
                Else
                    DisplayError(Me, DetalleSalida1.ErrorStr, False)
                End If
            Else
                'si c es cero, no existe ese lote en docs salida.
                ok = True
            End If
        Else
            DisplayError(Me, DetalleSalida1.ErrorStr, False)
        End If
        DetalleSalida1 = Nothing
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        Return ok

    End Function


    ''' <summary>
    ''' For TMS-linked companies, a destination client is required because the export sends it.
    ''' Unlinked companies always pass.
    ''' </summary>
    Private Function ValidaDatosTMS() As Boolean
        Dim ValidaTMS As New ConfiguracionCompania_Class
        Dim Ok As Boolean = False

        ValidaTMS.IDCompania = Session("Cia")
        ValidaTMS.SeleccionaProceso()
        If ValidaTMS.VinculadoTMS = "SI" Then
            If txtClienteDestinoID.Text = Nothing Then
                DisplayError(Me, "Falta Informacion CLienteDestino", False)
            Else
                Ok = True
            End If
        Else
            Ok = True
        End If

        Return Ok
    End Function

    ''' <summary>
    ''' Treats the ID first as a pallet (CuentaPallet count) and checks its lot. If no pallet has
    ''' that key, it treats the ID as a container, which must exist, and then validates each of its
    ''' pallets. A missing container returns False without a message.
    ''' </summary>
    Private Function ValidaConjunto(ByVal _IDContenedor As String) As Boolean
        Dim Agrupador As New Conjunto_Class
        Dim c As Double
        Dim Ok As Boolean = False

        Agrupador.IDConjunto = _IDContenedor
        c = Agrupador.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorLlave, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Agrupador.Err = False Then
            If c > 0 Then
                ' Loading the pallet by key fills IDConjunto and LoteInterno, which the lot check
                ' below uses.
                Agrupador.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                If Agrupador.Err = False Then
                    Ok = ValidaDetalleSalida(Agrupador.IDConjunto, _IDContenedor, Agrupador.LoteInterno)
                Else
                    DisplayError(Me, Agrupador.ErrorStr, False)
                End If
            Else
                If ValidaContenedor(_IDContenedor) Then
                    Ok = ValidaConjuntos(_IDContenedor)
                End If
            End If
        Else
            DisplayError(Me, Agrupador.ErrorStr, False)
        End If
        Agrupador = Nothing

        Return Ok
    End Function
    ''' <summary>
    ''' A blank document ID passes; a typed ID passes only when no document with that key exists
    ''' yet.
    ''' </summary>
    Private Function ValidaDocumentoSalida() As Boolean
        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim c As Double
        Dim Ok As Boolean = False

        If txtIDDocumentoSalida.Text.Trim <> Nothing Then
            DocumentoSalida.IDDocumentoSalida = txtIDDocumentoSalida.Text.Trim
            c = DocumentoSalida.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.PorLlave)
            If DocumentoSalida.Err = False Then
                If c = 0 Then
                    Ok = True
                Else
                    DisplayError(Me, "El documento de salida ya existe en el sistema", False)
                End If
            Else
                DisplayError(Me, DocumentoSalida.ErrorStr, False)
            End If
        Else
            Ok = True
        End If
        DocumentoSalida = Nothing

        Return Ok
    End Function
    ''' <summary>
    ''' Generation needs both automatic document creation and outbound distribution set to "SI" for
    ''' the outbound type. Each missing setting has its own message.
    ''' </summary>
    Private Function ValidaConfiguracionSurtido(ByVal _CreaDocumentoAutomatico As String, ByVal _DistribucionSalida As String) As Boolean
        Dim Ok As Boolean = False

        If _CreaDocumentoAutomatico = "SI" Then
            If _DistribucionSalida = "SI" Then
                Ok = True
            Else
                DisplayError(Me, "El tipo de salida no acepta crear un documento de salida sin distribucion de salida", False)
            End If
        Else
            DisplayError(Me, "El tipo de salida no acepta crear un documento de salida apartir de un pallet/contenedor", False)
        End If

        Return Ok
    End Function
    ''' <summary>
    ''' Loads the surtido configuration for the warehouse, company and outbound type, and returns
    ''' its settings through the ByRef parameters. The click handler uses them to decide quality
    ''' state, shipment type and which shipment steps run.
    ''' </summary>
    Private Function ConfiguracionSurtido(ByRef _IDEstadoCalidad As String, ByRef _IDTipoEmbarque As Integer, ByRef _CreaDocumentoAutomatico As String, ByRef _AsignaExistencias As String, ByRef _ArmadoEmbaque As String, ByRef _LiberacionEmbarque As String, ByRef _DistribucionSalida As String) As Boolean
        Dim ConfiguracionSurtido1 As New ConfiguracionSurtido_Class
        Dim Bodega As Long = txtIDBodega.Text.Trim
        Dim Compania As Long = CLng(Session("Cia"))
        Dim TipoSalida As Integer = txtIDTipoSalida.Text
        Dim Ok As Boolean = False

        ConfiguracionSurtido1.IDBodega = Bodega
        ConfiguracionSurtido1.IDCompania = Compania
        ConfiguracionSurtido1.IDTipoSalida = TipoSalida
        ConfiguracionSurtido1.SeleccionaProceso()
        If ConfiguracionSurtido1.Err Then
            DisplayError(Me, ConfiguracionSurtido1.ErrorStr, False)
        Else
            _IDEstadoCalidad = ConfiguracionSurtido1.IDEstadoCalidad
            _CreaDocumentoAutomatico = ConfiguracionSurtido1.CreaDocumentoAutomatico
            _IDTipoEmbarque = ConfiguracionSurtido1.IDTipoEmbarque
            _AsignaExistencias = ConfiguracionSurtido1.AsignaExistencias
            _ArmadoEmbaque = ConfiguracionSurtido1.ArmadoEmbarque
            _LiberacionEmbarque = ConfiguracionSurtido1.LiberacionEmbarque
            _DistribucionSalida = ConfiguracionSurtido1.DistribucionSalida
            Ok = True
        End If
        ConfiguracionSurtido1 = Nothing

        Return Ok
    End Function
    Private Sub InicializaForma()

        ' The default sort must keep the "<column> <direction>" form that refreshGrid splits.
        lblSort.Text = "IDContenedor ASC"

        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        ' The back-order type box is filled with the numeric value 1 and its description.
        txtIDTipoBackorder.Text = TipoBackOrder.PedidosCompletos
        txtNombreTipoBackorder.Text = EntidadC_Class.readIndex(txtIDTipoBackorder.Text, EntidadC_Class.Entidad.TipoBackOrder)

        Dim config As New ConfiguracionCompania_Class
        config.IDCompania = Session("Cia")
        config.SeleccionaProceso()
        ' The last grid column is shown only for companies linked to TMS.
        If config.VinculadoTMS = "SI" Then
            Me.DGDatos.Columns(Me.DGDatos.Columns.Count - 1).Visible = True
        Else
            Me.DGDatos.Columns(Me.DGDatos.Columns.Count - 1).Visible = False
        End If
    End Sub
    ''' <summary>
    ''' On postback the security cookie is removed before the check. A user failing Valida for the
    ''' current role is redirected to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then Seguridad.EliminaCookie(Page)
        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 20) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        Seguridad = Nothing
    End Sub

#End Region

#Region "Eventos"
    ''' <summary>
    ''' Permissions are checked on every request; the form is initialized only on the first load.
    ''' The pallet and container boxes then get lengths set for the company.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            InicializaForma()

            LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            LongitudTextConjunto(Session("Cia"), txtIDContenedor)
        End If

    End Sub
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        OrdenaGrid(e.SortExpression)
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' Items.Count here is the number of data rows bound so far; for example, 12 rows
                ' give a footer of "Registros:" and "12".
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        AplicaFiltro()
    End Sub
    ''' <summary>
    ''' Both generate buttons run this chain, and each failed check stops it: configuration,
    ''' configuration rules, document ID, TMS data. Then each checked row must match the outbound
    ''' destination and pass ValidaConjunto. Only then is a document created, through the partial
    ''' path or the single one.
    ''' </summary>
    Private Sub cmdGeneraSalida_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGeneraSalida.ServerClick, cmdGeneraSalida1.ServerClick
        Dim j As Long = DGDatos.Items.Count
        Dim i As Long
        Dim IDEstadoCalidad As String
        Dim TipoEmbarque As Integer
        Dim CreaDocumentoAutomatico As String
        Dim UsaAsignaExistencias As String
        Dim UsoArmadoEmbarque As String
        Dim UsoLiberacionEmbarque As String
        Dim DistribucionSalida As String
        Dim Criterio As String = txtIDDestinoSalida.Text.Trim
        Dim IDcontenedor As String
        Dim cellContent As String
        Dim ConDocuSal As Boolean = False
        Dim Datoseleccionado As Boolean = False

        Datoseleccionado = Me.ConfiguracionSurtido(IDEstadoCalidad, TipoEmbarque, CreaDocumentoAutomatico, UsaAsignaExistencias, UsoArmadoEmbarque, UsoLiberacionEmbarque, DistribucionSalida)
        If Not Datoseleccionado Then Exit Sub

        Datoseleccionado = ValidaConfiguracionSurtido(CreaDocumentoAutomatico, DistribucionSalida)
        If Not Datoseleccionado Then Exit Sub

        Datoseleccionado = ValidaDocumentoSalida()
        If Not Datoseleccionado Then Exit Sub

        Datoseleccionado = ValidaDatosTMS()
        If Not Datoseleccionado Then Exit Sub


        ' Reset so that only the row checks below decide whether generation goes ahead.
        Datoseleccionado = False
        For i = 0 To j - 1
            If CType(DGDatos.Items(i).Cells(DGDatos.Columns.Count - 3).Controls(1), CheckBox).Checked Then
                ConDocuSal = True
                IDcontenedor = DGDatos.Items(i).Cells(0).Text
                cellContent = DGDatos.Items(i).Cells(DGDatos.Columns.Count - 4).Text

                ' A row with no destination text, or with the "&nbsp;" a DataGrid renders for an
                ' empty value, skips the destination check and is only validated as a pallet or
                ' container.
                If cellContent <> Nothing Then

                    If cellContent <> "&nbsp;" Then

                        ' For example, with outbound destination "D01", a row for "D01" is
                        ' validated and a row for "D02" stops the loop with an error.
                        If Criterio = cellContent Then
                            Datoseleccionado = ValidaConjunto(IDcontenedor)
                        Else
                            Datoseleccionado = False
                            DisplayError(Me, "El pallet/contenedor " & IDcontenedor & " pertenece al destino " & cellContent & " que es diferente al destino del documento de salida a crear que es " & Criterio, False)
                            Exit For
                        End If
                    Else
                        Datoseleccionado = ValidaConjunto(IDcontenedor)
                    End If
                Else
                    Datoseleccionado = ValidaConjunto(IDcontenedor)
                End If
                If Not Datoseleccionado Then Exit For
            End If
        Next

        ' ConDocuSal is set only when at least one row is checked.
        If ConDocuSal Then
            If Datoseleccionado Then
                ' The partial path runs only when the warehouse allows partial load and no
                ' document ID was typed. And evaluates both sides, so the configuration is always
                ' queried.
                If ValidaCargaParcial() And txtIDDocumentoSalida.Text = Nothing Then
                    CreaDocumentoSalida(IDEstadoCalidad, TipoEmbarque, UsaAsignaExistencias, UsoArmadoEmbarque, UsoLiberacionEmbarque, "SI")
                Else
                    CreaDocumentoSalida(IDEstadoCalidad, TipoEmbarque, UsaAsignaExistencias, UsoArmadoEmbarque, UsoLiberacionEmbarque)
                End If
            End If
        Else
            DisplayMsg(Me, "Documento de Salida de Pallet/Contenedor", "Seleccionar al menos un pallet/contenedor", False)
        End If

    End Sub


    ''' <summary>
    ''' Reads CargaParcial for the warehouse and company and returns True only for "SI". Any
    ''' exception, including a non-numeric warehouse in CLng, gives False.
    ''' </summary>
    Private Function ValidaCargaParcial()
        Dim cargaTomaParcial As Boolean = False

        Dim db As New DBNew_Class
        Try

            Dim sqlvalcarga As String = "Select CargaParcial from ConfiguracionBodegaCompania where IDBodega=" & CLng(txtIDBodega.Text)
            sqlvalcarga = sqlvalcarga & " and IDCompania=" & CLng(Session("Cia"))
            Dim valcarga As String = db.ObtienePrimerDato(sqlvalcarga)

            If valcarga = "SI" Then
                cargaTomaParcial = True
            End If

        Catch ex As Exception
            cargaTomaParcial = False
        End Try


        Return cargaTomaParcial

    End Function

#End Region
End Class
