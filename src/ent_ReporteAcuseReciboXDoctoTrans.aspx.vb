' Shows the receipt acknowledgement lines of one document, chosen by the IDDocumento query value,
' in a grid with per-column totals. Page_Load checks permissions on every request. On the first
' load only, Inicializa fills the header boxes from the document, finds its reception ID, then
' queries and binds the grid. Before binding, the user's saved column layout is applied to the
' grid. During binding, hidden text boxes hold six running totals: the header row zeroes them,
' each data row adds to them, and the footer prints them.
Imports itextsharp.text
Imports itextsharp.text.pdf
Imports System.Web.UI.WebControls

Public Class ent_ReporteAcuseReciboXDoctoTrans
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Loads the column layout saved for this user and report, keyed by txtNombreReporte, which
    ''' Page_Load sets to the page path. Saved rows each set one grid column's visibility, and only
    ''' the value "SI" makes it visible. With no saved rows, every column index and header text is
    ''' passed to ConcatenaCadena with a comma separator, into txtPosiciones and txtNombreColumnas.
    ''' </summary>
    Private Sub VistaReporte()
        Dim objReportes As New VistaReporte_Class
        Dim dtsReportes As DataSet
        Dim dtrReportes As DataTable
        Dim nCont As Integer
        Dim vObj As DataRow
        nCont = 0

        objReportes.IDUsuario = User.Identity.Name.Trim
        objReportes.NombreReporte = txtNombreReporte.Text.Trim

        dtsReportes = objReportes.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)

        If Not objReportes.Err Then
            dtrReportes = dtsReportes.Tables(0)
            If dtrReportes.Rows.Count > 0 Then
                For Each vObj In dtrReportes.Rows
                    ' Rows are read through nCont, which advances once per pass, so it always
                    ' points at the same row as vObj. Posicion is used directly as a grid column
                    ' index.
                    objReportes.Posicion = dtrReportes.Rows(nCont).Item("Posicion")
                    objReportes.Visible = dtrReportes.Rows(nCont).Item("Visible")
                    If objReportes.Visible = "SI" Then
                        DGDatos.Columns(objReportes.Posicion).Visible = True
                    Else
                        DGDatos.Columns(objReportes.Posicion).Visible = False
                    End If
                    nCont = nCont + 1
                Next
            Else
                ' Walks indices 0 through Columns.Count - 1, so a grid with 3 columns passes 0, 1
                ' and 2.
                While (nCont <= DGDatos.Columns.Count - 1)
                    txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, nCont, ",")
                    txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(nCont).HeaderText.Trim, ",")
                    nCont = nCont + 1
                End While
            End If
        Else
            ' On a query error the columns keep the visibility set in the page markup.
            Common_Class.DisplayError(Me, objReportes.ErrorStr, False)
        End If

        'Libera recursos
        objReportes = Nothing

        ' The DataSet and DataTable are disposed only if they were assigned, because an error or
        ' an empty result can leave them unset.
        If Not dtsReportes Is Nothing Then
            dtsReportes.Dispose()
            dtsReportes = Nothing
        End If

        If Not dtrReportes Is Nothing Then
            dtrReportes.Dispose()
            dtrReportes = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Queries the acknowledgement rows for the document in the query string and binds them to
    ''' DGDatos. The configuration button is enabled and the saved layout applied only after the
    ''' query succeeds.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objDocumentos As New DocumentoIngreso_Class
        Dim dtsDatos As DataSet

        ' The page needs an IDDocumento query parameter; the same value is read again in
        ' IniciaCamposGrid.
        objDocumentos.IDDocumentoIngreso = Page.Request.QueryString.Get("IDDocumento").Trim()

        dtsDatos = objDocumentos.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaAcuseReciboTrans)

        If objDocumentos.Err Then
            Common_Class.DisplayError(Me, objDocumentos.ErrorStr, False)
        Else
            cmdConfiguracion.Disabled = False
            ' This runs before DataBind, so the saved visibility is already set on the columns
            ' when the footer is bound.
            VistaReporte()
            DGDatos.DataSource = dtsDatos
            DGDatos.DataBind()
        End If

        ' The timestamp is refreshed whether or not the query failed.
        lblTimeStamp.Text = Now.ToString

        'Libera recursos
        objDocumentos = Nothing

        If Not dtsDatos Is Nothing Then
            dtsDatos.Dispose()
            dtsDatos = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Adds the numeric cells 10 through 15 of one data row to the running totals kept as text in
    ''' the total boxes. A DataGrid renders an empty bound value as "&amp;nbsp;", so those cells are
    ''' skipped rather than passed to CDbl. Both the stored total and the cell value are rounded to
    ''' nDECIMALES before adding. For example, with nDECIMALES = 2, a total of "1.5" plus a cell of
    ''' "2.346" becomes 1.5 + 2.35 = 3.85.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As DataGridItemEventArgs)
        'Cantidad importada
        If e.Item.Cells(10).Text <> "&nbsp;" Then
            txtTotalCantidadImportada.Text = System.Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES) + System.Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)
        End If

        'Cantidad pedida
        If e.Item.Cells(11).Text <> "&nbsp;" Then
            txtTotalCantidadPedida.Text = System.Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES) + System.Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)
        End If

        'Cantidad recibida
        If e.Item.Cells(12).Text <> "&nbsp;" Then
            txtTotalCantidadRecibida.Text = System.Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES) + System.Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES)
        End If

        'Cantidad aduana
        If e.Item.Cells(13).Text <> "&nbsp;" Then
            txtTotalCantidadAduana.Text = System.Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES) + System.Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES)
        End If

        'Peso
        If e.Item.Cells(14).Text <> "&nbsp;" Then
            txtTotalPeso.Text = System.Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES) + System.Math.Round(CDbl(e.Item.Cells(14).Text), nDECIMALES)
        End If

        'Volumen
        If e.Item.Cells(15).Text <> "&nbsp;" Then
            txtTotalVolumen.Text = System.Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES) + System.Math.Round(CDbl(e.Item.Cells(15).Text), nDECIMALES)
        End If

    End Sub

    ''' <summary>
    ''' Looks up the reception in the history tables, as the fallback used by RecepcionDoctoIngreso.
    ''' It counts first and only selects when the count is above zero, so with no history
    ''' txtIDRecepcion keeps its previous text.
    ''' </summary>
    Private Sub HistRecepcionDoctoIngreso()
        Dim objHistRecepcionDoctoIngreso As New HistRecepcionDoctoIngreso_Class
        Dim nRegistros As Double

        'Recupera los valores de los filtros y los asigna a variables locales
        objHistRecepcionDoctoIngreso.IDDocumentoIngreso = txtIDDocumento.Text.Trim

        'Obtiene el total de registros
        nRegistros = objHistRecepcionDoctoIngreso.CuentaPorCondicion(HistRecepcionDoctoIngreso_Class.OpcionCuenta.CuentaPorDoctoIngreso)

        If objHistRecepcionDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, objHistRecepcionDoctoIngreso.ErrorStr, False)
        ElseIf nRegistros > 0 Then
            objHistRecepcionDoctoIngreso.SeleccionaProceso(HistRecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
            If objHistRecepcionDoctoIngreso.Err Then
                Common_Class.DisplayError(Me, objHistRecepcionDoctoIngreso.ErrorStr, False)
            Else
                txtIDRecepcion.Text = objHistRecepcionDoctoIngreso.IDRecepcionTransporte
            End If
        End If

        'Libera los objetos
        objHistRecepcionDoctoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Looks up the reception ID among current receptions for the document. History is searched
    ''' only when the count succeeds and returns zero; a count error is shown instead and does not
    ''' fall back.
    ''' </summary>
    Private Sub RecepcionDoctoIngreso()
        Dim objRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim nRegistros As Double

        'Recupera los valores de los filtros y los asigna a variables locales
        objRecepcionDoctoIngreso.IDDocumentoIngreso = txtIDDocumento.Text.Trim

        'Obtiene el total de registros
        nRegistros = objRecepcionDoctoIngreso.CuentaPorCondicion(RecepcionDoctoIngreso_Class.OpcionCuenta.CuentaPorDoctoIngreso)

        If objRecepcionDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, objRecepcionDoctoIngreso.ErrorStr, False)
        ElseIf nRegistros > 0 Then
            objRecepcionDoctoIngreso.SeleccionaProceso(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
            If objRecepcionDoctoIngreso.Err Then
                Common_Class.DisplayError(Me, objRecepcionDoctoIngreso.ErrorStr, False)
            Else
                txtIDRecepcion.Text = objRecepcionDoctoIngreso.IDRecepcionTransporte
            End If
        Else
            HistRecepcionDoctoIngreso()
        End If

        'Libera los objetos
        objRecepcionDoctoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Loads the document by key and copies its warehouse, company, reference, origin and
    ''' destination into the header boxes. Origin and destination names are resolved from their IDs
    ''' through readIndex.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim objDocumentos As New DocumentoIngreso_Class

        'Establece las condiciones necesarias para filtrar
        objDocumentos.IDDocumentoIngreso = Page.Request.QueryString.Get("IDDocumento").Trim()

        'Establece el proceso a invocar y obtiene los datos
        objDocumentos.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If objDocumentos.Err Then
            Common_Class.DisplayError(Me, objDocumentos.ErrorStr, False)
        Else
            txtIDBodega.Text = objDocumentos.IDBodega
            txtNombreBodega.Text = objDocumentos.NombreBodega
            txtCompaniaID.Text = objDocumentos.IDCompania
            txtCompaniaDesc.Text = objDocumentos.NombreCompania
            txtIDDocumento.Text = objDocumentos.IDDocumentoIngreso
            txtDocumentoReferencia.Text = objDocumentos.DocumentoReferencia
            txtIDOrigen.Text = objDocumentos.IDOrigen
            txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim())
            txtIDDestino.Text = objDocumentos.IDDestino
            txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim())
            ' Runs last because the reception lookup reads txtIDDocumento, which is set just
            ' above.
            RecepcionDoctoIngreso()
        End If

        'Libera los objetos
        objDocumentos = Nothing

    End Sub

    ''' <summary>
    ''' The header must be filled before the grid is bound.
    ''' </summary>
    Private Sub Inicializa()
        IniciaCamposGrid()
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Checks the signed-in user and the session role against fixed numeric arguments through
    ''' Seguridad_Class. Users who fail the check are redirected to the invalid-access page. On
    ''' postbacks the security cookie is removed first.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Page)
        End If

        If Not objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 35, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        'Libera los objetos
        objSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' The page is built only on the first request. Postbacks rely on the grid and text boxes
    ''' already kept in view state, so a postback does not query again.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then 'Si la forma se carga por primera vez
            lblUsuario.Text = User.Identity.Name
            ' The URL path is the report name used by VistaReporte, so it must be set before
            ' Inicializa runs.
            txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString
            Inicializa()
        End If

    End Sub

    ''' <summary>
    ''' Keeps the running totals in order during binding: the header resets them, so each bind
    ''' starts from zero. Items and alternating items both add their values. The footer, bound after
    ''' all data rows, prints the totals and the row count.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidadImportada.Text = 0
                txtTotalCantidadPedida.Text = 0
                txtTotalCantidadRecibida.Text = 0
                txtTotalCantidadAduana.Text = 0
                txtTotalPeso.Text = 0
                txtTotalVolumen.Text = 0
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                ' At footer time DGDatos.Items already holds every data row, so its Count is the
                ' number of records bound.
                e.Item.Cells(2).Text = "Registros: " & DGDatos.Items.Count.ToString

                ' The "Total:" label appears only when at least one of the six total columns is
                ' visible.
                If _
                    DGDatos.Columns(10).Visible = True Or _
                    DGDatos.Columns(11).Visible = True Or _
                    DGDatos.Columns(12).Visible = True Or _
                    DGDatos.Columns(13).Visible = True Or _
                    DGDatos.Columns(14).Visible = True Or _
                    DGDatos.Columns(15).Visible = True _
                Then
                    e.Item.Cells(7).Text = "Total: "
                End If

                'Cantidad importada
                e.Item.Cells(10).Text = System.Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES)
                'Cantidad pedida
                e.Item.Cells(11).Text = System.Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES)
                'Cantidad recibida
                e.Item.Cells(12).Text = System.Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES)
                'Cantidad aduana
                e.Item.Cells(13).Text = System.Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES)
                'Peso
                e.Item.Cells(14).Text = System.Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES)
                'Volumen
                e.Item.Cells(15).Text = System.Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES)
        End Select
    End Sub

End Class
