Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.MobileControls
Imports System.Linq
Imports System.Diagnostics
Imports LORSANIX.VariablesRF_Class


Partial Public Class ra_IngresoXProducto
    Inherits System.Web.UI.MobileControls.MobilePage
    ''' <summary>
    ''' Select command that addCommand puts on the product list. It is rebuilt in every Page_Load so
    ''' it exists on postbacks too, and olDetalleIngreso_command checks for its name "Seleccionar".
    ''' </summary>
    Public cmdSelProducto As ObjectListCommand
    ''' <summary>
    ''' Error flag and message set by _LogIn for each failed login. ra_LogIn decides from the
    ''' returned status code alone.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String


    ''' <summary>
    ''' Only on the first request does this check module permission, resume any other module the
    ''' user left unfinished, record this page as the user's current URL and reopen the stored step.
    ''' Postbacks skip all of that and let the button handlers move between forms.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        Dim VarRF As New VariablesRF_Class

        ' A new instance is made on each request because page fields are not kept across
        ' postbacks. addCommand adds this instance to the list when the list shows its item
        ' commands.
        cmdSelProducto = New System.Web.UI.MobileControls.ObjectListCommand("Seleccionar", "Seleccionar")

        If Not Page.IsPostBack Then
            If ValidaPermisos(True) Then

                ' If the stored URL names another page, the user is sent there, so an unfinished
                ' process in another module is resumed before this one starts.
                VarRF.SeleccionaProceso(Me.User.Identity.Name, "URL")
                If VarRF.Err = False And VarRF.Valor <> Nothing Then
                    If VarRF.Valor & "" <> "/LORSANIX/Radio/Ingreso/ra_IngresoXProducto.aspx" Then
                        RedirectToMobilePage(VarRF.Valor)
                    End If
                End If

                ' This is written only after the redirect check, so that check compares against
                ' the previous page. From here on, _ValidaForma and _errorResume treat this page
                ' as current.
                VarRF.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Ingreso/ra_IngresoXProducto.aspx")

                ' _usuarioBodega returns True only when the user has exactly one warehouse and a
                ' usable role. It also stores IDBodega, which nearly every later step reads.
                If _usuarioBodega() Then
                    VarRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                    If VarRF.Err = False Then
                        ' _ActivaPantalla shows the stored step. errorResume then reads it again
                        ' and also handles the "Menu" value by deleting the user's variables and
                        ' leaving for the menu.
                        _ActivaPantalla(VarRF.Valor)
                        errorResume()
                    Else
                        ' Reading FormaActual reported an error, so the process starts at the dock
                        ' prompt and that step is stored as the current one.
                        VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolAnden")
                        Me.ActiveForm = frmSolAnden
                    End If
                Else
                    ' With "Menu" stored as the current form, a later resume through errorResume
                    ' or _ActivaForma sends the user to the menu.
                    VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                    Me.ActiveForm = frmError
                End If
            Else
                Me.ActiveForm = frmNoAcceso
            End If
        End If
        ' Runs on every request, but before any postback event handler, so it receives the form
        ' that is active at load time.
        AsignaEstiloRF(Me.ActiveForm)
    End Sub


#Region "Pre Recepcion"

    ''' <summary>
    ''' Pre-receipt path. The number typed in the dock box is treated as a pre-receipt folio and
    ''' resolved through three lookups: folio to inbound document (Preingreso_Class), document to
    ''' transport reception (RecepcionDoctoIngreso_Class), and reception to dock
    ''' (RecepcionTransporte_Class). When the dock has documents, it stores the same variables as
    ''' cmdAceptaAnden_Click plus Preingreso = "SI" and the document ID, then goes straight into the
    ''' product step with the pre-receipt's product. A failed lookup shows frmError with that
    ''' class's ErrorStr and leaves FormaActual at frmSolAnden.
    ''' </summary>
    Sub cmdAceptaPreingreso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Controls sit inside each panel's content, so they are found with FindControl on that
        ' panel's Content instead of as page fields.
        Dim lbl As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtIDAnden As TextBox = PanelSolAnden.Content.FindControl("txtIDAnden")
        Dim txtIDProducto As TextBox = PanelSolProducto.Content.FindControl("txtIDProducto")
        Dim RDoctoIng As New RecepcionDoctoIngreso_Class
        Dim RecepTrans As New RecepcionTransporte_Class
        Dim VarRF As New VariablesRF_Class

        'Creamos la clase de PreRecepcion
        Dim preCnt As New Preingreso_Class

        If controlDePantallas("frmSolAnden") Then
            'Validamos que este ingresado los datos
            If IsNumeric(txtIDAnden.Text) Then

                'Mandamos el folio como parametro
                preCnt.Folio = txtIDAnden.Text
                ' Session("Cia") is the company that scopes the lookups on this page.
                preCnt.IDCompania = Session("Cia")

                'Seleccionamos para obtener el iddocumentoingreso
                preCnt.SeleccionaProceso()

                'Si no ocurrio un error
                If preCnt.Err = False Then

                    'Asignamos el id docto ingreso para buscar el iddocumentotransporte y el anden
                    RDoctoIng.IDDocumentoIngreso = preCnt.IDDocumentoIngreso
                    ' From the inbound document, finds the transport reception it belongs to.
                    RDoctoIng.SeleccionaProceso(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
                    'Sino ocurrio un error
                    If RDoctoIng.Err = False Then

                        'Asignamos el iddocumenttransporte para buscar los datos correspondientes al anden
                        RecepTrans.IDRecepcionTransporte = RDoctoIng.IDRecepcionTransporte
                        ' Loads the reception by key; this is where the pre-receipt's dock comes
                        ' from.
                        RecepTrans.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
                        'Si no Hubo error al buscar los datos del anden
                        If RecepTrans.Err = False Then

                            'Asignamos la bodega y el anden
                            RecepTrans.IDBodega = VarRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                            RecepTrans.IDAnden = RecepTrans.IDAnden

                            ' Replaces the folio in the box with the dock number. The IDAnden
                            ' written further down is read from this box, so this assignment must
                            ' stay before that write.
                            txtIDAnden.Text = CStr(RecepTrans.IDAnden)

                            ' Holds the value returned by the count for the dock; only a value
                            ' above zero continues to the selection.
                            Dim idRecepcionTransporte As Long = RecepTrans.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorAnden)
                            'Si no hubo un error al cuntar los andenes
                            If RecepTrans.Err = False Then

                                'Si el anden contiene registros
                                If idRecepcionTransporte > 0 Then

                                    'Asigna por el anden
                                    RecepTrans.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAnden)
                                    'Sino hubo error
                                    If RecepTrans.Err = False Then
                                        'Asignamos los datos a las variables para continuar
                                        VarRF.Escribe(Me.User.Identity.Name, "IDAnden", txtIDAnden.Text)
                                        ' Read after the by-dock selection, so the stored
                                        ' reception is whatever that selection loaded.
                                        VarRF.Escribe(Me.User.Identity.Name, "IDRecepcionTransporte", RecepTrans.IDRecepcionTransporte)
                                        VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolProducto")
                                        ' Los datos extras 
                                        VarRF.Escribe(Me.User.Identity.Name, "Preingreso", "SI")
                                        ' Stored so that the line lookup in
                                        ' cmdAceptaProducto_Click is limited to this document. The
                                        ' plain dock path in cmdAceptaAnden_Click does not write
                                        ' it.
                                        VarRF.Escribe(Me.User.Identity.Name, "IDDocumentoIngreso", preCnt.IDDocumentoIngreso)
                                        Me.ActiveForm = frmSolProducto
                                        ' The pre-receipt's product goes into the box as if it had
                                        ' been scanned. FormaActual was set to frmSolProducto just
                                        ' above, which lets the direct call below pass its
                                        ' controlDePantallas check.
                                        txtIDProducto.Text = preCnt.IDProducto
                                        'Mandamos a llamar el metodo para ver que exista o YA DEVOLVER EL ObjectList
                                        cmdAceptaProducto_Click(sender, e)
                                    Else
                                        Me.ActiveForm = frmError
                                        lbl.Text = RecepTrans.ErrorStr
                                    End If
                                Else
                                    Me.ActiveForm = frmError
                                    lbl.Text = "No hay documento(s) asociado(s) al anden seleccionado"
                                End If

                            Else
                                Me.ActiveForm = frmError
                                lbl.Text = RecepTrans.ErrorStr
                            End If
                        Else
                            'Si hubo error al leer los datos del anden
                            Me.ActiveForm = frmError
                            lbl.Text = RecepTrans.ErrorStr
                        End If

                    Else
                        'Si hubo error al buscar el docto ingreso
                        Me.ActiveForm = frmError
                        lbl.Text = RDoctoIng.ErrorStr
                    End If
                Else
                    'Si hubo error al buscar el folio
                    Me.ActiveForm = frmError
                    lbl.Text = preCnt.ErrorStr
                End If
            Else
                'Si el valor no es numerico
                lbl.Text = "El valor debe de ser numerico."
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If
        ' Runs on every outcome, so the dock box is always empty when the form is shown again.
        txtIDAnden.Text = Nothing

        VarRF = Nothing
        RecepTrans = Nothing
        preCnt = Nothing

    End Sub

#End Region

#Region "Seleccion Anden"

    ''' <summary>
    ''' Plain dock path. The typed dock is converted, its receptions in the user's warehouse are
    ''' counted, and when there is at least one, the reception found for the dock is stored with
    ''' IDAnden, Preingreso = "NO" and the next step frmSolProducto. Empty input, a zero count and
    ''' lookup errors each show frmError with their own message.
    ''' </summary>
    Sub cmdAceptaAnden_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim lbl As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtIDAnden As TextBox = PanelSolAnden.Content.FindControl("txtIDAnden")
        Dim RecepTrans As New RecepcionTransporte_Class
        Dim idRecepcionTransporte As Long
        Dim VarRf As New VariablesRF_Class

        If controlDePantallas("frmSolAnden") Then

            ' The count and selection below are scoped to the warehouse that _usuarioBodega stored
            ' at load time.
            RecepTrans.IDBodega = VarRf.ObtieneValor(Me.User.Identity.Name, "IDBodega")
            If txtIDAnden.Text <> Nothing Then
                Try
                    ' CInt throws on non-numeric text and the Catch turns that into the "must be
                    ' numeric" message. Any other exception inside the Try ends there with the
                    ' same text.
                    RecepTrans.IDAnden = CInt(txtIDAnden.Text)
                    idRecepcionTransporte = RecepTrans.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorAnden)
                    If Not RecepTrans.Err Then
                        If idRecepcionTransporte > 0 Then
                            ' Loads the reception attached to the dock. Its IDRecepcionTransporte
                            ' is what the product step uses to find documents.
                            RecepTrans.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAnden)
                            If RecepTrans.Err = False Then
                                VarRf.Escribe(Me.User.Identity.Name, "IDAnden", txtIDAnden.Text)
                                VarRf.Escribe(Me.User.Identity.Name, "IDRecepcionTransporte", RecepTrans.IDRecepcionTransporte)
                                ' Los datos extras 
                                VarRf.Escribe(Me.User.Identity.Name, "Preingreso", "NO")
                                VarRf.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolProducto")

                                Me.ActiveForm = frmSolProducto
                            Else
                                Me.ActiveForm = frmError
                                lbl.Text = RecepTrans.ErrorStr
                            End If
                        Else
                            Me.ActiveForm = frmError
                            lbl.Text = "No hay documento(s) asociado(s) al anden seleccionado"
                        End If
                    Else
                        Me.ActiveForm = frmError
                        lbl.Text = RecepTrans.ErrorStr
                    End If
                Catch ex As Exception
                    Me.ActiveForm = frmError
                    lbl.Text = "Anden debe ser numérico."
                End Try
            Else
                Me.ActiveForm = frmError
                lbl.Text = "Ingresa un Anden"
            End If
        Else
            Me.ActiveForm = frmError
        End If
        txtIDAnden.Text = Nothing

        VarRf = Nothing
        RecepTrans = Nothing
    End Sub

    ''' <summary>
    ''' Leaving from the first step discards all of the user's stored variables through _goBack and
    ''' returns to the menu.
    ''' </summary>
    Sub cmdCancelaAnden_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If controlDePantallas("frmSolAnden") Then
            _goBack()
        Else
            Me.ActiveForm = frmError
        End If
    End Sub

