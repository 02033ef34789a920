' Lists a warehouse's pallets that have no pending movement, filtered by company, pallet, entry
' document, product, destination, location, internal lot and date range, and adjusts to zero the
' pallets the user ticks in the grid. Filtering resolves the display names, builds a
' Conjunto_Class query with the current sort (kept in lblSort and ViewState) and binds DGDatos,
' whose ItemDataBound handler totals the quantity column into the footer. When the query returns
' rows, the filter values are saved per user and page through VariablesPC_Class and restored on a
' later first load. Each ticked pallet is adjusted through Ajuste_Class, and each resulting
' internal movement document is sent to the export interface, with retries on transient database
' errors. A confirmation round trip through txtConfirma lets Page_Load run the adjustment on a
' later postback.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class mi_AjustesBloque
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Holds the sort expression last sorted ascending; refreshGrid(String) compares the clicked
    ''' column with it to toggle the direction, and clears it after a descending sort.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDocumentoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdUbicacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtLoteInterno As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDConjuntoAjustar As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Columns are read by position: cell 0 holds the pallet ID, cell 11 the quantity, and the
    ''' second-to-last column holds the selection checkbox as its second control, so reordering
    ''' columns in the markup changes what Ajustar, CeldaGrid and the selection handler read.
    ''' </summary>
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAjustar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents rblTipoAjuste As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents txtTipoAjuste As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidadAjustar As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdDocumentoReferencia As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtDocumentoReferencia As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdLoteInterno As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdConjunto As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Carries the answer of the confirmation round trip; Page_Load runs the adjustment on a
    ''' postback where it reads SI, and Ajustar sets it back to NO after success so a later postback
    ''' does not repeat the adjustment.
    ''' </summary>
    Protected WithEvents txtConfirma As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdDestino As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtObservacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdObservacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDMotivoAjuste As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreMotivoAjuste As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdMotivoAjuste As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlClaseMotivoAjuste As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Used as a running accumulator during data binding: reset to 0 at the header, increased per
    ''' row, and copied into the footer.
    ''' </summary>
    Protected WithEvents txtTotalCantidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCentroCosto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCentroCosto As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdCentroCosto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreFilial As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDFilial As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdFilial As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtFechaInicial As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaFinal As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdFechaInicio As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaFin As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Compared numerically against rblTipoAjuste.SelectedValue; only Cero lets
    ''' ValidaUnidadProducto skip the box-multiple check.
    ''' </summary>
    Private Enum TipoAjuste
        Cero = 0
        Mas = 1
        Menos = 2
    End Enum

    Private Enum ClaseMotivoAjuste
        Ajuste = 1
        ConsumoInterno = 2
    End Enum

#Region "Metodos privados"

    ''' <summary>
    ''' Exports one internal movement document through the predetermined interface. A failed first
    ''' call is retried only while the error text contains one of the three transient messages
    ''' (system busy, deadlock, timeout), waiting 2 seconds before each retry; any other error stops
    ''' at once. Example: three deadlocks then success make four calls and about 6 seconds of
    ''' waiting. The outcome is not returned to the caller.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDDocumentoMovimientoInterno As String)
        Dim oInterfazClass As New Interfaz_Class
        Dim lnCounter As Integer

        oInterfazClass.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)

        If oInterfazClass.Err = True Then
            lnCounter = 0
            ' lnCounter counts retries, not calls, so the worst case is six calls with five
            ' 2-second pauses.
            While lnCounter < 5
                ' Error: El sistema se encuentra ocupado. Intente nuevamente.
                ' The instance of the SQL Server Database Engine cannot obtain a LOCK resource at this time. 
                ' Rerun your statement when there are fewer active users. Ask the database administrator to check 
                ' the lock and memory configuration for this instance, or to check for long-running transactions.

                If InStr(oInterfazClass.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 Or
                     InStr(oInterfazClass.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 Or
                     InStr(oInterfazClass.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0 Then
                    System.Threading.Thread.Sleep(2000)

                    oInterfazClass.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)
                    If oInterfazClass.Err = False Then Exit While
                    lnCounter = lnCounter + 1
                Else
                    Exit While
                End If
            End While
        End If

        oInterfazClass = Nothing
    End Sub

    ''' <summary>
    ''' Loads the motive by ID and selected class and accepts it only if the class stored on the
    ''' loaded motive equals the class chosen in the dropdown; a load error or a mismatch is shown
    ''' to the user and yields False. The motive box must hold a number, since CInt is applied to it
    ''' directly.
    ''' </summary>
    Private Function ValidaMotivoAjuste() As Boolean
        Dim oMotivoAjuste As New MotivoAjuste_Class

        ValidaMotivoAjuste = False
        oMotivoAjuste.IDMotivoAjuste = CInt(txtIDMotivoAjuste.Text)
        oMotivoAjuste.IDClaseMotivoAjuste = CInt(ddlClaseMotivoAjuste.SelectedValue)
        oMotivoAjuste.SeleccionaProceso()
        If oMotivoAjuste.Err = False Then
            If oMotivoAjuste.IDClaseMotivoAjuste = CDbl(ddlClaseMotivoAjuste.SelectedValue) Then
                ValidaMotivoAjuste = True
            Else
                Common_Class.DisplayError(Me, "El motivo de ajuste no corresponde a la clase de ajuste seleccionada", False)
            End If
        Else
            Common_Class.DisplayError(Me, oMotivoAjuste.ErrorStr, False)
        End If
        oMotivoAjuste = Nothing
    End Function

    Private Function ValidaCentroCosto() As Boolean
        Dim nIDClaseMotivoAjusteSeleccionada As Double

        ValidaCentroCosto = True
        nIDClaseMotivoAjusteSeleccionada = CDbl(ddlClaseMotivoAjuste.SelectedValue)
    End Function

    Private Function ValidaFilial() As Boolean
        Dim nIDClaseMotivoAjusteSeleccionada As Double


        ValidaFilial = True
        nIDClaseMotivoAjusteSeleccionada = CDbl(ddlClaseMotivoAjuste.SelectedValue)
    End Function

    ''' <summary>
    ''' Fills the motive-class dropdown from the database; it runs first on initial load because
    ''' AplicaFiltro reads the dropdown's selected value whenever a motive ID is present.
    ''' </summary>
    Private Sub LlenaCombo()
        Dim oClaseMotivoAjuste As New EntidadC_Class(EntidadC_Class.Entidad.ClaseMotivoAjuste)

        oClaseMotivoAjuste.CargaComboDB(ddlClaseMotivoAjuste)
        If oClaseMotivoAjuste.Err = True Then
            Common_Class.DisplayError(Me, oClaseMotivoAjuste.ErrorStr, False)
        End If
        oClaseMotivoAjuste = Nothing
    End Sub

    ''' <summary>
    ''' Saves the seven filter values under keys made of the user name and this page's path plus a
    ''' field suffix, the same keys ObtieneValores reads back. Err is checked once, after the last
    ''' write.
    ''' </summary>
    Private Sub EscribeValores()
        Dim VariablesPCClass As New VariablesPC_Class

        'Escribe los valores del query string y de los criterios de busqueda

        VariablesPCClass.Escribe(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        VariablesPCClass.Escribe(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".IDConjunto", txtIDConjunto.Text)
        VariablesPCClass.Escribe(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".DocumentoIngreso", txtDocumentoIngreso.Text)
        VariablesPCClass.Escribe(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".IDProducto", txtIDProducto.Text)
        VariablesPCClass.Escribe(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".IDDestino", txtIDDestino.Text)
        VariablesPCClass.Escribe(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".IDUbicacion", txtIDUbicacion.Text)
        VariablesPCClass.Escribe(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".LoteInterno", txtLoteInterno.Text)
        If VariablesPCClass.Err = True Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    '=========================================================================================
    'Grid
    '=========================================================================================
    Private Sub Grid(ByVal _Conjunto As Conjunto_Class)
        Dim dtsDatos As DataSet

        ' Dates and the optional text filters are set only when their boxes are non-empty, while
        ' warehouse and company are always converted, so both must hold numbers; AplicaFiltro only
        ' reaches this point when the warehouse box is filled.
        If txtFechaInicial.Text.Length > 0 Then _Conjunto.FechaInicial = CDate(txtFechaInicial.Text)
        If txtFechaFinal.Text.Length > 0 Then _Conjunto.FechaFinal = CDate(txtFechaFinal.Text)
        _Conjunto.IDBodega = CLng(txtIDBodega.Text)
        If txtIDConjunto.Text <> Nothing Then _Conjunto.IDConjunto = Trim(txtIDConjunto.Text)
        If txtDocumentoIngreso.Text <> Nothing Then _Conjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        If txtIDProducto.Text <> Nothing Then _Conjunto.IDProducto = txtIDProducto.Text.Trim
        If txtIDDestino.Text <> Nothing Then _Conjunto.IDDestino = txtIDDestino.Text.Trim
        If txtLoteInterno.Text <> Nothing Then _Conjunto.LoteInterno = Trim(txtLoteInterno.Text)
        If txtIDUbicacion.Text <> Nothing Then _Conjunto.IDUbicacion = CInt(txtIDUbicacion.Text)
        _Conjunto.IDCompania = CInt(txtIDCompania.Text)
        ' Uses the SeleccionaSinMovimientoPendiente option of Conjunto_Class; the sort field and
        ' direction set by the caller travel on the same object.
        dtsDatos = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)
        If _Conjunto.Err = True Then
            Common_Class.DisplayError(Me, _Conjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = dtsDatos
            DGDatos.DataBind()
            ' Filters are remembered only when they return rows, so a search with no results does
            ' not overwrite the saved criteria; an empty result rebinds Nothing to clear the grid.
            If DGDatos.Items.Count > 0 Then
                EscribeValores()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End If

        ' Disposed whether or not the query failed; binding has already happened by this point.
        If Not dtsDatos Is Nothing Then
            dtsDatos.Dispose()
            dtsDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Re-runs the query keeping the last sort stored in ViewState, or IDConjunto ascending when no
    ''' column has been sorted yet. ViewState holds the mapped expression (for example
    ''' C.IDConjunto), which is passed on as is.
    ''' </summary>
    Private Sub refreshGrid()
        Dim ConjuntoClass As New Conjunto_Class

        ConjuntoClass.CampoOrdena = "IDConjunto"
        ConjuntoClass.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            ConjuntoClass.CampoOrdena = CStr(ViewState("CampoOrdena"))
            ConjuntoClass.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(ConjuntoClass)

        ConjuntoClass = Nothing
    End Sub

    ''' <summary>
    ''' Maps the grid's sort expressions for known columns to their C-prefixed query columns and
    ''' passes any other expression unchanged. The direction toggles against lblSort: clicking
    ''' IDProducto gives ASC and stores IDProducto; clicking it again gives DESC and clears lblSort;
    ''' a third click gives ASC again. The result goes into ViewState so later refreshes without a
    ''' column keep this order.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim ConjuntoClass As New Conjunto_Class
        Dim dtsDatos As DataSet

        Select Case _CampoOrdena
            Case "IDConjunto"
                ConjuntoClass.CampoOrdena = "C.IDConjunto"
            Case "IDDestino"
                ConjuntoClass.CampoOrdena = "C.IDDestino"
            Case "IDProducto"
                ConjuntoClass.CampoOrdena = "C.IDProducto"
            Case "IDEstadoCalidad"
                ConjuntoClass.CampoOrdena = "C.IDEstadoCalidad"
            Case "IDUbicacion"
                ConjuntoClass.CampoOrdena = "C.IDUbicacion"
            Case Else
                ConjuntoClass.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            ConjuntoClass.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            ConjuntoClass.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = ConjuntoClass.CampoOrdena
        ViewState("TipoOrdena") = ConjuntoClass.TipoOrdena

        Grid(ConjuntoClass)

        ConjuntoClass = Nothing

        If Not dtsDatos Is Nothing Then
            dtsDatos.Dispose()
            dtsDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Resolves display names for the entered codes and then refreshes the grid, but only when a
    ''' warehouse is entered; with no warehouse it just clears the warehouse name and leaves the
    ''' grid as last bound.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        'Nombres
        If txtIDBodega.Text <> Nothing Then

            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            If txtIDCompania.Text <> Nothing Then
                txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
            Else
                txtNombreCompania.Text = Nothing
            End If
            If txtIDProducto.Text <> Nothing Then
                ' The product name is looked up within the company, so the company box must hold a
                ' number whenever a product code is entered.
                txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
            Else
                txtNombreProducto.Text = Nothing
            End If
            If txtIDDestino.Text.Trim <> Nothing Then
                txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
            Else
                txtNombreDestino.Text = Nothing
            End If
            If txtIDMotivoAjuste.Text <> Nothing Then
                ' The motive name depends on both the motive ID and the selected class, which is
                ' why changing the class clears the motive fields.
                txtNombreMotivoAjuste.Text = MotivoAjuste_Class.readIndex(CInt(Trim(txtIDMotivoAjuste.Text)), CInt(ddlClaseMotivoAjuste.SelectedValue))
            Else
                txtNombreMotivoAjuste.Text = Nothing
            End If

            ' An empty sort expression also counts as Nothing, so it keeps the last column sort (the
            ' default ascending sort until one is chosen).
            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            txtNombreBodega.Text = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Resets the adjustment inputs and grid selection and then re-runs the filter; it is used on
    ''' first load, by the filter button and after a successful adjustment, so the grid shows the
    ''' state after the change.
    ''' </summary>
    Private Sub Recupera()
        rblTipoAjuste.SelectedIndex = -1
        txtCantidad.Text = Nothing
        txtIDMotivoAjuste.Text = Nothing
        txtNombreMotivoAjuste.Text = Nothing
        txtIDCentroCosto.Text = Nothing
        txtNombreCentroCosto.Text = Nothing
        txtIDFilial.Text = Nothing
        txtNombreFilial.Text = Nothing
        txtObservacion.Text = Nothing
        DGDatos.SelectedIndex = -1
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Adjusts every pallet whose grid checkbox is ticked, walking rows from last to first: with 3
    ''' rows, XUb takes 2, 1, 0. Each pallet is adjusted to zero with quantity 0.0 and a fixed
    ''' observation text, then its internal movement document is exported through Interfaz. A fresh
    ''' Ajuste_Class is created after each success so the next pallet starts with no leftover state.
    ''' The first failure stops the loop and its error is shown; pallets handled before it are not
    ''' revisited.
    ''' </summary>
    Private Sub Ajustar()
        Dim AjusteClass As New Ajuste_Class
        Dim sIDConjunto As String
        Dim sIDUsuario As String
        Dim nIDRolUsuario As Integer
        Dim X As Long
        Dim XUb As Long
        Dim Limit As Long
        Dim sIDDocumento As String

        sIDUsuario = User.Identity.Name
        nIDRolUsuario = CInt(Session("Rol"))

        'El ajuste consume primero la cantidad que tiene confirmada en todas las tareas y despues la asignada.
        'Esto es cuando un ajuste lleva la existencia a cero.

        Limit = DGDatos.Items.Count
        For X = 0 To Limit - 1
            XUb = Limit - X - 1
            ' The checkbox sits in the second-to-last column as the cell's second control (index
            ' 1).
            If CType(DGDatos.Items(CInt(XUb)).Cells(DGDatos.Columns.Count - 2).Controls(1), System.Web.UI.WebControls.CheckBox).Checked = True Then
                sIDConjunto = DGDatos.Items(CInt(XUb)).Cells(0).Text
                AjusteClass.AjustaConjunto(sIDConjunto, sIDUsuario, 6, 1, Ajuste_Class.TipoDeAjuste.AjusteACero, 0.0, nIDRolUsuario, "Ajuste para inventario inicial.", Nothing, Nothing)
                If AjusteClass.Err = True Then Exit For
                Me.Interfaz(AjusteClass.IDDocumentoMovimientoInterno)
                ' Overwritten for each pallet, so the success message names only the last document
                ' created.
                sIDDocumento = AjusteClass.IDDocumentoMovimientoInterno
                AjusteClass = Nothing
                AjusteClass = New Ajuste_Class
            End If
        Next

        ' Reads the object left after the loop: after a failure it is the failing instance,
        ' otherwise a fresh one or the initial one when nothing was ticked.
        If AjusteClass.Err = False Then
            Recupera()
            ' Reset so the next postback does not repeat the adjustment through Page_Load.
            txtConfirma.Text = "NO"
            Common_Class.DisplayMsg(Me, "Ajuste de pallet", "Ajuste completado con exito con el documento interno: " & sIDDocumento, False)
        Else
            Common_Class.DisplayError(Me, AjusteClass.ErrorStr, False)
        End If

        AjusteClass = Nothing
    End Sub

    ''' <summary>
    ''' Shows a confirmation window for the pallet in txtIDConjuntoAjustar; the answer comes back on
    ''' a later postback, where Page_Load adjusts when txtConfirma reads SI.
    ''' </summary>
    Private Sub ConfirmarAjuste()
        Dim sTitle As String
        Dim sButtonYes As String
        Dim sButtonNo As String
        Dim sMsg As String

        sTitle = "Confirmar Ajuste"
        sButtonYes = "Aceptar"
        sButtonNo = "Cancelar"
        sMsg = "¿Desea ajustar el pallet " & txtIDConjuntoAjustar.Text & " aun cuando la cantidad de este producto ya esta asignada?"
        Common_Class.confirmWindow(Me, sTitle, sButtonYes, sButtonNo, sMsg)
    End Sub

    ''' <summary>
    ''' Asks Ajuste_Class about the pallet and the requested new quantity; when the check returns
    ''' False it validates the box multiple and adjusts at once, and when it returns True it asks
    ''' for confirmation first, since the message warns that the quantity is already assigned.
    ''' txtCantidad must hold a number, since CDbl is applied directly.
    ''' </summary>
    Private Sub RevisaAjustar()
        Dim AjusteClass As New Ajuste_Class
        Dim sIDConjunto As String
        Dim nCantidadAjustarNueva As Double
        Dim bExiste As Boolean

        sIDConjunto = txtIDConjuntoAjustar.Text.Trim
        nCantidadAjustarNueva = CDbl(txtCantidad.Text)
        bExiste = AjusteClass.RevisaAjusteConjunto(sIDConjunto, nCantidadAjustarNueva)

        If AjusteClass.Err = False Then
            If bExiste = False Then
                If ValidaUnidadProducto() = True Then
                    Ajustar()
                End If
            Else
                ConfirmarAjuste()
            End If
        Else
            Common_Class.DisplayError(Me, AjusteClass.ErrorStr, False)
        End If

        AjusteClass = Nothing
    End Sub

    ''' <summary>
    ''' Adds the row's quantity (cell 11) to the running total, each rounded to nDECIMALES first.
    ''' DataGrid renders an empty cell as &amp;nbsp;, so such rows are skipped instead of reaching
    ''' CDbl. Example: a total of 10.5 and a cell of 2.25 give 12.75.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If e.Item.Cells(11).Text = "&nbsp;" Then
            'No hace nada
        Else
            txtTotalCantidad.Text = Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)
        End If
    End Sub

    ''' <summary>
    ''' Restores the seven filter values saved by EscribeValores with the same user-and-page-path
    ''' keys; lblUsuario must already hold the user name.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim VariablesPCClass As New VariablesPC_Class

        'Recupera los valores del query string y de los criterios de busqueda
        txtIDBodega.Text = VariablesPCClass.ObtieneValor(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".IDBodega")
        txtIDConjunto.Text = VariablesPCClass.ObtieneValor(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".IDConjunto")
        txtDocumentoIngreso.Text = VariablesPCClass.ObtieneValor(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".DocumentoIngreso")
        txtIDProducto.Text = VariablesPCClass.ObtieneValor(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".IDProducto")
        txtIDDestino.Text = VariablesPCClass.ObtieneValor(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".IDDestino")
        txtIDUbicacion.Text = VariablesPCClass.ObtieneValor(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".IDUbicacion")
        txtLoteInterno.Text = VariablesPCClass.ObtieneValor(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".LoteInterno")

        VariablesPCClass = Nothing
    End Sub

    ''' <summary>
    ''' Sets the company from session before restoring saved filters; the confirmation flag starts
    ''' at NO so the first postback does not adjust unless the confirmation changes it.
    ''' </summary>
    Private Sub InicializaForma()
        txtConfirma.Text = "NO"
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        ObtieneValores()
    End Sub

    ''' <summary>
    ''' Runs on every request before anything else. On postback it first removes a cookie through
    ''' Seguridad_Class; then the user, session role and fixed codes are checked, and on failure the
    ''' user is sent to the invalid-access page. Response.Redirect with one argument ends the
    ''' response, so nothing after it runs.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim SeguridadClass As New Seguridad_Class

        If (Me.Page.IsPostBack = True) Then
            SeguridadClass.EliminaCookie(Me.Page)
        End If

        If (SeguridadClass.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 11, 5) = False) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        SeguridadClass = Nothing
    End Sub

    ''' <summary>
    ''' Returns True outright for the zero type. Otherwise it loads the pallet, then the product's
    ''' picking criterion; when picking is by boxes (SurtidoConCajas = SI) the pallet's quantity
    ''' plus the typed quantity must be a whole multiple of UnidadXCaja. Example: 48 units plus 6
    ''' with 12 per box gives 54 Mod 12 = 6 and is rejected; plus 12 gives 60 Mod 12 = 0 and passes.
    ''' Any load error is shown and returns False.
    ''' </summary>
    Private Function ValidaUnidadProducto() As Boolean
        Dim ConjuntoClass As New Conjunto_Class
        Dim CriterioSurtidoClass As New CriterioSurtido_Class
        Dim ProductoClass As New Producto_Class
        Dim sMsg As String

        ValidaUnidadProducto = False
        If CDbl(rblTipoAjuste.SelectedValue) <> TipoAjuste.Cero Then
            ConjuntoClass.IDConjunto = txtIDConjuntoAjustar.Text.Trim
            ConjuntoClass.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
            If ConjuntoClass.Err = False Then
                CriterioSurtidoClass.IDCompania = ConjuntoClass.IDCompania
                CriterioSurtidoClass.IDProducto = ConjuntoClass.IDProducto
                CriterioSurtidoClass.SeleccionaProceso()
                If CriterioSurtidoClass.Err = False Then
                    If CriterioSurtidoClass.SurtidoConCajas = "SI" Then
                        ProductoClass.IDCompania = ConjuntoClass.IDCompania
                        ProductoClass.IDProducto = ConjuntoClass.IDProducto
                        ProductoClass.SeleccionaProceso()
                        ' The product record supplies the output unit named in the message; a
                        ' failed load still blocks the adjustment.
                        If ProductoClass.Err = False Then
                            If (ConjuntoClass.Cantidad + CDbl(txtCantidad.Text)) Mod ConjuntoClass.UnidadXCaja > 0 Then
                                sMsg = "La unidad de surtido del producto del pallet es " & ProductoClass.IDUnidadMedidaSalida & " de "
                                sMsg = sMsg & ConjuntoClass.UnidadXCaja.ToString & " unidades. "
                                sMsg = sMsg & "La cantidad resultante para el ajuste del conjunto debe ser multiplos de la unidad de medida"
                                Common_Class.DisplayError(Me, sMsg, False)
                            Else
                                ValidaUnidadProducto = True
                            End If
                        Else
                            Common_Class.DisplayError(Me, ProductoClass.ErrorStr, False)
                        End If
                    Else
                        ValidaUnidadProducto = True
                    End If
                Else
                    Common_Class.DisplayError(Me, CriterioSurtidoClass.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, ConjuntoClass.ErrorStr, False)
            End If
        Else
            ValidaUnidadProducto = True
        End If

        ConjuntoClass = Nothing
        CriterioSurtidoClass = Nothing
        ProductoClass = Nothing
    End Function

#End Region

    ''' <summary>
    ''' Order matters: permissions first; on first load the user name goes into lblUsuario before
    ''' InicializaForma restores filters keyed by it, and the dropdown is filled before Recupera
    ''' applies the filter. On postback, a SI in txtConfirma runs the adjustment here, during Load,
    ''' before button and grid events fire.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            LlenaCombo()
            InicializaForma()
            Recupera()
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
        Else
            If txtConfirma.Text = "SI" Then
                If ValidaUnidadProducto() = True Then
                    Ajustar()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Going through Recupera also clears any half-filled adjustment inputs and the grid selection.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Recupera()
    End Sub

    ''' <summary>
    ''' A click on a column header sorts by that column, toggling direction on repeated clicks.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Copies the selected row's pallet ID and quantity into the adjustment fields by cell
    ''' position.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        txtIDConjuntoAjustar.Text = DGDatos.SelectedItem.Cells(0).Text
        txtCantidadAjustar.Text = DGDatos.SelectedItem.Cells(11).Text
    End Sub

    ''' <summary>
    ''' Header binding resets the total, item rows add to it, and the footer, bound after all items,
    ''' shows the row count and the rounded total in the quantity column.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidad.Text = 0
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros: " & DGDatos.Items.Count.ToString
                e.Item.Cells(4).Text = "Total: "
                e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Calls Ajustar directly, without the box-multiple check or the confirmation round trip used
    ''' by the Page_Load path.
    ''' </summary>
    Private Sub cmdAjustar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAjustar.ServerClick
        Ajustar()
    End Sub

    ''' <summary>
    ''' A motive must match its class, as ValidaMotivoAjuste checks, so any chosen motive is cleared
    ''' when the class changes.
    ''' </summary>
    Private Sub ddlClaseMotivoAjuste_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlClaseMotivoAjuste.SelectedIndexChanged
        txtIDMotivoAjuste.Text = Nothing
        txtNombreMotivoAjuste.Text = Nothing
    End Sub
End Class
