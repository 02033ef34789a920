' An ASP.NET page that lists DocumentoIngreso records for one bodega and cancels the ones the user
' ticks. Page_Load checks permissions on every request. On first load, Inicializa reads the
' company from the session and the bodega, dates and option from the query string, then calls
' AplicaFiltro. AplicaFiltro validates both date ranges, and one of the two refreshGrid overloads
' runs the query chosen by rblOpcion and binds DGDatos; the sort column and direction are kept in
' ViewState and lblSort, so later refreshes reuse them. cmdAceptar cancels the checked rows inside
' one shared database transaction, sends each one to the interface with retries, and rebinds the
' grid.
Imports System.Web.UI.WebControls
Imports Drarodex.Library.Comunes.Library.General_Module
Imports Drarodex.Library.Comunes.Library
Imports Drarodex.Library.Comunes.Library.Seguridad_Class.OpcionesCatalogos
Imports Drarodex.Library.Comunes.Library.Seguridad_Class.OpcionesMenu
Imports Drarodex.Library.Comunes.Library.DocumentoIngreso_Class
Imports Drarodex.Library.Comunes.Library.CancelaDocumentoIngreso_class
Imports Drarodex.Library.Comunes.Library.Interfaz_Class

Public Class doc_CancelaDoctosEntrada
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método.
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " DataGrid Traslados de Doctos inventario "
    ''' <summary>
    ''' Values match rblOpcion.SelectedValue and the "Opcion" query string. Value 1 asks for both
    ''' pending states at once, while 2 and 3 each map to one EstadoIngreso value.
    ''' </summary>
    Private Enum Opcion As Integer
        PorRecibirRecibidoParcial = 1
        PorRecibir = 2
        RecibidoParcial = 3
    End Enum

    ''' <summary>
    ''' Numeric IDEstadoIngreso values passed to the SeleccionaEstadoIngreso query. No branch in
    ''' this page selects Recibido.
    ''' </summary>
    Private Enum EstadoIngreso As Integer
        PorRecibir = 1
        RecibidoParcial = 2
        Recibido = 3
    End Enum
    ''' <summary>
    ''' Rebinds with the sort stored in ViewState, or with IDDocumentoIngreso ascending when nothing
    ''' is stored yet. Paging, the paging checkbox and AplicaFiltro without a column all use this
    ''' overload.
    ''' </summary>
    Private Sub refreshGrid()

        Dim DataSet As DataSet
        Dim DocumentoIngreso As New DocumentoIngreso_Class

        'Asignacion de propiedades al Objeto DocumentoIngreso.
        DocumentoIngreso.CampoOrdena = "IDDocumentoIngreso"
        ' Seeding lblSort with the default column means a first header click on IDDocumentoIngreso
        ' sorts it descending, because the grid already shows it ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = DocumentoIngreso.CampoOrdena
        DocumentoIngreso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            DocumentoIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            DocumentoIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        'Asignacion de propiedades al Objeto DocumentoIngreso.
        DocumentoIngreso.IDBodega = CLng(txtIDBodega.Text)
        DocumentoIngreso.IDCompania = CLng(txtIDCompania.Text)

        'Decide que store procedure utilizar depediendo de la opcion
        'seleccionada por el usurio
        If txtFechaInicial.Text <> Nothing Then DocumentoIngreso.FechaInicial = ConvierteFecha(txtFechaInicial.Text.Trim)
        If txtFechaFinal.Text <> Nothing Then DocumentoIngreso.FechaFinal = ConvierteFecha(txtFechaFinal.Text.Trim)

        If txtFechaInicio.Text <> Nothing Then DocumentoIngreso.FechaInicio = ConvierteFecha(txtFechaInicio.Text.Trim)
        If txtFechaFin.Text <> Nothing Then DocumentoIngreso.FechaFin = ConvierteFecha(txtFechaFin.Text.Trim)

        ' SelectedValue is converted to Integer. A value outside 1 to 3 matches no Case and leaves
        ' DataSet as Nothing.
        Dim condicion As Integer = rblOpcion.SelectedValue
        Select Case condicion
            Case Opcion.PorRecibirRecibidoParcial
                DataSet = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientes)
            Case Opcion.PorRecibir
                'Se utiliza IDEstadoIngreso cuando IDOpcionConsulta = 2
                DocumentoIngreso.IDEstadoIngreso = EstadoIngreso.PorRecibir
                DataSet = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaEstadoIngreso)
            Case Opcion.RecibidoParcial
                'Se utiliza IDEstadoIngreso cuando IDOpcionConsulta = 2
                DocumentoIngreso.IDEstadoIngreso = EstadoIngreso.RecibidoParcial
                DataSet = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaEstadoIngreso)
        End Select

        ' Err is read only after Selecciona, so a failed query shows its message and leaves the
        ' grid as it was.
        If DocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, DocumentoIngreso.ErrorStr, False)
        Else
            DGDatos.DataSource = DataSet
            ' A DataGrid throws when CurrentPageIndex lies past the last page of the new data, for
            ' example page 4 kept after a filter leaves two pages. The catch returns to page 0 and
            ' binds again. A second failure is not caught.
            Try
                rblOpcion.Enabled = True
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        ' The DataSet is released after binding, and nothing binds from it again in this request.
        If Not DataSet Is Nothing Then
            DataSet.Dispose()
            DataSet = Nothing
        End If
        DocumentoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Handles a header click. It maps the sort expression to the column sent to the query, flips
    ''' the direction on a repeated click, and stores both in ViewState so that refreshGrid() keeps
    ''' the order afterwards.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim DataSet As DataSet
        Dim DocumentoIngreso As New DocumentoIngreso_Class

        ' These four expressions are sent with a "DI." prefix, and any other expression is passed
        ' through unchanged.
        Select Case _CampoOrdena
            Case "IDBodega"
                DocumentoIngreso.CampoOrdena = "DI.IDBodega"
            Case "IDTipoIngreso"
                DocumentoIngreso.CampoOrdena = "DI.IDTipoIngreso"
            Case "IDEstadoIngreso"
                DocumentoIngreso.CampoOrdena = "DI.IDEstadoIngreso"
            Case "IDOrigen"
                DocumentoIngreso.CampoOrdena = "DI.IDOrigen"
            Case Else
                DocumentoIngreso.CampoOrdena = _CampoOrdena
        End Select

        'Si se hace clic en la cabecera por segunda vez
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            DocumentoIngreso.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            DocumentoIngreso.TipoOrdena = "ASC"
        End If
        ' The prefixed column is what gets stored, so later refreshGrid() calls send it as is.
        ViewState("CampoOrdena") = DocumentoIngreso.CampoOrdena
        ViewState("TipoOrdena") = DocumentoIngreso.TipoOrdena

        'Asignacion de propiedades al Objeto DocumentoIngreso.
        DocumentoIngreso.IDBodega = CLng(txtIDBodega.Text)
        DocumentoIngreso.IDCompania = CLng(txtIDCompania.Text)


        'Decide que store procedure utilizar depediendo de la opcion
        'seleccionada por el usurio
        If txtFechaInicial.Text <> Nothing Then DocumentoIngreso.FechaInicial = ConvierteFecha(txtFechaInicial.Text.Trim)
        If txtFechaFinal.Text <> Nothing Then DocumentoIngreso.FechaFinal = ConvierteFecha(txtFechaFinal.Text.Trim)

        If txtFechaInicio.Text <> Nothing Then DocumentoIngreso.FechaInicio = ConvierteFecha(txtFechaInicio.Text.Trim)
        If txtFechaFin.Text <> Nothing Then DocumentoIngreso.FechaFin = ConvierteFecha(txtFechaFin.Text.Trim)

        Dim condicion As Integer = rblOpcion.SelectedValue
        Select Case condicion
            Case Opcion.PorRecibirRecibidoParcial
                DataSet = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientes)
            Case Opcion.PorRecibir
                'Se utiliza IDEstadoIngreso cuando IDOpcionConsulta = 2
                DocumentoIngreso.IDEstadoIngreso = EstadoIngreso.PorRecibir
                DataSet = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaEstadoIngreso)
            Case Opcion.RecibidoParcial
                'Se utiliza IDEstadoIngreso cuando IDOpcionConsulta = 2
                DocumentoIngreso.IDEstadoIngreso = EstadoIngreso.RecibidoParcial
                DataSet = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaEstadoIngreso)
        End Select


        If DocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, DocumentoIngreso.ErrorStr, False)
        Else
            'Asigna el resultado del Dataset al Grid.
            DGDatos.DataSource = DataSet
            Try
                rblOpcion.Enabled = True
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        'Libera el DataSet
        DocumentoIngreso = Nothing

        If Not DataSet Is Nothing Then
            DataSet.Dispose()
            DataSet = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Checks the txtFechaInicio/txtFechaFin pair. Each filled box must pass ValidaFecha, the boxes
    ''' must be both filled or both empty, and the start must not be after the end. The function
    ''' returns True only in those cases. Every failure shows exactly one message and returns False.
    ''' Example: a start date with a blank end date gives "Falta la fecha fin".
    ''' </summary>
    Private Function ValidaFechaInicioFin() As Boolean

        Dim BB1 As Boolean = True
        Dim BB2 As Boolean = True
        Dim BRegreso As Boolean = False
        Dim d1 As Date
        Dim d2 As Date

        If Me.txtFechaInicio.Text <> Nothing Then
            BB1 = ValidaFecha(Me.txtFechaInicio.Text.Trim)
        End If

        If Me.txtFechaFin.Text <> Nothing Then
            BB2 = ValidaFecha(Me.txtFechaFin.Text.Trim)
        End If

        If BB1 = True Then
            If BB2 = True Then

                If Me.txtFechaInicio.Text <> Nothing And Me.txtFechaFin.Text <> Nothing Then
                    d1 = ConvierteFecha(Me.txtFechaInicio.Text.Trim)
                    d2 = ConvierteFecha(Me.txtFechaFin.Text.Trim)
                    If d1 <= d2 Then
                        BRegreso = True
                    Else
                        Common_Class.DisplayError(Me, "La fecha de inicio debe ser menor o igual a la fecha fin", False)
                    End If
                Else
                    ' Both boxes empty is valid and means no filter on this pair.
                    If Me.txtFechaInicio.Text = Nothing And Me.txtFechaFin.Text = Nothing Then
                        BRegreso = True
                    End If

                    If Me.txtFechaInicio.Text <> Nothing And Me.txtFechaFin.Text = Nothing Then
                        Common_Class.DisplayError(Me, "Falta la fecha fin", False)
                    End If

                    If Me.txtFechaInicio.Text = Nothing And Me.txtFechaFin.Text <> Nothing Then
                        Common_Class.DisplayError(Me, "Falta la fecha inicio", False)
                    End If
                End If

            Else
                Common_Class.DisplayError(Me, "El formato de la fecha fin es incorrecto", False)
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha inicio es incorrecto", False)
        End If
        Return BRegreso
    End Function

    ''' <summary>
    ''' Applies the same rules as ValidaFechaInicioFin to the document date range in
    ''' txtFechaInicial/txtFechaFinal, with its own messages.
    ''' </summary>
    Private Function ValidaRangoFechaDocumento() As Boolean

        Dim BB1 As Boolean = True
        Dim BB2 As Boolean = True
        Dim BRegreso As Boolean = False
        Dim dInicio As Date
        Dim dFin As Date

        If Me.txtFechaInicial.Text <> Nothing Then
            BB1 = ValidaFecha(Me.txtFechaInicial.Text.Trim)
        End If

        If Me.txtFechaFinal.Text <> Nothing Then
            BB2 = ValidaFecha(Me.txtFechaFinal.Text.Trim)
        End If

        If BB1 = True Then
            If BB2 = True Then
                If Me.txtFechaInicial.Text <> Nothing And Me.txtFechaFinal.Text <> Nothing Then
                    dInicio = ConvierteFecha(Me.txtFechaInicial.Text.Trim)
                    dFin = ConvierteFecha(Me.txtFechaFinal.Text.Trim)
                    If dInicio <= dFin Then
                        BRegreso = True
                    Else
                        Common_Class.DisplayError(Me, "El rango inicial de la fecha de documento debe ser menor o igual al rango final", False)
                    End If
                Else
                    If Me.txtFechaInicial.Text = Nothing And Me.txtFechaFinal.Text = Nothing Then
                        BRegreso = True
                    End If

                    If Me.txtFechaInicial.Text <> Nothing And Me.txtFechaFinal.Text = Nothing Then
                        Common_Class.DisplayError(Me, "Falta la fecha final", False)
                    End If

                    If Me.txtFechaInicial.Text = Nothing And Me.txtFechaFinal.Text <> Nothing Then
                        Common_Class.DisplayError(Me, "Falta la fecha inicial", False)
                    End If
                End If

            Else
                Common_Class.DisplayError(Me, "El formato del rango final de la fecha de documento es incorrecto", False)
            End If
        Else
            Common_Class.DisplayError(Me, "El formato del rango inicial de la fecha de documento es incorrecto", False)
        End If

        Return BRegreso

    End Function

    ''' <summary>
    ''' Refreshes the bodega name, then validates the document range before the start/end pair, so
    ''' at most one error message appears. The grid is rebound only when both checks pass.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        ' CLng has the same numeric precondition here, and it applies before any date is checked.
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

        If ValidaRangoFechaDocumento() = True Then
            If ValidaFechaInicioFin() = True Then

                ' VB string comparison treats Nothing and "" as equal, so an empty sort expression
                ' also takes the no-argument overload.
                If _CampoOrdena = Nothing Then
                    refreshGrid()
                Else
                    refreshGrid(_CampoOrdena)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Cancels one document as the signed-in user. The "SI"/"NO" flags mark whether this call
    ''' begins or ends the transaction. TransaccionDB is ByRef, so an object set by one call can
    ''' reach the next one. On error, the message is shown and the function returns False.
    ''' </summary>
    Private Function CancelaDocumento(ByVal _IDDocumentoIngreso As String, _
    ByVal _InicioTransaccion As String, _
    ByVal _FinTransaccion As String, _
    ByRef _TransaccionDB As Object) As Boolean
        Dim BRegreso As Boolean

        Dim objCancelaDocumentoIngreso As New CancelaDocumentoIngreso_class
        Dim _Usuario As String

        _Usuario = User.Identity.Name

        objCancelaDocumentoIngreso.CancelaDocumentoIngreso(_IDDocumentoIngreso, _Usuario, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

        If objCancelaDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, objCancelaDocumentoIngreso.ErrorStr, False)
            BRegreso = False
        Else
            BRegreso = True
        End If

        Return BRegreso

    End Function
#End Region

    ''' <summary>
    ''' Runs on the first load only. The option defaults to 1. Without a BodegaID in the query
    ''' string, the grid stays unbound until the user applies a filter.
    ''' </summary>
    Private Sub Inicializa()
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
        txtOpcion.Text = CStr(Opcion.PorRecibirRecibidoParcial)

        txtIDBodega.Text = Page.Request.QueryString.Get("BodegaID")

        If txtIDBodega.Text <> Nothing Then

            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

            txtFechaInicio.Text = Page.Request.QueryString.Get("FechaInicio")
            txtFechaFin.Text = Page.Request.QueryString.Get("FechaFin")
            txtOpcion.Text = Page.Request.QueryString.Get("Opcion")

            ' When BodegaID is present, Opcion must be numeric for CInt. Setting SelectedValue to
            ' a value not in the list raises an exception.
            rblOpcion.SelectedValue = CInt(txtOpcion.Text)

            AplicaFiltro()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request before anything else. On a postback, it first removes a cookie through
    ''' Seguridad_Class. When validation fails, the user is redirected, and Response.Redirect ends
    ''' the current response.
    ''' </summary>
    Private Sub ValidaPermisos()
        '--------------------
        'Codigo agregado para validar permisos
        '--------------------
        Dim objSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Me.Page)
        End If

        If objSeguridad.Valida(User.Identity.Name, _
                               Session("Rol"), _
                               OpcionesSubMenu.tra_TrasladoDocumentosInventario, _
                               OpcionesCatServiciosLogisticos._Menu, _
                               OpcionesMenuProcesos.tra, _
                               OpcionesCatalogos.ServiciosLogisticos) = False Then

            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        objSeguridad = Nothing
        '--------------------
    End Sub

    ''' <summary>
    ''' Set by Interfaz when a send fails and read by cmdAceptar to suppress the success message. A
    ''' new page instance per request starts it at False.
    ''' </summary>
    Private BErrorInterfaz As Boolean = False

    ''' <summary>
    ''' Sends the cancellation of one document through Interfaz_Class, retrying only on the busy,
    ''' deadlock and timeout texts.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDDocumentoIngreso As String)
        Dim I As Integer = 0
        Dim objInterfaz As New Interfaz_Class
        'Método que se encarga de llevar a cabo la comunicación con la interfaz para la cancelacion del documento de ingreso
        objInterfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacionCancelacion, _IDDocumentoIngreso, Nothing)

        If objInterfaz.Err = True Then
            ' Only the three busy, deadlock and timeout texts are retried, matched without regard
            ' to case. That allows up to six calls in all, two seconds apart, blocking the request
            ' for up to about ten seconds. Any other error ends the loop at once. An error left
            ' after the last try is shown to the user.
            Do Until I = 5
                'Si el error se debio a un bloqueo de la tabla entonces vuelve a llamar al metodo de insercion despues de 2 segundos, maximo 5 intentos
                If InStr(objInterfaz.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 _
                Or InStr(objInterfaz.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 _
                Or InStr(objInterfaz.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0 Then
                    System.Threading.Thread.Sleep(2000)
                    objInterfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacionCancelacion, _IDDocumentoIngreso, Nothing)
                    If objInterfaz.Err = False Then
                        Exit Do
                    End If
                Else
                    Exit Do
                End If

                I = I + 1
            Loop
        End If
        ' Only the error from the last call is shown, because each retry replaces ErrorStr.
        If objInterfaz.Err = True Then
            BErrorInterfaz = True
            Common_Class.DisplayError(Me, objInterfaz.ErrorStr, False)
        End If
        objInterfaz = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on postbacks too, so every event handler below runs only for an
    ''' allowed user.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Control de Permisos
        ValidaPermisos()
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If
    End Sub

