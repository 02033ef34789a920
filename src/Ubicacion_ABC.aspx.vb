' Adds, edits, shows and deletes one warehouse location, identified by the IDBodega and
' IDUbicacion query-string keys. Page_Load checks permissions on every request. On the first
' request it either loads the existing record and locks its key boxes, or fills defaults for a new
' one. Aceptar copies the boxes into a fresh Ubicacion_Class and calls Agrega or Modifica; Borrar
' calls Elimina. After every data call the page checks the object's Err and ErrorStr, then shows
' the message, clears the form or redirects to the catalog page.
Imports System.Security.Principal
Imports System.Web
Imports System.Web.UI

Public Class Ubicacion_ABC
    Inherits System.Web.UI.Page

#Region "Declaraciones"

    ''' <summary>
    ''' Value 1 is written into txtIDBloqueo by InicializaForma as the lock ID for every new
    ''' location.
    ''' </summary>
    Private Enum Bloqueo
        SinBloqueo = 1
    End Enum

    ''' <summary>
    ''' Value 1 is written into txtIDEstadoUbicacion by InicializaForma as the state ID for every
    ''' new location.
    ''' </summary>
    Private Enum EstadoUbicacion
        Libre = 1
    End Enum

#End Region

#Region "Web Form Designer generated code"

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Each catalog reference uses an ID box and a Nombre box for its description;
    ''' AsignaPropiedades reads only the ID boxes, while AsignaControles fills both.
    ''' </summary>
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreNave As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreArea As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreSector As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePasillo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosX As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosY As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCapacidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBloqueo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBloqueo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDGrupoUbicacion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreGrupo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUsoUbicacion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUso As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoUbicacion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoUbicacion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstado As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDVolumen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVolumen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPrioridadPS As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUbicacion As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' These buttons sit beside the ID boxes they belong to; InhabilitaModifica and
    ''' InhabilitaDetalle hide them along with locking those boxes.
    ''' </summary>
    Protected WithEvents cmdLado As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdArea As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdPasillo As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBloqueo As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdGrupo As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipo As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdNave As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdSector As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdVolumen As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUso As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEstado As Global.System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Elimina"
    ''' <summary>
    ''' Deletes the record named by the query string, not by the text boxes, so it always acts on
    ''' the record loaded when the page opened.
    ''' </summary>
    Private Sub Elimina()
        Dim _Ubicacion As New Ubicacion_Class

        '--> Obtiene la clave del query string y la asigna al objeto
        _Ubicacion.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        _Ubicacion.IDUbicacion = CLng(Page.Request.QueryString.Get("IDUbicacion"))

        _Ubicacion.Elimina()

        ' On failure the error is shown and the page stays as it is; on success the user is sent
        ' back to the catalog list.
        If _Ubicacion.Err Then
            Common_Class.DisplayError(Me, _Ubicacion.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")

            '--> Si fue exitoso el borrado lo regresa a la pagina del catalogo
            Response.Redirect("/LORSANIX/Catalogos/Ubicacion.aspx")
        End If

        ' Response.Redirect ends the response by default, so after a successful delete this line
        ' is not reached.
        _Ubicacion = Nothing

    End Sub
#End Region

#Region "Inicializa"
    ''' <summary>
    ''' Runs only after a successful add: it empties every box, including the generated name, then
    ''' puts back the lock and state defaults so the next entry starts like a fresh page.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing

        txtIDNave.Text = Nothing
        txtNombreNave.Text = Nothing

        txtIDArea.Text = Nothing
        txtNombreArea.Text = Nothing

        txtIDSector.Text = Nothing
        txtNombreSector.Text = Nothing

        txtIDPasillo.Text = Nothing
        txtNombrePasillo.Text = Nothing

        txtIDLado.Text = Nothing

        txtPosX.Text = Nothing
        txtPosY.Text = Nothing

        txtIDUbicacion.Text = Nothing
        txtCapacidad.Text = Nothing

        txtIDBloqueo.Text = Nothing
        txtNombreBloqueo.Text = Nothing

        txtIDVolumen.Text = Nothing
        txtVolumen.Text = Nothing

        txtIDGrupoUbicacion.Text = Nothing
        txtNombreGrupo.Text = Nothing

        txtIDUsoUbicacion.Text = Nothing
        txtNombreUso.Text = Nothing

        txtIDTipoUbicacion.Text = Nothing
        txtNombreTipo.Text = Nothing

        txtIDEstadoUbicacion.Text = Nothing
        txtNombreEstado.Text = Nothing

        txtPrioridadPS.Text = Nothing

        txtNombreUbicacion.Text = Nothing

        '--->Pone default en algunas propiedades de la forma
        InicializaForma()

    End Sub
#End Region

#Region "AsignaPropiedades"
    ''' <summary>
    ''' Copies only the editable fields; the caller must set IDBodega and IDUbicacion. CLng and CInt
    ''' throw on an empty or non-numeric box, so a bad entry raises an exception here instead of
    ''' setting the object's Err.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Ubicacion As Ubicacion_Class)
        _Ubicacion.IDNave = CLng(txtIDNave.Text)
        _Ubicacion.IDArea = CLng(txtIDArea.Text)
        _Ubicacion.IDSector = CLng(txtIDSector.Text)
        ' The aisle stays text, upper-cased and trimmed, so "a " is stored as "A".
        _Ubicacion.IDPasillo = Trim(txtIDPasillo.Text.ToUpper)
        _Ubicacion.IDLado = CLng(txtIDLado.Text)
        _Ubicacion.PosX = CInt(txtPosX.Text)
        _Ubicacion.PosY = CInt(txtPosY.Text)
        _Ubicacion.Capacidad = CInt(txtCapacidad.Text)
        _Ubicacion.IDBloqueo = CInt(txtIDBloqueo.Text)
        _Ubicacion.IDVolumen = CInt(txtIDVolumen.Text)
        _Ubicacion.IDGrupoUbicacion = CInt(txtIDGrupoUbicacion.Text)
        _Ubicacion.IDUsoUbicacion = CInt(txtIDUsoUbicacion.Text)
        _Ubicacion.IDTipoUbicacion = CInt(txtIDTipoUbicacion.Text)
        _Ubicacion.IDEstadoUbicacion = CInt(txtIDEstadoUbicacion.Text)
        _Ubicacion.PrioridadPS = CInt(txtPrioridadPS.Text)

        ' The location name is always rebuilt from sector, aisle, side, X and Y. For example,
        ' sector 3, aisle "A", side 1, X 2 and Y 4 give "3-A-1-2-4". It is written back into the
        ' box so the user sees it.
        txtNombreUbicacion.Text = _Ubicacion.IDSector.ToString & "-" & _Ubicacion.IDPasillo & "-" & _Ubicacion.IDLado.ToString & "-" & _Ubicacion.PosX.ToString & "-" & _Ubicacion.PosY.ToString
        _Ubicacion.NombreUbicacion = txtNombreUbicacion.Text.Trim

    End Sub
#End Region

#Region "Maximo"
    ''' <summary>
    ''' Finds the next location ID for the warehouse typed in txtIDBodega and puts it into
    ''' txtIDUbicacion. The return value is read back from that box, not taken from the query
    ''' result.
    ''' </summary>
    Private Function Maximo() As Long
        Dim _Ubicacion As New Ubicacion_Class
        Dim _Ultimo As Long

        ' CLng throws if the warehouse box is empty or not a number, before the database is asked
        ' anything.
        _Ubicacion.IDBodega = CLng(txtIDBodega.Text)

        _Ultimo = _Ubicacion.Maximo

        If _Ubicacion.Err Then
            Common_Class.DisplayError(Me, _Ubicacion.ErrorStr)
        Else
            ' The next ID is the warehouse's highest plus one, so 41 gives "42". On error the box
            ' keeps its old text, and an empty box gives 0.
            txtIDUbicacion.Text = CStr(_Ultimo + 1)
        End If
        _Ubicacion = Nothing
        Return Val(txtIDUbicacion.Text)
    End Function
#End Region

#Region "Actualiza"
    ''' <summary>
    ''' Saves the form. Properties are assigned first, so a conversion error stops the save before
    ''' any database call. Add mode is used only when both query keys are exactly "0"; any other
    ''' value goes to the update branch.
    ''' </summary>
    Private Sub Actualiza()
        Dim _Ubicacion As New Ubicacion_Class

        '--> Asigna valores del formulario a las propiedades del objeto
        AsignaPropiedades(_Ubicacion)

        '--> Salva valores del formulario en la base de datos
        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDUbicacion") = "0" Then

            ' In add mode the keys come from the boxes, because the query string holds only zeros.
            _Ubicacion.IDBodega = CLng(txtIDBodega.Text)

            ' A location ID typed by the user is used as given. Only an empty box asks Maximo for
            ' the next number.
            If Not txtIDUbicacion.Text = Nothing Then
                _Ubicacion.IDUbicacion = CLng(txtIDUbicacion.Text)
            Else
                _Ubicacion.IDUbicacion = Maximo()
                ' If Maximo failed on an empty box, no ID exists. Its error is already shown, so
                ' the save is dropped.
                If txtIDUbicacion.Text = Nothing Then Exit Sub
            End If

            _Ubicacion.Agrega()
        Else
            '--> Actualiza
            _Ubicacion.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
            ' In edit mode the keys come from the query string, so the locked key boxes are never
            ' read for the update.
            _Ubicacion.IDUbicacion = CLng(Page.Request.QueryString.Get("IDUbicacion"))

            _Ubicacion.Modifica()
        End If

        '--> Si la grabacion tubo exito, inicializa el formulario, en caso de error
        '--> despliega el mensaje
        If _Ubicacion.Err Then
            Common_Class.DisplayError(Me, _Ubicacion.ErrorStr)
        Else
            ' The same query test picks what happens next: after an add the form is cleared for
            ' another entry, and after a change the user is redirected to the catalog.
            If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDUbicacion") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                '--> Si fue exitosa la modificacion lo regresa a la pagina del catalogo
                Response.Redirect("/LORSANIX/Catalogos/Ubicacion.aspx")
            End If


        End If

        _Ubicacion = Nothing
    End Sub
#End Region

#Region "AsignaControles"

    ''' <summary>
    ''' Does the reverse of AsignaPropiedades and also fills the keys, the description boxes and the
    ''' stored name, which is shown as saved rather than rebuilt.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Ubicacion As Ubicacion_Class)
        txtIDBodega.Text = CStr(_Ubicacion.IDBodega)
        txtNombreBodega.Text = CStr(_Ubicacion.NombreBodega)

        txtIDNave.Text = CStr(_Ubicacion.IDNave)
        txtNombreNave.Text = CStr(_Ubicacion.NombreNave)

        txtIDArea.Text = CStr(_Ubicacion.IDArea)
        txtNombreArea.Text = CStr(_Ubicacion.NombreArea)

        txtIDSector.Text = CStr(_Ubicacion.IDSector)
        txtNombreSector.Text = CStr(_Ubicacion.NombreSector)

        txtIDPasillo.Text = CStr(_Ubicacion.IDPasillo)
        txtNombrePasillo.Text = CStr(_Ubicacion.NombrePasillo)

        txtIDLado.Text = CStr(_Ubicacion.IDLado)

        txtPosX.Text = CStr(_Ubicacion.PosX)
        txtPosY.Text = CStr(_Ubicacion.PosY)

        txtIDUbicacion.Text = CStr(_Ubicacion.IDUbicacion)
        txtCapacidad.Text = CStr(_Ubicacion.Capacidad)

        txtIDBloqueo.Text = CStr(_Ubicacion.IDBloqueo)
        txtNombreBloqueo.Text = CStr(_Ubicacion.NombreBloqueo)

        txtIDVolumen.Text = CStr(_Ubicacion.IDVolumen)
        txtVolumen.Text = CStr(_Ubicacion.Volumen)

        txtIDGrupoUbicacion.Text = CStr(_Ubicacion.IDGrupoUbicacion)
        txtNombreGrupo.Text = CStr(_Ubicacion.NombreGrupo)

        txtIDUsoUbicacion.Text = CStr(_Ubicacion.IDUsoUbicacion)
        txtNombreUso.Text = CStr(_Ubicacion.NombreUso)

        txtIDTipoUbicacion.Text = CStr(_Ubicacion.IDTipoUbicacion)
        txtNombreTipo.Text = CStr(_Ubicacion.NombreTipo)

        txtIDEstadoUbicacion.Text = CStr(_Ubicacion.IDEstadoUbicacion)
        txtNombreEstado.Text = CStr(_Ubicacion.NombreEstado)

        txtPrioridadPS.Text = CStr(_Ubicacion.PrioridadPS)
        txtNombreUbicacion.Text = CStr(_Ubicacion.NombreUbicacion)

    End Sub
