''' <summary>
''' Maintains a single equipment record through a catalog form, driven by the IDEquipo query-string
''' value: "0" means a new record, and any other value selects an existing one. Page_Load checks
''' permissions on every request. On the first load it then either fills the form through
''' refreshCampos and AsignaControles or proposes the next ID through Maximo. On save,
''' cmdAceptar_ServerClick checks the optional dates, and Actualiza copies the controls into an
''' Equipo_Class through AsignaPropiedades before calling Agrega or Modifica. Each operation uses a
''' fresh Equipo_Class and reports failures through its Err and ErrorStr.
''' </summary>
Public Class Equipo_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Operaciones"

    ''' <summary>
    ''' Deletes the record named by the IDEquipo query-string value. On success it shows a
    ''' confirmation and redirects to the catalog list; otherwise the page stays open with the error
    ''' shown.
    ''' </summary>
    Private Sub Elimina()
        Dim _Equipo As New Equipo_Class
        _Equipo.IDEquipo = Request.QueryString.Get("IDEquipo")
        _Equipo.Elimina()
        If _Equipo.Err Then
            Common_Class.DisplayError(Me, _Equipo.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/Equipo.aspx")
        End If
        _Equipo = Nothing
    End Sub
    ''' <summary>
    ''' Clears every search and data text box so the form is blank after a successful insert.
    ''' Actualiza then calls Maximo to refill the ID box.
    ''' </summary>
    Private Sub Inicializa()
        'Busquedas
        txtIDEquipo.Text = Nothing
        txtIDTipoEquipo.Text = Nothing
        txtNombreTipoEquipo.Text = Nothing
        txtIDEstadoEquipo.Text = Nothing
        txtNombreEstadoEquipo.Text = Nothing
        txtIDUsuario.Text = Nothing
        txtNombreUsuario.Text = Nothing
        'Datos
        txtNombre.Text = Nothing
        txtGarantia.Text = Nothing
        txtFechaVenceGarantia.Text = Nothing
        txtFechaServicioAnterior.Text = Nothing
        txtFechaServicioSiguiente.Text = Nothing
        txtNumeroSerie.Text = Nothing
        txtNumeroEconomico.Text = Nothing
        txtNumeroContenedores.Text = Nothing
    End Sub
    ''' <summary>
    ''' Single quotes are removed from Nombre through BuscaEliminaCadena. Each date property is set
    ''' only when its box is non-empty, so a blank date leaves the property as a new Equipo_Class
    ''' holds it. IDEquipo is not set here, because Actualiza sets it according to the mode.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Equipo As Equipo_Class)
        'Busquedas
        _Equipo.IDTipoEquipo = txtIDTipoEquipo.Text
        _Equipo.IDEstadoEquipo = txtIDEstadoEquipo.Text
        _Equipo.IDUsuario = Trim(txtIDUsuario.Text)
        'Datos
        _Equipo.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        _Equipo.Garantia = Trim(txtGarantia.Text)
        If txtFechaVenceGarantia.Text <> Nothing Then _Equipo.FechaVenceGarantia = ConvierteFecha(txtFechaVenceGarantia.Text)
        If txtFechaServicioAnterior.Text <> Nothing Then _Equipo.FechaServicioAnterior = ConvierteFecha(txtFechaServicioAnterior.Text)
        If txtFechaServicioSiguiente.Text <> Nothing Then _Equipo.FechaServicioSiguiente = ConvierteFecha(txtFechaServicioSiguiente.Text)
        _Equipo.NumeroSerie = Trim(txtNumeroSerie.Text)
        _Equipo.NumeroEconomico = Trim(txtNumeroEconomico.Text)
        _Equipo.NumeroContenedores = txtNumeroContenedores.Text
    End Sub
    ''' <summary>
    ''' The query string, not the ID text box, decides the mode. With "0" the ID comes from the text
    ''' box, which Maximo prefilled, and Agrega inserts. Otherwise the query-string ID is used and
    ''' Modifica updates.
    ''' </summary>
    Private Sub Actualiza()
        Dim _Equipo As New Equipo_Class

        AsignaPropiedades(_Equipo)

        If Request.QueryString.Get("IDEquipo") = "0" Then
            _Equipo.IDEquipo = txtIDEquipo.Text
            _Equipo.Agrega()
        Else
            _Equipo.IDEquipo = Request.QueryString.Get("IDEquipo")
            _Equipo.Modifica()
        End If
        If _Equipo.Err Then
            Common_Class.DisplayError(Me, _Equipo.ErrorStr)
        Else
            If Request.QueryString.Get("IDEquipo") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                ' After an insert the page stays open for another entry, so the controls are
                ' cleared and the next ID is proposed again.
                Inicializa()
                Maximo()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/Equipo.aspx")
            End If
        End If
        _Equipo = Nothing
    End Sub
    ''' <summary>
    ''' Proposes the next ID as the current maximum plus one; for example, a maximum of 41 puts 42
    ''' in txtIDEquipo. On error the box is left unchanged.
    ''' </summary>
    Private Sub Maximo()
        Dim _Equipo As New Equipo_Class
        Dim _Maximo As Long
        _Maximo = _Equipo.Maximo()
        If _Equipo.Err Then
            Common_Class.DisplayError(Me, _Equipo.ErrorStr)
        Else
            txtIDEquipo.Text = _Maximo + 1
        End If
        _Equipo = Nothing
    End Sub
    ''' <summary>
    ''' Fills the controls from a loaded entity. The user name box joins the name and both surnames
    ''' with single spaces.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Equipo As Equipo_Class)
        ' Left at its default DateTime value, this marks dates that were never set, so those dates
        ' show as an empty box rather than as a formatted date.
        Dim datenull As DateTime
        'Busquedas
        txtIDEquipo.Text = _Equipo.IDEquipo
        txtIDTipoEquipo.Text = _Equipo.IDTipoEquipo
        txtNombreTipoEquipo.Text = _Equipo.NombreTipoEquipo
        txtIDEstadoEquipo.Text = _Equipo.IDEstadoEquipo
        txtNombreEstadoEquipo.Text = _Equipo.NombreEstadoEquipo
        txtIDUsuario.Text = _Equipo.IDUsuario
        txtNombreUsuario.Text = _Equipo.NombreUsuario + " " + _Equipo.ApellidoPaterno + " " + _Equipo.ApellidoMaterno
        'Datos
        txtNombre.Text = _Equipo.Nombre
        txtGarantia.Text = _Equipo.Garantia
        txtFechaVenceGarantia.Text = IIf(_Equipo.FechaVenceGarantia = datenull, Nothing, ConvierteFecha(_Equipo.FechaVenceGarantia))
        txtFechaServicioAnterior.Text = IIf(_Equipo.FechaServicioAnterior = datenull, Nothing, ConvierteFecha(_Equipo.FechaServicioAnterior))
        txtFechaServicioSiguiente.Text = IIf(_Equipo.FechaServicioSiguiente = datenull, Nothing, ConvierteFecha(_Equipo.FechaServicioSiguiente))
        txtNumeroSerie.Text = _Equipo.NumeroSerie
        txtNumeroEconomico.Text = _Equipo.NumeroEconomico
        txtNumeroContenedores.Text = _Equipo.NumeroContenedores
    End Sub
    ''' <summary>
    ''' Loads the record named in the query string with SeleccionaProceso and fills the controls
    ''' only when no error was raised.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _Equipo As New Equipo_Class
        _Equipo.IDEquipo = Request.QueryString.Get("IDEquipo")
        _Equipo.SeleccionaProceso()
        If _Equipo.Err Then
            Common_Class.DisplayError(Me, _Equipo.ErrorStr)
        Else
            AsignaControles(_Equipo)
        End If
        _Equipo = Nothing
    End Sub
    ''' <summary>
    ''' Read-only detail view: it hides the save, delete, lookup and calendar buttons and makes
    ''' every data box non-editable.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        'Busquedas
        Common_Class.NoEditable(txtIDTipoEquipo)
        cmdTipo.Visible = False
        Common_Class.NoEditable(txtIDEstadoEquipo)
        cmdEstado.Visible = False
        Common_Class.NoEditable(txtIDUsuario)
        cmdUsuario.Visible = False
        'Datos
        Common_Class.NoEditable(txtNombre)
        Common_Class.NoEditable(txtGarantia)
        Common_Class.NoEditable(txtFechaVenceGarantia)
        cmdFechaVenceGarantia.Visible = False
        Common_Class.NoEditable(txtFechaServicioAnterior)
        cmdFechaSevicioAnterior.Visible = False
        Common_Class.NoEditable(txtFechaServicioSiguiente)
        cmdFechaServicioSiguiente.Visible = False
        Common_Class.NoEditable(txtNumeroSerie)
        Common_Class.NoEditable(txtNumeroEconomico)
        Common_Class.NoEditable(txtNumeroContenedores)
    End Sub
    ''' <summary>
    ''' Used in edit mode. The ID box is locked because Actualiza takes the ID from the query
    ''' string, and a Detalle value of "SI" locks the whole form as well.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDEquipo)
        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If
    End Sub
    ''' <summary>
    ''' Redirects to the invalid-access page when the base check fails. Otherwise, button visibility
    ''' depends on further checks: the one ending in 4 governs cmdAceptar in edit mode, the one
    ''' ending in 2 governs it in insert mode, and the one ending in 3 governs cmdBorrar.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Permiso As New Seguridad_Class
        ' Runs only on postbacks, before the checks are repeated.
        If Page.IsPostBack Then _Permiso.EliminaCookie(Page)
        If _Permiso.Valida(User.Identity.Name, Session("Rol"), 1, 5, 111) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Request.QueryString.Get("IDEquipo") <> "0" Then
                cmdAceptar.Visible = _Permiso.Valida(User.Identity.Name, Session("Rol"), 1, 5, 111, 4)
            Else
                cmdAceptar.Visible = _Permiso.Valida(User.Identity.Name, Session("Rol"), 1, 5, 111, 2)
            End If
            cmdBorrar.Visible = _Permiso.Valida(User.Identity.Name, Session("Rol"), 1, 5, 111, 3)
        End If
        _Permiso = Nothing
    End Sub


#End Region

#Region "Eventos"
    ''' <summary>
    ''' Permissions are checked on every request, including postbacks, so a redirect can happen
    ''' before any click handler runs. Initial values are set only on the first load; on postbacks
    ''' the controls keep their posted values.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            'Alta/Modificación
            If Request.QueryString.Get("IDEquipo") <> "0" Then
                'Modificacion
                cmdAceptar.Value = "Modificar"
                ' InhabilitaModifica runs after ValidaPermisos, so InhabilitaDetalle can hide
                ' buttons that the permission checks have just made visible.
                InhabilitaModifica()
                refreshCampos()

            Else
                'Alta
                Maximo()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each date is checked for format only when its box is non-empty, so blank dates pass. Errors
    ''' are reported one at a time, in this order: expiry date, previous service, next service.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim ValidaFechaVenceGarantia As Boolean = True
        Dim ValidaFechaServicioAnterior As Boolean = True
        Dim ValidaFechaServicioSiguiente As Boolean = True
        If txtFechaVenceGarantia.Text <> Nothing Then
            ValidaFechaVenceGarantia = ValidaFecha(txtFechaVenceGarantia.Text.Trim)
        End If
        If txtFechaServicioAnterior.Text <> Nothing Then
            ValidaFechaServicioAnterior = ValidaFecha(txtFechaServicioAnterior.Text.Trim)
        End If
        If txtFechaServicioSiguiente.Text <> Nothing Then
            ValidaFechaServicioSiguiente = ValidaFecha(txtFechaServicioSiguiente.Text.Trim)
        End If


        If ValidaFechaVenceGarantia = True Then
            If ValidaFechaServicioAnterior = True Then
                If ValidaFechaServicioSiguiente = True Then
                    ' The order check applies only when both service dates are filled, and equal
                    ' dates are accepted. For example, a previous service later than the next one
                    ' shows an error and nothing is saved. With one date or none, the save goes
                    ' ahead directly.
                    If txtFechaServicioAnterior.Text <> Nothing And txtFechaServicioSiguiente.Text <> Nothing Then
                        Dim fecha1 As DateTime = ConvierteFecha(txtFechaServicioAnterior.Text.Trim)
                        Dim fecha2 As DateTime = ConvierteFecha(txtFechaServicioSiguiente.Text.Trim)
                        If fecha1 <= fecha2 Then
                            Actualiza()
                        Else
                            Common_Class.DisplayError(Me, "La fecha de servicio anterior debe ser menor o igual a la fecha de servicio siguiente")
                        End If
                    Else
                        Actualiza()
                    End If
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha de servicio siguiente es incorrecto")
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha de servicio anterior es incorrecto")
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha de vence garantia es incorrecto")
        End If
    End Sub

    ''' <summary>
    ''' Delegates to Elimina, which uses the query-string ID rather than the ID text box.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
#End Region
End Class
