' Builds an entry (ingreso) document from the detail lines of an existing exit (salida) document.
' On the first load, the page checks permission and applies the per-field configuration for the
' entry type (visibility, editability, defaults). It then fills the header from the query string,
' the session and the exit document, and binds the exit lines to DGDatos, where each row gets a
' checkbox and an editable quantity prefilled from cell 6. On accept, cmdAceptar_ServerClick
' checks the dates, RecorreProducto checks the entry ID and the selection, and
' CreaDocumentoIngreso writes the header and one detail per checked row through a single
' TransaccionDB, which Procesa commits or which is rolled back. The sort column and direction
' persist in ViewState and lblSort, so paging and reloads keep them.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.DataGrid


Partial Public Class doc_DoctoEntradaXDevolucionDet
    Inherits System.Web.UI.Page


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

#Region " Enumeraciones "

    ''' <summary>
    ''' PorRecibir is written into txtIDEstadoIngreso by InicializaForma and also passed to
    ''' EntidadC_Class.readIndex to fetch the display name for that state.
    ''' </summary>
    Private Enum EstadoIngreso
        PorRecibir = 1
    End Enum

    Private Enum CondicionIngreso
        IngresoTotal = 1
    End Enum

    ''' <summary>
    ''' CapturadoPorUsuario fills txtProcedenciaID in InicializaForma, and its display name is read
    ''' through EntidadC_Class.readIndex.
    ''' </summary>
    Private Enum Procedencia
        CapturadoPorUsuario = 2
    End Enum