#End Region

#Region "refreshCampos"
    ''' <summary>
    ''' Loads the record named by the query keys through SeleccionaProceso. On error the boxes keep
    ''' whatever they held before.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _Ubicacion As New Ubicacion_Class

        '--> Obtiene la clave del query string y la asigna al objeto
        _Ubicacion.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        _Ubicacion.IDUbicacion = CLng(Page.Request.QueryString.Get("IDUbicacion"))

        _Ubicacion.SeleccionaProceso()

        If _Ubicacion.Err Then
            Common_Class.DisplayError(Me, _Ubicacion.ErrorStr)
        Else
            AsignaControles(_Ubicacion)
        End If
        _Ubicacion = Nothing

    End Sub
#End Region

#Region "InhabilitaDetalle"
    ''' <summary>
    ''' Read-only view: hides Aceptar and Borrar, locks every editable ID box and hides its lookup
    ''' button. The key boxes are already locked by InhabilitaModifica, which calls this.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False

        Common_Class.NoEditable(txtIDNave)
        cmdNave.Visible = False

        Common_Class.NoEditable(txtIDArea)
        cmdArea.Visible = False

        Common_Class.NoEditable(txtIDSector)
        cmdSector.Visible = False

        Common_Class.NoEditable(txtIDPasillo)
        cmdPasillo.Visible = False

        Common_Class.NoEditable(txtIDLado)
        cmdLado.Visible = False

        Common_Class.NoEditable(txtPosX)
        Common_Class.NoEditable(txtPosY)
        Common_Class.NoEditable(txtCapacidad)

        Common_Class.NoEditable(txtIDBloqueo)
        cmdBloqueo.Visible = False

        Common_Class.NoEditable(txtIDVolumen)
        cmdVolumen.Visible = False

        Common_Class.NoEditable(txtIDGrupoUbicacion)
        cmdGrupo.Visible = False

        Common_Class.NoEditable(txtIDUsoUbicacion)
        cmdUso.Visible = False

        Common_Class.NoEditable(txtIDTipoUbicacion)
        cmdTipo.Visible = False

        Common_Class.NoEditable(txtIDEstadoUbicacion)
        cmdEstado.Visible = False

    End Sub
