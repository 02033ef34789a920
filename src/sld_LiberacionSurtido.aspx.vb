' Code-behind for a web page that releases one shipment detail for picking. It shows the detail's
' output lines in a grid and lets the user choose a grouping (consolidated or by load sequence)
' and a sequence type; on the button click it writes sequences, dock, location, transport unit and
' grouping back to the database. Page_Load fills the lists, applies per-field configuration
' defaults, loads the stored detail and binds the grid, and the two lists then decide which query
' fills the grid and which columns show. The release is a chain of steps that share one
' transaction object and the page fields _Err and _ErrorStr; every step after the first runs only
' while _Err is False, and Procesa commits or rolls back at the end. Text boxes ending in Ant keep
' the values loaded from the database, so the dock and transport steps can tell what the user
' changed.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Diagnostics

Public Class sld_LiberacionSurtido
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared error flag for the release chain. LiberaAndenActual through UnidadTransporte set it
    ''' when a data call fails or a rule is broken, Liberacion tests it before each next step, and
    ''' Procesa uses it to choose between commit and rollback. ASP.NET creates a new page instance
    ''' for each request, so the flag starts False on every postback.
    ''' </summary>
    Private _Err As Boolean
    ''' <summary>
    ''' Message that goes with _Err; Liberacion shows it through Common_Class.DisplayError when the
    ''' release fails. A later failure overwrites it, so a rollback error replaces the message from
    ''' the failed step.
    ''' </summary>
    Private _ErrorStr As String

    ''' <summary>
    ''' State codes of a transport unit as compared with IDEstadoUnidadTransporte. A unit is taken
    ''' only when it reads 1, and it is handed back by writing 1.
    ''' </summary>
    Private Enum EstadoUnidadTransporte As Integer
        SinAsignar = 1
        Asignado = 2
    End Enum
    ''' <summary>
    ''' These values are compared with the SelectedIndex of ddlTipoSecuenciaCarga, not with its item
    ''' values, so the list must keep destination, document and line in positions 0, 1 and 2.
    ''' AsignaSecuencia uses the literals 0, 1 and 2 for the same positions.
    ''' </summary>
    Private Enum TipoSecuenciaCarga
        Destino
        Documento
        Partida
    End Enum
    ''' <summary>
    ''' Also compared with SelectedIndex: position 0 of ddlTipoAgrupacion means consolidated and
    ''' position 1 means per-sequence. LlenaCombos selects position 1 on first load.
    ''' </summary>
    Private Enum TipoAgrupacion
        Consolidado
        Secuencia
    End Enum
    ''' <summary>
    ''' Detail state that blocks another release in DetalleEmbarque.
    ''' </summary>
    Private Enum EstadoEmbarque As Integer
        Surtiendo = 4
    End Enum
    ''' <summary>
    ''' Dock states that are read from and written to Anden_Class.IDEstadoAnden.
    ''' </summary>
    Private Enum EstadoAnden
        Libre = 1
        Ocupado = 2
    End Enum
    ''' <summary>
    ''' Shipment type code for which ValidaTipoEmbarque hides the weight, volume and transport
    ''' controls.
    ''' </summary>
    Private Enum TipoEmbarque
        SinUnidad = 2
    End Enum

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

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
    ''' Loads the configuration of one field, given by table and column name, for the current
    ''' warehouse, company and shipment type, and applies it to that field's label and list. If the
    ''' lookup fails, the field falls back to visible, enabled and default 1.
    ''' </summary>
    Private Sub IniciaConfiguracionCampo(ByVal NombreTabla As String, ByVal NombreCampo As String)
        Dim _ConfiguracionDocumentoEmbarque As New ConfiguracionDocumentoEmbarque_Class

        ' Warehouse and shipment type come from page boxes filled in Page_Load; the company comes
        ' from the session value Cia.
        _ConfiguracionDocumentoEmbarque.IDBodega = CType(txtBodegaID.Text, Long)
        _ConfiguracionDocumentoEmbarque.IDCompania = CType(Session("Cia"), Long)
        _ConfiguracionDocumentoEmbarque.IDTipoEmbarque = CType(txtIDTipoEmbarque.Text, Integer)
        _ConfiguracionDocumentoEmbarque.Entidad = NombreTabla
        _ConfiguracionDocumentoEmbarque.Campo = NombreCampo
        _ConfiguracionDocumentoEmbarque.SeleccionaProceso()

        ' A failed lookup is not shown to the user; the fixed values below replace whatever the
        ' object returned.
        If _ConfiguracionDocumentoEmbarque.Err Then
            _ConfiguracionDocumentoEmbarque.Visible = "SI"
            _ConfiguracionDocumentoEmbarque.Modificable = "SI"
            _ConfiguracionDocumentoEmbarque.Editable = "SI"
            _ConfiguracionDocumentoEmbarque.ValorDefault = "1"
        End If

        ' Only the text SI makes the field visible. For a visible field, any Modificable value
        ' except NO leaves the list enabled. The Editable value is not consulted here.
        If _ConfiguracionDocumentoEmbarque.Visible = "SI" Then
            VisibleCamposGrid(_ConfiguracionDocumentoEmbarque, True)

            If _ConfiguracionDocumentoEmbarque.Modificable = "NO" Then
                EditableCamposGrid(_ConfiguracionDocumentoEmbarque, False)
            Else
                EditableCamposGrid(_ConfiguracionDocumentoEmbarque, True)
            End If
        Else
            VisibleCamposGrid(_ConfiguracionDocumentoEmbarque, False)
        End If

        ' The default is applied whether or not the field is visible, so a hidden list still gets
        ' its configured selection.
        ValorCamposGrid(_ConfiguracionDocumentoEmbarque)
        _ConfiguracionDocumentoEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Switches the page between consolidated and per-sequence mode based on the position selected
    ''' in the grouping list. Consolidated mode disables the sequence controls and sorts by product.
    ''' Sequence mode enables them, sorts by destination name and reapplies the configured
    ''' sequence-type default, which can move ddlTipoSecuenciaCarga. The grid is then rebound, and
    ''' the sequence box in cell 0 of each row is shown or hidden.
    ''' </summary>
    Private Sub FuncionalidadTipoAgrupacion()
        Dim i As Long
        Dim blnVisible As Boolean

        If ddlTipoAgrupacion.SelectedIndex = TipoAgrupacion.Consolidado Then
            blnVisible = False

            cmdSecAuto.Disabled = True
            DGDatos.Enabled = False
            ddlTipoSecuenciaCarga.Enabled = False
            ' The sort text must be a column, a space and a direction, because refreshGrid splits
            ' it at the first space.
            lblSort.Text = "DETS.IDProducto ASC"
        Else
            blnVisible = True

            cmdSecAuto.Disabled = False
            DGDatos.Enabled = True
            ddlTipoSecuenciaCarga.Enabled = True
            lblSort.Text = "D.Nombre ASC"

            IniciaConfiguracionCampo("DetalleEmbarque", "IDTipoSecuenciaCarga")
        End If

        ' Rebinding comes before the loop because DataBind recreates the grid items; visibility
        ' set before it would be lost.
        refreshGrid()

        For i = 0 To DGDatos.Items.Count - 1
            ' Controls(1) of cell 0 is the TextBox that AsignaSecuencia reads as the load
            ' sequence. Consolidated mode hides it because that step does not read the grid in
            ' that mode.
            DGDatos.Items(CType(i, Integer)).Cells(0).Controls(1).Visible = blnVisible
        Next i
    End Sub

    ''' <summary>
    ''' Shows or hides the label and list of one configurable field. Field names other than the
    ''' three handled here are ignored.
    ''' </summary>
    Private Sub VisibleCamposGrid(ByVal _ConfiguracionDocumentoEmbarque As ConfiguracionDocumentoEmbarque_Class, ByVal bVisible As Boolean)
        Dim strCampo As String = _ConfiguracionDocumentoEmbarque.Campo

        Select Case strCampo
            Case "IDTipoAgrupacion"
                lblIDTipoAgrupacion.Visible = bVisible
                ddlTipoAgrupacion.Visible = bVisible
            Case "IDTipoSecuenciaCarga"
                lblTipoSecuenciaCarga.Visible = bVisible
                ddlTipoSecuenciaCarga.Visible = bVisible
            Case "AplicaSurtidoConsolidado"
                lblAplicaSurtidoConsolidado.Visible = bVisible
                ddlAplicaSurtidoConsolidado.Visible = bVisible

        End Select
    End Sub

    ''' <summary>
    ''' Selects the configured default in the list of the named field. A default that is Nothing, an
    ''' empty string or the text NULL leaves the current selection untouched. Any other value goes
    ''' to Common_Class.BuscaEnCombo, and the index it returns becomes the selection. Example: NULL
    ''' becomes Nothing at the second IIf and nothing changes, while 2 selects the index
    ''' BuscaEnCombo returns for 2.
    ''' </summary>
    Private Sub ValorCamposGrid(ByVal _ConfiguracionDocumentoEmbarque As ConfiguracionDocumentoEmbarque_Class)
        Dim strValor As String
        Dim strCampo As String = _ConfiguracionDocumentoEmbarque.Campo

        Select Case strCampo
            Case "IDTipoAgrupacion"
                strValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                ' When the first IIf yields NULL, the second IIf turns it into Nothing, because
                ' ValorDefault holds that same NULL text.
                If strValor = "NULL" Then
                    strValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                End If

                ' VB compares a string with Nothing as it would with an empty string, so this test
                ' also skips an empty default.
                If strValor <> Nothing Then
                    ddlTipoAgrupacion.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoAgrupacion, strValor)
                End If
            Case "IDTipoSecuenciaCarga"
                strValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                If strValor = "NULL" Then
                    strValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                End If

                If strValor <> Nothing Then
                    ddlTipoSecuenciaCarga.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoSecuenciaCarga, strValor)
                End If
            Case "AplicaSurtidoConsolidado"
                strValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                If strValor = "NULL" Then
                    strValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                End If

                If strValor <> Nothing Then
                    ddlAplicaSurtidoConsolidado.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaSurtidoConsolidado, strValor)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Enables or disables the list of one configurable field. The label is left as it is, and
    ''' unknown field names do nothing.
    ''' </summary>
    Private Sub EditableCamposGrid(ByVal _ConfiguracionDocumentoEmbarque As ConfiguracionDocumentoEmbarque_Class, ByVal bEditable As Boolean)
        Dim strCampo As String = _ConfiguracionDocumentoEmbarque.Campo

        Select Case strCampo
            Case "IDTipoAgrupacion"
                If bEditable Then
                    ddlTipoAgrupacion.Enabled = True
                Else
                    ddlTipoAgrupacion.Enabled = False
                End If
            Case "IDTipoSecuenciaCarga"
                If bEditable Then
                    ddlTipoSecuenciaCarga.Enabled = True
                Else
                    ddlTipoSecuenciaCarga.Enabled = False
                End If
            Case "AplicaSurtidoConsolidado"
                If bEditable Then
                    ddlAplicaSurtidoConsolidado.Enabled = True
                Else
                    ddlAplicaSurtidoConsolidado.Enabled = False
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Applies every configuration row stored for the DetalleEmbarque entity, for this warehouse,
    ''' company and shipment type, to the page fields. It uses the same rules for visible,
    ''' modifiable and default as IniciaConfiguracionCampo. A failed lookup is shown to the user and
    ''' leaves the fields as LlenaCombos set them.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim intI As Integer = 0
        Dim objRow As DataRow
        Dim _ConfiguracionDocumentoEmbarque As New ConfiguracionDocumentoEmbarque_Class
        Dim dtsConfiguracion As DataSet
        Dim dtbConfiguracion As DataTable

        _ConfiguracionDocumentoEmbarque.IDBodega = CType(txtBodegaID.Text, Long)
        _ConfiguracionDocumentoEmbarque.IDCompania = CType(Session("Cia"), Long)
        _ConfiguracionDocumentoEmbarque.IDTipoEmbarque = CType(txtIDTipoEmbarque.Text, Integer)
        _ConfiguracionDocumentoEmbarque.Entidad = "DetalleEmbarque"

        dtsConfiguracion = _ConfiguracionDocumentoEmbarque.SeleccionaBuscaGeneral()

        If _ConfiguracionDocumentoEmbarque.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionDocumentoEmbarque.ErrorStr, False)
        Else
            dtbConfiguracion = dtsConfiguracion.Tables(0)

            If dtbConfiguracion.Rows.Count > 0 Then
                ' objRow is not read. intI walks the same rows by index and is advanced at the end
                ' of each pass, so both stay in step.
                For Each objRow In dtbConfiguracion.Rows
                    _ConfiguracionDocumentoEmbarque.Campo = CType(dtbConfiguracion.Rows(intI).Item("Campo"), String)
                    _ConfiguracionDocumentoEmbarque.Visible = CType(dtbConfiguracion.Rows(intI).Item("Visible"), String)
                    _ConfiguracionDocumentoEmbarque.Editable = CType(dtbConfiguracion.Rows(intI).Item("Editable"), String)
                    _ConfiguracionDocumentoEmbarque.Modificable = CType(dtbConfiguracion.Rows(intI).Item("Modificable"), String)
                    ' A DBNull default becomes Nothing, so ValorCamposGrid leaves the selection of
                    ' that field alone.
                    _ConfiguracionDocumentoEmbarque.ValorDefault = IIf(dtbConfiguracion.Rows(intI).IsNull("ValorDefault"), Nothing, dtbConfiguracion.Rows(intI).Item("ValorDefault"))

                    If _ConfiguracionDocumentoEmbarque.Visible = "SI" Then
                        VisibleCamposGrid(_ConfiguracionDocumentoEmbarque, True)

                        If _ConfiguracionDocumentoEmbarque.Modificable = "NO" Then
                            EditableCamposGrid(_ConfiguracionDocumentoEmbarque, False)
                        Else
                            EditableCamposGrid(_ConfiguracionDocumentoEmbarque, True)
                        End If
                    Else
                        VisibleCamposGrid(_ConfiguracionDocumentoEmbarque, False)
                    End If

                    ValorCamposGrid(_ConfiguracionDocumentoEmbarque)

                    intI = intI + 1
                Next
            End If
        End If

        _ConfiguracionDocumentoEmbarque = Nothing

        If Not dtsConfiguracion Is Nothing Then
            dtsConfiguracion.Dispose()
            dtsConfiguracion = Nothing
        End If
        ' dtbConfiguracion is set only when the lookup succeeds, so after a failure only the
        ' DataSet is disposed.
        If Not dtbConfiguracion Is Nothing Then
            dtbConfiguracion.Dispose()
            dtbConfiguracion = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Ends the release transaction. With no error the work is committed; if the commit fails, its
    ''' message is kept and a rollback follows. When a step has already failed, only a rollback
    ''' runs, and the step's message survives unless the rollback reports its own. TransaccionDB is
    ''' typed Object, so commit, rollback, Err and ErrorStr are bound at run time.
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

                ' If this rollback also fails, its message below overwrites the commit message, so
                ' the user sees the later error.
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
    ''' Chooses the grid columns for the current mode; refreshGrid calls it before DataBind.
    ''' Consolidated mode hides columns 0 to 11 and then shows 3 and 4. Sequence mode shows 0 to 9
    ''' and hides the key columns that do not apply: 1 to 4 for destination, 3 and 4 for document,
    ''' and 1 and 2 for line.
    ''' </summary>
    Private Sub vistaGrid()
        Dim i As Integer

        If ddlTipoAgrupacion.SelectedIndex = TipoAgrupacion.Consolidado Then
            For i = 0 To 11 Step 1
                DGDatos.Columns(i).Visible = False
            Next i

            DGDatos.Columns(3).Visible = True
            DGDatos.Columns(4).Visible = True
        Else
            ' Columns 10 and 11 are left as they were, so once the consolidated branch has hidden
            ' them they stay hidden in sequence mode.
            For i = 0 To 9 Step 1
                DGDatos.Columns(i).Visible = True
            Next i

            ' A list with no selection (index -1) matches no case and keeps the columns set by the
            ' loop above.
            Select Case ddlTipoSecuenciaCarga.SelectedIndex
                Case TipoSecuenciaCarga.Destino
                    DGDatos.Columns(1).Visible = False
                    DGDatos.Columns(2).Visible = False
                    DGDatos.Columns(3).Visible = False
                    DGDatos.Columns(4).Visible = False
                Case TipoSecuenciaCarga.Documento
                    DGDatos.Columns(3).Visible = False
                    DGDatos.Columns(4).Visible = False
                Case TipoSecuenciaCarga.Partida
                    DGDatos.Columns(1).Visible = False
                    DGDatos.Columns(2).Visible = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Queries the output lines of this shipment detail and binds them to the grid. The mode
    ''' decides the query: the consolidated query, or one of three sequence queries chosen by the
    ''' selected sequence-type position. The sort column and direction are taken from lblSort.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _DetalleSalida As New DetalleSalida_Class
        Dim dsDetalleSalida As DataSet

        _DetalleSalida.IDEmbarque = txtEmbarque.Text.Trim()
        _DetalleSalida.IDDetalleEmbarque = CType(txtDetEmbarque.Text, Long)
        ' Splits lblSort at its first space, so D.Nombre ASC gives the column D.Nombre. The
        ' direction is ASC if that text appears anywhere and DESC otherwise, so DETS.IDProducto
        ' DESC gives DESC. Every place in this page that writes lblSort includes the space.
        _DetalleSalida.CampoOrdena = Mid(lblSort.Text, 1, InStr(lblSort.Text, " ") - 1)
        _DetalleSalida.TipoOrdena = CType(IIf(InStr(lblSort.Text, "ASC") > 0, "ASC", "DESC"), String)

        If ddlTipoAgrupacion.SelectedIndex = TipoAgrupacion.Consolidado Then
            dsDetalleSalida = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.LibSurtidoConsolidado)
        Else
            ' With no sequence type selected, no query runs and dsDetalleSalida stays Nothing, so
            ' the grid is bound to no data.
            Select Case ddlTipoSecuenciaCarga.SelectedIndex
                Case TipoSecuenciaCarga.Destino
                    dsDetalleSalida = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.AsignaSecuenciaDestino)
                Case TipoSecuenciaCarga.Documento
                    dsDetalleSalida = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.AsignaSecuenciaDocumento)
                Case TipoSecuenciaCarga.Partida
                    dsDetalleSalida = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.AsignaSecuenciaPartida)
            End Select
        End If

        If _DetalleSalida.Err Then
            Common_Class.DisplayError(Me, _DetalleSalida.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDetalleSalida
            ' Column visibility is set between assigning the source and DataBind, so the rebuilt
            ' rows use the new layout.
            vistaGrid()
            DGDatos.DataBind()
        End If

        If Not dsDetalleSalida Is Nothing Then
            dsDetalleSalida.Dispose()
            dsDetalleSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Moves the shipment from the previous transport unit to a new one, using one object on the
    ''' transaction's command for both. The new unit is read first and must be free; it is marked
    ''' assigned, and only then is the previous unit read and marked free. If the new unit is
    ''' already assigned, nothing is written and the user gets a message naming it. Any failure sets
    ''' _Err, so Procesa rolls back both writes.
    ''' </summary>
    Private Sub CambioUnidadTransporte(ByVal _UnidadTransporte As UnidadTransporte_Class)
        ' Se actualiza a estado asignado la unidad de transporte nueva
        _UnidadTransporte.IDUnidadTransporte = CType(txtUnidadID.Text, Long)
        _UnidadTransporte.SeleccionaProceso()
        If _UnidadTransporte.Err = False Then
            If _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.SinAsignar Then
                _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.Asignado
                _UnidadTransporte.Modifica()
                If _UnidadTransporte.Err = False Then
                    ' Se actualiza a estado sin asignar la unidad de transporte anterior
                    _UnidadTransporte.IDUnidadTransporte = CType(txtUnidadIDAnt.Text, Long)
                    _UnidadTransporte.SeleccionaProceso()
                    If _UnidadTransporte.Err = False Then
                        ' The previous unit is set free without checking its state, unlike in
                        ' UnidadTransporteAsignada.
                        _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.SinAsignar
                        _UnidadTransporte.Modifica()
                        If _UnidadTransporte.Err = True Then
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
                _ErrorStr = "La unidad de transporte " + txtUnidadID.Text + " ya se encuentra asignada por otro usuario"
            End If
        Else
            _Err = _UnidadTransporte.Err
            _ErrorStr = _UnidadTransporte.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Marks the newly entered unit as assigned when no previous unit was recorded. A unit that is
    ''' already assigned is left as it is and raises no error, unlike in CambioUnidadTransporte.
    ''' Only a failed read or write sets _Err.
    ''' </summary>
    Private Sub UnidadTransporteDesasignada(ByVal _UnidadTransporte As UnidadTransporte_Class)
        _UnidadTransporte.IDUnidadTransporte = CType(txtUnidadID.Text, Long)
        _UnidadTransporte.SeleccionaProceso()
        If _UnidadTransporte.Err = False Then
            If _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.SinAsignar Then
                _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.Asignado
                _UnidadTransporte.Modifica()
                If _UnidadTransporte.Err = True Then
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
    ''' Reads the unit held in txtUnidadIDAnt; a failed read or write is copied into _Err.
    ''' </summary>
    Private Sub UnidadTransporteAsignada(ByVal _UnidadTransporte As UnidadTransporte_Class)
        _UnidadTransporte.IDUnidadTransporte = CType(txtUnidadIDAnt.Text, Long)
        _UnidadTransporte.SeleccionaProceso()
        If _UnidadTransporte.Err = False Then
            If _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.Asignado Then ' Si esta asignada la unidad
                _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.SinAsignar
                _UnidadTransporte.Modifica()
                If _UnidadTransporte.Err = True Then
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
    ''' Chooses the transport-unit update by comparing the current and previous unit boxes. An empty
    ''' text box compares equal to Nothing, which gives four cases: neither set, only the previous
    ''' one, only the new one, or both. When both are set they are compared as numbers, so 05 and 5
    ''' count as the same unit and nothing is written; a real change goes to CambioUnidadTransporte.
    ''' </summary>
    Private Sub UnidadTransporte(ByVal TransaccionDB As Object)
        Dim _UnidadTransporte As New UnidadTransporte_Class()

        ' Every unit read and write runs on the release transaction's command, so Procesa commits
        ' or undoes them together with the other steps.
        _UnidadTransporte.Comando = TransaccionDB.cmd

        If txtUnidadID.Text = Nothing And txtUnidadIDAnt.Text = Nothing Then

            ' There is no unit before or after, so nothing needs updating.
            _Err = False
            _ErrorStr = Nothing

        ElseIf txtUnidadID.Text = Nothing And txtUnidadIDAnt.Text <> Nothing Then
            ' Only a previous unit is set. An assigned unit (state 2) is set back to SinAsignar; a
            ' unit already free is left as it is.
            UnidadTransporteAsignada(_UnidadTransporte)

        ElseIf txtUnidadID.Text <> Nothing And txtUnidadIDAnt.Text = Nothing Then
            UnidadTransporteDesasignada(_UnidadTransporte)

        ElseIf txtUnidadID.Text <> Nothing And txtUnidadIDAnt.Text <> Nothing Then
            If CType(txtUnidadID.Text, Long) <> CType(txtUnidadIDAnt.Text, Long) Then
                ' Se actualiza a estado sin asignar la unidad de transporte anterior
                CambioUnidadTransporte(_UnidadTransporte)
            End If
        End If

        _UnidadTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Moves the detail from the previous dock to a new one in the same warehouse. The new dock is
    ''' read first and must be Libre; it is set Ocupado, and then the previous dock is read and set
    ''' Libre. If the new dock is not Libre, the move stops with a message naming it. Both writes
    ''' share the transaction command, so a later failure rolls both back.
    ''' </summary>
    Private Sub CambioAnden(ByVal _Anden As Anden_Class)
        ' Se actualiza a estado OCUPADO el andén nuevo
        _Anden.IDBodega = CType(txtBodegaID.Text, Long)
        _Anden.IDAnden = CType(txtAndenID.Text, Long)
        ' Each SeleccionaProceso reloads the shared object and replaces the state read for the
        ' other dock.
        _Anden.SeleccionaProceso()
        If _Anden.Err = False Then
            If _Anden.IDEstadoAnden = EstadoAnden.Libre Then
                _Anden.IDEstadoAnden = EstadoAnden.Ocupado
                _Anden.Modifica()
                If _Anden.Err = False Then
                    ' Se actualiza a estado libre del andén anterior
                    _Anden.IDBodega = CType(txtBodegaID.Text, Long)
                    _Anden.IDAnden = CType(txtAndenIDAnt.Text, Long)
                    _Anden.SeleccionaProceso()
                    If _Anden.Err = False Then
                        _Anden.IDEstadoAnden = EstadoAnden.Libre
                        _Anden.Modifica()
                        If _Anden.Err = True Then
                            _Err = _Anden.Err
                            _ErrorStr = _Anden.ErrorStr
                        End If
                    Else
                        _Err = _Anden.Err
                        _ErrorStr = _Anden.ErrorStr
                    End If
                Else
                    _Err = _Anden.Err
                    _ErrorStr = _Anden.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = "El anden " + txtAndenID.Text + " ya se encuentra ocupado por otro usuario"
            End If
        Else
            _Err = _Anden.Err
            _ErrorStr = _Anden.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Sets the entered dock to Ocupado if it is Libre. A dock in any other state produces the
    ''' message that it is occupied, and nothing is written.
    ''' </summary>
    Private Sub AndenOcupado(ByVal _Anden As Anden_Class)
        ' Se actualiza a estado OCUPADO el andén nuevo
        _Anden.IDBodega = CType(txtBodegaID.Text, Long)
        _Anden.IDAnden = CType(txtAndenID.Text, Long)
        _Anden.SeleccionaProceso()
        If _Anden.Err = False Then
            If _Anden.IDEstadoAnden = EstadoAnden.Libre Then
                _Anden.IDEstadoAnden = EstadoAnden.Ocupado
                _Anden.Modifica()
                If _Anden.Err = True Then
                    _Err = _Anden.Err
                    _ErrorStr = _Anden.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = "El anden " + txtAndenID.Text + " ya se encuentra ocupado por otro usuario"
            End If
        Else
            _Err = _Anden.Err
            _ErrorStr = _Anden.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Chooses the dock update by comparing the current and previous dock boxes. An empty current
    ''' dock writes nothing here. Within Liberacion that case has already failed earlier:
    ''' UbicacionAnden converts txtAndenID to Long, the empty text raises an exception, and the
    ''' Catch turns it into _Err. Dock numbers are compared as Long values, so 03 and 3 are the same
    ''' dock.
    ''' </summary>
    Private Sub Anden(ByVal TransaccionDB As Object)
        Dim _Anden As New Anden_Class()

        _Anden.Comando = TransaccionDB.cmd

        If txtAndenID.Text <> Nothing And txtAndenIDAnt.Text = Nothing Then
            ' Se actualiza a estado OCUPADO el andén nuevo
            AndenOcupado(_Anden)
        ElseIf txtAndenID.Text <> Nothing And txtAndenIDAnt.Text <> Nothing Then
            If CType(txtAndenIDAnt.Text, Long) <> CType(txtAndenID.Text, Long) Then
                ' Se actualiza a estado libre del andén anterior
                CambioAnden(_Anden)
            Else
                ' The same dock was freed by LiberaAndenActual, so it is occupied again.
                AndenOcupado(_Anden)
            End If

        End If

        _Anden = Nothing
    End Sub

    ''' <summary>
    ''' Passes the whole transaction object, not just its command, to
    ''' LiberacionEmbarque_Class.PreparaEmbarque for this shipment detail, and copies its error into
    ''' the page fields.
    ''' </summary>
    Private Sub LiberaEmbarque(ByVal _TransaccionDB As Object)
        Dim _LiberacionSurtido As New LiberacionEmbarque_Class

        _LiberacionSurtido.IDEmbarque = txtEmbarque.Text.Trim()
        _LiberacionSurtido.IDDetalleEmbarque = CType(txtDetEmbarque.Text, Long)
        _LiberacionSurtido.PreparaEmbarque(_TransaccionDB)
        If _LiberacionSurtido.Err Then
            _Err = _LiberacionSurtido.Err
            _ErrorStr = _LiberacionSurtido.ErrorStr
        End If
        _LiberacionSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Stores the release settings on the shipment detail inside the transaction. The detail is
    ''' read again first. If it is already in state 4, the release stops with a message and the
    ''' button is disabled in this response. Otherwise Modifica writes the dock, the location found
    ''' by UbicacionAnden, the optional transport type and unit, the grouping, the sequence type and
    ''' the consolidated-picking flag.
    ''' </summary>
    Private Sub DetalleEmbarque(ByVal _UbicacionID As Long, ByVal TransaccionDB As Object)
        Dim _DetalleEmbarque As New DetalleEmbarque_Class()

        _DetalleEmbarque.Comando = TransaccionDB.cmd
        _DetalleEmbarque.IDEmbarque = txtEmbarque.Text.Trim()
        _DetalleEmbarque.IDDetalleEmbarque = CType(txtDetEmbarque.Text, Long)
        _DetalleEmbarque.SeleccionaProceso()
        If _DetalleEmbarque.Err = False Then
            If _DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.Surtiendo Then
                _Err = True
                _ErrorStr = "El embarque " + txtEmbarque.Text.Trim() + " ya se encuentra surtiendo"
                cmdGenerarSurtido.Disabled = True
            Else
                _DetalleEmbarque.IDBodega = CType(txtBodegaID.Text, Long)
                _DetalleEmbarque.IDAnden = CType(txtAndenID.Text, Long)
                _DetalleEmbarque.IDUbicacion = _UbicacionID
                ' An empty transport type or unit box is skipped, so that property keeps the value
                ' the new object starts with.
                If txtTipoUnidadID.Text <> Nothing Then
                    _DetalleEmbarque.IDTipoTransporte = CType(txtTipoUnidadID.Text, Long)
                End If
                If txtUnidadID.Text <> Nothing Then
                    _DetalleEmbarque.IDUnidadTransporte = CType(txtUnidadID.Text, Long)
                End If
                _DetalleEmbarque.IDTipoAgrupacion = CType(ddlTipoAgrupacion.SelectedValue, Integer)

                ' Consolidated releases store sequence type 0, the same value InicializaForma
                ' treats as no stored sequence type.
                If ddlTipoAgrupacion.SelectedIndex = TipoAgrupacion.Consolidado Then
                    _DetalleEmbarque.IDTipoSecuenciaCarga = 0
                Else
                    _DetalleEmbarque.IDTipoSecuenciaCarga = CType(ddlTipoSecuenciaCarga.SelectedValue, Integer)
                End If

                ' The SelectedValue text of the consolidated-picking list is stored unchanged.
                _DetalleEmbarque.AplicaSurtidoConsolidado = ddlAplicaSurtidoConsolidado.SelectedValue
                _DetalleEmbarque.Modifica()
                If _DetalleEmbarque.Err = True Then
                    _Err = _DetalleEmbarque.Err
                    _ErrorStr = _DetalleEmbarque.ErrorStr
                End If
            End If
        Else
            _Err = _DetalleEmbarque.Err
            _ErrorStr = _DetalleEmbarque.ErrorStr
        End If
        _DetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Writes the load sequence typed in each grid row. In consolidated mode, one Modifica call
    ''' covers the whole shipment detail and the grid is not read. In sequence mode, each row's
    ''' TextBox value is converted to Long and sent with the key for the current sequence type. The
    ''' loop stops at the first failed write.
    ''' </summary>
    Private Sub AsignaSecuencia(ByVal TransaccionDB As Object)
        Dim i As Integer
        Dim _DetalleSalida As New DetalleSalida_Class
        Dim l_lngSecuenciaCarga As Long

        _DetalleSalida.Comando = TransaccionDB.cmd
        _DetalleSalida.IDEmbarque = txtEmbarque.Text.Trim()
        _DetalleSalida.IDDetalleEmbarque = CType(txtDetEmbarque.Text, Long)

        If ddlTipoAgrupacion.SelectedIndex = TipoAgrupacion.Consolidado Then
            _DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.SecuenciaCargaConsolidado)
            If _DetalleSalida.Err Then
                _Err = _DetalleSalida.Err
                _ErrorStr = _DetalleSalida.ErrorStr
            End If
        Else
            For i = 0 To DGDatos.Items.Count - 1 Step 1
                ' The box must hold a whole number; an empty or non-numeric entry throws here, and
                ' Liberacion's Catch reports the exception message. Example: rows holding 1, 2 and
                ' 3 produce three writes with SecuenciaCarga 1, 2 and 3.
                l_lngSecuenciaCarga = CType(CType(DGDatos.Items(i).Cells(0).Controls(1), TextBox).Text, Long)

                _DetalleSalida.SecuenciaCarga = l_lngSecuenciaCarga

                ' Position 0 keys the write by the destination in cell 5, and position 1 by the
                ' output document in cell 1. Position 2 keys it by the document, line and sub-line
                ' from cells 1, 10 and 11.
                Select Case ddlTipoSecuenciaCarga.SelectedIndex
                    Case 0
                        _DetalleSalida.IDDestino = DGDatos.Items(i).Cells(5).Text
                        _DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.SecuenciaCargaDestino)
                    Case 1
                        _DetalleSalida.IDDocumentoSalida = DGDatos.Items(i).Cells(1).Text
                        _DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.SecuenciaCargaDocumento)
                    Case 2
                        _DetalleSalida.IDDocumentoSalida = DGDatos.Items(i).Cells(1).Text
                        _DetalleSalida.IDDetalleSalida = CType(DGDatos.Items(i).Cells(10).Text, Long)
                        _DetalleSalida.IDSubDetalleSalida = CType(DGDatos.Items(i).Cells(11).Text, Long)
                        _DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.SecuenciaCargaPartida)
                End Select

                If _DetalleSalida.Err Then
                    _Err = _DetalleSalida.Err
                    _ErrorStr = _DetalleSalida.ErrorStr
                    ' The rows written before this point exist only inside the transaction, and
                    ' Procesa rolls them back because _Err is set.
                    Exit For
                End If
            Next i
        End If

        _DetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Returns the location tied to the selected dock in this warehouse, read on the transaction
    ''' command. If no location exists, _Err is set with a message naming the warehouse and dock,
    ''' and the function returns 0. The IDs in that message pass through Long, so a box holding 007
    ''' appears as 7.
    ''' </summary>
    Private Function UbicacionAnden(ByVal TransaccionDB As Object) As Long
        Dim _UbicacionAnden As New UbicacionAnden_Class
        Dim _dtsUbicacionAnden As DataSet

        ' Cmd and cmd reach the same member, because VB late binding ignores case.
        _UbicacionAnden.Comando = TransaccionDB.Cmd
        _UbicacionAnden.IDBodega = CType(txtBodegaID.Text, Long)
        _UbicacionAnden.IDAnden = CType(txtAndenID.Text, Long)
        _dtsUbicacionAnden = _UbicacionAnden.SeleccionaBuscaGeneral()
        If Not _UbicacionAnden.Err Then
            If _dtsUbicacionAnden.Tables(0).Rows.Count > 0 Then
                ' Only the first row is used when several locations match.
                UbicacionAnden = CType(_dtsUbicacionAnden.Tables("UbicacionAnden").Rows(0).Item("IDUbicacion"), Long)
            Else
                _Err = True
                _ErrorStr = "Falta ubicacion en la bodega " + CType(CType(txtBodegaID.Text, Long), String) + ", anden " + CType(CType(txtAndenID.Text, Long), String)
            End If
        Else
            _Err = _UbicacionAnden.Err
            _ErrorStr = _UbicacionAnden.ErrorStr
        End If

        _UbicacionAnden = Nothing

        If Not _dtsUbicacionAnden Is Nothing Then
            _dtsUbicacionAnden.Dispose()
            _dtsUbicacionAnden = Nothing
        End If
    End Function

    ''' <summary>
    ''' Sets free the dock stored on the detail before this release. It runs first in Liberacion so
    ''' that AndenOcupado, later in the same transaction, finds that dock Libre when the user keeps
    ''' it; without this step, keeping the same dock would fail as occupied. A detail whose
    ''' warehouse or dock is 0 has no stored dock, so nothing is written.
    ''' </summary>
    Private Sub LiberaAndenActual(ByVal TransaccionDB As Object)
        Dim _DetalleEmbarque As New DetalleEmbarque_Class()
        Dim _Anden As New Anden_Class()

        _DetalleEmbarque.Comando = TransaccionDB.cmd
        _DetalleEmbarque.IDEmbarque = txtEmbarque.Text.Trim()
        _DetalleEmbarque.IDDetalleEmbarque = CType(txtDetEmbarque.Text, Long)
        _DetalleEmbarque.SeleccionaProceso()

        If Not _DetalleEmbarque.Err Then
            If _DetalleEmbarque.IDBodega <> 0L And _DetalleEmbarque.IDAnden <> 0 Then
                _Anden.IDBodega = CType(_DetalleEmbarque.IDBodega, Integer)
                _Anden.IDAnden = _DetalleEmbarque.IDAnden
                _Anden.IDEstadoAnden = EstadoAnden.Libre
                _Anden.Comando = TransaccionDB.cmd
                ' This object was not read first; it carries only the warehouse, the dock, the
                ' state and the command.
                _Anden.Modifica(Anden_Class.TipoModificacion.EstadoAnden)
                If _Anden.Err Then
                    _Err = True
                    _ErrorStr = _Anden.ErrorStr
                End If
            End If
        Else
            _Err = True
            _ErrorStr = _DetalleEmbarque.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Runs the release as one transaction, in this order: free the old dock, find the dock's
    ''' location, write load sequences, update the detail, prepare the shipment, occupy the dock and
    ''' update the transport unit. Each step runs only while _Err is False. An exception in any step
    ''' is caught and treated as an error, and Procesa then commits or rolls back. On success it
    ''' shows the start and end times; on failure it shows _ErrorStr.
    ''' </summary>
    Private Sub Liberacion()
        Dim i As Integer = 0
        Dim TransaccionDB As Object
        Dim l_lngUbicacionID As Long
        Dim l_dtmFechaHoraInicio As DateTime
        Dim l_dtmFechaHoraFin As DateTime
        Dim m_DetalleSalida As New DetalleSalida_Class
        Dim m_dtbDocumentoSalida As DataTable
        Dim l_strSubProyecto As String

        l_dtmFechaHoraInicio = Now

        ' The transaction object comes from General_Module for the strConnSQL connection key and
        ' is passed to every step, and each step takes its command from it.
        TransaccionDB = General_Module.TipoTransaccionDB("strConnSQL")

        Try
        ' Order matters here: the old dock must be free before Anden checks the new one, and the
        ' location must be known before DetalleEmbarque writes it.
        Me.LiberaAndenActual(TransaccionDB)

        If Not _Err Then
            l_lngUbicacionID = Me.UbicacionAnden(TransaccionDB)

            If Not _Err Then
                Me.AsignaSecuencia(TransaccionDB)

                If Not _Err Then
                    Me.DetalleEmbarque(l_lngUbicacionID, TransaccionDB)

                    If Not _Err Then
                        Me.LiberaEmbarque(TransaccionDB)

                        If Not _Err Then
                            Me.Anden(TransaccionDB)

                            If Not _Err Then
                                Me.UnidadTransporte(TransaccionDB)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Catch exc As Exception
            _Err = True
            _ErrorStr = exc.Message
        End Try

        ' Procesa runs after the Try, so the transaction is finished whether a step failed, threw
        ' or succeeded.
        Me.Procesa(TransaccionDB)

        l_dtmFechaHoraFin = Now

        If Not _Err Then
            ' After the commit the new dock becomes the baseline, so a later submit on this page
            ' sees no dock change.
            txtAndenIDAnt.Text = txtAndenID.Text
            ' The sorter rows and notifications below run after the commit and outside the
            ' transaction, so a failure in them does not undo the release. SorterGalvarel swallows
            ' its own exceptions. An exception from the notification code leaves Liberacion and
            ' reaches the handler in cmdGenerarSurtido_ServerClick.
            l_strSubProyecto = Common_Class.ObtieneSubProyecto(CType(Session("Cia"), String))
            ' Sorter rows are queued only for the subproject named in this comparison, which is
            ' looked up from the company in the session.
            If l_strSubProyecto = "GALVAREL" Then
                SorterGalvarel()
            End If
            m_DetalleSalida.IDEmbarque = txtEmbarque.Text.Trim()
            m_DetalleSalida.IDDetalleEmbarque = CType(txtDetEmbarque.Text, Long)
            ' The output documents are read after the commit, without the transaction, through the
            ' ObtineDocumentoEmbarqueOriginal query.
            m_dtbDocumentoSalida = m_DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.ObtineDocumentoEmbarqueOriginal).Tables(0)

            If m_dtbDocumentoSalida.Rows.Count > 0 Then
                ' One notification is attempted for each returned output document row.
                For i = 0 To m_dtbDocumentoSalida.Rows.Count - 1
                    Me.MandarNotificacion(CType(m_dtbDocumentoSalida.Rows(i).Item("IDDocumentoSalida"), String) _
                                        , CType(txtBodegaID.Text, Long) _
                                        , txtEmbarque.Text.Trim() _
                                        , CType(txtDetEmbarque.Text, Long))
                Next i
            End If


            ' hh is the 12-hour clock, so a release started at 14:05:09 shows 02:05:09.
            Common_Class.DisplayMsg(Me, "Liberación Surtido", "Liberacion de surtido completado con exito " & l_dtmFechaHoraInicio.ToString("hh:mm:ss") & " " & l_dtmFechaHoraFin.ToString("hh:mm:ss"), False)
        Else
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If

        TransaccionDB = Nothing
        m_dtbDocumentoSalida = Nothing
    End Sub

    ''' <summary>
    ''' Queues picking data for the sorter. It first totals the required quantity per shipment, dock
    ''' and product DUN14 over the picking tasks of this shipment, limited to the products matched
    ''' by the PasilloSurtido and Ubicacion subquery. If any rows come back, one T-SQL batch on the
    ''' strConnInterfaz connection inserts one row per group inside its own transaction. Exceptions
    ''' are swallowed, so the release result does not depend on this step.
    ''' </summary>
    Private Sub SorterGalvarel()
        Dim l_DBNew_Class As New DBNew_Class
        Dim l_dtsConsulta As DataSet
        Dim l_strQuery As String
        Dim i As Integer = 0

        Try
            l_strQuery = "  SELECT DTS.IDEmbarque,DTS.IDAnden,P.DUN14 Producto,SUM(DDTS.CantidadRequerida)CantidadRequerida" & vbCrLf
            l_strQuery = l_strQuery & " FROM DetalleTareaSurtido DTS" & vbCrLf
            l_strQuery = l_strQuery & " 	INNER JOIN DesgloseDetalleTareaSurtido DDTS ON DTS.IDTarea=DDTS.IDTarea" & vbCrLf
            l_strQuery = l_strQuery & " 	INNER JOIN DetalleSalida DS ON DS.IDDocumentoSalida=DDTS.IDDocumentoSalida AND DS.IDDetalleSalida=DDTS.IDDetalleSalida " & vbCrLf
            l_strQuery = l_strQuery & " 		AND DS.IDSubDetalleSalida=DDTS.IDSubDetalleSalida" & vbCrLf
            l_strQuery = l_strQuery & " 	INNER JOIN Producto P ON P.IDCompania=DS.IDCompania AND P.IDProducto=DS.IDProducto" & vbCrLf
            l_strQuery = l_strQuery & " WHERE DTS.IDEmbarque='" & txtEmbarque.Text.Trim().Replace("'", "") & "'" & vbCrLf
            l_strQuery = l_strQuery & "   AND DS.IDProducto IN(SELECT IDProducto " & vbCrLf
            l_strQuery = l_strQuery & "                       FROM PasilloSurtido PS" & vbCrLf
            l_strQuery = l_strQuery & " 	                        INNER JOIN Ubicacion U ON PS.IDBodega=U.IDBodega AND PS.IDUbicacion=U.IDUbicacion" & vbCrLf
            l_strQuery = l_strQuery & "                       WHERE PS.IDCompania=DS.IDCompania AND U.IDSector IN(1))" & vbCrLf
            l_strQuery = l_strQuery & " GROUP BY DTS.IDEmbarque,DTS.IDAnden,P.DUN14"
            l_dtsConsulta = l_DBNew_Class.ObtienConsulta(l_strQuery)

            If Not l_dtsConsulta Is Nothing AndAlso l_dtsConsulta.Tables(0).Rows.Count > 0 Then
                l_strQuery = " BEGIN TRANSACTION BEGIN TRY" & vbCrLf
                l_strQuery = l_strQuery & "   DECLARE @Prioridad NUMERIC(4,0)" & vbCrLf
                ' The batch reads the highest PrioridadEmbarque among rows with IDEstadoInterfaz
                ' below 5, or 0 when there are none, and every inserted row gets that value plus
                ' 1. Example: a highest priority of 7 gives 8 to each row of this shipment, and an
                ' empty table gives 1.
                l_strQuery = l_strQuery & "   SELECT @Prioridad=ISNULL(MAX(PrioridadEmbarque),0) FROM Embarque WHERE IDEstadoInterfaz<5" & vbCrLf
                For i = 0 To l_dtsConsulta.Tables(0).Rows.Count - 1
                    l_strQuery = l_strQuery & "   INSERT INTO Embarque(FechaHora,IDEmbarque,PrioridadEmbarque,IDAnden,CodigoDeBarras,CantidadRequerida,IDEstadoInterfaz,CantidadSurtida,CantidadSorter,CantidadConfirmada)VALUES("
                    l_strQuery = l_strQuery & "GETDATE(),'" & Convert.ToString(l_dtsConsulta.Tables(0).Rows(i).Item("IDEmbarque")).Replace("'", "''") & "',@Prioridad+1,"
                    l_strQuery = l_strQuery & l_dtsConsulta.Tables(0).Rows(i).Item("IDAnden") & ",'" & Convert.ToString(l_dtsConsulta.Tables(0).Rows(i).Item("Producto")).Replace("'", "''") & "',"
                    ' New rows start with IDEstadoInterfaz 1 and with zero surtida, sorter and
                    ' confirmed quantities.
                    l_strQuery = l_strQuery & l_dtsConsulta.Tables(0).Rows(i).Item("CantidadRequerida") & ",1,0,0,0)" & vbCrLf
                Next i

                l_strQuery = l_strQuery & "   SELECT 'EXITO'As Mensaje" & vbCrLf
                l_strQuery = l_strQuery & "   COMMIT" & vbCrLf
                l_strQuery = l_strQuery & " END TRY" & vbCrLf
                ' If any insert fails, the CATCH block returns the error text and rolls back the
                ' whole batch, so the rows are queued all together or not at all.
                l_strQuery = l_strQuery & " BEGIN CATCH" & vbCrLf
                l_strQuery = l_strQuery & "   SELECT ERROR_MESSAGE() As Mensaje;" & vbCrLf
                l_strQuery = l_strQuery & "   ROLLBACK TRANSACTION" & vbCrLf
                l_strQuery = l_strQuery & " END CATCH" & vbCrLf

                l_DBNew_Class.TipoDB = "strConnInterfaz"
                ' The returned message, either EXITO or the error text, is not examined.
                l_DBNew_Class.ObtienePrimerDato(l_strQuery)

            End If
        Catch exc As Exception
        Finally
            l_DBNew_Class = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Emails the destination of one output document that its goods are about to be picked. It
    ''' reads the document, then the picking configuration for the warehouse, company and output
    ''' type. It goes on only if EnviarAlerta is SI, the destination is read without error and it
    ''' has an e-mail address; any other outcome ends without a message. The body holds the Spanish
    ''' text, the line table, the total and the observation, then the same in English after a rule.
    ''' </summary>
    Private Sub MandarNotificacion(ByVal _IDDocumentoSalida As String, ByVal _IDBodega As Long _
                                    , ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Long)
        Dim _ConfiguracionSurtido As New ConfiguracionSurtido_Class
        Dim _DocumentoSalida As New DocumentoSalida_Class
        Dim _Detallesalida As New DetalleSalida_Class
        Dim _dtbDetalleSalida As DataTable
        Dim _destino As New Destino_Class
        Dim strBodyEspa As String = Nothing
        Dim strBodyEng As String = Nothing
        Dim strPartidas As String = Nothing
        Dim i As Integer
        Dim _CantidadTotal As Double = 0

        _DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida
        _DocumentoSalida.SeleccionaProceso()
        If _DocumentoSalida.Err = False Then
            _ConfiguracionSurtido.IDBodega = _IDBodega
            _ConfiguracionSurtido.IDCompania = CType(Session("Cia"), Long)
            _ConfiguracionSurtido.IDTipoSalida = _DocumentoSalida.IDTipoSalida
            _ConfiguracionSurtido.SeleccionaProceso()
            If _ConfiguracionSurtido.Err = False Then
                If _ConfiguracionSurtido.EnviarAlerta = "SI" Then
                    _destino.IDDestino = _DocumentoSalida.IDDestino
                    _destino.SeleccionaProceso()
                    If _destino.Err = False Then
                        If _destino.CorreoElectronico <> Nothing Then
                            strBodyEspa = "<h1>" & _destino.Nombre & ",</h1><br>"
                            strBodyEspa = strBodyEspa & "Estimado cliente.<br>"
                            strBodyEspa = strBodyEspa & "Le informamos que en este instante vamos a surtir el documento de salida <b>" & _IDDocumentoSalida & "</b> que contiene las siguientes mercancías.<br>"
                            strBodyEspa = strBodyEspa & "No. De Embarque: <b>" & _IDEmbarque & "</b><br>"
                            strBodyEspa = strBodyEspa & "Documento de referencia: <b>" & _DocumentoSalida.DocumentoReferencia & "</b><br>"
                            strBodyEspa = strBodyEspa & "Otro documento: <b>" & _DocumentoSalida.DocumentoAlternativo & "</b><br><br>"

                            strBodyEng = "Dear Customer.<br>"
                            strBodyEng = strBodyEng & "We inform you that right now we will supply the output document <b>" & _IDDocumentoSalida & "</b> containing the following goods.<br>"
                            strBodyEng = strBodyEng & "Shipping number: <b>" & _IDEmbarque & "</b><br>"
                            strBodyEng = strBodyEng & "Reference document: <b>" & _DocumentoSalida.DocumentoReferencia & "</b><br>"
                            strBodyEng = strBodyEng & "Another document: <b>" & _DocumentoSalida.DocumentoAlternativo & "</b><br><br>"

                            _dtbDetalleSalida = Nothing

                            _Detallesalida.IDEmbarque = _IDEmbarque
                            ' The detail ID is narrowed to Integer for this query.
                            _Detallesalida.IDDetalleEmbarque = CType(_IDDetalleEmbarque, Integer)
                            _Detallesalida.IDDocumentoSalida = _IDDocumentoSalida
                            _dtbDetalleSalida = _Detallesalida.SeleccionaBuscaEmbarque().Tables(0)

                            ' With no lines, the table is left out and the total stays 0.
                            If _dtbDetalleSalida.Rows.Count > 0 Then
                                ' The style block gives alternate table rows different backgrounds
                                ' and highlights a row on hover.
                                strPartidas = "<style>table tr:nth-child(2n) {background: #87CEEB;} table tr:nth-child(2n+1){	background: #ADD8E6;} table.header tr:not(:first-child):hover, table:not(.header) tr:hover { 	background:#E0FFFF; }</style>"
                                strPartidas = strPartidas & "<table border='1'><tr><th>Producto</th><th>Nombre</th><th>Lote</th><th>Cantidad</th><th>Unidad</th></tr>"
                                For i = 0 To _dtbDetalleSalida.Rows.Count - 1
                                    strPartidas = strPartidas & "<tr>"
                                    strPartidas = strPartidas & "<td>" & _dtbDetalleSalida.Rows(i).Item("IDProducto") & "</td>"
                                    strPartidas = strPartidas & "<td>" & _dtbDetalleSalida.Rows(i).Item("NombreProducto") & "</td>"
                                    strPartidas = strPartidas & "<td>" & _dtbDetalleSalida.Rows(i).Item("Lote") & "</td>"
                                    ' Each line shows CantidadRequerida, or CantidadImportada when
                                    ' the required quantity is DBNull.
                                    strPartidas = strPartidas & "<td>" & IIf(IsDBNull(_dtbDetalleSalida.Rows(i).Item("CantidadRequerida")), _dtbDetalleSalida.Rows(i).Item("CantidadImportada"), _dtbDetalleSalida.Rows(i).Item("CantidadRequerida")) & "</td>"
                                    strPartidas = strPartidas & "<td>" & _dtbDetalleSalida.Rows(i).Item("IDUnidadMedidaSalida") & "</td>"
                                    strPartidas = strPartidas & "</tr>"

                                    ' The total adds up the same per-line quantity. Example: a
                                    ' line with required 5 and a line with required null but
                                    ' imported 3 give Total: 8.
                                    _CantidadTotal = _CantidadTotal + CType(IIf(IsDBNull(_dtbDetalleSalida.Rows(i).Item("CantidadRequerida")), _dtbDetalleSalida.Rows(i).Item("CantidadImportada"), _dtbDetalleSalida.Rows(i).Item("CantidadRequerida")), Double)
                                Next
                                strPartidas = strPartidas & "</table>"
                            End If

                            strBodyEspa = strBodyEspa & strPartidas
                            strBodyEng = strBodyEng & strPartidas

                            strBodyEspa = strBodyEspa & "Total: " & _CantidadTotal.ToString() & "<br>"
                            strBodyEng = strBodyEng & "Total: " & _CantidadTotal.ToString() & "<br>"
                            strBodyEspa = strBodyEspa & "Observación: " & _DocumentoSalida.Observacion & "<br><br>"
                            strBodyEng = strBodyEng & "Observation: " & _DocumentoSalida.Observacion & "<br><br>"

                            strBodyEspa = strBodyEspa & "En breve será confirmada su salida después de hacer la validación correspondiente a los productos registrados en la solicitud por el almacén.<br>"
                            ' General Date formatting follows the server's current culture.
                            strBodyEspa = strBodyEspa & "Fecha: " & Format(Now, "General Date") & "<br><br>"

                            strBodyEng = strBodyEng & "The departure will be confirmed after doing the corresponding validation in the registered goods in the warehouse request.<br>"
                            strBodyEng = strBodyEng & "Date: " & Format(Now, "General Date") & "<br><br>"

                            strBodyEspa = strBodyEspa & "<font size='1'>Este correo es informativo, favor de no responder a esta dirección de correo, ya que no se encuentra habilitada para recibir mensajes.</font><br>"
                            strBodyEng = strBodyEng & "<font size='1'>This email is informative, please do not respond to this e-mail because it is not allowed to receive messages.</font>"

                            ' One message carries both languages: Spanish first, then a horizontal
                            ' rule and the English text.
                            strBodyEspa = strBodyEspa & "<br><hr><br>" & strBodyEng

                            ' The subject names the document in both languages; the last argument
                            ' is passed as an empty string.
                            Common_Class.MandaNotificacion(_destino.CorreoElectronico, "Documento " & _IDDocumentoSalida & " Por Surtir. For Supply", strBodyEspa, "")
                        End If
                    End If
                End If
            End If
        End If
        _ConfiguracionSurtido = Nothing
        _DocumentoSalida = Nothing
        _Detallesalida = Nothing
        _dtbDetalleSalida = Nothing
        _destino = Nothing
        strBodyEspa = Nothing
        strBodyEng = Nothing
        strPartidas = Nothing
    End Sub

    ''' <summary>
    ''' Toggles the grid sort. If lblSort already contains the requested expression, the direction
    ''' flips; any other expression starts ascending. Example: with D.Nombre ASC, sorting on
    ''' D.Nombre gives D.Nombre DESC, sorting again gives D.Nombre ASC, and sorting on another
    ''' column X gives X ASC. The grid is then queried again with the new sort passed to
    ''' DetalleSalida_Class.
    ''' </summary>
    Private Sub OrdenaGrid(ByVal _Sort As String)
        Dim l_Sort As String

        ' InStr matches substrings, so an expression contained anywhere in the current sort text
        ' counts as the current column.
        If InStr(lblSort.Text, _Sort) > 0 Then
            If InStr(lblSort.Text, " ASC") > 0 Then
                l_Sort = _Sort + " DESC"
            Else
                l_Sort = _Sort + " ASC"
            End If
        Else
            l_Sort = _Sort + " ASC"
        End If

        lblSort.Text = l_Sort

        refreshGrid()
    End Sub

    ''' <summary>
    ''' Fills the grouping and sequence-type lists from the database and selects per-sequence
    ''' grouping with destination sequencing, sorted by destination name. If the grouping list fails
    ''' to load, the sequence list is not loaded at all. The consolidated-picking list is filled in
    ''' every case. This must run before IniciaCamposGrid, whose defaults select items in these
    ''' lists.
    ''' </summary>
    Private Sub LlenaCombos()
        Dim _TipoAgrupacion As New EntidadC_Class(EntidadC_Class.Entidad.TipoAgrupacion)
        Dim _TipoSecuenciaCarga As New EntidadC_Class(EntidadC_Class.Entidad.TipoSecuenciaCarga)

        _TipoAgrupacion.CargaComboDB(ddlTipoAgrupacion)

        If _TipoAgrupacion.Err Then
            Common_Class.DisplayError(Me, _TipoAgrupacion.ErrorStr, False)
        Else
            ' Index 1 is the Secuencia position of TipoAgrupacion.
            ddlTipoAgrupacion.SelectedIndex = TipoAgrupacion.Secuencia

            _TipoSecuenciaCarga.CargaComboDB(ddlTipoSecuenciaCarga)

            If _TipoSecuenciaCarga.Err Then
                Common_Class.DisplayError(Me, _TipoSecuenciaCarga.ErrorStr, False)
            Else
                ddlTipoSecuenciaCarga.SelectedIndex = TipoSecuenciaCarga.Destino
                lblSort.Text = "D.Nombre ASC"
            End If
        End If

        Common_Class.LlenacomboSN(ddlAplicaSurtidoConsolidado, "SI")

        _TipoAgrupacion = Nothing
        _TipoSecuenciaCarga = Nothing
    End Sub

    ''' <summary>
    ''' For shipment type 2, hides the weight, volume and transport controls. The transport text
    ''' boxes are passed to Common_Class.CambioTamano with 1, 1 instead of being hidden, so unlike
    ''' the controls set to Visible = False they are still rendered with the page.
    ''' </summary>
    Private Sub ValidaTipoEmbarque()
        If CType(txtIDTipoEmbarque.Text, Integer) = TipoEmbarque.SinUnidad Then
            lblPesoVolumen.Visible = False
            txtPeso.Visible = False
            lblDiagonal.Visible = False
            txtVolumen.Visible = False
            lblTipoTransporte.Visible = False
            Common_Class.CambioTamano(txtTipoUnidadID, 1, 1)
            Common_Class.CambioTamano(txtTipoUnidadDesc, 1, 1)
            cmdTipoUnidadID.Visible = False
            lblUnidadTransporte.Visible = False
            Common_Class.CambioTamano(txtUnidadID, 1, 1)
            Common_Class.CambioTamano(txtUnidadDesc, 1, 1)
            cmdUnidadID.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Loads the stored shipment detail and shows its values. Each ID is copied into both the
    ''' visible box and its Ant twin; the Ant boxes are the baseline that Anden and UnidadTransporte
    ''' compare against to find what the user changed. It runs after IniciaCamposGrid, so the stored
    ''' grouping and consolidated-picking values replace the configured defaults.
    ''' </summary>
    Private Sub InicializaForma()
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        _DetalleEmbarque.IDEmbarque = txtEmbarque.Text.Trim()
        _DetalleEmbarque.IDDetalleEmbarque = CType(txtDetEmbarque.Text, Long)
        _DetalleEmbarque.SeleccionaProceso()
        If _DetalleEmbarque.Err = True Then
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        Else
            ' Comparing a number with Nothing compares it with 0, so a stored 0 shows an empty box
            ' while 12 shows 12.
            txtPeso.Text = IIf(_DetalleEmbarque.Peso = Nothing, Nothing, _DetalleEmbarque.Peso)
            txtVolumen.Text = IIf(_DetalleEmbarque.Volumen = Nothing, Nothing, _DetalleEmbarque.Volumen)

            txtTipoUnidadID.Text = IIf(_DetalleEmbarque.IDTipoTransporte = Nothing, Nothing, _DetalleEmbarque.IDTipoTransporte)
            txtTipoUnidadIDAnt.Text = IIf(_DetalleEmbarque.IDTipoTransporte = Nothing, Nothing, _DetalleEmbarque.IDTipoTransporte)
            txtTipoUnidadDesc.Text = _DetalleEmbarque.NombreTipoTransporte

            txtUnidadID.Text = IIf(_DetalleEmbarque.IDUnidadTransporte = Nothing, Nothing, _DetalleEmbarque.IDUnidadTransporte)
            txtUnidadIDAnt.Text = IIf(_DetalleEmbarque.IDUnidadTransporte = Nothing, Nothing, _DetalleEmbarque.IDUnidadTransporte)
            txtUnidadDesc.Text = _DetalleEmbarque.NombreUnidadTransporte

            txtAndenID.Text = IIf(_DetalleEmbarque.IDAnden = Nothing, Nothing, _DetalleEmbarque.IDAnden)
            txtAndenIDAnt.Text = IIf(_DetalleEmbarque.IDAnden = Nothing, Nothing, _DetalleEmbarque.IDAnden)
            txtAndenDesc.Text = _DetalleEmbarque.NombreAnden

            ddlAplicaSurtidoConsolidado.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaSurtidoConsolidado, _DetalleEmbarque.AplicaSurtidoConsolidado)

            ddlTipoAgrupacion.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoAgrupacion, CType(_DetalleEmbarque.IDTipoAgrupacion, String))
            ' A detail with no stored sequence type (0) keeps the configured default.
            If _DetalleEmbarque.IDTipoSecuenciaCarga <> 0 Then
                ddlTipoSecuenciaCarga.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoSecuenciaCarga, CType(_DetalleEmbarque.IDTipoSecuenciaCarga, String))
            End If


            ' The shipment-type layout is applied only when the detail was read without error.
            ValidaTipoEmbarque()
        End If
        _DetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Checks page access for the signed-in user and the session role, and redirects to the
    ''' invalid-access page when Seguridad_Class.Valida refuses. On postbacks,
    ''' Seguridad_Class.EliminaCookie runs first.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        If Not _Seguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 1, 6, 5) Then
            ' Response.Redirect ends the response, so the rest of the page does not run for a
            ' refused user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Tells whether this shipment has not yet been sent to the sorter by counting its rows in the
    ''' Embarque table on strConnInterfaz. Only a numeric count of 0 returns True. A count such as
    ''' 3, a non-numeric reply or an exception returns False.
    ''' </summary>
    Private Function ValidaSorterGalvarel() As Boolean
        Dim l_DBNew_Class As New DBNew_Class
        Dim l_strConsulta As String
        Dim l_blnSorterGalvarel As Boolean = False

        Try
            l_DBNew_Class.TipoDB = "strConnInterfaz"

            l_strConsulta = l_DBNew_Class.ObtienePrimerDato("SELECT COUNT(*) FROM EMBARQUE(NOLOCK)WHERE IDEmbarque='" & txtEmbarque.Text.Replace("'", "").Trim() & "'")
            If IsNumeric(l_strConsulta) AndAlso CType(l_strConsulta, Integer) = 0 Then
                l_blnSorterGalvarel = True
            End If
        Catch exc As Exception
        End Try

        Return l_blnSorterGalvarel
    End Function

    ''' <summary>
    ''' Checks access on every request. The first request reads the shipment, detail, shipment type
    ''' and warehouse from the query string; the numeric values pass through Long or Integer, so 007
    ''' is stored as 7. It then builds the page in a fixed order: lists, configured defaults, stored
    ''' values, then the grouping mode and the grid. Postbacks do not rebuild the page here; the
    ''' grid and boxes come back from posted and view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            txtEmbarque.Text = Request.QueryString.Get("embarqueID").Trim()
            txtDetEmbarque.Text = CType(CType(Request.QueryString.Get("detalleEmbarqueID"), Long), String)
            txtIDTipoEmbarque.Text = CType(CType(Request.QueryString.Get("tipoEmbarqueID"), Integer), String)
            txtNombreTipoEmbarque.Text = EntidadC_Class.readIndex(CType(txtIDTipoEmbarque.Text, Integer), EntidadC_Class.Entidad.TipoEmbarque)

            txtBodegaID.Text = CType(CType(Request.QueryString.Get("BodegaID"), Long), String)
            txtBodegaDesc.Text = Bodega_Class.readIndex(CType(Request.QueryString.Get("BodegaID"), Long))

            LlenaCombos()
            IniciaCamposGrid()
            InicializaForma()
            ' The sequence position is saved before FuncionalidadTipoAgrupacion, which can reapply
            ' the configured default to the list.
            Dim l_intTipoSecuenciaCarga As Integer = ddlTipoSecuenciaCarga.SelectedIndex

            FuncionalidadTipoAgrupacion()
            ' The stored sequence type takes precedence over the configured default reapplied above.
            If l_intTipoSecuenciaCarga >= 0 AndAlso ddlTipoSecuenciaCarga.SelectedIndex <> l_intTipoSecuenciaCarga Then
                ddlTipoSecuenciaCarga.SelectedIndex = l_intTipoSecuenciaCarga
                ' refreshGrid runs again so that the grid matches the restored sequence type.
                refreshGrid()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The DataGrid sort expression goes to OrdenaGrid, which toggles lblSort and queries again.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        OrdenaGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Only a rebind is needed: refreshGrid chooses the query and vistaGrid the columns for the new
    ''' sequence type.
    ''' </summary>
    Private Sub ddlTipoSecuenciaCarga_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlTipoSecuenciaCarga.SelectedIndexChanged
        refreshGrid()
    End Sub

    ''' <summary>
    ''' A grouping change needs the full mode switch, which also enables or disables controls and
    ''' resets the sort.
    ''' </summary>
    Private Sub ddlTipoAgrupacion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlTipoAgrupacion.SelectedIndexChanged
        FuncionalidadTipoAgrupacion()
    End Sub

    ''' <summary>
    ''' For the GALVAREL subproject the release runs only if every line has a valid DUN14 and the
    ''' shipment was never sent to the sorter. Any other subproject runs Liberacion once in the Else
    ''' branch. l_blnDUN14 stays False there, so neither the second call nor the error message is
    ''' reached.
    ''' </summary>
    Private Sub cmdGenerarSurtido_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerarSurtido.ServerClick
        Dim l_blnValido As Boolean = True
        Dim l_strSubProyecto As String
        Dim l_blnDUN14 As Boolean = False
        Dim l_DetalleSalida_Class As New DetalleSalida_Class

        Try
            l_strSubProyecto = Common_Class.ObtieneSubProyecto(CType(Session("Cia"), String))

            If l_strSubProyecto = "GALVAREL" Then
                l_DetalleSalida_Class.IDEmbarque = txtEmbarque.Text
                ' Both checks run for that subproject before the decision below; ValidaDUN14 is
                ' called with only the shipment ID set.
                l_blnDUN14 = l_DetalleSalida_Class.ValidaDUN14()
                l_blnValido = ValidaSorterGalvarel()
            Else
                Liberacion()
            End If

            If l_blnValido And l_blnDUN14 Then
                Liberacion()
            ElseIf l_strSubProyecto = "GALVAREL" Then
                Common_Class.DisplayError(Me, "El embarque no puede ser liberado por segunda vez debido a que ya se envio la informacion al sorter o debido a que una o varias partidas no contienen un DUN14 valido.", False)
            End If
        Catch exc As Exception
            ' Liberacion handles its own step errors, so this Catch sees exceptions raised outside
            ' its Try, such as in the subproject lookup, the two checks or the notification code
            ' after the commit.
            Common_Class.DisplayError(Me, exc.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the row count into the first cell of the footer. The footer is created after all data
    ''' rows, so Items.Count at this point is the number of rows bound.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString()
        End Select
    End Sub

End Class
