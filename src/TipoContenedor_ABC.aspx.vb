#Region "Imports"
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Drawing.Color
Imports LORSANIX.Common_Class
Imports LORSANIX.General_Module
#End Region
''' <summary>
''' Page that adds, edits and deletes one container type. A query-string IDTipoContenedor of "0"
''' means add mode. Any other value is the key of the record being edited.
''' </summary>
Public Class TipoContenedor_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUnidadPorCaja As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCajaXContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacionInicial As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacionFinal As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents ddlClaseMotivoAjuste As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtIDMotivoAjuste As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreMotivoAjuste As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoCalidad As System.Web.UI.WebControls.TextBox

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        '
        InitializeComponent()
    End Sub

#End Region

    Private Sub LlenaCombo()
        With New EntidadC_Class(EntidadC_Class.Entidad.ClaseMotivoAjuste)
            .CargaComboDB(ddlClaseMotivoAjuste)
            If .Err Then
                DisplayError(Me, .ErrorStr, False)
            End If
        End With
    End Sub

    Private Sub Elimina()
        'Elimina la informacion del registro
        With New TipoContenedor_Class
            ' The key to delete is taken from the query string, not from the screen.
            .IDTipoContenedor = Request.QueryString.Get("IDTipoContenedor")
            .Elimina()
            If .Err Then
                DisplayError(Me, .ErrorStr, False)
            Else
                DisplayMsg(Me, "Elimina", "Información eliminada", False)
                'Regresa a la consulta
                Response.Redirect("/LORSANIX/Catalogos/TipoContenedor.aspx")
            End If
        End With
    End Sub

    Private Sub Inicializa()
        'Borra el contenido de los controles
        txtID.Text = Nothing
        txtNombre.Text = Nothing
        txtUnidadPorCaja.Text = Nothing
        txtCajaXContenedor.Text = Nothing
        txtIDUbicacionInicial.Text = Nothing
        txtIDUbicacionFinal.Text = Nothing
        txtIDMotivoAjuste.Text = Nothing
        txtIDTipoIngreso.Text = Nothing
        txtIDOrigen.Text = Nothing
        txtIDProducto.Text = Nothing
        txtIDEstadoCalidad.Text = Nothing
        txtNombreMotivoAjuste.Text = Nothing
        txtNombreTipoIngreso.Text = Nothing
        txtNombreOrigen.Text = Nothing
        txtNombreProducto.Text = Nothing
        txtNombreEstadoCalidad.Text = Nothing

        'Configura el proximo numero
        Maximo()
    End Sub

    Private Sub Actualiza()
        'Crea y puebla objeto de datos capa Negocios
        With New TipoContenedor_Class
            .Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
            ' A blank or non-numeric entry is stored as Nothing rather than raising an error.
            .UnidadPorCaja = IIf(Not IsNumeric(txtUnidadPorCaja.Text), Nothing, txtUnidadPorCaja.Text)
            .CajaXContenedor = IIf(Not IsNumeric(txtCajaXContenedor.Text), Nothing, txtCajaXContenedor.Text)
            .IDUbicacionInicial = IIf(Not IsNumeric(txtIDUbicacionInicial.Text), Nothing, txtIDUbicacionInicial.Text)
            .IDUbicacionFinal = IIf(Not IsNumeric(txtIDUbicacionFinal.Text), Nothing, txtIDUbicacionFinal.Text)
            .IDClaseMotivoAjuste = ddlClaseMotivoAjuste.SelectedValue
            .IDMotivoAjuste = IIf(Not IsNumeric(txtIDMotivoAjuste.Text), Nothing, txtIDMotivoAjuste.Text.Replace("'", ""))
            .IDTipoIngreso = IIf(Not IsNumeric(txtIDTipoIngreso.Text), Nothing, txtIDTipoIngreso.Text.Replace("'", ""))
            ' These three IDs are not checked for being numeric. Only their single quotes are
            ' removed.
            .IDOrigen = txtIDOrigen.Text.Replace("'", "")
            .IDProducto = txtIDProducto.Text.Replace("'", "")
            .IDEstadoCalidad = txtIDEstadoCalidad.Text.Replace("'", "")

            ' The add/edit decision comes from the query string, not from txtID. In add mode the
            ' key typed or proposed in txtID is the one stored.
            If Request.QueryString.Get("IDTipoContenedor") = "0" Then
                'Agrega
                .IDTipoContenedor = txtID.Text
                .Agrega()
            Else
                'Modifica
                .IDTipoContenedor = Request.QueryString.Get("IDTipoContenedor")
                .Modifica()
            End If
            'Si hubo error, indicar en pantalla
            If .Err Then
                DisplayError(Me, .ErrorStr, False)
            Else
                'Si no hubo error, pasar a consulta
                If Request.QueryString.Get("IDTipoContenedor") = "0" Then
                    DisplayMsg(Me, "Agrega", "Información agregada", False)
                    ' The dropdown is not reset here, so the last reason class stays selected for
                    ' the next entry.
                    Inicializa()
                Else
                    DisplayMsg(Me, "Modifica", "Información modificada", False)
                    Response.Redirect("/LORSANIX/Catalogos/TipoContenedor.aspx")
                End If
            End If
        End With
    End Sub

    Private Sub Maximo()
        'Obtiene el Maximo + 1 para dar de alta
        Dim MaxID As Long
        With New TipoContenedor_Class
            MaxID = .Maximo()
            If .Err Then
                DisplayError(Me, .ErrorStr, False)
            Else
                ' The proposed key is the current maximum plus one, for example 12 gives 13. It is
                ' only a suggestion, and the user may overwrite it. On error the field keeps its
                ' previous text.
                txtID.Text = MaxID + 1
            End If
        End With
    End Sub

    Private Sub refreshCampos()
        'Crea y puebla objeto de datos capa de Negocios
        With New TipoContenedor_Class
            .IDTipoContenedor = Request.QueryString.Get("IDTipoContenedor")
            .SeleccionaProceso(TipoContenedor_Class.OpcionConsulta.SeleccionaLlave)
            'Si hubo error, indicar en pantalla
            If .Err Then
                DisplayError(Me, .ErrorStr, False)
            Else
                'Obtiene registro del Stored Procedure
                txtID.Text = .IDTipoContenedor
                txtNombre.Text = .Nombre
                txtUnidadPorCaja.Text = .UnidadPorCaja
                txtCajaXContenedor.Text = .CajaXContenedor
                txtIDUbicacionInicial.Text = .IDUbicacionInicial
                txtIDUbicacionFinal.Text = .IDUbicacionFinal
                ' SelectedValue must match an item already loaded. This is why Page_Load fills the
                ' combo before refreshCampos runs.
                ddlClaseMotivoAjuste.SelectedValue = .IDClaseMotivoAjuste
                txtIDMotivoAjuste.Text = .IDMotivoAjuste
                txtIDTipoIngreso.Text = .IDTipoIngreso
                txtIDOrigen.Text = .IDOrigen
                txtIDProducto.Text = .IDProducto
                txtIDEstadoCalidad.Text = .IDEstadoCalidad
            End If
        End With
    End Sub

    Private Sub InhabilitaModifica()
        'Inhabilita los controles para esta modificacion
        cmdBorrar.Disabled = False
        NoEditable(txtID) 'Llave primaria no se puede modificar
    End Sub

    Private Sub ValidaPermisos()
        ' Revisa que el usuario tenga permisos para hacer algo en esta pagina
        Dim Obj As New Seguridad_Class
        Dim Modulo As Integer
        Dim Pagina As Integer
        ' This runs on every load, including postbacks, so permissions are checked again before
        ' any button handler runs.
        If Page.IsPostBack Then Call Obj.EliminaCookie(Page)
        ' These module and page numbers are passed to every Valida call below.
        Modulo = 5
        Pagina = 100
        If Obj.Valida(User.Identity.Name, Session("Rol"), 1, Modulo, Pagina) = False Then
            ' Si no tiene permisos se le envía a la página principal
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Si tiene permiso de escritura. Revisa si hay que habilitar o inhabilitar el botón de Aceptar
            If Me.Page.Request.QueryString.Get("IDTipoContenedor") <> "0" Then
                ' Each mode asks for its own permission code: 4 to modify, 2 to add, 3 to delete.
                cmdAceptar.Visible = Obj.Valida(User.Identity.Name, Session("Rol"), 1, Modulo, Pagina, 4)
            Else
                cmdAceptar.Visible = Obj.Valida(User.Identity.Name, Session("Rol"), 1, Modulo, Pagina, 2)
            End If
            cmdBorrar.Visible = Obj.Valida(User.Identity.Name, Session("Rol"), 1, Modulo, Pagina, 3)
        End If
        Obj = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Revisa permisos del usuario
        ValidaPermisos()
        'Si es la primera vez que carga la pagina
        If Not Page.IsPostBack Then
            ' Rellena Combos 
            LlenaCombo()
            ' Pone usuario
            lblUsuario.Text = User.Identity.Name
            ' This branch runs only on the first load. On postbacks the fields keep the values the
            ' user entered.
            If Me.Page.Request.QueryString.Get("IDTipoContenedor") <> "0" Then
                ' The caption is changed only in edit mode. In add mode the button keeps the
                ' caption set in the page markup.
                cmdAceptar.Value = "Modificar"
                ' Inicializa los campos si es modificacion
                InhabilitaModifica()
                'Rellena los campos
                refreshCampos()
            Else
                'configura el proximo menor maximo valor 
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
