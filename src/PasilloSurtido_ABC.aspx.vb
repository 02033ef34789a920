''' <summary>
''' Adds, edits, views or deletes one picking-aisle assignment of a product to a warehouse location,
''' keyed by the IDBodega, IDUbicacion, IDCompania and IDProducto query-string values. Page_Load
''' first checks permissions. On first load it either reads the existing record into the controls
''' and locks its key fields, or, when all four keys are "0", fills the company from session for a
''' new entry. The Accept button runs Actualiza, which picks add or modify from the same all-"0"
''' test, runs that mode's chain of business checks and then writes through PasilloSurtido_Class.
''' The Delete button runs Elimina after ValidaElimina. The checks compare the replenishment type as
''' loaded with the edited one.
''' </summary>
Public Class PasilloSurtido_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDTipoReposicion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoReposicion As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlDisponibleSurtido As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtMinimo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPrioridad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdCompania As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtReordenar As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCapacidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosX As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosY As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUbicacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoReposicion As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Set only in AsignaControles, with the stored replenishment type. It sits beside the editable
    ''' txtIDTipoReposicion so that ValidaElimina and ValidaModifica can see what the record held
    ''' before the user changed it.
    ''' </summary>
    Protected WithEvents txtIDTipoReposicionAnt As System.Web.UI.WebControls.TextBox

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The validations compare these numbers with the replenishment-type text. Pieza (3) is the
    ''' only value that any check treats specially.
    ''' </summary>
    Private Enum TipoReposicion
        Conjunto = 1
        Caja = 2
        Pieza = 3
    End Enum
    ''' <summary>
    ''' ValidaUbicacion accepts a location only when its use equals this value.
    ''' </summary>
    Private Enum UsoUbicacion
        SurtidoFijo = 2
    End Enum
    ''' <summary>
    ''' ValidaUbicacion rejects a location whose type equals this value.
    ''' </summary>
    Private Enum TipoUbicacion
        Simple = 1
    End Enum

#Region " Metodos de validacion de negocios "
    ''' <summary>
    ''' Reads the product's picking criterion using the query-string company and product. Deletion
    ''' passes when GeneraMovPiezas is "NO", or when the loaded type is not Pieza. Example:
    ''' GeneraMovPiezas "SI" with txtIDTipoReposicionAnt "3" is refused, while "SI" with "2" passes.
    ''' </summary>
    Private Function ValidaElimina() As Boolean
        Dim RALDAROCria As New CriterioSurtido_Class


        RALDAROCria.IDCompania = Request.QueryString.Get("IDCompania")
        RALDAROCria.IDProducto = Trim(Request.QueryString.Get("IDProducto"))
        RALDAROCria.SeleccionaProceso()
        If Not RALDAROCria.Err Then
            If RALDAROCria.GeneraMovPiezas = "NO" Then
                Return True
            Else
                ' Uses the loaded type rather than the edited one, so changing the text box before
                ' pressing Delete does not affect this check.
                If txtIDTipoReposicionAnt.Text = CInt(TipoReposicion.Pieza) Then
                    DisplayError(Me, "No se puede eliminar la ubicacion de pasillo de surtido porque se generan movimiento de piezas de este producto", False)
                    Return False
                Else
                    Return True
                End If
            End If

        Else
            ' A failure reading the criterion also blocks the delete and shows the criterion's own
            ' error text.
            DisplayError(Me, RALDAROCria.ErrorStr, False)
            Return False
        End If

    End Function
#End Region

