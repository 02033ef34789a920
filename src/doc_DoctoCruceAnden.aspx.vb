' Web Forms page that lists container rows for a warehouse and company and turns the rows the user
' ticks into one outbound document tied to a shipment detail. Filter values and sort state live in
' page text boxes and lblSort, which AplicaFiltro and refreshGrid read on every rebind. Generating
' runs in a fixed order: read the outbound configuration, check the document ID is free, check
' each ticked row's destination and whether its pallets' lots already sit on an outbound line,
' then build header, lines, optional stock assignment and shipment link in one transaction
' committed by Procesa. A step that sets an Err flag or returns False stops the chain and reports
' the problem; once the header has created the transaction, that failure rolls it back.
Imports System.Web.UI.WebControls

Public Class doc_DoctoCruceAnden
    Inherits System.Web.UI.Page

#Region "Codigo generado por el Diseñador de Web Forms "
    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar ni mover.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs on every request before Page_Load and only forwards to the designer hook, which is
    ''' empty here.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Each enum carries only the numeric codes this page needs; the value, not the member name, is
    ''' what reaches the data classes.
    ''' </summary>
    Private Enum EstadoSurtido
        PorSurtir = 1
    End Enum

    Private Enum EstadoCarga
        PorCargar = 1
    End Enum

    Private Enum EstadoEmpaque
        SinEmpacar = 1
    End Enum

    ''' <summary>
    ''' Programado (2) is the state written to the shipment detail once the outbound document is
    ''' linked to it.
    ''' </summary>
    Private Enum EstadoEmbarque
        Creado = 1
        Programado = 2
    End Enum

    Private Enum EstadoAsignacion
        PorAsignar = 1
    End Enum

    Private Enum Procedencia
        CapturadoPorElUsuario = 2
    End Enum

    ''' <summary>
    ''' PedidosCompletos (1) is the backorder type preset by InicializaForma and sent with the
    ''' document header.
    ''' </summary>
    Private Enum TipoBackOrder
        PedidosCompletos = 1
    End Enum

    ''' <summary>
    ''' Rebuilds the grid from the current filter boxes and lblSort; warehouse and company must
    ''' already hold numeric text, because CLng throws on an empty or non-numeric value.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Conjunto As New Conjunto_Class

        Conjunto.IDBodega = CLng(txtIDBodega.Text.Trim())
        Conjunto.IDCompania = CLng(txtIDCompania.Text.Trim())

        ' In Visual Basic a string compared with Nothing is compared with the empty string, so
        ' each optional filter is applied only when its box is non-empty.
        If (txtIDConjunto.Text <> Nothing) Then
            Conjunto.IDConjunto = txtIDConjunto.Text.Trim()
        End If

        If (txtIDProducto.Text <> Nothing) Then
            Conjunto.IDProducto = Trim(txtIDProducto.Text)
        End If

        If (txtIDContenedor.Text <> Nothing) Then
            Conjunto.IDContenedor = txtIDContenedor.Text.Trim
        End If

        If (txtIDUbicacion.Text <> Nothing) Then
            Conjunto.IDUbicacion = CLng(txtIDUbicacion.Text)
        End If

        If (txtIDOrigen.Text <> Nothing) Then
            Conjunto.IDOrigen = txtIDOrigen.Text.Trim()
        End If

        If (txtIDDestino.Text <> Nothing) Then
            Conjunto.IDDestino = txtIDDestino.Text.Trim()
        End If

        If (txtIDDocumentoIngreso.Text <> Nothing) Then
            Conjunto.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim()
        End If

        ' An empty quality filter falls back to state "A" instead of leaving the property unset.
        If (txtIDEdoCalidad.Text = Nothing) Then
            Conjunto.IDEstadoCalidad = "A"
        Else
            Conjunto.IDEstadoCalidad = txtIDEdoCalidad.Text.Trim()
        End If

        ' lblSort must hold "field direction" separated by a space; for "IDContenedor ASC" InStr
        ' finds the space at 13, so Mid takes 12 characters and yields "IDContenedor". Without a
        ' space InStr returns 0 and Mid gets a length of -1, which throws.
        Conjunto.CampoOrdena = Mid(lblSort.Text, 1, InStr(lblSort.Text, " ") - 1)
        ' Any occurrence of "ASC" in lblSort picks ascending; otherwise the direction is DESC.
        Conjunto.TipoOrdena = IIf(InStr(lblSort.Text, "ASC") > 0, "ASC", "DESC")

        ' The grid's first cell holds the container ID, and the second- and third-to-last cells
        ' hold the tick box and destination, which the generate handlers read back.
        Dim ds As DataSet = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPalletsXSinMovPendAgrupadoContenedorCruceAnden)

        If (Conjunto.Err) Then
            DisplayError(Me, Conjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' The generate button is re-enabled on each successful query, undoing the disable set
            ' after a committed document.
            Try
                cmdGeneraSalida.Disabled = False

                DGDatos.DataBind()

            Catch ex As Exception
                'Si hubiese error en el proceso
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' When the bind leaves no rows, the grid is rebound to Nothing so it shows an
                ' empty table instead of stale data.
                If DGDatos.Items.Count <= 0 Then
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        Conjunto = Nothing
        If ds IsNot Nothing Then ds.Dispose() : ds = Nothing
    End Sub

    ''' <summary>
    ''' Refreshes the display names for warehouse, destination, outbound type and outbound
    ''' destination, then reloads the grid.
    ''' </summary>
    Private Sub AplicaFiltro()
        If (txtIDBodega.Text <> Nothing) Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text.Trim()))
        Else
            txtNombreBodega.Text = Nothing
        End If

        ' A filter destination is also copied into the outbound destination, so the document
        ' created later defaults to the same destination the rows were filtered by.
        If (txtIDDestino.Text <> Nothing) Then
            txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
            txtIDDestinoSalida.Text = txtIDDestino.Text
            txtNombreDestinoSalida.Text = Destino_Class.readIndex(txtIDDestinoSalida.Text.Trim)
        Else
            txtNombreDestino.Text = Nothing
        End If

        If (txtIDTipoSalida.Text.Trim <> Nothing) Then
            txtNombreTipoSalida.Text = TipoSalida_Class.readIndex(CInt(txtIDTipoSalida.Text))
        Else
            txtNombreTipoSalida.Text = Nothing
        End If

        If (txtIDDestinoSalida.Text.Trim() <> Nothing) Then
            txtNombreDestinoSalida.Text = Destino_Class.readIndex(txtIDDestinoSalida.Text.Trim())
        Else
            txtNombreDestinoSalida.Text = Nothing
        End If

        refreshGrid()
    End Sub


    ''' <summary>
    ''' Toggles direction when the same column is clicked again and starts a new column ascending:
    ''' with lblSort "IDContenedor ASC", clicking IDContenedor gives "IDContenedor DESC", while
    ''' clicking IDProducto gives "IDProducto ASC".
    ''' </summary>
    Private Sub OrdenaGrid(ByVal _Sort As String)
        Dim strSort As String

        ' InStr matches substrings, so the toggle applies whenever _Sort appears anywhere in the
        ' stored sort text.
        If (InStr(lblSort.Text, _Sort) > 0) Then
            'Alternate between ascending and descending
            If (InStr(lblSort.Text, " ASC") > 0) Then
                strSort = _Sort + " DESC"
            Else
                strSort = _Sort + " ASC"
            End If
        Else
            'Sort ascending by default
            strSort = _Sort + " ASC"
        End If

        lblSort.Text = strSort
        AplicaFiltro()
    End Sub


    ''' <summary>
    ''' The parameter is untyped and called late-bound; any exception from the rollback is swallowed
    ''' so a failed rollback never masks the error already shown.
    ''' </summary>
    Private Sub Rollback(ByVal TransaccionDB)
        Try
            TransaccionDB.rollback()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Commits the shared transaction and decides success from the transaction's Err flag, checked
    ''' in Finally so it runs whether or not commit throws; when Err is set the error is shown and
    ''' the transaction is rolled back.
    ''' </summary>
    Private Function Procesa(ByVal TransaccionDB) As Boolean
        Dim Continua = False

        Try
            TransaccionDB.commit()
        Catch ex As Exception
            DisplayError(Me, ex.Message, False)
        Finally
            If (TransaccionDB.Err) Then
                DisplayError(Me, TransaccionDB.ErrorStr, False)
                Rollback(TransaccionDB)
            Else
                Continua = True
            End If
        End Try

        Return Continua
    End Function

    ''' <summary>
    ''' Sets the shipment detail to Programado through the transaction's command, so the change
    ''' commits or rolls back together with the outbound document.
    ''' </summary>
    Private Function ModificaDetalleEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _TransaccionDB As Object) As Boolean
        Dim DetalleEmbarque As New DetalleEmbarque_Class
        Dim Continua As Boolean = False

        DetalleEmbarque.Comando = _TransaccionDB.cmd

        DetalleEmbarque.IDEmbarque = _IDEmbarque
        DetalleEmbarque.IDDetalleEmbarque = _IDDetalleEmbarque
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.Programado
        DetalleEmbarque.Modifica(DetalleEmbarque_Class.TipoModificacion.EstadoEmbarque)

        If (DetalleEmbarque.Err) Then
            DisplayError(Me, DetalleEmbarque.ErrorStr, False)
        Else
            Continua = True
        End If

        DetalleEmbarque = Nothing

        Return Continua
    End Function

    ''' <summary>
    ''' Links the outbound document to the shipment and detail taken from the page, then marks that
    ''' detail as scheduled; the detail update runs only when the link succeeded.
    ''' </summary>
    Private Function AsignaEmbarque(ByVal _IDDocumentoSalida As String, ByRef _InicioTransaccion As String,
                                            ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim Salida As New Salida_Class(Salida_Class.TipoConstructor.AsignaEmbarque)
        Dim IDCompania As Long = CLng(txtIDCompania.Text.Trim())
        Dim IDEmbarque As String = txtEmbarque.Text.Trim()
        Dim IDDetalleEmbarque As Integer = CInt(txtDetalleEmbarque.Text)
        ' "SI" is passed as the final-document flag to Salida.AsignaEmbarque on every call from
        ' this page.
        Dim FinalDocumento As String = "SI"
        Dim Continua As Boolean = False

        Salida.AsignaEmbarque(_IDDocumentoSalida, IDCompania, IDEmbarque, IDDetalleEmbarque,
                                                    FinalDocumento, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

        If (Salida.Err) Then
            DisplayError(Me, Salida.ErrorStr, False)
        Else
            Continua = ModificaDetalleEmbarque(IDEmbarque, IDDetalleEmbarque, _TransaccionDB)
        End If

        Salida = Nothing

        Return Continua
    End Function

    ''' <summary>
    ''' Runs stock assignment only when the count of documents under the DoctosFalAsignacion
    ''' condition is above zero; a count of zero is treated as success with nothing to do.
    ''' </summary>
    Private Function AsignaExistencias(ByVal _IDDocumentoSalida As String, ByVal _InicioTransaccion As String,
                                        ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim Salida As New Salida_Class(Salida_Class.TipoConstructor.AsignaExistencias)
        Dim IDBodega As Long = txtIDBodega.Text
        Dim IDCompania As Long = txtIDCompania.Text
        Dim Cuenta As Double
        Dim Continua As Boolean = False

        ' The count runs on the transaction's command so it sees the header and lines inserted
        ' earlier in the same uncommitted transaction.
        DocumentoSalida.Comando = _TransaccionDB.cmd

        DocumentoSalida.IDBodega = IDBodega
        DocumentoSalida.IDCompania = IDCompania
        DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida
        Cuenta = DocumentoSalida.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosFalAsignacion)

        If (DocumentoSalida.Err) Then
            DisplayError(Me, DocumentoSalida.ErrorStr, False)
        Else
            If (Cuenta > 0) Then
                Salida.AsignaExistenciasDocumentoCompleto(_IDDocumentoSalida, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
                If (Salida.Err) Then
                    DisplayError(Me, Salida.ErrorStr, False)
                Else
                    Continua = True
                End If
            Else
                Continua = True
            End If
        End If

        DocumentoSalida = Nothing
        Salida = Nothing

        Return Continua
    End Function

    ''' <summary>
    ''' Reads the company's process configuration and returns through the ByRef flag whether stock
    ''' must be assigned ("SI" means yes); on error the flag is left as the caller passed it and the
    ''' function returns False.
    ''' </summary>
    Private Function ConfiguracionCompania(ByRef AsignaExistencias As Boolean) As Boolean
        Dim Configuracion As New ConfiguracionCompania_Class
        Dim IDCompania As Long = CLng(txtIDCompania.Text.Trim())
        Dim Continua As Boolean = False

        Configuracion.IDCompania = IDCompania
        Configuracion.SeleccionaProceso()

        If (Configuracion.Err) Then
            DisplayError(Me, Configuracion.ErrorStr, False)
        Else
            Continua = True

            If (Configuracion.AsignaExistencias = "SI") Then
                AsignaExistencias = True
            Else
                AsignaExistencias = False
            End If
        End If

        Configuracion = Nothing

        Return Continua

    End Function

    ''' <summary>
    ''' Adds one line to the outbound document for a product and internal lot, keyed by lot with one
    ''' identical record, using the outbound type and quality state already on the page.
    ''' </summary>
    Private Function DetalleSalida(ByVal _IDDocumentoSalida As String, ByVal _IDProducto As String, ByVal _LoteInterno As String, ByVal _Cantidad As Double,
                                   ByVal _IDDetalleSalida As Long, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String,
                                   ByRef _TransaccionDB As Object) As Boolean

        Dim Salida As New Salida_Class(Salida_Class.TipoConstructor.DetalleSalida)
        Dim IDTipoSalida As Integer = CInt(txtIDTipoSalida.Text)
        Dim IDCompania As Long = CLng(txtIDCompania.Text.Trim())
        ' txtIDEdoCalidadSalida is filled by ConfiguracionSurtido, so that check must run before
        ' any line is created.
        Dim IDEdoCalidad As String = txtIDEdoCalidadSalida.Text.Trim()
        Dim LlaveSalida As String = "LoteInterno"
        Dim RegistrosIdenticos As Integer = 1
        Dim Continua As Boolean = False

        Salida.CreaDetalleSalida(_IDDocumentoSalida, IDTipoSalida, _IDDetalleSalida, IDCompania, _IDProducto, IDEdoCalidad, _Cantidad,
                                 _InicioTransaccion, _FinTransaccion, _TransaccionDB, _LoteInterno, LlaveSalida, RegistrosIdenticos,
                                 0, 0, 0, Nothing)

        If (Salida.Err) Then
            DisplayError(Me, Salida.ErrorStr, False)
        Else
            Continua = True
        End If

        Salida = Nothing

        Return Continua
    End Function

    ''' <summary>
    ''' Creates one outbound line per row the container holds, stopping at the first failed line; an
    ''' empty container is reported and returns False.
    ''' </summary>
    Private Function RecorreProducto(ByVal _IDDocumentoSalida As String, ByVal _IDContenedor As String, ByVal _InicioTransaccion As String,
                                     ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _IDDetalleSalida As Long) As Boolean
        Dim Conjunto As New Conjunto_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim Posicion As Integer = 0
        Dim Continua As Boolean = False

        Conjunto.IDContenedor = _IDContenedor

        ds = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorContenedor)

        If (Not Conjunto.Err) Then
            dt = ds.Tables(0)
            If (dt.Rows.Count > 0) Then
                ' Rows are read by the Posicion counter, which advances in step with the loop and
                ' so addresses the same row as dr.
                For Each dr As DataRow In dt.Rows
                    Dim IDProducto As String = dt.Rows(Posicion).Item("IDProducto")
                    Dim LoteInterno As String = dt.Rows(Posicion).Item("LoteInterno")
                    Dim Cantidad As Double = dt.Rows(Posicion).Item("Cantidad")

                    Continua = DetalleSalida(_IDDocumentoSalida, IDProducto, LoteInterno, Cantidad, _IDDetalleSalida, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

                    If (Not Continua) Then Exit For

                    _IDDetalleSalida += 1
                    Posicion += 1
                Next
            Else
                DisplayError(Me, "Falta información en la entidad Conjunto para el IDContenedor " + Conjunto.IDContenedor, False)
            End If
        Else
            DisplayError(Me, Conjunto.ErrorStr, False)
        End If

        Conjunto = Nothing
        If ds IsNot Nothing Then ds.Dispose() : ds = Nothing
        If dt IsNot Nothing Then dt.Dispose() : dt = Nothing

        Return Continua
    End Function

    ''' <summary>
    ''' Creates the header with InicioTransaccion "SI", then passes TransaccionDB to every later
    ''' step so lines, assignment, shipment link and commit share one transaction.
    ''' </summary>
    Private Sub CreaDocumentoSalida()
        Dim Salida As New Salida_Class(Salida_Class.TipoConstructor.DocumentoSalida)
        Dim Registros As Long = DGDatos.Items.Count
        Dim i As Long
        Dim IDBodega As Long = CLng(txtIDBodega.Text.Trim())
        Dim IDCompania As Long = CLng(txtIDCompania.Text.Trim())
        Dim IDTipoSalida As Integer = CInt(txtIDTipoSalida.Text)
        Dim IDDestinoSalida As String = txtIDDestinoSalida.Text.Trim()
        Dim IDTipoBackorder As Integer = CInt(txtIDTipoBackorder.Text)
        Dim IDDocumentoSalida As String = txtIDDocumentoSalida.Text.Trim()
        Dim IDDetalleSalida As Long = 1
        Dim IDContenedor As String
        Dim InicioTransaccion As String = "SI"
        Dim FinTransaccion As String = "NO"
        Dim TransaccionDB As Object
        Dim Continua As Boolean = False
        Dim RequiereAsignacion As Boolean = False

        Salida.CreaDocumentoSalida(IDBodega, IDCompania, IDTipoSalida, IDDestinoSalida, IDTipoBackorder, IDDocumentoSalida,
                                   InicioTransaccion, FinTransaccion, TransaccionDB, Nothing, Nothing, Nothing, Nothing)

        ' After the header, both flags are "NO" so later steps neither open nor close the
        ' transaction; Procesa commits it at the end.
        If (Not Salida.Err) Then
            InicioTransaccion = "NO"
            FinTransaccion = "NO"

            ' Only ticked rows are processed, reading the container ID from the first cell;
            ' Continua stays False when nothing is ticked, which leads to a rollback, so the
            ' caller checks for a selection first.
            For i = 0 To Registros - 1
                ' The tick box is the second control in the second-to-last column.
                If CType(DGDatos.Items(i).Cells(DGDatos.Columns.Count - 2).Controls(1), CheckBox).Checked = True Then
                    IDContenedor = DGDatos.Items(i).Cells(0).Text

                    Continua = RecorreProducto(IDDocumentoSalida, IDContenedor, InicioTransaccion, FinTransaccion, TransaccionDB, IDDetalleSalida)

                    If (Continua) Then
                        InicioTransaccion = "NO"
                        FinTransaccion = "NO"
                    Else
                        Continua = False
                        Exit For
                    End If
                End If
            Next

            If (Continua) Then
                Continua = ConfiguracionCompania(RequiereAsignacion)

                If (Continua) Then
                    ' Stock assignment depends on the company setting; without it the chain
                    ' continues straight to the shipment link.
                    If (RequiereAsignacion) Then
                        Continua = AsignaExistencias(IDDocumentoSalida, InicioTransaccion, FinTransaccion, TransaccionDB)
                    Else
                        Continua = True
                    End If

                    If (Continua) Then
                        Continua = AsignaEmbarque(IDDocumentoSalida, InicioTransaccion, FinTransaccion, TransaccionDB)
                    End If
                End If
            End If

            If (Continua) Then
                ' Only a successful commit refreshes the grid, disables the generate button, shows
                ' the document ID and redirects to the shipment detail page with Actualiza=SI.
                Continua = Procesa(TransaccionDB)

                If (Continua) Then

                    AplicaFiltro()
                    cmdGeneraSalida.Disabled = True

                    DisplayMsg(Me, "Documento de Salida de Pallet/Contenedor", "Exito en la generación del documento de salida: " + IDDocumentoSalida, False)

                    Response.Redirect("/LORSANIX/Salidas/sld_ArmaEmbarqueDet.aspx?EmbarqueID=" + txtEmbarque.Text.Trim() +
                                      "&DetalleEmbarqueID=" + txtDetalleEmbarque.Text.Trim() +
                                      "&BodegaID=" + txtIDBodega.Text +
                                      "&TipoEmbarqueID=" + txtIDTipoEmbarque.Text +
                                      "&Actualiza=SI")
                End If
            Else
                ' Any failure after the header was created undoes the whole document.
                Rollback(TransaccionDB)
            End If
        Else
            DisplayError(Me, Salida.ErrorStr, False)
        End If

        Salida = Nothing
    End Sub

    ''' <summary>
    ''' Loads every pallet in the container and checks each lot with ValidaDetalleSalida, stopping
    ''' at the first pallet already used; no pallets means an error and False.
    ''' </summary>
    Private Function ValidaConjuntos(ByVal _IDContenedor As String) As Boolean
        Dim Conjunto As New Conjunto_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim Posicion As Integer = 0
        Dim Continua As Boolean = False

        Conjunto.IDContenedor = _IDContenedor

        ds = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPalletsXContenedor)

        If (Not Conjunto.Err) Then
            dt = ds.Tables(Posicion)
            If (dt.Rows.Count > 0) Then
                For Each dr As DataRow In dt.Rows
                    Conjunto.IDConjunto = dt.Rows(Posicion).Item("IDConjunto")
                    Conjunto.LoteInterno = dt.Rows(Posicion).Item("LoteInterno")

                    Continua = ValidaDetalleSalida(Conjunto.IDConjunto, _IDContenedor, Conjunto.LoteInterno)

                    If (Not Continua) Then Exit For

                    Posicion += 1
                Next
            Else
                DisplayError(Me, "No existen conjuntos con el contenedor asociado " + _IDContenedor, False)
            End If
        Else
            DisplayError(Me, Conjunto.ErrorStr, False)
        End If

        Conjunto = Nothing
        If ds IsNot Nothing Then ds.Dispose() : ds = Nothing
        If dt IsNot Nothing Then dt.Dispose() : dt = Nothing

        Return Continua
    End Function

    ''' <summary>
    ''' Returns True only when the count by key is above zero; a query error is shown and gives
    ''' False.
    ''' </summary>
    Private Function ValidaContenedor(ByVal _IDContenedor As String)
        Dim Contenedor As New Contenedor_Class
        Dim Cuenta As Double
        Dim Existe As Boolean = False

        Contenedor.IDContenedor = _IDContenedor
        Cuenta = Contenedor.CuentaPorCondicion(Contenedor_Class.OpcionCuenta.CuentaPorLlave)

        If (Not Contenedor.Err) Then
            If (Cuenta > 0) Then
                Existe = True
            Else
                Existe = False
            End If
        Else
            DisplayError(Me, Contenedor.ErrorStr, False)
        End If

        Contenedor = Nothing

        Return Existe
    End Function

    ''' <summary>
    ''' Succeeds only when no outbound line uses the lot; when one does, the first matching document
    ''' is loaded just to name it in the message, and the result is False.
    ''' </summary>
    Private Function ValidaDetalleSalida(ByVal _IDConjunto As String, ByVal _IDContenedor As String, ByVal _Lote As String) As Boolean
        Dim DetalleSalida As New DetalleSalida_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim Cuenta As Double
        Dim Posicion As Integer = 0
        Dim Continua As Boolean = False

        DetalleSalida.Lote = _Lote
        Cuenta = DetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorLote)

        If (Not DetalleSalida.Err) Then
            If (Cuenta > 0) Then
                Continua = False
                ds = DetalleSalida.SeleccionaBuscaGeneral()

                If (Not DetalleSalida.Err) Then
                    dt = ds.Tables(Posicion)
                    If (dt.Rows.Count > 0) Then

                        For Each dr As DataRow In dt.Rows
                            DetalleSalida.IDDocumentoSalida = dt.Rows(Posicion).Item("IDDocumentoSalida")
                            Exit For
                        Next

                        ' When the scanned ID is itself the pallet, the message omits the
                        ' container.
                        If (_IDConjunto = _IDContenedor) Then
                            DisplayError(Me, "El pallet " + _IDConjunto + " ya esta asociado al documento de salida " + DetalleSalida.IDDocumentoSalida, False)
                        Else
                            DisplayError(Me, "El pallet " + _IDConjunto + " del contenedor " + _IDContenedor + " ya esta asociado al documento de salida " + DetalleSalida.IDDocumentoSalida, False)
                        End If
                    Else
                        DisplayError(Me, "No existen detalles de salida con el lote " + _Lote, False)
                    End If
                Else
                    DisplayError(Me, DetalleSalida.ErrorStr, False)
                End If
            Else
                Continua = True
            End If
        Else
            DisplayError(Me, DetalleSalida.ErrorStr, False)
        End If

        If ds IsNot Nothing Then ds.Dispose() : ds = Nothing
        If dt IsNot Nothing Then dt.Dispose() : dt = Nothing

        DetalleSalida = Nothing

        Return Continua
    End Function

    ''' <summary>
    ''' The scanned value may be a pallet or a container: it is first looked up as a pallet key and
    ''' its own lot is checked; if no pallet matches, it must exist as a container and every pallet
    ''' inside is checked instead. An unknown container yields False.
    ''' </summary>
    Private Function ValidaConjunto(ByVal _IDContenedor As String) As Boolean
        Dim Conjunto As New Conjunto_Class
        Dim Cuenta As Double
        Dim Continua As Boolean = False

        '1.- Validar que exista un Conjunto con el IDContenedor especificado
        Conjunto.IDConjunto = _IDContenedor
        Cuenta = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorLlave, Conjunto_Class.TipoCuenta.CuentaPallet)

        If (Not Conjunto.Err) Then
            If (Cuenta > 0) Then
                Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

                If (Not Conjunto.Err) Then
                    Continua = ValidaDetalleSalida(Conjunto.IDConjunto, _IDContenedor, Conjunto.LoteInterno)
                Else
                    DisplayError(Me, Conjunto.ErrorStr, False)
                End If

            Else
                'Si no lo encuentra, realizar un paso mas

                'Validar que el contenedor exista
                If (ValidaContenedor(_IDContenedor)) Then
                    Continua = ValidaConjuntos(_IDContenedor)
                End If

            End If
        Else
            DisplayError(Me, Conjunto.ErrorStr, False)
        End If

        Conjunto = Nothing

        Return Continua
    End Function

    ''' <summary>
    ''' A blank document ID passes; a non-blank one passes only when no document with that key
    ''' exists.
    ''' </summary>
    Private Function ValidaDocumentoSalida() As Boolean
        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim Cuenta As Long
        Dim Continua As Boolean = False

        If (txtIDDocumentoSalida.Text.Trim <> Nothing) Then

            '1.- Validar que no exista el ID del documento de salida que se va a crear
            DocumentoSalida.IDDocumentoSalida = txtIDDocumentoSalida.Text.Trim()
            Cuenta = CLng(DocumentoSalida.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.PorLlave))

            If (Not DocumentoSalida.Err) Then
                If (Cuenta = 0) Then
                    Continua = True
                Else
                    DisplayError(Me, "El documento de salida ya existe en el sistema", False)
                End If
            Else
                DisplayError(Me, DocumentoSalida.ErrorStr, False)
            End If
        Else
            Continua = True
        End If

        DocumentoSalida = Nothing

        Return Continua
    End Function

    ''' <summary>
    ''' Loads the outbound configuration for warehouse, company and outbound type, copies its
    ''' quality state onto the page, and allows generation only when both automatic document
    ''' creation and outbound distribution are "SI".
    ''' </summary>
    Private Function ConfiguracionSurtido() As Boolean
        Dim Configuracion As New ConfiguracionSurtido_Class
        Dim IDBodega As Long = CLng(txtIDBodega.Text.Trim)
        Dim IDCompania As Long = CLng(txtIDCompania.Text.Trim())
        Dim IDSalida As Integer = CInt(txtIDTipoSalida.Text)
        Dim CreaDocumentoAutomatico As String
        Dim DistribucionSalida As String
        Dim Continua = False

        Configuracion.IDBodega = IDBodega
        Configuracion.IDCompania = IDCompania
        Configuracion.IDTipoSalida = IDSalida

        Configuracion.SeleccionaProceso()

        If (Configuracion.Err) Then
            DisplayError(Me, Configuracion.ErrorStr, False)
        Else
            txtIDEdoCalidadSalida.Text = Configuracion.IDEstadoCalidad

            CreaDocumentoAutomatico = Configuracion.CreaDocumentoAutomatico
            DistribucionSalida = Configuracion.DistribucionSalida

            If (CreaDocumentoAutomatico = "SI") Then
                If (DistribucionSalida = "SI") Then
                    Continua = True
                Else
                    DisplayError(Me, "El tipo de salida no acepta crear un documento de salida sin distribucion de salida", False)
                End If
            Else
                DisplayError(Me, "El tipo de salida no acepta crear un documento de salida apartir de un pallet/contenedor", False)
            End If
        End If

        Configuracion = Nothing

        Return Continua
    End Function

    ''' <summary>
    ''' Fills warehouse, company and shipment type from the shipment in txtEmbarque, so the grid
    ''' query and document header use the shipment's own values.
    ''' </summary>
    Private Sub DatosEmbarque()
        Dim Embarque As New Embarque_Class

        Embarque.IDEmbarque = txtEmbarque.Text.Trim()
        Embarque.SeleccionaProceso()

        If (Not Embarque.Err) Then
            txtIDBodega.Text = Embarque.IDBodega
            txtNombreBodega.Text = Bodega_Class.readIndex(CInt(txtIDBodega.Text))
            txtIDCompania.Text = Embarque.IDCompania
            txtNombreCompania.Text = Compania_Class.readIndex(CInt(txtIDCompania.Text))
            txtIDTipoEmbarque.Text = Embarque.IDTipoEmbarque
        Else
            DisplayError(Me, Embarque.ErrorStr, False)
        End If
    End Sub

    ''' <summary>
    ''' The page expects IDEmbarque in the query string; if it is missing, Get returns Nothing and
    ''' Trim throws.
    ''' </summary>
    Private Sub InicializaForma()
        lblSort.Text = "IDContenedor ASC"

        txtEmbarque.Text = Page.Request.QueryString.Get("IDEmbarque").Trim()
        txtDetalleEmbarque.Text = Page.Request.QueryString.Get("IDDetalleEmbarque")

        txtIDTipoBackorder.Text = TipoBackOrder.PedidosCompletos
        txtNombreTipoBackorder.Text = EntidadC_Class.readIndex(CInt(txtIDTipoBackorder.Text), EntidadC_Class.Entidad.TipoBackOrder)

        DatosEmbarque()
    End Sub


    ''' <summary>
    ''' Runs on every request; on postback it first calls EliminaCookie, then redirects to the
    ''' invalid-access page unless the user's role has read rights on this menu option.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If (Page.IsPostBack) Then
            Seguridad.EliminaCookie(Page)
        End If

        If (Not Seguridad.Valida(User.Identity.Name, Session("Rol"), Modulo.IDEnterprise, LigaEmbarque.IDMenuEmbarque,
                                LigaEmbarque.DoctoCruceAnden, Operacion.Leer)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Seguridad = Nothing
    End Sub


    ''' <summary>
    ''' Permission check always runs first; form setup and conjunto text-length limits are applied
    ''' on the first load only, since later requests keep them in view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If (Not Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name()
            InicializaForma()

            LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            LongitudTextConjunto(Session("Cia"), txtIDContenedor)
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        OrdenaGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The footer is bound after the item rows, so Items.Count at that point equals the number of
    ''' rows on the current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Shared by both generate buttons. All checks here are read-only and run before any
    ''' transaction exists, so a rejected selection leaves nothing to undo.
    ''' </summary>
    Private Sub cmdGeneraSalida_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGeneraSalida.ServerClick, cmdGeneraSalida1.ServerClick
        Dim Registros As Long = DGDatos.Items.Count
        Dim i As Long
        Dim IDContenedor As String
        Dim IDDestinoSalidaCarga = txtIDDestinoSalida.Text.Trim()
        Dim IDDestinoConjunto As String
        Dim Continua As Boolean = False
        Dim RegistroPalletContenedorSeleccionado As Boolean = False

        Continua = ConfiguracionSurtido()

        If (Continua) Then
            Continua = ValidaDocumentoSalida()

            If (Continua) Then
                ' Reset so the outcome reflects the ticked rows only, not the earlier checks.
                Continua = False
                For i = 0 To Registros - 1
                    If CType(DGDatos.Items(i).Cells(DGDatos.Columns.Count - 2).Controls(1), CheckBox).Checked = True Then
                        RegistroPalletContenedorSeleccionado = True

                        IDContenedor = DGDatos.Items(i).Cells(0).Text
                        ' The row's destination is in the third-to-last column. A DataGrid renders
                        ' an empty cell as "&nbsp;", so a blank or "&nbsp;" destination is
                        ' accepted for any outbound destination.
                        IDDestinoConjunto = CType(DGDatos.Items(i).Cells(DGDatos.Columns.Count - 3), TableCell).Text

                        If (IDDestinoConjunto <> Nothing) Then
                            If (IDDestinoConjunto <> "&nbsp;") Then
                                If (IDDestinoSalidaCarga = IDDestinoConjunto) Then
                                    Continua = ValidaConjunto(IDContenedor)
                                Else
                                    Continua = False
                                    DisplayError(Me, "El pallet/contenedor " & IDContenedor & " pertenece al destino " & IDDestinoConjunto & " que es diferente al destino del documento de salida a crear que es " & IDDestinoSalidaCarga, False)
                                    Exit For
                                End If
                            Else
                                Continua = ValidaConjunto(IDContenedor)
                            End If
                        Else
                            Continua = ValidaConjunto(IDContenedor)
                        End If

                        If (Continua = False) Then
                            Exit For
                        End If
                    End If
                Next

                ' A missing selection only shows a message; creation runs only when every ticked
                ' row passed, e.g. outbound destination "D01" with a row in "D02" stops here with
                ' the destination error.
                If (RegistroPalletContenedorSeleccionado) Then
                    If (Continua) Then
                        CreaDocumentoSalida()
                    End If
                Else
                    DisplayMsg(Me, "Documento de Salida de Pallet/Contenedor", "Seleccionar al menos un pallet/contenedor", False)
                End If
            End If
        End If
    End Sub

End Class