#End Region

#Region "InhabilitaModifica"
    ''' <summary>
    ''' In edit mode the warehouse and location keys are locked, since Actualiza and Elimina take
    ''' the keys from the query string anyway.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False

        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False

        Common_Class.NoEditable(txtIDUbicacion)

        ' Page_Load calls this after ValidaPermisos, so Detalle=SI hides Aceptar and Borrar even
        ' when the permissions would show them.
        If Page.Request.QueryString.Get("Detalle") = "SI" Then InhabilitaDetalle()
    End Sub
#End Region

#Region "InicializaForma"
    ''' <summary>
    ''' Sets the defaults for a new location and looks up their names. The lock name comes from
    ''' EntidadABC_Class and the state name from EntidadC_Class, each keyed by the ID just written.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDBloqueo.Text = CStr(Bloqueo.SinBloqueo)
        txtNombreBloqueo.Text = EntidadABC_Class.readIndex(CInt(txtIDBloqueo.Text), EntidadABC_Class.Entidad.Bloqueo)

        txtIDEstadoUbicacion.Text = CStr(EstadoUbicacion.Libre)
        txtNombreEstado.Text = EntidadC_Class.readIndex(CInt(txtIDEstadoUbicacion.Text), EntidadC_Class.Entidad.EstadoUbicacion)

    End Sub