#End Region

#Region "Seleccion de cantidad y fecha de caducidad, lote fabricante, proveedor"
    ''' <summary>
    ''' Loads the receiving configuration for the stored warehouse, receiving type and product, then
    ''' shows or hides the lot, expiry, ordered-quantity and pack fields of frmSolDatos. It must run
    ''' after IDTipoIngreso and IDProducto have been stored for the chosen line. It also stores
    ''' FactorCaducidad and AplicaFactorCaducidad, which cmdAceptaDatos_Click and
    ''' _ValidaFechaCaducidad read later. When the configuration lookup fails nothing changes, so
    ''' the fields keep the visibility they had for the previous product.
    ''' </summary>
    Private Sub _MuestraDatosIngreso()
        Dim lblFechaCaducidad As Label = panelSolDatos.Content.FindControl("lblFechaCaducidad")
        Dim lblLoteFabricante As Label = panelSolDatos.Content.FindControl("lblLoteFabricante")
        Dim lblLoteProveedor As Label = panelSolDatos.Content.FindControl("lblLoteProveedor")
        Dim txtLoteProveedor As TextBox = panelSolDatos.Content.FindControl("txtLoteProveedor")
        Dim txtLoteFabricante As TextBox = panelSolDatos.Content.FindControl("txtLoteFabricante")
        Dim txtFechaCaducidad As TextBox = panelSolDatos.Content.FindControl("txtFechaCaducidad")
        Dim txtCantidad As TextBox = panelSolDatos.Content.FindControl("txtCantidad")
        Dim lblCajaXConjunto As Label = panelSolDatos.Content.FindControl("lblCajaXConjunto")
        Dim lblUnidadXCaja As Label = panelSolDatos.Content.FindControl("lblUnidadXCaja")
        Dim lblCamaConjunto As Label = panelSolDatos.Content.FindControl("lblCamaConjunto")
        Dim lbl6 As Label = panelSolDatos.Content.FindControl("label6")
        Dim lbl9 As Label = panelSolDatos.Content.FindControl("label9")
        Dim lbl13 As Label = panelSolDatos.Content.FindControl("label13")
        Dim lbl3 As Label = panelSolDatos.Content.FindControl("label3")

        Dim lblCantidadPedida As Label = panelSolDatos.Content.FindControl("lblCantidadPedida")
        Dim ConfiguracionI As New ConfiguracionIngreso_Class
        Dim VarRF As New VariablesRF_Class

        ConfiguracionI.IDBodega = VarRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        ConfiguracionI.IDCompania = Session("Cia")
        ' IDTipoIngreso and IDProducto were written from the selected line just before this method
        ' is called.
        ConfiguracionI.IDTipoIngreso = VarRF.ObtieneValor(Me.User.Identity.Name, "IDTipoIngreso")
        ConfiguracionI.IDProducto = VarRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        ConfiguracionI.SeleccionaProceso()
        If ConfiguracionI.Err = False Then
            ' Any value other than "NO" shows the field. _ValidaDatosIngreso makes it mandatory
            ' only when the value is "OB", so a visible field may still be left empty.
            If ConfiguracionI.VerificaLoteFabricante <> "NO" Then
                lblLoteFabricante.Visible = True
                txtLoteFabricante.Visible = True
            Else
                lblLoteFabricante.Visible = False
                txtLoteFabricante.Visible = False
            End If
            If ConfiguracionI.VerificaLoteProveedor <> "NO" Then
                lblLoteProveedor.Visible = True
                txtLoteProveedor.Visible = True
            Else
                lblLoteProveedor.Visible = False
                txtLoteProveedor.Visible = False
            End If
            If ConfiguracionI.VerificaFechaCaducidad <> "NO" Then
                lblFechaCaducidad.Visible = True
                txtFechaCaducidad.Visible = True
            Else
                lblFechaCaducidad.Visible = False
                txtFechaCaducidad.Visible = False
            End If
            ' Only an exact "NO" hides the ordered quantity and its caption; any other value shows
            ' them.
            If ConfiguracionI.MostrarDatosVerificacion = "NO" Then
                lblCantidadPedida.Visible = False
                lbl3.Visible = False
            Else
                lblCantidadPedida.Visible = True
                lbl3.Visible = True
            End If
            ' For "SINORIGEN", the pack values of the largest presentation are loaded into the
            ' labels and the quantity box is resized. Every other value hides the pack labels.
            If ConfiguracionI.SolicitaArmado = "SINORIGEN" Then
                _CargaArmados()
                lblCajaXConjunto.Visible = True
                lblUnidadXCaja.Visible = True
                lblCamaConjunto.Visible = True
                lbl6.Visible = True
                lbl9.Visible = True
                lbl13.Visible = True
                txtCantidad.Size = 10
            Else
                lblCajaXConjunto.Visible = False
                lblUnidadXCaja.Visible = False
                lblCamaConjunto.Visible = False
                lbl6.Visible = False
                lbl9.Visible = False
                lbl13.Visible = False
            End If

            ' Kept in the store so that cmdAceptaDatos_Click and _ValidaFechaCaducidad can read
            ' them back when the quantity is accepted.
            VarRF.Escribe(Me.User.Identity.Name, "FactorCaducidad", ConfiguracionI.FactorCaducidad)
            VarRF.Escribe(Me.User.Identity.Name, "AplicaFactorCaducidad", ConfiguracionI.AplicaFactorCaducidad)
        End If
        VarRF = Nothing
        ConfiguracionI = Nothing
    End Sub
    ''' <summary>
    ''' Product step. The typed code is first validated as a product of the company. Then the
    ''' products on the documents of the stored reception that match the code by ID, DUN14, EAN13 or
    ''' UPC128 are queried. More than one match lists them in olDetalleIngreso for the user to pick;
    ''' otherwise the receiving line for the resolved product is looked up, stored and shown on
    ''' frmSolDatos. FormaActual is not changed while the list is shown, and
    ''' cmdCancelaSeleccionaProducto_Click accepts either form name.
    ''' </summary>
    Sub cmdAceptaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lbl As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtIDProducto As TextBox = PanelSolProducto.Content.FindControl("txtIDProducto")
        Dim lblIDDocumentoIngreso As Label = panelSolDatos.Content.FindControl("lblIDDocumentoIngreso")
        Dim lblIDProducto As Label = panelSolDatos.Content.FindControl("lblIDProducto")
        Dim lblNombreProducto As Label = panelSolDatos.Content.FindControl("lblNombreProducto")
        Dim lblCantidadPedida As Label = panelSolDatos.Content.FindControl("lblCantidadPedida")
        Dim DoctoIng As New RecepcionDoctoIngreso_Class
        Dim lblCantidadR As Label = panelSolDatos.Content.FindControl("lblCantidadRecibida")
        Dim lblUnidad As Label = panelSolDatos.Content.FindControl("lblUnidad")
        Dim txtCantidadR As TextBox = panelSolDatos.Content.FindControl("txtCantidad")
        Dim olDetalleIngreso As ObjectList = PanelMuestraProducto.Content.FindControl("olDetalleIngreso")
        Dim VarRF As New VariablesRF_Class
        Dim proc As New Producto_Class
        Dim strPRoducto As String
        Dim ds As DataSet
        Dim DB As New DBNew_Class
        Dim strSql As String
        Dim idRecepcion As String
        Dim encontrado As Boolean

        If controlDePantallas("frmSolProducto") Then

            '1.- Buscar el Producto
            If txtIDProducto.Text.Trim <> Nothing Then
                ' ValidaProducto gives back the resolved product ID in strPRoducto. That ID, not
                ' the typed code, is used for the line lookup below.
                If proc.ValidaProducto(Session("Cia"), txtIDProducto.Text, strPRoducto, encontrado) Then

                    '2 .- Buscar las ordenes asociadas al anden 
                    idRecepcion = VarRF.ObtieneValor(Me.User.Identity.Name, "IDRecepcionTransporte")
                    ' The fragments are joined with vbTab or leading spaces, which act as the
                    ' separators between SQL keywords. Removing them would run clauses together.
                    strSql = "select DetI.IDProducto,P.Nombre"
                    strSql &= vbTab & "from RecepcionDoctoIngreso RDI"
                    strSql &= " inner join DocumentoIngreso DI on DI.iddocumentoingreso=RDI.iddocumentoingreso"
                    strSql &= " inner join DetalleIngreso DetI on DetI.iddocumentoingreso=DI.iddocumentoingreso and DetI.IDCompania=DI.IDCompania"
                    strSql &= vbTab & "inner join Producto P on DetI.IDProducto=P.IDProducto and DetI.IDCompania=P.IDCompania"
                    strSql = strSql & vbTab & "where RDI.IDRecepcionTransporte='" & Replace(idRecepcion, "'", "''") & "' and "
                    ' The same text is matched against four product codes, so a scan can be the
                    ' product ID or any of the three barcodes. Single quotes are doubled to keep
                    ' the value inside the string literal.
                    strSql = strSql & vbTab & "(P.IDProducto='" & Replace(txtIDProducto.Text, "'", "''") & "' or p.DUN14='" & Replace(txtIDProducto.Text, "'", "''") & "' or P.EAN13='" & Replace(txtIDProducto.Text, "'", "''") & "' or P.UPC128='" & Replace(txtIDProducto.Text, "'", "''") & "')"
                    strSql &= vbTab & "group by DetI.IDProducto,P.Nombre  "

                    ds = DB.ObtienConsulta(strSql)

                    ' Only more than one distinct product opens the list. Exactly one match or
                    ' none continues to the direct lookup with the product resolved above.
                    If ds.Tables(0).Rows.Count > 1 Then
                        olDetalleIngreso.DataSource = ds
                        olDetalleIngreso.DataBind()
                        VarRF.Escribe(Me.User.Identity.Name, "IDProducto", strPRoducto)
                        Me.ActiveForm = frmMuestraProducto

                    Else
                        '3.- Verificar si esta en la lista el producto
                        DoctoIng.IDRecepcionTransporte = VarRF.ObtieneValor(Me.User.Identity.Name, "IDRecepcionTransporte")
                        DoctoIng.IDDocumentoIngreso = VarRF.ObtieneValor(Me.User.Identity.Name, "IDDocumentoIngreso")
                        DoctoIng.IDProducto = strPRoducto

                        ' Only the first row of the result is used. If the product appears on
                        ' several lines of the reception, the first row returned decides the
                        ' document, the line and the quantities.
                        ds = DoctoIng.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcionXProducto)
                        If DoctoIng.Err = False Then
                            ' An empty DataSet and an empty table both mean the product is not on
                            ' the reception, and both give the same message.
                            If ds.Tables.Count > 0 Then
                                If ds.Tables(0).Rows.Count > 0 Then
                                    '4.- Si esta guardar en varRF el IDProducto y el IDDocumentoIngreso
                                    VarRF.Escribe(Me.User.Identity.Name, "IDProducto", strPRoducto)
                                    ' These writes must come before _MuestraDatosIngreso, because
                                    ' it reads IDTipoIngreso and IDProducto back from the store.
                                    ' DistribucionIngreso and IDDetalleIngreso are what
                                    ' AceptaDatos later uses to build its query.
                                    VarRF.Escribe(Me.User.Identity.Name, "NombreProducto", proc.Nombre)
                                    VarRF.Escribe(Me.User.Identity.Name, "IDDocumentoIngreso", ds.Tables(0).Rows(0).Item("IDDocumentoIngreso"))
                                    VarRF.Escribe(Me.User.Identity.Name, "IDDetalleIngreso", ds.Tables(0).Rows(0).Item("IDDetalleIngreso"))
                                    VarRF.Escribe(Me.User.Identity.Name, "CantidadPedida", ds.Tables(0).Rows(0).Item("CantidadPedida"))
                                    VarRF.Escribe(Me.User.Identity.Name, "CantidadRecibida", ds.Tables(0).Rows(0).Item("CantidadRecibida"))
                                    VarRF.Escribe(Me.User.Identity.Name, "CantidadPendiente", ds.Tables(0).Rows(0).Item("CantidadPendiente"))
                                    VarRF.Escribe(Me.User.Identity.Name, "DistribucionIngreso", ds.Tables(0).Rows(0).Item("DistribucionIngreso"))
                                    VarRF.Escribe(Me.User.Identity.Name, "IDTipoIngreso", ds.Tables(0).Rows(0).Item("IDTipoIngreso"))
                                    lblIDDocumentoIngreso.Text = ds.Tables(0).Rows(0).Item("IDDocumentoIngreso")
                                    lblIDProducto.Text = strPRoducto
                                    lblNombreProducto.Text = proc.Nombre
                                    lblCantidadPedida.Text = ds.Tables(0).Rows(0).Item("CantidadPedida")
                                    lblCantidadR.Text = ds.Tables(0).Rows(0).Item("CantidadRecibida")
                                    txtCantidadR.Text = Nothing
                                    ' Shows the product's receiving unit of measure as returned by
                                    ' UnidadProducto.
                                    lblUnidad.Text = UnidadProducto(strPRoducto)
                                    _MuestraDatosIngreso()
                                    ' Written after the fields are prepared, so a resumed session
                                    ' lands on frmSolDatos with the line data already in the
                                    ' store.
                                    VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolDatos")
                                    Me.ActiveForm = frmSolDatos
                                Else
                                    lbl.Text = "El Anden no contiene un documento de ingreso con el producto " & strPRoducto
                                    Me.ActiveForm = frmError
                                End If
                            Else
                                lbl.Text = "El Anden no contiene un documento de ingreso con el producto " & strPRoducto
                                ' 5.- Si no esta avisar  mostrar mensaje de error 
                                Me.ActiveForm = frmError
                            End If
                        Else
                            lbl.Text = DoctoIng.ErrorStr
                            Me.ActiveForm = frmError
                        End If
                    End If
                Else
                    lbl.Text = "El producto es incorrecto o no existe"
                    Me.ActiveForm = frmError
                End If
            Else
                lbl.Text = "Ingresar producto"
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If
        ' Cleared on every outcome, so the next scan starts from an empty box.
        txtIDProducto.Text = Nothing

        proc = Nothing
        VarRF = Nothing
        DoctoIng = Nothing

    End Sub

    ''' <summary>
    ''' Goes back to the dock step. The dock and reception are removed so a new dock must be chosen;
    ''' Preingreso stays until the next dock or folio overwrites it.
    ''' </summary>
    Sub cmdCancelaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim VarRF As New VariablesRF_Class
        If controlDePantallas("frmSolProducto") Then
            VarRF.Elimina(Me.User.Identity.Name, "IDAnden")
            VarRF.Elimina(Me.User.Identity.Name, "IDRecepcionTransporte")
            VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolAnden")
            Me.ActiveForm = frmSolAnden
        Else
            Me.ActiveForm = frmError
        End If
        VarRF = Nothing
    End Sub
