' Verifies or preverifies a received pallet (conjunto), and can then assign and confirm a storage
' location for it. On the first request it reads the query string and loads the pallet, then its
' entry document, then the entry configuration. That configuration decides which verification
' fields appear and whether they are prefilled. On Accept, the expiry date is checked when
' configured and the entered data goes to VerificaIngreso_Class. The next step then follows the
' configuration flags: automatic location assignment, automatic confirmation and, when Regreso is
' SI, a redirect to the weighed reception page. Configuration flags and query values are kept in
' text boxes, so later postbacks read them back from the controls rather than from fields.
Partial Class ent_VerificaProducto
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Enumeraciones "
    Enum CondicionIngreso
        IngresoTotal = 1
    End Enum

#End Region

#Region " Métodos y Funciones "

    ''' <summary>
    ''' Sends the pallet's verification with the quantity in txtCantidad. cmdCancelarPallet sets
    ''' that quantity to 0 before calling here, so the same VerificaIngreso call acts as a pallet
    ''' cancellation. Unlike VerificaProducto, it reports success directly and never assigns or
    ''' confirms a location or redirects.
    ''' </summary>
    Private Sub VerificaProductoConCero()
        Dim objVerificaIngreso As New VerificaIngreso_Class
        Dim strIDConjunto As String
        Dim strIDUsuario As String
        Dim strIDProducto As String
        Dim strIDEstadoCalidad As String
        Dim strLoteInterno As String
        Dim strLoteFabricante As String
        Dim strLoteProveedor As String
        Dim strFechaCaducidad As String
        Dim intCajaXConjunto As Integer
        Dim intUnidadXCaja As Integer
        Dim dblCantidad As Double
        Dim strVerificacion As String
        Dim intRolIngreso As Integer

        ' CType of a missing session value gives 0 rather than failing, so an absent role reaches
        ' VerificaIngreso as 0.
        intRolIngreso = CType(Session("Rol"), Integer)
        strVerificacion = txtPreverificacion.Text()

        strIDConjunto = txtIDConjunto.Text.Trim
        strIDUsuario = User.Identity.Name
        strIDProducto = txtIDProducto.Text.Trim
        strIDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper
        strLoteInterno = txtLoteInterno.Text
        strLoteFabricante = txtLoteFabricante.Text.Trim
        strLoteProveedor = txtLoteProveedor.Text.Trim
        strFechaCaducidad = txtFechaCaducidad.Text.Trim

        Dim MostrarErr As Boolean

        ' In VB, a string compared with Nothing through <> is true for any non-empty text. With no
        ' quality state typed, the check is skipped and processing continues. Otherwise
        ' EstadoCalidad must find the code, or it shows its own error and nothing is sent.
        If txtIDEstadoCalidad.Text() <> Nothing Then
            MostrarErr = EstadoCalidad()
        Else
            MostrarErr = True
        End If

        If MostrarErr Then

            ' Empty numeric boxes leave the variables at their default of 0. A non-numeric entry
            ' makes CInt or CDbl throw InvalidCastException before VerificaIngreso is reached.
            If txtCajaXConjunto.Text() <> Nothing Then
                intCajaXConjunto = CInt((txtCajaXConjunto.Text()))
            End If

            If txtUnidadXCaja.Text() <> Nothing Then
                intUnidadXCaja = CInt((txtUnidadXCaja.Text()))
            End If

            If txtCantidad.Text() <> Nothing Then
                dblCantidad = CDbl((txtCantidad.Text()))
            End If

                'Nueva invocación
                objVerificaIngreso.VerificaIngreso(strIDConjunto, strIDUsuario, dblCantidad, intRolIngreso, strVerificacion, strIDProducto,
                                                strIDEstadoCalidad, strLoteFabricante, strLoteProveedor, strLoteInterno, strFechaCaducidad, intCajaXConjunto, intUnidadXCaja)

            ' The success text speaks of cancelling the pallet because cmdCancelarPallet calls
            ' this method after forcing the quantity to 0.
            If objVerificaIngreso.Err Then
                DisplayError(Me, objVerificaIngreso.ErrorStr)
            Else
                DisplayMsg(Me, "Verificación de producto", "Cancelacion de pallet terminado con exito")
            End If

        End If

        objVerificaIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Confirms the location that AsignaUbicacion assigned to the pallet, for the current user and
    ''' session role. It shows the error and returns False on failure, so the calling chain shows no
    ''' success message and does not redirect.
    ''' </summary>
    Private Function ConfirmaUbicacion() As Boolean
        Dim objConfirmaUbica As New ConfirmaUbica_Class
        Dim strIDConjunto
        Dim strIDUsuario As String
        Dim intRolIngreso As Integer

        intRolIngreso = CType(Session("Rol"), Integer)

        strIDConjunto = txtIDConjunto.Text.Trim

        strIDUsuario = User.Identity.Name

        objConfirmaUbica.ConfirmaUbicacion(strIDConjunto, strIDUsuario, intRolIngreso, 0)

        If objConfirmaUbica.Err Then
            DisplayError(Me, objConfirmaUbica.ErrorStr)
            Return False
        Else
                Return True
        End If

    End Function


    ''' <summary>
    ''' Asks Ubica_Class to assign a storage location to the pallet for the current user and role. A
    ''' failure shows the error and returns False, which stops both follow-up methods before
    ''' confirmation, success messages or redirects.
    ''' </summary>
    Private Function AsignaUbicacion() As Boolean
        Dim objUbica As New Ubica_Class
        Dim strIDConjunto
        Dim strIDUsuario As String
        Dim intRolIngreso As Integer

        intRolIngreso = CType(Session("Rol"), Integer)
        strIDConjunto = txtIDConjunto.Text.Trim
        strIDUsuario = User.Identity.Name


        objUbica.AsignaUbicacion(strIDConjunto, strIDUsuario, intRolIngreso)

        If objUbica.Err Then
            DisplayError(Me, objUbica.ErrorStr)
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Follow-up after a successful VerificaIngreso when Regreso is not SI; it stays on the page
    ''' and only shows messages. Location steps run only in a real verification (Preverificacion
    ''' NO). For example, flags NO, SI, NO assign a location without confirming it and report the
    ''' assignment, while NO, NO report a plain verification. A failed assignment or confirmation
    ''' leaves only its own error showing.
    ''' </summary>
    Private Sub ControlaVerificacionSinPeso()

        If txtPreverificacion.Text = "NO" Then
            If txtUbicacionAutomatica.Text = "SI" Then
                If AsignaUbicacion() Then
                    If txtConfirmacionAutomatica.Text = "SI" Then
                        If ConfirmaUbicacion() Then
                            DisplayMsg(Me, "Verificación de producto", "Verificacion y arrastre de producto terminado con exito")
                        End If
                    Else
                        DisplayMsg(Me, "Verificación de producto", "Verificacion y asignacion de ubicacion de producto terminado con exito")
                    End If
                End If
            Else
                DisplayMsg(Me, "Verificación de producto", "Verificacion de producto terminado con exito")
            End If
        Else
            DisplayMsg(Me, "Preverificación de producto", "Preverificacion de producto terminado con exito")
        End If

    End Sub


    ''' <summary>
    ''' Follow-up when Regreso is SI. It uses the same assign-then-confirm chain, but checks
    ''' UbicacionAutomatica without first checking preverification. Every successful path ends in a
    ''' redirect to the weighed reception page, passing the document, the detail ID, IDConjunto 0
    ''' and the Ingreso flag. If assignment or confirmation fails, there is no redirect and the user
    ''' stays here with the error.
    ''' </summary>
    Private Sub ControlaVerificacionConPeso()

        If txtUbicacionAutomatica.Text = "SI" Then
            If AsignaUbicacion() Then
                If txtConfirmacionAutomatica.Text = "SI" Then
                    If ConfirmaUbicacion() Then
                        If txtIngreso.Text = "SI" Then
                            DisplayMsg(Me, "Verificación de producto", "Ingreso, verificacion y arrastre de producto terminado con exito", False)
                        Else
                            DisplayMsg(Me, "Verificación de producto", "Verificacion y arrastre de producto terminado con exito", False)
                        End If

                        ' Response.Redirect with a single argument ends the current response, so
                        ' nothing after it runs in this request. CLng throws if
                        ' txtIDDetalleIngreso does not hold a number.
                        Response.Redirect("/LORSANIX/Entradas/ent_RecepcionPartidaPeso.aspx?IDDocto=" & Trim(txtDocto.Text) & "&IDDetalleIngreso=" & CLng(txtIDDetalleIngreso.Text) & "&IDConjunto=" & 0 & "&Ingreso=" & txtIngreso.Text.Trim())
                    End If
                Else
                    If txtIngreso.Text = "SI" Then
                        DisplayMsg(Me, "Verificación de producto", "Ingreso, verificacion y asignacion de ubicacion de producto terminado con exito", False)
                    Else
                        DisplayMsg(Me, "Verificación de producto", "Verificacion y asignacion de ubicacion de producto terminado con exito", False)
                    End If
                    Response.Redirect("/LORSANIX/Entradas/ent_RecepcionPartidaPeso.aspx?IDDocto=" & Trim(txtDocto.Text) & "&IDDetalleIngreso=" & CLng(txtIDDetalleIngreso.Text) & "&IDConjunto=" & 0 & "&Ingreso=" & txtIngreso.Text.Trim())
                End If
            End If
        Else
            ' Without automatic location, the message is chosen first by Ingreso and only then by
            ' the preverification flag.
            If txtIngreso.Text = "SI" Then
                DisplayMsg(Me, "Verificación de producto", "Ingreso y verificacion de producto terminado con exito", False)
            Else
                If txtPreverificacion.Text = "NO" Then
                    DisplayMsg(Me, "Verificación de producto", "Verificacion de producto terminado con exito", False)
                Else
                    DisplayMsg(Me, "Preverificación de producto", "Preverificacion de producto terminado con exito", False)
                End If
            End If
            Response.Redirect("/LORSANIX/Entradas/ent_RecepcionPartidaPeso.aspx?IDDocto=" & Trim(txtDocto.Text) & "&IDDetalleIngreso=" & CLng(txtIDDetalleIngreso.Text) & "&IDConjunto=" & 0 & "&Ingreso=" & txtIngreso.Text.Trim())
        End If

    End Sub

    ''' <summary>
    ''' Checks that the typed quality state code exists by counting EstadoCalidad records with that
    ''' key. The key is trimmed and upper-cased exactly as VerificaIngreso later receives it. A
    ''' count above 0 returns True. A zero count or a lookup error shows a message and returns
    ''' False, which stops the verification.
    ''' </summary>
    Private Function EstadoCalidad() As Boolean

        Dim objEstadoCalidad As New EntidadABCStr_Class(EntidadABCStr_Class.Entidad.EstadoCalidad)
        Dim lngNumRegistros As Long

        objEstadoCalidad.ID = txtIDEstadoCalidad.Text.Trim.ToUpper
        lngNumRegistros = objEstadoCalidad.CuentaPorCondicion(EntidadABCStr_Class.OpcionCuenta.CuentaPorLlave)

        If Not objEstadoCalidad.Err Then
            If lngNumRegistros > 0 Then
                EstadoCalidad = True
            Else
                EstadoCalidad = False
                DisplayError(Me, "No existe el estado de calidad")
            End If
        Else
            EstadoCalidad = False
            DisplayError(Me, objEstadoCalidad.ErrorStr)
        End If

        objEstadoCalidad = Nothing
        Return EstadoCalidad

    End Function

    ''' <summary>
    ''' Gathers the same values and makes the same VerificaIngreso call as VerificaProductoConCero,
    ''' but uses the quantity the user entered. On success it passes control to a follow-up method
    ''' instead of showing a message itself.
    ''' </summary>
    Private Sub VerificaProducto()
        Dim objVerificaIngreso As New VerificaIngreso_Class
        Dim strIDConjunto As String
        Dim strIDUsuario As String
        Dim strIDProducto As String
        Dim strIDEstadoCalidad As String
        Dim strLoteInterno As String
        Dim strLoteFabricante As String
        Dim strLoteProveedor As String
        Dim strFechaCaducidad As String
        Dim intCajaXConjunto As Integer
        Dim intUnidadXCaja As Integer
        Dim dblCantidad As Double
        Dim IRolIngreso As Integer
        Dim Verificacion As String

        IRolIngreso = CType(Session("Rol"), Integer)
        Verificacion = txtPreverificacion.Text

        strIDConjunto = txtIDConjunto.Text.Trim
        strIDUsuario = User.Identity.Name
        strIDProducto = txtIDProducto.Text.Trim
        strIDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper
        strLoteInterno = txtLoteInterno.Text
        strLoteFabricante = txtLoteFabricante.Text.Trim
        strLoteProveedor = txtLoteProveedor.Text.Trim
    strFechaCaducidad = txtFechaCaducidad.Text.Trim

        Dim MostrarErr As Boolean

        If txtIDEstadoCalidad.Text() <> Nothing Then
            MostrarErr = EstadoCalidad()
        Else
            MostrarErr = True
        End If

        If MostrarErr Then

            If txtCajaXConjunto.Text() <> Nothing Then
                intCajaXConjunto = CInt((txtCajaXConjunto.Text()))
            End If

            If txtUnidadXCaja.Text() <> Nothing Then
                intUnidadXCaja = CInt((txtUnidadXCaja.Text()))
            End If

            If txtCantidad.Text() <> Nothing Then
                dblCantidad = CDbl((txtCantidad.Text()))
            End If
                                  

            'Nueva invocación
            objVerificaIngreso.VerificaIngreso(strIDConjunto, strIDUsuario, dblCantidad, IRolIngreso, Verificacion, strIDProducto,
                                              strIDEstadoCalidad, strLoteFabricante, strLoteProveedor, strLoteInterno, strFechaCaducidad, intCajaXConjunto, intUnidadXCaja)

            ' Regreso SI means the page was reached from the weighed reception flow, so the
            ' follow-up must redirect back there; any other value stays on this page.
            If Not objVerificaIngreso.Err Then
                If txtRegreso.Text = "SI" Then
                    ControlaVerificacionConPeso()
                Else
                    ControlaVerificacionSinPeso()
                End If
            Else
                DisplayError(Me, objVerificaIngreso.ErrorStr)
            End If

        End If

        objVerificaIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Shows or collapses each verification field according to the Verifica* flags that
    ''' ConfiguracionIngreso stored in text boxes. When MostrarDatosVerificacion is SI, it also
    ''' prefills the fields from the pallet. Fields that are not verified have their label hidden,
    ''' and the box is passed to CambioTamano with 1, 1 instead of being set invisible.
    ''' </summary>
    Private Sub refreshCampos(ByVal _Conjunto As Conjunto_Class, ByVal _ConfiguracionIngreso As ConfiguracionIngreso_Class)

        ' The quantity is prefilled only when the box is still empty, which Page_Load arranges
        ' when the query string quantity is 0. A nonzero quantity from the query string is kept as
        ' given.
        If _ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
            If txtCantidad.Text = Nothing Then
                txtCantidad.Text = CStr(_Conjunto.Cantidad)
            End If
        End If

        If txtVerificaProducto.Text = "SI" Then
            lblProducto.Visible = True
            txtIDProducto.Visible = True
            CambioTamano(txtIDProducto, 22, 200)
            If _ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                txtIDProducto.Text = _Conjunto.IDProducto
            End If
        Else
            lblProducto.Visible = False
            CambioTamano(txtIDProducto, 1, 1)
            End If

        If txtVerificaEstadoCalidad.Text = "SI" Then
            lblEstadoCalidad.Visible = True
            CambioTamano(txtIDEstadoCalidad, 22, 100)
            If _ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                txtIDEstadoCalidad.Text = _Conjunto.IDEstadoCalidad
            End If
        Else
            lblEstadoCalidad.Visible = False
            CambioTamano(txtIDEstadoCalidad, 1, 1)
        End If

        ' Manufacturer lot, supplier lot and expiry date show their field for OB as well as SI.
        ' Product, quality state, internal lot and packing show theirs only for SI.
        If txtVerificaLoteFabricante.Text = "SI" Or txtVerificaLoteFabricante.Text = "OB" Then
            lblLoteFabricante.Visible = True
            CambioTamano(txtLoteFabricante, 22, 200)
            If _ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                txtLoteFabricante.Text = _Conjunto.LoteFabricante
            End If
        Else
            lblLoteFabricante.Visible = False
            CambioTamano(txtLoteFabricante, 1, 1)
        End If

        If txtVerificaLoteProveedor.Text = "SI" Or txtVerificaLoteProveedor.Text = "OB" Then
            lblLoteProveedor.Visible = True
            CambioTamano(txtLoteProveedor, 22, 200)
            If _ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                txtLoteProveedor.Text = _Conjunto.LoteProveedor
            End If
        Else
            lblLoteProveedor.Visible = False
            CambioTamano(txtLoteProveedor, 1, 1)
        End If

        If txtVerificaLoteInterno.Text = "SI" Then
            lblLoteInterno.Visible = True
            CambioTamano(txtLoteInterno, 22, 200)
            If _ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                txtLoteInterno.Text = _Conjunto.LoteInterno
            End If
        Else
            lblLoteInterno.Visible = False
            CambioTamano(txtLoteInterno, 1, 1)
        End If

        ' One Armado flag controls both boxes-per-pallet and units-per-box, so the two always
        ' appear or collapse together.
        If txtVerificaArmado.Text = "SI" Then
            lblCajaXConjunto.Visible = True
            CambioTamano(txtCajaXConjunto, 22, 100)
            lblUnidadXCaja.Visible = True
            CambioTamano(txtUnidadXCaja, 22, 80)
            If _ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                txtCajaXConjunto.Text = CStr(_Conjunto.CajaXConjunto)
                txtUnidadXCaja.Text = CStr(_Conjunto.UnidadXCaja)
            End If
        Else
            lblCajaXConjunto.Visible = False
            CambioTamano(txtCajaXConjunto, 1, 1)
            lblUnidadXCaja.Visible = False
            CambioTamano(txtUnidadXCaja, 1, 1)
        End If

        If txtVerificaFechaCaducidad.Text = "SI" Or txtVerificaFechaCaducidad.Text = "OB" Then
            lblFechaCaducidad.Visible = True
            CambioTamano(txtFechaCaducidad, 22, 70)
            If _ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                txtFechaCaducidad.Text = CStr(_Conjunto.FechaCaducidad)
            End If
        Else
            lblFechaCaducidad.Visible = False
            CambioTamano(txtFechaCaducidad, 1, 1)
        End If

    End Sub

    ''' <summary>
    ''' Loads the entry configuration for the pallet's warehouse, company, entry type and product.
    ''' It copies the flags into text boxes so that refreshCampos, the Accept and cancel handlers
    ''' and the follow-up methods can read them on later postbacks. Conjunto and DocumentoIngreso
    ''' must fill the key boxes first, because CLng and CInt throw on empty text.
    ''' </summary>
    Private Sub ConfiguracionIngreso(ByVal _Conjunto As Conjunto_Class)

        Dim objConfiguracionIngreso As New ConfiguracionIngreso_Class

        objConfiguracionIngreso.IDBodega = CLng(txtIDBodega.Text)
        objConfiguracionIngreso.IDCompania = CLng(txtIDCompania.Text)
        objConfiguracionIngreso.IDTipoIngreso = CInt(txtIDTipoIngreso.Text)
        objConfiguracionIngreso.IDProducto = Trim(txtIDProductoConjunto.Text)

        objConfiguracionIngreso.SeleccionaProceso()

        If objConfiguracionIngreso.Err Then
            DisplayError(Me, objConfiguracionIngreso.ErrorStr)
        Else
            ' txtDiasCaducidad is read back with CInt in cmdAceptar whenever the expiry date is
            ' validated, so it must hold a number by then.
            txtPorcentajeReciboAdicional.Text = CStr(objConfiguracionIngreso.PorcentajeReciboAdicional)
            txtVerificaEstadoCalidad.Text = objConfiguracionIngreso.VerificaEstadoCalidad
            txtVerificaLoteFabricante.Text = objConfiguracionIngreso.VerificaLoteFabricante
            txtVerificaLoteProveedor.Text = objConfiguracionIngreso.VerificaLoteProveedor
            txtVerificaLoteInterno.Text = objConfiguracionIngreso.VerificaLoteInterno
            txtVerificaArmado.Text = objConfiguracionIngreso.VerificaArmado
            txtVerificaProducto.Text = objConfiguracionIngreso.VerificaProducto
            txtVerificaFechaCaducidad.Text = objConfiguracionIngreso.VerificaFechaCaducidad
            txtUbicacionAutomatica.Text = objConfiguracionIngreso.UbicacionAutomatica
            txtConfirmacionAutomatica.Text = objConfiguracionIngreso.ConfirmacionAutomatica
            txtPesarProducto.Text = objConfiguracionIngreso.PesarProducto
            txtAplicaPreverificacion.Text = objConfiguracionIngreso.AplicaPreVerificacion
            txtDiasCaducidad.Text = CStr(objConfiguracionIngreso.DiasCaducidad)

            refreshCampos(_Conjunto, objConfiguracionIngreso)

        End If

        objConfiguracionIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Looks up the pallet's entry document by key only to obtain its entry type, which
    ''' ConfiguracionIngreso needs. On error the chain stops here, and no configuration flags or
    ''' field layout are applied.
    ''' </summary>
    Private Sub DocumentoIngreso(ByVal _Conjunto As Conjunto_Class)

        Dim objDocumentoIngreso As New DocumentoIngreso_Class

        objDocumentoIngreso.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim

        objDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If objDocumentoIngreso.Err Then
            DisplayError(Me, objDocumentoIngreso.ErrorStr)
        Else
            txtIDTipoIngreso.Text = CStr(objDocumentoIngreso.IDTipoIngreso)
            ConfiguracionIngreso(_Conjunto)
        End If

        objDocumentoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Starts the load chain Conjunto, DocumentoIngreso, ConfiguracionIngreso, refreshCampos. It
    ''' reads the pallet by ID and copies its keys and descriptive data into text boxes. The loaded
    ''' object is passed down the chain, so refreshCampos can prefill verification fields without a
    ''' second lookup.
    ''' </summary>
    Private Sub Conjunto()

        Dim objConjunto As New Conjunto_Class

        objConjunto.IDConjunto = txtIDConjunto.Text.Trim

        objConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If objConjunto.Err Then
            DisplayError(Me, objConjunto.ErrorStr)
        Else
            txtIDBodega.Text = CStr(objConjunto.IDBodega)
            txtIDCompania.Text = CStr(objConjunto.IDCompania)
            txtIDDocumentoIngreso.Text = objConjunto.IDDocumentoIngreso
            txtIDProductoConjunto.Text = objConjunto.IDProducto
            txtNombreProducto.Text = objConjunto.NombreProducto
            txtLoteInternoConjunto.Text = objConjunto.LoteInterno
            txtUnidadXCajaConjunto.Text = CStr(objConjunto.UnidadXCaja)
            txtCajaXConjuntoConjunto.Text = CStr(objConjunto.CajaXConjunto)
            txtCantidadConjunto.Text = CStr(objConjunto.Cantidad)
            txtPesar.Text = objConjunto.Pesar
            DocumentoIngreso(objConjunto)
        End If

        objConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Runs on every request, before any page data loads. On postbacks it first calls
    ''' EliminaCookie. Valida then checks the user name and session role with fixed numeric
    ''' arguments. A refusal redirects to the invalid access page, which ends the request.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Page)
        End If

        If txtPreverificacion.Text = "NO" Then
            If Not objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), _
            1, _
            2, _
            16, _
            5) Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            End If
        Else


            If Not objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), _
               1, _
               2, _
               16, _
               5) Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            End If

        End If
        objSeguridad = Nothing

    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks, so the preverification flag and title always
    ''' follow the query string. A missing parameter leaves the box empty, and any value other than
    ''' NO gets the preverification title.
    ''' </summary>
    Private Sub InicializaVerificacion()
        txtPreverificacion.Text = Me.Page.Request.QueryString.Get("Preverificacion")

        If txtPreverificacion.Text = "NO" Then
            lblVerificacion.Text = "Verificación de producto"
        Else
            lblVerificacion.Text = "Preverificación de producto"
        End If
    End Sub
#End Region

#Region " Eventos "

    ''' <summary>
    ''' The title and permission checks run first on every request. Query string reading and the
    ''' pallet load run only on the first request; after that, the text boxes carry those values
    ''' across postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        InicializaVerificacion()
        ValidaPermisos()

        If Not IsPostBack Then

            txtDocto.Text = Me.Page.Request.QueryString.Get("IDDocto").Trim()
            ' A missing IDDetalleIngreso becomes 0 through CInt, while a non-numeric one throws
            ' here.
            txtIDDetalleIngreso.Text = CStr(CInt(Me.Page.Request.QueryString.Get("IDDetalleIngreso")))
            txtIDConjunto.Text = CStr(Me.Page.Request.QueryString.Get("IDConjunto").Trim())
            ' A missing Cantidad converts to 0 through CDbl, so it ends up as an empty box just
            ' like an explicit 0.
            txtCantidad.Text = CStr(CDbl(Me.Page.Request.QueryString.Get("Cantidad")))
            ' Only a quantity of exactly zero clears the box. An empty box lets refreshCampos
            ' fill in the pallet's stored quantity.
            If CDbl(txtCantidad.Text) = 0 Then
                txtCantidad.Text = Nothing
            End If

            ' Trim on a missing parameter throws NullReferenceException. First loads therefore
            ' need IDDocto, IDConjunto, Preverificacion, Regreso and Ingreso in the query string.
            txtPreverificacion.Text = Me.Page.Request.QueryString.Get("Preverificacion").Trim()
            txtRegreso.Text = Me.Page.Request.QueryString.Get("Regreso").Trim()
            txtIngreso.Text = Me.Page.Request.QueryString.Get("Ingreso").Trim()


            Conjunto()
            LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            LongitudTextConjunto(Session("Cia"), txtLoteProveedor)
            LongitudTextConjunto(Session("Cia"), txtLoteFabricante)
        End If

    End Sub

    ''' <summary>
    ''' The expiry date is normalized through ObtieneCaducidad before any check, so validation and
    ''' VerificaIngreso both see the converted value. In every branch, a preverification (SI) runs
    ''' only when the configuration's AplicaPreverificacion is SI; otherwise it shows an error and
    ''' nothing is sent.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        Dim Caducidad As String

        If txtFechaCaducidad.Text.Trim <> Nothing Then
            txtFechaCaducidad.Text = ObtieneCaducidad(txtFechaCaducidad.Text.Trim, txtIDProducto.Text.Trim)
        End If

        ' Only NO skips date validation. SI, OB, or an empty flag after a failed configuration
        ' load all go through ValidaFecha and ValidaDiasCaducidad.
        If txtVerificaFechaCaducidad.Text = "NO" Then

        If txtPreverificacion.Text() = "SI" Then
            If txtAplicaPreverificacion.Text = "SI" Then
                VerificaProducto()
            Else
                DisplayError(Me, "El producto del conjunto o el tipo de ingreso del mismo no esta configurado para realizar este proceso")
            End If
        Else
            VerificaProducto()
            End If

        Else

            If ValidaFecha(txtFechaCaducidad.Text.Trim) Then

                ' Caducidad is read only when this check fails, and its text becomes the error
                ' shown. CInt throws if txtDiasCaducidad is empty.
                If ValidaDiasCaducidad(txtFechaCaducidad.Text.Trim, CInt(txtDiasCaducidad.Text), Caducidad) Then

                    If txtPreverificacion.Text() = "SI" Then
                        If txtAplicaPreverificacion.Text = "SI" Then
                            VerificaProducto()
                        Else
                            DisplayError(Me, "El producto del conjunto o el tipo de ingreso del mismo no esta configurado para realizar este proceso")
                        End If
                    Else
                        VerificaProducto()
                    End If

                Else

                    DisplayError(Me, Caducidad)
                End If

            Else
                DisplayError(Me, "El formato de la fecha de caducidad es incorrecto")
            End If

        End If

    End Sub
    ''' <summary>
    ''' Forces the quantity box to 0 before VerificaProductoConCero reads it back with CDbl. On this
    ''' path the expiry date is neither normalized nor validated. Preverification mode still needs
    ''' AplicaPreverificacion SI.
    ''' </summary>
    Private Sub cmdCancelarPallet_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelarPallet.ServerClick
        txtCantidad.Text = CStr(0)

        If txtPreverificacion.Text() = "SI" Then
            If txtAplicaPreverificacion.Text = "SI" Then
                VerificaProductoConCero()
            Else
                DisplayError(Me, "El producto del conjunto o el tipo de ingreso del mismo no esta configurado para realizar este proceso")
            End If
            Else
            VerificaProductoConCero()
        End If

    End Sub
#End Region

End Class