#End Region

#Region "ValidaPermisos"
    ''' <summary>
    ''' Every request must pass the base check with the user name, the session role and the values
    ''' 1, 5, 94. The button checks add one more argument to that call.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        '--> Verifica si tiene acceso al Modulo
        If Page.IsPostBack Then _Seguridad.EliminaCookie(Me.Page)

        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 94) Then
            ' Response.Redirect ends the response by default, so a user who fails the check never
            ' reaches the rest of Page_Load.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            '--> Almacenar Permisos
            If Not Page.Request.QueryString.Get("IDBodega") = "0" And Not Page.Request.QueryString.Get("IDUbicacion") = "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 94, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 94, 2)
            End If
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 94, 3)
        End If

        _Seguridad = Nothing
    End Sub
#End Region

#Region "Page_Load"
    ''' <summary>
    ''' ValidaPermisos runs on every request, including postbacks. The form is filled only on the
    ''' first request, so on a postback the values the user posted are kept for Actualiza.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        '--->Validad Permisos
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            ' Edit mode needs both keys to differ from "0". If only one is "0", the page opens
            ' with new-record defaults.
            If Not Page.Request.QueryString.Get("IDBodega") = "0" And Not Page.Request.QueryString.Get("IDUbicacion") = "0" Then
                ' Only the button label changes; Actualiza decides between Agrega and Modifica by
                ' the query string.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                '--->Pone default en algunas propiedades de la forma
                InicializaForma()
            End If

        End If

    End Sub
#End Region

#Region "cmdAceptar_ServerClick"
    ''' <summary>
    ''' Saves through Actualiza, which chooses add or update from the query keys.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub
#End Region

#Region "cmdBorrar_ServerClick"
    ''' <summary>
    ''' Deletes the record named by the query keys.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
#End Region

End Class
