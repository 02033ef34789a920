''' <summary>
''' ASP.NET Web Forms page that adds, shows and deletes the link between a warehouse location and a
''' dock. The IDBodega, IDUbicacion and IDAnden query-string values set the mode: all three "0"
''' means add mode, and all three non-"0" means modify mode, which locks the key fields and loads
''' the stored record. Page_Load runs ValidaPermisos on every request first, and that call can
''' redirect away before anything else happens. The accept button runs Actualiza, which adds a
''' record only after ValidaUbicacion and then ExisteUbicacion pass. The delete button runs Elimina,
''' which takes its key from the query string.
''' </summary>
Public Class UbicacionAnden_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCapacidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosX As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosY As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUbicacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdAnden As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Variables"
    'Uso de Ubicacion
    Private Enum UsoUbicacion
        ''' <summary>
        ''' Value of Ubicacion_Class.IDUsoUbicacion that ValidaUbicacion requires before a location
        ''' may be linked to a dock.
        ''' </summary>
        Anden = 3
    End Enum
    

#End Region


#Region "Manejo de Datos"
    ''' <summary>
    ''' Deletes using the key from the query string, not the text boxes, so it acts on the record
    ''' the page was opened with. CLng and CInt throw if a key is missing or not numeric.
    ''' </summary>
    Private Sub Elimina()
        Dim _UbicacionAnden As New UbicacionAnden_Class

        'Seteando variables
        _UbicacionAnden.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        _UbicacionAnden.IDUbicacion = CLng(Page.Request.QueryString.Get("IDUbicacion"))
        _UbicacionAnden.IDAnden = CInt(Page.Request.QueryString.Get("IDAnden"))

        'Llamando al metodo de eliminacion
        _UbicacionAnden.Elimina()

        'Revisando errores
        If _UbicacionAnden.Err Then
            Common_Class.DisplayError(Me, _UbicacionAnden.ErrorStr)
        Else
            ' Response.Redirect ends the request, so the clearing line below runs only on the
            ' error path.
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            'Redireccionando de nuevo a la pantalla principal
            Response.Redirect("/LORSANIX/Catalogos/UbicacionAnden.aspx")
        End If

        'Limpiando
        _UbicacionAnden = Nothing
    End Sub
    ''' <summary>
    ''' Clears every field, keys included, after a successful add so the next entry starts empty.
    ''' </summary>
    Private Sub Inicializa()

        'Borrando Datos
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDUbicacion.Text = Nothing
        txtCapacidad.Text = Nothing
        txtIDNave.Text = Nothing
        txtIDArea.Text = Nothing
        txtIDSector.Text = Nothing
        txtIDPasillo.Text = Nothing
        txtIDLado.Text = Nothing
        txtPosX.Text = Nothing
        txtPosY.Text = Nothing
        txtIDAnden.Text = Nothing
        txtNombreAnden.Text = Nothing
        
    End Sub
    ''' <summary>
    ''' Returns True when the location is free, meaning no dock link exists yet for this warehouse
    ''' and location pair. For example, if location 7 in warehouse 2 is already linked, totreg is 1,
    ''' an error is shown and the result is False.
    ''' </summary>
    Private Function ExisteUbicacion() As Boolean
        Dim _UbicacionAnden As New UbicacionAnden_Class
        Dim totreg As Long = 0

        ' Safe to convert here only because ValidaUbicacion has already checked that both boxes
        ' are numeric.
        _UbicacionAnden.IDBodega = CLng(txtIDBodega.Text)
        _UbicacionAnden.IDUbicacion = CLng(txtIDUbicacion.Text)
        totreg = _UbicacionAnden.CuentaPorCondicion(UbicacionAnden_Class.OpcionCuenta.CuentaPorUbicacion)

        ' A failed count is treated as "not free", so nothing is added when the check cannot be
        ' made.
        If Not _UbicacionAnden.Err Then
            If totreg = 0 Then
                'Ubicacion libre
                ExisteUbicacion = True
            Else
                Common_Class.DisplayError(Me, "No se puede agregar o modificar porque la ubicacion ya pertenece a otro anden")
                ExisteUbicacion = False
            End If
        Else
            Common_Class.DisplayError(Me, _UbicacionAnden.ErrorStr)
            ExisteUbicacion = False
        End If

    End Function
    ''' <summary>
    ''' Runs a chain of checks: numeric keys, the location exists, its use is dock (3), and it is
    ''' not yet linked to a dock. Every failure shows its own message and falls through to Return
    ''' False.
    ''' </summary>
    Private Function ValidaUbicacion() As Boolean
        Dim _Ubicacion As New Ubicacion_Class
        ' Uses Or, not OrElse, so both IsNumeric calls always run. The result is the same either
        ' way.
        If Not IsNumeric(txtIDBodega.Text) Or Not IsNumeric(txtIDUbicacion.Text) Then
            Common_Class.DisplayError(Me, "La bodega y la ubicacion deben ser numericas")
            Return False
        End If
        _Ubicacion.IDBodega = CLng(txtIDBodega.Text)
        _Ubicacion.IDUbicacion = CLng(txtIDUbicacion.Text)

        ' Loads the location so that its IDUsoUbicacion can be checked.
        _Ubicacion.SeleccionaProceso()

        If Not _Ubicacion.Err Then
            If _Ubicacion.IDUsoUbicacion = UsoUbicacion.Anden Then
                Return ExisteUbicacion()
            Else
                Common_Class.DisplayError(Me, "No se puede agregar la ubicacion al anden porque no es de uso anden")
            End If
        Else
            Common_Class.DisplayError(Me, _Ubicacion.ErrorStr)
        End If

        Return False
        
    End Function
    Private Sub Actualiza()
        Dim _UbicacionAnden As New UbicacionAnden_Class
        Dim resultado As Boolean

        ' Adding happens only when all three keys are "0". In modify mode resultado stays False,
        ' so the click neither adds nor shows a message. A missing key compares as empty, not "0",
        ' so it does not count as add mode.
        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDUbicacion") = "0" And Page.Request.QueryString.Get("IDAnden") = "0" Then
            resultado = ValidaUbicacion()
            If resultado Then
                'Seteando la llave para agregar la información
                _UbicacionAnden.IDBodega = CLng(txtIDBodega.Text)
                _UbicacionAnden.IDUbicacion = CLng(txtIDUbicacion.Text)
                _UbicacionAnden.IDAnden = CInt(txtIDAnden.Text)

                'Agregando informacion
                _UbicacionAnden.Agrega()
            End If
        End If

        ' resultado is False by default, so only a validated add reaches the error check on
        ' Agrega.
        If resultado Then
            'Revisando si hubiera error
            If _UbicacionAnden.Err Then
                Common_Class.DisplayError(Me, _UbicacionAnden.ErrorStr)
            Else
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                'Limpiando la pantalla
                Inicializa()
            End If
        End If

        'Limpiando 
        _UbicacionAnden = Nothing

    End Sub

