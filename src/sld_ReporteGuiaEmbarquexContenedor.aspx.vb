' Builds a read-only report of the containers loaded for one shipment detail, along with its
' warehouse, dock, vehicle and note fields. Page_Load checks permissions on every request; only
' the first request reads the shipment and detail IDs from the query string and calls
' IniciaCamposGrid. IniciaCamposGrid picks where the header fields come from, then hands off to
' OcultaMuestraCampos and refreshGrid. refreshGrid binds DGDatos from the current or the
' historical container source, depending on the shipment state stored in txtIDEstadoEmbarque.
' During binding, txtTotalCantidad carries the running quantity total from the header row to the
' footer.
Imports System.Drawing.Printing
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class sld_ReporteGuiaEmbarquexContenedor
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shipment state IDs as stored in txtIDEstadoEmbarque. Only state 6 reads current records; 7
    ''' and every other value are read from history.
    ''' </summary>
    Private Enum EstadoEmbarque As Integer
        SurtidoCargandoListoCierre = 6
        Cerrado = 7
    End Enum
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        '
        InitializeComponent()
    End Sub
#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    'No la elimine ni la mueva.
    Private designerPlaceholderDeclaration As System.Object
#End Region
    ''' <summary>
    ''' Applies the user's saved column layout, keyed by the user name and the report path that
    ''' Page_Load puts in txtNombreReporte. Each saved row gives a column index and a flag: "SI"
    ''' shows that column and any other value hides it. With no saved rows, each column index and
    ''' header is passed to ConcatenaCadena with a comma separator, building txtPosiciones and
    ''' txtNombreColumnas.
    ''' </summary>
    Private Sub VistaReporte()
        Dim objVistaReporte As New VistaReporte_Class
        Dim objDataSet As DataSet
        Dim objTabla As DataTable
        Dim iRow As Integer = 0

        objVistaReporte.IDUsuario = User.Identity.Name.Trim
        objVistaReporte.NombreReporte = txtNombreReporte.Text.Trim

        objDataSet = objVistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If Not objVistaReporte.Err Then
            objTabla = objDataSet.Tables(0)
            If objTabla.Rows.Count > 0 Then

                ' objRow is not read. iRow is read instead, and it advances once per pass, so it
                ' always points at the same row.
                For Each objRow As DataRow In objTabla.Rows
                    objVistaReporte.Posicion = objTabla.Rows(iRow).Item("Posicion")
                    objVistaReporte.Visible = objTabla.Rows(iRow).Item("Visible")
                    If objVistaReporte.Visible = "SI" Then
                        ' Posicion is used as an index into DGDatos.Columns, so a saved position
                        ' outside the grid's column range throws here.
                        DGDatos.Columns(objVistaReporte.Posicion).Visible = True
                    Else
                        DGDatos.Columns(objVistaReporte.Posicion).Visible = False
                    End If
                    iRow = iRow + 1
                Next

            Else

                For iRow = 0 To DGDatos.Columns.Count - 1
                    txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, iRow, ",")
                    txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(iRow).HeaderText.Trim, ",")
                Next

            End If
        Else
            Common_Class.DisplayError(Me, objVistaReporte.ErrorStr, False)
        End If

        objVistaReporte = Nothing
        If Not objDataSet Is Nothing Then
            objDataSet.Dispose()
            objDataSet = Nothing
        End If

        If Not objTabla Is Nothing Then
            objTabla.Dispose()
            objTabla = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Reads the shipment detail's containers from the historical source, ordered by IDConjunto
    ''' ascending, and binds them to DGDatos. Vigente repeats these steps against the current
    ''' source, so a change to one usually needs the same change in the other.
    ''' </summary>
    Private Sub Historico()
        Dim objConsulta As New HistTransConjunto_Class
        Dim ds As DataSet

        objConsulta.CampoOrdena = "IDConjunto"
        objConsulta.TipoOrdena = "ASC"
        objConsulta.IDEmbarque = txtIDEmbarque.Text.Trim
        objConsulta.IDDetalleEmbarque = txtIDDetalleEmbarque.Text

        ds = objConsulta.Selecciona(HistTransConjunto_Class.OpcionConsulta.ContenedoresPorEmbarque)

        If objConsulta.Err Then
            Common_Class.DisplayError(Me, objConsulta.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' If a bind fails, it is retried from page 0. This covers the case where a stored page
            ' index is beyond the new data's page count.
            Try
                cmdConfiguracion.Disabled = False
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' The saved column layout is applied only when rows were bound. An empty result is
                ' rebound to Nothing, which clears the grid.
                If DGDatos.Items.Count > 0 Then
                    VistaReporte()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        objConsulta = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same flow as Historico, but reads from the current container source. refreshGrid uses it
    ''' only while the shipment is in state 6.
    ''' </summary>
    Private Sub Vigente()
        Dim objConsulta As New TransConjunto_Class
        Dim ds As DataSet

        objConsulta.CampoOrdena = "IDConjunto"
        objConsulta.TipoOrdena = "ASC"
        objConsulta.IDEmbarque = txtIDEmbarque.Text.Trim
        objConsulta.IDDetalleEmbarque = txtIDDetalleEmbarque.Text

        ds = objConsulta.Selecciona(TransConjunto_Class.OpcionConsulta.ContenedoresPorEmbarque)

        If objConsulta.Err Then
            Common_Class.DisplayError(Me, objConsulta.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                cmdConfiguracion.Disabled = False
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                If DGDatos.Items.Count > 0 Then
                    VistaReporte()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        objConsulta = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' CInt throws on empty or non-numeric text, so IniciaCamposGrid must fill txtIDEstadoEmbarque
    ''' before this runs. For example, 6 binds current records, and 7 binds history.
    ''' </summary>
    Private Sub refreshGrid()
        Select Case CInt(txtIDEstadoEmbarque.Text)
            Case EstadoEmbarque.SurtidoCargandoListoCierre
                Vigente()
            Case Else
                Historico()
        End Select
    End Sub
    Private Sub CeldaGrid(ByVal e As DataGridItemEventArgs)
        ' The DataGrid renders an empty or null cell as "&nbsp;", so those rows add nothing. Cell
        ' 8 is the quantity column that is totalled.
        If e.Item.Cells(8).Text <> "&nbsp;" Then
            ' Both the running total and the cell value are rounded to nDECIMALES before they are
            ' added. The sum is stored back as text and parsed again for the next row.
            txtTotalCantidad.Text = Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(8).Text), nDECIMALES)
        End If
    End Sub
    ''' <summary>
    ''' Shows each optional field and its label only when the field has text. VB treats an empty
    ''' string as equal to Nothing in these comparisons, so empty fields are hidden too, while
    ''' whitespace-only text is shown.
    ''' </summary>
    Private Sub OcultaMuestraCampos()
        If txtNombreOperador.Text <> Nothing Then
            lblNombreOperador.Visible = True
            txtNombreOperador.Visible = True
        Else
            lblNombreOperador.Visible = False
            txtNombreOperador.Visible = False
        End If
        If txtPlacaTractor.Text <> Nothing Then
            lblPlacaTractor.Visible = True
            txtPlacaTractor.Visible = True
        Else
            lblPlacaTractor.Visible = False
            txtPlacaTractor.Visible = False
        End If
        If txtPlacaRemolque1.Text <> Nothing Then
            lblPlacaRemolque1.Visible = True
            txtPlacaRemolque1.Visible = True
        Else
            lblPlacaRemolque1.Visible = False
            txtPlacaRemolque1.Visible = False
        End If
        If txtPlacaRemolque2.Text <> Nothing Then
            lblPlacaRemolque2.Visible = True
            txtPlacaRemolque2.Visible = True
        Else
            lblPlacaRemolque2.Visible = False
            txtPlacaRemolque2.Visible = False
        End If
        If txtNoEcoTractor.Text <> Nothing Then
            lblNoEcoTractor.Visible = True
            txtNoEcoTractor.Visible = True
        Else
            lblNoEcoTractor.Visible = False
            txtNoEcoTractor.Visible = False
        End If
        If txtNoEcoRemolque1.Text <> Nothing Then
            lblNoEcoRemolque1.Visible = True
            txtNoEcoRemolque1.Visible = True
        Else
            lblNoEcoRemolque1.Visible = False
            txtNoEcoRemolque1.Visible = False
        End If
        If txtNoEcoRemolque2.Text <> Nothing Then
            lblNoEcoRemolque2.Visible = True
            txtNoEcoRemolque2.Visible = True
        Else
            lblNoEcoRemolque2.Visible = False
            txtNoEcoRemolque2.Visible = False
        End If
        If txtObservacion.Text <> Nothing Then
            lblObservacion.Visible = True
            txtObservacion.Visible = True
        Else
            lblObservacion.Visible = False
            txtObservacion.Visible = False
        End If
        If txtNota1.Text <> Nothing Then
            lblNota1.Visible = True
            txtNota1.Visible = True
        Else
            lblNota1.Visible = False
            txtNota1.Visible = False
        End If
        If txtNota2.Text <> Nothing Then
            lblNota2.Visible = True
            txtNota2.Visible = True
        Else
            lblNota2.Visible = False
            txtNota2.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Fallback used when the detail has neither a transport reception nor an observation.
    ''' Observation and notes come from the shipment header. txtPlacaTractor keeps the plates
    ''' already copied from the detail.
    ''' </summary>
    Private Sub Embarque()
        Dim objEmbarque As New Embarque_Class

        objEmbarque.IDEmbarque = txtIDEmbarque.Text.Trim
        objEmbarque.SeleccionaProceso()

        If objEmbarque.Err Then
            Common_Class.DisplayError(Me, objEmbarque.ErrorStr, False)
        Else
            txtObservacion.Text = objEmbarque.Observacion
            txtNota1.Text = objEmbarque.Nota1
            txtNota2.Text = objEmbarque.Nota2

            OcultaMuestraCampos()
            refreshGrid()
        End If

        objEmbarque = Nothing
    End Sub
    ''' <summary>
    ''' Loads the transport reception by key and overwrites the warehouse, dock and reception values
    ''' that IniciaCamposGrid just set from the detail. It also fills the vehicle plates, economic
    ''' numbers and notes. If the lookup fails, the grid is not bound.
    ''' </summary>
    Private Sub RecepcionTransporte(ByVal sIDRecepcionTransporte As String)
        Dim objRecepcionTransporte As New RecepcionTransporte_Class

        objRecepcionTransporte.IDRecepcionTransporte = sIDRecepcionTransporte
        objRecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If objRecepcionTransporte.Err Then
            Common_Class.DisplayError(Me, objRecepcionTransporte.ErrorStr, False)
        Else
            txtIDBodega.Text = objRecepcionTransporte.IDBodega
            txtNombreBodega.Text = objRecepcionTransporte.NombreBodega
            ' Company ID and description come from the session, not from the reception record.
            txtCompaniaID.Text = Session("Cia")
            txtCompaniaDesc.Text = Session("CiaDesc")
            txtIDAnden.Text = objRecepcionTransporte.IDAnden
            txtNombreAnden.Text = objRecepcionTransporte.NombreAnden
            txtIDRecepcion.Text = objRecepcionTransporte.IDRecepcionTransporte

            txtPlacaTractor.Text = objRecepcionTransporte.PlacaTractor
            txtPlacaRemolque1.Text = objRecepcionTransporte.PlacaRemolque1
            txtPlacaRemolque2.Text = objRecepcionTransporte.PlacaRemolque2
            txtNoEcoTractor.Text = objRecepcionTransporte.NoEcoTractor
            txtNoEcoRemolque1.Text = objRecepcionTransporte.NoEcoRemolque1
            txtNoEcoRemolque2.Text = objRecepcionTransporte.NoEcoRemolque2
            txtObservacion.Text = objRecepcionTransporte.Observacion
            txtNota1.Text = objRecepcionTransporte.Nota1
            txtNota2.Text = objRecepcionTransporte.Nota2

            OcultaMuestraCampos()
            refreshGrid()
        End If

        objRecepcionTransporte = Nothing

    End Sub
    ''' <summary>
    ''' Loads the shipment detail and stores its state, which refreshGrid needs. It then picks one
    ''' source for the header fields: a transport reception, the detail itself, or the shipment
    ''' header. Each successful path ends with exactly one grid refresh.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim objDetalleEmbarque As New DetalleEmbarque_Class

        objDetalleEmbarque.IDEmbarque = txtIDEmbarque.Text.Trim()
        objDetalleEmbarque.IDDetalleEmbarque = txtIDDetalleEmbarque.Text

        objDetalleEmbarque.SeleccionaProceso()

        If objDetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, objDetalleEmbarque.ErrorStr, False)
        Else
            txtIDBodega.Text = objDetalleEmbarque.IDBodega
            txtNombreBodega.Text = objDetalleEmbarque.NombreBodega
            txtIDEstadoEmbarque.Text = objDetalleEmbarque.IDEstadoEmbarque
            txtCompaniaID.Text = Session("Cia")
            txtCompaniaDesc.Text = Session("CiaDesc")
            txtIDAnden.Text = objDetalleEmbarque.IDAnden
            txtNombreAnden.Text = objDetalleEmbarque.NombreAnden
            txtIDRecepcion.Text = objDetalleEmbarque.IDRecepcionTransporte

            ' A reception ID of "0" or empty means no reception. For example, "0" falls through to
            ' the detail's own plates and observation.
            If txtIDRecepcion.Text <> Nothing And txtIDRecepcion.Text <> "0" Then
                RecepcionTransporte(txtIDRecepcion.Text.Trim)
            Else
                txtPlacaTractor.Text = objDetalleEmbarque.Placas
                txtObservacion.Text = objDetalleEmbarque.Observacion

                ' The detail's notes are used only when it has an observation. Otherwise Embarque
                ' reloads observation and notes from the shipment header.
                If txtObservacion.Text <> Nothing Then
                    txtNota1.Text = objDetalleEmbarque.Nota1
                    txtNota2.Text = objDetalleEmbarque.Nota2

                    OcultaMuestraCampos()
                    refreshGrid()
                Else
                    Embarque()
                End If

            End If

        End If

        objDetalleEmbarque = Nothing

    End Sub
    ''' <summary>
    ''' Takes both IDs from the query string and stores them in text boxes, which the loaders read
    ''' from later.
    ''' </summary>
    Private Sub inicializa()
        txtIDEmbarque.Text = Request.QueryString.Get("IDEmbarque")
        txtIDDetalleEmbarque.Text = Request.QueryString.Get("IDDetalleEmbarque")

        IniciaCamposGrid()

    End Sub
    ''' <summary>
    ''' Runs on every request. On a postback, EliminaCookie is called first, and then the user's
    ''' role is checked against fixed arguments. Response.Redirect with a single argument ends the
    ''' current response, so a refused user never reaches the page's loading code.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        If IsPostBack Then
            objSeguridad.EliminaCookie(Page)
        End If
        '* Revisa si el usuario tiene Acceso
        If Not objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 19, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        objSeguridad = Nothing
    End Sub
    ''' <summary>
    ''' The report name is the request path, which VistaReporte uses as the key for saved layouts.
    ''' Data is loaded only on the first request, so postbacks do not rebind the grid here.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()

        If Not IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            txtNombreReporte.Text = Request.Url.AbsolutePath.ToString
            inicializa()
        End If
    End Sub
    ''' <summary>
    ''' The DataGrid raises this event for the header before any data rows and for the footer after
    ''' them. So the header resets the total, each row adds to it, and the footer prints it.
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
                e.Item.Cells(0).Text = "Registros: "
                ' When the footer is bound, Items holds only the data rows of the current page, so
                ' this count is per page.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
                ' The "Total:" label is written only when the quantity column is visible. The
                ' total itself is written to cell 8 either way.
                If e.Item.Cells(8).Visible Then e.Item.Cells(2).Text = "Total:"
                e.Item.Cells(8).Text = Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES)
        End Select

    End Sub

End Class