#Region " Metodos de acceso a datos "
    ''' <summary>
    ''' Deletes using the query-string keys, the same ones refreshCampos loaded, not the key text
    ''' boxes. Nothing is deleted unless ValidaElimina returns True.
    ''' </summary>
    Private Sub Elimina()
        Dim RALDAROObj As PasilloSurtido_Class
        Dim lOk As Boolean

        RALDAROObj = New PasilloSurtido_Class
        lOk = ValidaElimina()
        If lOk Then
            RALDAROObj.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
            RALDAROObj.IDUbicacion = CInt(Request.QueryString.Get("IDUbicacion"))
            RALDAROObj.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
            RALDAROObj.IDProducto = Trim(Request.QueryString.Get("IDProducto"))
            RALDAROObj.Elimina()
        End If

        ' Err is checked only when Elimina actually ran. A refused validation has already shown
        ' its own message.
        If lOk Then
            If RALDAROObj.Err Then
                DisplayError(Me, RALDAROObj.ErrorStr, False)
            Else
                DisplayMsg(Me, "Elimina", "Información eliminada", False)
                Response.Redirect("/LORSANIX/Catalogos/PasilloSurtido.aspx")
            End If
        End If
        RALDAROObj = Nothing

    End Sub
#End Region

#Region " Metodos de navegación "
    ''' <summary>
    ''' Clears the entry fields after a successful add so another record can be typed. txtIDCompania
    ''' and txtNombreCompania are left alone, so the session company stays for the next entry.
    ''' txtIDTipoReposicionAnt is also left alone.
    ''' </summary>
    Private Sub Inicializa()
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
        txtIDProducto.Text = Nothing
        txtNombreProducto.Text = Nothing
        txtIDTipoReposicion.Text = Nothing
        txtNombreTipoReposicion.Text = Nothing
        txtMinimo.Text = Nothing
        txtReordenar.Text = Nothing
        txtPrioridad.Text = Nothing
        ddlDisponibleSurtido.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Loads the location from the warehouse and location text boxes, so txtIDBodega must hold a
    ''' number for CLng. It accepts only use SurtidoFijo (2) together with a type other than Simple
    ''' (1). Example: use 2 with type 1 is refused as simple, and use 3 is refused whatever its
    ''' type.
    ''' </summary>
    Private Function ValidaUbicacion() As Boolean
        Dim RALDAROObj As New Ubicacion_Class


        RALDAROObj.IDBodega = CLng(txtIDBodega.Text)
        RALDAROObj.IDUbicacion = txtIDUbicacion.Text
        RALDAROObj.SeleccionaProceso()
        If Not RALDAROObj.Err Then
            If RALDAROObj.IDUsoUbicacion = UsoUbicacion.SurtidoFijo Then
                If RALDAROObj.IDTipoUbicacion <> CInt(TipoUbicacion.Simple) Then
                    Return True
                Else
                    DisplayError(Me, "No se puede agregar la ubicacion de pasillo de surtido porque el tipo de ubicacion es simple", False)
                    Return False
                End If
            Else
                DisplayError(Me, "No se puede agregar la ubicacion a pasillo de surtido porque no es de uso surtido fijo", False)
                Return False
            End If

        Else
            DisplayError(Me, RALDAROObj.ErrorStr, False)
            Return False
        End If

    End Function


    ''' <summary>
    ''' Counts rows that share this record's four keys and have replenishment type Pieza, using
    ''' CuentaPorLlaveTipoReposicion. The change passes only when the count is greater than 1.
    ''' Example: a count of 1 shows the piece-movement message and returns False, and a count of 2
    ''' returns True.
    ''' </summary>
    Private Function ValidaTipoReposicion() As Boolean
        Dim RALDAROObj As New PasilloSurtido_Class
        Dim lCount As Long

        RALDAROObj.IDBodega = CLng(txtIDBodega.Text)
        RALDAROObj.IDUbicacion = txtIDUbicacion.Text
        RALDAROObj.IDCompania = CLng(txtIDCompania.Text)
        RALDAROObj.IDProducto = Trim(txtIDProducto.Text)
        RALDAROObj.IDTipoReposicion = CInt(TipoReposicion.Pieza)
        lCount = RALDAROObj.CuentaPorCondicion(PasilloSurtido_Class.OpcionCuenta.CuentaPorLlaveTipoReposicion)
        If Not RALDAROObj.Err Then
            If lCount > 1 Then
                Return True
            Else
                DisplayError(Me, "No se puede modificar la ubicacion de pasillo de surtido porque se generan movimiento de piezas de este producto", False)
                Return False
            End If

        Else
            DisplayError(Me, RALDAROObj.ErrorStr, False)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Passes at once when the product's criterion has GeneraMovPiezas "NO". Otherwise it passes
    ''' when the new type is Pieza, or when neither the new nor the old type is Pieza. Only a change
    ''' away from Pieza (old "3", new e.g. "2") falls through to the count in ValidaTipoReposicion.
    ''' </summary>
    Private Function ValidaModifica() As Boolean
        Dim RALDAROCria As New CriterioSurtido_Class

        RALDAROCria.IDCompania = txtIDCompania.Text
        RALDAROCria.IDProducto = Trim(txtIDProducto.Text)
        RALDAROCria.SeleccionaProceso()
        If Not RALDAROCria.Err Then
            If RALDAROCria.GeneraMovPiezas = "NO" Then
                Return True
            ElseIf txtIDTipoReposicion.Text <> CInt(TipoReposicion.Pieza) Then
                If txtIDTipoReposicionAnt.Text <> CInt(TipoReposicion.Pieza) Then
                    Return True
                Else
                    Return ValidaTipoReposicion()
                End If
            Else
                Return True
            End If
        Else
            DisplayError(Me, RALDAROCria.ErrorStr, False)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Adding needs at least one picking criterion for the company and product, counted by key.
    ''' With a count of 0 the add is refused. Otherwise the decision passes to ValidaUbicacion, so
    ''' both checks must succeed.
    ''' </summary>
    Private Function ValidaAgrega() As Boolean
        Dim RALDAROCria As New CriterioSurtido_Class
        Dim lCount As Long


        RALDAROCria.IDCompania = txtIDCompania.Text
        RALDAROCria.IDProducto = Trim(txtIDProducto.Text)

        lCount = RALDAROCria.CuentaPorCondicion(CriterioSurtido_Class.OpcionCuenta.CuentaPorLlave)
        If Not RALDAROCria.Err Then
            If lCount > 0 Then
                Return ValidaUbicacion()
            Else
                DisplayError(Me, "No se puede agregar una ubicacion de pasillo por faltar criterio de surtido de este producto", False)
                Return False
            End If

        Else
            DisplayError(Me, RALDAROCria.ErrorStr, False)
            Return False
        End If
    End Function
#End Region

#Region " Metodos de acceso a datos "
    ''' <summary>
    ''' Copies only the editable, non-key fields. Actualiza sets the keys afterwards because they
    ''' come from the text boxes when adding and from the query string when modifying.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _PasilloSurtido As PasilloSurtido_Class)
        _PasilloSurtido.IDTipoReposicion = txtIDTipoReposicion.Text
        _PasilloSurtido.Minimo = txtMinimo.Text
        _PasilloSurtido.Reordenar = txtReordenar.Text
        _PasilloSurtido.Prioridad = txtPrioridad.Text
        _PasilloSurtido.DisponibleSurtido = Trim(ddlDisponibleSurtido.SelectedValue)
    End Sub

    ''' <summary>
    ''' Add mode means all four query-string keys equal "0" exactly. The same test appears three
    ''' times here and once in ValidaPermisos, so a change to it must be made in every place.
    ''' Properties are assigned before validation, but nothing is written unless lOk is True.
    ''' </summary>
    Private Sub Actualiza()
        Dim RALDAROObj As PasilloSurtido_Class
        Dim lOk As Boolean

        RALDAROObj = New PasilloSurtido_Class
        AsignaPropiedades(RALDAROObj)

        'agrega nuevo
        If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDUbicacion") = "0" _
       And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDProducto") = "0" Then
            lOk = ValidaAgrega()
            'modifica
        Else

            'valida negocios
            lOk = ValidaModifica()
        End If

        ' Only a validated request reaches Agrega or Modifica.
        If lOk Then

            If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDUbicacion") = "0" _
            And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDProducto") = "0" Then
                RALDAROObj.IDBodega = CLng(txtIDBodega.Text)
                RALDAROObj.IDUbicacion = CInt(txtIDUbicacion.Text)
                RALDAROObj.IDCompania = CLng(txtIDCompania.Text)
                RALDAROObj.IDProducto = Trim(txtIDProducto.Text)
                ' A new record takes its keys from the text boxes the user filled in.
                RALDAROObj.Agrega()
            Else
                RALDAROObj.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
                RALDAROObj.IDUbicacion = CInt(Request.QueryString.Get("IDUbicacion"))
                RALDAROObj.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
                RALDAROObj.IDProducto = Trim(Request.QueryString.Get("IDProducto"))
                ' An existing record is located by the keys the page was opened with, because the
                ' key text boxes are locked in this mode.
                RALDAROObj.Modifica()
            End If


        End If

        ' After a successful add the page stays open with cleared fields. After a successful
        ' modify it redirects to the list page.
        If lOk Then
            If RALDAROObj.Err Then
                DisplayError(Me, RALDAROObj.ErrorStr, False)
            Else
                If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDUbicacion") = "0" _
                And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDProducto") = "0" Then
                    DisplayMsg(Me, "Agrega", "Información agregada", False)
                    Inicializa()
                Else
                    DisplayMsg(Me, "Modifica", "Información modificada", False)
                    Response.Redirect("/LORSANIX/Catalogos/PasilloSurtido.aspx")
                End If
            End If
        End If
        RALDAROObj = Nothing
    End Sub

#End Region

#Region " Metodos generales "

    ''' <summary>
    ''' Both the previous-type and the current-type boxes receive the same stored value, so the
    ''' before-and-after comparison in the validations starts out equal.
    ''' </summary>
    Private Sub AsignaControles(ByVal _PasilloSurtido As PasilloSurtido_Class)
        'traslada valores a las cajas de texto sobre la forma
        'Asigna las propiedades del objeto a los controles de la forma

        txtIDBodega.Text = _PasilloSurtido.IDBodega
        txtNombreBodega.Text = _PasilloSurtido.NombreBodega
        txtIDUbicacion.Text = _PasilloSurtido.IDUbicacion
        txtCapacidad.Text = _PasilloSurtido.Capacidad
        txtIDNave.Text = _PasilloSurtido.IDNave
        txtIDArea.Text = _PasilloSurtido.IDArea
        txtIDSector.Text = _PasilloSurtido.IDSector
        txtIDPasillo.Text = _PasilloSurtido.IDPasillo
        txtIDLado.Text = _PasilloSurtido.IDLado
        txtPosX.Text = _PasilloSurtido.PosX
        txtPosY.Text = _PasilloSurtido.PosY
        txtIDCompania.Text = _PasilloSurtido.IDCompania
        txtNombreCompania.Text = _PasilloSurtido.NombreCompania
        txtIDProducto.Text = _PasilloSurtido.IDProducto
        txtNombreProducto.Text = _PasilloSurtido.NombreProducto
        txtIDTipoReposicionAnt.Text = _PasilloSurtido.IDTipoReposicion
        txtIDTipoReposicion.Text = _PasilloSurtido.IDTipoReposicion
        txtNombreTipoReposicion.Text = _PasilloSurtido.NombreTipoReposicion
        txtMinimo.Text = _PasilloSurtido.Minimo
        txtReordenar.Text = _PasilloSurtido.Reordenar
        txtPrioridad.Text = _PasilloSurtido.Prioridad

        ' The dropdown must already be filled, which Page_Load does before calling refreshCampos.
        ddlDisponibleSurtido.SelectedIndex = BuscaEnCombo(ddlDisponibleSurtido, _PasilloSurtido.DisponibleSurtido)

    End Sub

    ''' <summary>
    ''' Reads the record by the four query-string keys. On error the message is shown and the
    ''' controls keep whatever they held.
    ''' </summary>
    Private Sub refreshCampos()
        'obtienen llave que se paso de la forma principal.
        'recupera datos en objeto.
        'Se asignan los valores del Objeto

        Dim RALDAROObj As PasilloSurtido_Class

        RALDAROObj = New PasilloSurtido_Class
        RALDAROObj.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        RALDAROObj.IDUbicacion = CInt(Request.QueryString.Get("IDUbicacion"))
        RALDAROObj.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
        RALDAROObj.IDProducto = Trim(Request.QueryString.Get("IDProducto"))
        RALDAROObj.SeleccionaProceso()
        If RALDAROObj.Err Then

            DisplayError(Me, RALDAROObj.ErrorStr, False)
        Else
            AsignaControles(RALDAROObj)
        End If
        RALDAROObj = Nothing
    End Sub


    ''' <summary>
    ''' Read-only detail view: hides both action buttons and the replenishment-type picker, and
    ''' locks every editable field.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        NoEditable(txtIDTipoReposicion)
        cmdTipoReposicion.Visible = False
        NoEditable(txtMinimo)
        NoEditable(txtReordenar)
        NoEditable(txtPrioridad)
        ddlDisponibleSurtido.Enabled = False
    End Sub

    ''' <summary>
    ''' In modify mode the key fields and their lookup buttons are locked or hidden, because
    ''' Actualiza and Elimina take the keys from the query string. Detalle=SI then goes further and
    ''' makes the whole page read-only.
    ''' </summary>
    Private Sub InhabilitaModifica()
        ' Enables the delete button. Whether it is shown was already decided by ValidaPermisos,
        ' which runs earlier in Page_Load.
        cmdBorrar.Disabled = False
        NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        NoEditable(txtIDUbicacion)
        cmdUbicacion.Visible = False
        NoEditable(txtIDProducto)
        cmdProducto.Visible = False

        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks. A user who fails the base check is redirected to
    ''' the invalid-access page. Otherwise the button visibility is set from the per-action checks.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim RALDAROPrms As New Seguridad_Class

        'fuerza la expiracion de la cookie.
        If Page.IsPostBack Then
            RALDAROPrms.EliminaCookie(Page)
        End If

        'Revisa si el usuario tiene permiso de Agregar.
        'Revisa si el usuario tiene permiso de Borrar.
        If Not RALDAROPrms.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 99) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Any values other than all four equal to "0" mean modify mode, as in Actualiza. The
            ' extra argument chosen here is 4 for modify and 2 for add, and 3 is used for the
            ' delete button.
            If Not (Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDUbicacion") = "0" _
              And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDProducto") = "0") Then
                ' In detail mode InhabilitaDetalle runs later and hides this button again whatever
                ' permission was found here.
                cmdAceptar.Visible = RALDAROPrms.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 99, 4)
            Else
                cmdAceptar.Visible = RALDAROPrms.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 99, 2)
            End If

            ' Delete visibility is set in add mode as well as in modify mode.
            cmdBorrar.Visible = RALDAROPrms.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 99, 3)

        End If
        RALDAROPrms = Nothing
    End Sub
