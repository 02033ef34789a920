' Serves a single ASP.NET page that adds, edits or deletes a record in one of several small
' catalog tables, chosen by the "Entidad" query string. An "Identificador" of "0" means a new
' record, and any other value is the ID of an existing one. Page_Load checks permissions on every
' request, and on the first request it copies the table name into lblNombreTabla. Each operation
' then calls Clase, which reads that label to build a fresh data object, sets ID and Nombre on it,
' calls one method and checks Err/ErrorStr, so the label must keep its text across postbacks.
Partial Class EntidadABC_ABC
    Inherits System.Web.UI.Page
#Region "Funciones"
    ''' <summary>
    ''' Maps the table name held in lblNombreTabla to a new EntidadABC_Class for the matching
    ''' entity. With no As clause the function returns Object, so callers use late binding. A name
    ''' that is not listed falls through, and the function returns Nothing.
    ''' </summary>
    Private Function Clase()
        'Selecciona el objeto dependiendo de la tabla
        Select Case lblNombreTabla.Text
            Case "Bloqueo" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.Bloqueo)
            Case "ClaseDefinicionAlmacenaje" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.ClaseDefinicionAlmacenaje)
            Case "DivisionProducto" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.DivisionProducto)
            Case "DirectorioArchivo" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.DirectorioArchivo)
            Case "FamiliaProducto" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.FamiliaProducto)
            Case "GrupoProducto" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.GrupoProducto)
            Case "GrupoUbicacion" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.GrupoUbicacion)
            Case "LineaVenta" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.LineaVenta)

            Case "MotivoCancelacion" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.MotivoCancelacion)
            Case "MotivoControlCalidad" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.MotivoControlCalidad)
            Case "Proceso" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.Proceso)
            Case "Rol" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.Rol)
            Case "Servidor" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.Servidor)
            Case "Sistema" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.Sistema)
            Case "TipoContenedor" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.TipoContenedor)
            Case "TipoDestino" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.TipoDestino)
            Case "TipoIngreso" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.TipoIngreso)
            Case "TipoOrigen" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.TipoOrigen)
            Case "TipoRuta" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.TipoRuta)
            Case "TipoReporte" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.TipoReporte)
        End Select
    End Function
    ''' <summary>
    ''' Deletes the record whose ID comes from the query string. On success it sends the browser
    ''' back to the list page for the same entity.
    ''' </summary>
    Private Sub Elimina()
        With Clase()
            ' A non-numeric "Identificador" makes CInt throw InvalidCastException, which nothing
            ' here catches.
            .ID = CInt(Me.Page.Request.QueryString.Get("Identificador"))
            .Elimina()
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
                Response.Redirect("/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=" & lblNombreTabla.Text)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Clears the form and asks for a new suggested ID, so the page is ready for the next record
    ''' after a successful add.
    ''' </summary>
    Private Sub Inicializa()
        txtID.Text = Nothing
        txtNombre.Text = Nothing
        Maximo()
    End Sub
    ''' <summary>
    ''' Handles the Aceptar button for both modes. Add mode takes the ID the user typed, and edit
    ''' mode takes it from the query string. After a successful add the page stays open and resets,
    ''' while a successful edit returns to the list page.
    ''' </summary>
    Private Sub Actualiza()
        With Clase()
            .Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
            ' "0" selects add mode, the same test Page_Load and ValidaPermisos use.
            If Me.Page.Request.QueryString.Get("Identificador") = "0" Then
                ' An empty or non-numeric text is reported to the user and nothing is saved. Maximo only
                ' fills in a suggestion, and the user may overwrite it.
                Try
                    .ID = CInt(txtID.Text)
                Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                    Common_Class.DisplayError(Me, "El identificador debe ser un número válido")
                    Exit Sub
                End Try
                .Agrega()
            Else
                ' In edit mode the ID textbox is ignored, so the record updated is always the one
                ' the page was opened for.
                .ID = CInt(Me.Page.Request.QueryString.Get("Identificador"))
                .Modifica()
            End If
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                ' The query string is read again to choose the outcome, because the branch above
                ' does not keep the mode.
                If Me.Page.Request.QueryString.Get("Identificador") = "0" Then
                    Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                    Inicializa()
                Else
                    Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                    Response.Redirect("/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=" & lblNombreTabla.Text)
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Suggests the next ID as the current maximum plus one. For example, if .Maximo returns 17,
    ''' txtID shows 18. If the lookup fails, the error is shown and txtID is left as it was.
    ''' </summary>
    Private Sub Maximo()
        With Clase()
            Dim lngConsecutivo As Long = .Maximo
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                txtID.Text = lngConsecutivo + 1
            End If
        End With
    End Sub
    ''' <summary>
    ''' Loads the existing record named by the query string and fills the ID and name boxes with its
    ''' values. It runs only on the first request in edit mode.
    ''' </summary>
    Private Sub refreshCampos()
        With Clase()
            .ID = CInt(Me.Page.Request.QueryString.Get("Identificador"))
            .SeleccionaProceso()
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                txtID.Text = .ID
                txtNombre.Text = .Nombre
            End If
        End With
    End Sub
    ''' <summary>
    ''' Sets the on-screen title for the table. A name that is not listed leaves lblTitulo
    ''' unchanged.
    ''' </summary>
    Private Sub ObtieneTitulo()
        'Selecciona el título dependiendo de la tabla
        Select Case lblNombreTabla.Text
            Case "Bloqueo" : lblTitulo.Text = "Bloqueo"
            Case "ClaseDefinicionAlmacenaje" : lblTitulo.Text = "Clase Definición Almacenaje"
            Case "DivisionProducto" : lblTitulo.Text = "División Producto"
            Case "DirectorioArchivo" : lblTitulo.Text = "Directorio Archivo"
            Case "Estacion" : lblTitulo.Text = "Estación"
            Case "FamiliaProducto" : lblTitulo.Text = "Familia Producto"
            Case "GrupoProducto" : lblTitulo.Text = "Grupo Producto"
            Case "GrupoUbicacion" : lblTitulo.Text = "Grupo Ubicación"
            Case "LineaVenta" : lblTitulo.Text = "Línea de Venta"

            Case "MotivoCancelacion" : lblTitulo.Text = "Motivo Cancelación"
            Case "MotivoControlCalidad" : lblTitulo.Text = "Motivo Control Calidad"
            Case "Proceso" : lblTitulo.Text = "Proceso"
            Case "Rol" : lblTitulo.Text = "Rol"
            Case "Servidor" : lblTitulo.Text = "Servidor"
            Case "Sistema" : lblTitulo.Text = "Sistema"
            Case "TipoContenedor" : lblTitulo.Text = "Tipo Contenedor"
            Case "TipoDestino" : lblTitulo.Text = "Tipo Destino"
            Case "TipoIngreso" : lblTitulo.Text = "Tipo Ingreso"
            Case "TipoOrigen" : lblTitulo.Text = "Tipo Origen"
            Case "TipoRuta" : lblTitulo.Text = "Tipo Ruta"
            Case "TipoReporte" : lblTitulo.Text = "Tipo Reporte"
        End Select

    End Sub
    ''' <summary>
    ''' Stores the key column name for the table in lblNombreCampo. Nothing else in this class reads
    ''' it back.
    ''' </summary>
    Private Sub ObtieneCampo()
        'Selecciona el campo dependiendo de la tabla
        Select Case lblNombreTabla.Text
            Case "Bloqueo" : lblNombreCampo.Text = "IDBloqueo"
            Case "ClaseDefinicionAlmacenaje" : lblNombreCampo.Text = "IDClaseDefinicionAlmacenaje"
            Case "DivisionProducto" : lblNombreCampo.Text = "IDDivisionProducto"
            Case "DirectorioArchivo" : lblNombreCampo.Text = "IDDirectorioArchivo"
            Case "Estacion" : lblNombreCampo.Text = "IDEstacion"
            Case "FamiliaProducto" : lblNombreCampo.Text = "IDFamiliaProducto"
            Case "GrupoProducto" : lblNombreCampo.Text = "IDGrupoProducto"
            Case "GrupoUbicacion" : lblNombreCampo.Text = "IDGrupoUbicacion"
            Case "LineaVenta" : lblNombreCampo.Text = "IDLineaVenta"

            Case "MotivoCancelacion" : lblNombreCampo.Text = "IDMotivoCancelacion"
            Case "MotivoControlCalidad" : lblNombreCampo.Text = "IDMotivoControlCalidad"
            Case "Proceso" : lblNombreCampo.Text = "IDProceso"
            Case "Rol" : lblNombreCampo.Text = "IDRol"
            Case "Servidor" : lblNombreCampo.Text = "IDServidor"
            Case "Sistema" : lblNombreCampo.Text = "IDSistema"
            Case "TipoContenedor" : lblNombreCampo.Text = "IDTipoContenedor"
            Case "TipoDestino" : lblNombreCampo.Text = "IDTipoDestino"
            Case "TipoIngreso" : lblNombreCampo.Text = "IDTipoIngreso"
            Case "TipoOrigen" : lblNombreCampo.Text = "IDTipoOrigen"
            Case "TipoRuta" : lblNombreCampo.Text = "IDTipoRuta"
            Case "TipoReporte" : lblNombreCampo.Text = "IDTipoReporte"
        End Select
    End Sub
    ''' <summary>
    ''' Both helpers switch on lblNombreTabla, so this must run after Page_Load has set that label.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        'Inicializa los campos del grid
        ObtieneCampo()
        ObtieneTitulo()
    End Sub
    ''' <summary>
    ''' Used only in edit mode: it enables the delete button and makes the ID box non-editable,
    ''' since the key of an existing record comes from the query string.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtID)
    End Sub
    ''' <summary>
    ''' Decides whether the user may open the page and which buttons they see. It reads "Entidad"
    ''' from the query string rather than the label, so it works the same on postbacks.
    ''' </summary>
    Private Sub ValidaPermisos()
        'Valida permisos
        Dim objSeguridad As New Seguridad_Class
        ' On postbacks a cookie is removed through Seguridad_Class before the permission checks
        ' are repeated.
        If Me.Page.IsPostBack Then
            objSeguridad.EliminaCookie(Me.Page)
        End If
        Dim intModulo As Integer
        Dim intSubModulo As Integer
        ' Obtiene el sistema del que se quieren consultar permisos
        Select Case Me.Page.Request.QueryString.Get("Entidad")
            Case "Bloqueo"
                intModulo = 5
                intSubModulo = 86
            Case "ClaseDefinicionAlmacenaje"
                intModulo = 5
                intSubModulo = 221
            Case "DivisionProducto"
                intModulo = 5
                intSubModulo = 71
            Case "DirectorioArchivo"
                intModulo = 5
                intSubModulo = 47
            Case "Estacion"
                intModulo = 5
                intSubModulo = 114
            Case "FamiliaProducto"
                intModulo = 5
                intSubModulo = 73
            Case "GrupoProducto"
                intModulo = 5
                intSubModulo = 72
            Case "GrupoUbicacion"
                intModulo = 5
                intSubModulo = 87
            Case "LineaVenta"
                intModulo = 5
                intSubModulo = 74

            Case "MotivoCancelacion"
                intModulo = 5
                intSubModulo = 125
            Case "MotivoControlCalidad"
                intModulo = 5
                intSubModulo = 199
            Case "Proceso"
                intModulo = 5
                intSubModulo = 179

            ' Rol is the only entity checked under module 6. Every other entity here uses module
            ' 5.
            Case "Rol"
                intModulo = 6
                intSubModulo = 7

            Case "Servidor"
                intModulo = 5
                intSubModulo = 46
            Case "Sistema"
                intModulo = 5
                intSubModulo = 177
            Case "TipoContenedor"
                intModulo = 5
                intSubModulo = 100
            Case "TipoDestino"
                intModulo = 5
                intSubModulo = 44
            Case "TipoIngreso"
                intModulo = 5
                intSubModulo = 123
            Case "TipoOrigen"
                intModulo = 5
                intSubModulo = 42
            Case "TipoRuta"
                intModulo = 5
                intSubModulo = 49
            Case "TipoReporte"
                intModulo = 5
                intSubModulo = 49
        End Select
        ' The call without a final argument decides access to the whole page. If the entity is not
        ' listed above, the module and submodule stay 0 when they are passed.
        If objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, intModulo, intSubModulo) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The extra argument is 4 when editing and 2 when adding, and it controls whether
            ' Aceptar is shown. The delete check below uses 3.
            If Not Me.Page.Request.QueryString.Get("Identificador") = "0" Then
                cmdAceptar.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, intModulo, intSubModulo, 4)
            Else
                cmdAceptar.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, intModulo, intSubModulo, 2)
            End If
            cmdBorrar.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, intModulo, intSubModulo, 3)
        End If
        objSeguridad = Nothing
    End Sub
#End Region
#Region "Page event handlers"

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'Lo requiere el Diseñador de Web Forms.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Permissions are checked first on every request. Setup runs only on the first request, and
    ''' the button handlers run after Load on postbacks, when the label set here is already
    ''' restored.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' txtNombreTabla and lblNombreTabla both take the entity name. Clase, the titles and
            ' the key field all read it from the label.
            txtNombreTabla.Text = Me.Page.Request.QueryString.Get("Entidad")
            lblNombreTabla.Text = txtNombreTabla.Text
            IniciaCamposGrid()

            ' A non-"0" ID switches the page into edit mode, which relabels the button, locks the
            ' ID and loads the record. Otherwise only a new ID is suggested.
            If Not Me.Page.Request.QueryString.Get("Identificador") = "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                Maximo()
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'Lo requiere el Diseñador de Web Forms.
    Private designerPlaceholderDeclaration As System.Object

#End Region
    ''' <summary>
    ''' One button serves both add and modify, and Actualiza picks between them from the query
    ''' string.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' The delete button is shown only if ValidaPermisos allows it, and in edit mode
    ''' InhabilitaModifica enables it.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub


End Class
