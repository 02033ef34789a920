' Adds, edits, views and deletes one dock of a warehouse through an ASP.NET form, choosing the
' mode from the IDBodega and IDAnden query-string values. On every request ValidaPermisos decides
' access and which buttons show. On first load, either refreshCampos fills the controls from
' Anden_Class or InicializaForma sets the defaults for a new dock. The txtIDEstadoAndenAnt and
' txtIDUsoAndenAnt boxes keep the state and use as loaded. Actualiza and Elimina compare them with
' the current values to decide whether ValidaAndenEntrada or ValidaAndenSalida must first confirm
' that no reception or shipment uses the dock.
Imports Microsoft.VisualBasic
Public Class Anden_ABC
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

    'DECLARACION DE VARIABLES DE FORMA
#Region "Declaracion de Variables "
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUsoAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstado As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUso As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEstado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPesoMaximo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVolumenMaximo As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Filled with yes/no options by Common_Class.LlenacomboSN on first load; its selected value is
    ''' saved as CargaPiso.
    ''' </summary>
    Protected WithEvents ddlCargaPiso As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Only AsignaControles writes this box, so it keeps the state as loaded and is the baseline
    ''' for ValidaEstadoAnden and the change check in Actualiza.
    ''' </summary>
    Protected WithEvents txtIDEstadoAndenAnt As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Only AsignaControles writes this box; Elimina and Actualiza branch on this stored use, not
    ''' on the one currently typed.
    ''' </summary>
    Protected WithEvents txtIDUsoAndenAnt As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBloqueo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBloqueo As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBloqueo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label


#End Region

    'PROCEDIMIENTOS Y FUNCIONES PARA EL TRATAMIENTO DE LA FORMA
