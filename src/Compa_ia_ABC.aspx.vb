' Drives the web form that adds, edits, views and deletes one company record through
' Compania_Class, choosing the mode from the IDCompania query-string value: "0" means a new record
' and any other value means that stored record. Every request first checks permissions, which can
' redirect away and which set the buttons that show. On the first load the page either fills the
' fields from the stored record or proposes the next ID. The accept button copies the text boxes
' into a Compania_Class object and adds or modifies it, and the delete button deletes it. Each
' operation reports failure through Err and ErrorStr, and these are checked before any success
' message or redirect.
Imports System.Data.SqlClient
Public Class Compania_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region   "Administracion de Página"

    ''' <summary>
    ''' Deletes the record named by the query-string ID rather than by txtIDCompania. On success it
    ''' returns to the catalog list page; on failure it stays and shows ErrorStr.
    ''' </summary>
    Private Sub Elimina()

        Dim _Compania As New Compania_Class

        _Compania.IDCompania = Trim(Request.QueryString.Get("IDCompania"))
        _Compania.Elimina()

        If _Compania.Err Then
            Common_Class.DisplayError(Me, _Compania.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/Compania.aspx")
        End If

        _Compania = Nothing

    End Sub

    ''' <summary>
    ''' Blanks every input, the ID box included, so that the form is ready for the next entry after
    ''' a successful add; Maximo refills the ID box afterward.
    ''' </summary>
    Private Sub Inicializa()
        txtIDCompania.Text = Nothing
        txtNombre.Text = Nothing
        txtRazonSocial.Text = Nothing
        txtRFC.Text = Nothing
        txtNmonico.Text = Nothing
        txtCalleNumero.Text = Nothing
        txtColoniaPoblacion.Text = Nothing
        txtDelegacionMunicipio.Text = Nothing
        txtEstadoFederativo.Text = Nothing
        txtPais.Text = Nothing
        txtCodigoPostal.Text = Nothing
        txtLada.Text = Nothing
        txtTelefono1.Text = Nothing
        txtTelefono2.Text = Nothing
        txtFax.Text = Nothing
        txtCorreoElectronico.Text = Nothing
        txtContacto.Text = Nothing
        txtObservacion.Text = Nothing
        txtNota1.Text = Nothing
        txtNota2.Text = Nothing
        txtDestinatarioWMS.Text = Nothing
        txtDestinatarioInterfaz.Text = Nothing
        txtLogoCia.Text = Nothing

    End Sub

    ''' <summary>
    ''' Copies the form into the object but leaves IDCompania alone, because the caller sets the key
    ''' according to the mode. Most values are trimmed and passed through BuscaEliminaCadena with a
    ''' single quote; CalleNumero and CodigoPostal are only trimmed.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Compania As Compania_Class)

        _Compania.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        _Compania.RazonSocial = BuscaEliminaCadena("'", txtRazonSocial.Text.Trim)
        _Compania.RFC = BuscaEliminaCadena("'", txtRFC.Text.Trim)
        _Compania.Nmonico = BuscaEliminaCadena("'", txtNmonico.Text.Trim)
        _Compania.CalleNumero = Trim(txtCalleNumero.Text)
        _Compania.ColoniaPoblacion = BuscaEliminaCadena("'", txtColoniaPoblacion.Text.Trim)
        _Compania.DelegacionMunicipio = BuscaEliminaCadena("'", txtDelegacionMunicipio.Text.Trim)
        _Compania.EstadoFederativo = BuscaEliminaCadena("'", txtEstadoFederativo.Text.Trim)
        _Compania.Pais = BuscaEliminaCadena("'", txtPais.Text.Trim)
        _Compania.CodigoPostal = txtCodigoPostal.Text.Trim
        _Compania.Lada = BuscaEliminaCadena("'", txtLada.Text.Trim)
        _Compania.Telefono1 = BuscaEliminaCadena("'", txtTelefono1.Text.Trim)
        _Compania.Telefono2 = BuscaEliminaCadena("'", txtTelefono2.Text.Trim)
        _Compania.Fax = BuscaEliminaCadena("'", txtFax.Text.Trim)
        _Compania.CorreoElectronico = BuscaEliminaCadena("'", txtCorreoElectronico.Text.Trim)
        _Compania.Contacto = BuscaEliminaCadena("'", txtContacto.Text.Trim)
        ' Optional long fields are copied only when they are non-blank after trimming, and Mid
        ' cuts them to a fixed length. For example, a 250-character observation keeps characters 1
        ' to 200, and a note keeps at most 100.
        If txtObservacion.Text.Trim <> Nothing Then
            _Compania.Observacion = Mid(BuscaEliminaCadena("'", txtObservacion.Text.Trim), 1, 200)
        End If
        If txtNota1.Text.Trim <> Nothing Then
            _Compania.Nota1 = Mid(BuscaEliminaCadena("'", txtNota1.Text.Trim), 1, 100)
        End If
        If txtNota2.Text.Trim <> Nothing Then
            _Compania.Nota2 = Mid(BuscaEliminaCadena("'", txtNota2.Text.Trim), 1, 100)
        End If
        If txtDestinatarioWMS.Text.Trim <> Nothing Then
            _Compania.DestinatarioWMS = Mid(BuscaEliminaCadena("'", txtDestinatarioWMS.Text.Trim), 1, 200)
        End If
        If txtDestinatarioInterfaz.Text.Trim <> Nothing Then
            _Compania.DestinatarioInterfaz = Mid(BuscaEliminaCadena("'", txtDestinatarioInterfaz.Text.Trim), 1, 100)
        End If
        If txtLogoCia.Text.Trim <> Nothing Then
            _Compania.LogoCia = Mid(BuscaEliminaCadena("'", txtLogoCia.Text.Trim), 1, 100)
        End If


    End Sub

    ''' <summary>
    ''' In add mode ("0") the key comes from txtIDCompania, which is typed or proposed by Maximo,
    ''' and Agrega is called. In edit mode the key comes from the query string and Modifica is
    ''' called. The query string is read again after the call to choose the success path.
    ''' </summary>
    Private Sub Actualiza()

        Dim _Compania As New Compania_Class

        AsignaPropiedades(_Compania)

        If Request.QueryString.Get("IDCompania") = "0" Then
            _Compania.IDCompania = Trim(txtIDCompania.Text)
            _Compania.Agrega()
        Else
            _Compania.IDCompania = Trim(Request.QueryString.Get("IDCompania"))
            _Compania.Modifica()
        End If

        If _Compania.Err Then
            Common_Class.DisplayError(Me, _Compania.ErrorStr)
        ElseIf Request.QueryString.Get("IDCompania") = "0" Then
            Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
            Inicializa()
            Maximo()
        Else
            Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
            Response.Redirect("/LORSANIX/Catalogos/Compania.aspx")
        End If

        _Compania = Nothing

    End Sub

    ''' <summary>
    ''' Mirror of AsignaPropiedades, used after SeleccionaProceso has loaded the object; unlike its
    ''' counterpart, it also fills the ID box.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Compania As Compania_Class)

        txtIDCompania.Text = _Compania.IDCompania
        txtNombre.Text = _Compania.Nombre
        txtRazonSocial.Text = _Compania.RazonSocial
        txtRFC.Text = _Compania.RFC
        txtNmonico.Text = _Compania.Nmonico
        txtCalleNumero.Text = _Compania.CalleNumero
        txtColoniaPoblacion.Text = _Compania.ColoniaPoblacion
        txtDelegacionMunicipio.Text = _Compania.DelegacionMunicipio
        txtEstadoFederativo.Text = _Compania.EstadoFederativo
        txtPais.Text = _Compania.Pais
        txtCodigoPostal.Text = _Compania.CodigoPostal
        txtLada.Text = _Compania.Lada
        txtTelefono1.Text = _Compania.Telefono1
        txtTelefono2.Text = _Compania.Telefono2
        txtFax.Text = _Compania.Fax
        txtCorreoElectronico.Text = _Compania.CorreoElectronico
        txtContacto.Text = _Compania.Contacto
        txtObservacion.Text = _Compania.Observacion
        txtNota1.Text = _Compania.Nota1
        txtNota2.Text = _Compania.Nota2
        txtDestinatarioWMS.Text = _Compania.DestinatarioWMS
        txtDestinatarioInterfaz.Text = _Compania.DestinatarioInterfaz
        txtLogoCia.Text = _Compania.LogoCia

    End Sub

    ''' <summary>
    ''' Proposes a new key as the stored maximum plus one, so a maximum of 12 shows 13. The Long sum
    ''' is converted implicitly to the text box string. On error the ID box is left unchanged.
    ''' </summary>
    Private Sub Maximo()

        Dim _Compania As New Compania_Class

        Dim cont As Long = _Compania.Maximo
        If _Compania.Err Then
            Common_Class.DisplayError(Me, _Compania.ErrorStr)
        Else
            txtIDCompania.Text = cont + 1
        End If
        _Compania = Nothing

    End Sub

    ''' <summary>
    ''' Loads the record for the query-string ID through SeleccionaProceso. It copies the record
    ''' into the controls only when Err is not set, so a failed load leaves the fields untouched.
    ''' </summary>
    Private Sub refreshCampos()

        Dim _Compania As New Compania_Class

        _Compania.IDCompania = Trim(Request.QueryString.Get("IDCompania"))
        _Compania.SeleccionaProceso()

        If _Compania.Err Then
            Common_Class.DisplayError(Me, _Compania.ErrorStr)
        Else
            AsignaControles(_Compania)
        End If

        _Compania = Nothing

    End Sub

    ''' <summary>
    ''' Read-only view. It hides both buttons, overriding the visibility ValidaPermisos set, and
    ''' locks every data field; the ID box is locked by the caller.
    ''' </summary>
    Private Sub InhabilitaDetalle()

        cmdAceptar.Visible = False
        cmdBorrar.Visible = False

        Common_Class.NoEditable(txtNombre)
        Common_Class.NoEditable(txtRazonSocial)
        Common_Class.NoEditable(txtRFC)
        Common_Class.NoEditable(txtNmonico)
        Common_Class.NoEditable(txtCalleNumero)
        Common_Class.NoEditable(txtColoniaPoblacion)
        Common_Class.NoEditable(txtDelegacionMunicipio)
        Common_Class.NoEditable(txtEstadoFederativo)
        Common_Class.NoEditable(txtPais)
        Common_Class.NoEditable(txtCodigoPostal)
        Common_Class.NoEditable(txtLada)
        Common_Class.NoEditable(txtTelefono1)
        Common_Class.NoEditable(txtTelefono2)
        Common_Class.NoEditable(txtFax)
        Common_Class.NoEditable(txtCorreoElectronico)
        Common_Class.NoEditable(txtContacto)
        Common_Class.NoEditable(txtObservacion)
        Common_Class.NoEditable(txtNota1)
        Common_Class.NoEditable(txtNota2)
        Common_Class.NoEditable(txtDestinatarioWMS)
        Common_Class.NoEditable(txtDestinatarioInterfaz)
        Common_Class.NoEditable(txtLogoCia)

    End Sub

    ''' <summary>
    ''' In edit mode the ID box is locked because the key comes from the query string. Detalle=SI
    ''' goes further and turns the page into a read-only view.
    ''' </summary>
    Private Sub InhabilitaModifica()

        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDCompania)
        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If

    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included. If the base check fails, the page redirects, and
    ''' Response.Redirect ends the response, so nothing after it runs. Otherwise the accept button's
    ''' visibility depends on a check whose last argument differs between edit and add mode, and the
    ''' delete button depends on a separate check.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then _Seguridad.EliminaCookie(Me.Page)

        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 39) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Request.QueryString.Get("IDCompania") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 39, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 39, 2)
            End If
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 39, 3)
        End If

        _Seguridad = Nothing

    End Sub

    ''' <summary>
    ''' Load runs before the button click handlers, so permissions are checked before Actualiza or
    ''' Elimina can run. Fields are loaded only on the first request; on postbacks view state keeps
    ''' the typed values, which the handlers then read.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Verifica Seguridad

        ValidaPermisos()

        ' Visualiza pantalla

        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name

            If Request.QueryString.Get("IDCompania") <> "0" Then
                cmdAceptar.Value = "Modificar"
                ' Must come after ValidaPermisos so that detail mode can hide the buttons that the
                ' permission check made visible.
                InhabilitaModifica()
                refreshCampos()
            Else
                ' New record: propose the next free ID.
                Maximo()
            End If

        End If

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        '
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Raised on a postback after Page_Load, so the permission check has already run, and a hidden
    ''' button is not rendered at all.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(sender As Object, e As EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Deletion uses the query-string ID, so it acts on the record the page was opened for.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(sender As Object, e As EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
