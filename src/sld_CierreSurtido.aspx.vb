' Runs the page that closes one shipment detail after picking: it loads the detail and its lines
' into a sortable grid, then closes it when the close button is pressed. The close path first runs
' optional pre-checks (a sorter check for one subproject, and a stored procedure when non-loading
' exit types are present). It then runs detail update, closure, dock release and transport-unit
' reassignment inside one database transaction that Procesa commits or rolls back. Only after a
' commit does it send customer emails, run the export interface and update TMS. The _Err/_ErrorStr
' pair carries the first failure from step to step, so each later step is skipped once it is set.
Option Explicit On 

Imports System.Configuration
Imports System.Web
Imports System.Threading
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class sld_CierreSurtido
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared error flag for the close workflow; each step checks it before running and records its
    ''' own failure here, and Procesa clears it only after a successful commit.
    ''' </summary>
    Private _Err As Boolean
    ''' <summary>
    ''' Text of the first recorded failure, shown to the user by Cierre or the validation functions.
    ''' </summary>
    Private _ErrorStr As String

    ''' <summary>
    ''' Values are used as list positions when preselecting the load-sequence combo in LlenaCombos.
    ''' </summary>
    Private Enum TipoSecuenciaCarga
        Destino = 0
        Documento = 1
        Partida = 2
    End Enum
    ''' <summary>
    ''' Compared against the numeric type held in txtIDTipoEmbarque to decide whether transport
    ''' fields are hidden.
    ''' </summary>
    Private Enum TipoEmbarque
        SinUnidad = 2
    End Enum

    ''' <summary>
    ''' Used as a list index for the grouping combo, so it depends on the order in which the entries
    ''' are loaded.
    ''' </summary>
    Private Enum TipoAgrupacion
        Consolidado = 0
        Secuencia = 1
    End Enum

    ''' <summary>
    ''' Compared with the detail's stored state code to refuse closing a detail that is already
    ''' closed.
    ''' </summary>
    Private Enum EstadoEmbarque
        Cerrado = 7
    End Enum

    ''' <summary>
    ''' Transport unit states that the assignment methods switch between when a unit is taken or
    ''' released.
    ''' </summary>
    Private Enum EstadoUnidadTransporte
        SinAsignar = 1
        Asignado = 2
    End Enum

    Private Enum EstadoAnden
        Libre = 1
        Ocupado = 2
    End Enum

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs the export interface for this shipment detail and retries only on transient failures.
    ''' With a busy, deadlock or timeout message, it waits 2 seconds and calls again, up to 5 more
    ''' times, so at most 6 calls and about 10 seconds of waiting. Any other error message ends the
    ''' loop at once, and the last error is shown if none of the calls succeeded.
    ''' </summary>
    Private Sub Interfaz()
        Dim i As New Interfaz_Class
        Dim iCiclos As Integer

        ' Export option passed to the interface before the call; its meaning lives in
        ' Interfaz_Class.
        i.OpcionExportacionEmbarque = 2

        i.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoSalidaExportacion, txtEmbarque.Text, txtDetEmbarque.Text)
        If i.Err Then
            For iCiclos = 0 To 4
                If InStr(i.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 Or _
                   InStr(i.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 Or _
                   InStr(i.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0 Then
                    Thread.Sleep(2000)
                    i.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoSalidaExportacion, txtEmbarque.Text, txtDetEmbarque.Text)
                    If Not i.Err Then
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next
            If i.Err Then
                Common_Class.DisplayError(Me, i.ErrorStr, False)
            End If
        End If
        i = Nothing
    End Sub

    ''' <summary>
    ''' Ends the transaction shared by the close steps: it commits when no step failed and rolls
    ''' back otherwise. If the commit fails, its message is kept and a rollback is tried. A failed
    ''' rollback overwrites the message, so the user sees the last database error.
    ''' </summary>
    Private Sub Procesa(ByVal TransaccionDB)
        If Not _Err Then
            TransaccionDB.commit()
            If TransaccionDB.Err = False Then
                ' A clean commit resets the error state so the post-commit steps in Cierre run.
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
    ''' Persists the four identifiers that define this page under keys built from user, page path
    ''' and a suffix. ObtieneValores reads the same keys back, so the suffixes in both methods must
    ''' match.
    ''' </summary>
    Private Sub EscribeValores()
        Dim v As New VariablesPC_Class

        v.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDEmbarque", Me.txtEmbarque.Text)
        v.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDetalleEmbarque", Me.txtDetEmbarque.Text)
        v.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDTipoEmbarque", Me.txtIDTipoEmbarque.Text)
        v.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", Me.txtBodegaID.Text)
        If v.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' Rebinds the grid for the current shipment detail. It uses the sort stored in ViewState by a
    ''' previous header click, or the default document/line/subline order on first load. lblSort is
    ''' only overwritten with the default when no sort was ever chosen.
    ''' </summary>
    Private Sub refreshGrid()
        Dim d As New DetalleSalida_Class
        Dim ds As DataSet

        d.CampoOrdena = "DetS.IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = d.CampoOrdena
        d.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            d.CampoOrdena = CStr(ViewState("CampoOrdena"))
            d.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        d.IDEmbarque = Me.txtEmbarque.Text.Trim
        ' CLng throws if the detail text box is empty or not numeric, so the detail id must
        ' already be set.
        d.IDDetalleEmbarque = CLng(Me.txtDetEmbarque.Text)
        ds = d.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeDetalleEmbarque)

        If d.Err Then
            Common_Class.DisplayError(Me, d.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            Me.DGDatos.DataBind()
            ' Values are stored only after a successful bind, so a failed query leaves the
            ' previous stored values.
            Me.EscribeValores()
        End If
        d = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Handles a header click: short sort names are mapped to the table-qualified columns the query
    ''' expects, and anything else is passed through as given.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        'Se le está pasando el nombre del campo a ordenar
        Dim d As New DetalleSalida_Class
        Dim ds As DataSet

        Select Case _CampoOrdena
            Case "IDDocumentoSalida"
                d.CampoOrdena = "DetS.IDDocumentoSalida"
            Case "IDDestino"
                d.CampoOrdena = "DS.IDDestino"
            Case "IDProducto"
                d.CampoOrdena = "DetS.IDProducto"
            Case Else
                d.CampoOrdena = _CampoOrdena
        End Select
        ' lblSort holds the raw expression of the last ascending sort. Example: the first click on
        ' IDProducto sorts ASC and stores it, a second click sorts DESC and clears the label, and
        ' a third goes back to ASC.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            d.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            d.TipoOrdena = "ASC"
        End If
        ' Saved so later rebinds without a header click (refreshGrid with no argument) keep this
        ' order.
        ViewState("CampoOrdena") = d.CampoOrdena
        ViewState("TipoOrdena") = d.TipoOrdena
        d.IDEmbarque = Me.txtEmbarque.Text.Trim
        d.IDDetalleEmbarque = CLng(Me.txtDetEmbarque.Text)
        ds = d.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeDetalleEmbarque)
        If d.Err Then
            Common_Class.DisplayError(Me, d.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            Me.DGDatos.DataBind()
            Me.EscribeValores()
        End If
        d = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Swaps the detail's unit for a different one, using the command of the shared transaction.
    ''' The new unit must still be unassigned, otherwise an error names it as taken. After it is
    ''' marked assigned, the previous unit from txtUnidadIDAnt is loaded and set back to unassigned.
    ''' Any failure is copied into the shared error state so Cierre rolls everything back.
    ''' </summary>
    Private Sub CambioUnidadTransporte(ByVal _UnidadTransporte As UnidadTransporte_Class)
        _UnidadTransporte.IDUnidadTransporte = CLng(Me.txtUnidadID.Text)
        _UnidadTransporte.SeleccionaProceso()
        If Not _UnidadTransporte.Err Then
            If _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.SinAsignar Then
                _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.Asignado
                _UnidadTransporte.Modifica()
                If Not _UnidadTransporte.Err Then
                    'Si la unidad de transporte se asigno, entonces liberamos la unidad de transporte que tenía el embarque antes de esta asignación.
                    _UnidadTransporte.IDUnidadTransporte = CLng(Me.txtUnidadIDAnt.Text)
                    'NOTA: Asumimos en este punto que la informacion que se recupera pertenece a IDEstadoUnidadTransporte = 1 'SinAsignar y que debemos liberar esta UnidadTransporte.
                    _UnidadTransporte.SeleccionaProceso()
                    If Not _UnidadTransporte.Err Then
                        _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.SinAsignar
                        _UnidadTransporte.Modifica()
                        If _UnidadTransporte.Err Then
                            _Err = _UnidadTransporte.Err
                            _ErrorStr = _UnidadTransporte.ErrorStr
                        End If
                    Else
                        _Err = _UnidadTransporte.Err
                        _ErrorStr = _UnidadTransporte.ErrorStr
                    End If
                Else
                    _Err = _UnidadTransporte.Err
                    _ErrorStr = _UnidadTransporte.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = "La unidad de transporte " & Me.txtUnidadID.Text & " ya se encuentra asignada por otro usuario"
            End If
        Else
            _Err = _UnidadTransporte.Err
            _ErrorStr = _UnidadTransporte.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Used when the detail had no unit before: it marks the chosen unit as assigned. If the unit
    ''' is already assigned, nothing changes and no error is raised, unlike the swap case.
    ''' </summary>
    Private Sub UnidadTransporteDesasignada(ByVal _UnidadTransporte As UnidadTransporte_Class)
        _UnidadTransporte.IDUnidadTransporte = CLng(Me.txtUnidadID.Text)
        _UnidadTransporte.SeleccionaProceso()
        If Not _UnidadTransporte.Err Then
            If _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.SinAsignar Then
                _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.Asignado
                _UnidadTransporte.Modifica()
                If _UnidadTransporte.Err Then
                    _Err = _UnidadTransporte.Err
                    _ErrorStr = _UnidadTransporte.ErrorStr
                End If
            End If
        Else
            _Err = _UnidadTransporte.Err
            _ErrorStr = _UnidadTransporte.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Used when the unit was cleared on the form: it loads the previous unit and frees it, but
    ''' only if it is still marked assigned.
    ''' </summary>
    Private Sub UnidadTransporteAsignada(ByVal _UnidadTransporte As UnidadTransporte_Class)
        _UnidadTransporte.IDUnidadTransporte = CLng(Me.txtUnidadIDAnt.Text)
        _UnidadTransporte.SeleccionaProceso()
        If Not _UnidadTransporte.Err Then
            If _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.Asignado Then
                _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.SinAsignar
                _UnidadTransporte.Modifica()
                If _UnidadTransporte.Err Then
                    _Err = _UnidadTransporte.Err
                    _ErrorStr = _UnidadTransporte.ErrorStr
                End If
            End If
        Else
            _Err = _UnidadTransporte.Err
            _ErrorStr = _UnidadTransporte.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Picks the unit action from the current and previous unit ids. With both empty nothing
    ''' happens; with only the previous one it frees it; with only the current one it assigns it.
    ''' With both present and different it swaps them. Example: previous 12 and current 15 swaps,
    ''' while 12 and 12 does nothing.
    ''' </summary>
    Private Sub UnidadTransporte(ByVal TransaccionDB)        'Para que esto funcione, debe venir con un embarque-Detalle asignado
        Dim oUnidadTransporte As New UnidadTransporte_Class

        oUnidadTransporte.Comando = TransaccionDB.cmd
        If Me.txtUnidadID.Text = Nothing And Me.txtUnidadIDAnt.Text = Nothing Then
            _Err = False
            _ErrorStr = Nothing
        ElseIf Me.txtUnidadID.Text = Nothing And Not Me.txtUnidadIDAnt.Text = Nothing Then
            'Hay que desasignar
            UnidadTransporteAsignada(oUnidadTransporte)
        ElseIf Not Me.txtUnidadID.Text = Nothing And Me.txtUnidadIDAnt.Text = Nothing Then
            'Esto se lleva a asignada porque se está asignando una unidad a un embarque que no tenía.
            UnidadTransporteDesasignada(oUnidadTransporte)
        ElseIf Not Me.txtUnidadID.Text = Nothing And Not Me.txtUnidadIDAnt.Text = Nothing Then
            'Hay que cambiar
            If CLng(Me.txtUnidadID.Text) <> CLng(Me.txtUnidadIDAnt.Text) Then
                CambioUnidadTransporte(oUnidadTransporte)
            End If
        End If
        oUnidadTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Frees the detail's dock when one is set, by writing state 1 within the shared transaction;
    ''' with no dock id the step is a no-op.
    ''' </summary>
    Private Sub Anden(ByVal TransaccionDB)        'VALIDAR SI SE HA LLEGADO A CONFIRMAR
        Dim oAnden As New Anden_Class

        oAnden.Comando = TransaccionDB.cmd
        If Me.txtAndenID.Text <> Nothing Then
            oAnden.IDBodega = CLng(Me.txtBodegaID.Text)
            oAnden.IDAnden = CLng(Me.txtAndenID.Text)
            oAnden.SeleccionaProceso()
            If Not oAnden.Err Then
                oAnden.IDEstadoAnden = 1 'Libre
                oAnden.Modifica()
                If oAnden.Err Then
                    _Err = oAnden.Err 'Nada más asignamos el spErr a Err por si nos vuelve a pasar por aquí
                    _ErrorStr = oAnden.ErrorStr
                End If
            Else
                _Err = oAnden.Err
                _ErrorStr = oAnden.ErrorStr
            End If
        End If
        oAnden = Nothing
    End Sub

    ''' <summary>
    ''' Delegates the actual closure to CierreEmbarque_Class, passing the shared transaction so it
    ''' commits or rolls back together with the other steps.
    ''' </summary>
    Private Sub CierreEmbarque(ByVal _IDUsuario As String, ByVal _IDRol As Integer, ByVal _TransaccionDB As Object)
        Dim c As New CierreEmbarque_Class
        Dim IDBodega As Long = CLng(Me.txtBodegaID.Text)
        Dim Cia As Long = CLng(Session("Cia"))
        Dim IDEmbarque As String = Me.txtEmbarque.Text.Trim
        Dim IDDetalleEmbarque As Integer = CLng(Me.txtDetEmbarque.Text)

        c.Cierre(IDBodega, Cia, IDEmbarque, IDDetalleEmbarque, _IDUsuario, _IDRol, _TransaccionDB)
        If c.Err Then
            _Err = c.Err
            _ErrorStr = c.ErrorStr
        End If
        c = Nothing
    End Sub

    Private Sub Presentaciones(ByVal TransaccionDB)
        Dim Sql As String
        Dim DBOrigen As Object = TipoDB("strConnSQL")
        Dim DBDestino As Object
        Dim TransaccionInterfaz As Object
        Dim ItemCount As Integer
        Dim DSPresentaciones As DataSet

        '*** Tomamos la informacion de las presentaciones
        Sql = "SELECT DetalleSalida.IDDocumentoSalida as 'IDDocumentoSalida', DetalleSalida.IDDetalleSalida as 'IDDetalleSalida', " & _
              "DetalleSalida.IDProducto as 'IDProducto', IDUnidadProducto as 'IDUnidadProducto', HistTransConjunto.CajaxConjunto as 'CajaxConjunto', " & _
              "HistTransConjunto.UnidadXCaja as 'UnidadXCaja',HistTransConjunto.Cantidad as 'Cantidad', " & _
              "IDEmbarque, HistTransConjunto.IDConjunto as 'pallet' FROM DetalleSalida " & _
              "JOIN Producto ON DetalleSalida.IDProducto = Producto.IDProducto " & _
              "JOIN HistTransConjunto ON DetalleSalida.IDDocumentoSalida = HistTransConjunto.IDDocumentoSalida " & _
              "AND HistTransConjunto.IDDetalleSalida=DetalleSalida.IDDetalleSalida AND HistTransConjunto.IDTipoTransaccion=7 " & _
              "WHERE IDEmbarque='" & Me.txtEmbarque.Text.Trim.Replace("'", "''") & "' AND IDDetalleEmbarque=" & CLng(Me.txtDetEmbarque.Text)
        DSPresentaciones = DBOrigen.SeleccionaDB(Sql, "DetalleSalida", TransaccionDB.cmd)

        '*** Guardamos la informacion en DetallePresentaciones
        TransaccionInterfaz = TipoTransaccionDB("strConnInterfaz")
        For ItemCount = 0 To DSPresentaciones.Tables.Item(0).Rows.Count - 1
            DBDestino = TipoDB("strConnInterfaz")
            Sql = "INSERT INTO DetallePresentaciones VALUES('" & DSPresentaciones.Tables.Item(0).Rows(ItemCount).Item("IDDocumentoSalida") & "', '" & _
                   DSPresentaciones.Tables.Item(0).Rows(ItemCount).Item("IDDetalleSalida") & "', '" & DSPresentaciones.Tables.Item(0).Rows(ItemCount).Item("IDProducto") & "', '" & _
                   DSPresentaciones.Tables.Item(0).Rows(ItemCount).Item("CajaxConjunto") & "', '" & DSPresentaciones.Tables.Item(0).Rows(ItemCount).Item("UnidadXCaja") & "', '" & _
                   DSPresentaciones.Tables.Item(0).Rows(ItemCount).Item("Cantidad") & "', '1', " & _
                   "GETDATE(), '', '" & DSPresentaciones.Tables.Item(0).Rows(ItemCount).Item("IDUnidadProducto") & "', '" & DSPresentaciones.Tables.Item(0).Rows(ItemCount).Item("IDEmbarque") & "', '" & DSPresentaciones.Tables.Item(0).Rows(ItemCount).Item("pallet") & "')"
            DBDestino.EjecutaDB(Sql, TransaccionInterfaz.cmd)
            If DBDestino.Err Then
                _Err = DBDestino.Err
                _ErrorStr = DBDestino.ErrorStr
                DBDestino = Nothing
            End If
            DBDestino = Nothing
        Next
        TransaccionInterfaz.Commit()
        TransaccionInterfaz = Nothing
        If _Err Then
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If
    End Sub

    ''' <summary>
    ''' Reloads the detail inside the transaction and stops the close if it is already closed,
    ''' disabling the button so it cannot be retried. Otherwise it copies the transport type and
    ''' unit from the form when they are filled in, and saves. Empty boxes keep the stored values.
    ''' </summary>
    Private Sub DetalleEmbarque(ByVal TransaccionDB)        'VALIDAR SI SE HA LLEGADO A CONFIRMAR
        Dim DE As New DetalleEmbarque_Class

        DE.Comando = TransaccionDB.cmd
        DE.IDEmbarque = Me.txtEmbarque.Text.Trim
        DE.IDDetalleEmbarque = Me.txtDetEmbarque.Text
        DE.SeleccionaProceso()
        If Not DE.Err Then
            If DE.IDEstadoEmbarque = EstadoEmbarque.Cerrado Then
                _Err = True : _ErrorStr = "El embarque " & Me.txtEmbarque.Text.Trim & " ya se encuentra cerrado"
                Me.cmdCierre.Disabled = True
            Else
                If Me.txtTipoUnidadID.Text <> Nothing Then
                    DE.IDTipoTransporte = CLng(Me.txtTipoUnidadID.Text)
                End If
                If Me.txtUnidadID.Text <> Nothing Then
                    DE.IDUnidadTransporte = CLng(Me.txtUnidadID.Text)
                End If
                DE.Modifica()
                If DE.Err Then
                    _Err = DE.Err
                    _ErrorStr = DE.ErrorStr
                End If
            End If
        Else
            _Err = DE.Err
            _ErrorStr = DE.ErrorStr
        End If
        DE = Nothing
    End Sub

    ''' <summary>
    ''' Runs the close steps in a fixed order on one transaction: detail check and update, closure,
    ''' dock release, then unit assignment. Each runs only if the previous ones left _Err clear, and
    ''' Procesa then commits or rolls back once.
    ''' </summary>
    Private Sub Cierre()
        Dim iIDRol As Integer = CInt(Session("Rol"))
        Dim sIDUsuario As String = Me.lblUsuario.Text.Trim
        Dim cc As New ConfiguracionCompania_Class
        Dim TransaccionDB

        TransaccionDB = TipoTransaccionDB("strConnSQL")
        'DetalleEmbarque 
        DetalleEmbarque(TransaccionDB)
        If Not _Err Then
            CierreEmbarque(sIDUsuario, iIDRol, TransaccionDB)
            If Not _Err Then
                Anden(TransaccionDB)
                If Not _Err Then
                    UnidadTransporte(TransaccionDB)
                End If
            End If
        End If
        Procesa(TransaccionDB)

        ' Notification, interface and TMS update run after the commit, so their failures are shown
        ' but do not undo the closure.
        If Not _Err Then
            'La notificación se debe de realizar cuando ya se haya terminado de mandar el embarque al sacarlo.
            MandarNotificacion(Me.txtEmbarque.Text.Trim, CLng(Me.txtDetEmbarque.Text), Me.txtBodegaID.Text)
            'Interfaz
            Me.Interfaz()
            Common_Class.DisplayMsg(Me, "Cierre", "Cierre completado con exito", False)
            Me.cmdCierre.Disabled = True
            'Mandamos el actualizar los detalles al TMS de soloembarques
            cc.IDCompania = CLng(Session("Cia"))
            cc.SeleccionaProceso()
            ' The TMS update runs only when the company configuration has the exact value "SI".
            If cc.VinculadoTMS = "SI" Then
                ActualizaDetallesTMS()
            End If
        Else
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If
        TransaccionDB = Nothing
        cc = Nothing
    End Sub

    ''' <summary>
    ''' Sends one acknowledgement email per distinct exit document in the detail. It covers only
    ''' documents whose exit type has alerts set to "SI" for this warehouse and company, and whose
    ''' destination has an email address. Each mail carries a Spanish then an English body, a table
    ''' of the document's lines with their total, and a generated PDF attachment that is deleted
    ''' afterwards.
    ''' </summary>
    Private Sub MandarNotificacion(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByVal _IDBodega As Long)
        '*** Ver si se mandan correos, segun la bandera de cada cliente
        Dim nifi As New ConfiguracionSurtido_Class
        Dim d As New DocumentoSalida_Class
        Dim de As New DetalleSalida_Class
        Dim r As New ReportePDF_Class
        Dim dtMatrizDeta As DataTable, dsMatrizDeta As DataSet, dtMatriz As DataTable
        Dim dest As New Destino_Class
        Dim sCorreoBody As String = Nothing
        Dim sCorreoBodySP As String = Nothing
        Dim tTabla As String = Nothing
        Dim iCiclos As Integer, iCiclosDet As Integer
        Dim mySalida As String
        Dim dblTotal As Double = 0
        Dim imageFilePath As String = "AcuseRecibo_"
        Dim docsEnviados As New List(Of String)

        '*** Creamos el acuse
        de.IDEmbarque = _IDEmbarque
        de.IDDetalleEmbarque = _IDDetalleEmbarque
        dsMatrizDeta = de.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeDetalleEmbarque)
        If Not de.Err Then
            dtMatriz = dsMatrizDeta.Tables(0)
            For iCiclos = 0 To dtMatriz.Rows.Count - 1
                mySalida = dtMatriz.Rows(iCiclos)("IDDocumentoSalida")
                dblTotal = 0
                ' docsEnviados skips documents already handled, since the detail query returns one
                ' row per line and a document usually has several lines.
                If mySalida <> Nothing AndAlso Not docsEnviados.Contains(mySalida) Then
                    docsEnviados.Add(mySalida)
                    dtMatrizDeta = Nothing
                    d.IDDocumentoSalida = mySalida
                    d.SeleccionaProceso()
                    If Not d.Err Then
                        nifi.IDBodega = _IDBodega
                        nifi.IDCompania = CLng(Session("Cia"))
                        nifi.IDTipoSalida = d.IDTipoSalida
                        nifi.SeleccionaProceso()
                        If Not nifi.Err Then
                            If nifi.EnviarAlerta = "SI" Then
                                dest.IDDestino = d.IDDestino
                                dest.SeleccionaProceso()
                                If Not dest.Err Then
                                    If dest.CorreoElectronico <> Nothing Then
                                        '*** Creamos el cuerpo del correo
                                        sCorreoBody = "<h1>" & dest.Nombre & ",</h1><br>"
                                        sCorreoBody = sCorreoBody & "Estimado cliente.<br>"
                                        sCorreoBody = sCorreoBody & "Le informamos que se realizó el surtido de los productos referenciados al documento de salida <b>" & mySalida & "</b> que contiene las siguientes mercancías.<br>"
                                        sCorreoBody = sCorreoBody & "No. De Embarque: <b>" & _IDEmbarque & "</b><br>"
                                        sCorreoBody = sCorreoBody & "Documento de referencia: <b>" & d.DocumentoReferencia & "</b><br>"
                                        sCorreoBody = sCorreoBody & "Otro documento: <b>" & d.DocumentoAlternativo & "</b><br><br>"

                                        sCorreoBodySP = "Dear Customer.<br>"
                                        sCorreoBodySP = sCorreoBodySP & "Please note that the assortment of products referenced to the output document was made <b>" & mySalida & "</b> containing the following goods.<br>"
                                        sCorreoBodySP = sCorreoBodySP & "Shipping number: <b>" & _IDEmbarque & "</b><br>"
                                        sCorreoBodySP = sCorreoBodySP & "Reference document: <b>" & d.DocumentoReferencia & "</b><br>"
                                        sCorreoBodySP = sCorreoBodySP & "Another document: <b>" & d.DocumentoAlternativo & "</b><br><br>"

                                        ' Writes the PDF whose name is built from the prefix,
                                        ' document and warehouse; the same name is attached and
                                        ' then deleted below.
                                        r.AcuseEmbarque(mySalida, _IDEmbarque, _IDDetalleEmbarque, _IDBodega, dest.Nombre, CStr(Session("CiaDesc")), imageFilePath)

                                        dtMatrizDeta = Nothing
                                        de.IDEmbarque = _IDEmbarque
                                        de.IDDetalleEmbarque = _IDDetalleEmbarque
                                        ' Reuses the same DetalleSalida_Class instance, now
                                        ' narrowed to this document, so only its lines appear in
                                        ' the table.
                                        de.IDDocumentoSalida = mySalida
                                        dtMatrizDeta = de.SeleccionaBuscaEmbarque.Tables(0)
                                        tTabla = Nothing
                                        If dtMatrizDeta.Rows.Count > 0 Then
                                            tTabla = "<style>" & _
                                                     "table tr:nth-child(2n) {" & _
                                                     "background: #87CEEB;} " & _
                                                     "table tr:nth-child(2n+1){" & _
                                                     vbTab & "background: #ADD8E6;" & _
                                                     "} " & _
                                                     "table.header tr:not(:first-child):hover, " & _
                                                     "table:not(.header) tr:hover { " & _
                                                     vbTab & "background:#E0FFFF; " & _
                                                     "}" & _
                                                     "</style>"
                                            tTabla = tTabla & "<table border='1'><tr><th>Producto</th><th>Nombre</th><th>Lote</th><th>Cantidad</th><th>Estado</th><th>Unidad</th></tr>"
                                            For iCiclosDet = 0 To dtMatrizDeta.Rows.Count - 1
                                                tTabla = tTabla & "<tr>"
                                                tTabla += "<td>" & dtMatrizDeta.Rows(iCiclosDet)("IDProducto") & "</td>"
                                                tTabla += "<td>" & dtMatrizDeta.Rows(iCiclosDet)("NombreProducto") & "</td>"
                                                tTabla += "<td>" & dtMatrizDeta.Rows(iCiclosDet)("Lote") & "</td>"
                                                ' Shows the loaded quantity, falling back to the
                                                ' picked quantity when nothing was loaded (DBNull).
                                                ' Example: lines with loaded DBNull/picked 5 and
                                                ' loaded 3 show 5 and 3 and give a total of 8.
                                                tTabla += "<td>" & IIf(IsDBNull(dtMatrizDeta.Rows(iCiclosDet)("CantidadCargada")), dtMatrizDeta.Rows(iCiclosDet)("CantidadSurtida"), dtMatrizDeta.Rows(iCiclosDet)("CantidadCargada")) & "</td>"
                                                tTabla += "<td>" & dtMatrizDeta.Rows(iCiclosDet)("NombreEstadoCalidad") & "</td>"
                                                tTabla += "<td>" & dtMatrizDeta.Rows(iCiclosDet)("IDUnidadMedidaSalida") & "</td>"
                                                tTabla += "</tr>"
                                                dblTotal += CDbl(IIf(IsDBNull(dtMatrizDeta.Rows(iCiclosDet)("CantidadCargada")), dtMatrizDeta.Rows(iCiclosDet)("CantidadSurtida"), dtMatrizDeta.Rows(iCiclosDet)("CantidadCargada")))
                                            Next
                                            tTabla += "</table>"
                                        End If
                                        ' When the document has no lines, tTabla stays Nothing and
                                        ' the mail shows only a total of 0.
                                        sCorreoBody += tTabla
                                        sCorreoBodySP += tTabla
                                        sCorreoBody = sCorreoBody & "Total: " & dblTotal.ToString & "<br>"
                                        sCorreoBodySP = sCorreoBodySP & "Total: " & dblTotal.ToString & "<br>"

                                        sCorreoBody = sCorreoBody & "Observación: " & d.Observacion & "<br><br>"
                                        sCorreoBodySP = sCorreoBodySP & "Observation: " & d.Observacion & "<br><br>"

                                        sCorreoBody = sCorreoBody & "Fecha: " & Format(Now(), "General Date") & "<br><br>"
                                        sCorreoBodySP = sCorreoBodySP & "Date: " & Format(Now(), "General Date") & "<br><br>"

                                        sCorreoBody = sCorreoBody & "<font size='1'>Este correo es informativo, favor de no responder a esta dirección de correo, ya que no se encuentra habilitada para recibir mensajes.</font><br>"
                                        sCorreoBodySP = sCorreoBodySP & "<font size='1'>This email is informative, please do not respond to this e-mail because it is not allowed to receive messages.</font>"

                                        sCorreoBody = sCorreoBody & "<br><hr><br>" & sCorreoBodySP
                                        Common_Class.MandaNotificacion(dest.CorreoElectronico, "Documento " & mySalida & " Surtido. Supplied", sCorreoBody, imageFilePath & mySalida & "_" & _IDBodega.ToString & ".pdf")
                                        Try
                                            ' The file is removed from the configured attachment
                                            ' folder; any delete error is ignored so the loop
                                            ' continues with the next document.
                                            System.IO.File.Delete(ConfigurationSettings.AppSettings.GetValues("strRutaArchivoAdjunto").GetValue(0) & imageFilePath & mySalida & "_" & _IDBodega.ToString & ".pdf")
                                        Catch myex As Exception

                                        End Try

                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        nifi = Nothing
        d = Nothing
        de = Nothing
        dtMatrizDeta = Nothing
        dest = Nothing
        sCorreoBody = Nothing
        sCorreoBodySP = Nothing : tTabla = Nothing
        r = Nothing
    End Sub

    ''' <summary>
    ''' Loads the grouping combo and, only if that succeeds, the load-sequence combo, then
    ''' preselects entries by position using the enum values. The selection is correct only while
    ''' the loaded lists keep that order.
    ''' </summary>
    Private Sub LlenaCombos()
        Dim ct As New EntidadC_Class(EntidadC_Class.Entidad.TipoAgrupacion)
        Dim ctsc As New EntidadC_Class(EntidadC_Class.Entidad.TipoSecuenciaCarga)

        ct.CargaComboDB(ddlTipoAgrupacion)
        If ct.Err Then
            Common_Class.DisplayError(Me, ct.ErrorStr, False)
        Else
            Me.ddlTipoAgrupacion.SelectedIndex = TipoAgrupacion.Secuencia
            'Tipo de Secuencia de Carga
            ctsc.CargaComboDB(ddlTipoSecuenciaCarga)
            If ctsc.Err Then
                Common_Class.DisplayError(Me, ctsc.ErrorStr, False)
            Else
                Me.ddlTipoSecuenciaCarga.SelectedIndex = TipoSecuenciaCarga.Destino
                lblSort.Text = "D.Nombre ASC"
            End If
        End If
        ct = Nothing : ctsc = Nothing
    End Sub

    ''' <summary>
    ''' For shipments of the no-unit type, weight/volume and transport controls are hidden. The
    ''' transport text boxes are shrunk to 1x1 through CambioTamano rather than hidden.
    ''' </summary>
    Private Sub ValidaTipoEmbarque()
        If CInt(Me.txtIDTipoEmbarque.Text) = TipoEmbarque.SinUnidad Then
            Me.lblPesoVolumen.Visible = False : Me.txtPeso.Visible = False : Me.lblDiagonal.Visible = False : Me.txtVolumen.Visible = False
            Me.lblTipoTransporte.Visible = False : Common_Class.CambioTamano(Me.txtTipoUnidadID, 1, 1) : Common_Class.CambioTamano(Me.txtTipoUnidadDesc, 1, 1) : Me.cmdTipoUnidadID.Visible = False
            Me.lblUnidadTransporte.Visible = False : Common_Class.CambioTamano(Me.txtUnidadID, 1, 1) : Common_Class.CambioTamano(Me.txtUnidadDesc, 1, 1) : Me.cmdUnidadID.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Fills the form from the stored detail, turning zero ids and measures into empty boxes, since
    ''' the close logic treats an empty box as "no value". The *Ant boxes keep the loaded transport
    ''' type and unit, so UnidadTransporte can compare them with what the user picked.
    ''' </summary>
    Private Sub InicializaForma()
        Dim DE As New DetalleEmbarque_Class

        '**** Cargamos el detalle del embarque del embarque
        DE.IDEmbarque = Me.txtEmbarque.Text.Trim
        DE.IDDetalleEmbarque = Me.txtDetEmbarque.Text
        DE.SeleccionaProceso()
        If DE.Err Then
            Common_Class.DisplayError(Me, DE.ErrorStr, False)
        Else
            Me.txtPeso.Text = IIf(DE.Peso = 0, Nothing, DE.Peso) : Me.txtVolumen.Text = IIf(DE.Volumen = 0, Nothing, DE.Volumen)

            Me.txtTipoUnidadID.Text = IIf(DE.IDTipoTransporte = 0, Nothing, DE.IDTipoTransporte)
            Me.txtTipoUnidadIDAnt.Text = IIf(DE.IDTipoTransporte = 0, Nothing, DE.IDTipoTransporte)
            Me.txtTipoUnidadDesc.Text = DE.NombreTipoTransporte

            Me.txtUnidadID.Text = IIf(DE.IDUnidadTransporte = 0, Nothing, DE.IDUnidadTransporte)
            Me.txtUnidadIDAnt.Text = IIf(DE.IDUnidadTransporte = 0, Nothing, DE.IDUnidadTransporte)
            Me.txtUnidadDesc.Text = DE.NombreUnidadTransporte

            Me.txtAndenID.Text = IIf(DE.IDAnden = 0, Nothing, DE.IDAnden)
            Me.txtAndenDesc.Text = DE.NombreAnden
            Me.ValidaTipoEmbarque()
        End If
        DE = Nothing
    End Sub

    ''' <summary>
    ''' Restores the page identifiers saved by EscribeValores, used when the page is opened without
    ''' a query string.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim v As New VariablesPC_Class

        Me.txtEmbarque.Text = v.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDEmbarque")
        Me.txtDetEmbarque.Text = v.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDetalleEmbarque")
        Me.txtIDTipoEmbarque.Text = v.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDTipoEmbarque")
        Me.txtBodegaID.Text = v.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        v = Nothing
    End Sub

    ''' <summary>
    ''' Query string values win when embarqueID is present; CLng/CInt then throw if the other three
    ''' parameters are missing or not numeric. Otherwise the values saved for this user and page are
    ''' restored.
    ''' </summary>
    Private Sub Inicializa()
        If Me.Page.Request.QueryString.Get("embarqueID") <> Nothing Then
            Me.txtEmbarque.Text = Me.Page.Request.QueryString.Get("embarqueID").Trim
            Me.txtDetEmbarque.Text = CLng(Me.Page.Request.QueryString.Get("detalleEmbarqueID"))
            Me.txtIDTipoEmbarque.Text = CInt(Me.Page.Request.QueryString.Get("tipoEmbarqueID"))
            Me.txtBodegaID.Text = CLng(Me.Page.Request.QueryString.Get("BodegaID"))
        Else
            Me.ObtieneValores()
        End If
        Me.txtNombreTipoEmbarque.Text = EntidadC_Class.readIndex(CInt(Me.txtIDTipoEmbarque.Text), EntidadC_Class.Entidad.TipoEmbarque)
        Me.txtBodegaDesc.Text = Bodega_Class.readIndex(CLng(Me.txtBodegaID.Text))
        '**** Inicializamos la forma
        Me.InicializaForma()
        Me.LlenaCombos()
        ' Runs after LlenaCombos, so on first load the grid's default sort replaces the label set
        ' there.
        Me.refreshGrid()
    End Sub

    ''' <summary>
    ''' On postback the security cookie is deleted before validation. A user without the
    ''' administrator permission on this screen and its sub-operations is redirected to the
    ''' invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        'Eliminamos la cookie y llamamos a la pagina con esta opcion para que no se metan por fuera
        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If
        If Not Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), Seguridad_Class.Pantallas.SeguimientoSurtido, Seguridad_Class.Tipo_Permiso.Administrador, SubTiposOperacion.DetallePackingList, SubTiposOperacion.DespachoManual) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Reads the BDHost setting from the configuration named in InterfazConfig into txtBDHost, and
    ''' reports success only when the read raised no error. The caller then takes the host from that
    ''' text box.
    ''' </summary>
    Private Function _ValorConfiguracionInterfaz() As String
        Dim strNombreConfiguracion As String = ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0) 'Se tiene que poner igual al nombre del ComboBox
        Dim _ReturnValue As Boolean = False

        '*** Leemos el valor de la configuración
        Me.txtBDHost.Text = Persistencia_Class._LeerConfiguracion(strNombreConfiguracion, "BDHost")
        If Not Persistencia_Class.Err Then
            _ReturnValue = True
        Else
            Common_Class.DisplayError(Me, Persistencia_Class.ErrStr, False)
        End If

        Return _ReturnValue
    End Function

    ''' <summary>
    ''' Calls the remission-closing stored procedure in the database named by _BDHost, passing the
    ''' trimmed shipment id. It is considered successful only when the procedure returns 1; any
    ''' other return value gives False.
    ''' </summary>
    Private Function _SPTerminaRemisionCamion(ByVal _BDHost As String) As Boolean
        Dim objHashTable As New Object
        Dim objParameters As New Collection
        Dim workParameter As SqlClient.SqlParameter
        Dim returnParameter As SqlClient.SqlParameter
        Dim strSP As String
        Dim result As Boolean = False
        Dim DB As Object = TipoDB("strConnSQL")

        workParameter = New SqlClient.SqlParameter("@IDEmbarque", SqlDbType.VarChar, 15, 1)
        returnParameter = New SqlClient.SqlParameter("RETURN_VALUE", SqlDbType.Int)
        workParameter.Value = Me.txtEmbarque.Text.Trim
        returnParameter.Direction = ParameterDirection.ReturnValue
        '*** Agregamos los parametros
        objParameters.Add(workParameter)
        objParameters.Add(returnParameter)
        'Hacemos la llamada al sp
        strSP = _BDHost & ".dbo.t_4U_Termina_Remision_Camion"
        DB.EjecutaSP(strSP, objParameters)
        If returnParameter.Value = 1 Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' Counts captured picking records of this shipment detail whose exit type is in the
    ''' ListaDoctosNoCarga setting, and returns True when there is at least one. On a query error it
    ''' sets the shared error and shows it; the caller then checks _Err so it does not close.
    ''' </summary>
    Private Function ValidaTipoSalida() As Boolean
        Dim rs As New RegistroSurtido_Class
        Dim slTipoSalida As String = ConfigurationSettings.AppSettings.GetValues("ListaDoctosNoCarga").GetValue(0)
        Dim myCount As Double

        rs.IDEmbarque = Me.txtEmbarque.Text
        rs.IDDetalleEmbarque = CInt(Me.txtDetEmbarque.Text)
        rs.IDTipoSalida = slTipoSalida
        'Averiguamos si en lo captura hay tipos de salida que no se carga(ajuste)
        myCount = rs.CuentaPorCondicion(RegistroSurtido_Class.OpcionCuenta.CuentaPorEmbarqueDetEmbarque)
        If rs.Err Then
            _Err = True
            _ErrorStr = rs.ErrorStr
            Common_Class.DisplayError(Me, rs.ErrorStr, False)
        End If
        If myCount > 0 Then
            rs = Nothing
            Return True
        End If
        rs = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Permissions are checked on every request; the form is filled only on the first request, and
    ''' later postbacks rely on view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        '*** Colocar aqui el código del usuario para inicializar a la pagina
        Me.ValidaPermisos()
        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            '**** Inicializar las variables
            Me.Inicializa()
        End If
        ' The shipment id is JavaScript-encoded so quotes in it cannot break the inline onclick
        ' script.
        Me.cmdObservacion.Attributes.Add("onclick", " return _ingresaObservacionEmbarque('" & HttpUtility.JavaScriptStringEncode(Me.txtEmbarque.Text) & "'); " & _
        ClientScript.GetPostBackEventReference(cmdObservacion, ""))
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count at that point gives the number of
    ''' rows in the grid.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub

    ''' <summary>
    ''' Decides whether the close may run. For the subproject that uses a sorter, the sorter flow
    ''' must be finished first. If non-loading exit types exist, the interface host must be read and
    ''' the remission procedure must succeed before Cierre. Otherwise Cierre runs directly unless a
    ''' validation already set _Err.
    ''' </summary>
    Private Sub cmdCierre_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCierre.ServerClick
        Dim _BDHost As String
        Dim iValida As Boolean = True
        Dim Subproyecto As String = Common_Class.ObtieneSubProyecto(Session("Cia"))

        If Subproyecto = "GALVAREL" Then
            iValida = ValidaSorterGalvarel()
        End If
        If iValida Then
            If ValidaTipoSalida() Then 'Minorista / Mayorista
                If _ValorConfiguracionInterfaz() Then 'No se hayan ocupido los dos primeros
                    _BDHost = txtBDHost.Text
                    If _SPTerminaRemisionCamion(_BDHost) Then
                        Cierre()
                    Else
                        Common_Class.DisplayError(Me, "SPTerminaRemisionCamion sin exito.", False)
                    End If
                End If
            ElseIf Not _Err Then
                Cierre()
            End If
        Else
            ' The generic sorter message is shown only when the check returned False without its
            ' own error, so a query error is not reported twice.
            If Subproyecto = "GALVAREL" And Not _Err Then
                Common_Class.DisplayError(Me, "El embarque no se puede cerrar debido a que no se a concluido el flujo con el Sorter", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes only when the interface database has no EMBARQUE row for this shipment with an
    ''' interface state below 5. Quotes are removed from the id before it is placed in the query. A
    ''' non-numeric result is treated as error text, and exceptions are also recorded in the shared
    ''' error state.
    ''' </summary>
    Private Function ValidaSorterGalvarel() As Boolean
        Dim nDB As New DBNew_Class
        Dim ValSorter As String
        Dim ValidaSorter As Boolean = False

        Try
            nDB.TipoDB = "strConnInterfaz"
            ValSorter = nDB.ObtienePrimerDato("SELECT COUNT(*) FROM EMBARQUE(NOLOCK)WHERE IDEmbarque='" & Me.txtEmbarque.Text.Replace("'", "").Trim & "' AND IDEstadoInterfaz<5")
            If IsNumeric(ValSorter) Then
                If CInt(ValSorter) = 0 Then
                    ValidaSorter = True
                End If
            Else
                _Err = True
                _ErrorStr = ValSorter
                Common_Class.DisplayError(Me, ValSorter, False)
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            Common_Class.DisplayError(Me, ex.Message, False)
        End Try
        Return ValidaSorter
    End Function

    ''' <summary>
    ''' Sends every detail line of the whole shipment (not just this detail) to the TMS bitacora in
    ''' one call. A loaded quantity of 0 falls back to the picked quantity, and a null unit volume
    ''' counts as 0. Example: volume 0.02 with quantity 50 gives VolumenM3 = 1.
    ''' </summary>
    Private Sub ActualizaDetallesTMS()
        Dim BittacorTMC As New TMS.ActualizaBitacora
        Dim Array As New List(Of TMS.DetalleDocumento_Class)
        Dim DetalleSalida As New DetalleSalida_Class
        Dim Ds As DataSet
        Dim i As Integer
        Dim DecVolumen As Double

        DetalleSalida.IDEmbarque = Me.txtEmbarque.Text.Trim
        Ds = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeDocumentoEmbarque)
        If Not DetalleSalida.Err Then
            If Ds.Tables(0).Rows.Count > 0 Then
                For i = 0 To Ds.Tables(0).Rows.Count - 1
                    Array.Add(New TMS.DetalleDocumento_Class)
                    Array(i).IDBodega = Me.txtBodegaID.Text
                    Array(i).IDDetalleDocumento = Ds.Tables(0).Rows(i)("IDDetalleSalida")
                    Array(i).Documento = Ds.Tables(0).Rows(i)("IDDocumentoSalida")
                    ' Unlike the email table, this checks for a zero quantity rather than DBNull
                    ' before falling back to the picked quantity.
                    Array(i).CantidadReal = IIf(Ds.Tables(0).Rows(i)("CantidadCargada") = 0, Ds.Tables(0).Rows(i)("CantidadSurtida"), Ds.Tables(0).Rows(i)("CantidadCargada"))
                    DecVolumen = IIf(Ds.Tables(0).Rows(i).IsNull("Volumen"), 0, Ds.Tables(0).Rows(i)("Volumen"))
                    Array(i).VolumenM3 = DecVolumen * Array(i).CantidadReal
                Next

                BittacorTMC.ActualizaDetalleDocumento(Array.ToArray)
            Else
                Common_Class.DisplayError(Me, "No se han actualizado los documentos en TMS ya que no se encuentra el embarque", False)
            End If
        Else
            Common_Class.DisplayError(Me, "No se han actualizado los documentos en TMS" & DetalleSalida.ErrorStr, False)
        End If
        DetalleSalida = Nothing : BittacorTMC = Nothing : Array = Nothing
    End Sub

End Class
