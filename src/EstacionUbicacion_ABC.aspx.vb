''' <summary>
''' Web form that assigns a warehouse location to a station, driven by the query-string keys
''' IDBodega, IDEstacion and IDUbicacion. When all three are "0" the page adds a record: Aceptar
''' posts back to Actualiza, which runs ValidaUbicacion and then ExisteUbicacion before calling
''' Agrega. When none is "0", Page_Load locks the key fields, disables Aceptar and loads the record
''' through refreshCampos; Borrar then deletes by the same query-string keys and returns to the list
''' page. ValidaPermisos runs first on every request and decides both page access and which buttons
''' show.
''' </summary>
Public Class EstacionUbicacion_ABC
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Usage code compared with Ubicacion_Class.IDUsoUbicacion in ValidaUbicacion; a location with
    ''' this usage cannot be assigned to a station.
    ''' </summary>
    Private Enum UsoUbicacion
        Anden = 3
    End Enum

    ''' <summary>
    ''' Deletes the record named by the query-string keys, not by the text boxes. CLng and CInt
    ''' throw if a key is missing or not numeric.
    ''' </summary>
    Private Sub Elimina()
        Dim _EstacionUbicacion As EstacionUbicacion_Class
        _EstacionUbicacion = New EstacionUbicacion_Class

        _EstacionUbicacion.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        _EstacionUbicacion.IDEstacion = CInt(Page.Request.QueryString.Get("IDEstacion"))
        _EstacionUbicacion.IDUbicacion = CLng(Page.Request.QueryString.Get("IDUbicacion"))

        _EstacionUbicacion.Elimina()

        ' On failure the page stays put and shows ErrorStr; only success leads to the redirect
        ' back to the list page.
        If _EstacionUbicacion.Err Then
            Common_Class.DisplayError(Me, _EstacionUbicacion.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/EstacionUbicacion.aspx")
        End If

        _EstacionUbicacion = Nothing
    End Sub

    ''' <summary>
    ''' Clears every field after a successful add so the form is ready for the next entry.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDEstacion.Text = Nothing
        txtNombreEstacion.Text = Nothing
        txtIDUbicacion.Text = Nothing
        txtCapacidad.Text = Nothing
        txtIDNave.Text = Nothing
        txtIDArea.Text = Nothing
        txtIDSector.Text = Nothing
        txtIDPasillo.Text = Nothing
        txtIDLado.Text = Nothing
        txtPosX.Text = Nothing
        txtPosY.Text = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when the location is still free, meaning no station-location record exists
    ''' yet for this IDBodega and IDUbicacion. It expects numeric text boxes, which ValidaUbicacion
    ''' checks before calling it; otherwise CLng would throw.
    ''' </summary>
    Private Function ExisteUbicacion() As Boolean

        Dim _EstacionUbicacion As EstacionUbicacion_Class
        Dim intNumero As Long = 0

        _EstacionUbicacion = New EstacionUbicacion_Class

        _EstacionUbicacion.IDBodega = CLng(txtIDBodega.Text)
        _EstacionUbicacion.IDUbicacion = CLng(txtIDUbicacion.Text)

        ' The count ignores the station, so a location already linked to any station is rejected.
        ' For example, a count of 1 shows the error and returns False.
        intNumero = _EstacionUbicacion.CuentaPorCondicion(EstacionUbicacion_Class.OpcionCuenta.CuentaPorUbicacion)

        If Not _EstacionUbicacion.Err Then
            If intNumero = 0 Then
                Return True
            Else
                Common_Class.DisplayError(Me, "No se puede agregar o modificar porque la ubicacion ya pertenece a otra estacion")
                Return False
            End If

        Else
            Common_Class.DisplayError(Me, _EstacionUbicacion.ErrorStr)
            Return False
        End If

    End Function

    ''' <summary>
    ''' First gate for an add, returning True only if every check passes. The keys must be numeric,
    ''' the location must load without error, its usage must not be Anden, and ExisteUbicacion must
    ''' then pass.
    ''' </summary>
    Private Function ValidaUbicacion() As Boolean
        Dim _Ubicacion As Ubicacion_Class

        ' Because Or evaluates both operands, either box being non-numeric (for example "12" and
        ' "A3") fails here before any CLng runs.
        If Not IsNumeric(txtIDBodega.Text) Or Not IsNumeric(txtIDUbicacion.Text) Then
            Common_Class.DisplayError(Me, "La bodega y la ubicacion deben ser numericas")
            Return False
        End If

        _Ubicacion = New Ubicacion_Class
        _Ubicacion.IDBodega = CLng(txtIDBodega.Text)
        _Ubicacion.IDUbicacion = CLng(txtIDUbicacion.Text)

        _Ubicacion.SeleccionaProceso()

        If Not _Ubicacion.Err Then
            If _Ubicacion.IDUsoUbicacion <> UsoUbicacion.Anden Then
                Return ExisteUbicacion()
            Else
                Common_Class.DisplayError(Me, "No se puede agregar la ubicacion al anden porque es de uso anden")
                Return False
            End If
        Else
            Common_Class.DisplayError(Me, _Ubicacion.ErrorStr)
            Return False
        End If
    End Function


    Private Sub Actualiza()

        Dim _EstacionUbicacion As EstacionUbicacion_Class
        ' llaves starts False, so the result report below runs only after the add branch has
        ' validated and called Agrega.
        Dim llaves As Boolean

        _EstacionUbicacion = New EstacionUbicacion_Class

        ' Add mode requires all three query-string keys to equal "0".
        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDEstacion") = "0" And Page.Request.QueryString.Get("IDUbicacion") = "0" Then
            'Agregar
            llaves = ValidaUbicacion()
            If llaves Then
                _EstacionUbicacion.IDBodega = CLng(txtIDBodega.Text)
                _EstacionUbicacion.IDEstacion = txtIDEstacion.Text
                _EstacionUbicacion.IDUbicacion = CLng(txtIDUbicacion.Text)

                _EstacionUbicacion.Agrega()
            End If
        End If

        If llaves Then
            If _EstacionUbicacion.Err Then
                Common_Class.DisplayError(Me, _EstacionUbicacion.ErrorStr)
            Else
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                ' Fields are cleared only after a successful Agrega; on an error the entered
                ' values stay on the form.
                Inicializa()
            End If
        End If

        _EstacionUbicacion = Nothing
    End Sub

    ''' <summary>
    ''' Copies the loaded record, including the bodega and estacion names and the location details,
    ''' into the text boxes.
    ''' </summary>
    Private Sub AsignaControles(ByVal _EstacionUbicacion As EstacionUbicacion_Class)
        txtIDBodega.Text = _EstacionUbicacion.IDBodega
        txtNombreBodega.Text = _EstacionUbicacion.NombreBodega
        txtIDEstacion.Text = _EstacionUbicacion.IDEstacion
        txtNombreEstacion.Text = _EstacionUbicacion.NombreEstacion
        txtIDUbicacion.Text = _EstacionUbicacion.IDUbicacion
        txtCapacidad.Text = _EstacionUbicacion.Capacidad
        txtIDNave.Text = _EstacionUbicacion.IDNave
        txtIDArea.Text = _EstacionUbicacion.IDArea
        txtIDSector.Text = _EstacionUbicacion.IDSector
        txtIDPasillo.Text = _EstacionUbicacion.IDPasillo
        txtIDLado.Text = _EstacionUbicacion.IDLado
        txtPosX.Text = _EstacionUbicacion.PosX
        txtPosY.Text = _EstacionUbicacion.PosY
    End Sub

    ''' <summary>
    ''' Loads one record by its full three-part key from the query string and fills the form; on
    ''' error the fields keep their current values.
    ''' </summary>
    Private Sub refreshCampos()

        Dim _EstacionUbicacion As EstacionUbicacion_Class

        _EstacionUbicacion = New EstacionUbicacion_Class

        _EstacionUbicacion.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        _EstacionUbicacion.IDEstacion = CInt(Page.Request.QueryString.Get("IDEstacion"))
        _EstacionUbicacion.IDUbicacion = CLng(Page.Request.QueryString.Get("IDUbicacion"))

        _EstacionUbicacion.SeleccionaProceso(EstacionUbicacion_Class.OpcionConsulta.SeleccionaLlave)

        If _EstacionUbicacion.Err Then
            Common_Class.DisplayError(Me, _EstacionUbicacion.ErrorStr)
        Else
            AsignaControles(_EstacionUbicacion)
        End If

        _EstacionUbicacion = Nothing
    End Sub

    ''' <summary>
    ''' Edit mode only allows deletion: Aceptar is disabled, and the three key boxes are made
    ''' read-only with their lookup buttons hidden, so the keys cannot drift from the query string.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdAceptar.Disabled = True
        cmdBorrar.Disabled = False

        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDUbicacion)
        cmdUbicacion.Visible = False
        Common_Class.NoEditable(txtIDEstacion)
        cmdEstacion.Visible = False

    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As Seguridad_Class

        _Seguridad = New Seguridad_Class

        ' On each postback, Seguridad_Class.EliminaCookie is called with the page before access is
        ' checked again.
        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        ' Checks access to the EstacionUbicacion catalog option itself; without it the user is
        ' sent to the invalid-access page.
        If _Seguridad.Valida(User.Identity.Name, Session("Rol"), Seguridad_Class.Sistema.Web, Seguridad_Class.Menu.Catalogos, Seguridad_Class.Opcion.EstacionUbicacion) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' When no key is "0", Aceptar visibility follows the Modificar right; when any key is
            ' "0", it follows Agregar. Borrar always follows Borrar.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDEstacion") <> "0" And Page.Request.QueryString.Get("IDUbicacion") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), Seguridad_Class.Sistema.Web, Seguridad_Class.Menu.Catalogos, Seguridad_Class.Opcion.EstacionUbicacion, _
                                                         Seguridad_Class.Accion.Modificar)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), Seguridad_Class.Sistema.Web, Seguridad_Class.Menu.Catalogos, Seguridad_Class.Opcion.EstacionUbicacion, _
                                                         Seguridad_Class.Accion.Agregar)
            End If

            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), Seguridad_Class.Sistema.Web, Seguridad_Class.Menu.Catalogos, Seguridad_Class.Opcion.EstacionUbicacion, _
                                                      Seguridad_Class.Accion.Borrar)
        End If

        _Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Permissions are checked on every request, including postbacks, before any button handler
        ' runs.
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' Edit-mode setup happens only on the first load; postbacks keep the locked fields and
            ' loaded values through view state.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDEstacion") <> "0" And Page.Request.QueryString.Get("IDUbicacion") <> "0" Then
                cmdAceptar.Value = "Modificar"

                'Inhabilita campos
                InhabilitaModifica()
                'Carga informacion en los campos
                refreshCampos()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Aceptar saves through Actualiza, which only adds when all three query-string keys are "0".
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Borrar deletes using the query-string keys, so it acts on the record the page was opened
    ''' for.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