#End Region

#Region " Eventos del Page "
    ''' <summary>
    ''' Permissions come first so an unauthorised user is redirected before any data is read. The
    ''' dropdown is filled before refreshCampos so AsignaControles can select the stored value in
    ''' it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página

        'verifica permisos para esta pagina
        ValidaPermisos()

        'Revisión de PostBack
        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name

            'Rellena los dropdown list
            LlenacomboSN(ddlDisponibleSurtido, "SI")

            ' Here modify mode needs every key to differ from "0". Example: all four values
            ' non-zero loads the record, while all four "0" goes to the new-entry branch.
            If Not Request.QueryString.Get("IDBodega") = "0" And Not Request.QueryString.Get("IDUbicacion") = "0" _
             And Not Request.QueryString.Get("IDCompania") = "0" And Not Request.QueryString.Get("IDProducto") = "0" Then

                ' The same button serves both modes, and only its caption changes.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
                Exit Sub

            Else

                ' New entries take the company from session, because ValidaAgrega and Actualiza
                ' read txtIDCompania.
                txtIDCompania.Text = Session.Item("Cia")
                txtNombreCompania.Text = Session.Item("CiaDesc")
                Exit Sub

            End If
        End If
    End Sub
#End Region


#Region " Eventos de los controles "
    ''' <summary>
    ''' Runs after Page_Load, so the permission check has already run for this postback.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Delete always goes through ValidaElimina inside Elimina before anything is removed.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

#End Region
End Class
