' Runs the receipt-acknowledgement screen for one warehouse dock. It restores the user's last
' warehouse and dock, finds the transport reception on that dock and lists its entry documents in
' DGDatos, with sorting that toggles on each click. Both action buttons send each eligible grid
' row through ValidaVerificacion, which blocks on unverified pallets and otherwise rewrites the
' receipt states of lines and documents. The acknowledgement button then redirects to the report
' page. The dock-release button also e-mails each document's origin a bilingual notice with a PDF,
' then hands off to ExcepcionesAcuseRecibo, which frees the dock or marks it pending and exports
' the documents, or else redirects. Values travel between requests through text boxes, labels,
' ViewState and per-user stored variables, and _Err/_ErrorStr carry failures between methods
' within one request.
Imports System.Threading
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic

Public Class ent_AcuseRecibo
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set by Recepcion and read by Grid, and set by Interfaz and read by ExcepcionesAcuseRecibo,
    ''' within the same request; a new page instance starts with them empty.
    ''' </summary>
    Private _Err As Boolean, _ErrorStr As String

#Region "Enums"
    ''' <summary>
    ''' Receipt states written to documents and detail lines. PorRecibir is 1, so by implicit
    ''' numbering RecibidoParcial is 2 and Recibido is 3.
    ''' </summary>
    Public Enum EstadoIngreso
        PorRecibir = 1
        RecibidoParcial
        Recibido
    End Enum

    ''' <summary>
    ''' Task types whose pallets still block acknowledgement. ValidaVerificacion joins them into the
    ''' list string "1,13".
    ''' </summary>
    Public Enum TipoTarea
        PorVerificarConjunto = 1
        PreverificacionConjunto = 13
    End Enum
