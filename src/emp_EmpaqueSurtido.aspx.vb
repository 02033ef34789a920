' Packs picked merchandise under a packing label for one exit document. refreshGrid loads the
' picking records in state 2 for the selected document into DGDatos, and RecorreGrid prefills each
' row's quantity box with the picked quantity. On the pack click, RevisaEtiquetaEmpaque validates
' the label first. Each checked row is then either relabeled whole or split into a new record, and
' each packed row also records a conjunto transaction. Session values "Cia", "CiaDesc" and "Rol"
' are shared across handlers, and lblSort carries the last sort column between postbacks.
Imports System.IO.TextReader
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class emp_EmpaqueSurtido
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set only by DividirConjunto when the pallet split reports an error; the text comes from the
    ''' split object's ErrorStr.
    ''' </summary>
    Dim _Error As Boolean = False
    Dim _MsgError As String = ""

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: la siguiente declaración de marcador de posición es requerida por el Diseñador de Web Forms.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++-
    '---------------------------------------------
    '   Procedimiento para controlar los eventos
    '       del load, unload, etc de la pagina
    '---------------------------------------------
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on the first request only; on postbacks the text boxes keep their posted values, so
        ' they are not refilled.
        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name
            InicializaForma()
        End If

        ' Runs on every request, so the product type name always follows whatever is currently in
        ' the ID box; a non-numeric entry clears the name.
        If IsNumeric(txtIDTipoProducto.Text) Then
            txtNombreTipo.Text = TipoProducto_Class.readIndex(CLng(txtIDTipoProducto.Text))
        Else
            txtNombreTipo.Text = Nothing
        End If
    End Sub


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++-
    '--------------------------------------------------
    '   Procedimiento para inicializar la forma
    '--------------------------------------------------
    Private Sub InicializaForma()
        ' refreshGrid later parses this text with CLng whenever it is not empty.
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++-
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' Passes True so the exit document combo is reloaded along with the grid.
        refreshGrid(True)
    End Sub

    Private Sub cmdEmpaque_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEmpaque.ServerClick
        Dim ContadorDGDatos As Long
        Dim ContadorCheckBox As Long
        Dim txtCantidadTmp As TextBox
        ' CargaCamion and EstadoEmpaquetado are worked out from the first checked row and reused
        ' for every later row. EstadoEmpaquetado uses 0 and CargaCamion uses Nothing as "not yet
        ' computed". Because VB compares Nothing and "" as equal, an empty CargaCamion is looked
        ' up again on each row.
        Dim EtiquetaMaestra, CargaCamion As String, EstadoEmpaquetado As Integer
        ' Nothing is packed unless the label passes validation; RevisaEtiquetaEmpaque shows its
        ' own error message.
        If RevisaEtiquetaEmpaque() Then
            Dim registroSurtidoEmpaque As RegistroSurtido_Class
            Dim registroSurtidoEmpaque_2 As RegistroSurtido_Class, OMsg As String = Nothing
            ContadorDGDatos = DGDatos.Items.Count
            Dim mdb As DBNew_Class
            mdb = New DBNew_Class
            For ContadorCheckBox = 0 To ContadorDGDatos - 1
                ' The row's selection box is the second control of the grid's last column;
                ' ckbTodos_CheckedChanged finds the same box by the ID "Checkbox2", so both must
                ' keep pointing at one control.
                If (CType(DGDatos.Items(ContadorCheckBox).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked) Then
                    registroSurtidoEmpaque_2 = New RegistroSurtido_Class
                    registroSurtidoEmpaque = New RegistroSurtido_Class
                    If CargaCamion = Nothing Then
                        Dim ODetEmb As New DetalleEmbarque_Class
                        ' Cells 8 and 9 feed the shipment keys used to look up whether the
                        ' shipment loads straight onto the truck.
                        ODetEmb.IDEmbarque = DGDatos.Items(ContadorCheckBox).Cells(8).Text
                        ODetEmb.IDDetalleEmbarque = CLng(DGDatos.Items(ContadorCheckBox).Cells(9).Text)
                        ODetEmb.SeleccionaProceso()
                        CargaCamion = ODetEmb.CargaCamion
                    End If

                    ' Weighing takes priority over truck loading. For example, Pesar "SI" gives
                    ' state 4 whatever CargaCamion is. Pesar "NO" with CargaCamion "SI" gives 5,
                    ' and any other combination gives 7.
                    If EstadoEmpaquetado = 0 Then
                        Dim OCriterioS As New CriterioSurtido_Class
                        OCriterioS.IDCompania = CLng(Session("Cia"))
                        ' The criterion is looked up per company and per the first checked row's
                        ' product in cell 4.
                        OCriterioS.IDProducto = DGDatos.Items(ContadorCheckBox).Cells(4).Text
                        OCriterioS.SeleccionaProceso()

                        If OCriterioS.Pesar = "SI" Then
                            EstadoEmpaquetado = 4
                        Else
                            If CargaCamion = "SI" Then
                                'Si se empaquetarà, se pasan direcatemente a pallet
                                EstadoEmpaquetado = 5
                            Else
                                'si empaqueta a Cama la mercancia se pasa a estado Cargado para que lo tome el ventaniero
                                EstadoEmpaquetado = 7
                            End If
                        End If
                    End If

                    ' The row's current master label is kept here because it becomes the conjunto
                    ' ID of the transaction recorded for this row.
                    EtiquetaMaestra = DGDatos.Items(ContadorCheckBox).Cells(19).Text
                    ' The editable quantity box in cell 22 was prefilled by RecorreGrid with cell
                    ' 10, the picked quantity.
                    txtCantidadTmp = DGDatos.Items(ContadorCheckBox).Cells(22).Controls(1)
                    ' Cells 0 to 3 carry the four fields used to reload the existing picking
                    ' record before it is changed.
                    registroSurtidoEmpaque_2.IDDocumentoSalida = DGDatos.Items(ContadorCheckBox).Cells(0).Text
                    registroSurtidoEmpaque_2.IDDetalleSalida = CLng(DGDatos.Items(ContadorCheckBox).Cells(1).Text)
                    registroSurtidoEmpaque_2.IDSubDetalleSalida = CLng(DGDatos.Items(ContadorCheckBox).Cells(2).Text)
                    registroSurtidoEmpaque_2.FechaHoraSurtido = DGDatos.Items(ContadorCheckBox).Cells(3).Text
                    registroSurtidoEmpaque_2.SeleccionaProceso()
                    If Not registroSurtidoEmpaque_2.Err Then
                        ' The entered quantity picks one of three paths. If it is above the picked
                        ' quantity, an error is added and the row is skipped. If it is below, the
                        ' record is split. If it is equal, the whole record is relabeled. For
                        ' example, picked 10 and entered 4 inserts a new record of 4, and the
                        ' source record drops to 6 with its label and state unchanged.
                        If CDbl(txtCantidadTmp.Text) > CDbl(DGDatos.Items(ContadorCheckBox).Cells(10).Text) Then
                            If OMsg = Nothing Then OMsg = ""
                            OMsg &= "La cantidad a empacar es mayor a la cantidad surtida. "
                        ElseIf CDbl(DGDatos.Items(ContadorCheckBox).Cells(10).Text) <> CDbl(txtCantidadTmp.Text) Then
                            ' The new record starts as a copy of the source. The source's master
                            ' label moves to EtiquetaEmpaque, and the packing label becomes the
                            ' new master label.
                            registroSurtidoEmpaque.Copia(registroSurtidoEmpaque_2)
                            registroSurtidoEmpaque.EtiquetaEmpaque = registroSurtidoEmpaque_2.EtiquetaMaestra
                            registroSurtidoEmpaque.EtiquetaMaestra = txtEtiquetaEmpaque.Text
                            ' The copy gets the current time as FechaHoraSurtido, which is one of
                            ' the fields the lookup above selects by.
                            registroSurtidoEmpaque.FechaHoraSurtido = Now()
                            registroSurtidoEmpaque.CantidadSurtida = CDbl(txtCantidadTmp.Text())
                            registroSurtidoEmpaque.IDEstadoRegistroSurtido = EstadoEmpaquetado
                            registroSurtidoEmpaque.Agrega()
                            ' The source quantity is reduced only after the insert reports no
                            ' error, so a failed insert leaves the source untouched.
                            If Not registroSurtidoEmpaque.Err Then
                                registroSurtidoEmpaque_2.CantidadSurtida = registroSurtidoEmpaque_2.CantidadSurtida - CDbl(txtCantidadTmp.Text())
                                registroSurtidoEmpaque_2.Modifica()
                                ' The transaction is recorded against the row's old master label
                                ' with the entered quantity, not the remaining one.
                                Call AgregaTransConjunto(EtiquetaMaestra, CDbl(txtCantidadTmp.Text()), registroSurtidoEmpaque_2)
                            Else
                                If OMsg = Nothing Then OMsg = ""
                                OMsg &= registroSurtidoEmpaque.ErrorStr
                            End If
                        Else
                            ' When the full quantity is packed, the existing record itself
                            ' receives the same label swap and the new state; no record is
                            ' inserted.
                            registroSurtidoEmpaque_2.EtiquetaEmpaque = registroSurtidoEmpaque_2.EtiquetaMaestra
                            registroSurtidoEmpaque_2.EtiquetaMaestra = txtEtiquetaEmpaque.Text
                            registroSurtidoEmpaque_2.IDEstadoRegistroSurtido = EstadoEmpaquetado
                            registroSurtidoEmpaque_2.Modifica()
                            Call AgregaTransConjunto(EtiquetaMaestra, CDbl(txtCantidadTmp.Text()), registroSurtidoEmpaque_2)
                        End If
                    Else
                        ' Failures only add to the message, and the loop continues with the next
                        ' checked row.
                        If OMsg = Nothing Then OMsg = ""
                        OMsg &= registroSurtidoEmpaque_2.ErrorStr
                    End If
                    registroSurtidoEmpaque = Nothing
                    registroSurtidoEmpaque_2 = Nothing
                End If
            Next
            mdb.Dispose()
            mdb = Nothing
            ' The grid is reloaded after all rows are processed, so rows that left state 2 drop
            ' out of the list.
            refreshGrid(True)
            ' An empty accumulated message counts as success. In that case the packing list is
            ' printed and the label box is cleared. On errors the label is kept so the user can
            ' retry.
            If OMsg = Nothing Then
                OMsg = "Producto empacado con exito"
                ListaDeEmpaque()
                txtEtiquetaEmpaque.Text = Nothing
            End If
            DisplayMsg(Me, "Empaque", OMsg, False)
        End If
    End Sub

    ''' <summary>
    ''' Prints the packing list for the label in the text box. The warehouse comes from the first
    ''' UsuarioBodegaCompania row of the current user, not from txtIDBodega.
    ''' </summary>
    Private Sub ListaDeEmpaque()
        Dim OGetaique As New GeneraEtiqueta_Class
        Dim Otmp As New DBNew_Class
        Dim IDBodega As Long, IDCompania As Long, IDUsuario As String
        IDCompania = CLng(Session("Cia"))
        IDUsuario = User.Identity.Name
        ' Apostrophes in the user name are doubled so the name stays inside the quoted SQL
        ' literal.
        IDBodega = CLng(Otmp.ObtienePrimerDato(("SELECT TOP 1 IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & User.Identity.Name.Replace("'", "''") & "'")))
        OGetaique.ListaDeEmpaque(IDBodega, IDCompania, IDUsuario, txtEtiquetaEmpaque.Text, 1, 1)
        Otmp.Dispose()
        OGetaique = Nothing
    End Sub

    ''' <summary>
    ''' Loads the conjunto by key and copies it into a new transaction. The transaction is stamped
    ''' with user, role, time, quantity and the exit document keys, and the packing label serves as
    ''' its container. The result is True in every case, because the insert's outcome is not
    ''' inspected.
    ''' </summary>
    Private Function AgregaTransConjunto(ByVal _IDConjunto As String, ByVal _Cantidad As Double, ByRef _registroSurtido As RegistroSurtido_Class) As Boolean
        Dim OConjunto As New Conjunto_Class
        Dim OTransConjunto As New TransConjunto_Class
        OConjunto.IDConjunto = _IDConjunto
        OConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        OTransConjunto.CopiaConjunto(OConjunto)
        OTransConjunto.FechaHora = Date.Now()
        OTransConjunto.IDUsuario = User.Identity.Name
        OTransConjunto.IDTipoTransaccion = 66
        OTransConjunto.IDRol = CInt(Session("Rol"))
        OTransConjunto.Cantidad = _Cantidad
        OTransConjunto.IDDocumentoSalida = _registroSurtido.IDDocumentoSalida
        OTransConjunto.IDDetalleSalida = _registroSurtido.IDDetalleSalida
        OTransConjunto.IDSubdetalleSalida = _registroSurtido.IDSubDetalleSalida
        OTransConjunto.IDContenedor = txtEtiquetaEmpaque.Text
        OTransConjunto.Agrega()
        OConjunto = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Checks, in order, that the selected document matches the first grid row, that the label
    ''' exists for the warehouse, and, if the label is already a master label, that it may be
    ''' reused. With an empty grid, the document check fails.
    ''' </summary>
    Private Function RevisaEtiquetaEmpaque() As Boolean
        Dim Otmp As New DBNew_Class
        Dim ONPTmp As String = Nothing, OSQL As String = Nothing, ODocumentoSalida As String = Nothing, OStatus As String = Nothing
        RevisaEtiquetaEmpaque = False
        OSQL = "  SELECT EtiquetaEmpaque FROM EtiquetaEmpaque(NOLOCK)"
        ' Val turns a non-numeric warehouse entry into 0 instead of raising an error.
        OSQL &= " WHERE IDBodega = " & Val(txtIDBodega.Text)
        OSQL &= " AND EtiquetaEmpaque='" & txtEtiquetaEmpaque.Text.Replace("'", "''") & "'"
        ' Only the first grid row is checked against the selected document; an empty grid fails
        ' this test.
        If DGDatos.Items.Count > 0 AndAlso ddlIDDocumentoSalida.SelectedValue = DGDatos.Items(0).Cells(0).Text Then
            ' The label counts as existing only when the first value of the query, trimmed, equals
            ' the trimmed label text.
            If txtEtiquetaEmpaque.Text.Trim = Otmp.ObtienePrimerDato(OSQL).Trim Then
                OSQL = "  SELECT IDDocumentoSalida+'|'+Cast(IDEstadoRegistroSurtido As VarChar(4)) FROM RegistroSurtido(NOLOCK)"
                OSQL &= " WHERE EtiquetaMaestra='" & txtEtiquetaEmpaque.Text.Trim.Replace("'", "''") & "'"
                ODocumentoSalida = Otmp.ObtienePrimerDato(OSQL)
                ' An empty result means no picking record uses this label as its master label yet,
                ' so the label is accepted.
                If ODocumentoSalida.Trim <> "" Then
                    Dim tmp
                    tmp = ODocumentoSalida.Split("|")
                    ODocumentoSalida = tmp(0)
                    ' The result has the form "document|state". For example, "DOC1|3" with DOC1
                    ' selected passes. "DOC2|3" is rejected as belonging to another document, and
                    ' "DOC1|5" is rejected as closed.
                    OStatus = CInt(tmp(1))
                    If OStatus = 3 Then
                        If ddlIDDocumentoSalida.SelectedValue <> ODocumentoSalida Then
                            OSQL = "La etiqueta de empaque " & txtEtiquetaEmpaque.Text.Trim & " ya se encuentra en el documento de salida " & ODocumentoSalida.Trim
                            ONPTmp = OSQL
                        End If
                    Else
                        OSQL = "La etiqueta de empaque se encuentra cerrada"
                        ONPTmp = OSQL
                    End If
                End If
            Else
                OSQL = "La etiqueta de empaque " & txtEtiquetaEmpaque.Text.Trim & " no existe para la bodega " & txtIDBodega.Text
                ONPTmp = OSQL
            End If
        Else
            OSQL = "El documento de salida seleccionado no corresponde al detalle de la etiqueta maestra"
            ONPTmp = OSQL
        End If
        ' The checks are nested, so at most one message is set, and the first failing check
        ' decides it.
        If ONPTmp <> Nothing Then
            DisplayError(Me, ONPTmp, False)
        Else
            RevisaEtiquetaEmpaque = True
        End If
        Otmp.Dispose()
        Otmp = Nothing
    End Function

    ''' <summary>
    ''' Builds the quoted, comma-separated list of master labels used as a filter. Apostrophes are
    ''' removed and each item is trimmed, so "A, B" becomes 'A','B'. A single entry is quoted
    ''' without trimming. An empty box yields '' so the list is never blank.
    ''' </summary>
    Private Function FiltroEtiquetasMaestras() As String
        Dim tmp As String = "", OCadena As String
        OCadena = txtEtiquetaMaestra.Text.Replace("'", "")
        If OCadena <> Nothing Then
            Dim arr As Array = OCadena.Split(",")
            If arr.Length > 0 Then
                Dim y As Integer
                For y = 0 To arr.Length - 1
                    tmp = tmp & "'" & arr(y).ToString.Trim & "'"
                    If (y < arr.Length - 1) Then
                        tmp = tmp & ","
                    End If
                Next
                If (arr.Length = 1) Then
                    tmp = "'" & OCadena & "'"
                End If
            End If
        End If
        If tmp = Nothing Then
            tmp = "''"
        End If
        Return tmp
    End Function

    ''' <summary>
    ''' Splits the conjunto by the given quantity, using transaction type 1 and a fixed remark.
    ''' Errors are reported only through _Error and _MsgError, and the return value is left False in
    ''' every case.
    ''' </summary>
    Private Function DividirConjunto(ByRef _IDConjunto As String, ByRef _Cantidad As Double) As Boolean
        Dim ODivisionConjunto As New DivisionConjunto_Class
        Dim Usuario As String = User.Identity.Name, Rol As Integer = CInt(Session("Rol")), _
        Observaciones As String = "Division de pallet, opcion Empaque parcial.", IDTipoTransaccion As Integer = 1
        DividirConjunto = False
        ODivisionConjunto.ControlDivisionConjunto(_IDConjunto, Usuario, _Cantidad, Rol, Observaciones, IDTipoTransaccion, False)
        If ODivisionConjunto.Err Then
            _Error = True
            _MsgError = ODivisionConjunto.ErrorStr
        End If

        ODivisionConjunto = Nothing
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++-
    'Cambia la seleccion del grupo de documentos
    Private Sub ddlIDDocumentoSalida_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlIDDocumentoSalida.SelectedIndexChanged
        ' Passes False so the combo keeps the new selection instead of being reloaded; the
        ' destination labels are refreshed here instead.
        refreshGrid(False)
        LabelDestino()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the item rows, so Items.Count already holds the number
                ' of data rows.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' Reloads the combo too, and passes the clicked column so refreshGrid can toggle the sort
        ' direction.
        refreshGrid(True, e.SortExpression)
    End Sub

    ''' <summary>
    ''' Reads the destination and the exit type of the selected document with two separate queries,
    ''' then shows each ID beside its name.
    ''' </summary>
    Private Sub LabelDestino()
        Dim OSQL As String, ads As DBNew_Class, IDDestino As String, IDTipoSalida As String
        ads = New DBNew_Class
        OSQL = "SELECT IDDESTINO FROM DOCUMENTOSALIDA(NOLOCK)WHERE IDDOCUMENTOSALIDA='" & ddlIDDocumentoSalida.SelectedValue.Replace("'", "''") & "'"
        IDDestino = ads.ObtienePrimerDato(OSQL)
        OSQL = "SELECT IDTIPOSALIDA FROM DOCUMENTOSALIDA(NOLOCK)WHERE IDDOCUMENTOSALIDA='" & ddlIDDocumentoSalida.SelectedValue.Replace("'", "''") & "'"
        IDTipoSalida = ads.ObtienePrimerDato(OSQL)
        txtIDDestino.Text = IDDestino
        txtNombreDestino.Text = Destino_Class.readIndex(IDDestino)
        txtIDTipoSalida.Text = IDTipoSalida
        txtNombreTipoSalida.Text = TipoSalida_Class.readIndex(CLng(IDTipoSalida))
        ads.Dispose()
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++-
    '----------------------------------------------------------
    '   Procedimiento para llenar el grid de los valores 
    '----------------------------------------------------------
    Private Sub refreshGrid(ByRef LlenaCombo As Boolean, Optional ByRef _CampoOrdena As String = Nothing)
        ' Each filter is applied only when its box is not empty. lblSort remembers the last column
        ' sorted ascending. Clicking column X sorts it ASC and stores X; clicking X again sorts it
        ' DESC and clears the store, so a third click is ASC again.
        Dim ORegistroSurtido As RegistroSurtido_Class
        Dim resultadoOperacion As DataSet
        ORegistroSurtido = New RegistroSurtido_Class

        If txtEtiquetaMaestra.Text <> Nothing Then
            ORegistroSurtido.ListaEtiquetaMaestra = FiltroEtiquetasMaestras()
        End If
        If txtIDBodega.Text <> Nothing Then
            ORegistroSurtido.IDBodega = CLng(Trim(txtIDBodega.Text))
        End If
        If txtIDCompania.Text <> Nothing Then
            ORegistroSurtido.IDCompania = CLng(Trim(txtIDCompania.Text))
        End If
        If _CampoOrdena <> Nothing Then
            ORegistroSurtido.CampoOrdena = _CampoOrdena
            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = Nothing
                ORegistroSurtido.TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                ORegistroSurtido.TipoOrdena = "ASC"
            End If
        End If
        ' The combo is reloaded before SelectedValue is read, so the grid follows the selection of
        ' the freshly loaded list.
        If LlenaCombo Then ORegistroSurtido.CargaComboDoctoSalida(ddlIDDocumentoSalida)

        If ddlIDDocumentoSalida.SelectedValue <> Nothing Then
            ORegistroSurtido.IDDocumentoSalida = ddlIDDocumentoSalida.SelectedValue()
            ' Only records still waiting to be packed are listed.
            ORegistroSurtido.IDEstadoRegistroSurtido = 2  'pendiente por empaquetar
            If IsNumeric(txtIDTipoProducto.Text) Then
                ORegistroSurtido.IDTipoProducto = CInt(txtIDTipoProducto.Text)
            End If
            resultadoOperacion = ORegistroSurtido.SeleccionaBuscaPorDoctoSalida()
            If ORegistroSurtido.Err Then
                DisplayError(Me, ORegistroSurtido.ErrorStr, False)
            Else
                DGDatos.DataSource = resultadoOperacion
                Try
                    DGDatos.DataBind()
                    ' Quantity boxes are prefilled only when rows exist. The destination is
                    ' refreshed only when the combo was reloaded, because the combo change handler
                    ' calls LabelDestino itself.
                    If DGDatos.Items.Count > 0 Then RecorreGrid()
                    If LlenaCombo Then LabelDestino()
                Catch ex As Exception
                    ' If binding fails, for example because the current page index lies past the
                    ' last page, the grid returns to page 0 and is bound again before the error is
                    ' shown.
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    DisplayError(Me, ex.Message, False)
                End Try
            End If
        Else
            ' Ningun grupo de documentos seleccionado, no carga datos
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If
        ' An empty result is rebound with no source so the grid shows nothing instead of stale
        ' rows.
        If DGDatos.Items.Count < 1 Then
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If
        ' The dataset is released once the grid is bound; resultadoOperacion stays Nothing when no
        ' document is selected.
        If Not resultadoOperacion Is Nothing Then
            resultadoOperacion.Dispose()
            resultadoOperacion = Nothing
        End If
        ORegistroSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Loads the combo from the user and company. A load error hides the pack button. Otherwise the
    ''' button is shown and the entry chosen by BuscaEnCombo for the warehouse ID is selected.
    ''' </summary>
    Private Sub LlenaComboDoctoSalida()
        Dim OUsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        OUsuarioBodegaCompania.IDUsuario = User.Identity.Name()
        OUsuarioBodegaCompania.IDCompania = CLng(Session("Cia"))
        OUsuarioBodegaCompania.CargaComboDB(ddlIDDocumentoSalida)
        If OUsuarioBodegaCompania.Err Then
            cmdEmpaque.Visible = False
            DisplayError(Me, OUsuarioBodegaCompania.ErrorStr, False)
        Else
            cmdEmpaque.Visible = True
            ddlIDDocumentoSalida.SelectedIndex = BuscaEnCombo(ddlIDDocumentoSalida, CLng(txtIDBodega.Text))
        End If
        OUsuarioBodegaCompania = Nothing
    End Sub

    Private Sub RecorreGrid()
        Dim CONT As Long
        For CONT = 0 To DGDatos.Items.Count - 1
            ' Defaults each row's quantity to pack to its full picked quantity, cell 10, so an
            ' untouched row is relabeled whole.
            CType(DGDatos.Items(CONT).Cells(22).Controls(1), TextBox).Text = DGDatos.Items(CONT).Cells(10).Text
        Next
    End Sub

    ''' <summary>
    ''' Generates packing labels for the warehouse of the user's first UsuarioBodegaCompania row.
    ''' The count falls back to 1 when the box is not numeric.
    ''' </summary>
    Private Sub GeneraEtiqueta()
        Dim OEG As New GeneraEtiqueta_Class
        Dim ont As New DBNew_Class

        Dim IDBodega As Long, IDCompania As Long, IDUsuario As String
        Dim NumeroDeEtiqueta As Long

        IDCompania = CLng(Session("Cia"))
        IDUsuario = User.Identity.Name

        IDBodega = CLng(ont.ObtienePrimerDato(("SELECT TOP 1 IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & User.Identity.Name.Replace("'", "''") & "'")))
        If Not IsNumeric(txtNumeroEtiquetas.Text) Then
            NumeroDeEtiqueta = 1
        Else
            NumeroDeEtiqueta = txtNumeroEtiquetas.Text
        End If
        OEG.EtiquetaEmpaque(IDBodega, IDCompania, IDUsuario, Fix(NumeroDeEtiqueta))
        ont.Dispose()
        OEG = Nothing
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++-
    '-----------------------------------------------------------
    '   PROCEDIMIENTO PARA IMPRIMIR LAS ETIQUETAS DE EMPAQUE
    '-----------------------------------------------------------
    Protected Sub cmdImprimeEtiquetas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdImprimeEtiquetas.Click
        ' The label count must be numeric before any label is generated.
        If IsNumeric(txtNumeroEtiquetas.Text) Then
            GeneraEtiqueta()
        Else
            DisplayError(Me, "Indicar el numero de etiquetas a imprimir.", False)
        End If
    End Sub

    Protected Sub ckbTodos_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbTodos.CheckedChanged
        Dim checa As Boolean
        checa = ckbTodos.Checked
        Dim Contador_presentacion As Integer
        Dim Cbox As CheckBox
        For Contador_presentacion = 0 To Me.DGDatos.Items.Count - 1
            ' Every row's box takes the value of the select-all box, whether it was checking or
            ' unchecking.
            Cbox = Me.DGDatos.Items(Contador_presentacion).FindControl("Checkbox2")
            Cbox.Checked = checa
        Next
    End Sub

End Class