#End Region

#Region "Interface de Usuario"
    ''' <summary>
    ''' Copies the loaded record, including descriptive fields such as capacity and position, into
    ''' the text boxes. Numeric properties are converted to text implicitly.
    ''' </summary>
    Private Sub AsignaControles(ByVal _UbicacionAnden As UbicacionAnden_Class)

        txtIDBodega.Text = _UbicacionAnden.IDBodega
        txtNombreBodega.Text = _UbicacionAnden.NombreBodega
        txtIDUbicacion.Text = _UbicacionAnden.IDUbicacion
        txtCapacidad.Text = _UbicacionAnden.Capacidad
        txtIDNave.Text = _UbicacionAnden.IDNave
        txtIDArea.Text = _UbicacionAnden.IDArea
        txtIDSector.Text = _UbicacionAnden.IDSector
        txtIDPasillo.Text = _UbicacionAnden.IDPasillo
        txtIDLado.Text = _UbicacionAnden.IDLado
        txtPosX.Text = _UbicacionAnden.PosX
        txtPosY.Text = _UbicacionAnden.PosY
        txtIDAnden.Text = _UbicacionAnden.IDAnden
        txtNombreAnden.Text = _UbicacionAnden.NombreAnden

    End Sub
    ''' <summary>
    ''' Loads one record by its full key from the query string using SeleccionaLlave. On error the
    ''' fields stay empty and only the message is shown.
    ''' </summary>
    Private Sub refreshCampos()

        Dim _UbicacionAnden As New UbicacionAnden_Class

        'Seteando variables
        _UbicacionAnden.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        _UbicacionAnden.IDUbicacion = CLng(Page.Request.QueryString.Get("IDUbicacion"))
        _UbicacionAnden.IDAnden = CInt(Page.Request.QueryString.Get("IDAnden"))

        'Llamamos al metodo de seleccion
        _UbicacionAnden.SeleccionaProceso(UbicacionAnden_Class.OpcionConsulta.SeleccionaLlave)

        'Si hubiera error listamos la causa
        If _UbicacionAnden.Err Then
            Common_Class.DisplayError(Me, _UbicacionAnden.ErrorStr)
        Else 'Desplegamos la información de la ubicacion del anden
            'Asignando controles
            AsignaControles(_UbicacionAnden)
        End If

        'Limpiamos la Ubicacion
        _UbicacionAnden = Nothing
    End Sub
    ''' <summary>
    ''' Modify mode: locks the three key fields and hides their lookup buttons so the key cannot
    ''' change. Accept is disabled and delete is left enabled.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdAceptar.Disabled = True
        cmdBorrar.Disabled = False

        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False

        Common_Class.NoEditable(txtIDUbicacion)
        cmdUbicacion.Visible = False

        Common_Class.NoEditable(txtIDAnden)
        cmdAnden.Visible = False
        
    End Sub
    ''' <summary>
    ''' Checks access on every request, postbacks included, so button visibility is worked out again
    ''' each time. The five-argument call gates the page. The sixth argument gates actions: 4 for
    ''' the accept button in modify mode, 2 in add mode, and 3 for delete.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Permiso As New Seguridad_Class()

        If Page.IsPostBack Then
            ' The cookie is removed on postback before the checks run again.
            _Permiso.EliminaCookie(Page)
        End If

        ' 1- Ubicacion, 5- Anden 
        'opciones del 1-15
        If _Permiso.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 95) = False Then 'validando opcion 1(Ubicacion) de rol.
            ' Redirect ends the request, so no page code runs for a user without access.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Habilitando el boton grabar segun sea Alta o Modificacion
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDUbicacion") <> "0" And Page.Request.QueryString.Get("IDAnden") <> "0" Then
                ' Modify mode is decided by the same three-key test that Page_Load uses.
                cmdAceptar.Visible = _Permiso.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 95, 4)
            Else
                cmdAceptar.Visible = _Permiso.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 95, 2)
            End If

            cmdBorrar.Visible = _Permiso.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 95, 3)
        End If

        _Permiso = Nothing

    End Sub
#End Region
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region "Eventos"
    ''' <summary>
    ''' Permissions come first because they may redirect. Fields are filled only on the first
    ''' request; on postback they keep their ViewState values.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ''''''''''''''''''
        'Validando Permisos
        ''''''''''''''''''
        ValidaPermisos()


        'Validando si es PostBack
        If Not Page.IsPostBack Then
            'Mostrando el usuario
            lblUsuario.Text = User.Identity.Name

            'Validando si esta en modo agrega o modificacion
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDUbicacion") <> "0" And Page.Request.QueryString.Get("IDAnden") <> "0" Then
                ' If only some keys are "0", neither branch applies: the page stays blank and
                ' Actualiza will not add.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If

    End Sub
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' Accept only triggers the add path. See Actualiza for why modify mode does nothing here.
        Actualiza()
    End Sub
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        ' Deletes the record named in the query string, whatever is typed in the fields.
        Elimina()
    End Sub
#End Region
End Class