#End Region

    ''' <summary>
    ''' TransaccionDB has no declared type, so rollback is resolved at run time. Any exception is
    ''' swallowed, which lets callers invoke this after a failed commit or a failed detail without a
    ''' second error replacing the message already shown.
    ''' </summary>
    Private Sub Rollback(ByVal TransaccionDB)
        Try
            TransaccionDB.rollback()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Commits the transaction opened by CreaDocumentoIngreso. A commit exception is shown here,
    ''' the transaction is rolled back and False is returned. When the transaction object's Err flag
    ''' is set, the transaction is also rolled back and its ErrorStr is shown.
    ''' </summary>
    Private Function Procesa(ByVal TransaccionDB) As Boolean
        Dim bOK = False
        Try
            TransaccionDB.commit()
            bOK = True
        Catch ex As Exception
            Rollback(TransaccionDB)
            Common_Class.DisplayError(Me, ex.Message)
        Finally
            ' The Finally runs after both a successful and a failed commit. A set Err flag
            ' therefore turns the result to False even when commit raised nothing, and after a
            ' failed commit this can roll back a second time, with that exception swallowed by
            ' Rollback.
            If TransaccionDB.Err Then
                Rollback(TransaccionDB)
                Common_Class.DisplayError(Me, TransaccionDB.ErrorStr)
                bOK = False
            End If
        End Try
        Procesa = bOK
    End Function

    ''' <summary>
    ''' Adds one detail line to the entry document through the transaction passed ByRef. The entry
    ''' type, company and exit document come from the page's textboxes, and the exit detail ID
    ''' becomes the exit subdetail reference. On an Ingreso_Class error it shows ErrorStr and
    ''' returns False, which makes CreaDocumentoIngreso stop its loop and roll back.
    ''' </summary>
    Private Function DetalleIngreso(ByVal _IDDocumentoIngreso As String, _
                                    ByVal _IDProducto As String, ByVal _CantidadPedida As Double, _
                                    ByVal _IDDetalleIngreso As Long, ByVal _IDDetalleSalida As Long, _
                                    ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, _
                                    ByRef _TransaccionDB As Object) As Boolean
        Dim oIngreso As Ingreso_Class = New Ingreso_Class
        Dim _IDTipoIngreso As Integer = txtTipoIngresoID.Text
        Dim _IDCompania As Long = txtIDCompania.Text.Trim
        Dim _IDDocumentoSalida As String = txtDocto.Text.Trim
        ' Narrowing from Long to Integer, so a detail ID above Integer.MaxValue throws
        ' OverflowException at this line.
        Dim _IDSubdetalleSalida As Integer = _IDDetalleSalida
        ' CreaDocumentoIngreso passes "NO" for both transaction flags and commits only afterwards
        ' through Procesa, so each detail is written through the same TransaccionDB that the
        ' header call filled in.
        oIngreso.CreaDetalleIngreso(_IDDocumentoIngreso, _IDTipoIngreso, _IDDetalleIngreso, _IDCompania, _IDProducto, _
                                    _CantidadPedida, _InicioTransaccion, _FinTransaccion, _TransaccionDB, _
                                    Nothing, Nothing, _IDDocumentoSalida, _IDSubdetalleSalida, Nothing, Nothing)
        If oIngreso.Err = True Then
            Common_Class.DisplayError(Me, oIngreso.ErrorStr)
            oIngreso = Nothing
            Return False
        Else
            oIngreso = Nothing
            Return True
        End If
    End Function

    ''' <summary>
    ''' Writes the header and the checked rows as one unit. The header call passes InicioTransaccion
    ''' "SI" and returns TransaccionDB through its argument, every detail reuses it, and Procesa
    ''' commits only when all details succeeded. The first failing detail exits the loop and the
    ''' whole transaction is rolled back. On success the grid reloads and cmdAceptar is disabled.
    ''' </summary>
    Private Sub CreaDocumentoIngreso()
        Dim oIngreso As Ingreso_Class = New Ingreso_Class

        ' DGDatos.Items holds only the rows rendered on the current page, so only checked rows on
        ' that page become details.
        Dim IC As Long = DGDatos.Items.Count
        Dim IL As Long
        Dim IDDetalleSalida As Long

        Dim _IDBodega As Long = txtIDBodega.Text.Trim
        Dim _IDCompania As Long = txtIDCompania.Text.Trim
        Dim _IDTipoIngreso As Integer = txtTipoIngresoID.Text
        Dim _IDOrigen As String = txtOrigenID.Text.Trim
        Dim _IDCondicionIngreso As Integer = txtIDCondicionIngreso.Text
        Dim _IDDocumentoIngreso As String = txtIDDocumentoIngreso.Text.Trim
        ' A Date set to Nothing is Date.MinValue in VB. A date stays at that value when its
        ' textbox is blank, and otherwise the text is parsed with the current culture.
        Dim _FechaDocto As Date = Nothing
        Dim _FechaInicio As Date = Nothing
        Dim _FechaFin As Date = Nothing
        Dim _Obs As String = BuscaEliminaCadena("'", txtObs.Text.Trim)
        Dim _Nota1 As String = BuscaEliminaCadena("'", txtNota1.Text.Trim)
        Dim _Nota2 As String = BuscaEliminaCadena("'", txtNota2.Text.Trim)
        ' Entry detail numbers start at 1 and advance only for rows actually written, so they stay
        ' consecutive past unchecked rows. Example: if rows 0, 2 and 5 are checked, they get
        ' detail numbers 1, 2 and 3.
        Dim _IDSubDetalleIngreso As Long = 1
        Dim _InicioTransaccion As String = "SI"
        Dim _FinTransaccion As String = "NO"
        Dim TransaccionDB

        Dim _IDProducto As String
        Dim _CantidadPedida As Double
        Dim bOK As Boolean = False

        If txtFechaDocto.Text.Trim <> vbNullString Then _FechaDocto = txtFechaDocto.Text
        If txtFechaInicio.Text.Trim <> vbNullString Then _FechaInicio = txtFechaInicio.Text
        If txtFechaFin.Text.Trim <> vbNullString Then _FechaFin = txtFechaFin.Text
        oIngreso.CreaDocumentoIngreso(_IDBodega, _IDCompania, _IDTipoIngreso, _
                                      _IDOrigen, _IDCondicionIngreso, _IDDocumentoIngreso, _
                                      _InicioTransaccion, _FinTransaccion, TransaccionDB, _
                                      _FechaDocto, _FechaInicio, _
                                      _FechaFin, _Obs, _Nota1, _Nota2)
        If oIngreso.Err = False Then
            ' From here on both flags are "NO", so no detail opens or closes the transaction.
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            For IL = 0 To IC - 1
                ' The selection checkbox sits at Controls(1) of the last column, the same position
                ' RecorreProducto and RecorreGrid read.
                If CType(DGDatos.Items(IL).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked = True Then
                    ' Cell 0 holds the exit detail ID, cell 2 the product, and the textbox in cell
                    ' 7 the quantity to receive, prefilled by RecorreGrid from cell 6. These
                    ' indexes must match the grid's column layout.
                    IDDetalleSalida = DGDatos.Items(IL).Cells(0).Text
                    _IDProducto = DGDatos.Items(IL).Cells(2).Text
                    ' The textbox text is converted to Double with current-culture rules, and
                    ' non-numeric text makes this conversion throw.
                    _CantidadPedida = CType(DGDatos.Items(IL).Cells(7).Controls(1), TextBox).Text
                    bOK = DetalleIngreso(_IDDocumentoIngreso, _IDProducto, _CantidadPedida, _IDSubDetalleIngreso, IDDetalleSalida, _InicioTransaccion, _FinTransaccion, TransaccionDB)
                    If bOK = False Then
                        Exit For
                    End If
                    _IDSubDetalleIngreso = _IDSubDetalleIngreso + 1
                End If
            Next
            ' bOK stays False when no row was checked. RecorreProducto only calls this method
            ' after finding at least one enabled, checked row.
            If bOK = True Then
                bOK = Procesa(TransaccionDB)
                If bOK Then
                    ' Reloading re-reads the exit document's lines. Disabling cmdAceptar keeps
                    ' this rendering of the page from submitting the same selection again.
                    refreshGrid()
                    cmdAceptar.Disabled = True
                    Common_Class.DisplayMsg(Me, "Creación Documento Ingreso", "Exito en la generación del documento de ingreso: " & _IDDocumentoIngreso)
                End If
            Else
                ' The failing detail's message was already shown by DetalleIngreso, so only the
                ' rollback is needed here.
                Rollback(TransaccionDB)
            End If
        Else
            Common_Class.DisplayError(Me, oIngreso.ErrorStr)
        End If

        oIngreso = Nothing
    End Sub


    ''' <summary>
    ''' Gatekeeper for CreaDocumentoIngreso: the entry ID must not exist yet, and at least one
    ''' enabled row must be checked. Disabled checkboxes, which are rows RecorreGrid locked for a
    ''' blank cell 6, are forced unchecked here, so CreaDocumentoIngreso, which reads only Checked,
    ''' never picks them up.
    ''' </summary>
    Private Sub RecorreProducto()
        Dim _CheckBox As CheckBox
        Dim IL As Long
        Dim IC As Long = DGDatos.Items.Count
        Dim bSelecciona As Boolean = False

        If ValidaDocumentoIngreso() = True Then
            For IL = 0 To IC - 1
                _CheckBox = DGDatos.Items(IL).Cells(DGDatos.Columns.Count - 1).Controls(1)
                If _CheckBox.Enabled = True Then
                    If _CheckBox.Checked Then
                        bSelecciona = True
                    End If
                Else
                    _CheckBox.Checked = False
                End If
            Next
            If bSelecciona = True Then
                ' proceso de crear documento de ingreso
                CreaDocumentoIngreso()
            Else
                Common_Class.DisplayMsg(Me, "Creación Documento Ingreso", "Seleccionar al menos un producto")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the entry ID textbox is blank, since no lookup is made, or when the count
    ''' by key for that ID is 0. A nonzero count or a DocumentoIngreso_Class error shows a message
    ''' and returns False.
    ''' </summary>
    Private Function ValidaDocumentoIngreso() As Boolean
        Dim oDocumentoIngreso As DocumentoIngreso_Class = New DocumentoIngreso_Class
        Dim Registros As Long
        Dim bOK As Boolean = False

        If txtIDDocumentoIngreso.Text.Trim <> vbNullString Then
            oDocumentoIngreso.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim
            Registros = oDocumentoIngreso.CuentaPorCondicion(DocumentoIngreso_Class.TipoCuenta.PorLlave)
            If oDocumentoIngreso.Err = False Then
                If Registros = 0 Then
                    bOK = True
                Else
                    Common_Class.DisplayError(Me, "El documento de ingreso ya existe en el sistema")
                End If
            Else
                Common_Class.DisplayError(Me, oDocumentoIngreso.ErrorStr)
            End If
        Else
            bOK = True
        End If
        oDocumentoIngreso = Nothing
        Return bOK
    End Function


    ''' <summary>
    ''' Runs after every bind. It copies cell 6 into each row's editable quantity textbox in cell 7,
    ''' so the default quantity to receive is the value shown in cell 6.
    ''' </summary>
    Private Sub RecorreGrid()
        Dim _CheckBox As CheckBox
        Dim _textbox As TextBox
        Dim IL As Long
        Dim _Cantidad As Double
        ' IC holds the last index here, not the count as in RecorreProducto, so the loop bound
        ' uses no "- 1".
        Dim IC As Long = DGDatos.Items.Count - 1
        For IL = 0 To IC
            _CheckBox = DGDatos.Items(IL).Cells(DGDatos.Columns.Count - 1).Controls(1)
            _textbox = DGDatos.Items(IL).Cells(7).Controls(1)
            ' The DataGrid renders an empty or null bound value as "&nbsp;". Such rows get 0, and
            ' their checkbox and textbox are locked so they cannot be selected.
            If DGDatos.Items(IL).Cells(6).Text <> "&nbsp;" Then
                ' Example: a cell text of "12" becomes 12.0 and is written back to the textbox as
                ' "12". A non-numeric text other than "&nbsp;" makes this conversion throw.
                _Cantidad = DGDatos.Items(IL).Cells(6).Text
            Else
                _Cantidad = 0
                _CheckBox.Enabled = False
                _CheckBox.Checked = False
                _textbox.Enabled = False
            End If
            _textbox.Text = _Cantidad
        Next
    End Sub

    ''' <summary>
    ''' Saves the exit document ID and the exit document's warehouse (txtBodegaID, not txtIDBodega)
    ''' through VariablesPC_Class, under the user name and keys built from this page's path plus
    ''' ".IDDocumentoSalida" or ".IDBodega". Grid calls it only when rows were bound.
    ''' </summary>
    Private Sub EscribeValores()
        Dim oVariable As VariablesPC_Class = New VariablesPC_Class

        oVariable.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoSalida", txtDocto.Text)
        oVariable.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtBodegaID.Text)

        If oVariable.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
        End If
    End Sub

    ''' <summary>
    ''' Loads the exit document's detail lines in the order already set on _DetalleSalida and binds
    ''' them to DGDatos. If DataBind throws, the catch resets to page 0 and binds again, which
    ''' covers a CurrentPageIndex left beyond the last page after the row count shrank.
    ''' </summary>
    Private Sub Grid(ByVal _DetalleSalida As DetalleSalida_Class)
        Dim ds As DataSet

        _DetalleSalida.IDDocumentoSalida = Trim(txtDocto.Text)
        ds = _DetalleSalida.Selecciona
        If _DetalleSalida.Err Then
            Common_Class.DisplayError(Me, _DetalleSalida.ErrorStr)
        Else
            DGDatos.DataSource = ds
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' The Finally runs whether or not the first bind failed. With rows present, the
                ' values are saved and the quantities prefilled. Without rows, the grid is bound
                ' to Nothing so it renders empty.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    ' RecorreGrid must follow every bind, since binding creates the row controls
                    ' whose quantity textboxes it fills.
                    RecorreGrid()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The default order is exit document, detail and subdetail, ascending. A sort chosen earlier
    ''' through the column headers is reapplied from ViewState, so reloads after paging or after a
    ''' commit keep it.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _DetalleSalida As DetalleSalida_Class = New DetalleSalida_Class

        _DetalleSalida.CampoOrdena = "IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida"
        _DetalleSalida.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DetalleSalida.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DetalleSalida.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(_DetalleSalida)
        _DetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Three sort keys map to DS-qualified columns, and any other key passes through unchanged.
    ''' Clicking the same column again toggles the direction: lblSort remembers the last ascending
    ''' key and is cleared when DESC is chosen. Example: IDProducto gives ASC, a second click gives
    ''' DESC, and a third click gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _DetalleSalida As DetalleSalida_Class = New DetalleSalida_Class

        Select Case _CampoOrdena
            Case "IDDetalleSalida"
                _DetalleSalida.CampoOrdena = "DS.IDDetalleSalida"
            Case "IDSubdetalleSalida"
                _DetalleSalida.CampoOrdena = "DS.IDSubdetalleSalida"
            Case "IDProducto"
                _DetalleSalida.CampoOrdena = "DS.IDProducto"
            Case Else
                _DetalleSalida.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            _DetalleSalida.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DetalleSalida.TipoOrdena = "ASC"
        End If
        ' ViewState stores the mapped column, such as DS.IDProducto, which the parameterless
        ' overload then uses unchanged.
        ViewState("CampoOrdena") = _DetalleSalida.CampoOrdena
        ViewState("TipoOrdena") = _DetalleSalida.TipoOrdena

        Grid(_DetalleSalida)
        _DetalleSalida = Nothing
    End Sub


    ''' <summary>
    ''' Three successive ObtieneSubCadena calls on ValorDefault with "," supply the relative marker,
    ''' the amount and the unit. If any part is empty, the result stays Date.MinValue. Only "Hoy"
    ''' sets the base to today, while any other marker leaves the base at Date.MinValue before the
    ''' offset. The units are "Dia", "Mes" and "Anio", and any other unit returns the base
    ''' unchanged. Example: "Hoy", "1" and "Dia" give tomorrow.
    ''' </summary>
    Private Function ValorDefaultFecha(ByVal ValorDefault As String) As Date
        Dim _esRelativa, _Cantidad, _Parametro As String
        Dim dRet As Date = Nothing

        _esRelativa = ObtieneSubCadena(ValorDefault, ",")
        If _esRelativa <> vbNullString Then
            _Cantidad = ObtieneSubCadena(ValorDefault, ",")
            If _Cantidad <> vbNullString Then
                _Parametro = ObtieneSubCadena(ValorDefault, ",")
                If _Parametro <> vbNullString Then
                    If _esRelativa = "Hoy" Then
                        dRet = Date.Today
                    End If
                    Select Case _Parametro
                        Case "Dia"
                            ' CDbl parses the amount with the current culture and throws on
                            ' non-numeric text.
                            dRet = DateAdd(DateInterval.Day, CDbl(_Cantidad), dRet)
                        Case "Mes"
                            dRet = DateAdd(DateInterval.Month, CDbl(_Cantidad), dRet)
                        Case "Anio"
                            dRet = DateAdd(DateInterval.Year, CDbl(_Cantidad), dRet)
                    End Select
                End If
            End If
        End If
        Return dRet
    End Function

    ''' <summary>
    ''' Copies one field's configured default into its textbox. A default of "NULL" first lands in
    ''' the textbox and is then replaced by Nothing, which leaves the box empty. Date fields go
    ''' through ValorDefaultFecha, and their text comes from VB's implicit Date-to-String
    ''' conversion. Fields not listed here are ignored. IniciaCamposGrid calls this only when the
    ''' default is nonblank.
    ''' </summary>
    Private Sub ValorCamposGrid(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class)
        Dim dt As String
        Select Case _ConfiguracionDocumentoIngreso.Campo
            Case "IDDestino"
                txtDestinoID.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = vbNullString, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtDestinoID.Text = "NULL" Then
                    txtDestinoID.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
            Case "DocumentoReferencia"
                txtDoctoReferencia.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = vbNullString, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtDoctoReferencia.Text = "NULL" Then
                    txtDoctoReferencia.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
            Case "FechaDocumento"
                dt = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = vbNullString, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If dt = "NULL" Then
                    dt = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
                ' For a "NULL" default, dt has become Nothing and compares equal to vbNullString,
                ' so the date textbox keeps its current text.
                If dt <> vbNullString Then
                    txtFechaDocto.Text = ValorDefaultFecha(dt)
                End If
            Case "FechaInicio"
                dt = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = vbNullString, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If dt = "NULL" Then
                    dt = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
                If dt <> vbNullString Then
                    txtFechaInicio.Text = ValorDefaultFecha(dt)
                End If
            Case "FechaFin"
                dt = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = vbNullString, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If dt = "NULL" Then
                    dt = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
                If dt <> vbNullString Then
                    txtFechaFin.Text = ValorDefaultFecha(dt)
                End If
            Case "Observacion"
                txtObs.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = vbNullString, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtObs.Text = "NULL" Then
                    txtObs.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
            Case "Nota1"
                txtNota1.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = vbNullString, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtNota1.Text = "NULL" Then
                    txtNota1.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
            Case "Nota2"
                txtNota2.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = vbNullString, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtNota2.Text = "NULL" Then
                    txtNota2.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Locks or unlocks one field's textbox through Common_Class. For fields with a picker button
    ''' (destination and the three dates), the button shows only when the field is editable. Because
    ''' IniciaCamposGrid calls this after VisibleCamposGrid, a non-editable field's button ends
    ''' hidden even though VisibleCamposGrid showed it.
    ''' </summary>
    Private Sub EditableCamposGrid(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class, ByVal bEditable As Boolean)
        Select Case _ConfiguracionDocumentoIngreso.Campo
            Case "IDDestino"
                If bEditable Then
                    Common_Class.Editable(txtDestinoID)
                    cmdDestino.Visible = True
                Else
                    Common_Class.NoEditable(txtDestinoID)
                    cmdDestino.Visible = False
                End If
            Case "DocumentoReferencia"
                If bEditable Then
                    Common_Class.Editable(txtDoctoReferencia)
                Else
                    Common_Class.NoEditable(txtDoctoReferencia)
                End If
            Case "FechaDocumento"
                If bEditable Then
                    Common_Class.Editable(txtFechaDocto)
                    cmdFechaDocto.Visible = True
                Else
                    Common_Class.NoEditable(txtFechaDocto)
                    cmdFechaDocto.Visible = False
                End If
            Case "FechaInicio"
                If bEditable Then
                    Common_Class.Editable(txtFechaInicio)
                    cmdFechaInicio.Visible = True
                Else
                    Common_Class.NoEditable(txtFechaInicio)
                    cmdFechaInicio.Visible = False
                End If
            Case "FechaFin"
                If bEditable Then
                    Common_Class.Editable(txtFechaFin)
                    cmdFechaFin.Visible = True
                Else
                    Common_Class.NoEditable(txtFechaFin)
                    cmdFechaFin.Visible = False
                End If
            Case "Observacion"
                If bEditable Then
                    Common_Class.Editable(txtObs)
                Else
                    Common_Class.NoEditable(txtObs)
                End If
            Case "Nota1"
                If bEditable Then
                    Common_Class.Editable(txtNota1)
                Else
                    Common_Class.NoEditable(txtNota1)
                End If
            Case "Nota2"
                If bEditable Then
                    Common_Class.Editable(txtNota2)
                Else
                    Common_Class.NoEditable(txtNota2)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Shows or hides the label and controls of one field. The date textboxes are not hidden but
    ''' resized through CambioTamano, so they still render. IniciaCamposGrid later checks them with
    ''' TamanoVisible to decide whether lblFechas shows.
    ''' </summary>
    Private Sub VisibleCamposGrid(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class, ByVal bVisible As Boolean)
        Select Case _ConfiguracionDocumentoIngreso.Campo
            Case "IDDestino"
                lblDestino.Visible = bVisible
                txtDestinoID.Visible = bVisible
                txtDestinoDesc.Visible = bVisible
                cmdDestino.Visible = bVisible
            Case "DocumentoReferencia"
                lblDocumentoReferencia.Visible = bVisible
                txtDoctoReferencia.Visible = bVisible
            Case "FechaDocumento"
                lblFechaDocumento.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(txtFechaDocto, 22, 70)
                Else
                    Common_Class.CambioTamano(txtFechaDocto, 1, 1)
                End If
                cmdFechaDocto.Visible = bVisible
            Case "FechaInicio"
                lblFechaInicio.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(txtFechaInicio, 22, 70)
                Else
                    Common_Class.CambioTamano(txtFechaInicio, 1, 1)
                End If
                cmdFechaInicio.Visible = bVisible
            Case "FechaFin"
                lblFechaFin.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(txtFechaFin, 22, 70)
                Else
                    Common_Class.CambioTamano(txtFechaFin, 1, 1)
                End If
                cmdFechaFin.Visible = bVisible
            Case "Observacion"
                lblObservacion.Visible = bVisible
                txtObs.Visible = bVisible
            Case "Nota1"
                lblNota1.Visible = bVisible
                txtNota1.Visible = bVisible
            Case "Nota2"
                lblNota2.Visible = bVisible
                txtNota2.Visible = bVisible
        End Select
    End Sub

    ''' <summary>
    ''' Reads the field configuration for the entity "DocumentoIngreso", keyed by warehouse, company
    ''' and entry type from the query string, and applies it row by row. A visible field gets its
    ''' editability and, when ValorDefault is nonblank, its default, while a hidden field is only
    ''' hidden. Afterwards, each section label is hidden when none of its fields shows.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim oConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class = New ConfiguracionDocumentoIngreso_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim IL As Integer = 0

        oConfiguracionDocumentoIngreso.IDBodega = Request.QueryString.Get("IDBodega")
        oConfiguracionDocumentoIngreso.IDCompania = Request.QueryString.Get("IDCompania")
        oConfiguracionDocumentoIngreso.IDTipoIngreso = Request.QueryString.Get("IDTipoIngreso")
        oConfiguracionDocumentoIngreso.Entidad = "DocumentoIngreso"
        ds = oConfiguracionDocumentoIngreso.SeleccionaBuscaGeneral()
        If oConfiguracionDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, oConfiguracionDocumentoIngreso.ErrorStr)
        Else
            dt = ds.Tables(0)
            If (dt.Rows.Count > 0) Then
                ' Rows are read through IL rather than dr. IL advances once per row, so both refer
                ' to the same row.
                For Each dr As DataRow In dt.Rows
                    oConfiguracionDocumentoIngreso.Campo = CStr(dt.Rows(IL)("Campo"))
                    oConfiguracionDocumentoIngreso.Visible = CStr(dt.Rows(IL)("Visible"))
                    oConfiguracionDocumentoIngreso.Editable = CStr(dt.Rows(IL)("Editable"))
                    oConfiguracionDocumentoIngreso.Modificable = CStr(dt.Rows(IL)("Modificable"))
                    ' A DBNull ValorDefault becomes Nothing, which the nonblank check below treats
                    ' as empty, so no default is applied for it.
                    oConfiguracionDocumentoIngreso.ValorDefault = IIf(dt.Rows(IL).IsNull("ValorDefault"), Nothing, dt.Rows(IL)("ValorDefault"))
                    ' Any Visible value other than "SI" hides the field, and any Editable value
                    ' other than "NO" makes it editable.
                    If oConfiguracionDocumentoIngreso.Visible = "SI" Then
                        VisibleCamposGrid(oConfiguracionDocumentoIngreso, True)
                        If oConfiguracionDocumentoIngreso.Editable = "NO" Then
                            EditableCamposGrid(oConfiguracionDocumentoIngreso, False)
                        Else
                            EditableCamposGrid(oConfiguracionDocumentoIngreso, True)
                        End If
                        If oConfiguracionDocumentoIngreso.ValorDefault <> vbNullString Then
                            ValorCamposGrid(oConfiguracionDocumentoIngreso)
                        End If
                    Else
                        VisibleCamposGrid(oConfiguracionDocumentoIngreso, False)
                    End If
                    IL = IL + 1
                Next
            End If
            If Not (Common_Class.TamanoVisible(txtFechaDocto) Or Common_Class.TamanoVisible(txtFechaInicio) Or Common_Class.TamanoVisible(txtFechaFin)) Then
                lblFechas.Visible = False
            End If
            If Not (txtObs.Visible Or txtNota1.Visible Or txtNota2.Visible) Then
                lblObsNotas.Visible = False
            End If
        End If
        oConfiguracionDocumentoIngreso = Nothing
        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not (dt Is Nothing) Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Looks up the entry condition for the warehouse, company and entry type currently in the
    ''' textboxes. It stores the condition ID in txtIDCondicionIngreso, which CreaDocumentoIngreso
    ''' converts to Integer for the header. It runs at the end of InicializaForma, after those
    ''' textboxes are filled.
    ''' </summary>
    Private Sub ConfiguracionIngreso()
        Dim oConfiguracionIngreso As ConfiguracionIngreso_Class = New ConfiguracionIngreso_Class
        oConfiguracionIngreso.IDBodega = txtIDBodega.Text
        oConfiguracionIngreso.IDCompania = txtIDCompania.Text
        oConfiguracionIngreso.IDTipoIngreso = txtTipoIngresoID.Text
        oConfiguracionIngreso.SeleccionaProceso()
        If oConfiguracionIngreso.Err = True Then
            Common_Class.DisplayError(Me, oConfiguracionIngreso.ErrorStr)
        Else
            txtIDCondicionIngreso.Text = CStr(oConfiguracionIngreso.IDCondicionIngreso)
            txtNombreCondicionIngreso.Text = oConfiguracionIngreso.NombreCondicionIngreso
        End If
        oConfiguracionIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Restores the entry document ID saved for this user under this page's path plus
    ''' ".IDDocumentoIngreso". A blank result passes ValidaDocumentoIngreso without a lookup.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim oVariable As VariablesPC_Class = New VariablesPC_Class

        txtIDDocumentoIngreso.Text = oVariable.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoIngreso")

        oVariable = Nothing
    End Sub

    Private Sub InicializaForma()
        Dim _Salida As DocumentoSalida_Class = New DocumentoSalida_Class
        Dim _Fecha As Date

        ObtieneValores()

        ' Trim throws when IDDocumentoSalida is absent from the query string.
        txtDocto.Text = Request.QueryString.Get("IDDocumentoSalida").Trim
        txtTipoIngresoID.Text = Request.QueryString.Get("IDTipoIngreso")
        txtTipoIngresoDesc.Text = Request.QueryString.Get("NombreTipoIngreso")

        _Salida.IDDocumentoSalida = txtDocto.Text.Trim
        _Salida.SeleccionaProceso()
        If _Salida.Err = True Then
            Common_Class.DisplayError(Me, _Salida.ErrorStr)
        Else
            ' The header fields are filled only when the exit document loads without error.
            ' Otherwise the error is shown and the entry fields stay unfilled.
            txtBodegaID.Text = CStr(_Salida.IDBodega)
            txtNombreBodega.Text = _Salida.NombreBodega
            txtCompaniaID.Text = CStr(_Salida.IDCompania)
            txtCompaniaDesc.Text = _Salida.NombreCompania
            txtTipoSalidaID.Text = CStr(_Salida.IDTipoSalida)
            txtNombreTipoSalida.Text = _Salida.NombreTipoSalida


            ' Two warehouse fields exist. txtBodegaID and txtNombreBodega describe the exit
            ' document's warehouse, while txtIDBodega comes from the query string and is the one
            ' the entry header and ConfiguracionIngreso use.
            txtIDBodega.Text = Request.QueryString.Get("IDBodega")
            txtBodegaDesc.Text = Bodega_Class.readIndex(txtIDBodega.Text)
            Common_Class.NoEditable(txtIDBodega)
            cmdBodega.Visible = False

            ' The company sent by CreaDocumentoIngreso and DetalleIngreso is this session value,
            ' not the exit document's company in txtCompaniaID.
            txtIDCompania.Text = Session("Cia")
            txtCompaniaDesc.Text = Session("CiaDesc")

            txtTipoIngresoID.Text = Request.QueryString.Get("IDTipoIngreso")
            txtTipoIngresoDesc.Text = Request.QueryString.Get("NombreTipoIngreso")
            Common_Class.NoEditable(txtTipoIngresoID)
            cmdTipoingreso.Visible = False

            txtIDEstadoIngreso.Text = EstadoIngreso.PorRecibir
            txtNombreEstadoIngreso.Text = EntidadC_Class.readIndex(EstadoIngreso.PorRecibir, EntidadC_Class.Entidad.EstadoIngreso)

            txtProcedenciaID.Text = Procedencia.CapturadoPorUsuario
            txtProcedenciaDesc.Text = EntidadC_Class.readIndex(Procedencia.CapturadoPorUsuario, EntidadC_Class.Entidad.Procedencia)

            ' Date chain: the document date defaults to today, the start date to the document
            ' date, and the end date to one day after the start. Each step reads back the textbox,
            ' so a configured default earlier in the chain shifts the later ones. Example: with
            ' all three blank, start is today and end is tomorrow.
            _Fecha = Date.Today
            If txtFechaDocto.Text = vbNullString Then txtFechaDocto.Text = ConvierteFecha(_Fecha)
            _Fecha = txtFechaDocto.Text
            If txtFechaInicio.Text = vbNullString Then txtFechaInicio.Text = ConvierteFecha(_Fecha)
            _Fecha = txtFechaInicio.Text
            If txtFechaFin.Text = vbNullString Then txtFechaFin.Text = ConvierteFecha(DateAdd(DateInterval.Day, 1, _Fecha))
            ConfiguracionIngreso()

        End If
        _Salida = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request, before anything else in Page_Load. On postbacks it first calls
    ''' EliminaCookie. If Valida rejects the Create action on the returns-entry menu permission for
    ''' the user and the session role, the user is redirected. Response.Redirect with one argument
    ''' ends the current response, so Page_Load goes no further.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As Seguridad_Class = New Seguridad_Class

        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Me.Page)
        End If

        If Not oSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), AccionSeguridad_Class.Accion.Create, _
                                 EntidadSeguridad_Class.Entidad.Menu, PermisoEspecialMenu_Class.ID.IngresoPorDevolucionPermiso) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        oSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        ' The order matters: IniciaCamposGrid places the configured date defaults before
        ' InicializaForma fills only the still-empty dates, and refreshGrid needs txtDocto, which
        ' InicializaForma sets.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            InicializaForma()
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Only filled dates are checked. The order of checks decides which single message shows:
    ''' document date, then start, then end, then start not after end. The range check applies only
    ''' when both start and end are filled, and otherwise the selection is processed directly.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim bOK As Boolean = True
        Dim bOKFechaInicio As Boolean = True
        Dim bOKFechaFin As Boolean = True
        Dim dFechaInicio As Date
        Dim dFechaFin As Date

        If txtFechaDocto.Text <> vbNullString Then bOK = ValidaFecha(txtFechaDocto.Text.Trim)
        If txtFechaInicio.Text <> vbNullString Then bOKFechaInicio = ValidaFecha(txtFechaInicio.Text.Trim)
        If txtFechaFin.Text <> vbNullString Then bOKFechaFin = ValidaFecha(txtFechaFin.Text.Trim)
        If bOK = True Then
            If bOKFechaInicio = True Then
                If bOKFechaFin = True Then
                    If txtFechaInicio.Text <> vbNullString And txtFechaFin.Text <> vbNullString Then
                        ' The start and end are compared as Date values, not as text.
                        dFechaInicio = ConvierteFecha(txtFechaInicio.Text.Trim)
                        dFechaFin = ConvierteFecha(txtFechaFin.Text.Trim)
                        If dFechaInicio <= dFechaFin Then
                            RecorreProducto()
                        Else
                            Common_Class.DisplayError(Me, "La fecha de inicio debe ser menor o igual a la fecha fin")
                        End If
                    Else
                        RecorreProducto()
                    End If
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha fin es incorrecto")
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha de inicio es incorrecto")
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha del documento es incorrecto")
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' Paging reloads through the parameterless refreshGrid, which keeps the last column sort, so a
        ' column sort is kept across pages.
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Passes the clicked column's SortExpression. refreshGrid(String) flips the direction when the
    ''' same column is clicked again.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The footer is created after the data rows during DataBind, so DGDatos.Items.Count here is
    ''' the number of rows on the current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
