' Drives a web page that builds one shipment detail. One grid lists outbound documents not yet on
' a shipment, and a second lists those already attached to this detail; the user attaches checked
' documents or detaches one by row. The shipment, detail, warehouse and shipment type come from
' the query string on first load and are kept in page text boxes, which every later step reads
' back. Each attach or detach runs in one database transaction: every helper records its outcome
' in _Err and _ErrorStr, callers check that after each step, and Procesa commits or rolls back.
' After a successful change, refreshGrid requeries both grids and, for shipments with a unit,
' recomputes the weight and volume totals that the next change saves.
Option Explicit On
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.DataGrid
Imports System.Web.UI.HtmlControls.HtmlInputCheckBox

''' <summary>
''' Helpers read their keys from page controls (txtEmbarque, txtDetalleEmbarque, txtBodegaID,
''' txtIDTipoEmbarque) and from Session("Cia"), so InicializaForma must have filled those controls
''' before any grid, attach or detach code runs.
''' </summary>
Public Class sld_ArmaEmbarqueDet
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Only calls the empty InitializeComponent; all real setup happens in Page_Load.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Error state shared by the steps of one request. Each step sets or clears it, callers check
    ''' it right after the step, and Procesa reads it to choose between commit and rollback.
    ''' </summary>
    Private _Err As Boolean
    ''' <summary>
    ''' Message that goes with _Err. It is set to Nothing whenever a step succeeds, and it is the
    ''' text DisplayError shows after a failed Procesa.
    ''' </summary>
    Private _ErrorStr As String

    ' -----------------------------------------------------------------
    Private Sub Procesa(ByVal TransaccionDB As Object)


        ' Ends the transaction the caller opened. With no earlier error it commits; if the commit
        ' fails, its message is kept and a rollback is tried, and a failing rollback replaces the
        ' message with its own. With an earlier error it only rolls back, keeping the earlier
        ' message unless the rollback itself fails. Callers read _Err afterwards to choose between
        ' refreshGrid and DisplayError.
        If _Err = False Then

            ' TransaccionDB is typed Object, so commit, rollback, Err, ErrorStr and cmd are bound
            ' late at run time, and a misspelled member fails only when the line executes.
            TransaccionDB.commit()
            If TransaccionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = TransaccionDB.ErrorStr
                TransaccionDB.rollback()
                If TransaccionDB.Err = True Then
                    _Err = True
                    _ErrorStr = TransaccionDB.ErrorStr
                End If
            End If
        Else    ' Traer mensaje de error de transacciones anteriores
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = True
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End If

    End Sub
    ' -----------------------------------------------------------------
    Private Sub filtra(ByRef _DocumentoSalida As DocumentoSalida_Class)

        Dim condicion As String

        ' For strings, VB treats empty text as equal to Nothing, so a blank search box applies no
        ' filter. The text is trimmed before use, so "  D100 " filters on "D100".
        If txtBusqueda.Text <> Nothing Then

            ' The branch is chosen by the visible item text, which must match the strings
            ' LlenaCombo adds.
            condicion = ddlBusqueda.SelectedItem.Text()

            Select Case condicion
                Case "Docto. Refer."
                    _DocumentoSalida.DocumentoReferencia = txtBusqueda.Text.Trim

                Case "Docto. Salida"
                    _DocumentoSalida.IDDocumentoSalida = txtBusqueda.Text.Trim

                ' Tipo Salida, Zona and Ruta need numeric text; other text is not applied as a
                ' filter.
                Case "Tipo Salida"
                    If IsNumeric(txtBusqueda.Text.Trim) Then _DocumentoSalida.IDTipoSalida = CInt(txtBusqueda.Text.Trim)

                Case "Destino"
                    _DocumentoSalida.IDDestino = txtBusqueda.Text.Trim

                Case "Zona"
                    If IsNumeric(txtBusqueda.Text.Trim) Then _DocumentoSalida.IDZona = CLng(txtBusqueda.Text.Trim)

                Case "Ruta"
                    If IsNumeric(txtBusqueda.Text.Trim) Then _DocumentoSalida.IDRuta = CLng(txtBusqueda.Text.Trim)

                Case Else
                    ' A selection outside the known texts clears the search box instead of
                    ' filtering.
                    txtBusqueda.Text = Nothing
            End Select
        End If

    End Sub
    ' -----------------------------------------------------------------
    Private Sub refreshGrid()

        Dim ds As DataSet
        Dim _DocumentoSalida As New DocumentoSalida_Class
        Dim dr As DataRow
        Dim Peso As Double = 0, Volumen As Double = 0

        ' This first sort field is overwritten after filtra by the field parsed from lblSort1.
        _DocumentoSalida.CampoOrdena = "IDDocumentoSalida"
        _DocumentoSalida.IDCompania = CLng(Session("Cia"))
        _DocumentoSalida.IDBodega = CLng(txtBodegaID.Text)
        _DocumentoSalida.IDEmbarque = txtEmbarque.Text.Trim
        _DocumentoSalida.IDDetalleEmbarque = CLng(txtDetalleEmbarque.Text)

        filtra(_DocumentoSalida)

        ' lblSort1 must hold "field direction" with a space, such as "IDDocumentoSalida ASC",
        ' which yields "IDDocumentoSalida". With no space, InStr returns 0 and Mid gets a length
        ' of -1.
        _DocumentoSalida.CampoOrdena = Mid(lblSort1.Text, 1, InStr(lblSort1.Text, " ") - 1)
        ' "DESC" does not contain the letters "ASC", so this test separates the two directions;
        ' "Peso DESC" gives DESC.
        _DocumentoSalida.TipoOrdena = CStr(IIf(InStr(lblSort1.Text, "ASC") > 0, "ASC", "DESC"))

        ' The priority filter is applied only when the text is numeric.
        If IsNumeric(txtIDPrioridad.Text) Then
            ' Text such as "3" becomes priority 3. Empty text is not numeric, so the priority is
            ' left unset.
            _DocumentoSalida.IDPrioridad = CInt(CLng(txtIDPrioridad.Text))
        End If

        _DocumentoSalida.ArmaEmbarqueAutomatico = "NO"
        ' Fills the first grid with documents waiting for a shipment. This is the only query that
        ' uses the search filter, the priority and the "NO" automatic-build flag.
        ds = _DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.PorEmbarcar)

        If _DocumentoSalida.Err = True Then
            Common_Class.DisplayError(Me, _DocumentoSalida.ErrorStr, False)
        Else
            DGDocumentos.DataSource = ds
            ' If rows were removed, CurrentPageIndex can point past the last page and DataBind
            ' throws. The grid then goes back to the first page and binds again.
            Try
                DGDocumentos.DataBind()
            Catch ex As Exception
                DGDocumentos.CurrentPageIndex = 0
                DGDocumentos.DataBind()
            End Try
        End If

        ' A new object is used for the documents already on this detail, so the search, priority
        ' and automatic-build settings of the first query do not carry over. Its sort comes from
        ' lblSort2.
        _DocumentoSalida = New DocumentoSalida_Class
        _DocumentoSalida.IDCompania = CLng(Session("Cia"))
        _DocumentoSalida.IDBodega = CLng(txtBodegaID.Text)
        _DocumentoSalida.IDEmbarque = txtEmbarque.Text.Trim
        _DocumentoSalida.IDDetalleEmbarque = CLng(txtDetalleEmbarque.Text)
        _DocumentoSalida.CampoOrdena = Mid(lblSort2.Text, 1, InStr(lblSort2.Text, " ") - 1)
        _DocumentoSalida.TipoOrdena = CStr(IIf(InStr(lblSort2.Text, "ASC") > 0, "ASC", "DESC"))
        ds = _DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.EnEmbarque)

        If _DocumentoSalida.Err = True Then
            Common_Class.DisplayError(Me, _DocumentoSalida.ErrorStr, False)
        Else
            ' Null weights or volumes count as nothing. For example, rows of 12.5, null and 7.5
            ' give a total of 20.
            If CInt(txtIDTipoEmbarque.Text) = TipoEmbarque.ConUnidad Then
                ' ds.Tables(0) holds every row the EnEmbarque query returned, so the totals cover
                ' the whole detail and not only the rows shown on the current grid page.
                For Each dr In ds.Tables(0).Rows
                    If IsDBNull(dr.Item("Peso")) = False Then
                        ' The column value is an Object, so the addition is resolved late at run
                        ' time.
                        Peso = Peso + dr.Item("Peso")
                    End If
                    If IsDBNull(dr.Item("Volumen")) = False Then
                        Volumen = Volumen + dr.Item("Volumen")
                    End If
                Next
            End If
            DGDocumentosEmb.DataSource = ds
            Try
                DGDocumentosEmb.DataBind()
            Catch ex As Exception
                DGDocumentosEmb.CurrentPageIndex = 0
                DGDocumentosEmb.DataBind()
            Finally
                ' Because this runs in Finally, the totals are written even when the second
                ' DataBind also throws, before that exception leaves the method.
                If CInt(txtIDTipoEmbarque.Text) = TipoEmbarque.ConUnidad Then
                    txtVolumenEmb.Text = CStr(Volumen)
                    ' txtPeso and txtVolumen are the values ModificaDetalleEmbarque saves and
                    ' DesasociaEmbarque subtracts from, so this refresh keeps them in step with
                    ' the documents on the detail.
                    txtVolumen.Text = CStr(Volumen)
                    txtPesoEmb.Text = CStr(Peso)
                    txtPeso.Text = CStr(Peso)
                End If
            End Try
        End If

        _DocumentoSalida = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub
    ' -----------------------------------------------------------------
    Private Sub ordenaGrid(ByVal _gridNumer As Long, ByVal _Sort As String)

        Dim orderField As String

        ' Sorting on the field already in the label flips its direction, and any other field
        ' starts ascending. For example, with lblSort1 at "Peso ASC", sorting Peso gives "Peso
        ' DESC", sorting it again gives "Peso ASC", and sorting Volumen gives "Volumen ASC". The
        ' match is by substring, so a sort expression contained in the stored field name also
        ' counts as the same field.
        If _gridNumer = 1 Then
            If InStr(lblSort1.Text, _Sort) > 0 Then
                If InStr(lblSort1.Text, " ASC") > 0 Then
                    orderField = _Sort & " DESC"
                Else
                    orderField = _Sort & " ASC"
                End If
            Else
                orderField = _Sort & " ASC"
            End If
            lblSort1.Text = orderField
        Else
            If InStr(lblSort2.Text, _Sort) > 0 Then
                If InStr(lblSort2.Text, " ASC") > 0 Then
                    orderField = _Sort & " DESC"
                Else
                    orderField = _Sort & " ASC"
                End If
            Else
                orderField = _Sort & " ASC"
            End If
            lblSort2.Text = orderField
        End If

        ' Both grids are requeried, not just the one that was sorted.
        refreshGrid()

    End Sub
    '-------------------------------------------------------------------------------------/
    Public Function IncorporaEmbarque(ByVal _IDDocumentoSalida As String, ByVal TransaccionDB As Object) As Boolean
        ' Links one document to this shipment detail inside the caller's transaction and copies
        ' the outcome into _Err and _ErrorStr. cmdAgrega stops its loop at the first False.
        Dim DocumentoSalida As New DocumentoSalida_Class

        ' Hands the caller's command to the data class, tying this step to the same TransaccionDB
        ' that Procesa later ends.
        DocumentoSalida.Comando = TransaccionDB.cmd
        DocumentoSalida.IDCompania = CLng(Session("Cia"))
        DocumentoSalida.IDBodega = CLng(txtBodegaID.Text)
        DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida
        DocumentoSalida.AsignaEmbarque(txtEmbarque.Text, CLng(txtDetalleEmbarque.Text), TransaccionDB)
        If DocumentoSalida.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            Return True
        Else
            _Err = DocumentoSalida.Err
            _ErrorStr = DocumentoSalida.ErrorStr
            Return False
        End If

    End Function
    ' ----------------------------------------------------------------------------
    ' Busca si el detalle de embarque tiene registros en Detalle_Salida
    ' ----------------------------------------------------------------------------
    Private Function CuentaDetalleSalida(ByVal TransaccionDB As Object) As Long
        Dim DetalleSalida As New DetalleSalida_Class

        DetalleSalida.Comando = TransaccionDB.cmd
        DetalleSalida.IDEmbarque = txtEmbarque.Text.Trim
        DetalleSalida.IDDetalleEmbarque = CInt(CLng(txtDetalleEmbarque.Text))
        ' The count is returned even when it failed, so callers must check _Err before using it.
        CuentaDetalleSalida = CLng(DetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorDetalleEmbarque))

        ' On success both error fields are cleared, so an earlier failure is no longer visible to
        ' the caller.
        If DetalleSalida.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = True
            _ErrorStr = DetalleSalida.ErrorStr
        End If

        DetalleSalida = Nothing

    End Function
    ' ----------------------------------------------------------------------------
    ' Busca si el detalle de embarque existe en Detalle_Salida
    ' y asigna el estado del detalle de embarque
    ' ----------------------------------------------------------------------------
    Private Sub RevisaDetalleSalida(ByVal _DetalleEmbarque As DetalleEmbarque_Class, ByVal TransaccionDB As Object)

        Dim sw As Long 'Cantidad de registros

        ' A count above 0 sets Programado, and a count of 0, such as after the last document is
        ' detached, sets Creado. If the count fails, _Err stays True and nothing is saved.
        sw = CuentaDetalleSalida(TransaccionDB)
        If _Err = False Then
            If sw > 0 Then
                _DetalleEmbarque.IDEstadoEmbarque = CInt(EstadoEmbarque.Programado)
            Else
                _DetalleEmbarque.IDEstadoEmbarque = CInt(EstadoEmbarque.Creado)
            End If
            ' This Modifica is the only save of the DetalleEmbarque object. It also stores the
            ' transport, weight, volume and cleared dock that ModificaDetalleEmbarque set before
            ' calling here.
            _DetalleEmbarque.Modifica()
            If _DetalleEmbarque.Err Then
                _Err = _DetalleEmbarque.Err
                _ErrorStr = _DetalleEmbarque.ErrorStr
                Exit Sub
            Else
                _Err = False
                _ErrorStr = Nothing
            End If
        End If

    End Sub
    ' ----------------------------------------------------------------------------
    Private Function Anden(ByVal _IDAnden As Integer, ByVal TransaccionDB As Object) As Boolean

        ' Frees a dock: loads it by warehouse and dock ID, sets it to Libre and saves it in the
        ' caller's transaction. Returns True only when both the load and the save succeed. On
        ' failure the function keeps its default False and copies the error into _Err.
        Dim oAnden As New Anden_Class
        oAnden.Comando = TransaccionDB.cmd
        oAnden.IDBodega = CInt(CLng(txtBodegaID.Text))
        oAnden.IDAnden = _IDAnden
        oAnden.SeleccionaProceso()
        If oAnden.Err = False Then
            oAnden.IDEstadoAnden = CInt(EstadoAnden.Libre)
            oAnden.Modifica()
            If oAnden.Err = False Then
                Anden = True
            Else
                _Err = oAnden.Err
                _ErrorStr = oAnden.ErrorStr
            End If
        Else
            _Err = oAnden.Err
            _ErrorStr = oAnden.ErrorStr
        End If

        oAnden = Nothing

    End Function
    ' ----------------------------------------------------------------------------
    Private Sub RevisaProgramacion(ByVal _DetalleEmbarque As DetalleEmbarque_Class, ByVal TransaccionDB As Object)

        ' Removing the programming is delegated to LiberacionEmbarque_Class with the detail and
        ' the transaction. Success clears _Err, and failure copies the message.
        Dim LiberacionEmbarque As New LiberacionEmbarque_Class

        LiberacionEmbarque.EliminaProgramacion(_DetalleEmbarque, TransaccionDB)
        If LiberacionEmbarque.Err = True Then
            _Err = LiberacionEmbarque.Err
            _ErrorStr = LiberacionEmbarque.ErrorStr
        Else
            _Err = False
            _ErrorStr = Nothing
        End If
        LiberacionEmbarque = Nothing

    End Sub
    ' ----------------------------------------------------------------------------
    Private Sub ModificaDetalleEmbarque(ByVal TransaccionDB As Object)

        ' Reloads the detail inside the transaction, undoes the release of a Liberado detail, and
        ' takes transport, weight and volume from the page. RevisaDetalleSalida then sets the
        ' state and saves. Both attach and detach end with this call.
        Dim DetalleEmbarque As New DetalleEmbarque_Class
        DetalleEmbarque.Comando = TransaccionDB.cmd
        DetalleEmbarque.IDEmbarque = txtEmbarque.Text.Trim
        DetalleEmbarque.IDDetalleEmbarque = CLng(txtDetalleEmbarque.Text)
        DetalleEmbarque.SeleccionaProceso()

        If DetalleEmbarque.Err = False Then
            ' Only a Liberado detail has its programming removed and its dock freed; in every
            ' other state those steps are skipped.
            If DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.Liberado Then
                RevisaProgramacion(DetalleEmbarque, TransaccionDB)
                ' The dock and warehouse are cleared on the record only when the dock was actually
                ' freed.
                If DetalleEmbarque.IDAnden <> Nothing Then
                    If Anden(DetalleEmbarque.IDAnden, TransaccionDB) = True Then
                        DetalleEmbarque.IDBodega = Nothing
                        DetalleEmbarque.IDAnden = Nothing
                    End If
                End If
            Else
                ' Clearing _Err here means only the steps from this point on decide whether the
                ' detail is saved.
                _Err = False
                _ErrorStr = Nothing
            End If
            If _Err = False Then
                ' Without a unit, CLng(Nothing) and CDbl(Nothing) store 0 for transport, weight
                ' and volume.
                If CInt(txtIDTipoEmbarque.Text) = TipoEmbarque.SinUnidad Then
                    DetalleEmbarque.IDTipoTransporte = CLng(Nothing)
                    DetalleEmbarque.Peso = CDbl(Nothing)
                    DetalleEmbarque.Volumen = CDbl(Nothing)
                Else

                    ' These page values are the totals refreshGrid wrote, possibly just reduced by
                    ' DesasociaEmbarque.
                    DetalleEmbarque.IDTipoTransporte = CInt(SSi(txtIDTipoTransporte.Text, Nothing, txtIDTipoTransporte.Text))
                    DetalleEmbarque.Peso = SSi(txtPeso.Text, Nothing, txtPeso.Text)
                    DetalleEmbarque.Volumen = SSi(txtVolumen.Text, Nothing, txtVolumen.Text)
                End If

                RevisaDetalleSalida(DetalleEmbarque, TransaccionDB)
            End If
        Else
            _Err = True
            _ErrorStr = DetalleEmbarque.ErrorStr
        End If
        DetalleEmbarque = Nothing

    End Sub
    ' ----------------------------------------------------------------------------
    ' Revisa si esta activo el parametro para incorporar 
    ' las cantidades fisica y embarcada en el documento de salida
    ' ----------------------------------------------------------------------------
    Private Function ConfiguracionCompania(ByRef AsignaExistencias As Boolean) As Boolean

        ' If the company settings cannot be read, the error is shown and False is returned.
        ' Otherwise returns True and sets AsignaExistencias to True only for the exact text "SI";
        ' any other value gives False.
        Dim Configuracion As New ConfiguracionCompania_Class
        Dim IDCompania As Long = CLng(Session("Cia"))

        Configuracion.IDCompania = IDCompania
        Configuracion.SeleccionaProceso()
        If Configuracion.Err = True Then
            Common_Class.DisplayError(Me, Configuracion.ErrorStr, False)
            Return False
        Else
            ConfiguracionCompania = True

            If Configuracion.AsignaExistencias = "SI" Then
                AsignaExistencias = True
            Else
                AsignaExistencias = False
            End If

        End If

        Configuracion = Nothing

    End Function
    ' ========================================================================================
    ' 1) Elimina relacion con embarque
    ' 2) decremente peso volumen
    ' ========================================================================================
    Private Sub DesasociaEmbarque(ByVal _IDDocumentoSalida As String, ByVal _Peso As Double, ByVal _Volumen As Double, ByRef TransaccionDB As Object)

        ' Unlinks one document from this detail inside the transaction. Only if that succeeds are
        ' the totals reduced and the detail saved through ModificaDetalleEmbarque, so a failed
        ' unlink leaves txtPeso and txtVolumen untouched.
        Dim DetalleSalida As New DetalleSalida_Class
        DetalleSalida.Comando = TransaccionDB.cmd
        DetalleSalida.IDCompania = CLng(Session("Cia"))
        DetalleSalida.IDEmbarque = txtEmbarque.Text.Trim
        DetalleSalida.IDDetalleEmbarque = CInt(CLng(txtDetalleEmbarque.Text))
        DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
        DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.DesAsignaEmbarqueDocto)

        If DetalleSalida.Err = False Then
            If CInt(txtIDTipoEmbarque.Text) = TipoEmbarque.ConUnidad Then
                ' Subtracts the removed document from the running totals before
                ' ModificaDetalleEmbarque saves them. For example, 120.5 - 20.5 leaves 100 to be
                ' saved.
                txtPeso.Text = CStr(CDbl(txtPeso.Text) - _Peso)
                txtVolumen.Text = CStr(CDbl(txtVolumen.Text) - _Volumen)
            End If
            ' For a shipment without a unit the detail is still saved, and ModificaDetalleEmbarque
            ' stores 0 for weight and volume.
            ModificaDetalleEmbarque(TransaccionDB) ' Modifica el peso y el volumen
        Else
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
        End If

        DetalleSalida = Nothing

    End Sub
    ' ========================================================================================
    ' Desasigna las cantidades fisica y embarcada 
    ' de las existencias de acuerdo al documento
    '
    ' Se incrementa la existencia fisica y se decrementa la existencia embarcada
    ' ========================================================================================
    Private Sub DesasignaExistencias(ByVal _IDDocumentoSalida As String, ByRef TransaccionDB As Object)

        ' Passes only the document ID and the transaction. The outcome is copied into _Err and
        ' _ErrorStr for EliminaDocumentoSalida to check.
        Dim AsignaExistencia As New AsignaExistencia_Class

        AsignaExistencia.IDDocumentoSalida = _IDDocumentoSalida
        AsignaExistencia.DesAsignaDocumento(TransaccionDB)
        If AsignaExistencia.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = AsignaExistencia.Err
            _ErrorStr = AsignaExistencia.ErrorStr
        End If

        AsignaExistencia = Nothing

    End Sub
    ' ========================================================================================
    '     1. Desasigna las existencias
    '     2. Elimina el detalle de salida
    '     3. Elimina Documento de salida
    ' ========================================================================================
    Private Sub EliminaDocumentoSalida(ByVal _IDDocumentoSalida As String, ByRef TransaccionDB As Object)

        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim DetalleSalida As New DetalleSalida_Class

        ' Each step runs only when the one before it left _Err False, so a failure stops the chain
        ' and Procesa then rolls back the work this transaction has already done.
        DesasignaExistencias(_IDDocumentoSalida, TransaccionDB)

        If _Err = False Then

            DetalleSalida.Comando = TransaccionDB.cmd
            DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
            DetalleSalida.Elimina(DetalleSalida_Class.TipoEliminacion.PorDocumentoSalida)

            If DetalleSalida.Err = False Then

                DocumentoSalida.Comando = TransaccionDB.cmd
                DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida
                DocumentoSalida.Elimina()

                If DocumentoSalida.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                Else

                    _Err = DocumentoSalida.Err
                    _ErrorStr = DocumentoSalida.ErrorStr
                End If
            Else
                _Err = DetalleSalida.Err
                _ErrorStr = DetalleSalida.ErrorStr
            End If
        End If

        DetalleSalida = Nothing
        DocumentoSalida = Nothing

    End Sub
    ' ============================================================================
    ' Revisa la distribucion de salida lpn o total
    ' ============================================================================
    Private Sub RevisaTipoSalida(ByVal _IDTipoSalida As Integer, ByRef _DistribucionSalida As String)

        ' Reads the picking configuration for this warehouse, company and output type. On success
        ' DistribucionSalida receives its flag. On failure the ByRef value is left as it was and
        ' _Err is set; success never clears _Err.
        Dim ConfiguracionSurtido As New ConfiguracionSurtido_Class

        ConfiguracionSurtido.IDBodega = CLng(txtBodegaID.Text)
        ConfiguracionSurtido.IDCompania = CLng(Session("Cia"))
        ConfiguracionSurtido.IDTipoSalida = _IDTipoSalida
        ConfiguracionSurtido.SeleccionaProceso()

        If ConfiguracionSurtido.Err = False Then
            _DistribucionSalida = ConfiguracionSurtido.DistribucionSalida
        Else
            _Err = ConfiguracionSurtido.Err
            _ErrorStr = ConfiguracionSurtido.ErrorStr
        End If

        ConfiguracionSurtido = Nothing

    End Sub
    ' ============================================================================
    ' Datos del documento de salida
    ' ============================================================================
    Private Sub DatosDocumentoSalida(ByVal _IDDocumentoSalida As String, ByRef _IDTipoSalida As Integer)

        Dim DocumentoSalida As New DocumentoSalida_Class

        ' Loads the document by ID only to get its output type for RevisaTipoSalida. Like
        ' RevisaTipoSalida, it sets _Err on failure but never clears it.
        DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida
        DocumentoSalida.SeleccionaProceso()

        If DocumentoSalida.Err = False Then
            _IDTipoSalida = DocumentoSalida.IDTipoSalida
        Else
            _Err = DocumentoSalida.Err
            _ErrorStr = DocumentoSalida.ErrorStr
        End If

        DocumentoSalida = Nothing

    End Sub
    ' ========================================================================================
    ' 1. Desasigna embarque
    ' 
    '    Si la distribucion de salida del tipo de salida esta activa
    '    entonces se elimina el documento de salida
    '
    ' 2. Decrementa el peso y el volumen del detalle de embarque
    ' 3. Modifica Detalle_Embarque
    ' ========================================================================================
    Private Sub DesincorporaEmbarque(ByVal _IDDocumentoSalida As String, ByVal _Peso As Double, ByVal _Volumen As Double)

        Dim TransaccionDB As Object
        Dim IDTipoSalida As Integer
        Dim DistribucionSalida As String

        ' One transaction covers the whole detach, whichever branch runs.
        TransaccionDB = TipoTransaccionDB("strConnSQL")

        ' _Err starts False on each request because a new page object handles it, so these lookups
        ' proceed unless they themselves fail.
        DatosDocumentoSalida(_IDDocumentoSalida, IDTipoSalida)
        If _Err = False Then
            RevisaTipoSalida(IDTipoSalida, DistribucionSalida)
            If _Err = False Then
                ' With "SI", the document is unlinked and then deleted along with its stock
                ' assignment and detail lines. Any other value only unlinks it.
                If DistribucionSalida = "SI" Then
                    DesasociaEmbarque(_IDDocumentoSalida, _Peso, _Volumen, TransaccionDB)
                    If _Err = False Then
                        EliminaDocumentoSalida(_IDDocumentoSalida, TransaccionDB)
                        If _Err = False Then
                            ' The message is queued before the commit, so it can appear together
                            ' with a commit error.
                            Common_Class.DisplayMsg(Me, "Armado de embarque", _
                            "Se elimino el documento de salida: " & _IDDocumentoSalida, False)
                        End If
                    End If
                Else
                    DesasociaEmbarque(_IDDocumentoSalida, _Peso, _Volumen, TransaccionDB)
                End If
            End If
        End If

        ' Procesa runs whichever step stopped the chain, so the transaction is always committed or
        ' rolled back.
        Procesa(TransaccionDB)

        If _Err = False Then
            refreshGrid()
        Else
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If

        TransaccionDB = Nothing

    End Sub

    ' -----------------------------------------------------------------
    Private Sub ValidaTipoEmbarque()
        ' Without a unit, the weight, volume and transport fields are hidden; shipments with a
        ' unit keep the layout as designed.
        If CInt(txtIDTipoEmbarque.Text) = TipoEmbarque.SinUnidad Then
            lblDelEmbarque.Visible = False
            lblPeso.Visible = False
            ' Labels are hidden, but the text boxes are passed to CambioTamano with 1, 1 instead,
            ' so they stay on the page.
            Common_Class.CambioTamano(txtPeso, 1, 1)
            lblVolumen.Visible = False
            Common_Class.CambioTamano(txtVolumen, 1, 1)
            lblTipoTransporte.Visible = False
            Common_Class.CambioTamano(txtIDTipoTransporte, 1, 1)
            Common_Class.CambioTamano(txtNombreTipoTransporte, 1, 1)
            lblPesoTT.Visible = False
            Common_Class.CambioTamano(txtPesoTT, 1, 1)
            lblVolumenTT.Visible = False
            Common_Class.CambioTamano(txtVolumenTT, 1, 1)
        End If
    End Sub
    ' -----------------------------------------------------------------
    ' Revisa en que unidad se genera el tipo de cubicacion 
    ' metros o pies cubicos
    ' -----------------------------------------------------------------
    Private Sub TipoCubicacion()

        Dim ConfiguracionCompania As New ConfiguracionCompania_Class

        ConfiguracionCompania.IDCompania = CLng(Session("Cia"))
        ConfiguracionCompania.SeleccionaProceso()

        If ConfiguracionCompania.Err = True Then
            Common_Class.DisplayError(Me, ConfiguracionCompania.ErrorStr, False)
        Else
            ' The company's cubing unit setting is copied into txtIDTipoCubicacion. On a read
            ' error the box keeps its previous text and the error is shown.
            txtIDTipoCubicacion.Text = CStr(ConfiguracionCompania.IDTipoCubicacionEmbarque)
        End If

        ConfiguracionCompania = Nothing

    End Sub
    ' -----------------------------------------------------------------
    Private Sub LlenaCombo()

        ' These texts are matched literally by filtra.
        ddlBusqueda.Items.Clear()

        ddlBusqueda.Items.Add("Docto. Refer.")
        ddlBusqueda.Items.Add("Docto. Salida")
        ddlBusqueda.Items.Add("Tipo Salida")
        ddlBusqueda.Items.Add("Destino")
        ddlBusqueda.Items.Add("Zona")
        ddlBusqueda.Items.Add("Ruta")

    End Sub
    ' -------------------------------------------------------------------------/
    Private Sub InicializaForma()

        ' Runs only on the first request. Later postbacks read these controls back instead of the
        ' query string.
        txtRefresh.Text = Nothing

        ' refreshGrid parses these labels, so they need their "field direction" form before the
        ' first query.
        lblSort1.Text = "IDDocumentoSalida ASC"
        lblSort2.Text = "IDDocumentoSalida ASC"

        ' The query string must carry numeric BodegaID, DetalleEmbarqueID and TipoEmbarqueID, or
        ' the CLng and CInt conversions throw.
        txtEmbarque.Text = Page.Request.QueryString.Get("EmbarqueID")
        txtDetalleEmbarque.Text = Page.Request.QueryString.Get("DetalleEmbarqueID")

        txtBodegaID.Text = Page.Request.QueryString.Get("BodegaID")
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtBodegaID.Text))

        ' The round trip through CInt normalises the text, so "02" is stored as "2" for later
        ' comparisons with TipoEmbarque.
        txtIDTipoEmbarque.Text = CStr(CInt(Page.Request.QueryString.Get("TipoEmbarqueID")))
        txtNombreTipoEmbarque.Text = EntidadC_Class.readIndex(CInt(txtIDTipoEmbarque.Text), EntidadC_Class.Entidad.TipoEmbarque)

        ' An "SI" here is not acted on during this first load; Page_Load uses it at the next
        ' postback and then clears it.
        txtRefresh.Text = Page.Request.QueryString.Get("Actualiza")
        LlenaCombo()
        TipoCubicacion()
        ' ValidaTipoEmbarque reads txtIDTipoEmbarque, so it must run after that box is filled.
        ValidaTipoEmbarque()
    End Sub
    ' -------------------------------------------------------------------------
    Private Function ValidaDetalleEmbarque() As Boolean

        Dim DetalleEmbarque As New DetalleEmbarque_Class
        ' Sw stays False when the count fails, so a read error is treated like a detail that
        ' cannot be edited, and Page_Load redirects.
        Dim Sw As Object = False

        ' Keys are read directly from the query string because InicializaForma has not run yet.
        DetalleEmbarque.IDEmbarque = Trim(Page.Request.QueryString.Get("EmbarqueID"))
        DetalleEmbarque.IDDetalleEmbarque = CLng(Page.Request.QueryString.Get("DetalleEmbarqueID"))
        DetalleEmbarque.IDUsuario = User.Identity.Name

        Dim Cuenta As Long = CLng(DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaAntesDeSurtir))
        If DetalleEmbarque.Err = False Then
            If Cuenta > 0 Then
                Sw = True
            Else
                Sw = False
            End If
        Else
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
        End If

        DetalleEmbarque = Nothing
        Return CBool(Sw)

    End Function
    ' -----------------------------------------------------------------
    ' Permisos de acceso
    ' -----------------------------------------------------------------
    Private Sub ValidaPermisos()

        Dim Seguridad As New Seguridad_Class
        ' On postbacks EliminaCookie is called before the access check.
        If Me.Page.IsPostBack = True Then
            Seguridad.EliminaCookie(Me.Page)
        End If
        If Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), _
                    Seguridad_Class.Modulo.Salidas, _
                    Seguridad_Class.SubMenu.Salidas, _
                    Seguridad_Class.Form.Salidas_sld_ArmaEmbarque, _
                    Seguridad_Class.Acceso.FULL) = False Then
            ' Response.Redirect ends the response by default, so nothing after it in this request
            ' runs when access is denied.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        Seguridad = Nothing

    End Sub
    ' -----------------------------------------------------------------
    ' Evento Load del Web Form
    ' -----------------------------------------------------------------
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        ' Runs on every request, including postbacks. Without FULL access the user is redirected.
        ValidaPermisos()

        If Not Page.IsPostBack Then

            ' The detail may be edited only when ValidaDetalleEmbarque finds a count above 0. In
            ' that case the page is initialised and both grids are filled.
            If ValidaDetalleEmbarque() = True Then
                lblUsuario.Text = User.Identity.Name
                InicializaForma()
                refreshGrid()
            Else
                Common_Class.DisplayMsg(Me, "Detalle Embarque", "No se puede modificar el detalle de embarque porque esta surtiendose", False)

                ' The redirect returns to the detail list page with the shipment, warehouse and
                ' type from this request's query string.
                Response.Redirect("/LORSANIX/Salidas/sld_DetalleEmbarque.aspx" & _
                            "?EmbarqueID=" & Trim(Page.Request.QueryString.Get("EmbarqueID")) & _
                            "&BodegaID=" & CLng(Page.Request.QueryString.Get("BodegaID")) & _
                            "&TipoEmbarqueID=" & CInt(Page.Request.QueryString.Get("TipoEmbarqueID")))
            End If
        Else
            ' "SI" requests a single refresh; clearing the flag first keeps it from repeating on
            ' later postbacks.
            If txtRefresh.Text = "SI" Then
                txtRefresh.Text = Nothing
                refreshGrid()
            End If
        End If

    End Sub
    ' -----------------------------------------------------------------
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        ' Applies the current search text and priority by requerying both grids.
        refreshGrid()

    End Sub
    ' -----------------------------------------------------------------
    Private Sub DGDocumentos_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDocumentos.SortCommand

        ' Grid 1 is DGDocumentos and uses lblSort1; DGDocumentosEmb passes 2 and uses lblSort2.
        ordenaGrid(1, CStr(e.SortExpression))

    End Sub
    '-------------------------------------------------------------------------------------/
    Private Sub DGDocumentos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDocumentos.ItemDataBound

        ' The footer is bound after the item rows, so Items.Count already holds the rows of this
        ' page when it is read.
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' Items holds only the rows bound on the current page, so with paging this is not
                ' the total.
                e.Item.Cells(1).Text = DGDocumentos.Items.Count.ToString


        End Select

    End Sub
    '-------------------------------------------------------------------------------------/
    Private Sub DGDocumentosEmb_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDocumentosEmb.SortCommand

        ordenaGrid(2, CStr(e.SortExpression))

    End Sub
    '-------------------------------------------------------------------------------------/
    Private Sub DGDocumentosEmb_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDocumentosEmb.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' This grid puts the label one column further right than DGDocumentos, in cells 1
                ' and 2.
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDocumentosEmb.Items.Count.ToString

        End Select

    End Sub
    '-------------------------------------------------------------------------------------/
    Private Sub DGDocumentosEmb_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DGDocumentosEmb.DeleteCommand

        Dim NumeroDocumentoSalida As String = e.Item.Cells(0).Text
        ' Weight and volume are read from the last two columns, and non-numeric cell text counts
        ' as 0. Cell 0 must hold the document ID.
        Dim Peso As Double = CDbl(IIf(IsNumeric(e.Item.Cells(DGDocumentosEmb.Columns.Count - 2).Text), e.Item.Cells(DGDocumentosEmb.Columns.Count - 2).Text, 0))
        Dim Volumen As Double = CDbl(IIf(IsNumeric(e.Item.Cells(DGDocumentosEmb.Columns.Count - 1).Text), e.Item.Cells(DGDocumentosEmb.Columns.Count - 1).Text, 0))

        ' The detach, commit and refresh all run in DesincorporaEmbarque with this row's values.
        ' For example, weight and volume cells of "20.5" and "n/a" pass 20.5 and 0.
        DesincorporaEmbarque(NumeroDocumentoSalida, Peso, Volumen)

    End Sub
    '-------------------------------------------------------------------------------------/
    Private Sub cmdAgrega_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAgrega.ServerClick

        ' Only the rows on the current grid page are scanned, since Items holds just those.
        Dim Registros As Long = DGDocumentos.Items.Count
        Dim i As Long, NumeroDocumentoSalida As String
        Dim HayFlag As Boolean = False, Sw As Boolean = True
        ' All attaches and the final detail save share this one transaction.
        Dim TransaccionDB As Object = TipoTransaccionDB("strConnSQL")

        For i = 0 To Registros - 1
            ' The checkbox must be the second control in the last column.
            If CType(CType(DGDocumentos.Items(CInt(i)).Cells(DGDocumentos.Columns.Count - 1), System.Web.UI.WebControls.TableCell).Controls(1), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked = True Then
                HayFlag = True
                NumeroDocumentoSalida = DGDocumentos.Items(CInt(i)).Cells(0).Text
                ' The loop stops at the first failed attach, leaving Sw False. The detail is then
                ' not saved, and Procesa rolls back the attaches already made.
                If IncorporaEmbarque(NumeroDocumentoSalida, TransaccionDB) = True Then
                    Sw = True
                Else
                    Sw = False
                    Exit For
                End If
            End If
        Next

        ' With nothing checked, no attach or save is attempted and Procesa is not called.
        If HayFlag = True Then
            If Sw = True Then
                ModificaDetalleEmbarque(TransaccionDB)
            End If
            Procesa(TransaccionDB)
            If _Err = False Then
                refreshGrid()
            Else
                Common_Class.DisplayError(Me, _ErrorStr, False)
            End If
        Else
            Common_Class.DisplayMsg(Me, "Armado de embarque", _
            "Seleccionar al menos un documento de salida", False)
        End If

        TransaccionDB = Nothing
        ' Select-all is reset after every add, so the next page starts unchecked.
        chkTodos.Checked = False

    End Sub

    '-------------------------------------------------------------------------------------/
    Protected Sub chkTodos_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTodos.CheckedChanged

        SeleccionaChkBoxGrid(DGDocumentos, chkTodos)

    End Sub
    ' =============================================================================================================
#Region " Enumeraciones "

    ''' <summary>
    ''' These numbers are compared with state and type IDs read through the data classes and the
    ''' query string, so they must match those values.
    ''' </summary>
    Private Enum EstadoAnden
        ''' <summary>
        ''' Anden writes Libre when it frees the dock of a released detail.
        ''' </summary>
        Libre = 1
        Ocupado = 2
    End Enum

    Private Enum EstadoEmbarque
        ''' <summary>
        ''' RevisaDetalleSalida chooses Programado or Creado from the detail-line count. Liberado
        ''' makes ModificaDetalleEmbarque remove the programming and free the dock.
        ''' </summary>
        Creado = 1
        Programado = 2
        Liberado = 3
    End Enum

    Private Enum TipoEmbarque
        ''' <summary>
        ''' ConUnidad turns on the weight and volume totals and saves the page values; SinUnidad
        ''' hides those fields and saves 0 for them.
        ''' </summary>
        ConUnidad = 1
        SinUnidad = 2
    End Enum

#End Region
    ' =============================================================================================================
End Class
