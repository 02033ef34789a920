' Lists the inventory sets (conjuntos) that are waiting to be verified, or verified and
' preverified, and runs that verification for every listed row. The filter text boxes are copied
' into a Conjunto_Class search object, and its result is bound to DGDatos, whose item events add
' up a quantity column. When a search returns rows, its filter values are saved per user and page
' path through VariablesPC_Class, and they are read back on the first load. The Verify and Cancel
' buttons walk the bound rows, call VerificaIngreso_Class for each set, and then, depending on the
' ingress configuration, assign and confirm a location. The shared _Err flag stops a button loop
' at the first failure. Page_Load must resolve the mode in txtPreverificacion before anything
' else, because permissions, the task filter and the follow-up steps all branch on it.
Imports System.URI
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mobile
Imports System.Math
Imports System.Net.Mail
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports LORSANIX.Common_Class
Imports LORSANIX.Security_Class
Imports LORSANIX.Parametro_Class
Imports LORSANIX.Configuracion_Class
Imports LORSANIX.Compania_Class
Imports LORSANIX.Bodega_Class
Imports LORSANIX.Conjunto_Class
Imports LORSANIX.Destino_Class
Imports LORSANIX.Producto_Class
Imports LORSANIX.Ubica_Class
Imports LORSANIX.ConfiguracionIngreso_Class
Imports LORSANIX.Seguridad_Class
Imports LORSANIX.VerificaIngreso_Class
Imports LORSANIX.ConfirmaUbica_Class
Imports LORSANIX.VariablesPC_Class

