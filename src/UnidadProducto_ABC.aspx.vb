' Code-behind for a web form that adds, edits or deletes one product-unit record, with an entry
' and an exit unit of measure and a factor for each. The query-string value IDUnidadProducto sets
' the mode: "0" means a new record, and any other value names the record to edit or delete.
' Page_Load checks permissions on every request and fills the controls only on the first request.
' The two buttons then call Actualiza or Elimina, and each of these reports errors through the
' data object's Err and ErrorStr.
Imports System.Web.UI.WebControls
Public Class UnidadProducto_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Funcion Elimina "
    ''' <summary>
    ''' Deletes the record named in the query string. On success it returns to the catalog list, and
    ''' on failure it stays on the page and shows the error.
    ''' </summary>
    Private Sub Elimina()
        Dim obj As New UnidadProducto_Class

        obj.IDUnidadProducto = CInt(Page.Request.QueryString.Get("IDUnidadProducto"))

        obj.Elimina()
        If obj.Err Then
            DisplayError(Me, obj.ErrorStr, False)
        Else
            DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/UnidadProducto.aspx")
        End If

        obj = Nothing
    End Sub
#End Region

#Region " Funcion Actualiza "
    Private Sub Actualiza()
        Dim obj As New UnidadProducto_Class

        obj.IDUnidadMedidaIngreso = Trim(ddlUnidadMedidaIngreso.SelectedValue)
        obj.IDUnidadMedidaSalida = Trim(ddlUnidadMedidaSalida.SelectedValue)
        ' An empty or non-numeric factor shows an error, and nothing is saved.
        Dim dFactorIngreso As Double
        Dim dFactorSalida As Double
        ' OrElse stops at the first factor that fails to parse, so the second one is checked only
        ' when the first is valid.
        If Not Double.TryParse(txtFactorIngresoAlmacen.Text, dFactorIngreso) OrElse Not Double.TryParse(txtFactorSalidaAlmacen.Text, dFactorSalida) Then
            DisplayError(Me, "Factor inválido", False)
            Exit Sub
        End If
        obj.FactorIngresoAlmacen = dFactorIngreso
        obj.FactorSalidaAlmacen = dFactorSalida

        ' In add mode the key comes from the text box, which Maximo fills in, rather than from the
        ' query string.
        If Page.Request.QueryString.Get("IDUnidadProducto") = "0" Then
            Dim iID As Integer
            If Not Integer.TryParse(txtID.Text, iID) Then
                DisplayError(Me, "Identificador inválido", False)
                Exit Sub
            End If
            obj.IDUnidadProducto = iID
            obj.Agrega()
        Else
            obj.IDUnidadProducto = CInt(Page.Request.QueryString.Get("IDUnidadProducto"))
            obj.Modifica()
        End If

        If obj.Err Then
            DisplayError(Me, obj.ErrorStr, False)
        ElseIf Page.Request.QueryString.Get("IDUnidadProducto") = "0" Then
            DisplayMsg(Me, "Agrega", "Información agregada", False)

            txtID.Text = Nothing
            ddlUnidadMedidaIngreso.SelectedIndex = 0
            ddlUnidadMedidaSalida.SelectedIndex = 0
            txtFactorIngresoAlmacen.Text = Nothing
            txtFactorSalidaAlmacen.Text = Nothing

            Maximo()
        Else
            DisplayMsg(Me, "Modifica", "Información modificada", False)
            Response.Redirect("/LORSANIX/Catalogos/UnidadProducto.aspx")
        End If

        obj = Nothing
    End Sub
#End Region

#Region " Funcion Maximo "
    ''' <summary>
    ''' Proposes the next key as the highest stored key plus one, so a maximum of 41 gives 42. If
    ''' the lookup fails, the text box keeps its current value.
    ''' </summary>
    Private Sub Maximo()
        Dim obj As New UnidadProducto_Class

        Dim max As Long = obj.Maximo()

        If obj.Err Then
            DisplayError(Me, obj.ErrorStr, False)
        Else
            txtID.Text = CStr(max + 1)
        End If

        obj = Nothing
    End Sub
#End Region

#Region " Refresca Campos "
    ''' <summary>
    ''' Loads an existing record into the form. The drop-downs must already be filled so that
    ''' BuscaEnCombo can find the stored units. The key is made read-only so it cannot change while
    ''' editing.
    ''' </summary>
    Private Sub refreshCampos()
        Dim obj As New UnidadProducto_Class

        obj.IDUnidadProducto = CInt(Page.Request.QueryString.Get("IDUnidadProducto"))

        obj.SeleccionaProceso()

        If obj.Err Then
            DisplayError(Me, obj.ErrorStr, False)
        Else
            txtID.Text = CStr(obj.IDUnidadProducto)
            ddlUnidadMedidaIngreso.SelectedIndex = BuscaEnCombo(ddlUnidadMedidaIngreso, obj.IDUnidadMedidaIngreso)
            ddlUnidadMedidaSalida.SelectedIndex = BuscaEnCombo(ddlUnidadMedidaSalida, obj.IDUnidadMedidaSalida)
            txtFactorIngresoAlmacen.Text = obj.FactorIngresoAlmacen
            txtFactorSalidaAlmacen.Text = obj.FactorSalidaAlmacen
            txtID.ReadOnly = True
        End If

        obj = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Fills both unit drop-downs from the same object. The second one is filled only if the first
    ''' fill reported no error.
    ''' </summary>
    Private Sub LlenaCombo()
        Dim obj As New UnidadMedida_Class

        obj.IDUnidadMedida = CStr(CInt(Page.Request.QueryString.Get("IDUnidadMedida")))
        obj.CargaComboDB(ddlUnidadMedidaIngreso)

        If obj.Err Then
            DisplayError(Me, obj.ErrorStr, False)
        Else
            obj.CargaComboDB(ddlUnidadMedidaSalida)
            If obj.Err Then
                DisplayError(Me, obj.ErrorStr, False)
            End If
        End If


        obj = Nothing
    End Sub

#Region " Estable Permisos "

    'Descripcion: Valida los Permisos del Usuario
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Page)
        End If

        ' The five-argument check controls access to the whole page. A sixth argument controls
        ' each button: the Accept button uses a different value in edit mode than in add mode, and
        ' the Delete button uses its own value.
        If (objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 76) = False) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If (Page.Request.QueryString.Get("IDUnidadProducto") <> "0") Then
                cmdAceptar.Visible = objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 76, 4)
            Else
                cmdAceptar.Visible = objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 76, 2)
            End If

            cmdBorrar.Visible = objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 76, 3)
        End If

        objSeguridad = Nothing

    End Sub
#End Region

    ''' <summary>
    ''' Permissions are checked before anything else, including on postbacks. Controls are filled
    ''' only on the first request, so values the user typed survive into the click handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            LlenaCombo()
            If Page.Request.QueryString.Get("IDUnidadProducto") <> "0" Then
                cmdAceptar.Value = "Modificar"
                ' The Delete button is enabled only when an existing record is being edited.
                cmdBorrar.Disabled = False
                refreshCampos()
            Else
                Maximo()
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
