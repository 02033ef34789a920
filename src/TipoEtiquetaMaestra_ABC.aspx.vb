' Web Forms page that adds, edits or deletes one TipoEtiquetaMaestra record, chosen by the
' IDTipoEtiquetaMaestra query-string value: "0" means a new record, and any other value selects an
' existing one. Every load first checks permissions, which also decide whether the accept and
' delete buttons are visible. On first load the page either fills its text boxes from the stored
' record or proposes the next ID. On postback the buttons copy the boxes into a new
' TipoEtiquetaMaestra_Class and call Agrega, Modifica or Elimina. Each data call is followed by a
' check of Err, and ErrorStr is shown through Common_Class.DisplayError.
Imports System.Drawing.Color
Imports System.Math


Partial Public Class TipoEtiquetaMaestra_ABC

    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Eventos NO GRID"
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub
#End Region

#Region "Funciones"

    ''' <summary>
    ''' Deletes the record named in the query string, not the one in txtID; on success it returns to
    ''' the catalog list.
    ''' </summary>
    Private Sub Elimina()
        Dim _TipoEtiquetaMaestra As New TipoEtiquetaMaestra_Class
        _TipoEtiquetaMaestra.IDTipoEtiquetaMaestra = Page.Request.QueryString.Get("IDTipoEtiquetaMaestra")
        _TipoEtiquetaMaestra.Elimina()
        If _TipoEtiquetaMaestra.Err Then
            Common_Class.DisplayError(Me, _TipoEtiquetaMaestra.ErrorStr, False)
        ElseIf _TipoEtiquetaMaestra.Err Then
            Common_Class.DisplayError(Me, _TipoEtiquetaMaestra.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Informacion eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/TipoEtiquetaMaestra.aspx")
        End If
        _TipoEtiquetaMaestra = Nothing
    End Sub

    ''' <summary>
    ''' Blanks every input so the form is ready for another new record after a successful add.
    ''' </summary>
    Private Sub Inicializa()
        txtID.Text = Nothing
        txtNombre.Text = Nothing
        txtTolerancia.Text = Nothing
        txtPeso.Text = Nothing
        txtLargo.Text = Nothing
        txtAncho.Text = Nothing
        txtAlto.Text = Nothing
        txtVolumen.Text = Nothing
    End Sub

    ''' <summary>
    ''' Copies the text boxes into the data object; the name is trimmed before it is passed to
    ''' BuscaEliminaCadena.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _TipoEtiquetaMaestra As TipoEtiquetaMaestra_Class)
        _TipoEtiquetaMaestra.Tolerancia = SSi(txtTolerancia.Text, Nothing, txtTolerancia.Text)
        _TipoEtiquetaMaestra.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        _TipoEtiquetaMaestra.Peso = SSi(txtPeso.Text, Nothing, txtPeso.Text)
        _TipoEtiquetaMaestra.Largo = SSi(txtLargo.Text, Nothing, txtLargo.Text)
        _TipoEtiquetaMaestra.Ancho = SSi(txtAncho.Text, Nothing, txtAncho.Text)
        _TipoEtiquetaMaestra.Alto = SSi(txtAlto.Text, Nothing, txtAlto.Text)
        _TipoEtiquetaMaestra.Volumen = SSi(txtVolumen.Text, Nothing, txtVolumen.Text)
    End Sub

    Private Sub Actualiza()
        Dim _TipoEtiquetaMaestra As New TipoEtiquetaMaestra_Class
        AsignaPropiedades(_TipoEtiquetaMaestra)
        ' "0" selects add mode, where the key comes from txtID, which Maximo pre-filled; otherwise
        ' the key comes from the query string, so editing txtID cannot retarget an update.
        If Page.Request.QueryString.Get("IDTipoEtiquetaMaestra") = "0" Then
            _TipoEtiquetaMaestra.IDTipoEtiquetaMaestra = txtID.Text
            _TipoEtiquetaMaestra.Agrega()
        Else
            _TipoEtiquetaMaestra.IDTipoEtiquetaMaestra = Page.Request.QueryString.Get("IDTipoEtiquetaMaestra")
            _TipoEtiquetaMaestra.Modifica()
        End If
        If _TipoEtiquetaMaestra.Err Then
            Common_Class.DisplayError(Me, _TipoEtiquetaMaestra.ErrorStr, False)
        ElseIf Page.Request.QueryString.Get("IDTipoEtiquetaMaestra") = "0" Then
            Common_Class.DisplayMsg(Me, "Agrega", "Informacion agregada", False)
            Inicializa()
            Maximo()
        Else
            Common_Class.DisplayMsg(Me, "Modifica", "Informacion modificada", False)
            Response.Redirect("/LORSANIX/Catalogos/TipoEtiquetaMaestra.aspx")
        End If
        _TipoEtiquetaMaestra = Nothing
    End Sub

    ''' <summary>
    ''' Proposes the next key as the current maximum plus one; for example, a maximum of 41 puts 42
    ''' in txtID. On error, txtID keeps its previous text.
    ''' </summary>
    Private Sub Maximo()
        Dim _TipoEtiquetaMaestra As New TipoEtiquetaMaestra_Class
        Dim Maximo As Long
        Maximo = _TipoEtiquetaMaestra.Maximo()
        If _TipoEtiquetaMaestra.Err Then
            Common_Class.DisplayError(Me, _TipoEtiquetaMaestra.ErrorStr, False)
        Else
            txtID.Text = Maximo + 1
        End If
        _TipoEtiquetaMaestra = Nothing
    End Sub

    Private Sub AsignaControles(ByVal _TipoEtiquetaMaestra As TipoEtiquetaMaestra_Class)
        txtID.Text = _TipoEtiquetaMaestra.IDTipoEtiquetaMaestra
        ' A stored value of zero is shown as an empty box; for example, Peso = 0 leaves txtPeso
        ' blank, while Peso = 2.5 shows "2.5".
        txtTolerancia.Text = IIf(_TipoEtiquetaMaestra.Tolerancia = 0, Nothing, _TipoEtiquetaMaestra.Tolerancia)
        txtNombre.Text = _TipoEtiquetaMaestra.Nombre
        txtPeso.Text = IIf(_TipoEtiquetaMaestra.Peso = 0, Nothing, _TipoEtiquetaMaestra.Peso)
        txtLargo.Text = IIf(_TipoEtiquetaMaestra.Largo = 0, Nothing, _TipoEtiquetaMaestra.Largo)
        txtAncho.Text = IIf(_TipoEtiquetaMaestra.Ancho = 0, Nothing, _TipoEtiquetaMaestra.Ancho)
        txtAlto.Text = IIf(_TipoEtiquetaMaestra.Alto = 0, Nothing, _TipoEtiquetaMaestra.Alto)
        txtVolumen.Text = IIf(_TipoEtiquetaMaestra.Volumen = 0, Nothing, _TipoEtiquetaMaestra.Volumen)
    End Sub

    ''' <summary>
    ''' Loads the existing record by its query-string ID and locks txtID, because the key cannot
    ''' change while editing.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _TipoEtiquetaMaestra As New TipoEtiquetaMaestra_Class
        _TipoEtiquetaMaestra.IDTipoEtiquetaMaestra = Page.Request.QueryString.Get("IDTipoEtiquetaMaestra")
        _TipoEtiquetaMaestra.SeleccionaProceso()
        If _TipoEtiquetaMaestra.Err Then
            Common_Class.DisplayError(Me, _TipoEtiquetaMaestra.ErrorStr, False)
        Else
            AsignaControles(_TipoEtiquetaMaestra)
            txtID.ReadOnly = True
        End If
        _TipoEtiquetaMaestra = Nothing
    End Sub

#End Region

    Private Sub ValidaPermisos()
        Dim ValidaPermisos As New Seguridad_Class
        ' On postbacks the cookie is removed through EliminaCookie before permissions are checked
        ' again.
        If Page.IsPostBack Then
            ValidaPermisos.EliminaCookie(Page)
        End If
        ' Failing the page-level check sends the user to the invalid-access page before any button
        ' setup runs.
        If Not ValidaPermisos.Valida(User.Identity.Name, Session("Rol"), 1, 5, 118) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        ' The accept button is checked with a last argument of 4 in edit mode and 2 in add mode;
        ' the delete button always uses 3.
        If Page.Request.QueryString.Get("IDTipoEtiquetaMaestra") <> "0" Then
            cmdAceptar.Visible = ValidaPermisos.Valida(User.Identity.Name, Session("Rol"), 1, 5, 236, 4)
        Else
            cmdAceptar.Visible = ValidaPermisos.Valida(User.Identity.Name, Session("Rol"), 1, 5, 236, 2)
        End If
        cmdBorrar.Visible = ValidaPermisos.Valida(User.Identity.Name, Session("Rol"), 1, 5, 236, 3)
        ValidaPermisos = Nothing
    End Sub

#Region "Page Load"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Fields are filled only on the first request; on postbacks the posted text-box values are
        ' kept, so the button handlers read what the user typed.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            If Page.Request.QueryString.Get("IDTipoEtiquetaMaestra") <> "0" Then
                cmdAceptar.Value = "Modificar"
                cmdBorrar.Disabled = False
                refreshCampos()
            Else
                Maximo()
            End If
        End If
    End Sub
#End Region

#Region "Eventos"
    ''' <summary>
    ''' Saves the form, adding or modifying depending on the query-string ID.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Deletes the record whose ID is in the query string.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

#End Region

End Class