Partial Class ent_VerificacionProducto
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "
    ''' <summary>
    ''' Set to True by VerificaProducto and ControlaVerificacionSinPeso on any failure, and checked
    ''' by the button loops after each row. Each request gets a new page instance, so it starts as
    ''' False for every postback.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String

    ''' <summary>
    ''' Task type ids sent to Conjunto_Class, either alone through IDTipoTarea or joined into a
    ''' comma list through ListaTipoTarea. This page's query uses 1 and 13.
    ''' </summary>
    Private Enum TipoTarea
        PorVerificarConjunto = 1
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
        PorPreverificarConjunto = 13
    End Enum

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'La siguiente declaración de marcador de posición es requerida por el Diseñador de Web Forms.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' The key is the request's absolute path plus "." plus the field name, stored for the user
    ''' held in lblUsuario. Grid calls this only when the search returned rows, so an empty search
    ''' leaves the last saved criteria in place.
    ''' </summary>
    Private Sub EscribeValores()
        Dim myVariablesPC As New VariablesPC_Class

        'Id Compania ya esta pasada como seguridad de acceso

        'Escribe los valores de los objetos de pantalla para la pagina marcada y el usuario
        myVariablesPC.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", Me.txtIDBodega.Text)
        myVariablesPC.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDConjunto", Me.txtIDConjunto.Text)
        myVariablesPC.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".DocumentoIngreso", Me.txtDocumentoIngreso.Text)
        myVariablesPC.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDProducto", Me.txtIDProducto.Text)
        myVariablesPC.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDDestino", Me.txtIDDestino.Text)
        myVariablesPC.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion", Me.txtIDUbicacion.Text)
        myVariablesPC.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".LoteInterno", Me.txtLoteInterno.Text)

        ' Variables para traza 
        myVariablesPC.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Preverificacion", Me.txtPreverificacion.Text)

        ' Err is checked once after all eight writes, so any failure produces a single generic
        ' message.
        If myVariablesPC.Err Then
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub
    ''' <summary>
    ''' The search object arrives with its sort field and direction already set. Bodega and compania
    ''' are always applied, and CLng throws if either holds non-numeric text. The other criteria are
    ''' added only when their boxes are not empty.
    ''' </summary>
    Private Sub Grid(ByVal _Conjunto As Conjunto_Class)

        _Conjunto.IDBodega = CLng(Me.txtIDBodega.Text)
        _Conjunto.IDCompania = CLng(Me.txtIDCompania.Text)

        ' Revisa si hay criterio de Consulta para el Conjunto
        If txtIDConjunto.Text <> Nothing Then
            ' Spaces are removed and each comma becomes quote-comma-quote. For example, "A1, B2"
            ' becomes "A1,B2" and then "A1','B2".
            _Conjunto.IDConjunto = Replace(Replace(Trim(txtIDConjunto.Text), " ", ""), ",", "','")
        End If

        ' Revisa si hay criterio de Consulta para el Documento
        If txtDocumentoIngreso.Text <> Nothing Then
            _Conjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If

        ' Revisa si hay criterio de Consulta para el Producto
        If txtIDProducto.Text <> Nothing Then
            _Conjunto.IDProducto = Me.txtIDProducto.Text.Trim()
        End If

        ' Revisa si hay criterio de Consulta para el Destino
        If txtIDDestino.Text <> Nothing Then
            _Conjunto.IDDestino = Me.txtIDDestino.Text.Trim()
        End If

        ' Revisa si hay criterio de Consulta para el Lote SSCC
        If txtLoteInterno.Text <> Nothing Then
            _Conjunto.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        ' Revisa si hay criterio de Consulta para la Ubicacion
        If txtIDUbicacion.Text <> Nothing Then
            _Conjunto.IDUbicacion = txtIDUbicacion.Text
        End If

        'Revisa si sera verificacion o prev
        If txtPreverificacion.Text = "NO" Then
            _Conjunto.IDTipoTarea = TipoTarea.PorVerificarConjunto
        Else
            _Conjunto.ListaTipoTarea = TipoTarea.PorVerificarConjunto & "," & TipoTarea.PorPreverificarConjunto
        End If

        ' Selecciona el producto con los parametros dados
        Dim myDataset As DataSet = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaConDetalle)

        ' On an error the grid is not rebound in this pass.
        If _Conjunto.Err Then
            DisplayError(Me, _Conjunto.ErrorStr, False)
        Else

            ' Pasa los valores de la consulta al grid
            DGDatos.DataSource = myDataset
            DGDatos.DataBind()

            ' Saving the criteria only on a non-empty result lets the next first load restore a
            ' search that found something. With zero rows the grid is rebound to Nothing.
            If DGDatos.Items.Count > 0 Then
                EscribeValores()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End If

        ' Destruye el objeto
        If Not myDataset Is Nothing Then
            ' DataBind has already built the grid items from the dataset, so it can be disposed
            ' here.
            myDataset.Dispose()
            myDataset = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Uses C.IDConjunto ascending unless ViewState holds the last sort chosen through the
    ''' overload. This keeps the user's ordering across filter and button postbacks.
    ''' </summary>
    Private Sub refreshGrid()
        Dim mySearch As New Conjunto_Class

        mySearch.CampoOrdena = "C.IDConjunto"
        mySearch.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            mySearch.CampoOrdena = CStr(ViewState("CampoOrdena"))
            mySearch.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(mySearch)

        mySearch = Nothing
    End Sub
    ''' <summary>
    ''' Maps a grid sort expression to its C.-prefixed column and passes unknown expressions through
    ''' unchanged. It then toggles the direction and stores the result in ViewState for the
    ''' parameterless overload.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim mySearch As New Conjunto_Class
        Dim myDataset As DataSet


        Select Case _CampoOrdena
            Case "IDConjunto"
                mySearch.CampoOrdena = "C.IDConjunto"
            Case "IDDestino"
                mySearch.CampoOrdena = "C.IDDestino"
            Case "IDProducto"
                mySearch.CampoOrdena = "C.IDProducto"
            Case "IDEstadoCalidad"
                mySearch.CampoOrdena = "C.IDEstadoCalidad"
            Case "IDUbicacion"
                mySearch.CampoOrdena = "C.IDUbicacion"
            Case Else
                mySearch.CampoOrdena = _CampoOrdena
        End Select

        ' Fija la dirección del ordenamiento
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            mySearch.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            mySearch.TipoOrdena = "ASC"
        End If
        ' Stored so that later refreshes without a sort expression reuse this order.
        ViewState("CampoOrdena") = mySearch.CampoOrdena
        ViewState("TipoOrdena") = mySearch.TipoOrdena

        Grid(mySearch)

        mySearch = Nothing

        ' Destruye el objeto
        If Not myDataset Is Nothing Then
            myDataset.Dispose()
            myDataset = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Main refresh path, used by Page_Load, the filter button, sorting and the end of each button
    ''' loop. If bodega is empty it only clears the bodega name, and the grid is not requeried.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        If Me.txtIDBodega.Text <> Nothing Then
            Me.txtNombreBodega.Text = Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text))

            If Me.txtIDCompania.Text <> Nothing Then
                Me.txtNombreCompania.Text = Compania_Class.readIndex(CLng(Me.txtIDCompania.Text))
            Else
                Me.txtNombreCompania.Text = Nothing
            End If

            If Me.txtIDProducto.Text <> Nothing Then
                ' The product lookup converts txtIDCompania with CLng, so a product filter needs a
                ' numeric compania.
                Me.txtNombreProducto.Text = Producto_Class.readIndex(CLng(Me.txtIDCompania.Text), Me.txtIDProducto.Text.Trim())
            Else
                Me.txtNombreProducto.Text = Nothing
            End If

            ' Here the destination is trimmed before the test, so a box holding only spaces counts
            ' as empty.
            If Me.txtIDDestino.Text.Trim <> Nothing Then
                Me.txtNombreDestino.Text = Destino_Class.readIndex(Me.txtIDDestino.Text.Trim())
            Else
                Me.txtNombreDestino.Text = Nothing
            End If

            ' With no sort expression the stored or default order is used. Otherwise the overload
            ' toggles the direction for that column.
            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            Me.txtNombreBodega.Text = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Column 10 holds the quantity that is added into txtTotalCantidad. DataGrid renders an empty
    ''' cell as "&amp;nbsp;", which is skipped. Both operands are rounded to nDECIMALES before
    ''' adding, so a running 4 plus a cell of 2.5 gives 6.5.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        ' Totaliza el Grid
        If e.Item.Cells(10).Text <> "&nbsp;" Then
            Me.txtTotalCantidad.Text = Round(CDbl(Me.txtTotalCantidad.Text), nDECIMALES) + Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)
        End If
    End Sub
    ''' <summary>
    ''' Reads back the same per-user, per-page keys that EscribeValores writes. Preverificacion is
    ''' read separately in InicializaVerificacion.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim myVariablesPC As New VariablesPC_Class

        ' Recupera los valores para el criterio
        Me.txtIDBodega.Text = myVariablesPC.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        Me.txtIDConjunto.Text = myVariablesPC.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDConjunto")
        Me.txtDocumentoIngreso.Text = myVariablesPC.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".DocumentoIngreso")
        Me.txtIDProducto.Text = myVariablesPC.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDProducto")
        Me.txtIDDestino.Text = myVariablesPC.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDDestino")
        Me.txtIDUbicacion.Text = myVariablesPC.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion")
        Me.txtLoteInterno.Text = myVariablesPC.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".LoteInterno")

        ' Destruye el objeto
        myVariablesPC = Nothing

    End Sub
    ''' <summary>
    ''' Compania comes from the session rather than the saved values, because no compania key is
    ''' stored. It is set before the restore, and the restore leaves it untouched.
    ''' </summary>
    Private Sub InicializaForma()

        Me.txtIDCompania.Text = Session("Cia")
        Me.txtNombreCompania.Text = Session("CiaDesc")

        ObtieneValores()

    End Sub
    ''' <summary>
    ''' On a postback the user is first removed from the cookie through Seguridad_Class. Then Valida
    ''' is called with the user, the session role and fixed numeric arguments, and a failure
    ''' redirects to the invalid-access page. Both modes pass identical arguments, so access is the
    ''' same for verification and preverification.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim mySeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            ' Elimina al usuario de la cookiee
            mySeguridad.EliminaCookie(Page)
        End If

        ' Revisa si se ejecuta verificacion o preverificacion
        If txtPreverificacion.Text = "NO" Then
            ' Revisa que el url sean validos
            If Not mySeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 16, 5) Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
                Exit Sub
            End If
            mySeguridad = Nothing
            Exit Sub
        Else
            If Not mySeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 16, 5) Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
                Exit Sub
            End If
            mySeguridad = Nothing
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' The query string wins. When Preverificacion is absent, the value last saved for this user
    ''' and page is used. Anything other than "NO", including empty, shows the preverification
    ''' title.
    ''' </summary>
    Private Sub InicializaVerificacion()

        Dim myVariablesPC As New VariablesPC_Class

        txtPreverificacion.Text = Request.QueryString.Get("Preverificacion")
        If txtPreverificacion.Text = Nothing Then
            ' Recupera los valores para el encabezados
            txtPreverificacion.Text = myVariablesPC.ObtieneValor(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".Preverificacion")
        End If
        ' Fija el Estilo de la verificación
        If txtPreverificacion.Text = "NO" Then
            lblVerificacion.Text = "Verificación de producto"
        Else
            lblVerificacion.Text = "Preverificación de producto"
        End If

        ' Destruye el objeto
        myVariablesPC = Nothing

    End Sub
    ''' <summary>
    ''' Reloads the set by key and resends its stored attributes to VerificaIngreso. When
    ''' cancelling, the quantity is forced to 0, so cancellation reuses the same call with zero
    ''' quantity. A successful verification continues to the location steps, and any failure sets
    ''' _Err.
    ''' </summary>
    Private Sub VerificaProducto(ByRef _IDConjunto As String, Optional ByRef _CancelaPallet As Boolean = False)

        Dim myVerificaIngreso As New VerificaIngreso_Class()
        Dim myConjunto As New Conjunto_Class()

        ' Selecciona el conjunto que se va a verificar
        Dim vUsuario As String = User.Identity.Name
        Dim vIDUsuarioPerfil As Integer = Session("Rol")
        ' The mode text ("NO" or any other value) is passed as the profile type.
        Dim vTipoPerfil As String = txtPreverificacion.Text

        myConjunto.IDConjunto = _IDConjunto.Trim()
        myConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        ' The zero overwrites the loaded quantity. If the load itself failed, the Err branch below
        ' runs instead.
        If _CancelaPallet Then
            myConjunto.Cantidad = 0
        End If

        If Not myConjunto.Err Then
            ' Actualiza la talla las especificaciones del producto y la cantidad
            myVerificaIngreso.VerificaIngreso(myConjunto.IDConjunto, vUsuario, myConjunto.Cantidad, _
                                              vIDUsuarioPerfil, vTipoPerfil, myConjunto.IDProducto, myConjunto.IDEstadoCalidad, _
                                              myConjunto.LoteFabricante, myConjunto.LoteProveedor, myConjunto.LoteInterno, _
                                              myConjunto.FechaCaducidad, myConjunto.CajaXConjunto, myConjunto.UnidadXCaja)

            If Not myVerificaIngreso.Err Then
                ' Actualiza la revision del documento
                If Not _CancelaPallet Then
                    ' Location steps apply only to verification. A cancellation ends with its own
                    ' message.
                    ControlaVerificacionSinPeso(myConjunto)
                Else
                    DisplayMsg(Me, "Verificación de producto", "Cancelacion de pallet terminado con exito", False)
                End If

            Else
                _Err = True
                DisplayError(Me, myVerificaIngreso.ErrorStr, False)
            End If
        Else
            _Err = True
            DisplayError(Me, myConjunto.ErrorStr, False)
        End If

        ' Destruye los objetos
        myVerificaIngreso = Nothing
        myConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Reads the ingress document to learn its type, then loads the configuration for bodega,
    ''' compania, that type and the product. In verification mode, UbicacionAutomatica "SI" assigns
    ''' a location, and ConfirmacionAutomatica "SI" then confirms it. The message reflects how far
    ''' the chain got. Assign or confirm failures show their own error but do not set _Err, so the
    ''' button loop continues with the next row.
    ''' </summary>
    Private Sub ControlaVerificacionSinPeso(ByVal _Conjunto As Conjunto_Class)

        Dim myDocumentoIngreso As New DocumentoIngreso_Class
        Dim myConfiguracionIngreso As New ConfiguracionIngreso_Class

        ' Lee los parametros de la recepcion
        myDocumentoIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        ' The document's IDTipoIngreso is required to pick the right configuration row.
        myDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If Not myDocumentoIngreso.Err Then
            ' Primero hace lo de la tabla de Configuracion
            myConfiguracionIngreso.IDBodega = _Conjunto.IDBodega
            myConfiguracionIngreso.IDCompania = _Conjunto.IDCompania
            myConfiguracionIngreso.IDTipoIngreso = myDocumentoIngreso.IDTipoIngreso
            myConfiguracionIngreso.IDProducto = _Conjunto.IDProducto
            myConfiguracionIngreso.SeleccionaProceso()

            If Not myConfiguracionIngreso.Err Then
                'revisa que sea verificacion o prev
                If txtPreverificacion.Text = "NO" Then
                    ' Revisa si se asigna la ubicacion obligada
                    If myConfiguracionIngreso.UbicacionAutomatica = "SI" Then
                        ' Asigna la ubicacion automaticamente y confirma la ubicacion
                        If AsignaUbicacion(_Conjunto) Then
                            ' Confirmation is attempted only after a successful assignment.
                            If myConfiguracionIngreso.ConfirmacionAutomatica = "SI" Then
                                ' Confirma la ubicacion obligada
                                If ConfirmaUbicacion(_Conjunto) Then
                                    ' Despliega mensaje de informacion 
                                    DisplayMsg(Me, "Verificación de producto", "Verificacion y arrastre de producto terminado con exito", False)
                                End If
                            Else
                                ' Despliega mensaje de informacion 
                                DisplayMsg(Me, "Verificación de producto", "Verificacion y asignacion de ubicacion de producto terminado con exito", False)
                            End If
                        End If
                    Else
                        ' Despliega mensaje de informacion 
                        DisplayMsg(Me, "Verificación de producto", "Verificacion de producto terminado con exito", False)
                    End If
                Else
                    ' Despliega mensaje de informacion 
                    DisplayMsg(Me, "Preverificación de producto", "Preverificacion de producto terminado con exito", False)
                End If
            Else
                _Err = True
                DisplayError(Me, myConfiguracionIngreso.ErrorStr, False)
            End If
        Else
            _Err = True
            DisplayError(Me, myDocumentoIngreso.ErrorStr, False)
        End If

        ' Destruye los objetos
        myDocumentoIngreso = Nothing
        myConfiguracionIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Returns False after showing Ubica_Class's error, and True otherwise. It uses the session
    ''' role as the user profile.
    ''' </summary>
    Private Function AsignaUbicacion(ByVal _Conjunto As Conjunto_Class) As Boolean

        Dim myUbica As New Ubica_Class
        ' Actualiza la ubicación real del conjunto
        Dim vUsuario As String = User.Identity.Name
        Dim vIDUsuarioPerfil As Integer = Session("Rol")
        myUbica.AsignaUbicacion(_Conjunto.IDConjunto, vUsuario, vIDUsuarioPerfil)
        If myUbica.Err Then
            DisplayError(Me, myUbica.ErrorStr, False)
            AsignaUbicacion = False
            Exit Function
        End If

        AsignaUbicacion = True

    End Function

    ''' <summary>
    ''' Same pattern as AsignaUbicacion. The fixed 0 is passed through to ConfirmaUbica_Class
    ''' unchanged.
    ''' </summary>
    Private Function ConfirmaUbicacion(ByVal _Conjunto As Conjunto_Class) As Boolean

        Dim myConfirmaUbica As New ConfirmaUbica_Class
        Dim vIDConjunto = _Conjunto.IDConjunto
        Dim vUsuario As String = User.Identity.Name
        Dim vIDUsuarioPerfil As Integer = Session("Rol")

        myConfirmaUbica.ConfirmaUbicacion(vIDConjunto, vUsuario, vIDUsuarioPerfil, 0)
        If myConfirmaUbica.Err Then
            DisplayError(Me, myConfirmaUbica.ErrorStr, False)
            ConfirmaUbicacion = False
            Exit Function
        End If

        ConfirmaUbicacion = True
    End Function

    ''' <summary>
    ''' InicializaVerificacion must run first, because ValidaPermisos and later queries read
    ''' txtPreverificacion.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InicializaVerificacion()
        ValidaPermisos()
        If Not Page.IsPostBack Then
            ' lblUsuario is kept in view state, so later saves use the same user key that
            ' InicializaVerificacion reads through User.Identity.Name.
            Me.lblUsuario.Text = User.Identity.Name
            InicializaForma()
            AplicaFiltro()
            LongitudTextConjunto(Session("Cia"), Me.txtIDConjunto)
        Else
            ' Load runs before postback events. The grid is therefore rebound with the current
            ' filters before a button handler iterates its rows, and a handler that finishes calls
            ' AplicaFiltro again.
            AplicaFiltro()
        End If
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub
    ''' <summary>
    ''' Column 22 holds the set id for each row, and each set is cancelled with a zero quantity. The
    ''' first error stops the loop and skips the final refresh, so the grid keeps its current rows.
    ''' </summary>
    Private Sub cmdCancela_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancela.ServerClick
        Dim myCount As Integer = DGDatos.Items.Count - 1
        Dim myIndex As Integer = 0
        Dim myIDConjunto As String

        ' Procesa todos los productos a verificar
        For myIndex = 0 To myCount
            ' Recupera los valores 
            myIDConjunto = DGDatos.Items(myIndex).Cells(22).Text.Trim()

            If myIDConjunto <> Nothing Then
                VerificaProducto(myIDConjunto, True)

            End If

            ' Revisa si hay error para detener el proceso
            If _Err Then
                Exit Sub
            End If
        Next

        ' Actualiza la pagina 
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Same loop as cmdCancela but with a real verification. Rows before a failing one stay
    ''' processed.
    ''' </summary>
    Private Sub cmdVerifica_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdVerifica.ServerClick
        Dim myCount As Integer = DGDatos.Items.Count - 1
        Dim myIndex As Integer = 0
        Dim myIDConjunto As String

        ' Procesa todos los productos a verificar
        For myIndex = 0 To myCount
            ' Recupera los valores 
            myIDConjunto = DGDatos.Items(myIndex).Cells(22).Text.Trim()

            If myIDConjunto <> Nothing Then
                VerificaProducto(myIDConjunto, False)

            End If

            ' Revisa si hay error para detener el proceso
            If _Err Then
                Exit Sub
            End If
        Next

        ' Actualiza la pagina 
        AplicaFiltro()
    End Sub
    ''' <summary>
    ''' Page_Load has already refreshed with the stored order, so this second refresh applies the
    ''' toggled direction for the clicked column.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' Aplica el filtro con el campo para ordenar 
        AplicaFiltro(e.SortExpression)
    End Sub
    ''' <summary>
    ''' The header resets the total to 0 before any item is summed. The footer then writes the row
    ''' count in cell 0, a label in cell 3 and the rounded total in cell 10, the same column
    ''' CeldaGrid sums.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Header
                Me.txtTotalCantidad.Text = 0
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & Me.DGDatos.Items.Count.ToString
                e.Item.Cells(3).Text = "Total: "
                e.Item.Cells(10).Text = Round(CDbl(Me.txtTotalCantidad.Text), nDECIMALES)
        End Select

    End Sub

End Class