#End Region

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración de marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Exports every document of the reception in txtIDRecepcion whose reception is finished, using
    ''' the default interchange. A failure does not stop the loop. _Err is reset at the start, and
    ''' afterwards _Err and _ErrorStr describe a document that still failed after its retries;
    ''' ExcepcionesAcuseRecibo reads them right after this call.
    ''' </summary>
    Private Sub Interfaz()
        Dim o_Interfaz As New Interfaz_Class
        Dim oRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim i As Integer = 0
        _Err = False
        oRecepcionDoctoIngreso.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        Dim ds As DataSet = oRecepcionDoctoIngreso.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcionTerminadaDoctoIngreso)
        For Each dr As DataRow In ds.Tables(0).Rows
            '- Se harán un intento de exportación del documento igual a la predeterminada, en este caso la estándar
            o_Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion, dr("IDDocumentoIngreso"), txtIDRecepcion.Text.Trim)
            If o_Interfaz.Err Then
                ' Retries only while the error text looks transient. The counter i is declared
                ' outside the document loop and runs up to 4, with a 2000 ms pause before each new
                ' attempt.
                For i = i To 4
                    ' Only these three messages count as transient, matched case-insensitively.
                    ' Any other error text ends the retries for that document, and the loop goes
                    ' on to the next document.
                    If InStr(o_Interfaz.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 Or InStr(o_Interfaz.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 Or InStr(o_Interfaz.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0 Then
                        Thread.Sleep(2000)
                        o_Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion, dr("IDDocumentoIngreso"), txtIDRecepcion.Text.Trim)
                        ' A successful retry leaves Err False, so the check below records nothing
                        ' for this document.
                        If Not o_Interfaz.Err Then
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                Next
                ' Only a failure that outlasts the retries is recorded, and a later document's
                ' error overwrites an earlier one.
                If o_Interfaz.Err Then
                    _Err = True
                    _ErrorStr = o_Interfaz.ErrorStr
                End If
            End If
        Next
        o_Interfaz = Nothing
        If Not (ds Is Nothing) Then ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Frees the dock for the shown warehouse, user and dock. It returns True on success; otherwise
    ''' it shows the error and returns False. Actualizado is an Object holding a Boolean and is
    ''' converted back on return.
    ''' </summary>
    Private Function LiberacionAnden() As Boolean

        Dim oAndenPatio As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.Recepcion)
        Dim Actualizado As Object = False
        oAndenPatio.LiberaAndenSP(txtIDBodega.Text, lblUsuario.Text.Trim, txtIDAnden.Text)
        If oAndenPatio.Err Then
            Common_Class.DisplayError(Me, oAndenPatio.ErrorStr, False)
        Else
            Actualizado = True
        End If
        oAndenPatio = Nothing

        Return Actualizado
    End Function

    ''' <summary>
    ''' Marks the dock's unloading as pending release instead of freeing the dock. It follows the
    ''' same True/False and error-display contract as LiberacionAnden.
    ''' </summary>
    Private Function PendientePorLiberarAnden() As Boolean

        Dim oAndenPatio As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.Recepcion)
        Dim Actualizado As Object = False
        oAndenPatio.PendLiberarAndenDescargaPorAnden(txtIDBodega.Text, txtIDAnden.Text, lblUsuario.Text)
        If oAndenPatio.Err Then
            Common_Class.DisplayError(Me, oAndenPatio.ErrorStr, False)
        Else
            Actualizado = True
        End If
        oAndenPatio = Nothing
        Return Actualizado

    End Function

    ''' <summary>
    ''' Chooses from the last column of the first grid row: "NO" frees the dock, and any other text
    ''' marks it pending. With an empty grid it tries a direct release and falls back to the pending
    ''' mark only if that fails, so two error messages may appear.
    ''' </summary>
    Private Function VerificaAplicaModuloPatios() As Boolean

        Dim Actualizado As Object = False

        If Me.DGDatos.Items.Count > 0 Then
            If (Me.DGDatos.Items(0).Cells.Item(Me.DGDatos.Columns.Count - 1).Text = "NO") Then
                Actualizado = Me.LiberacionAnden
            Else
                Actualizado = Me.PendientePorLiberarAnden
            End If
        Else
            Actualizado = Me.LiberacionAnden()
            If (Actualizado = False) Then
                Actualizado = PendientePorLiberarAnden()
            End If
        End If

        Return Actualizado

    End Function

    ''' <summary>
    ''' When the company-warehouse configuration says the yard module does not apply, the dock is
    ''' freed directly; otherwise the grid content decides.
    ''' </summary>
    Private Function VerificaLiberacionAnden() As Boolean

        Dim Actualizado As Object
        Actualizado = False
        If Me.txtAplicaModuloPatios.Text = "NO" Then
            Actualizado = Me.LiberacionAnden
        Else
            Actualizado = Me.VerificaAplicaModuloPatios
        End If

        Return Actualizado
    End Function

    ''' <summary>
    ''' Last step of the dock-release button, chosen by lblDesgloseFactura. With "NO" and txtLibera
    ''' "SI", it releases or parks the dock, exports, reports and rebuilds the grid. With "SI" it
    ''' redirects. Any other value, or a failed dock step, ends without further action.
    ''' </summary>
    Private Sub ExcepcionesAcuseRecibo(ByVal IDDocumentoIngreso As String)
        Dim oDBNew As New DBNew_Class

        Select Case Me.lblDesgloseFactura.Text
            Case "NO"
                'se verificia si se solicito la liberacion del anden al recibirse todo el vehiculo
                If (Me.txtLibera.Text = "SI") Then
                    ' Exports only after the dock step succeeded, so a failed release leaves the
                    ' documents unexported.
                    If Me.VerificaLiberacionAnden() Then
                        Me.Interfaz()
                        If _Err Then
                            Common_Class.DisplayError(Me, _ErrorStr, False)
                        ElseIf (Me.txtAplicaModuloPatios.Text = "NO") Then
                            Common_Class.DisplayMsg(Me, "Acuse de recibo", "Exito en la liberación del andén", False)
                        Else
                            Common_Class.DisplayMsg(Me, "Acuse de recibo", "Exito en el cambio a estado pendiente por liberar el andén", False)
                        End If
                        'Se vuelve a refrescar el grid para que forzosamente desaparezca el bóton
                        Me.IniciaCamposGrid()
                        Return
                    End If
                End If
            Case "SI"

                ' Hands warehouse, reception, dock and the given document ID to the auxiliary-data
                ' page through the query string. Response.Redirect ends the request, so the Return
                ' after it is not reached.
                Response.Redirect("/LORSANIX/Entradas/ent_DatosAuxiliares.aspx?IDBodega=" + Me.txtIDBodega.Text.ToString + "&IDRecepcionTransporte=" + Me.txtIDRecepcion.Text + "&IDAnden=" + Me.txtIDAnden.Text.ToString + "&IDDocumentoIngreso=" + IDDocumentoIngreso)
                Return
        End Select

    End Sub

    ''' <summary>
    ''' Saves the current warehouse and dock under keys built from the user and the request path, so
    ''' ObtieneValores can restore them on the next first load.
    ''' </summary>
    Private Sub EscribeValores()
        Dim oVariablesPC As New VariablesPC_Class
        oVariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDBodega", txtIDBodega.Text)
        oVariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDAnden", txtIDAnden.Text)
        If (oVariablesPC.Err) Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' Finds the transport reception assigned to the chosen warehouse and dock. On failure it sets
    ''' _Err, clears the grid and returns Nothing, which Grid then writes into txtIDRecepcion. On
    ''' success it clears _Err so that Grid continues.
    ''' </summary>
    Private Function Recepcion() As String
        Dim _Recepcion As String
        Dim o_RecepcionTransporte As New RecepcionTransporte_Class

        o_RecepcionTransporte.IDBodega = txtIDBodega.Text
        o_RecepcionTransporte.IDAnden = txtIDAnden.Text
        o_RecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAnden)
        If (o_RecepcionTransporte.Err) Then
            _Err = True
            _ErrorStr = "No hay documento(s) asociado(s) al anden seleccionado"
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        Else
            _Err = False
            _ErrorStr = Nothing
            _Recepcion = o_RecepcionTransporte.IDRecepcionTransporte
        End If
        o_RecepcionTransporte = Nothing

        Return _Recepcion
    End Function

    ''' <summary>
    ''' Rebuilds DGDatos for the dock's reception, using the sort field and direction already set on
    ''' the passed object. Recepcion must run first because it fills txtIDRecepcion and sets the
    ''' _Err flag tested below.
    ''' </summary>
    Private Sub Grid(ByVal _RecepcionDoctoIngreso As RecepcionDoctoIngreso_Class)
        Dim dsDatos As DataSet

        txtIDRecepcion.Text = Recepcion()

        ' The reception ID is JavaScript-string-encoded, so quotes or backslashes in it cannot
        ' break the quoted argument of the client script.
        cmdObservacion.Attributes.Add("onclick", " return _ingresaObservacionTransporte('" + System.Web.HttpUtility.JavaScriptStringEncode(txtIDRecepcion.Text) + "'); " & _
				ClientScript.GetPostBackEventReference(cmdObservacion, ""))

        If (_Err = False) Then

            _RecepcionDoctoIngreso.IDRecepcionTransporte = txtIDRecepcion.Text
            dsDatos = _RecepcionDoctoIngreso.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcion)
            If _RecepcionDoctoIngreso.Err Then
                Common_Class.DisplayError(Me, _RecepcionDoctoIngreso.ErrorStr, False)
            Else
                Me.DGDatos.DataSource = dsDatos

                ' A DataGrid throws when CurrentPageIndex points past the last page, for example
                ' after the result shrinks from three pages to one. Rebinding from page 0
                ' recovers.
                Try
                    Me.DGDatos.DataBind()
                Catch ex As Exception
                    Me.DGDatos.CurrentPageIndex = 0
                    Me.DGDatos.DataBind()
                End Try

                ' Warehouse and dock are persisted only when the reception has documents, so an
                ' empty selection does not replace the last useful pair.
                If Me.DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If

            End If

        Else
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If

        ' dsDatos stays Nothing when Recepcion or the selection failed, hence the check before
        ' Dispose.
        If Not (dsDatos Is Nothing) Then dsDatos.Dispose()
        dsDatos = Nothing

    End Sub

    ''' <summary>
    ''' Rebinds with the sort saved in ViewState by the sorting overload. On first use it sorts
    ''' ascending by the class's default field and seeds lblSort with that default, so a click whose
    ''' sort expression equals it sorts descending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _RecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class

        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = _RecepcionDoctoIngreso.CampoOrdena
        _RecepcionDoctoIngreso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _RecepcionDoctoIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _RecepcionDoctoIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Me.Grid(_RecepcionDoctoIngreso)

        _RecepcionDoctoIngreso = Nothing

    End Sub

    'Formatea actualiza el grid para ordenamiento
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        ' Sort path: maps the clicked sort expression to a query column, toggles the direction,
        ' saves both and rebuilds the grid.
        Dim _RecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim dsDatos As DataSet

        ' IDBodega, IDOrigen and IDTipoIngreso are qualified with the DI alias; any other
        ' expression is used unchanged as the sort column.
        Select Case _CampoOrdena
            Case "IDBodega"
                _RecepcionDoctoIngreso.CampoOrdena = "DI.IDBodega"
            Case "IDOrigen"
                _RecepcionDoctoIngreso.CampoOrdena = "DI.IDOrigen"
            Case "IDTipoIngreso"
                _RecepcionDoctoIngreso.CampoOrdena = "DI.IDTipoIngreso"
            Case Else
                _RecepcionDoctoIngreso.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort remembers the last column sorted ascending. Clicking IDOrigen once sorts
        ' ascending and stores it; clicking it again sorts descending and clears lblSort; a third
        ' click sorts ascending again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            _RecepcionDoctoIngreso.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            _RecepcionDoctoIngreso.TipoOrdena = "ASC"
        End If
        ' Saved so that the parameterless refreshGrid, called after filters and dock actions,
        ' keeps this order.
        ViewState("CampoOrdena") = _RecepcionDoctoIngreso.CampoOrdena
        ViewState("TipoOrdena") = _RecepcionDoctoIngreso.TipoOrdena

        Grid(_RecepcionDoctoIngreso)

        _RecepcionDoctoIngreso = Nothing
        If Not (dsDatos Is Nothing) Then dsDatos.Dispose()
        dsDatos = Nothing

    End Sub

    ''' <summary>
    ''' Writes a new receipt state to the whole document. Returns True on success; otherwise shows
    ''' the error and returns False.
    ''' </summary>
    Private Function ModificaEstadoDocumentoIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDEstadoIngreso As Integer) As Boolean
        Dim o_DocumentoIngreso As New DocumentoIngreso_Class
        Dim Ok As Boolean = False

        o_DocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        o_DocumentoIngreso.IDEstadoIngreso = _IDEstadoIngreso
        o_DocumentoIngreso.Modifica(DocumentoIngreso_Class.TipoModificacion.EstadoIngreso)
        If o_DocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, o_DocumentoIngreso.ErrorStr, False)
        Else
            Ok = True
        End If

        o_DocumentoIngreso = Nothing

        Return Ok

    End Function

    ''' <summary>
    ''' Derives the document state from its lines. It counts all lines, then counts those in state
    ''' Recibido by setting IDEstadoIngreso on the passed object before the second count. For
    ''' example, 4 of 4 gives Recibido, while 2 of 4 or 0 of 4 gives RecibidoParcial. A document
    ''' with no lines is reported as missing data and left unchanged.
    ''' </summary>
    Private Function RevisaEstadoDocumentoIngreso(ByVal DetalleIngreso As DetalleIngreso_Class) As Boolean
        Dim o_DocumentoIngreso As New DocumentoIngreso_Class
        Dim TotalPartidas As Integer, TotalPartidasRecibidas As Integer
        Dim Actualizado As Boolean = False

        TotalPartidas = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumento)

        If Not (DetalleIngreso.Err) Then
            If (TotalPartidas > 0) Then
                ' This assignment sets the filter for the next count and stays on the object
                ' afterwards.
                DetalleIngreso.IDEstadoIngreso = EstadoIngreso.Recibido
                TotalPartidasRecibidas = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumentoEstado)
                If Not (DetalleIngreso.Err) Then
                    If (TotalPartidasRecibidas > 0) Then
                        If (TotalPartidas = TotalPartidasRecibidas) Then
                            Actualizado = ModificaEstadoDocumentoIngreso(DetalleIngreso.IDDocumentoIngreso, EstadoIngreso.Recibido)
                        Else
                            Actualizado = ModificaEstadoDocumentoIngreso(DetalleIngreso.IDDocumentoIngreso, EstadoIngreso.RecibidoParcial)
                        End If
                    Else
                        Actualizado = ModificaEstadoDocumentoIngreso(DetalleIngreso.IDDocumentoIngreso, EstadoIngreso.RecibidoParcial)
                    End If
                Else
                    Common_Class.DisplayError(Me, DetalleIngreso.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " + DetalleIngreso.IDDocumentoIngreso, False)
            End If
        Else
            Common_Class.DisplayError(Me, DetalleIngreso.ErrorStr, False)
        End If

        Return Actualizado
    End Function

    ''' <summary>
    ''' Marks one detail line as RecibidoParcial. The state is fixed here and is not a parameter.
    ''' </summary>
    Private Function ModificaEstadoDetalleIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer) As Boolean
        Dim o_DetalleIngreso As New DetalleIngreso_Class
        Dim Ok As Boolean = False

        o_DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        o_DetalleIngreso.IDDetalleIngreso = _IDDetalleIngreso
        o_DetalleIngreso.IDEstadoIngreso = EstadoIngreso.RecibidoParcial
        o_DetalleIngreso.Modifica(DetalleIngreso_Class.TipoModificacion.EstadoIngreso)
        If o_DetalleIngreso.Err Then
            Common_Class.DisplayError(Me, o_DetalleIngreso.ErrorStr, False)
        Else
            Ok = True
        End If

        o_DetalleIngreso = Nothing

        Return Ok

    End Function

    ''' <summary>
    ''' Flags detail lines whose customs quantity is below the received quantity, then recomputes
    ''' the document state. A null quantity counts as 0, so aduana 10 with recibida 12 marks the
    ''' line RecibidoParcial, while aduana 10 with recibida 8, or both null, leaves it as it is.
    ''' </summary>
    Private Function RevisaDocumentoIngreso(ByVal _IDDocumentoIngreso As String) As Boolean
        Dim o_DetalleIngreso As New DetalleIngreso_Class
        Dim Actualizado As Boolean = False
        Dim ds As DataSet
        Dim dt As DataTable
        Dim fila As Integer = 0
        Dim _IDDetalleIngreso As Integer
        Dim _CantidadRecibida As Double

        o_DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        ds = o_DetalleIngreso.Selecciona()
        If (o_DetalleIngreso.Err) Then
            Common_Class.DisplayError(Me, o_DetalleIngreso.ErrorStr, False)
        Else
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    ' fila advances in step with the For Each, so dt.Rows(fila) is the same row as
                    ' dr.
                    _IDDetalleIngreso = dt.Rows(fila)("IDDetalleIngreso")
                    _CantidadRecibida = IIf(dt.Rows(fila).IsNull("CantidadRecibida"), 0, dt.Rows(fila)("CantidadRecibida"))
                    If CDbl(IIf(dt.Rows(fila).IsNull("CantidadAduana"), 0, dt.Rows(fila)("CantidadAduana"))) < _CantidadRecibida Then
                        Actualizado = ModificaEstadoDetalleIngreso(_IDDocumentoIngreso, _IDDetalleIngreso)
                    Else
                        Actualizado = True
                    End If
                    ' Stops at the first line whose update failed; Actualizado stays False, so the
                    ' document state is not recomputed.
                    If Not (Actualizado) Then Exit For
                    fila += 1
                Next
            Else
                Common_Class.DisplayError(Me, "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " + o_DetalleIngreso.IDDocumentoIngreso, False)
            End If
        End If

        ' Reuses the same DetalleIngreso object, whose IDDocumentoIngreso is already set, for the
        ' two counts. With no lines or a failed lookup, Actualizado is False and this step is
        ' skipped.
        If Actualizado Then Actualizado = RevisaEstadoDocumentoIngreso(o_DetalleIngreso)

        o_DetalleIngreso = Nothing
        If Not (ds Is Nothing) Then ds.Dispose()
        ds = Nothing
        If Not (dt Is Nothing) Then dt.Dispose()
        dt = Nothing

        Return Actualizado
    End Function

    ''' <summary>
    ''' Gate used by both buttons. Any pallet of the document still in a verify or pre-verify task
    ''' blocks it with a message. Otherwise RevisaDocumentoIngreso updates the line and document
    ''' states and its result is returned, so a passing validation already changes stored states.
    ''' </summary>
    Private Function ValidaVerificacion(ByVal _IDDocumentoIngreso As String) As Boolean
        Dim o_Conjunto As New Conjunto_Class
        Dim _TotalPallet As Double, Aceptado As Boolean = False

        o_Conjunto.IDDocumentoIngreso = _IDDocumentoIngreso
        ' Builds the list "1,13" from the TipoTarea values for the task-type filter of the pallet
        ' count.
        o_Conjunto.ListaTipoTarea = TipoTarea.PorVerificarConjunto & "," & TipoTarea.PreverificacionConjunto
        _TotalPallet = o_Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaTipoTareaDoctoIngreso, Conjunto_Class.TipoCuenta.CuentaPallet)
        If o_Conjunto.Err Then
            Common_Class.DisplayError(Me, o_Conjunto.ErrorStr, False)
        Else
            If _TotalPallet > 0 Then
                Common_Class.DisplayError(Me, "Existe(n) pallet(s) del documento " + _IDDocumentoIngreso + " que no se han preverificado o verificado", False)
            Else
                Aceptado = RevisaDocumentoIngreso(_IDDocumentoIngreso)
            End If
        End If

        Return Aceptado
    End Function

    ''' <summary>
    ''' Loads whether the yard module applies for this warehouse and company into
    ''' txtAplicaModuloPatios, which VerificaLiberacionAnden reads later. The grid is rebuilt only
    ''' if the lookup succeeded.
    ''' </summary>
    Private Sub ConfiguracionBodegaCompania()
        Dim o_ConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class

        o_ConfiguracionBodegaCompania.IDBodega = txtIDBodega.Text
        o_ConfiguracionBodegaCompania.IDCompania = txtIDCompania.Text
        o_ConfiguracionBodegaCompania.SeleccionaProceso()
        If (o_ConfiguracionBodegaCompania.Err) Then
            Common_Class.DisplayError(Me, o_ConfiguracionBodegaCompania.ErrorStr, False)
        Else
            Me.txtAplicaModuloPatios.Text = o_ConfiguracionBodegaCompania.AplicaModuloPatios
            refreshGrid()
        End If

        o_ConfiguracionBodegaCompania = Nothing
    End Sub

    ''' <summary>
    ''' Values are keyed by user and request path, e.g.
    ''' "/LORSANIX/Entradas/ent_AcuseRecibo.aspx.IDBodega", matching the keys EscribeValores writes.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim oVariablesPC As New VariablesPC_Class

        txtIDBodega.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDBodega")
        txtIDAnden.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDAnden")

        oVariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' Start-up path: records the project setting, restores the user's last warehouse and dock, and
    ''' loads their names, the configuration and the grid only when both are present.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim Proyecto As String
        Proyecto = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        Me.txtProyecto.Text = Proyecto
        ObtieneValores()

        ' In VB a string compared with Nothing is compared with the empty string, so empty text
        ' boxes skip the lookups and leave the grid unbound.
        If Me.txtIDBodega.Text <> Nothing And Me.txtIDAnden.Text <> Nothing Then

            Me.txtNombreBodega.Text = Bodega_Class.readIndex(Me.txtIDBodega.Text)
            Me.txtNombreAnden.Text = Anden_Class.readIndex(Me.txtIDBodega.Text, Me.txtIDAnden.Text)
            Me.ConfiguracionBodegaCompania()
            refreshGrid()

        End If
    End Sub

    ''' <summary>
    ''' On postback the security cookie is removed before the check. Failing the role check sends
    ''' the user to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim o_Seguridad = New Seguridad_Class

        If Me.Page.IsPostBack Then
            o_Seguridad.EliminaCookie(Me.Page)
        End If

        If Not (o_Seguridad.Valida(Me.User.Identity.Name, Session("Rol"), 1, 2, 19, 1)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        o_Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        ' User and company values are copied into controls only on first load, and the controls
        ' keep them across postbacks. A Libera=SI query string skips the initial grid load.
        If Not Page.IsPostBack Then
            lblUsuario.Text = Me.User.Identity.Name
            Me.txtIDCompania.Text = Session("Cia")
            Me.txtNombreCompania.Text = Session("CiaDesc")
            If Me.Page.Request.QueryString.Get("Libera") <> "SI" Then
                IniciaCamposGrid()
            End If

        End If

    End Sub

    Private Sub textbox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles texbox.TextChanged

    End Sub

    ''' <summary>
    ''' Applies the warehouse and dock typed by the user: shows their names, then reloads the
    ''' configuration and the grid.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        Me.txtNombreBodega.Text = Bodega_Class.readIndex(Me.txtIDBodega.Text)
        Me.txtNombreAnden.Text = Anden_Class.readIndex(Me.txtIDBodega.Text, Me.txtIDAnden.Text)
        Me.ConfiguracionBodegaCompania()
        refreshGrid()

    End Sub


    ''' <summary>
    ''' Passes the column's sort expression to refreshGrid(String), which maps it and toggles the
    ''' direction.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Me.refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The footer is bound after all item rows, so Items.Count is the number of rows on the current
    ''' page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        With e
            Select Case .Item.ItemType

                Case (ListItemType.Footer)

                    .Item.Cells(0).Text = "Registros: " + Me.DGDatos.Items.Count.ToString

            End Select
        End With
    End Sub

    ''' <summary>
    ''' Acknowledgement button. Every row sets Partidas, but only rows whose sixth cell is not 1 are
    ''' validated. The first failed validation stops the loop, so _Verificado is True only when
    ''' every validated row passed. In that case it redirects to the report for the reception.
    ''' </summary>
    Private Sub cmdAcuse_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAcuse.ServerClick
        Dim i As Long
        Dim _IDDocumentoIngreso As String
        Dim Partidas As Boolean = False, _Partidas As Boolean = False, _Verificado As Boolean

        For i = 0 To (Me.DGDatos.Items.Count - 1)
            Partidas = True
            _IDDocumentoIngreso = DGDatos.Items(i).Cells(0).Text
            ' In this single-line If, everything after Then belongs to it, and "Else _Verificado =
            ' False : Exit For" belongs to the inner If. The cell text is compared with 1 after
            ' numeric conversion.
            If (DGDatos.Items(i).Cells(5).Text <> 1) Then _Partidas = True : If ValidaVerificacion(_IDDocumentoIngreso) Then _Verificado = True Else _Verificado = False : Exit For
        Next

        ' No rows and no eligible rows each get their own message. A failed validation has already
        ' shown its own error.
        If Partidas Then
            If _Partidas Then
                If _Verificado Then
                    Response.Redirect("/LORSANIX/Entradas/ent_ReporteAcuseRecibo.aspx?IDRecepcion=" + Me.txtIDRecepcion.Text.Trim)
                End If
            Else
                Common_Class.DisplayMsg(Me, "Acuse de recibo", "Debe existir al menos un documento de ingreso recibido parcial o total", False)
            End If
        Else
            Common_Class.DisplayMsg(Me, "Acuse de recibo", "Debe existir al menos un documento de ingreso", False)
        End If
    End Sub

    ''' <summary>
    ''' Dock-release button. It walks the same rows as cmdAcuse but also detects whether any
    ''' document needs invoice breakdown. It mails a notification for each document that validates,
    ''' then hands off to ExcepcionesAcuseRecibo.
    ''' </summary>
    Private Sub cmdLiberaAnden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLiberaAnden.ServerClick
        Dim i As Long
        Dim _IDDocumentoIngreso As String
        Dim DesgloseFactura As String
        Dim TipoIngreso As Integer
        Dim Partidas As Boolean = False, _Partidas As Boolean = False, _Verificado As Boolean

        Dim odb_New As New DBNew_Class
        For i = 0 To (Me.DGDatos.Items.Count - 1)
            Partidas = True
            _IDDocumentoIngreso = DGDatos.Items(i).Cells(0).Text
            DesgloseFactura = DGDatos.Items(i).Cells(5).Text
            ' The cell 3 text is converted to Integer for the configuration lookup.
            TipoIngreso = DGDatos.Items(i).Cells(3).Text
            ' Single quotes are doubled so the values stay inside the SQL string literals. A
            ' document switches lblDesgloseFactura to "SI" when its receipt type is configured for
            ' breakdown and it has rows for this reception in RecepcionDetIngreso. Nothing here
            ' sets the label back to "NO".
            If odb_New.ObtienePrimerDato("select DesgloseFactura from ConfiguracionIngreso where IDCompania = '" & Replace(Me.txtIDCompania.Text.Trim, "'", "''") & "' and IDBodega = '" & Replace(Me.txtIDBodega.Text.Trim, "'", "''") & "' and IDTipoIngreso = '" & TipoIngreso & "'") = "SI" Then
                If CInt(odb_New.ObtienePrimerDato("select count(*) from RecepcionDetIngreso where IDRecepcionTransporte = '" & Replace(Me.txtIDRecepcion.Text.Trim, "'", "''") & "' and IDDocumentoIngreso = '" & Replace(_IDDocumentoIngreso, "'", "''") & "'")) > 0 Then
                    Me.lblDesgloseFactura.Text = "SI"
                End If
            End If
            ' Same single-line If layout as in cmdAcuse. On success the notification goes out
            ' before the next row; on failure the loop stops, and earlier rows may already have
            ' been notified.
            If (DesgloseFactura <> 1) Then _Partidas = True : If ValidaVerificacion(_IDDocumentoIngreso) Then Me._MandarNotificacion(_IDDocumentoIngreso, Me.txtIDBodega.Text.Trim) : _Verificado = True Else _Verificado = False : Exit For

        Next

        If Partidas Then
            If _Partidas Then
                If _Verificado Then
                    ' _IDDocumentoIngreso holds the last row visited, and that document ID is what
                    ' ExcepcionesAcuseRecibo puts in its redirect.
                    Me.ExcepcionesAcuseRecibo(_IDDocumentoIngreso)
                End If
            Else
                Common_Class.DisplayMsg(Me, "Acuse de recibo", "Debe existir al menos un documento de ingreso recibido parcial o total", False)
            End If
        Else
            Common_Class.DisplayMsg(Me, "Acuse de recibo", "Debe existir al menos un documento de ingreso", False)
        End If


    End Sub

    Private Sub cmdObservacion_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdObservacion.ServerClick

    End Sub

#Region "Envio de notificaciones"
    ''' <summary>
    ''' Sends the origin of a document a Spanish and English HTML notice with a PDF attached. This
    ''' happens only when the receipt type's configuration has EnviarAlerta "SI" and the origin has
    ''' an e-mail address; a failed lookup along the way ends the method silently. ReportePDF_Class
    ''' writes the PDF, and the file is deleted after sending.
    ''' </summary>
    Private Sub _MandarNotificacion(ByVal _IDDocumentoIngreso As String, ByVal _IDBodega As Long, Optional ByVal _IDRecepcionTransporte As String = Nothing)
        Dim o_ConfiguracionIngreso As New ConfiguracionIngreso_Class
        Dim o_DocumentoIngreso As New DocumentoIngreso_Class
        Dim oDetalleIngreso As New DetalleIngreso_Class
        Dim oRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim oCuerpoMsg As New ReportePDF_Class
        Dim dt As DataTable
        Dim oOrigen As New Origen_Class

        Dim strCuerpo As String = Nothing, strCuerpoEng As String = Nothing
        Dim strDetallado As String = Nothing
        Dim x As Integer
        Dim Total As Double = 0
        Dim NombreArchivoPDF As String = "AcuseRecibo_"

        o_DocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        o_DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If Not (o_DocumentoIngreso.Err) Then

            ' _IDBodega arrives as a Long; cmdLiberaAnden passes the trimmed text box, which is
            ' converted on the call.
            o_ConfiguracionIngreso.IDBodega = _IDBodega
            o_ConfiguracionIngreso.IDCompania = Session("Cia")
            o_ConfiguracionIngreso.IDTipoIngreso = o_DocumentoIngreso.IDTipoIngreso
            o_ConfiguracionIngreso.SeleccionaProceso()

            If Not (o_ConfiguracionIngreso.Err) Then

                If o_ConfiguracionIngreso.EnviarAlerta = "SI" Then
                    oOrigen.IDOrigen = o_DocumentoIngreso.IDOrigen
                    oOrigen.SeleccionaProceso()
                    If Not (oOrigen.Err) Then
                        If oOrigen.CorreoElectronico <> Nothing Then

                            'BUSCAR EN LA TABLA DE RECEPCIONDOCTOINGRESO EL NUMERO DE IDRECEPCIONTRANSPORTE DEL DOCUMENTO
                            If _IDRecepcionTransporte = Nothing Then
                                ' Without a given reception ID, the first row of the document's
                                ' reception lookup supplies it, and a null value becomes an empty
                                ' string.
                                oRecepcionDoctoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
                                dt = oRecepcionDoctoIngreso.SeleccionaBuscaDocIngreso.Tables(0)
                                _IDRecepcionTransporte = IIf(IsDBNull(dt.Rows(0).Item("IDRecepcionTransporte")), "", dt.Rows(0).Item("IDRecepcionTransporte"))
                            End If

                            strCuerpo = "<h1>" + oOrigen.Nombre + ",</h1><br>"
                            strCuerpo = strCuerpo + "Estimado cliente.<br>"
                            strCuerpo = strCuerpo + "Le informamos que hemos recibido el documento de ingreso <b>" + _IDDocumentoIngreso + "</b> que dice contener los siguientes productos:<br>"
                            strCuerpo = strCuerpo + "No. De recepción: <b>" + _IDRecepcionTransporte + "</b><br>"
                            strCuerpo = strCuerpo + "Documento de referencia: <b>" + o_DocumentoIngreso.DocumentoReferencia + "</b><br>"
                            strCuerpo = strCuerpo + "Otro documento: <b>" + o_DocumentoIngreso.DocumentoAlternativo + "</b><br><br>"

                            strCuerpoEng = "Dear customer.<br>"
                            strCuerpoEng = strCuerpoEng + "We inform you that the product verification referenced to the Entry Document was made <b>" + _IDDocumentoIngreso + "</b> with the following features and quality state in which its merchandise was received<br>"
                            strCuerpoEng = strCuerpoEng + "Reception number: <b>" + _IDRecepcionTransporte + "</b><br>"
                            strCuerpoEng = strCuerpoEng + "Reference document: <b>" + o_DocumentoIngreso.DocumentoReferencia + "</b><br>"
                            strCuerpoEng = strCuerpoEng + "Another document: <b>" + o_DocumentoIngreso.DocumentoAlternativo + "</b><br><br>"

                            '- Generar el documento PDF
                            oCuerpoMsg.AcuseDocumentoIngreso(_IDDocumentoIngreso, _IDBodega, oOrigen.Nombre, _IDRecepcionTransporte, Session("CiaDesc"), NombreArchivoPDF)

                            ' dt is reused below for the document's detail lines.
                            dt = Nothing

                            oDetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
                            dt = oDetalleIngreso.SeleccionaBusca.Tables(0)

                            ' The table is built only when the document has lines; otherwise both
                            ' bodies show "Total: 0".
                            If dt.Rows.Count > 0 Then
                                strDetallado = "<style>table tr:nth-child(2n) {background: #87CEEB;} table tr:nth-child(2n+1){	background: #ADD8E6;} table.header tr:not(:first-child):hover, table:not(.header) tr:hover { 	background:#E0FFFF; }</style>"
                                strDetallado = strDetallado + "<table border='1'><tr><th>Producto</th><th>Nombre</th><th>LoteProveedor</th><th>Cantidad</th><th>Cantidad Aduana</th><th>Estado</th></tr>"
                                For x = 0 To (dt.Rows.Count - 1)
                                    strDetallado = strDetallado + "<tr>"
                                    strDetallado += "<td>" & dt.Rows(x).Item("IDProducto") & "</td>"
                                    strDetallado += "<td>" & dt.Rows(x).Item("NombreProducto") & "</td>"
                                    strDetallado += "<td>" & dt.Rows(x).Item("LoteProveedor") & "</td>"
                                    ' Quantity shows CantidadPedida, or CantidadImportada when
                                    ' CantidadPedida is null. Customs quantity shows 0 when null.
                                    strDetallado += "<td>" & IIf(IsDBNull(dt.Rows(x).Item("CantidadPedida")), dt.Rows(x).Item("CantidadImportada"), dt.Rows(x).Item("CantidadPedida")) & "</td>"
                                    strDetallado += "<td>" & IIf(IsDBNull(dt.Rows(x).Item("CantidadAduana")), "0", dt.Rows(x).Item("CantidadAduana")) & "</td>"
                                    strDetallado += "<td>" & dt.Rows(x).Item("EstadoCalidad") & "</td>"
                                    strDetallado += "</tr>"
                                    ' Total adds the same quantity shown in each row: a line with
                                    ' pedida 10 and a line with null pedida and importada 5 give
                                    ' 15.
                                    Total += CDbl(IIf(IsDBNull(dt.Rows(x).Item("CantidadPedida")), dt.Rows(x).Item("CantidadImportada"), dt.Rows(x).Item("CantidadPedida")))
                                Next
                                strDetallado = strDetallado + "</table>"
                            End If

                            strCuerpo = strCuerpo + strDetallado
                            strCuerpoEng = strCuerpoEng + strDetallado

                            strCuerpo = strCuerpo + "Total: " & Total.ToString & "<br><br>"
                            strCuerpoEng = strCuerpoEng + "Total: " & Total.ToString & "<br><br>"

                            strCuerpo = strCuerpo + "Recepción de Mercancías vs. Documento de Ingreso.<br>"
                            strCuerpo = strCuerpo + "Fecha: " + Format(Now, "General Date") + "<br><br>"

                            strCuerpoEng = strCuerpoEng + "Goods Reception vs Entry Document.<br>"
                            strCuerpoEng = strCuerpoEng + "Date: " + Format(Now, "General Date") + "<br><br>"

                            strCuerpo = strCuerpo + "<font size='1'>Este correo es informativo, favor de no responder a esta dirección de correo, ya que no se encuentra habilitada para recibir mensajes.</font><br>"
                            strCuerpoEng = strCuerpoEng + "<font size='1'>This email is informative, please do not respond to this e-mail because it is not allowed to receive messages.</font>"

                            ' The English part follows the Spanish one after a horizontal rule, so
                            ' one message carries both.
                            strCuerpo = strCuerpo + "<br><hr><br>" + strCuerpoEng

                            With oOrigen
                                ' The attachment name joins the prefix, document ID and warehouse
                                ' ID, e.g. document 45 in warehouse 3 gives AcuseRecibo_45_3.pdf,
                                ' the same pattern used to delete the file below.
                                Common_Class.MandaNotificacion(.CorreoElectronico, "Documento " + _IDDocumentoIngreso + " Recibido. Received and Verified", strCuerpo, NombreArchivoPDF + _IDDocumentoIngreso + "_" + _IDBodega.ToString + ".pdf")
                            End With

                            '- Eliminar los archivos PDF generados
                            Try
                                ' Any deletion error is caught and ignored, so the method still
                                ' completes after sending.
                                System.IO.File.Delete(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivoAdjunto").GetValue(0) & NombreArchivoPDF & _IDDocumentoIngreso & "_" & _IDBodega.ToString & ".pdf")
                            Catch ex As Exception
                            End Try

                        End If
                    End If
                End If

            End If

        End If

        '- Libera de memoria
        o_ConfiguracionIngreso = Nothing
        o_DocumentoIngreso = Nothing
        oDetalleIngreso = Nothing
        dt = Nothing
        oRecepcionDoctoIngreso = Nothing
        oOrigen = Nothing
        strCuerpo = Nothing
        strCuerpoEng = Nothing
        strDetallado = Nothing
        oCuerpoMsg = Nothing
    End Sub

    ''' <summary>
    ''' Public entry point to the same notification. A caller that already knows the reception ID
    ''' can pass it and skip the lookup.
    ''' </summary>
    Public Sub MandarNotificacion(ByVal _IDDocumentoIngreso As String, ByVal _IDBodega As Long, Optional ByVal _IDRecepcionTransporte As String = Nothing)
        _MandarNotificacion(_IDDocumentoIngreso, _IDBodega, _IDRecepcionTransporte)
    End Sub
#End Region
End Class