#Region " Eventos del Grid "
    ''' <summary>
    ''' Sorting goes through AplicaFiltro, so the date boxes are validated again before the sorted
    ''' query runs.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' Paging calls refreshGrid directly, which skips date validation and keeps the last column
        ' sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
#End Region

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count is the number of rows on the current
    ''' page, not the total when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub


    ''' <summary>
    ''' Turning paging off lets the rebind show every row, which also makes the footer count cover
    ''' them all.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        ' Toggling paging also keeps the last column sort.
        refreshGrid()
    End Sub

    ''' <summary>
    ''' txtOpcion mirrors the selection, and the new option is applied with date validation.
    ''' </summary>
    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        txtOpcion.Text = rblOpcion.SelectedValue
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Cancels every checked row in one transaction. Example with rows A, B and C checked: A is
    ''' sent with SI/NO, B and C with NO/NO, then C again with NO/SI to close. The first failure
    ''' exits the loop, skips the closing call and the interface, and leaves the error on screen.
    ''' Interface sends happen only after the closing call succeeds.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim f As Long
        Dim cantidadSeleccionado As Long
        Dim IDDocumentoIngreso As String
        Dim InicioTransaccion As String = "SI"
        Dim FinTransaccion As String = "NO"
        Dim TransaccionDB As Object
        Dim BHayDatos As Boolean = False
        Dim BTransaccion As Boolean = False

        ' DGDatos.Items holds only the rows of the page being shown, so checked rows on other
        ' pages are not cancelled.
        cantidadSeleccionado = DGDatos.Items.Count

        For f = 0 To cantidadSeleccionado - 1
            ' The checkbox is expected as the second control in the last column. A different
            ' column layout makes this CType fail.
            If CType(DGDatos.Items(f).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked = True Then
                BHayDatos = True
                ' The first cell's text is passed as the document id.
                IDDocumentoIngreso = DGDatos.Items(f).Cells(0).Text
                BTransaccion = CancelaDocumento(IDDocumentoIngreso, InicioTransaccion, FinTransaccion, TransaccionDB)
                If BTransaccion = True Then
                    InicioTransaccion = "NO"
                    FinTransaccion = "NO"
                Else
                    BTransaccion = False
                    Exit For
                End If
            End If
        Next

        If BHayDatos = True Then
            If BTransaccion = True Then
                InicioTransaccion = "NO"
                FinTransaccion = "SI"
                ' The closing call repeats the last cancelled id with NO/SI, so that document is
                ' passed to CancelaDocumento twice.
                BTransaccion = CancelaDocumento(IDDocumentoIngreso, InicioTransaccion, FinTransaccion, TransaccionDB)
                If BTransaccion = True Then

                    ' Each checked row gets its own interface send. A failure in one send does not
                    ' stop the others.
                    For f = 0 To cantidadSeleccionado - 1
                        If CType(DGDatos.Items(f).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked = True Then
                            IDDocumentoIngreso = DGDatos.Items(f).Cells(0).Text
                            Interfaz(IDDocumentoIngreso)
                        End If
                    Next

                    ' Rebinding through AplicaFiltro re-runs date validation, so invalid dates in
                    ' the boxes can leave the old rows on screen.
                    AplicaFiltro()

                    ' The success message is skipped if any interface send failed, even though
                    ' every cancellation already went through the closing call.
                    If BErrorInterfaz = False Then
                        Common_Class.DisplayMsg(Me, "Cancela Documentos de Entrada", "Cancelacion de documentos de entrada completado con exito", False)
                    End If
                End If
            End If
        Else
            ' No checked row on the current page means no transaction call is made at all.
            Common_Class.DisplayMsg(Me, "Cancela Documentos de Entrada", "Seleccionar al menos un documento de ingreso", False)
        End If

    End Sub

End Class