#End Region

#Region "Seleccion armado"
    ' Llena combo de armados de la bodega cuando el valor SolicitaArmado=SINORIGEN
    Private Sub _CargaArmados()
        ' Fills the pack labels (cases per set, units per case, layers) from the first row of the
        ' largest presentation (Armado_Class MaxPresentacion) for the company and the stored
        ' product. Errors only set the error label text; the active form is not switched here.
        Dim lblErrorStr As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim lblarmado As Label = panelSolDatos.Content.FindControl("lblarmado")
        Dim lblarmadoid As Label = panelSolDatos.Content.FindControl("lblarmadoid")
        Dim lblCajaXConjunto As Label = panelSolDatos.Content.FindControl("lblCajaXConjunto")
        Dim lblUnidadXCaja As Label = panelSolDatos.Content.FindControl("lblUnidadXCaja")
        Dim lblCamaConjunto As Label = panelSolDatos.Content.FindControl("lblCamaConjunto")
        Dim lblPesoContenedor As Label = panelSolDatos.Content.FindControl("lblPesoContenedor")
        Dim VariablesRF As New VariablesRF_Class
        Dim ArmadoC As New Armado_Class
        Dim Result As DataSet

        'obtiene la bodega con la que firmo el usuario
        VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        ' The warehouse is only checked for presence. The armado query below is filtered by
        ' company and product only.
        If Not VariablesRF.Err And VariablesRF.Valor <> Nothing Then
            Dim IDCompania As Long = CLng(Session("Cia"))
            Dim IDProducto As String = Trim(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto"))

            ArmadoC.IDCompania = IDCompania.ToString
            ArmadoC.IDProducto = IDProducto
            Try
                ' An exception from the call or from reading the columns below falls into the
                ' Catch.
                Result = ArmadoC.Selecciona(Armado_Class.TipoConsulta.MaxPresentacion)
                If Not ArmadoC.Err Then
                    If Result.Tables(0).Rows.Count > 0 Then
                        ' obtinene el primeros armados para la bodega ya que por presentacion solo es el de cama mayo a 1
                        lblCajaXConjunto.Text = Result.Tables(0).Rows(0)("CajaXConjunto")
                        lblUnidadXCaja.Text = Result.Tables(0).Rows(0)("UnidadXCaja")
                        lblCamaConjunto.Text = Result.Tables(0).Rows(0)("CamaConjunto")
                    End If
                End If
            Catch err As Exception
                ' Debugger.Break fires only when a debugger is attached, so in normal runs the
                ' error is reported only through the label.
                lblErrorStr.Text = err.Message
                ' Puede existir error en el armado y se requiere notificar a personal de soporte, pantalla de armados
                If Debugger.IsAttached Then Debugger.Break()
            End Try
        Else
            lblErrorStr.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        ArmadoC = Nothing
        VariablesRF = Nothing

        ' Result is Nothing when the warehouse check failed or Selecciona threw, hence the guard
        ' before Dispose.
        If Not (Result Is Nothing) Then
            Result.Dispose()

            Result = Nothing
        End If
    End Sub
#End Region

#Region "Ingreso por Productos"
    ''' <summary>
    ''' Handles the select command of the product list. Field 0 of the chosen item is taken as the
    ''' product ID and field 1 as its name. The receiving line is looked up for the stored reception
    ''' and document exactly as in cmdAceptaProducto_Click, and on success the same variables are
    ''' stored and frmSolDatos is shown. Unlike the button handlers, it does not call
    ''' controlDePantallas.
    ''' </summary>
    Sub olDetalleIngreso_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim DoctoIng As New RecepcionDoctoIngreso_Class
        Dim lblIDDocumentoIngreso As Label = panelSolDatos.Content.FindControl("lblIDDocumentoIngreso")
        Dim lblIDProducto As Label = panelSolDatos.Content.FindControl("lblIDProducto")
        Dim lblNombreProducto As Label = panelSolDatos.Content.FindControl("lblNombreProducto")
        Dim lblCantidadPedida As Label = panelSolDatos.Content.FindControl("lblCantidadPedida")
        Dim lblUnidad As Label = panelSolDatos.Content.FindControl("lblUnidad")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim lblCantidadR As Label = panelSolDatos.Content.FindControl("lblCantidadRecibida")
        Dim txtCantidadR As TextBox = panelSolDatos.Content.FindControl("txtCantidad")
        Dim VarRF As New VariablesRF_Class
        Dim proc As New Producto_Class
        Dim PresentacionProd As String

        If e.CommandName = "Seleccionar" Then
            PresentacionProd = Trim(e.ListItem.Item(0))
            Dim prent As String = Trim(e.ListItem.Item(1))

            DoctoIng.IDRecepcionTransporte = VarRF.ObtieneValor(Me.User.Identity.Name, "IDRecepcionTransporte")
            DoctoIng.IDDocumentoIngreso = VarRF.ObtieneValor(Me.User.Identity.Name, "IDDocumentoIngreso")
            DoctoIng.IDProducto = PresentacionProd

            Dim ds As DataSet
            ' Same lookup and first-row rule as the single-match branch of
            ' cmdAceptaProducto_Click.
            ds = DoctoIng.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcionXProducto)

            If DoctoIng.Err = False Then
                If ds.Tables.Count > 0 Then
                    If ds.Tables(0).Rows.Count > 0 Then
                        '4.- Si esta guardar en varRF el IDProducto y el IDDocumentoIngreso
                        VarRF.Escribe(Me.User.Identity.Name, "IDProducto", Trim(e.ListItem.Item(0)))
                        VarRF.Escribe(Me.User.Identity.Name, "NombreProducto", Trim(e.ListItem.Item(1)))
                        VarRF.Escribe(Me.User.Identity.Name, "IDDocumentoIngreso", ds.Tables(0).Rows(0).Item("IDDocumentoIngreso"))
                        VarRF.Escribe(Me.User.Identity.Name, "IDDetalleIngreso", ds.Tables(0).Rows(0).Item("IDDetalleIngreso"))
                        VarRF.Escribe(Me.User.Identity.Name, "CantidadPedida", ds.Tables(0).Rows(0).Item("CantidadPedida"))
                        VarRF.Escribe(Me.User.Identity.Name, "CantidadRecibida", ds.Tables(0).Rows(0).Item("CantidadRecibida"))
                        VarRF.Escribe(Me.User.Identity.Name, "CantidadPendiente", ds.Tables(0).Rows(0).Item("CantidadPendiente"))
                        VarRF.Escribe(Me.User.Identity.Name, "DistribucionIngreso", ds.Tables(0).Rows(0).Item("DistribucionIngreso"))
                        VarRF.Escribe(Me.User.Identity.Name, "IDTipoIngreso", ds.Tables(0).Rows(0).Item("IDTipoIngreso"))
                        lblIDDocumentoIngreso.Text = ds.Tables(0).Rows(0).Item("IDDocumentoIngreso")
                        lblIDProducto.Text = PresentacionProd
                        lblNombreProducto.Text = prent
                        lblCantidadPedida.Text = ds.Tables(0).Rows(0).Item("CantidadPedida")
                        lblCantidadR.Text = ds.Tables(0).Rows(0).Item("CantidadRecibida")
                        txtCantidadR.Text = Nothing
                        lblUnidad.Text = UnidadProducto(PresentacionProd)
                        ' Runs after the writes above because it reads IDTipoIngreso and
                        ' IDProducto from the store.
                        _MuestraDatosIngreso()
                        VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolDatos")
                        Me.ActiveForm = frmSolDatos
                    Else
                        lblErrorMsg.Text = "El Anden no contiene un documento de ingreso con el producto " & PresentacionProd
                        Me.ActiveForm = frmError
                    End If
                Else
                    lblErrorMsg.Text = "El Anden no contiene un documento de ingreso con el producto " & PresentacionProd
                    ' 5.- Si no esta avisar  mostrar mensaje de error 
                    Me.ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = DoctoIng.ErrorStr
                Me.ActiveForm = frmError
            End If
        End If
        VarRF = Nothing

    End Sub

    ''' <summary>
    ''' Handler for the list's show-commands event. The IndexOf check on the command name keeps the
    ''' select command from being added twice when the commands are shown again.
    ''' </summary>
    Public Sub addCommand(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olDetalleIngreso As ObjectList = PanelMuestraProducto.Content.FindControl("olDetalleIngreso")
        If olDetalleIngreso.Commands.IndexOf(cmdSelProducto.Name) < 0 Then
            olDetalleIngreso.Commands.Add(cmdSelProducto)
        End If
    End Sub


    Sub cmdCancelaSeleccionaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim VarRF As New VariablesRF_Class

        ' Both names are accepted because cmdAceptaProducto_Click leaves FormaActual at
        ' frmSolProducto while the list is shown. VB's Or evaluates both checks, so a mismatch on
        ' the first still writes the out-of-sequence text to the error label; the form set below
        ' then replaces the one that the failed check activated.
        If controlDePantallas("frmMuestraProducto") Or controlDePantallas("frmSolProducto") Then
            VarRF.IDUsuario = Me.User.Identity.Name
            VarRF.NombreVariable = "IDProducto"
            VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            VarRF.NombreVariable = "NombreProducto"
            VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolProducto")
            Me.ActiveForm = frmSolProducto
        Else
            Me.ActiveForm = frmError
        End If
        VarRF = Nothing
    End Sub
#End Region

#Region "Funciones Generales"

    ''' <summary>
    ''' Returns the product's receiving unit (IDUnidadMedidaIngreso), found through the
    ''' UnidadProducto row the product points to. The product ID has its single quotes doubled for
    ''' the literal.
    ''' </summary>
    Function UnidadProducto(ByVal prod As String) As String
        Dim DB As New DBNew_Class
        Dim Strsql As String
        Strsql = "select up.IDUnidadMedidaIngreso from producto p"
        Strsql &= vbTab & " inner join UnidadProducto up on p.IDUnidadProducto=up.IDUnidadProducto "
        Strsql = Strsql & " where p.IDProducto='" & Replace(prod, "'", "''") & "'"
        Return DB.ObtienePrimerDato(Strsql)
    End Function

    ''' <summary>
    ''' Checks that every field the configuration marks "OB" is filled, and that a mandatory expiry
    ''' passes both IsDate and ValidaFecha. Each failed check overwrites the error label, so only
    ''' the last failure's message shows while the result is False if any check failed. For example,
    ''' with both lots mandatory and missing, the lot-fabricante message is shown. When the
    ''' configuration lookup fails, every check is skipped and True is returned; the caller switches
    ''' to frmError on False.
    ''' </summary>
    Private Function _ValidaDatosIngreso() As Boolean
        Dim ValidaDatos As Boolean = True
        Dim lblFechaCaducidad As Label = panelSolDatos.Content.FindControl("lblFechaCaducidad")
        Dim lblLoteFabricante As Label = panelSolDatos.Content.FindControl("lblLoteFabricante")
        Dim lblLoteProveedor As Label = panelSolDatos.Content.FindControl("lblLoteProveedor")
        Dim txtLoteProveedor As TextBox = panelSolDatos.Content.FindControl("txtLoteProveedor")
        Dim txtLoteFabricante As TextBox = panelSolDatos.Content.FindControl("txtLoteFabricante")
        Dim txtFechaCaducidad As TextBox = panelSolDatos.Content.FindControl("txtFechaCaducidad")
        Dim lbl As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim configuracion As New ConfiguracionIngreso_Class
        Dim VarRF As New VariablesRF_Class


        ' Unlike _MuestraDatosIngreso, no product is set here, so the rules come from warehouse,
        ' company and receiving type only.
        configuracion.IDBodega = VarRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        configuracion.IDCompania = Session("Cia")
        configuracion.IDTipoIngreso = VarRF.ObtieneValor(Me.User.Identity.Name, "IDTipoIngreso")
        configuracion.SeleccionaProceso()

        ' The expiry text is normalised through ObtieneCaducidad before any check, and the
        ' normalised text stays in the box. AceptaDatos and _ValidaFechaCaducidad therefore see
        ' the converted value.
        If Not txtFechaCaducidad.Text.Trim = Nothing Then
            txtFechaCaducidad.Text = ObtieneCaducidad(txtFechaCaducidad.Text.Trim, Nothing)
        End If
        If configuracion.Err = False Then
            ' verificaLoteProveedor = OB Cuando es obligatorio el lote proveedor
            If configuracion.VerificaLoteProveedor = "OB" Then
                If txtLoteProveedor.Text = Nothing Then
                    lbl.Text = "Debe ingresar el lote proveedor"
                    ValidaDatos = False
                End If
            End If
            ' verificaLoteFabricante = OB cuando es obligatorio el lote fabricante
            If configuracion.VerificaLoteFabricante = "OB" Then
                If txtLoteFabricante.Text = Nothing Then
                    lbl.Text = "Debe ingresar el lote fabricante"
                    ValidaDatos = False
                End If
            End If

            ' verificaFechaCaducidad = OB cuando es obligatorio la caducidad
            If configuracion.VerificaFechaCaducidad = "OB" Then
                If txtFechaCaducidad.Text = Nothing Then
                    lbl.Text = "Debe ingresar la fecha de caducidad"
                    ValidaDatos = False
                Else
                    ' A mandatory expiry must pass IsDate and then ValidaFecha; either failure
                    ' gives the same format message.
                    If IsDate(txtFechaCaducidad.Text) Then
                        If Not ValidaFecha(txtFechaCaducidad.Text) Then
                            lbl.Text = "Formato de fecha caducidad incorrecta."
                            ValidaDatos = False
                        End If
                    Else
                        lbl.Text = "Formato de fecha caducidad incorrecta."
                        ValidaDatos = False
                    End If
                End If
            End If
        End If
        configuracion = Nothing
        Return ValidaDatos

    End Function

    ''' <summary>
    ''' Compares the entered expiry with two limits counted from today. The factor date is today
    ''' plus FactorCaducidad percent of the product's DiasCaducidad, and the short-life date is
    ''' today plus the full DiasCaducidad. An expiry before the factor date is rejected, one between
    ''' the two limits moves to frmAutorizacion for a supervisor, and one on or after the short-life
    ''' date passes. For example, with FactorCaducidad 50 and 200 days, an expiry 80 days out is
    ''' rejected, 150 days out asks for authorization and 250 days out is accepted. Whenever it
    ''' returns False, it has already set the form itself.
    ''' </summary>
    Private Function _ValidaFechaCaducidad() As Boolean
        Dim txtFechaCaducidad As TextBox = panelSolDatos.Content.FindControl("txtFechaCaducidad")
        Dim lbl As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim ValidaFechaCaducidad As Boolean = True
        Dim db As New DBNew_Class
        Dim strSql As String
        Dim FechaCad As Date
        Dim idProd As String
        Dim diasCad As Integer
        Dim FechaFactor As Date
        Dim DiasCaduCorto As Integer
        Dim FechaCaducidadCorto As Date
        Dim VarRF As New VariablesRF_Class


        idProd = VarRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")

        If txtFechaCaducidad.Text <> Nothing Then
            If ValidaFecha(txtFechaCaducidad.Text) Then

                ' The text is converted to a Date implicitly with the current culture, after
                ' ValidaFecha has accepted it.
                FechaCad = txtFechaCaducidad.Text
                diasCad = VarRF.ObtieneValor(Me.User.Identity.Name, "FactorCaducidad")

                strSql = " select DiasCaducidad from producto p inner join Caducidad c on p.IDCaducidad=c.IDCaducidad where p.idproducto='" & Replace(idProd, "'", "''") & "'"
                DiasCaduCorto = db.ObtienePrimerDato(strSql)
                strSql = Nothing

                ' The percentage and the days are multiplied inside DATEADD by the server. With 50
                ' and 200 the expression is 0.5 * 200, that is, 100 days after the server's
                ' current date.
                strSql = " select dateadd(day," & (diasCad / 100) & " * " & DiasCaduCorto & ",getdate())FechaFactor"
                FechaFactor = db.ObtienePrimerDato(strSql)
                strSql = Nothing

                strSql = " select DATEADD(day," & DiasCaduCorto & ",getdate()) FechaCaducidad"
                FechaCaducidadCorto = db.ObtienePrimerDato(strSql)
                strSql = Nothing

                ' CDate(Nothing) is the default Date value. ConvierteFecha is applied only to a
                ' limit that differs from it.
                If FechaFactor <> CDate(Nothing) Then
                    FechaFactor = ConvierteFecha(FechaFactor)
                End If

                If FechaCaducidadCorto <> CDate(Nothing) Then
                    FechaCaducidadCorto = ConvierteFecha(FechaCaducidadCorto)
                End If
                'valido si la fecha caducidad es mayor a la fecha del factor y si no es fin
                If FechaCad < FechaFactor Then
                    ' Only an expiry strictly earlier than the factor date is rejected; one
                    ' exactly on the factor date goes on to the short-life test.
                    lbl.Text = "La fecha caducidad es menor a la fecha factor aceptable."
                    Me.ActiveForm = frmError
                    ValidaFechaCaducidad = False

                ElseIf FechaCad < FechaCaducidadCorto Then
                    ' FormaActual becomes frmAutorizacion so the supervisor form survives a new
                    ' request. cmdAceptaUsuario_Click continues from there, and
                    ' cmdCancelaUsuario_Click goes back to frmSolDatos.
                    VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmAutorizacion")
                    Me.ActiveForm = frmAutorizacion
                    ValidaFechaCaducidad = False
                Else
                    ValidaFechaCaducidad = True
                End If
            Else
                lbl.Text = "El formato fecha es: (dd/mm/aaaa)."
                Me.ActiveForm = frmError
                ValidaFechaCaducidad = False
            End If
        Else
            lbl.Text = "Falta fecha caducidad."
            Me.ActiveForm = frmError
            ValidaFechaCaducidad = False
        End If

        Return ValidaFechaCaducidad
    End Function

    ''' <summary>
    ''' Quantity step. It requires a numeric quantity and the configured mandatory fields. The
    ''' expiry limits are checked only when the expiry box is visible and the stored
    ''' AplicaFactorCaducidad is "SI". When everything passes, AceptaDatos records the receipt; when
    ''' the expiry check fails, that check has already chosen frmError or frmAutorizacion, so
    ''' nothing is set here.
    ''' </summary>
    Sub cmdAceptaDatos_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtCantidadR As TextBox = panelSolDatos.Content.FindControl("txtCantidad")
        Dim lbl As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtLoteProveedor As TextBox = panelSolDatos.Content.FindControl("txtLoteProveedor")
        Dim txtLoteFabricante As TextBox = panelSolDatos.Content.FindControl("txtLoteFabricante")
        Dim txtFechaCaducidad As TextBox = panelSolDatos.Content.FindControl("txtFechaCaducidad")
        Dim VarRF As New VariablesRF_Class
        Dim DB As New DBNew_Class
        Dim ValidaFechasOK As Boolean = False

        ' The Session flag is set before any check, so it is "SI" even when validation fails.
        Session("ImpresionIngreso") = "SI"
        If controlDePantallas("frmSolDatos") Then
            Dim distIng As String = VarRF.ObtieneValor(Me.User.Identity.Name, "DistribucionIngreso")
            Dim idAnden As Long = VarRF.ObtieneValor(Me.User.Identity.Name, "IDAnden")
            Dim idBodega As Long = VarRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
            Dim idDocIng As String = VarRF.ObtieneValor(Me.User.Identity.Name, "IDDocumentoIngreso")


            ' IsNumeric accepts decimals, so fractional quantities reach AceptaDatos, which works
            ' with Double.
            If IsNumeric(txtCantidadR.Text) Then
                'Validamos los datos necesarios para el ingreso
                If _ValidaDatosIngreso() Then
                    'Si se tiene que validar la fecha
                    If txtFechaCaducidad.Visible And VarRF.ObtieneValor(Me.User.Identity.Name, "AplicaFactorCaducidad") = "SI" Then
                        ValidaFechasOK = _ValidaFechaCaducidad()
                    Else
                        ValidaFechasOK = True
                    End If

                    'Si todo es correcto
                    If ValidaFechasOK = True Then

                        'Realizamos los movimientos necesarios
                        AceptaDatos()


                    End If
                Else
                    Me.ActiveForm = frmError
                End If
            Else
                lbl.Text = "La cantidad debe ser numerica"
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If
        VarRF = Nothing

    End Sub

    ''' <summary>
    ''' Returns from the quantity step to the product prompt, deleting the chosen product's line
    ''' data and clearing the inputs. The dock, the reception and Preingreso are kept so another
    ''' product can be scanned on the same dock. IDTipoIngreso is not among the variables deleted
    ''' here, unlike in AceptaDatos.
    ''' </summary>
    Sub cmdCancelaDatos_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim VarRF As New VariablesRF_Class

        If controlDePantallas("frmSolDatos") Then
            VarRF.IDUsuario = Me.User.Identity.Name
            VarRF.NombreVariable = "IDProducto"
            VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            VarRF.NombreVariable = "NombreProducto"
            VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            VarRF.NombreVariable = "IDDocumentoIngreso"
            VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            VarRF.NombreVariable = "IDDetalleIngreso"
            VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            VarRF.NombreVariable = "CantidadPedida"
            VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            VarRF.NombreVariable = "CantidadRecibida"
            VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            VarRF.NombreVariable = "CantidadPendiente"
            VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            VarRF.NombreVariable = "DistribucionIngreso"
            VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            ' Only the text boxes are cleared; the labels keep the last product's values until the
            ' next product fills them.
            _LimpiaControles("frmSolDatos")
            VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolProducto")
            Me.ActiveForm = frmSolProducto
        Else
            Me.ActiveForm = frmError
        End If

        VarRF = Nothing
    End Sub
#End Region

#Region "Login y aceptar datos"

    ''' <summary>
    ''' Supervisor authorization. The user ID is upper-cased before login and the password is passed
    ''' as typed. This handler does not call controlDePantallas.
    ''' </summary>
    Sub cmdAceptaUsuario_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtIDUsuario As TextBox = panelAutorizacion.Content.FindControl("txtIDUsuario")
        Dim txtPass As TextBox = panelAutorizacion.Content.FindControl("txtContrasena")
        Dim strIDUsuario As String = UCase(txtIDUsuario.Text)
        Dim strIDPAss As String = txtPass.Text
        ra_LogIn(strIDUsuario, strIDPAss)

    End Sub

    ''' <summary>
    ''' Leaves the authorization form without recording anything and makes frmSolDatos the stored
    ''' step again.
    ''' </summary>
    Sub cmdCancelaUsuario_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim VarRF As New VariablesRF_Class

        If controlDePantallas("frmAutorizacion") Then
            VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolDatos")
            Me.ActiveForm = frmSolDatos
        Else
            Me.ActiveForm = frmError
        End If
        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' Logs the supervisor in with _LogIn, then requires UsuarioBodegaCompania.EsSupervisor = "SI"
    ''' for that user in the stored warehouse and the session company. Only then does AceptaDatos
    ''' run, without repeating _ValidaDatosIngreso or _ValidaFechaCaducidad, which already ran
    ''' before this form was reached. Any status other than okPassword shows one fixed message.
    ''' </summary>
    Private Sub ra_LogIn(ByVal _Usr As String, ByVal _Password As String)
        Dim db As New DBNew_Class
        Dim buscaPermiso As String
        Dim rs As Long
        Dim lbl As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim VarRF As New VariablesRF_Class

        ' Only status 1 (okPassword) continues; 0 and -1 both fall through to the password
        ' message.
        rs = _LogIn(_Usr, _Password)
        If rs = estatusLogIn.okPassword Then
            buscaPermiso = "select UBC.EsSupervisor from Usuario U"
            buscaPermiso &= "  inner join UsuarioBodegaCompania UBC on UBC.IDUsuario=U.IDUsuario"
            buscaPermiso = buscaPermiso & " where U.IDUsuario='" & Replace(_Usr, "'", "''") & "'"
            buscaPermiso = buscaPermiso & " and UBC.IDBodega=" & CLng(VarRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")) & " and UBC.IDCompania=" & CLng(Session("Cia"))
            ' Supervisor rights are checked per warehouse and company, so the same user can pass
            ' in one warehouse and fail in another.
            If db.ObtienePrimerDato(buscaPermiso) = "SI" Then
                AceptaDatos()
            Else
                lbl.Text = "El usuario no es supervisor."
                Me.ActiveForm = frmError
            End If

        Else
            lbl.Text = "Ocurrió un problema con su password, consulte a su administrador."
            Me.ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Only the success value is named. _LogIn also returns 0 for a wrong password or a refused
    ''' account, and -1 for an expired password.
    ''' </summary>
    Private Enum estatusLogIn
        okPassword = 1
    End Enum

    ''' <summary>
    ''' Checks the user's stored record: the state must be 1 or 2, the MD5 hash from
    ''' FormsAuthentication.HashPasswordForStoringInConfigFile must equal the stored value exactly,
    ''' and today must not be after FechaCaducidad. It returns 1, 0 or -1 and sets _Err and
    ''' _ErrorStr for failures. The hash comes out as upper-case hexadecimal, and = compares strings
    ''' case-sensitively under the default Option Compare Binary, so the stored value must use the
    ''' same case.
    ''' </summary>
    Private Function _LogIn(ByRef Usuario As String, ByRef pass As String) As Integer
        Dim usuarioC As New Usuario_Class
        Dim VarPC As New VariablesPC_Class
        Dim Status As Integer
        Dim passEnc As String
        Dim passDec As String

        usuarioC.IDUsuario = Usuario

        usuarioC.SeleccionaProceso()
        If Not usuarioC.Err Then
            ' States other than 1 and 2 are refused before the password is compared.
            If usuarioC.IDEstadoUsuario = 1 Or usuarioC.IDEstadoUsuario = 2 Then
                passDec = usuarioC.Password

                passEnc = FormsAuthentication.HashPasswordForStoringInConfigFile(pass, "MD5")

                If passDec = passEnc Then
                    ' A password whose expiry date is today still passes, because the test is <=.
                    If Today <= usuarioC.FechaCaducidad Then

                        _Err = False
                        Status = estatusLogIn.okPassword
                    Else
                        Status = -1
                        _Err = True
                        _ErrorStr = "El password esta vencido."
                    End If
                Else
                    Status = 0
                    _Err = True
                    _ErrorStr = "El password es incorrecto"
                End If
            Else
                ' Only state 3 gets its own message; any other refused state leaves _ErrorStr as
                ' it was.
                Select Case usuarioC.IDEstadoUsuario
                    Case 3
                        _ErrorStr = "El usuario esta bloqueado"
                End Select
                _Err = True
                Status = 0
            End If
        Else
            _Err = usuarioC.Err
            _ErrorStr = usuarioC.ErrorStr
            Status = 0
        End If
        Return Status

    End Function


    ''' <summary>
    ''' Records the receipt. It reloads the pending data of the stored line, taken from the
    ''' distribution rows when DistribucionIngreso is "SI" and otherwise from the detail line. Lot
    ''' and expiry come from the boxes when filled, or else from the line. It then walks the rows,
    ''' consuming the entered quantity: each row receives at most its pending amount and the rest
    ''' carries on to the next row. Each portion goes to RecibeCompleto with pack values chosen from
    ''' SolicitaArmado. When the last RecibeCompleto succeeds, the user returns to the dock prompt
    ''' (pre-receipt) or the product prompt and the line variables are deleted.
    ''' </summary>
    Private Sub AceptaDatos()
        Dim txtCantidadR As TextBox = panelSolDatos.Content.FindControl("txtCantidad")
        Dim lbl As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtLoteProveedor As TextBox = panelSolDatos.Content.FindControl("txtLoteProveedor")
        Dim txtLoteFabricante As TextBox = panelSolDatos.Content.FindControl("txtLoteFabricante")
        Dim txtFechaCaducidad As TextBox = panelSolDatos.Content.FindControl("txtFechaCaducidad")
        Dim VarRF As New VariablesRF_Class
        Dim DB As New DBNew_Class
        Dim rs As DataTable
        Dim i As Integer = 0
        Dim strSql As String
        Dim IDDetalleIngreso As String
        Dim IDEstadoCalidad As String
        Dim Cantidad As Double
        Dim LoteFabricante As String
        Dim LoteProveedor As String
        Dim FacturaOriginal As String
        Dim NumeroPartidaOriginal As Integer
        Dim FechaFactura As Date
        Dim FechaCaducidad As Date
        Dim Observacion As String
        Dim VerificacionAutomatica As String
        Dim UbicacionAutomatica As String
        Dim ConfirmacionAutomatica As String
        Dim IDNivelImpresionEtiqueta As Integer
        Dim IDTipoContenedor As Integer
        Dim IDArmado As Integer = -1
        Dim IDDestino As String = Nothing
        Dim CajaXConjunto As Long
        Dim UnidadXCaja As Double
        Dim TipoArmado As String
        Dim IDAnden As Long
        Dim IDBodega As Long
        Dim IDDocumentoIngreso As String
        Dim distIng As String
        Dim flag As Boolean = False

        ' Set here as well, so the supervisor path through ra_LogIn also marks the session.
        Session("ImpresionIngreso") = "SI"

        distIng = VarRF.ObtieneValor(Me.User.Identity.Name, "DistribucionIngreso")
        IDAnden = VarRF.ObtieneValor(Me.User.Identity.Name, "IDAnden")
        IDBodega = VarRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        IDDocumentoIngreso = VarRF.ObtieneValor(Me.User.Identity.Name, "IDDocumentoIngreso")

        ' Distribution mode joins DistribucionIngreso and Destino, giving one row per destination
        ' of the line ordered by D.IDPrioridad. Cantidad is that destination's pending quantity
        ' and CantidadDetalle the whole line's. Both queries take only lines with IDEstadoIngreso
        ' 1 or 2 that match the stored IDDetalleIngreso.
        If distIng = "SI" Then
            strSql = "SELECT DI.IDDetalleIngreso, ISNULL(DI.IDEstadoCalidad,ISNULL(CPI.IDEstadoCalidad,CI.IDEstadoCalidad))IDEstadoCalidad,  " & _
                     "     DistI.LoteFabricante, DistI.LoteProveedor, DI.NumeroPartidaOriginal, " & _
                     vbTab & "    DI.FacturaOriginal, DI.FechaFactura, DI.FechaCaducidad, DI.Observacion, " & _
                     "     DistI.CantidadPedida-IsNull(DistI.CantidadRecibida,0)Cantidad," & _
                     "     DI.CantidadPedida-IsNull(DI.CantidadRecibida,0)CantidadDetalle," & _
                     vbTab & "    ISNULL(CPI.VerificacionAutomatica,CI.VerificacionAutomatica)VerificacionAutomatica, " & _
                     vbTab & "    ISNULL(CPI.UbicacionAutomatica,CI.UbicacionAutomatica)UbicacionAutomatica, " & _
                     vbTab & "    ISNULL(CPI.ConfirmacionAutomatica,CI.ConfirmacionAutomatica)ConfirmacionAutomatica, " & _
                     vbTab & "    ISNULL(CPI.IDNivelImpresion,CI.IDNivelImpresion)IDNivelImpresionEtiqueta, " & _
                     vbTab & "    ISNULL(CPI.IDTipoContenedor,CI.IDTipoContenedor)IDTipoContenedor, " & _
                     vbTab & "    DI.CajaXConjunto, DI.UnidadXCaja, ISNULL(CPI.SolicitaArmado,CI.SolicitaArmado)SolicitaArmado," & _
                     "     DistI.IDDestino" & _
                     " FROM DocumentoIngreso DocI(NOLOCK)" & _
                     vbTab & "    INNER JOIN DetalleIngreso DI(NOLOCK)ON DocI.IDDocumentoIngreso=DI.IDDocumentoIngreso And DocI.IDCompania=DI.IDCompania" & _
                     vbTab & "    INNER JOIN DistribucionIngreso DistI(NOLOCK)ON DI.IDDocumentoIngreso=DistI.IDDocumentoIngreso And DocI.IDBodega=DistI.IDBodega And DI.IDDetalleIngreso=DistI.IDDetalleIngreso" & _
                     "     INNER JOIN Destino D(NOLOCK)ON DistI.IDDestino=D.IDDestino" & _
                     vbTab & "    INNER JOIN ConfiguracionIngreso CI(NOLOCK)ON DocI.IDBodega=CI.IDBodega AND DocI.IDCompania=CI.IDCompania And DocI.IDTipoIngreso=CI.IDTipoIngreso " & _
                     vbTab & "    LEFT JOIN ConfiguracionProductoIngreso CPI(NOLOCK)ON DocI.IDBodega=CPI.IDBodega AND DocI.IDCompania=CPI.IDCompania And DI.IDProducto=CPI.IDProducto" & _
                     " WHERE DocI.IDDocumentoIngreso='" & Replace(IDDocumentoIngreso, "'", "''") & "'" & _
                     vbTab & "    AND DocI.IDBodega=" & IDBodega & _
                     vbTab & "    AND DocI.IDCompania=" & Session("Cia") & _
                     vbTab & "    AND DI.IDEstadoIngreso IN (1,2)" & _
                     vbTab & "    AND DI.IDDetalleIngreso = " & VarRF.ObtieneValor(Me.User.Identity.Name, "IDDetalleIngreso") & _
                     vbTab & "ORDER BY D.IDPrioridad"
        Else
            ' Without distribution the query returns the stored detail line only, Cantidad is its
            ' pending quantity, and IDDestino is selected as NULL.
            strSql = "SELECT DI.IDDetalleIngreso, ISNULL(DI.IDEstadoCalidad,ISNULL(CPI.IDEstadoCalidad,CI.IDEstadoCalidad))IDEstadoCalidad,  " & _
                     "     DI.LoteFabricante, DI.LoteProveedor, DI.NumeroPartidaOriginal, " & _
                     vbTab & "    DI.FacturaOriginal, DI.FechaFactura, DI.FechaCaducidad, DI.Observacion, " & _
                     "     DI.CantidadPedida-IsNull(DI.CantidadRecibida,0)Cantidad," & _
                     vbTab & "    ISNULL(CPI.VerificacionAutomatica,CI.VerificacionAutomatica)VerificacionAutomatica, " & _
                     vbTab & "    ISNULL(CPI.UbicacionAutomatica,CI.UbicacionAutomatica)UbicacionAutomatica, " & _
                     vbTab & "    ISNULL(CPI.ConfirmacionAutomatica,CI.ConfirmacionAutomatica)ConfirmacionAutomatica, " & _
                     vbTab & "    ISNULL(CPI.IDNivelImpresion,CI.IDNivelImpresion)IDNivelImpresionEtiqueta, " & _
                     vbTab & "    ISNULL(CPI.IDTipoContenedor,CI.IDTipoContenedor)IDTipoContenedor, " & _
                     vbTab & "    DI.CajaXConjunto, DI.UnidadXCaja, ISNULL(CPI.SolicitaArmado,CI.SolicitaArmado)SolicitaArmado," & _
                     "     NULL IDDestino" & _
                     " FROM DocumentoIngreso DocI(NOLOCK)" & _
                     vbTab & "    INNER JOIN DetalleIngreso DI(NOLOCK)ON DocI.IDDocumentoIngreso=DI.IDDocumentoIngreso And DocI.IDCompania=DI.IDCompania" & _
                     vbTab & "    INNER JOIN ConfiguracionIngreso CI(NOLOCK)ON DocI.IDBodega=CI.IDBodega AND DocI.IDCompania=CI.IDCompania And DocI.IDTipoIngreso=CI.IDTipoIngreso " & _
                     vbTab & "    LEFT JOIN ConfiguracionProductoIngreso CPI(NOLOCK)ON DocI.IDBodega=CPI.IDBodega AND DocI.IDCompania=CPI.IDCompania And DI.IDProducto=CPI.IDProducto" & _
                     " WHERE DocI.IDDocumentoIngreso='" & Replace(IDDocumentoIngreso, "'", "''") & "'" & _
                     vbTab & "    AND DocI.IDBodega=" & IDBodega & _
                     vbTab & "    AND DocI.IDCompania=" & Session("Cia") & _
                     vbTab & "    AND DI.IDEstadoIngreso IN (1,2)" & _
                     vbTab & "    AND DI.IDDetalleIngreso = " & VarRF.ObtieneValor(Me.User.Identity.Name, "IDDetalleIngreso")
        End If

        rs = DB.ObtienConsulta(strSql).Tables(0)

        ' Zero rows, meaning no line in state 1 or 2 was found for this document, warehouse and
        ' company, is reported as nothing pending.
        If rs.Rows.Count > 0 Then
            For Each row As DataRow In rs.Rows
                ' Rows are read through the counter i, which is advanced at the end of each pass
                ' so it matches the row of the For Each.
                IDDetalleIngreso = rs.Rows(i).Item("IDDetalleIngreso")
                IDEstadoCalidad = rs.Rows(i).Item("IDEstadoCalidad")
                Cantidad = rs.Rows(i).Item("Cantidad")

                ' A filled box overrides the line's stored lot; otherwise a DBNull lot becomes
                ' Nothing.
                If txtLoteFabricante.Text <> Nothing Then LoteFabricante = txtLoteFabricante.Text Else LoteFabricante = IIf(rs.Rows(i).IsNull("LoteFabricante"), Nothing, rs.Rows(i).Item("LoteFabricante"))
                If txtLoteProveedor.Text <> Nothing Then LoteProveedor = txtLoteProveedor.Text Else LoteProveedor = IIf(rs.Rows(i).IsNull("LoteProveedor"), Nothing, rs.Rows(i).Item("LoteProveedor"))
                ' The expiry text here is the value that _ValidaDatosIngreso normalised through
                ' ObtieneCaducidad.
                If txtFechaCaducidad.Text <> Nothing Then FechaCaducidad = txtFechaCaducidad.Text Else FechaCaducidad = IIf(rs.Rows(i).IsNull("FechaCaducidad"), Nothing, rs.Rows(i).Item("FechaCaducidad"))

                FacturaOriginal = IIf(rs.Rows(i).IsNull("FacturaOriginal"), Nothing, rs.Rows(i).Item("FacturaOriginal"))
                FechaFactura = IIf(rs.Rows(i).IsNull("FechaFactura"), Nothing, rs.Rows(i).Item("FechaFactura"))
                NumeroPartidaOriginal = IIf(rs.Rows(i).IsNull("NumeroPartidaOriginal"), Nothing, rs.Rows(i).Item("NumeroPartidaOriginal"))
                Observacion = IIf(rs.Rows(i).IsNull("Observacion"), Nothing, rs.Rows(i).Item("Observacion"))

                ' These settings come from ConfiguracionProductoIngreso when the product has a row
                ' there, and otherwise from ConfiguracionIngreso, through the ISNULL fallbacks in
                ' the query.
                VerificacionAutomatica = rs.Rows(i).Item("VerificacionAutomatica")
                UbicacionAutomatica = rs.Rows(i).Item("UbicacionAutomatica")
                ConfirmacionAutomatica = rs.Rows(i).Item("ConfirmacionAutomatica")

                IDNivelImpresionEtiqueta = rs.Rows(i).Item("IDNivelImpresionEtiqueta")
                IDTipoContenedor = rs.Rows(i).Item("IDTipoContenedor")

                ' Always Nothing on the non-distribution path, because that query selects NULL.
                IDDestino = IIf(rs.Rows(i).IsNull("IDDestino"), Nothing, rs.Rows(i).Item("IDDestino"))

                TipoArmado = rs.Rows(i).Item("SolicitaArmado")

                If distIng = "SI" Then
                    ' On every row, the remaining entered quantity is compared with the whole
                    ' line's pending quantity. Example: the line has 100 pending, the destinations
                    ' have 20 and 15 pending, and 30 is entered. The first row records 20 and
                    ' leaves 10; the second row records 10 (less than its 15) and leaves 0, which
                    ' ends the loop. Entering 120 fails on the first row with "greater than
                    ' required".
                    If CDbl(rs.Rows(i).Item("CantidadDetalle")) >= CDbl(txtCantidadR.Text) Then
                        ' si la Cantidad de la distribucion > a la cantidad requerida
                        ' CantidadDistribucion = Cantidad Requerida

                        If Cantidad > txtCantidadR.Text Then
                            ' The text box serves as the running remainder. After this branch it
                            ' holds 0, because Cantidad was just set to its value.
                            Cantidad = txtCantidadR.Text
                            txtCantidadR.Text = txtCantidadR.Text - Cantidad
                        Else
                            txtCantidadR.Text = txtCantidadR.Text - Cantidad
                        End If

                    Else
                        lbl.Text = "La cantidad es mayor a la requerida"
                        Me.ActiveForm = frmError
                        Exit For
                    End If
                Else
                    ' Without distribution, the line must have at least the entered amount
                    ' pending. With 50 pending, entering 30 records 30, while entering 60 shows
                    ' the error and records nothing.
                    If Cantidad >= txtCantidadR.Text Then
                        Cantidad = txtCantidadR.Text
                        txtCantidadR.Text = txtCantidadR.Text - Cantidad
                    Else
                        lbl.Text = "La cantidad es mayor a la requerida"
                        Me.ActiveForm = frmError
                        Exit For
                    End If
                End If
                ' Chooses IDArmado and the pack values from SolicitaArmado. Branches that set
                ' IDArmado use -1, or -2 for SINORIGEN. UXCYCXC1, UXCIGUAL1 and unlisted values
                ' keep the IDArmado already held, which is -1 on the first row. A missing pack
                ' column becomes Nothing (0) unless the branch gives 1 or the quantity as a
                ' default.
                Select Case TipoArmado
                    Case "SI"
                        IDArmado = -1
                        CajaXConjunto = IIf(rs.Rows(i).IsNull("CajaXConjunto"), Nothing, rs.Rows(i).Item("CajaXConjunto"))
                        UnidadXCaja = IIf(rs.Rows(i).IsNull("UnidadXCaja"), Nothing, rs.Rows(i).Item("UnidadXCaja"))

                    Case "NO"
                        IDArmado = -1
                        CajaXConjunto = IIf(rs.Rows(i).IsNull("CajaXConjunto"), Nothing, rs.Rows(i).Item("CajaXConjunto"))
                        UnidadXCaja = IIf(rs.Rows(i).IsNull("UnidadXCaja"), Nothing, rs.Rows(i).Item("UnidadXCaja"))

                    Case "VARIABLE"
                        IDArmado = -1
                        CajaXConjunto = IIf(rs.Rows(i).IsNull("CajaXConjunto"), Nothing, rs.Rows(i).Item("CajaXConjunto"))
                        UnidadXCaja = IIf(rs.Rows(i).IsNull("UnidadXCaja"), Nothing, rs.Rows(i).Item("UnidadXCaja"))
                    Case "IGUALCANTIDAD"
                        IDArmado = -1
                        ' Each unit counts as its own case: receiving 12 gives 12 cases per set
                        ' with 1 unit per case.
                        CajaXConjunto = Cantidad
                        UnidadXCaja = 1
                    Case "UXCYCXC1"
                        'buscar el valor de unidad por caja
                        CajaXConjunto = IIf(rs.Rows(i).IsNull("CajaXConjunto"), 1, rs.Rows(i).Item("CajaXConjunto"))
                        UnidadXCaja = IIf(rs.Rows(i).IsNull("UnidadXCaja"), 1, rs.Rows(i).Item("UnidadXCaja"))
                    ' Example with no stored pack data and 12 units received: UXCIGUAL1 gives 12
                    ' cases of 1 unit, while the Case Else default gives 1 case of 12 units.
                    Case "UXCIGUAL1"
                        CajaXConjunto = IIf(rs.Rows(i).IsNull("CajaXConjunto"), Cantidad, rs.Rows(i).Item("CajaXConjunto"))
                        UnidadXCaja = IIf(rs.Rows(i).IsNull("UnidadXCaja"), 1, rs.Rows(i).Item("UnidadXCaja"))
                    ' -2 marks SINORIGEN. The pack values still come from the line, not from the
                    ' labels that _CargaArmados filled.
                    Case "SINORIGEN"
                        IDArmado = -2
                        CajaXConjunto = IIf(rs.Rows(i).IsNull("CajaXConjunto"), Nothing, rs.Rows(i).Item("CajaXConjunto"))
                        UnidadXCaja = IIf(rs.Rows(i).IsNull("UnidadXCaja"), Nothing, rs.Rows(i).Item("UnidadXCaja"))
                    Case Else
                        CajaXConjunto = IIf(rs.Rows(i).IsNull("CajaXConjunto"), 1, rs.Rows(i).Item("CajaXConjunto"))
                        UnidadXCaja = IIf(rs.Rows(i).IsNull("UnidadXCaja"), Cantidad, rs.Rows(i).Item("UnidadXCaja"))
                End Select


                ' flag is passed ByRef and reflects only the latest call, so the screen change
                ' below depends on the last portion recorded.
                RecibeCompleto(IDBodega, IDDocumentoIngreso, _
                               IDDetalleIngreso, IDEstadoCalidad, _
                               Cantidad, LoteFabricante, LoteProveedor, _
                               FacturaOriginal, FechaFactura, NumeroPartidaOriginal, _
                               FechaCaducidad, Observacion, VerificacionAutomatica, _
                               UbicacionAutomatica, ConfirmacionAutomatica, _
                               IDNivelImpresionEtiqueta, IDTipoContenedor, _
                               IDArmado, CajaXConjunto, UnidadXCaja, IDDestino, _
                               IDAnden, flag)

                ' The loop ends once the remainder in the box reaches 0 or less, so rows after the
                ' consumed quantity are not touched.
                i = i + 1
                'si ya no se qeuiere recibir mas el producto se sale del ciclo
                If txtCantidadR.Text <= 0 Then
                    Exit For
                End If
            Next

            ' flag is also False when the loop stopped on the quantity error before any call; the
            ' frmError set there then stays active.
            If flag = True Then
                ' After a pre-receipt the user goes back to the folio/dock prompt; otherwise the
                ' user stays on the same dock and scans the next product.
                If VarRF.ObtieneValor(Me.User.Identity.Name, "Preingreso") = "SI" Then
                    VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolAnden")
                    Me.ActiveForm = frmSolAnden
                Else
                    VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolProducto")
                    Me.ActiveForm = frmSolProducto
                End If
                _LimpiaControles("frmSolDatos")

                ' IDAnden, IDRecepcionTransporte and Preingreso are kept. IDDetalleIngreso is not
                ' deleted here and is overwritten when the next product is selected.
                VarRF.IDUsuario = Me.User.Identity.Name
                VarRF.NombreVariable = "IDProducto"
                VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
                VarRF.NombreVariable = "NombreProducto"
                VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
                VarRF.NombreVariable = "IDDocumentoIngreso"
                VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
                VarRF.NombreVariable = "CantidadPedida"
                VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
                VarRF.NombreVariable = "CantidadRecibida"
                VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
                VarRF.NombreVariable = "CantidadPendiente"
                VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
                VarRF.NombreVariable = "DistribucionIngreso"
                VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
                VarRF.NombreVariable = "IDTipoIngreso"
                VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            End If
        Else
            ' Also the outcome when the stored document or line does not belong to this session's
            ' warehouse and company.
            lbl.Text = "No hay cantidad pendiente por recibir para el producto."
            Me.ActiveForm = frmError
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Ends the process and leaves for the menu.
    ''' </summary>
    Private Sub _goBack()
        Dim vRF As New VariablesRF_Class

        vRF.IDUsuario = Me.User.Identity.Name
        ' Deleting by user also removes FormaActual and URL, so the process cannot be resumed from
        ' the stored step.
        vRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=AndenPatio")
    End Sub

    ''' <summary>
    ''' Same sequence check as controlDePantallas, plus a check that the stored URL is this page. On
    ''' failure it only sets the error message and does not switch forms.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim VarRF As New VariablesRF_Class
        Dim lbl As Label = PanelError.Content.FindControl("lblErrorMsg")


        ' A different stored URL means the user's current process belongs to another page.
        If VarRF.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/Ingreso/ra_IngresoXProducto.aspx" Then
            VarRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla = VarRF.Valor Then
                _ValidaForma = True
            Else
                lbl.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                _ValidaForma = False
            End If
        Else
            lbl.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _ValidaForma = False
        End If
        VarRF = Nothing

    End Function


#Region "Funciones y SUbrutinas de Operatividad"


    ''' <summary>
    ''' Calls Seguridad_Class.Valida for the user and Session("Rol") with fixed numeric arguments,
    ''' and records the outcome as PermisoModulo "SI" or "NO". It returns False on refusal, with a
    ''' longer message when InicioProceso is False; Page_Load passes True.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim SecurityC As New Seguridad_Class
        Dim Msg As Label = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim VarRF As New VariablesRF_Class
        Dim ResValuePermiso As Boolean

        ' Valida permisos

        If SecurityC.Valida(Me.User.Identity.Name, Session("Rol"), 1, 8, 59, 5) = False Then

            Msg.Text = "No se tiene permiso para accesar a este modulo. "
            If InicioProceso = False Then
                Msg.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                Msg.Text += Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                Msg.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            VarRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else

            VarRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            ResValuePermiso = True
        End If

        VarRF = Nothing
        Return ResValuePermiso

    End Function


    ''' <summary>
    ''' Used by _errorResume. Unlike _ActivaPantalla, it handles "Menu" by resetting and leaving,
    ''' and it handles "frmError"; any other name leaves the active form unchanged.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)

        Select Case NombreForma
            Case "frmSolAnden"
                ActiveForm = frmSolAnden
            Case "frmSolProducto"
                ActiveForm = frmSolProducto
            Case "frmMuestraProducto"
                ActiveForm = frmMuestraProducto
            Case "frmSolDatos"
                ActiveForm = frmSolDatos
            Case "frmAutorizacion"
                ActiveForm = frmAutorizacion
            Case "Menu"
                _goBack()
            Case "frmError"
                ActiveForm = frmError
        End Select

    End Sub

    ''' <summary>
    ''' Stores the user's warehouse and reconciles the role between Session and the variable store,
    ''' returning True only when both succeed. The message for any failure is left in the error
    ''' label for Page_Load to show on frmError.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim lbl As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim strIDUsuario As String = Me.User.Identity.Name
        Dim lngIDBodega As Long = 0
        Dim mostrarError As Boolean = True
        Dim UsuarioBodegaCia As New UsuarioBodegaCompania_Class
        Dim rs As DataSet
        Dim vrf As New VariablesRF_Class

        lbl.Text = Nothing

        UsuarioBodegaCia.IDUsuario = strIDUsuario
        ''-- 1.- Obtiene la bodega del usuario en la pantalla Radio fecha 13/junio/2011
        rs = UsuarioBodegaCia.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not UsuarioBodegaCia.Err Then
            ' Exactly one row is required; zero rows also produce the "more than one warehouse"
            ' message.
            If rs.Tables(0).Rows.Count = 1 Then
                lngIDBodega = rs.Tables(0).Rows(0)("IDBodega")
                vrf.Escribe(Me.User.Identity.Name, "IDBodega", lngIDBodega.ToString)
                ''--- 2.- Validar que la variable de session en ROL se tenga los datos correctos
                ''----Cuando no tiene valos la session ROL
                If Session("Rol") = Nothing Then
                    ' With no role in Session, the stored IDRol is copied into it. A failed read
                    ' makes the function return False with the session message.
                    vrf.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Not vrf.Err Then
                        Session("Rol") = CLng(vrf.Valor)
                    Else
                        mostrarError = False
                    End If
                Else
                    ' When Session already has a role, that role overwrites the stored IDRol.
                    vrf.Escribe(Me.User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If
                If mostrarError = False Then
                    lbl.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                mostrarError = False
                lbl.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            mostrarError = False
            lbl.Text = UsuarioBodegaCia.ErrorStr
        End If
        UsuarioBodegaCia = Nothing
        vrf = Nothing

        If Not (rs Is Nothing) Then
            rs.Dispose()
            rs = Nothing
        End If

        Return mostrarError


    End Function

    ''' <summary>
    ''' Clears the inputs of one form. Only "frmSolAnden" and "frmSolDatos" are handled; any other
    ''' name does nothing.
    ''' </summary>
    Private Sub _LimpiaControles(ByVal NombreForma As String)
        Dim txtIDAnden As TextBox = PanelSolAnden.Content.FindControl("txtIDAnden")
        Dim txtCantidad As TextBox = panelSolDatos.Content.FindControl("txtCantidad")
        Dim lblLoteProveedor As TextBox = panelSolDatos.Content.FindControl("txtLoteProveedor")
        Dim lblLoteFabricante As TextBox = panelSolDatos.Content.FindControl("txtLoteFabricante")
        Dim lblFechaCaducidad As TextBox = panelSolDatos.Content.FindControl("txtFechaCaducidad")

        Select Case NombreForma
            Case "frmSolAnden"
                txtIDAnden.Text = Nothing
            Case "frmSolDatos"
                txtCantidad.Text = Nothing
                lblFechaCaducidad.Text = Nothing
                lblLoteFabricante.Text = Nothing
                lblLoteProveedor.Text = Nothing
        End Select
    End Sub


    ''' <summary>
    ''' Accept on the error screen returns to the step stored in FormaActual, or redirects to the
    ''' stored URL when it names another page.
    ''' </summary>
    Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub

    ''' <summary>
    ''' With a numeric Session("Rol") the user goes to the menu; otherwise the user goes to the
    ''' timeout page.
    ''' </summary>
    Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If IsNumeric(Session("Rol")) Then
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=AndenPatio")
        Else
            RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
        End If


    End Sub

    ''' <summary>
    ''' No path here writes frmError to FormaActual, so this brings the user back to the step where
    ''' the error happened.
    ''' </summary>
    Private Sub _errorResume()
        Dim VarRF As New VariablesRF_Class
        Dim strURL As String = VarRF.ObtieneValor(Me.User.Identity.Name, "URL")

        If strURL = "/LORSANIX/Radio/Ingreso/ra_IngresoXProducto.aspx" Then
            VarRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(VarRF.Valor)
        Else
            RedirectToMobilePage(strURL)
        End If

        VarRF = Nothing
    End Sub

#End Region

#Region "Recepcion por Producot"

    ''' <summary>
    ''' Records one portion. It finds the dock's location in the warehouse, takes the role from
    ''' Session, and lets TipoIngreso call the Ingreso_Class method for the configured mode. _flag
    ''' reports success from Ingreso.Err; on error, frmError shows the message with its line breaks
    ''' replaced by "*". IDTipoIngreso receives the mode number 1 to 4 that TipoIngreso sets.
    ''' </summary>
    Private Sub RecibeCompleto(ByRef _IDBodega As Long, ByRef _IDDocumentoIngreso As String, ByRef _IDDetalleIngreso As String, ByRef _IDEstadoCalidad As String, ByVal _Cantidad As Double, ByRef _LoteFabricante As String, ByRef _LoteProveedor As String, ByRef _FacturaOriginal As String, ByVal _FechaFactura As Date, ByRef _NumeroPartidaOriginal As Integer, ByRef _FechaCaducidad As Date, ByRef _Observacion As String, ByRef _VerificacionAutomatica As String, ByRef _UbicacionAutomatica As String, ByRef _ConfirmacionAutomatica As String, ByRef _IDNivelImpresionEtiqueta As Integer, ByRef _IDTipoContenedor As Integer, ByRef _IDArmado As Integer, ByRef _CajaXConjunto As Long, ByRef _UnidadXCaja As Double, ByRef _IDDestino As String, ByRef _IDAnden As Long, ByRef _flag As Boolean)
        Dim lbl As Label = PanelError.Content.FindControl("lblErrorMsg")
        'se asume que ya existe una recepcion procesada usada en el siguiente procedimiento

        'se pudo haber hecho con un solo procedimiento para cada etiqueta, pero si se crea
        'una etiqueta y al imprimirla se caen las aplicacion, no se puede repetir el articulo
        'ya que en el servidor quedo guardada la trasaccion y la impresion la genera el mismo
        'servidor. Si se crea una transaccion por etiqueta para ahorrar detalles de articulos
        'solo se quedan pendientes las etiquetas que no se alcanzaron a crear antes del error
        'del servidor. Las que ya se crearon y almacenaron en el servidor se pueden recuperar 
        'para su impresion en la siguiente tablet o estacion de escritorio
        Dim IDTipoIngreso As Integer

        Dim Ingreso As New Ingreso_Class
        Dim IDUsuario As String = Me.User.Identity.Name
        Dim IDUbicacion As Long
        Dim IDRol As Integer

        ' Ubicacion returns 0 when the dock location lookup fails, and that 0 is passed on as the
        ' location.
        IDUbicacion = Ubicacion(_IDBodega, _IDAnden)

        IDRol = CType(Session("Rol"), Integer)

        TipoIngreso(_IDDocumentoIngreso, _IDDetalleIngreso, _
                    _IDBodega, IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _
                    _IDArmado, IDUbicacion, _LoteFabricante, _LoteProveedor, _
                    _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                    _Observacion, _Cantidad, IDRol, _IDNivelImpresionEtiqueta, _
                    _CajaXConjunto, _UnidadXCaja, Ingreso, IDTipoIngreso, _VerificacionAutomatica, _UbicacionAutomatica, _
                    _ConfirmacionAutomatica, _IDDestino)

        If Ingreso.Err Then

            _flag = False
            Me.ActiveForm = frmError
            lbl.Text = Ingreso.ErrorStr.Replace(vbCrLf, "*")
        Else
            _flag = True
        End If

        Ingreso = Nothing
    End Sub

    ''' <summary>
    ''' Picks the receiving mode. VerificacionAutomatica "NO" only creates the detail (mode 1). "SI"
    ''' with UbicacionAutomatica "NO" also verifies (2). Both "SI" also locates, and
    ''' ConfirmacionAutomatica "NO" stops there (3) while any other value adds confirmation (4). A
    ''' VerificacionAutomatica that is neither "NO" nor "SI" calls nothing. The three Ifs are
    ''' independent, but their conditions cannot all hold at once.
    ''' </summary>
    Private Sub TipoIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
                            ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, _
                            ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, _
                            ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
                            ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, _
                            ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, _
                            ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, _
                            ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer, ByRef _VerificacionAutomatica As String, _
                            ByRef _UbicacionAutomatica As String, ByRef _ConfirmacionAutomatica As String, ByRef _IDDestino As String)


        If _VerificacionAutomatica = "NO" Then

            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _
                                         _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                         _Observacion, "", "", _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _CajaXConjunto, _UnidadXCaja, Nothing)

            _TipoMensaje = 1
        End If

        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "NO" Then
            VerificaNoUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _
                            _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                            _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje, _IDDestino)

        End If

        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "SI" Then

            If _ConfirmacionAutomatica = "NO" Then

                VerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _
                           _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                           _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje, _IDDestino)

            Else

                VerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _
                          _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                          _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje, _IDDestino)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the detail with automatic verification but no location, and sets mode 2.
    ''' </summary>
    Private Sub VerificaNoUbica(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
                            ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, _
                            ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long,
                            ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String,
                            ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date,
                            ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, _
                            ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer, Optional ByRef _IDDestino As String = Nothing)


        _Ingreso.CreaIngresoDetalleConVerifica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _
                                       _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                       _Observacion, "", "", _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _CajaXConjunto, _UnidadXCaja)

        _TipoMensaje = 2

    End Sub

    ''' <summary>
    ''' Creates the detail with verification and location, and sets mode 3.
    ''' </summary>
    Private Sub VerificaUbica(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
                       ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, _
                       ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, _
                       ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
                       ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, _
                       ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, _
                       ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer, Optional ByRef _IDDestino As String = Nothing)


        _Ingreso.CreaIngresoDetalleConVerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _
                                       _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                       _Observacion, "", "", _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _CajaXConjunto, _UnidadXCaja)

        _TipoMensaje = 3

    End Sub

    ''' <summary>
    ''' Creates the detail with verification, location and confirmation, and sets mode 4.
    ''' </summary>
    Private Sub VerificaUbicaConfirma(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
                           ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, _
                           ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, _
                           ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
                           ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, _
                           ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, _
                           ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer, Optional ByRef _IDDestino As String = Nothing)

        _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _
                                       _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                       _Observacion, "", "", _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _CajaXConjunto, _UnidadXCaja, Nothing)

        _TipoMensaje = 4

    End Sub


    ''' <summary>
    ''' Looks up the location tied to the dock in the warehouse. On a lookup error the function
    ''' returns its default value 0.
    ''' </summary>
    Private Function Ubicacion(ByRef _IDBodega As Long, ByRef _IDAnden As Long) As Long
        Dim UbicacionAnden As New UbicacionAnden_Class

        UbicacionAnden.IDBodega = _IDBodega
        UbicacionAnden.IDAnden = _IDAnden

        UbicacionAnden.SeleccionaProceso(UbicacionAnden_Class.OpcionConsulta.SeleccionaXAnden)

        If UbicacionAnden.Err = False Then
            Ubicacion = UbicacionAnden.IDUbicacion
        End If

        UbicacionAnden = Nothing
    End Function
