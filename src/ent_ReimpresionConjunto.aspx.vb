' Filters the stored sets (conjuntos) of a warehouse, shows them in a sortable grid, and produces
' labels for the rows the user ticks. Page_Load checks access on every request and, on the first
' one, fills the filters from the session and query string. The filter button and the sort links
' rebuild the grid through the two refreshGrid overloads, which share the chosen sort through
' ViewState. The print handlers walk the ticked rows, get each row's IDTipoIngreso with
' DoctoIngreso, build label text with Imprimir and write it with GeneraArchivo; obtieneConjuntos
' queues a print record instead.
Imports System.Web.UI.WebControls

Public Class ent_ReimpresionConjunto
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

#Region " Variables "

#End Region

#Region " Metodos "

    ''' <summary>
    ''' Rebuilds the grid from the current filter boxes. Each non-empty box is copied into a
    ''' Conjunto_Class filter, and SeleccionaBuscaGeneral2 returns the data set that is bound. The
    ''' sort comes from ViewState when a column was sorted before, and is IDConjunto ascending
    ''' otherwise. On a lookup error the grid keeps its old rows and the message is shown.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objConjunto As New Conjunto_Class
        Dim ds As DataSet

        If txtIDBodega.Text <> Nothing Then
            objConjunto.IDBodega = Trim(txtIDBodega.Text)
        End If

        If txtIDConjunto.Text <> Nothing Then
            ' Turns a typed list into a quoted-list form. "A1, B2" is trimmed, loses its spaces to
            ' become "A1,B2", and each comma becomes ',' to give A1','B2; a single id passes
            ' through unchanged.
            objConjunto.IDConjunto = Replace(Replace(txtIDConjunto.Text.Trim(), " ", ""), ",", "','")
        End If

        If txtDocumentoIngreso.Text <> Nothing Then
            objConjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If

        If txtIDProducto.Text <> Nothing Then
            objConjunto.IDProducto = txtIDProducto.Text.Trim()
            ' The product name box is refreshed here as well, so it follows the product filter
            ' whenever the grid is rebuilt; an empty product box clears it.
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim())
        Else
            txtNombreProducto.Text = Nothing
        End If

        If txtIDUbicacion.Text <> Nothing Then
            objConjunto.IDUbicacion = txtIDUbicacion.Text
        End If

        If txtLoteInterno.Text <> Nothing Then
            objConjunto.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        ' The company id is converted without a check, so txtIDCompania must hold a number;
        ' InicializaForma fills it from the session.
        objConjunto.IDCompania = CLng(txtIDCompania.Text)

        If txtLoteProveedor.Text <> Nothing Then
            objConjunto.LoteProveedor = Trim(txtLoteProveedor.Text)
        End If

        If txtLoteFabricante.Text <> Nothing Then
            objConjunto.LoteFabricante = Trim(txtLoteFabricante.Text)
        End If
        If txtIDEstadoCalidad.Text <> Nothing Then
            objConjunto.IDEstadoCalidad = txtIDEstadoCalidad.Text
        End If

        objConjunto.CampoOrdena = "IDConjunto"
        objConjunto.TipoOrdena = "ASC"
        ' The sort stored by the sort-header overload outlives postbacks, so filtering again keeps
        ' the user's last order. The stored field is the mapped name, such as C.IDProducto.
        If ViewState("CampoOrdena") IsNot Nothing Then
            objConjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objConjunto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ds = objConjunto.SeleccionaBuscaGeneral2(False)

        If objConjunto.Err Then
            Common_Class.DisplayError(Me, objConjunto.ErrorStr, False)
        Else

            DGDatos.DataSource = ds
            ' If binding throws, for instance because a smaller result no longer has the page the
            ' grid was showing, the grid goes back to its first page and binds once more; a second
            ' failure is not caught.
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If


        ' Released once binding has created the grid items; this also runs after a lookup error.
        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If

        objConjunto = Nothing


    End Sub

    ''' <summary>
    ''' Sort-header version of refreshGrid. It works out the sort field and direction from the
    ''' clicked column and stores both in ViewState for later plain refreshes. It then applies the
    ''' same filters as the other overload and binds.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objConjunto As New Conjunto_Class
        Dim ds As DataSet

        ' Product and location sort keys are sent with the C. prefix; every other sort expression
        ' is passed on as the grid gave it.
        Select Case _CampoOrdena
            Case "IDProducto"
                objConjunto.CampoOrdena = "C.IDProducto"
            Case "IDUbicacion"
                objConjunto.CampoOrdena = "C.IDUbicacion"
            Case Else
                objConjunto.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort remembers the column last sorted ascending. Clicking IDConjunto three times
        ' gives ASC (lblSort set), then DESC (lblSort cleared), then ASC again. Clicking a
        ' different column starts at ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objConjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objConjunto.TipoOrdena = "ASC"
        End If
        ' The parameterless refreshGrid reads these keys back, so the filter button keeps this
        ' order.
        ViewState("CampoOrdena") = objConjunto.CampoOrdena
        ViewState("TipoOrdena") = objConjunto.TipoOrdena

        If txtIDBodega.Text <> Nothing Then
            objConjunto.IDBodega = Trim(txtIDBodega.Text)
        End If

        If txtIDConjunto.Text <> Nothing Then
            objConjunto.IDConjunto = Replace(Replace(txtIDConjunto.Text.Trim(), " ", ""), ",", "','")
        End If

        If txtDocumentoIngreso.Text <> Nothing Then
            objConjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If

        If txtIDProducto.Text <> Nothing Then
            objConjunto.IDProducto = txtIDProducto.Text.Trim()
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim())
        Else
            txtNombreProducto.Text = Nothing
        End If

        If txtIDUbicacion.Text <> Nothing Then
            objConjunto.IDUbicacion = txtIDUbicacion.Text
        End If

        If txtLoteInterno.Text <> Nothing Then
            objConjunto.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        objConjunto.IDCompania = CLng(txtIDCompania.Text)

        If txtLoteProveedor.Text <> Nothing Then
            objConjunto.LoteProveedor = Trim(txtLoteProveedor.Text)
        End If

        If txtLoteFabricante.Text <> Nothing Then
            objConjunto.LoteFabricante = Trim(txtLoteFabricante.Text)
        End If
        If txtIDEstadoCalidad.Text <> Nothing Then
            objConjunto.IDEstadoCalidad = txtIDEstadoCalidad.Text
        End If

        ds = objConjunto.SeleccionaBuscaGeneral2(False)

        If objConjunto.Err Then
            Common_Class.DisplayError(Me, objConjunto.ErrorStr, False)
        Else
            ' The selection is cleared before the reordered rows are bound. Unlike the other
            ' overload, a bind failure here is not retried on the first page.
            DGDatos.SelectedIndex = -1
            DGDatos.DataSource = ds
            DGDatos.DataBind()

        End If


        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If

        objConjunto = Nothing

    End Sub


    ''' <summary>
    ''' Refreshes the warehouse and product name boxes from their ids, moves the print level list to
    ''' its second entry, and rebuilds the grid with the stored sort. It runs on first load, on the
    ''' filter button and after a successful print, so a print level the user picked is replaced
    ''' each time.
    ''' </summary>
    Private Sub Recupera()

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        Else
            txtNombreBodega.Text = Nothing
        End If

        If txtIDProducto.Text <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim())
        Else
            txtNombreProducto.Text = Nothing
        End If


        ddlNivelImpresion.SelectedIndex = 1


        refreshGrid()

    End Sub

    ''' <summary>
    ''' Writes the label text as a file of kind Conjunto for the current user, with equipment id 0
    ''' and the given extension and file number. The printer id is passed only when one is chosen in
    ''' the list. It returns False after showing the error, so callers can stop without a second
    ''' message.
    ''' </summary>
    Private Function GeneraArchivo(ByVal _Extension As String, _
                                   ByVal _CadenaEtiqueta As String, _
                                   Optional iNumeroArchivo As Integer = 1) As Boolean
        Dim objGeneraEtiqueta As New GeneraEtiqueta_Class
        Dim _Usuario As String = lblUsuario.Text.Trim
        Dim _IDEquipo As Integer = 0

        If ddlIDImpresora.SelectedValue <> Nothing Then
            objGeneraEtiqueta.IDImpresora = ddlIDImpresora.SelectedValue
        End If

        objGeneraEtiqueta.GeneraArchivo(_Usuario, _
                                        _IDEquipo, _
                                        GeneraEtiqueta_Class.TipoEtiqueta.Conjunto, _
                                        _Extension, _
                                        _CadenaEtiqueta, _
                                        iNumeroArchivo)

        If objGeneraEtiqueta.Err Then
            Common_Class.DisplayError(Me, objGeneraEtiqueta.ErrorStr, False)
            GeneraArchivo = False
        Else
            GeneraArchivo = True
        End If


    End Function

    ''' <summary>
    ''' Asks GeneraEtiqueta_Class.Conjunto for the label of one set at the chosen print level, using
    ''' the page's warehouse and company. _CadenaEtiqueta and _Extension are ByRef, and callers pass
    ''' the same variables for every row, so whatever Conjunto leaves in them is what GeneraArchivo
    ''' later writes.
    ''' </summary>
    Private Function Imprimir(ByVal _IDConjunto As String, _
                              ByVal _IDTipoIngreso As Integer, _
                              ByRef _CadenaEtiqueta As String, _
                              ByRef _Extension As String) As Boolean

        Dim objGeneraEtiqueta As New GeneraEtiqueta_Class


        objGeneraEtiqueta.Conjunto(txtIDBodega.Text, _
                                  txtIDCompania.Text, _
                                  _IDTipoIngreso, _
                                  _IDConjunto, _
                                  lblUsuario.Text.Trim, _
                                  ddlNivelImpresion.SelectedValue, _
                                  _CadenaEtiqueta, _
                                  _Extension, _
                                  False)

        If objGeneraEtiqueta.Err Then
            Common_Class.DisplayError(Me, objGeneraEtiqueta.ErrorStr, False)
            Imprimir = False
        Else
            Imprimir = True
        End If

    End Function

    ''' <summary>
    ''' Loads the DocumentoIngreso by its key and returns its IDTipoIngreso through the ByRef
    ''' argument, which Imprimir needs for each set. On failure the error is shown, the argument
    ''' keeps its previous value, and False lets the caller's loop stop.
    ''' </summary>
    Private Function DoctoIngreso(ByVal _IDDocumentoIngreso As String, _
                                  ByRef _IDTipoIngreso As Integer) As Boolean

        Dim objDocumentoIngreso As New DocumentoIngreso_Class
        objDocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        objDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If Not objDocumentoIngreso.Err Then
            _IDTipoIngreso = objDocumentoIngreso.IDTipoIngreso
            DoctoIngreso = True
        Else
            Common_Class.DisplayError(Me, objDocumentoIngreso.ErrorStr, False)
            DoctoIngreso = False
        End If

    End Function

    ''' <summary>
    ''' Fills the print level list from the NivelImpresionEtiqueta entity; a load error is shown but
    ''' does not stop the page.
    ''' </summary>
    Private Sub NivelImpresion()
        Dim objComboTmp As New EntidadC_Class(EntidadC_Class.Entidad.NivelImpresionEtiqueta)
        objComboTmp.CargaComboDB(ddlNivelImpresion)
        If objComboTmp.Err Then
            Common_Class.DisplayError(Me, objComboTmp.ErrorStr, False)
        End If
        objComboTmp = Nothing
    End Sub

    ''' <summary>
    ''' First-request setup. The company always comes from the session, but the other filters are
    ''' read from the query string only when an IDBodega is given, and only then is the grid filled
    ''' at once. Without a warehouse the grid stays empty until the filter button is used. The print
    ''' level list and the IDConjunto box length are set up in every case.
    ''' </summary>
    Private Sub InicializaForma()

        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)


            txtIDConjunto.Text = Page.Request.QueryString.Get("IDConjuntoFiltro")

            txtDocumentoIngreso.Text = Page.Request.QueryString.Get("DocumentoIngreso")

            txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")

            If txtIDProducto.Text <> Nothing Then
                txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
            End If

            txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")

            txtLoteInterno.Text = Page.Request.QueryString.Get("LoteInterno")

            Recupera()
        End If

        NivelImpresion()
        Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)

    End Sub

    ''' <summary>
    ''' Runs on every request, first load and postback alike. On postbacks it first removes a cookie
    ''' through Seguridad_Class. It then checks that the user's session role may consult option 30
    ''' of the Bodega transactions menu, and redirects users without that right to the
    ''' invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeg As New Seguridad_Class

        If Page.IsPostBack Then
            objSeg.EliminaCookie(Page)
        End If

        If Not objSeg.Valida(User.Identity.Name, Session("Rol"), Common_Class.Modulos.Bodega, Common_Class.Menu.Transacciones, 30, Common_Class.Accesos.Consultar) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        objSeg = Nothing

    End Sub

    Private Sub CargaComboImpresora()
        Dim objImpresora As New Impresora_Class
        ' CInt needs txtIDBodega to hold a number; the only caller checks just that the box is not
        ' empty.
        objImpresora.IDBodega = CInt(txtIDBodega.Text)
        objImpresora.CargaComboDB(ddlIDImpresora)
    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Access is checked before anything else. The user name and filters are set only on the first
    ''' request, so postbacks keep what the user typed.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            InicializaForma()

        End If

    End Sub

    ''' <summary>
    ''' Reapplies the filters and, when a warehouse is set, reloads its printers; this is the only
    ''' place the printer list is filled.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Recupera()
        If txtIDBodega.Text <> Nothing Then
            CargaComboImpresora()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' By the time the footer is bound, the data rows of the current page exist, so
                ' Items.Count is the number of rows on this page, not the whole result.
                e.Item.Cells(0).Text = "Registros: " + DGDatos.Items.Count.ToString()
        End Select

    End Sub

    ''' <summary>
    ''' Builds label text for the ticked rows and writes it as a single file numbered 1. Rows are
    ''' read top to bottom. The first row whose document lookup or label build fails stops the loop;
    ''' then no file is written and only that row's error is shown.
    ''' </summary>
    Private Sub cmdImprimir_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdImprimir.ServerClick
        Dim items As Long = DGDatos.Items.Count
        Dim i As Long
        Dim _IDConjunto As String
        Dim _IDDocumentoIngreso As String

        Dim _IDTipoIngreso As Integer
        Dim _CadenaEtiqueta As String
        Dim _Extension As String

        Dim _HayConjunto As Boolean = False
        Dim _Respuesta As Boolean = False

        For i = 0 To items - 1

            ' The tick box is the second control in the grid's last column. The set id and
            ' document are read as displayed text from the first two cells.
            If CType(DGDatos.Items(i).Cells((DGDatos.Columns.Count - 1)).Controls(1), CheckBox).Checked Then

                _HayConjunto = True

                _IDConjunto = DGDatos.Items(CInt(i)).Cells(0).Text
                _IDDocumentoIngreso = DGDatos.Items(CInt(i)).Cells(1).Text

                _Respuesta = DoctoIngreso(_IDDocumentoIngreso, _IDTipoIngreso)
                If Not _Respuesta Then Exit For

                _Respuesta = Imprimir(_IDConjunto, _IDTipoIngreso, _CadenaEtiqueta, _Extension)
                If Not _Respuesta Then Exit For

            End If

        Next

        ' _HayConjunto tells "nothing ticked" apart from "ticked but failed": only the first case
        ' gets a message here, because the second has already shown its error.
        If _HayConjunto Then

            If _Respuesta Then


                _Respuesta = GeneraArchivo(_Extension, _CadenaEtiqueta, 1)

                If _Respuesta Then
                    Recupera()
                    Common_Class.DisplayMsg(Me, "Impresion de pallets", "Impresión completada con exito", False)
                End If

            End If
        Else
            Common_Class.DisplayMsg(Me, "Impresion de pallets", "Seleccionar al menos un pallet", False)
        End If

    End Sub

    ''' <summary>
    ''' Queues one print record for all ticked sets instead of writing a file. The set ids are
    ''' joined into idconjuntos, counted in bultos, and saved through ImpresionEtiqueta_Class.agrega
    ''' with fixed type values. When no row is ticked, _Respuesta stays False and nothing is shown.
    ''' </summary>
    Public Sub obtieneConjuntos()
        Dim items As Long = DGDatos.Items.Count
        Dim i As Long

        Dim _IDConjunto As String
        Dim _IDDocumentoIngreso As String
        Dim _IDTipoIngreso As Integer

        Dim _Respuesta As Boolean = False
        Dim _LoteActualizado As Boolean = False

        Dim activeLot As String = Nothing

        Dim flgFirst As Boolean = False

        'Conjuntos selecicionados: lote -> bultos
        Dim bultos As Integer = 0
        Dim idconjuntos As String = ""

        'Para obtener datos de documento
        Dim ingreoComun As New IngresoComun_Class

        'Printing
        Dim objImpresion As New ImpresionEtiqueta_Class
        Dim selectedPrinter As String = Nothing
        Dim objDBNew As New DBNew_Class
        Dim query As String = ""

        'iterando sobre productos
        For i = 0 To items - 1
            If CType(DGDatos.Items(CInt(i)).Cells((DGDatos.Columns.Count - 1)).Controls(1), CheckBox).Checked Then
                'Tomando conjuntos
                _IDConjunto = DGDatos.Items(CInt(i)).Cells(0).Text
                _IDDocumentoIngreso = DGDatos.Items(CInt(i)).Cells(1).Text

                'Tomando tipo pallet
                If (activeLot <> _IDDocumentoIngreso) Then
                    _Respuesta = DoctoIngreso(_IDDocumentoIngreso, _IDTipoIngreso)
                    If Not _Respuesta Then Exit For

                    idconjuntos += "," & _IDConjunto
                    bultos += 1
                Else
                    _Respuesta = _LoteActualizado
                End If
            End If
        Next

        'Ingresando a la BD
        If (_Respuesta) Then

            'si hay etiquetas, se actualiza
            If (idconjuntos <> Nothing) Then
                'Tomando n° Impresora, sino fue seleccionada
                selectedPrinter = ddlIDImpresora.SelectedValue
                ' With no printer chosen, the first printer linked to the user is used. Single
                ' quotes in the user name are doubled before the name goes into the SQL text.
                If (selectedPrinter = Nothing) Then
                    query = ""
                    query &= "select i.nombre from impresora i inner join usuarioimpresora ui on i.idimpresora = ui.idimpresora and ui.idusuario = '" & Replace(User.Identity.Name, "'", "''") & "'"
                    selectedPrinter = objDBNew.ObtienePrimerDato(query)
                End If

                'Fuerza tipo codigo = QR, 2
                objImpresion.IDTipoEtiqueta = 2
                objImpresion.Valor = idconjuntos
                objImpresion.Impresora = selectedPrinter
                objImpresion.IDEstadoImpresion = 1
                objImpresion.IDUsuario = User.Identity.Name
                ' Referencia holds the document of the last ticked row, so a selection from
                ' several documents is recorded under one of them.
                objImpresion.Referencia = _IDDocumentoIngreso
                objImpresion.IDDetalleIngreso = 1
                objImpresion.IDBodega = CInt(txtIDBodega.Text)
                objImpresion.IDCompania = CInt(txtIDCompania.Text)
                objImpresion.IDTipoIngreso = 1
                objImpresion.IDTipoTransaccion = 1
                objImpresion.IDNivelImpresionEtiqueta = ddlNivelImpresion.SelectedValue
                objImpresion.Cantidad = bultos

                If Not objImpresion.agrega Then
                    Common_Class.DisplayMsg(Me, "Impresion de pallets", objImpresion.ErrorStr, False)
                Else
                    Common_Class.DisplayMsg(Me, "Impresion de pallets", "Impresión completada con exito. Numero de etiquetas generadas: " & bultos.ToString, False)
                End If
            Else
                Common_Class.DisplayMsg(Me, "Impresion de pallets", "No se obtuvo ningún pallet.", False)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Works like cmdImprimir but splits the output into files of 100 labels and reports how many
    ''' labels were made. A document lookup is reused while consecutive ticked rows share the same
    ''' document. Sorting by document therefore saves lookups; rows of the same document that are
    ''' not adjacent are looked up again.
    ''' </summary>
    Public Sub imprimeEtiquetas()
        Dim items As Long = DGDatos.Items.Count
        Dim i As Long
        Dim _IDConjunto As String
        Dim _IDDocumentoIngreso As String

        Dim _IDTipoIngreso As Integer
        Dim _CadenaEtiqueta As String
        Dim _Extension As String

        Dim _HayConjunto As Boolean = False
        Dim _Respuesta As Boolean = False

        Dim _IDDocumentoIngresoAnterior As String = Nothing
        Dim _IDTipoIngresoAnterior As String = Nothing
        Dim _RespuestaAnterior As Boolean = False

        'Contador para etiquetas que hay que realizar el archivo
        Dim contador As Integer = 0
        Dim archivosGenerados As Integer = 1

        Dim numeroEtiquetas As Integer = 0

        For i = 0 To items - 1
            If CType(DGDatos.Items(CInt(i)).Cells((DGDatos.Columns.Count - 1)).Controls(1), CheckBox).Checked Then

                'Bandera para saber cual fue el elemento que se seleccionó
                _HayConjunto = True

                _IDConjunto = DGDatos.Items(CInt(i)).Cells(0).Text
                _IDDocumentoIngreso = DGDatos.Items(CInt(i)).Cells(1).Text

                'Determina tipo pallet por la Relacion DocumentoIngreso - IDConjunto
                If _IDDocumentoIngresoAnterior <> _IDDocumentoIngreso Then
                    _Respuesta = DoctoIngreso(_IDDocumentoIngreso, _IDTipoIngreso)
                Else
                    _Respuesta = _RespuestaAnterior
                End If

                _IDDocumentoIngresoAnterior = _IDDocumentoIngreso
                _IDTipoIngresoAnterior = _IDTipoIngreso
                _RespuestaAnterior = _Respuesta

                'Si no obtuvo el tipo de conjunto
                If Not _Respuesta Then Exit For

                'Imprimir
                _Respuesta = Imprimir(_IDConjunto, _IDTipoIngreso, _CadenaEtiqueta, _Extension)
                numeroEtiquetas = numeroEtiquetas + 1
                'Si no pudo imprimir
                If Not _Respuesta Then Exit For

                'Hay que realizar el archivo
                contador = contador + 1
                ' Every 100 labels, the text so far is written as file archivosGenerados (1, 2,
                ' ...), and it is cleared on success so the next batch starts empty. With 250
                ' ticked rows, files are written after rows 100 and 200, and the last 50 go to the
                ' closing call. With exactly 100 rows, contador is back to 0 and no closing file
                ' is written.
                If contador = 100 Then
                    contador = 0
                    _Respuesta = GeneraArchivo(_Extension, _CadenaEtiqueta, archivosGenerados)
                    archivosGenerados = archivosGenerados + 1
                    If _Respuesta Then
                        _CadenaEtiqueta = Nothing
                    End If
                End If

            End If

        Next

        If _HayConjunto Then

            If _Respuesta Then

                ' contador counts labels not yet written, so the closing file is made only when a
                ' partial batch is left.
                If contador > 0 Then
                    _Respuesta = GeneraArchivo(_Extension, _CadenaEtiqueta, 1)
                End If
                If _Respuesta Then
                    ' After success the grid is rebuilt, which also resets the print level list,
                    ' and the number of labels is reported.
                    Recupera()
                    Common_Class.DisplayMsg(Me, "Impresion de pallets", "Impresión completada con exito. Numero de etiquetas generadas: " & numeroEtiquetas.ToString, False)
                End If

            End If
        Else
            Common_Class.DisplayMsg(Me, "Impresion de pallets", "Seleccionar al menos un pallet", False)
        End If
    End Sub


#End Region

End Class