#Region "Trata Forma "
    ''' <summary>
    ''' The values are the state IDs held in txtIDEstadoAnden: ValidaEstadoAnden compares against
    ''' Ocupado, and InicializaForma seeds Libre.
    ''' </summary>
    Private Enum EstadoAnden
        Libre = 1
        Ocupado = 2
        Bloqueado = 3
    End Enum

    ''' <summary>
    ''' Compared with CInt of the use boxes; EntradaSalida is the value that makes
    ''' ValidaAndenEntrada also run the shipping check.
    ''' </summary>
    Private Enum UsoAnden
        Entrada = 1
        Salida = 2
        EntradaSalida = 3
    End Enum
    ''' <summary>
    ''' Only the no-lock value is needed here, as the default lock that InicializaForma writes for a
    ''' new dock.
    ''' </summary>
    Private Enum Bloqueo
        SinBloqueo = 1
    End Enum

    ''' <summary>
    ''' Deletes the dock only after the check chosen by its stored use passes; a stored use outside
    ''' 1 to 3 leaves Valido False, so nothing is deleted and no message shows.
    ''' </summary>
    Private Sub Elimina()
        Dim _Anden As New Anden_Class
        Dim Valido As Boolean = False

        ' CInt throws on empty or non-numeric text, so this relies on the box having been filled
        ' by AsignaControles.
        Select Case CInt(txtIDUsoAndenAnt.Text)
            Case UsoAnden.Entrada
                Valido = ValidaAndenEntrada()
            Case UsoAnden.Salida
                Valido = ValidaAndenSalida()
            ' For EntradaSalida, ValidaAndenEntrada also runs the shipping check, since the stored
            ' use in txtIDUsoAndenAnt is EntradaSalida.
            Case UsoAnden.EntradaSalida
                Valido = ValidaAndenEntrada()
        End Select

        If Valido Then

            ' The key comes from the query string rather than the text boxes, so the deleted
            ' record is the one the page was opened for.
            _Anden.IDBodega = CLng(Page.Request.QueryString().Get("IDBodega"))
            _Anden.IDAnden = CInt(Page.Request.QueryString().Get("IDAnden"))
            _Anden.Elimina()
            If _Anden.Err Then
                Common_Class.DisplayError(Me, _Anden.ErrorStr, False)
            Else
                Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
                ' After a successful delete the user is sent back to the dock list.
                Response.Redirect("/LORSANIX/Catalogos/Anden.aspx")
            End If
        End If
        _Anden = Nothing
    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another dock can be entered, then restores the
    ''' Libre state and SinBloqueo lock through InicializaForma; the two stored-value boxes are not
    ''' touched.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDAnden.Text = Nothing
        txtIDTipoAnden.Text = Nothing
        txtNombreTipo.Text = Nothing
        txtIDEstadoAnden.Text = Nothing
        txtNombreEstado.Text = Nothing
        txtIDUsoAnden.Text = Nothing
        txtNombreUso.Text = Nothing
        txtIDBloqueo.Text = Nothing
        txtNombreBloqueo.Text = Nothing

        txtNombre.Text = Nothing

        txtPesoMaximo.Text = Nothing
        txtVolumenMaximo.Text = Nothing
        ' Index 0 is the first option LlenacomboSN put in the list.
        ddlCargaPiso.SelectedIndex = 0
        InicializaForma()
    End Sub

    ''' <summary>
    ''' Asks Anden_Class for the highest dock ID in the warehouse typed in txtIDBodega and writes
    ''' the next one into txtIDAnden. For example, a maximum of 7 puts 8 there and returns 8. On
    ''' error the box stays empty, Val gives 0, and Actualiza then treats the add as invalid.
    ''' </summary>
    Private Function Maximo() As Long
        Dim _Anden As New Anden_Class
        Dim w As Long

        'SE DEBERAN PASAR LAS PROPIEDADES NECESARIAS, PARA OBTENER EL ARRIBADO MAXIMO
        _Anden.IDBodega = CLng(txtIDBodega.Text)
        w = _Anden.Maximo()
        If _Anden.Err Then
            Common_Class.DisplayError(Me, _Anden.ErrorStr, False)
        Else
            txtIDAnden.Text = CStr(w + 1)
        End If
        _Anden = Nothing
        Return CInt(Val(txtIDAnden.Text))
    End Function

    ''' <summary>
    ''' A state that is unchanged always passes, and a changed state passes unless it is Ocupado.
    ''' For example, stored 1 changed to 3 returns True, while 1 changed to 2 shows the error and
    ''' returns False.
    ''' </summary>
    Private Function ValidaEstadoAnden() As Boolean
        If CInt(txtIDEstadoAnden.Text) <> CInt(txtIDEstadoAndenAnt.Text) Then
            If CDbl(txtIDEstadoAnden.Text) <> EstadoAnden.Ocupado Then
                Return True
            Else
                Common_Class.DisplayError(Me, "No se puede modificar el estado a ocupado solo se permite a libre y bloqueado", False)
                Return False
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Counts shipment details using this warehouse and dock. A zero count lets ValidaEstadoAnden
    ''' decide; a non-zero count or a count error shows a message and returns False.
    ''' </summary>
    Private Function ValidaAndenSalida() As Boolean
        Dim _DetalleEmbarque As New DetalleEmbarque_Class
        Dim i As Long = 0

        _DetalleEmbarque.IDBodega = CLng(txtIDBodega.Text)
        _DetalleEmbarque.IDAnden = CLng(txtIDAnden.Text)

        i = _DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaAndenEnUso)
        If Not _DetalleEmbarque.Err Then
            If i = 0 Then
                Return ValidaEstadoAnden()
            Else
                Common_Class.DisplayError(Me, "No se puede modificar el estado o el uso del anden porque esta usandose en surtido", False)
                Return False
            End If
        Else
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Fails if any transport reception uses this dock. When the new or stored use is EntradaSalida,
    ''' the shipping check must pass too.
    ''' </summary>
    Private Function ValidaAndenEntrada() As Boolean
        Dim _RecepcionTransporte As New RecepcionTransporte_Class
        Dim i As Long = 0

        _RecepcionTransporte.IDBodega = CLng(txtIDBodega.Text)
        _RecepcionTransporte.IDAnden = CLng(txtIDAnden.Text)

        ' Counts transport receptions for this warehouse and dock, which must be zero before the
        ' dock's state or use may change.
        i = _RecepcionTransporte.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorAnden)
        If Not _RecepcionTransporte.Err Then
            If i = 0 Then
                ' If either the new or the stored use is combined, the dock may have shipments, so
                ' the shipping count also runs. Every passing path ends in ValidaEstadoAnden
                ' exactly once.
                If CInt(txtIDUsoAnden.Text) = UsoAnden.EntradaSalida Or CInt(txtIDUsoAndenAnt.Text) = UsoAnden.EntradaSalida Then
                    Return ValidaAndenSalida()
                Else
                    Return ValidaEstadoAnden()
                End If
            Else
                Common_Class.DisplayError(Me, "No se puede modificar el estado o el uso del anden porque esta usandose en recibo", False)
                Return False
            End If
        Else
            Common_Class.DisplayError(Me, _RecepcionTransporte.ErrorStr, False)
            Return False
        End If
    End Function


    ''' <summary>
    ''' Copies only the editable fields into the object; the key (IDBodega, IDAnden) is set
    ''' afterwards by Actualiza, differently for add and edit.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Anden As Anden_Class)

        _Anden.IDTipoAnden = CInt(txtIDTipoAnden.Text)
        _Anden.IDEstadoAnden = CInt(txtIDEstadoAnden.Text)
        _Anden.IDUsoAnden = CInt(txtIDUsoAnden.Text)
        _Anden.IDBloqueo = CInt(txtIDBloqueo.Text)

        ' The trimmed name is passed through BuscaEliminaCadena with a single quote before it is
        ' stored.
        _Anden.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)

        _Anden.PesoMaximo = CDbl(SSi(txtPesoMaximo.Text, Nothing, txtPesoMaximo.Text))
        _Anden.VolumenMaximo = CDbl(SSi(txtVolumenMaximo.Text, Nothing, txtVolumenMaximo.Text))

        _Anden.CargaPiso = Trim(ddlCargaPiso.SelectedValue)
    End Sub

    ''' <summary>
    ''' Saves a new dock or changes to an existing one. In edit mode the in-use checks run only when
    ''' state or use differ from the stored values. For example, stored use Salida with only the
    ''' name changed sets Valido True without counting shipments.
    ''' </summary>
    Private Sub Actualiza()
        Dim _Anden As New Anden_Class
        Dim Valido As Boolean = False

        'INVOCA EL PROCEDIMIENTO ASIGNAPROPIEDADES, PASANDO COMO PARAMETROS LA VARIABLE PRIVADA DE LA CLASE
        'PARA AGREGAR O MODIFICAR EL REGISTRO, SEGUN SEA EL CASO
        AsignaPropiedades(_Anden)
        ' Add mode. An empty dock ID is filled from Maximo, and Valido is False if Maximo fails.
        If Page.Request.QueryString().Get("IDBodega") = "0" And Page.Request.QueryString().Get("IDAnden") = "0" Then
            Valido = True
            ' In add mode the key is taken from the text boxes the user filled, not from the query
            ' string.
            _Anden.IDBodega = CLng(txtIDBodega.Text)
            If txtIDAnden.Text <> Nothing Then
                _Anden.IDAnden = CInt(txtIDAnden.Text)
            Else
                _Anden.IDAnden = CInt(Maximo())
                Valido = txtIDAnden.Text <> Nothing
            End If
            ' Agrega is called only once an ID is known, either typed in or computed by Maximo.
            If Valido Then _Anden.Agrega()

        Else 'modificar()

            ' A stored use outside 1 to 3 matches no case, so Valido stays False and Modifica is
            ' not called.
            Select Case CInt(txtIDUsoAndenAnt.Text)
                Case UsoAnden.Entrada
                    If CInt(txtIDEstadoAnden.Text) <> CInt(txtIDEstadoAndenAnt.Text) Or CInt(txtIDUsoAnden.Text) <> CInt(txtIDUsoAndenAnt.Text) Then
                        Valido = ValidaAndenEntrada()
                    Else
                        Valido = True
                    End If
                Case UsoAnden.Salida
                    If CInt(txtIDEstadoAnden.Text) <> CInt(txtIDEstadoAndenAnt.Text) Or CInt(txtIDUsoAnden.Text) <> CInt(txtIDUsoAndenAnt.Text) Then
                        Valido = ValidaAndenSalida()
                    Else
                        Valido = True
                    End If
                Case UsoAnden.EntradaSalida
                    If CInt(txtIDEstadoAnden.Text) <> CInt(txtIDEstadoAndenAnt.Text) Or CInt(txtIDUsoAnden.Text) <> CInt(txtIDUsoAndenAnt.Text) Then
                        Valido = ValidaAndenEntrada()
                    Else
                        Valido = True
                    End If
            End Select

            If Valido Then
                ' In edit mode the key comes from the query string, as in Elimina, so locked key
                ' boxes are not relied on.
                _Anden.IDBodega = CLng(Page.Request.QueryString().Get("IDBodega"))
                _Anden.IDAnden = CInt(Page.Request.QueryString().Get("IDAnden"))
                _Anden.Modifica()
            End If
        End If

        If _Anden.Err Then
            Common_Class.DisplayError(Me, _Anden.ErrorStr, False)
        Else

            ' A success message needs both no error from Anden_Class and Valido; a failed check
            ' has already shown its own error.
            If Valido Then
                If Page.Request.QueryString().Get("IDBodega") = "0" And Page.Request.QueryString().Get("IDAnden") = "0" Then
                    Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                    ' After an add the page stays and is cleared for the next entry, while an edit
                    ' returns to the list.
                    Inicializa()
                Else
                    Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                    Response.Redirect("/LORSANIX/Catalogos/Anden.aspx")
                End If

            End If
        End If

        _Anden = Nothing
    End Sub

    ''' <summary>
    ''' Copies the loaded record into the controls and also into the stored-value boxes, which
    ''' become the baseline for later change checks.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Anden As Anden_Class)

        txtIDBodega.Text = _Anden.IDBodega
        txtNombreBodega.Text = _Anden.NombreBodega
        txtIDAnden.Text = _Anden.IDAnden
        txtIDTipoAnden.Text = _Anden.IDTipoAnden
        txtNombreTipo.Text = _Anden.NombreTipoAnden
        txtIDEstadoAnden.Text = _Anden.IDEstadoAnden
        txtIDEstadoAndenAnt.Text = _Anden.IDEstadoAnden
        txtNombreEstado.Text = _Anden.NombreEstadoAnden
        txtIDUsoAnden.Text = _Anden.IDUsoAnden
        txtIDUsoAndenAnt.Text = _Anden.IDUsoAnden
        txtNombreUso.Text = _Anden.NombreUsoAnden
        txtIDBloqueo.Text = _Anden.IDBloqueo
        txtNombreBloqueo.Text = _Anden.NombreBloqueo

        txtNombre.Text = _Anden.Nombre

        ' A zero weight or volume is shown as an empty box instead of 0.
        txtPesoMaximo.Text = IIf(_Anden.PesoMaximo = 0, Nothing, _Anden.PesoMaximo)
        txtVolumenMaximo.Text = IIf(_Anden.VolumenMaximo = 0, Nothing, _Anden.VolumenMaximo)
        ' BuscaEnCombo finds the list index that matches the stored CargaPiso value.
        ddlCargaPiso.SelectedIndex = Common_Class.BuscaEnCombo(ddlCargaPiso, _Anden.CargaPiso)
    End Sub

    ''' <summary>
    ''' Loads the record for the query-string key through SeleccionaProceso; on error the message is
    ''' shown and the controls keep their current values.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _Anden As New Anden_Class

        _Anden.IDBodega = CLng(Page.Request.QueryString().Get("IDBodega"))
        _Anden.IDAnden = CInt(Page.Request.QueryString().Get("IDAnden"))
        _Anden.SeleccionaProceso()
        If _Anden.Err Then
            Common_Class.DisplayError(Me, _Anden.ErrorStr, False)
        Else
            'invoco al procedimiento que asigna propiedades del objeto a los controles del forma.
            AsignaControles(_Anden)
        End If
        _Anden = Nothing
    End Sub

    ''' <summary>
    ''' Read-only view used when Detalle=SI: it hides the save, delete and picker buttons and locks
    ''' every editable field.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        Common_Class.NoEditable(txtIDTipoAnden)
        cmdTipo.Visible = False

        Common_Class.NoEditable(txtIDEstadoAnden)
        cmdEstado.Visible = False


        Common_Class.NoEditable(txtIDUsoAnden)
        cmdUso.Visible = False

        Common_Class.NoEditable(txtIDBloqueo)
        cmdBloqueo.Visible = False

        Common_Class.NoEditable(txtNombre)

        Common_Class.NoEditable(txtPesoMaximo)
        Common_Class.NoEditable(txtVolumenMaximo)
        ddlCargaPiso.Enabled = False

    End Sub

    ''' <summary>
    ''' In edit mode the warehouse and dock IDs are locked and their picker is hidden, since
    ''' Actualiza and Elimina use the query-string key. Visibility of the delete button is still set
    ''' by ValidaPermisos.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDAnden)
        If Page.Request.QueryString().Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If

    End Sub

    ''' <summary>
    ''' Defaults for a new dock are state Libre and no lock, with their display names looked up by
    ''' ID through readIndex.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDEstadoAnden.Text = EstadoAnden.Libre
        txtNombreEstado.Text = EntidadC_Class.readIndex(CInt(txtIDEstadoAnden.Text), EntidadC_Class.Entidad.EstadoAnden)
        txtIDBloqueo.Text = Bloqueo.SinBloqueo
        txtNombreBloqueo.Text = EntidadABC_Class.readIndex(CInt(txtIDBloqueo.Text), EntidadABC_Class.Entidad.Bloqueo)
    End Sub


    ''' <summary>
    ''' Runs first on every request. The first Valida call gates access to the page and redirects
    ''' when it fails. The later calls set button visibility, with edit permission required when
    ''' both keys differ from "0" and add permission otherwise.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        'elimina archivos temporales de Usuario 
        If Page.IsPostBack Then _Seguridad.EliminaCookie(Page)

        'Acceso a la página
        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, EntidadP_Class.Forma.Anden_Detalle_FRM) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Control de Botones
            If Page.Request.QueryString().Get("IDBodega") <> "0" And Page.Request.QueryString().Get("IDAnden") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, EntidadP_Class.Forma.Anden_Detalle_FRM, Seguridad_Class.TipoPermiso.Modifica)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, EntidadP_Class.Forma.Anden_Detalle_FRM, Seguridad_Class.TipoPermiso.Agrega)
            End If

            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, EntidadP_Class.Forma.Anden_Detalle_FRM, Seguridad_Class.TipoPermiso.Borra)
        End If

        _Seguridad = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Permissions are checked on every request, but the controls are filled only on first load, so
    ''' postbacks keep the user's edits and the stored-value boxes for Actualiza and Elimina.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            'CARGA LOS CONTROLES DEL FORMA
            Common_Class.LlenacomboSN(ddlCargaPiso, "SI")

            'VERIFICA SI VIENE EN MODO MODIFICA Y LLAMA AL PROCEDIMIENTO PARA QUE INVOQUE A LOS PROCEDIMIENTOS DAPPERGET
            If Page.Request.QueryString().Get("IDBodega") <> "0" And Page.Request.QueryString().Get("IDAnden") <> "0" Then
                ' The button caption shows that the form is in edit mode.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                InicializaForma()
            End If

        End If


    End Sub

    ''' <summary>
    ''' Runs the add or edit path chosen in Actualiza.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Deletes the dock only if Elimina's in-use checks pass.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
