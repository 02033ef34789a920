' Lets a user either close a shipment detail's loading or cancel its picking, and it keeps the
' page's shipment keys between visits. On first load the keys come from the query string, or else
' from per-user values stored by VariablesPC, and each successful grid refresh writes them back.
' The close flow chains data-class calls that share one transaction command and record the first
' failure in _Err/_ErrorStr. Procesa then commits or rolls back, and on success some documents are
' queued for export. Cancelling picking uses its own transaction with the _Procesa/_Rollback
' helpers. Button enabling follows the stored shipment state, read when the page is first shown.
Option Explicit On

Imports System.Linq
Imports System.Web.UI.WebControls

Public Class sld_CierreSurtidoRemisionII
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared error flag and message written by each step of the close and cancel flows and read by
    ''' the caller after every step; a new page instance serves each request, so both start empty on
    ''' each postback.
    ''' </summary>
    Private _Err As Boolean
	Private _ErrorStr As String

    ''' <summary>
    ''' Only the closed value is named; DetalleEmbarque compares the loaded shipment state against
    ''' it.
    ''' </summary>
    Private Enum EstadoEmbarque
		Cerrado = 7
    End Enum

    ''' <summary>
    ''' Libre is the state Anden writes when the dock is released.
    ''' </summary>
    Private Enum EstadoAnden
        Libre = 1
        Ocupado = 2
    End Enum


    Private Enum TipoAgrupacion
        Consolidado = 0
        Secuencia = 1
    End Enum

    Private Enum TipoSecuenciaCarga
        Destino = 0
        Documento = 1
        Partida = 2
    End Enum

    Private Enum EstadoUnidadTransporte
		SinAsignar = 1
		Asignado = 2
    End Enum

    ''' <summary>
    ''' When txtIDTipoEmbarque equals this value, ValidaTipoEmbarque hides the weight and volume
    ''' controls.
    ''' </summary>
    Private Enum TipoEmbarque
		SinUnidad = 2
    End Enum