#End Region

    ''' <summary>
    ''' Page_Load calls this after _ActivaPantalla. Its "Menu" case deletes all stored variables and
    ''' goes to the menu; any unlisted value, such as "frmError", leaves the form unchanged.
    ''' </summary>
    Private Sub errorResume()
        Dim VarRF As New VariablesRF_Class
        VarRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")


        Select Case VarRF.Valor
            Case "frmSolAnden"
                ActiveForm = frmSolAnden
            Case "frmSolDatos"
                ActiveForm = frmSolDatos
            Case "frmMuestraProducto"
                ActiveForm = frmMuestraProducto
            Case "frmAutorizacion"
                ActiveForm = frmAutorizacion
            Case "frmSolProducto"
                ActiveForm = frmSolProducto
            Case "Menu"
                _goBack()
        End Select

    End Sub

    ''' <summary>
    ''' Maps a stored form name to its form; used by Page_Load and controlDePantallas. Unlisted
    ''' names, "Menu" included, leave the active form as it is.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal _pantalla As String)
        Dim vRF As New VariablesRF_Class

        Select Case _pantalla
            Case "frmSolAnden"
                ActiveForm = frmSolAnden
            Case "frmSolDatos"
                ActiveForm = frmSolDatos
            Case "frmMuestraProducto"
                ActiveForm = frmMuestraProducto
            Case "frmAutorizacion"
                ActiveForm = frmAutorizacion
            Case "frmSolProducto"
                ActiveForm = frmSolProducto
        End Select

        vRF = Nothing

    End Sub

    ''' <summary>
    ''' Sequence guard called at the start of most handlers. It compares the expected form with
    ''' FormaActual and, on a mismatch, sets the out-of-sequence message, activates the stored form
    ''' and returns False. The caller then usually switches to frmError, whose accept button goes
    ''' back to the stored step, so a browser back or a stale page cannot run a step out of order.
    ''' </summary>
    Private Function controlDePantallas(ByVal _pantalla As String) As Boolean
        Dim VarRF As New VariablesRF_Class
        Dim lbl As Label = PanelError.Content.FindControl("lblErrorMsg")

        VarRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
        If _pantalla <> VarRF.Valor Then
            lbl.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _ActivaPantalla(VarRF.Valor)
            controlDePantallas = False

        Else
            controlDePantallas = True
        End If

    End Function

End Class
