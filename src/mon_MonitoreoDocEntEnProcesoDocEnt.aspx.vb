' Shows the ingreso documents of one warehouse and company in a sortable, optionally paged grid,
' filtered by date range, origin, destination, receipt state and search text. On first load it
' checks permissions and reads the filter values saved by the calling form, which is named in the
' query string. It then restores the user's paging and search preferences and binds the grid.
' Sorting, paging, checkbox and filter events rebind through the two refreshGrid overloads. While
' binding, the header row zeroes running totals kept in hidden text boxes, each data row looks up
' its detail lines to fill quantity cells and add to those totals, and the footer prints them.
' After a non-empty bind the page applies the saved column layout and the Anden column, and stores
' the state and paging choices for the user.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl

''' <summary>
''' Filter values are kept in server text boxes and labels so they survive postbacks. lblUsuario
''' must be filled before any method that reads or writes per-user settings.
''' </summary>
Public Class mon_MonitoreoDocEntEnProcesoDocEnt
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' CLng is applied to this text on every refresh, so it must hold a number once ObtieneValores
    ''' has run.
    ''' </summary>
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtFechaFinal As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaInicial As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreForma As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUrlOrigen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoIngreso As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds a state code from 0 to 4. 0 means every state, 1 to 3 select one state, and 4 selects
    ''' states 2 and 3 together. refreshGrid applies CInt to it, so an empty or non-numeric value
    ''' throws.
    ''' </summary>
    Protected WithEvents txtIDEstadoIngreso As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkAnden As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtNombreOrigen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDOrigen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDestino As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDestino As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdConfiguracion As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' VistaReporte fills this box and txtPosiciones only when the user has no saved layout for
    ''' this report. They hold the visible columns' headers and indexes, each joined with a comma
    ''' separator.
    ''' </summary>
    Protected WithEvents txtNombreColumnas As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosiciones As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreReporte As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' These six boxes are running totals for cells 12 to 17. They are zeroed at the header row,
    ''' increased per data row in TransDetalleIngreso, and read back in the footer of the same bind.
    ''' </summary>
    Protected WithEvents txtTotalPeso As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalVolumen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalCantidadAduana As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalCantidadRecibida As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalCantidadPedida As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalCantidadImportada As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlBusqueda As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Enum TipoConsulta
        TotalDoctos = 0
        DoctosPorRecibir = 1
        DoctosRecibidoParcial = 2
        DoctosRecibidos = 3
        DoctosRecibidoParcialRecibidos = 4
    End Enum

    ''' <summary>
    ''' The values match the codes held in txtIDEstadoIngreso. Code 4 is never sent as a single
    ''' state; it is expanded to RecibidoParcial and Recibido.
    ''' </summary>
    Private Enum EstadoIngreso
        PorRecibir = 1
        RecibidoParcial = 2
        Recibido = 3
        RecibidoParcialRecibido = 4
    End Enum

    ''' <summary>
    ''' Column 10 follows the Anden checkbox. It runs after VistaReporte, so it overrides whatever
    ''' the saved layout set for that column.
    ''' </summary>
    Private Sub VistaGrid()
        ''Visible el no Andén
        If Me.chkAnden.Checked = False Then
            Me.DGDatos.Columns(10).Visible = False
        Else
            Me.DGDatos.Columns(10).Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Applies the per-user, per-report column layout after a bind. The report name is this page's
    ''' path, set in Page_Load. Because it runs after the header row has set columns 3 to 6, a saved
    ''' layout that lists those positions replaces that choice.
    ''' </summary>
    Private Sub VistaReporte()
        Const nNO_COLUMNA As Integer = 0
        Dim oVistaReporte As New VistaReporte_Class
        Dim dsVistaReporte As DataSet
        Dim dtVistaReporte As DataTable
        Dim nPosicion As Integer = 0
        Dim drVistaReporte As DataRow

        oVistaReporte.IDUsuario = User.Identity.Name.Trim
        oVistaReporte.NombreReporte = Me.txtNombreReporte.Text.Trim

        ' nNO_COLUMNA is used as a table index: the layout rows are read from the first table of
        ' the result.
        dsVistaReporte = oVistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)

        If oVistaReporte.Err = False Then
            dtVistaReporte = dsVistaReporte.Tables(nNO_COLUMNA)
            If dtVistaReporte.Rows.Count > 0 Then
                For Each drVistaReporte In dtVistaReporte.Rows
                    ' Rows are read by a counter that advances with the loop. Each row gives a
                    ' column index in Posicion and the text "SI" to show it; any other value hides
                    ' it.
                    oVistaReporte.Posicion = dtVistaReporte.Rows(nPosicion).Item("Posicion")
                    oVistaReporte.Visible = dtVistaReporte.Rows(nPosicion).Item("Visible")
                    If oVistaReporte.Visible = "SI" Then
                        ' A Posicion outside the grid's column range throws here.
                        Me.DGDatos.Columns(oVistaReporte.Posicion).Visible = True
                    Else
                        Me.DGDatos.Columns(oVistaReporte.Posicion).Visible = False
                    End If
                    nPosicion = nPosicion + 1
                Next
            Else
                'Inicializa Posiciones
                Me.txtPosiciones.Text = Nothing
                Me.txtNombreColumnas.Text = Nothing
                ' With no saved layout, the columns visible at this moment are recorded. For
                ' example, if only columns 0 and 2 are visible, the positions become 0 and 2,
                ' joined with a comma.
                For nPosicion = 0 To Me.DGDatos.Columns.Count - 1
                    If Me.DGDatos.Columns(nPosicion).Visible = True Then
                        Me.txtPosiciones.Text = ConcatenaCadena(Me.txtPosiciones.Text, nPosicion, ",")
                        Me.txtNombreColumnas.Text = ConcatenaCadena(Me.txtNombreColumnas.Text, Me.DGDatos.Columns(nPosicion).HeaderText.Trim, ",")
                    End If
                Next
            End If
        Else
            Common_Class.DisplayError(Me, oVistaReporte.ErrorStr, False)
        End If

        ' When Selecciona reported an error, dtVistaReporte was never assigned, so the Nothing
        ' checks skip disposal of anything unset.
        oVistaReporte = Nothing
        If Not dsVistaReporte Is Nothing Then
            dsVistaReporte.Dispose()
            dsVistaReporte = Nothing
        End If
        If Not dtVistaReporte Is Nothing Then
            dtVistaReporte.Dispose()
            dtVistaReporte = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Stores the current state code under this page's path for the user. ObtieneValores reads it
    ''' back when a later request arrives without IDEstadoIngreso in the query string.
    ''' </summary>
    Private Sub EscribeValores()
        Dim oVariablesPC As New VariablesPC_Class
        Dim sRutaFormaCaptura As String = Me.Page.Request.Url.AbsolutePath.ToString

        oVariablesPC.Escribe(Me.lblUsuario.Text, sRutaFormaCaptura & ".IDEstadoIngreso", Me.txtIDEstadoIngreso.Text)
        If oVariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If

    End Sub

#Region "Carga Grid con Datos"

#Region "Carga Grid"
    ''' <summary>
    ''' Rebinds the grid with the default sort. It is used on first load, paging, checkbox changes
    ''' and filter application. The overload taking a field is used for column sorts.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oDocto As New DocumentoIngreso_Class
        Dim dsDocto As DataSet

        'Titulo de la columna que ordena
        oDocto.CampoOrdena = "DI.IDDocumentoIngreso"
        'Le enviamos el nombre de la columna que ordena
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = oDocto.CampoOrdena

        ' If a sort was stored in ViewState by the other overload, its direction is reused here.
        oDocto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oDocto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oDocto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        oDocto.IDBodega = CLng(Me.txtIDBodega.Text)
        oDocto.IDCompania = CLng(Me.txtIDCompania.Text)
        If Me.txtFechaInicial.Text <> Nothing Then
            ' The start date gets time 0,0,0 and the end date 23,59,59, so both whole days fall
            ' inside the range. An empty box (which compares equal to Nothing in VB) leaves that
            ' bound unset.
            oDocto.FechaInicial = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If Me.txtFechaFinal.Text <> Nothing Then
            oDocto.FechaFinal = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaFinal.Text.Trim), 23, 59, 59)
        End If
        If Me.txtIDOrigen.Text <> Nothing Then
            oDocto.IDOrigen = Me.txtIDOrigen.Text.Trim
        End If
        If Me.txtIDDestino.Text <> Nothing Then
            oDocto.IDDestino = Me.txtIDDestino.Text.Trim
        End If

        ' The search field is taken from the drop-down's position, so the list order must match
        ' ComboSeleccion. A blank or whitespace-only search sends no search at all.
        If Trim(Me.txtBusqueda.Text) <> Nothing Then
            oDocto.CampoBusca = oDocto.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            oDocto.ValorBusca = Trim(Me.txtBusqueda.Text)
        End If

        ' Codes outside 0 to 4 fall through the Select, so neither IDEstadoIngreso nor
        ' ListaEstadoIngreso is set.
        Select Case CInt(Me.txtIDEstadoIngreso.Text)
            Case 0
                oDocto.IDEstadoIngreso = 0
            Case 1
                oDocto.IDEstadoIngreso = EstadoIngreso.PorRecibir
            Case 2
                oDocto.IDEstadoIngreso = EstadoIngreso.RecibidoParcial
            Case 3
                oDocto.IDEstadoIngreso = EstadoIngreso.Recibido
            Case 4
                ' Code 4 sends both states through ListaEstadoIngreso with a comma separator,
                ' instead of setting IDEstadoIngreso.
                oDocto.ListaEstadoIngreso = ConcatenaCadena(EstadoIngreso.RecibidoParcial, EstadoIngreso.Recibido, ",")
        End Select


        ' The sort field is chosen here from the Anden checkbox alone, replacing any field
        ' assigned above. The query without Anden takes the bare column name; the query with Anden
        ' takes the DI-qualified one.
        If Me.chkAnden.Checked = False Then
            oDocto.CampoOrdena = "IDDocumentoIngreso"
            dsDocto = oDocto.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaEstadoIngreso)
        Else
            oDocto.CampoOrdena = "DI.IDDocumentoIngreso"
            dsDocto = oDocto.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaEstadoIngresoConAnden)
        End If
        If oDocto.Err Then
            Common_Class.DisplayError(Me, oDocto.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = dsDocto
            ' If binding throws, for example because CurrentPageIndex is past the last page after
            ' the data shrank, the grid is reset to page 0 and bound again.
            Try
                Me.chkPaginacion.Enabled = True
                Me.chkAnden.Enabled = True
                Me.cmdConfiguracion.Disabled = False
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            Finally
                ' These steps run only when the page has rows, so column layout, stored state and
                ' the paging preference are not written for an empty result. An empty result
                ' clears the grid instead.
                If Me.DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    VistaReporte()
                    VistaGrid()
                    Common_Class.EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If

        oDocto = Nothing
        If Not dsDocto Is Nothing Then
            dsDocto.Dispose()
            dsDocto = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rebinds for a column-header sort. The direction toggles through lblSort, and the field is
    ''' mapped to the name the chosen query expects.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oDocto As New DocumentoIngreso_Class
        Dim dsDocto As DataSet
        ' lblSort holds the field of the last ascending sort. Clicking the same column again sorts
        ' descending and clears it, so a third click sorts ascending. After the parameterless
        ' refreshGrid with no column sort chosen the label holds "DI.IDDocumentoIngreso", which is not equal to the sort
        ' expression "IDDocumentoIngreso".
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            oDocto.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            oDocto.TipoOrdena = "ASC"
        End If
        ' These ViewState entries are what the parameterless refreshGrid reads back, when
        ' CampoOrdena is present, to pick the direction on later rebinds.
        ViewState("CampoOrdena") = oDocto.CampoOrdena
        ViewState("TipoOrdena") = oDocto.TipoOrdena

        oDocto.IDBodega = CLng(Me.txtIDBodega.Text)
        oDocto.IDCompania = CLng(Me.txtIDCompania.Text)
        If Me.txtFechaInicial.Text <> Nothing Then
            oDocto.FechaInicial = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If Me.txtFechaFinal.Text <> Nothing Then
            oDocto.FechaFinal = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaFinal.Text.Trim), 23, 59, 59)
        End If
        If Me.txtIDOrigen.Text <> Nothing Then
            oDocto.IDOrigen = Me.txtIDOrigen.Text.Trim
        End If
        If Me.txtIDDestino.Text <> Nothing Then
            oDocto.IDDestino = Me.txtIDDestino.Text.Trim
        End If

        If Trim(Me.txtBusqueda.Text) <> Nothing Then
            oDocto.CampoBusca = oDocto.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            oDocto.ValorBusca = Trim(Me.txtBusqueda.Text)
        End If

        ' The numbers 1 to 3 here equal the EstadoIngreso members used by the other overload, so
        ' both overloads send the same filter.
        Select Case CInt(Me.txtIDEstadoIngreso.Text)
            Case 0
                oDocto.IDEstadoIngreso = 0
            Case 1
                oDocto.IDEstadoIngreso = 1
            Case 2
                oDocto.IDEstadoIngreso = 2
            Case 3
                oDocto.IDEstadoIngreso = 3
            Case 4
                oDocto.ListaEstadoIngreso = ConcatenaCadena(EstadoIngreso.RecibidoParcial, EstadoIngreso.Recibido, ",")
        End Select

        If Me.chkAnden.Checked = False Then
            ' IDOrigen is always qualified with DI. IDDocumentoIngreso is qualified only for the
            ' Anden query. Any other sort expression is passed to the query unchanged.
            Select Case _CampoOrdena
                Case "IDDocumentoIngreso"
                    oDocto.CampoOrdena = "IDDocumentoIngreso"
                Case "IDOrigen"
                    oDocto.CampoOrdena = "DI.IDOrigen"
                Case Else
                    oDocto.CampoOrdena = _CampoOrdena
            End Select
            dsDocto = oDocto.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaEstadoIngreso)
        Else
            Select Case _CampoOrdena
                Case "IDDocumentoIngreso"
                    oDocto.CampoOrdena = "DI.IDDocumentoIngreso"
                Case "IDOrigen"
                    oDocto.CampoOrdena = "DI.IDOrigen"
                Case Else
                    oDocto.CampoOrdena = _CampoOrdena
            End Select
            dsDocto = oDocto.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaEstadoIngresoConAnden)
        End If
        If oDocto.Err Then
            Common_Class.DisplayError(Me, oDocto.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = dsDocto
            Try
                Me.chkPaginacion.Enabled = True
                Me.chkAnden.Enabled = True
                Me.cmdConfiguracion.Disabled = False
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            Finally
                If Me.DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    VistaReporte()
                    VistaGrid()
                    Common_Class.EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If

        oDocto = Nothing
        If Not dsDocto Is Nothing Then
            dsDocto.Dispose()
            dsDocto = Nothing
        End If
    End Sub
#End Region

#Region "RefreshGrid (Cuando hay paginacion)"

#End Region

#End Region

    ''' <summary>
    ''' Runs per row after DetalleIngreso has written the summed quantities into cells 12 to 17. It
    ''' fills cell 11 with the document's latest receipt time and adds each quantity to the page
    ''' totals.
    ''' </summary>
    Private Sub TransDetalleIngreso(ByVal e As DataGridItemEventArgs)
        Dim oTrans As New TransDetalleIngreso_Class
        Dim sIDDocumentoIngreso As String
        Dim sFechaHoraMaximoRecibo As String

        sIDDocumentoIngreso = e.Item.Cells(0).Text
        oTrans.IDDocumentoIngreso = sIDDocumentoIngreso
        sFechaHoraMaximoRecibo = oTrans.FechaHoraMaximoRecibo()
        If oTrans.Err Then
            Common_Class.DisplayError(Me, oTrans.ErrorStr, False)
        Else
            ' Cell 0 must hold the document ID, since it is the key for this lookup and for
            ' DetalleIngreso.
            e.Item.Cells(11).Text = sFechaHoraMaximoRecibo

            ' An empty DataGrid cell renders as "&nbsp;". It is skipped so CDbl never sees it.
            If e.Item.Cells(12).Text <> "&nbsp;" Then
                ' Both the running total and the cell are rounded to nDECIMALES before adding. For
                ' example, 10.5 plus 2.25 gives 12.75 when nDECIMALES is at least 2. The Double
                ' result is stored back as text.
                Me.txtTotalCantidadImportada.Text = Math.Round(CDbl(Me.txtTotalCantidadImportada.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES)
            End If
            If e.Item.Cells(13).Text <> "&nbsp;" Then
                Me.txtTotalCantidadPedida.Text = Math.Round(CDbl(Me.txtTotalCantidadPedida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES)
            End If
            If e.Item.Cells(14).Text <> "&nbsp;" Then
                Me.txtTotalCantidadRecibida.Text = Math.Round(CDbl(Me.txtTotalCantidadRecibida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(14).Text), nDECIMALES)
            End If
            If e.Item.Cells(15).Text <> "&nbsp;" Then
                Me.txtTotalCantidadAduana.Text = Math.Round(CDbl(Me.txtTotalCantidadAduana.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(15).Text), nDECIMALES)
            End If
            If e.Item.Cells(16).Text <> "&nbsp;" Then
                Me.txtTotalPeso.Text = Math.Round(CDbl(Me.txtTotalPeso.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(16).Text), nDECIMALES)
            End If
            If e.Item.Cells(17).Text <> "&nbsp;" Then
                Me.txtTotalVolumen.Text = Math.Round(CDbl(Me.txtTotalVolumen.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(17).Text), nDECIMALES)
            End If
        End If

        oTrans = Nothing
    End Sub

    ''' <summary>
    ''' Sums the detail lines of the row's document and writes the sums into cells 12 to 17. It only
    ''' continues to TransDetalleIngreso when at least one detail line exists. With no lines, cell
    ''' 11 and the totals are left untouched for that row.
    ''' </summary>
    Private Sub DetalleIngreso(ByVal sDistribucionIngreso As String, ByVal e As DataGridItemEventArgs)
#Region "Cabecera"
        Const nNO_COLUMNA As Integer = 0
#End Region
        Dim oDetalle As New DetalleIngreso_Class
        Dim dsDetalle As DataSet
        Dim dtDetalle As DataTable
        Dim nNoRegs As Integer = 0
        Dim drDetalle As DataRow
        Dim sIDDocumentoIngreso As String
        Dim dCantidadImportada As Double
        Dim dCantidadPedida As Double
        Dim dCantidadRecibida As Double
        Dim dCantidadAduana As Double
        Dim dPeso As Double
        Dim dVolumen As Double

        'Total cantidad recibida por estado de ingreso
        sIDDocumentoIngreso = e.Item.Cells(0).Text
        oDetalle.IDDocumentoIngreso = sIDDocumentoIngreso

        ' When DistribucionIngreso is "NO", or no destination filter is set, every detail line of
        ' the document is summed. Otherwise only the lines for the chosen destination and
        ' warehouse are summed.
        If sDistribucionIngreso = "NO" Then
            dsDetalle = oDetalle.Selecciona()
        Else
            If Me.txtIDDestino.Text = Nothing Then
                dsDetalle = oDetalle.Selecciona()
            Else
                oDetalle.IDDestino = Me.txtIDDestino.Text.Trim
                oDetalle.IDBodega = CLng(Me.txtIDBodega.Text.Trim)
                dsDetalle = oDetalle.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaEstadoIngresoDI)
            End If
        End If

        If oDetalle.Err Then
            Common_Class.DisplayError(Me, oDetalle.ErrorStr, False)
        Else
            'Se llenan los datasets, datatables
            dtDetalle = dsDetalle.Tables(nNO_COLUMNA)

            If dtDetalle.Rows.Count > 0 Then
                For Each drDetalle In dtDetalle.Rows

                    ' A null quantity adds Nothing, which converts to 0 for a Double. For example,
                    ' lines with 5, null and 3 give 8.
                    dCantidadImportada += IIf(dtDetalle.Rows(nNoRegs).IsNull("CantidadImportada") = True, Nothing, dtDetalle.Rows(nNoRegs).Item("CantidadImportada"))
                    dCantidadPedida += dtDetalle.Rows(nNoRegs).Item("CantidadPedida")
                    dCantidadRecibida += IIf(dtDetalle.Rows(nNoRegs).IsNull("CantidadRecibida") = True, Nothing, dtDetalle.Rows(nNoRegs).Item("CantidadRecibida"))
                    dCantidadAduana += IIf(dtDetalle.Rows(nNoRegs).IsNull("CantidadAduana") = True, Nothing, dtDetalle.Rows(nNoRegs).Item("CantidadAduana"))
                    dPeso += IIf(dtDetalle.Rows(nNoRegs).IsNull("Peso") = True, Nothing, dtDetalle.Rows(nNoRegs).Item("Peso"))
                    dVolumen += IIf(dtDetalle.Rows(nNoRegs).IsNull("Volumen") = True, Nothing, dtDetalle.Rows(nNoRegs).Item("Volumen"))
                    nNoRegs = nNoRegs + 1
                Next
                ' The Double sums are converted to text by the cell assignment; these cells are
                ' what TransDetalleIngreso reads back.
                e.Item.Cells(12).Text = dCantidadImportada
                e.Item.Cells(13).Text = dCantidadPedida
                e.Item.Cells(14).Text = dCantidadRecibida
                e.Item.Cells(15).Text = dCantidadAduana
                e.Item.Cells(16).Text = dPeso
                e.Item.Cells(17).Text = dVolumen

                TransDetalleIngreso(e)

            End If
        End If

        oDetalle = Nothing
        If Not dsDetalle Is Nothing Then
            dsDetalle.Dispose()
            dsDetalle = Nothing
        End If
        If Not dtDetalle Is Nothing Then
            dtDetalle.Dispose()
            dtDetalle = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Determines, per row, whether the document's warehouse and ingreso type use distribution.
    ''' Cell 19 holds the warehouse and cell 20 the type. The company comes from the page filter.
    ''' CLng and CInt throw if those cells are empty.
    ''' </summary>
    Private Sub ConfiguracionIngreso(ByVal e As DataGridItemEventArgs)
        Dim oIngreso As New ConfiguracionIngreso_Class
        Dim nIDBodega As Long
        Dim nIDCompania As Long
        Dim nIDTipoIngreso As Integer
        Dim sDistribucionIngreso As String

        'Obtengo los valores para saber si es distribucion de ingreso o no
        nIDBodega = CLng(e.Item.Cells(19).Text)
        nIDCompania = CLng(Me.txtIDCompania.Text.Trim)
        nIDTipoIngreso = CInt(e.Item.Cells(20).Text)

        oIngreso.IDBodega = nIDBodega
        oIngreso.IDCompania = nIDCompania
        oIngreso.IDTipoIngreso = nIDTipoIngreso
        oIngreso.SeleccionaProceso()

        If oIngreso.Err Then
            Common_Class.DisplayError(Me, oIngreso.ErrorStr, False)
        Else
            sDistribucionIngreso = oIngreso.DistribucionIngreso
            DetalleIngreso(sDistribucionIngreso, e)
        End If

        oIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Called for every Item and AlternatingItem row during binding, so each row costs a
    ''' configuration lookup, a detail query and a receipt-time query.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As DataGridItemEventArgs)
        ConfiguracionIngreso(e)
    End Sub

    ''' <summary>
    ''' Runs at the header row of each bind. When an origin or destination filter is set, the
    ''' matching name and ID columns (3 and 4, or 5 and 6) are hidden; otherwise they are shown
    ''' again.
    ''' </summary>
    Private Sub DGDatosColumnas()
        If Me.txtIDOrigen.Text <> Nothing Then
            Me.DGDatos.Columns(3).Visible = False
            Me.DGDatos.Columns(4).Visible = False
        Else
            Me.DGDatos.Columns(3).Visible = True
            Me.DGDatos.Columns(4).Visible = True
        End If
        If Me.txtIDDestino.Text <> Nothing Then
            Me.DGDatos.Columns(5).Visible = False
            Me.DGDatos.Columns(6).Visible = False
        Else
            Me.DGDatos.Columns(5).Visible = True
            Me.DGDatos.Columns(6).Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Filter values are read from settings stored under the calling form's name from the query
    ''' string, so the keys look like that name followed by .IDBodega.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim oVariablesPC As New VariablesPC_Class

        Me.txtIDBodega.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDBodega")
        Me.txtIDCompania.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDCompania")
        Me.txtFechaInicial.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".FechaInicial")
        Me.txtFechaFinal.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".FechaFinal")
        Me.txtIDOrigen.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDOrigen")
        Me.txtIDDestino.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDDestino")
        Me.txtUrlOrigen.Text = Me.Page.Request.QueryString.Get("UrlOrigen")
        ' A state passed in the query string wins. Only when it is absent is the value last saved
        ' by EscribeValores under this page's path used.
        Me.txtIDEstadoIngreso.Text = Me.Page.Request.QueryString.Get("IDEstadoIngreso")
        If Me.txtIDEstadoIngreso.Text = Nothing Then
            Me.txtIDEstadoIngreso.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDEstadoIngreso")
        End If
        Me.txtNombreForma.Text = Me.Page.Request.QueryString.Get("NombreForma")

        oVariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' Fills the search drop-down first and then restores the user's saved search for this page.
    ''' The restore is skipped if the fill reports an error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim oDetalleIngreso As New DetalleIngreso_Class

        'Captura del Combo
        oDetalleIngreso.ComboBusqueda(Me.ddlBusqueda)
        If oDetalleIngreso.Err Then
            Common_Class.DisplayError(Me, oDetalleIngreso.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)

        End If

        oDetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Restores the user's saved paging choice into the checkbox before AllowPaging is set from it.
    ''' The choice is saved again by refreshGrid after a non-empty bind.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)

        If Not Me.chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The order matters: paging and search are restored first, then ObtieneValores fills the IDs
    ''' that the name lookups below depend on.
    ''' </summary>
    Private Sub Inicializa()
        InicializaPaginacion()

        IniciaCamposGrid()

        ObtieneValores()

        Me.txtNombreBodega.Text = Bodega_Class.readIndex(Me.txtIDBodega.Text)
        Me.txtNombreCompania.Text = Compania_Class.readIndex(Me.txtIDCompania.Text)

        ' State 1 to 3 shows its name from the EstadoIngreso entity. 4 or more shows the combined
        ' label, and 0 or less shows the label for all states. An empty code makes CDbl throw.
        If CDbl(Me.txtIDEstadoIngreso.Text) > 0 Then
            If CDbl(Me.txtIDEstadoIngreso.Text) < 4 Then
                Me.txtNombreEstadoIngreso.Text = EntidadC_Class.readIndex(CInt(Me.txtIDEstadoIngreso.Text), EntidadC_Class.Entidad.EstadoIngreso)
            Else
                Me.txtNombreEstadoIngreso.Text = "Recibido Parcial y Recibidos"
            End If
        Else
            Me.txtNombreEstadoIngreso.Text = "Todos los estados"
        End If
        If Me.txtIDOrigen.Text <> Nothing Then
            Me.txtNombreOrigen.Text = Origen_Class.readIndex(Me.txtIDOrigen.Text.Trim)
        End If
        If Me.txtIDDestino.Text <> Nothing Then
            Me.txtNombreDestino.Text = Destino_Class.readIndex(Me.txtIDDestino.Text.Trim)
        End If
    End Sub
#Region "Permisos"
    ''' <summary>
    ''' Runs on every request, postbacks included. On postback it first calls EliminaCookie, then
    ''' checks the user name and session role against the fixed arguments 1, 4 and 46.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class
        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Me.Page)
        End If
        If Not oSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 4, 46) Then
            ' Response.Redirect with only a URL ends the current response, so a user without
            ' access never reaches the grid code.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oSeguridad = Nothing
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            ' lblUsuario and txtNombreReporte must be set before Inicializa and refreshGrid,
            ' because both read per-user settings keyed by them.
            Me.lblUsuario.Text = User.Identity.Name
            Me.txtNombreReporte.Text = Me.Page.Request.Url.AbsolutePath.ToString

            Inicializa()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' The sort expression comes from the clicked column; see the overload's mapping for how it
        ' reaches the query.
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Changing the page rebinds with the last column sort, not the default sort by document ID.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding. If it is past the new page count, the catch
        ' in refreshGrid falls back to page 0.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The grid raises this once for the header, once per data row and once for the footer. The
    ''' totals boxes are zeroed at the header so they only hold the rows of this bind.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                DGDatosColumnas()
                Me.txtTotalCantidadImportada.Text = 0
                Me.txtTotalCantidadPedida.Text = 0
                Me.txtTotalCantidadRecibida.Text = 0
                Me.txtTotalCantidadAduana.Text = 0
                Me.txtTotalPeso.Text = 0
                Me.txtTotalVolumen.Text = 0

            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                ' Items.Count is the number of rows bound on the current page, not the whole
                ' result.
                e.Item.Cells(1).Text = "Registros: " & DGDatos.Items.Count.ToString
                ' The "Total: " caption is written only when at least one of the quantity columns
                ' 12 to 17 is visible.
                If e.Item.Cells(12).Visible Or e.Item.Cells(13).Visible Or e.Item.Cells(14).Visible Or e.Item.Cells(15).Visible Or e.Item.Cells(16).Visible Or e.Item.Cells(17).Visible Then
                    e.Item.Cells(4).Text = "Total: "
                End If
                e.Item.Cells(12).Text = Math.Round(CDbl(Me.txtTotalCantidadImportada.Text), nDECIMALES)
                e.Item.Cells(13).Text = Math.Round(CDbl(Me.txtTotalCantidadPedida.Text), nDECIMALES)
                e.Item.Cells(14).Text = Math.Round(CDbl(Me.txtTotalCantidadRecibida.Text), nDECIMALES)
                e.Item.Cells(15).Text = Math.Round(CDbl(Me.txtTotalCantidadAduana.Text), nDECIMALES)
                e.Item.Cells(16).Text = Math.Round(CDbl(Me.txtTotalPeso.Text), nDECIMALES)
                e.Item.Cells(17).Text = Math.Round(CDbl(Me.txtTotalVolumen.Text), nDECIMALES)

        End Select
    End Sub

    ''' <summary>
    ''' The new AllowPaging value takes effect in the rebind that follows. That rebind also saves
    ''' the choice, but only if rows come back.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not Me.chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub

    ''' <summary>
    ''' Switches between the query with and without Anden and, through VistaGrid, shows or hides
    ''' column 10.
    ''' </summary>
    Private Sub chkAnden_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAnden.CheckedChanged
        refreshGrid()
    End Sub

#Region "Variables para la consulta de docuemntos de Ingreso"
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        ' The search is saved for the user first, and the grid is rebound only when saving reports
        ' success. refreshGrid then reads the search from the drop-down and text box.
        If Common_Class.EscribeBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda.SelectedValue, Me.txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

#End Region

End Class