#Region " Codigo generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

	Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

	''' <summary>
	''' Rolls back through late binding on an Object; both a thrown exception and the transaction's
	''' own Err flag are reported, but _Err is left untouched so the caller decides how to stop.
	''' </summary>
	Public Sub _Rollback(ByRef TransaccionDB As Object)
        Try
            TransaccionDB.rollback()
        Catch ex As Exception
            DisplayError(Me, ex.Message, False)
        Finally
            If TransaccionDB.Err Then
                DisplayError(Me, TransaccionDB.ErrorStr, False)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Commits and sets _Err on a thrown exception or on the transaction's Err flag; in the second
    ''' case a rollback is also attempted, so callers only need to test _Err afterwards.
    ''' </summary>
    Public Sub _Procesa(ByRef TransaccionDB As Object)
        Try
            TransaccionDB.commit()
        Catch ex As Exception
            _Err = True
            DisplayError(Me, ex.Message, False)
        Finally
            If TransaccionDB.Err Then
                _Err = True
                _Rollback(TransaccionDB)
                DisplayError(Me, TransaccionDB.ErrorStr, False)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Applies the cancel-picking change to the task and then to its picking detail within one
    ''' transaction; a failure in either rolls back and leaves before the commit.
    ''' </summary>
    Private Sub CancelaSurtido()
        Dim prmTarea As New Tarea_Class
        Dim prmDetalleTareaS As New DetalleTareaSurtido_Class

        ' Both data classes get this transaction's cmd, so the two updates commit or roll back
        ' together.
        Dim TransDB = TipoTransaccionDB("strConnSQL")


        prmTarea.Comando = TransDB.cmd
        prmTarea.IDEmbarque = txtEmbarque.Text.Trim
        ' CInt throws on an empty or non-numeric value; Inicializa fills this box before the
        ' button can be used.
        prmTarea.IDDetalleEmbarque = CInt(txtDetEmbarque.Text)
        prmTarea.Modifica(Tarea_Class.TipoModificacion.CancelaSurtido)
        If prmTarea.Err Then
            _Rollback(TransDB)
            DisplayError(Me, prmTarea.ErrorStr, False)
            Exit Sub
        End If


        prmDetalleTareaS.Comando = TransDB.cmd
        prmDetalleTareaS.IDEmbarque = txtEmbarque.Text.Trim
        prmDetalleTareaS.IDDetalleEmbarque = CInt(txtDetEmbarque.Text)
        prmDetalleTareaS.Modifica(DetalleTareaSurtido_Class.TipoModicacion.CancelaSurtido)

        If prmDetalleTareaS.Err Then
            _Rollback(TransDB)
            DisplayError(Me, prmDetalleTareaS.ErrorStr, False)
            Exit Sub
        End If


        ' The success message is shown only when _Procesa leaves _Err False after the commit.
        _Procesa(TransDB)
        If _Err Then Exit Sub
        DisplayMsg(Me, "Cancela Surtido", "Se cancelo el surtido del embarque con exito", False)
        ' The button is hidden only after a successful commit, so a second cancel cannot be sent
        ' from this page view.
        cmdCancelaSurtido.Visible = False

        TransDB = Nothing
        prmDetalleTareaS = Nothing
        prmTarea = Nothing

    End Sub

	''' <summary>
	''' Queues the closed output document for export with interface state 1, keyed by bodega,
	''' company and document, and copies the outcome into _Err/_ErrorStr for Cierre. No transaction
	''' command is set, and Cierre calls this only after its commit has already succeeded.
	''' </summary>
	Private Sub Interfaz(ByVal DetalleSalida As DetalleSalida_Class)
		Dim prmDocumentoSalidaExportacion As New DocumentoSalidaExportacion_Class

		prmDocumentoSalidaExportacion.IDBodega = DetalleSalida.IDBodega
		prmDocumentoSalidaExportacion.IDCompania = DetalleSalida.IDCompania
		prmDocumentoSalidaExportacion.IDDocumentoSalida = DetalleSalida.IDDocumentoSalida
		prmDocumentoSalidaExportacion.IDEstadoInterfaz = 1
		prmDocumentoSalidaExportacion.AgregaDoctoRemision(DetalleSalida.IDEmbarque)
		_Err = prmDocumentoSalidaExportacion.Err
		_ErrorStr = prmDocumentoSalidaExportacion.ErrorStr

		prmDocumentoSalidaExportacion = Nothing
	End Sub

	''' <summary>
	''' Commits when no step has failed and otherwise rolls back, with nothing displayed. If the
	''' commit fails, its message is kept, a rollback follows, and a rollback error replaces the
	''' message. If _Err was already True, the step's message survives unless the rollback also
	''' fails.
	''' </summary>
	Private Sub Procesa(ByVal TransaccionDB As Object)
        If Not _Err Then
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
        Else
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = True
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the four page keys for the current user under the request path plus a suffix, for
    ''' example path &amp; ".IDBodega", so ObtieneValores can restore them when the page is opened
    ''' without a query string.
    ''' </summary>
    Private Sub EscribeValores()
        Dim prmVariablesPC As New VariablesPC_Class
        prmVariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDEmbarque", txtEmbarque.Text)
		prmVariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDDetalleEmbarque", txtDetEmbarque.Text)
		prmVariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDTipoEmbarque", txtIDTipoEmbarque.Text)
		prmVariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDBodega", txtBodegaID.Text)

        If prmVariablesPC.Err Then
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' Binds the grid using the sort kept in ViewState, or document, detail and subdetail ascending
    ''' when none is stored. lblSort gets that composite default only on the unsorted path, and
    ''' since no header expression matches it, the first header click sorts ascending.
    ''' </summary>
    Private Sub refreshGrid()
		Dim prmDetalleSalida As New DetalleSalida_Class
		Dim dtsDetallesSalida As DataSet


		prmDetalleSalida.CampoOrdena = "DetS.IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
		If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = prmDetalleSalida.CampoOrdena
		prmDetalleSalida.TipoOrdena = "ASC"
		If ViewState("CampoOrdena") IsNot Nothing Then
		    prmDetalleSalida.CampoOrdena = CStr(ViewState("CampoOrdena"))
		    prmDetalleSalida.TipoOrdena = CStr(ViewState("TipoOrdena"))
		End If
		prmDetalleSalida.IDEmbarque = txtEmbarque.Text.Trim
		prmDetalleSalida.IDDetalleEmbarque = CLng(txtDetEmbarque.Text)
		dtsDetallesSalida = prmDetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeDetalleEmbarque)
		If prmDetalleSalida.Err Then
			DisplayError(Me, prmDetalleSalida.ErrorStr, False)
		Else

			DGDatos.DataSource = dtsDetallesSalida
			DGDatos.DataBind()
			EscribeValores()
		End If

		prmDetalleSalida = Nothing

		If Not dtsDetallesSalida Is Nothing Then
			dtsDetallesSalida.Dispose()
			dtsDetallesSalida = Nothing
		End If
	End Sub

    ''' <summary>
    ''' Maps a header sort expression to a qualified column and passes unknown names through
    ''' unchanged. The raw expression is compared with lblSort to toggle direction. For example,
    ''' clicking IDDestino gives ASC and lblSort "IDDestino", a second click gives DESC and clears
    ''' lblSort, and a third gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
		Dim prmDetalleSalida As New DetalleSalida_Class
		Dim dtsDetallesSalida As DataSet

		Select Case _CampoOrdena
			Case "IDDocumentoSalida"
				prmDetalleSalida.CampoOrdena = "DetS.IDDocumentoSalida"
			Case "IDDestino"
				prmDetalleSalida.CampoOrdena = "DS.IDDestino"
			Case "IDProducto"
				prmDetalleSalida.CampoOrdena = "DetS.IDProducto"
			Case Else
				prmDetalleSalida.CampoOrdena = _CampoOrdena
		End Select

		If _CampoOrdena = lblSort.Text Then
			lblSort.Text = Nothing
			prmDetalleSalida.TipoOrdena = "DESC"
		Else
			lblSort.Text = _CampoOrdena
			prmDetalleSalida.TipoOrdena = "ASC"
		End If
		' The chosen column and direction are saved so that later calls to refreshGrid() without
		' an argument keep this order.
		ViewState("CampoOrdena") = prmDetalleSalida.CampoOrdena
		ViewState("TipoOrdena") = prmDetalleSalida.TipoOrdena
		prmDetalleSalida.IDEmbarque = txtEmbarque.Text.Trim
		prmDetalleSalida.IDDetalleEmbarque = CLng(txtDetEmbarque.Text)
		dtsDetallesSalida = prmDetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeDetalleEmbarque)
		If prmDetalleSalida.Err Then
			DisplayError(Me, prmDetalleSalida.ErrorStr, False)
		Else

			DGDatos.DataSource = dtsDetallesSalida
			DGDatos.DataBind()
			EscribeValores()
		End If

		prmDetalleSalida = Nothing

		If Not dtsDetallesSalida Is Nothing Then
			dtsDetallesSalida.Dispose()
			dtsDetallesSalida = Nothing
		End If
	End Sub


	''' <summary>
	''' Sets the shipment's dock to Libre inside the close transaction, first reading it so that
	''' Modifica works from loaded values. Failures go into _Err/_ErrorStr for Cierre.
	''' </summary>
	Private Sub Anden(ByVal TransaccionDB As Object)
		Dim prmAnden As New Anden_Class

		prmAnden.Comando = TransaccionDB.cmd
		' In VB comparing a String to Nothing treats Nothing as an empty string, so the dock is
		' released only when InicializaForma found a nonzero dock ID.
		If Not txtAndenID.Text = Nothing Then
			prmAnden.IDBodega = CLng(txtBodegaID.Text)
			prmAnden.IDAnden = CLng(txtAndenID.Text)
			prmAnden.SeleccionaProceso()
			If Not prmAnden.Err Then
				prmAnden.IDEstadoAnden = EstadoAnden.Libre
				prmAnden.Modifica()
				If prmAnden.Err Then
					_Err = prmAnden.Err
					_ErrorStr = prmAnden.ErrorStr
					Exit Sub
				End If
			Else
				_Err = prmAnden.Err
				_ErrorStr = prmAnden.ErrorStr
				Exit Sub
			End If
		End If

		prmAnden = Nothing
	End Sub

	Private Sub CierreEmbarque(ByVal _IDUsuario As String, ByVal _IDRol As Integer, ByVal _TransaccionDB As Object)
		Dim clsCierreEmbarque As New CierreEmbarque_Class
		Dim IDDetalleEmbarque As Integer
		Dim DetalleSalida As DetalleSalida_Class
		Dim dtsDetalleSalida As DataSet

		IDDetalleEmbarque = New Integer

		IDDetalleEmbarque = CLng(txtDetEmbarque.Text)

		DetalleSalida = New DetalleSalida_Class
		DetalleSalida.IDEmbarque = txtEmbarque.Text.Trim
		DetalleSalida.IDBodega = CLng(txtBodegaID.Text)
		DetalleSalida.IDCompania = CLng(Session("Cia"))
		dtsDetalleSalida = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeDetalleEmbarque)
		If clsCierreEmbarque.Err Then
			_Err = clsCierreEmbarque.Err
			_ErrorStr = clsCierreEmbarque.ErrorStr
			Exit Sub
		End If

		clsCierreEmbarque = Nothing
	End Sub

	''' <summary>
	''' Loads the detail inside the transaction and refuses to continue when its state is Cerrado,
	''' also disabling the close button. Otherwise it calls Modifica on the loaded record, and any
	''' error goes into _Err/_ErrorStr.
	''' </summary>
	Private Sub DetalleEmbarque(ByVal TransaccionDB As Object)
		Dim prmDetalleEmbarque As New DetalleEmbarque_Class

		prmDetalleEmbarque.Comando = TransaccionDB.cmd
		prmDetalleEmbarque.IDEmbarque = txtEmbarque.Text.Trim
		prmDetalleEmbarque.IDDetalleEmbarque = CLng(txtDetEmbarque.Text)
		prmDetalleEmbarque.SeleccionaProceso()
		If Not prmDetalleEmbarque.Err Then
			If prmDetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.Cerrado Then
				_Err = True
				_ErrorStr = "El embarque " & txtEmbarque.Text.Trim & " ya se encuentra cerrado"
				cmdCierre.Disabled = True
			Else
				prmDetalleEmbarque.Modifica()
				If prmDetalleEmbarque.Err Then
					_Err = prmDetalleEmbarque.Err
					_ErrorStr = prmDetalleEmbarque.ErrorStr
				End If
			End If
		Else
			_Err = prmDetalleEmbarque.Err
			_ErrorStr = prmDetalleEmbarque.ErrorStr
			Exit Sub
		End If

		prmDetalleEmbarque = Nothing
	End Sub

    ''' <summary>
    ''' Runs the close as a nested chain where each step starts only if the previous one succeeded.
    ''' It finds the shipment's original document, records a cancellation motive, unassigns the
    ''' document from the shipment, deletes its tasks and picking records, frees the dock, and
    ''' deletes the shipment detail and header. The first failure sets _Err and its message, and
    ''' Procesa then commits everything or rolls everything back.
    ''' </summary>
    Private Sub Cierre()
        Dim prmCamionRemision As New CamionRemision_Class
        Dim prmRegistroSurtido As New RegistroSurtido_Class
        Dim DetalleSalida As New DetalleSalida_Class
        Dim dtsDetalleSalida As DataSet
        Dim dtbDetalleSalida As DataTable

        ' First value of the TipoSalida setting, used after the commit to decide whether the
        ' document is queued for export.
        Dim vTipoSalidaExportacion As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("TipoSalida").GetValue(0)
        Dim IDTipoSalida As String

        Dim TransaccionDB = TipoTransaccionDB("strConnSQL")

		DetalleSalida.Comando = TransaccionDB.cmd

        prmRegistroSurtido.Comando = TransaccionDB.cmd

        DetalleSalida.IDEmbarque = txtEmbarque.Text

        DetalleSalida.IDDetalleEmbarque = 1

        ' Only the first returned row is used. Its IDTipoSalida is kept for the export decision,
        ' and its document, bodega and company are copied onto DetalleSalida so the following
        ' Modifica calls target that document.
        dtsDetalleSalida = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.ObtineDocumentoEmbarqueOriginal)
        If Not DetalleSalida.Err Then
            dtbDetalleSalida = dtsDetalleSalida.Tables(0)
            If dtbDetalleSalida.Rows.Count > 0 Then
                IDTipoSalida = CStr(dtbDetalleSalida.Rows(0).Item("IDTipoSalida"))

                DetalleSalida.IDDocumentoSalida = CStr(dtbDetalleSalida.Rows(0).Item("IDDocumentoSalida"))
				DetalleSalida.IDMotivoCancelacion = -2
				DetalleSalida.IDBodega = CLng(dtbDetalleSalida.Rows(0).Item("IDBodega"))
				DetalleSalida.IDCompania = CLng(dtbDetalleSalida.Rows(0).Item("IDCompania"))
				DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.MotivoCancelacion)
                If Not DetalleSalida.Err Then
					DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.DesAsignaEmbarqueDocto)
                    If Not DetalleSalida.Err Then
                        'Elimina tareas relacionadas con el documento
                        If prmCamionRemision.EliminaTareas(DetalleSalida.IDDocumentoSalida, TransaccionDB) Then
                            prmRegistroSurtido.IDDocumentoSalida = DetalleSalida.IDDocumentoSalida
                            prmRegistroSurtido.Elimina(RegistroSurtido_Class.TipoElimina.CamionRemision)
                            ' These are copied unconditionally, so a successful delete also clears
                            ' any earlier message.
                            _Err = prmRegistroSurtido.Err
                            _ErrorStr = prmRegistroSurtido.ErrorStr
                            If Not _Err Then
                                Anden(TransaccionDB)
                                If Not _Err Then

                                    ' EliminaEmbarque already fills _ErrorStr on failure; this
                                    ' line only makes sure the flag is set.
                                    If EliminaEmbarque(DetalleSalida.IDEmbarque, DetalleSalida.IDDetalleEmbarque, TransaccionDB) = False Then
                                        _Err = True
                                    End If
                                End If
                            End If
                        Else
                            _Err = True
                            _ErrorStr = "No se eliminaron las tareas del documento " & DetalleSalida.IDDocumentoSalida
                        End If
                    Else
                        _Err = True
                        _ErrorStr = DetalleSalida.ErrorStr
                    End If
                Else
                    _Err = True
                    _ErrorStr = DetalleSalida.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = "No se encontro el documento del embarque " & txtEmbarque.Text.Trim
            End If
        Else
            _Err = True
            _ErrorStr = DetalleSalida.ErrorStr
        End If

        ' Reached on both success and failure, so work done before a failed step is rolled back
        ' rather than left open.
        Procesa(TransaccionDB)

        'Si la factura depende de la salida entonces la actualizacion no puede finalizarse hasta terminar la facturacion
        If Not _Err Then
			' The TipoSalida setting is a comma list, tested entry by entry. For example, with
			' the setting "A,B" and IDTipoSalida "A" the document is queued; with "AB" it is not.
			If InStr("," & Replace(vTipoSalidaExportacion, " ", "") & ",", "," & IDTipoSalida & ",") > 0 Then
				' Runs only after Procesa has committed the close, so a failure here is shown but
				' the close stays committed.
				Interfaz(DetalleSalida)
				If _Err Then
					DisplayError(Me, _ErrorStr, False)
					Exit Sub
				End If

			End If
			cmdCierre.Disabled = True
			DisplayMsg(Me, "Cierre", "Cierre completado con exito", False)
			' Response.Redirect with one argument ends the response, so on success the disposal
			' code below is not reached.
			Me.Page.Response.Redirect("\LORSANIX\Salidas\sld_CierraEmbarqueRemision.aspx")
		Else
            DisplayError(Me, _ErrorStr, False)
        End If

        If Not dtsDetalleSalida Is Nothing Then
            dtsDetalleSalida.Dispose()
            dtsDetalleSalida = Nothing
        End If

        If Not dtbDetalleSalida Is Nothing Then
            dtbDetalleSalida.Dispose()
            dtbDetalleSalida = Nothing
        End If


        DetalleSalida = Nothing

        prmRegistroSurtido = Nothing
        prmCamionRemision = Nothing
		TransaccionDB = Nothing

	End Sub

	''' <summary>
	''' Deletes the shipment detail first and the shipment header only after that succeeds, both on
	''' the shared transaction command. The result is True only when both deletes succeed; otherwise
	''' the failing object's error is copied into _Err/_ErrorStr.
	''' </summary>
	Private Function EliminaEmbarque(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As Integer, ByVal TransaccionDB As Object) As Boolean
		Dim prmDetalleEmbarque As New DetalleEmbarque_Class
		Dim prmEmbarque As New Embarque_Class
		Dim res As Boolean = False

		prmDetalleEmbarque.Comando = TransaccionDB.cmd
		prmEmbarque.Comando = TransaccionDB.cmd

		prmDetalleEmbarque.IDEmbarque = IDEmbarque
		prmDetalleEmbarque.IDDetalleEmbarque = IDDetalleEmbarque
		prmEmbarque.IDEmbarque = IDEmbarque

		prmDetalleEmbarque.Elimina()
        If Not prmDetalleEmbarque.Err Then
            prmEmbarque.Elimina()
            If Not prmEmbarque.Err Then
                res = True
            Else
                _Err = prmEmbarque.Err
                _ErrorStr = prmEmbarque.ErrorStr
                res = False
            End If
        Else
            _Err = prmDetalleEmbarque.Err
            _ErrorStr = prmDetalleEmbarque.ErrorStr
            res = False
        End If

        prmEmbarque = Nothing
		prmDetalleEmbarque = Nothing

		Return res
	End Function

    ''' <summary>
    ''' Disables the close button when the shipment already has picking records of this query type.
    ''' A query error leaves the button unchanged.
    ''' </summary>
    Private Sub ValidaEmbarque()
        Dim prmRegistroSurtido As New RegistroSurtido_Class
        Dim dtsRegistroSurtido As DataSet
        Dim dtbRegistroSurtido As DataTable

        prmRegistroSurtido.IDEmbarque = txtEmbarque.Text

        dtsRegistroSurtido = prmRegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.DatosEmbarqueRemision)
        If Not prmRegistroSurtido.Err Then
            dtbRegistroSurtido = dtsRegistroSurtido.Tables(0)
            If dtbRegistroSurtido.Rows.Count > 0 Then
                'Si existe en el catalogo de cierre entonces se cierra el embarque
                cmdCierre.Disabled = True
            End If
        End If

		If Not dtsRegistroSurtido Is Nothing Then
			dtsRegistroSurtido.Dispose()
			dtsRegistroSurtido = Nothing
		End If

		If Not dtbRegistroSurtido Is Nothing Then
			dtbRegistroSurtido.Dispose()
			dtbRegistroSurtido = Nothing
		End If
	End Sub

	''' <summary>
	''' Hides weight and volume for shipments without a unit; other types keep the controls as
	''' declared in the markup.
	''' </summary>
	Private Sub ValidaTipoEmbarque()
		If CInt(txtIDTipoEmbarque.Text) = TipoEmbarque.SinUnidad Then
			lblPesoVolumen.Visible = False
			txtPeso.Visible = False
			lblDiagonal.Visible = False
			txtVolumen.Visible = False
		End If
	End Sub

	''' <summary>
	''' Loads the detail outside any transaction and shows zero values as empty boxes. For example,
	''' Peso 0 leaves txtPeso blank and IDAnden 5 shows "5". A blank txtAndenID later makes Anden
	''' skip releasing the dock.
	''' </summary>
	Private Sub InicializaForma()
		Dim prmDetalleEmbarque As New DetalleEmbarque_Class

		prmDetalleEmbarque.IDEmbarque = txtEmbarque.Text.Trim
		prmDetalleEmbarque.IDDetalleEmbarque = CLng(txtDetEmbarque.Text)
		prmDetalleEmbarque.SeleccionaProceso()
		If prmDetalleEmbarque.Err Then
			DisplayError(Me, prmDetalleEmbarque.ErrorStr, False)
			Exit Sub
		Else
			txtPeso.Text = CStr(IIf(prmDetalleEmbarque.Peso = 0, Nothing, prmDetalleEmbarque.Peso))
			txtVolumen.Text = CStr(IIf(prmDetalleEmbarque.Volumen = 0, Nothing, prmDetalleEmbarque.Volumen))
			txtTipoUnidadIDAnt.Text = CStr(IIf(prmDetalleEmbarque.IDTipoTransporte = 0, Nothing, prmDetalleEmbarque.IDTipoTransporte))
			txtUnidadIDAnt.Text = CStr(IIf(prmDetalleEmbarque.IDUnidadTransporte = 0, Nothing, prmDetalleEmbarque.IDUnidadTransporte))
			txtAndenID.Text = CStr(IIf(prmDetalleEmbarque.IDAnden = 0, Nothing, prmDetalleEmbarque.IDAnden))
			txtAndenDesc.Text = prmDetalleEmbarque.NombreAnden

			ValidaTipoEmbarque()
		End If

		prmDetalleEmbarque = Nothing
	End Sub

    ''' <summary>
    ''' Reverses EscribeValores, reading the same four per-user keys built from the request path.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim prmVariablesPC = New VariablesPC_Class

        txtEmbarque.Text = prmVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDEmbarque")
		txtDetEmbarque.Text = prmVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDDetalleEmbarque")
		txtIDTipoEmbarque.Text = prmVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDTipoEmbarque")
		txtBodegaID.Text = prmVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDBodega")

		prmVariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' State 4 enables only the cancel-picking button, 6 enables only the close button, and any
    ''' other state or a query error disables both.
    ''' </summary>
    Private Sub EstadoDelEmbarque()
        Dim clsDetalleEmbarque As New DetalleEmbarque_Class

        clsDetalleEmbarque.IDEmbarque = txtEmbarque.Text
		clsDetalleEmbarque.IDDetalleEmbarque = CLng(txtDetEmbarque.Text)
        clsDetalleEmbarque.SeleccionaProceso()

        If Not clsDetalleEmbarque.Err Then
            Select Case clsDetalleEmbarque.IDEstadoEmbarque
                Case 4
                    cmdCancelaSurtido.Disabled = False
                    cmdCierre.Disabled = True
                Case 6
                    cmdCancelaSurtido.Disabled = True
                    cmdCierre.Disabled = False
                Case Else
                    cmdCancelaSurtido.Disabled = True
                    cmdCierre.Disabled = True
            End Select
        Else
            cmdCancelaSurtido.Disabled = True
            cmdCierre.Disabled = True
            DisplayError(Me, clsDetalleEmbarque.ErrorStr, False)
        End If

        clsDetalleEmbarque = Nothing
    End Sub

	''' <summary>
	''' The presence of embarqueID in the query string decides the key source. The other three
	''' parameters go through CLng/CInt and throw when missing. EstadoDelEmbarque runs after
	''' ValidaEmbarque and sets cmdCierre.Disabled in every branch, so its value is the one that
	''' remains.
	''' </summary>
	Private Sub Inicializa()
		If Not Me.Page.Request.QueryString.Get("embarqueID") = Nothing Then
			txtEmbarque.Text = Me.Page.Request.QueryString.Get("embarqueID").Trim
			txtDetEmbarque.Text = CLng(Me.Page.Request.QueryString.Get("detalleEmbarqueID"))
			txtIDTipoEmbarque.Text = CInt(Me.Page.Request.QueryString.Get("tipoEmbarqueID"))
			txtBodegaID.Text = CLng(Me.Page.Request.QueryString.Get("BodegaID"))
		Else
			ObtieneValores()
		End If

		' Both descriptions need txtIDTipoEmbarque and txtBodegaID already filled by either key
		' source.
		txtNombreTipoEmbarque.Text = EntidadC_Class.readIndex(CInt(txtIDTipoEmbarque.Text), LORSANIX.EntidadC_Class.Entidad.TipoEmbarque)
		txtBodegaDesc.Text = Bodega_Class.readIndex(CLng(txtBodegaID.Text))
		InicializaForma()
		refreshGrid()
		ValidaEmbarque()
        EstadoDelEmbarque()
    End Sub

    ''' <summary>
    ''' On postback the cookie is removed through EliminaCookie before validation. Users without the
    ''' close-shipments option, checked against their session role, are redirected to the
    ''' invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim prmSeguridad As New Seguridad_Class
		If Me.Page.IsPostBack Then prmSeguridad.EliminaCookie(Me.Page)
        If Not prmSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), LORSANIX.Permiso.Menu, LORSANIX.Menu.Salidas, _
                                LORSANIX.SubMenu.Salidas_Relaciones, LORSANIX.Opcion.Salidas_Relaciones_CierreEmbarques) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        prmSeguridad = Nothing
    End Sub

	''' <summary>
	''' Permissions are checked on every request, while initialization runs only on the first load
	''' and later postbacks rely on control state. lblUsuario is set before Inicializa because
	''' ObtieneValores keys its lookups by it.
	''' </summary>
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
		If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If

    End Sub

    ''' <summary>
    ''' Passes the column's SortExpression, which refreshGrid maps and toggles.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The footer is bound after all data items, so DGDatos.Items.Count at that point is the number
    ''' of rows bound on the current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub cmdCierre_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCierre.ServerClick
        Cierre()
    End Sub

    Private Sub cmdCancelaSurtido_ServerClick(sender As Object, e As EventArgs) Handles cmdCancelaSurtido.ServerClick
        CancelaSurtido()
    End Sub

End Class
