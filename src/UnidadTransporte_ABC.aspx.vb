' Serves a Web Forms page for adding, editing, viewing and deleting one transport-unit record
' through UnidadTransporte_Class. The query-string value IDUnidadTransporte picks the mode: "0"
' means a new unit, and any other value names the record to load and modify. Each request first
' checks permissions. On the first request only, the page fills the refrigerator list and then
' either loads the record or suggests the next free ID. The save button runs Actualiza, which
' copies the form into a fresh UnidadTransporte_Class and calls Agrega or Modifica, and the delete
' button runs Elimina. Each operation then reads Err and ErrorStr to choose between an error
' message and a success path.
#Region "Option and Imports"
Option Strict On
Option Explicit On 'Requiere declaracion explicita de variables

Imports System.Data.SqlClient
#End Region

Public Class UnidadTransporte_ABC

    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    ''' <summary>
    ''' The ID text boxes are parsed as integers when saving. Their paired Nombre* boxes are only
    ''' filled from a loaded record and are never read back into UnidadTransporte_Class.
    ''' </summary>
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdTipo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDUnidadTransporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoTransporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPlacas As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoUnidadTransporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNumeroEconomico As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPropietario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLineaTransporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreLinea As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdEstado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlRefrigerador As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtNombreClase As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdLinea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdClase As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDClaseUnidadTransporte As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Subs y Funciones"

    ''' <summary>
    ''' Deletes the record named by the query string rather than by the text box. On success it
    ''' shows a message and returns to the catalogue list; on error the page stays open and shows
    ''' ErrorStr.
    ''' </summary>
    Private Sub Elimina()
        Dim myUnidadTransporte As New UnidadTransporte_Class

        myUnidadTransporte.IDUnidadTransporte = CInt(Page.Request.QueryString.Get("IDUnidadTransporte"))
        myUnidadTransporte.Elimina()

        If myUnidadTransporte.Err Then
            Common_Class.DisplayError(Me, myUnidadTransporte.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/UnidadTransporte.aspx")
        End If
        myUnidadTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Clears every input after a successful add so the next unit can be captured. Index 1 selects
    ''' the second item of the list as LlenacomboSN filled it.
    ''' </summary>
    Private Sub Inicializa()

        Me.txtIDUnidadTransporte.Text = Nothing
        Me.txtIDTipoTransporte.Text = Nothing
        Me.txtNombreTipo.Text = Nothing
        Me.txtIDEstadoUnidadTransporte.Text = Nothing
        Me.txtNombreEstado.Text = Nothing
        Me.txtIDLineaTransporte.Text = Nothing
        Me.txtNombreLinea.Text = Nothing
        Me.txtIDClaseUnidadTransporte.Text = Nothing
        Me.txtNombreClase.Text = Nothing
        Me.txtNombre.Text = Nothing
        Me.txtPlacas.Text = Nothing
        Me.txtNumeroEconomico.Text = Nothing
        Me.txtPropietario.Text = Nothing
        Me.ddlRefrigerador.SelectedIndex = 1

    End Sub

    ''' <summary>
    ''' Copies the form into the business object, but not IDUnidadTransporte, which Actualiza sets
    ''' according to the mode. The name is trimmed and then passed through BuscaEliminaCadena with
    ''' an apostrophe; the other text fields are only trimmed.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _UnidadTransporte As UnidadTransporte_Class)
        ' These four IDs must hold whole numbers; CInt raises on empty or non-numeric text, which
        ' is what Inicializa leaves, and Actualiza reports it.
        _UnidadTransporte.IDTipoTransporte = CInt(txtIDTipoTransporte.Text)
        _UnidadTransporte.IDEstadoUnidadTransporte = CInt(Me.txtIDEstadoUnidadTransporte.Text)
        _UnidadTransporte.IDLineaTransporte = CInt(txtIDLineaTransporte.Text)
        _UnidadTransporte.IDClaseUnidadTransporte = CInt(txtIDClaseUnidadTransporte.Text)
        _UnidadTransporte.Nombre = BuscaEliminaCadena("'", Me.txtNombre.Text.Trim)
        _UnidadTransporte.Placas = Trim(Me.txtPlacas.Text)
        _UnidadTransporte.NumeroEconomico = Trim(Me.txtNumeroEconomico.Text)
        _UnidadTransporte.Propietario = Trim(Me.txtPropietario.Text)
        _UnidadTransporte.Refrigerador = Trim(Me.ddlRefrigerador.SelectedValue)
    End Sub

    ''' <summary>
    ''' In add mode ("0"), the new record takes the ID shown in txtIDUnidadTransporte. In modify
    ''' mode, the ID comes from the query string, and the locked text box is ignored.
    ''' </summary>
    Private Sub Actualiza()
        Dim myUnidadTransporte As New UnidadTransporte_Class
        Try
            AsignaPropiedades(myUnidadTransporte)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Common_Class.DisplayError(Me, "Capture claves numéricas válidas de tipo, estado, línea y clase")
            Exit Sub
        End Try
        If Page.Request.QueryString.Get("IDUnidadTransporte") = "0" Then
            ' Maximo filled this box, and it can still be edited because it is locked only in
            ' modify mode.
            myUnidadTransporte.IDUnidadTransporte = CInt(Me.txtIDUnidadTransporte.Text)
            myUnidadTransporte.Agrega()
        Else
            myUnidadTransporte.IDUnidadTransporte = CInt(Page.Request.QueryString.Get("IDUnidadTransporte"))
            myUnidadTransporte.Modifica()
        End If

        If myUnidadTransporte.Err Then
            Common_Class.DisplayError(Me, myUnidadTransporte.ErrorStr)
        Else
            ' After an add the page stays open, clears the form and suggests a fresh ID so that
            ' another unit can be entered. After a modify it returns to the list.
            If Page.Request.QueryString.Get("IDUnidadTransporte") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                Inicializa()
                Maximo()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/UnidadTransporte.aspx")
            End If
        End If
        myUnidadTransporte = Nothing

    End Sub
    ''' <summary>
    ''' Asks for the largest existing ID and suggests the next one. For example, a maximum of 57
    ''' puts "58" in the box. On error the box keeps its previous text.
    ''' </summary>
    Private Sub Maximo()

        Dim myUnidadTransporte As New UnidadTransporte_Class
        Dim llMaximo As Long
        llMaximo = myUnidadTransporte.Maximo()
        If myUnidadTransporte.Err Then
            Common_Class.DisplayError(Me, myUnidadTransporte.ErrorStr)
        Else
            txtIDUnidadTransporte.Text = CStr(llMaximo + 1)
        End If

        myUnidadTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Does the reverse of AsignaPropiedades and also fills the unit ID and the display names of
    ''' the related type, state, line and class.
    ''' </summary>
    Private Sub AsignaControles(ByVal _UnidadTransporte As UnidadTransporte_Class)
        Me.txtIDUnidadTransporte.Text = CStr(_UnidadTransporte.IDUnidadTransporte)
        Me.txtIDTipoTransporte.Text = CStr(_UnidadTransporte.IDTipoTransporte)
        Me.txtNombreTipo.Text = _UnidadTransporte.NombreTipoTransporte
        Me.txtIDEstadoUnidadTransporte.Text = CStr(_UnidadTransporte.IDEstadoUnidadTransporte)
        Me.txtNombreEstado.Text = _UnidadTransporte.NombreEstadoUniTrans
        Me.txtIDLineaTransporte.Text = CStr(_UnidadTransporte.IDLineaTransporte)
        Me.txtNombreLinea.Text = _UnidadTransporte.NombreLineaTransporte
        Me.txtIDClaseUnidadTransporte.Text = CStr(_UnidadTransporte.IDClaseUnidadTransporte)
        Me.txtNombreClase.Text = _UnidadTransporte.NombreClaseUniTrans
        Me.txtNombre.Text = _UnidadTransporte.Nombre
        Me.txtPlacas.Text = _UnidadTransporte.Placas
        Me.txtNumeroEconomico.Text = _UnidadTransporte.NumeroEconomico
        Me.txtPropietario.Text = _UnidadTransporte.Propietario
        ' BuscaEnCombo returns the list index that matches the stored value. This only works once
        ' LlenacomboSN has filled the list, which Page_Load does before refreshCampos.
        Me.ddlRefrigerador.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlRefrigerador, _UnidadTransporte.Refrigerador)
    End Sub

    ''' <summary>
    ''' Loads the record named by the query string through SeleccionaProceso. The controls are
    ''' filled only when no error is reported.
    ''' </summary>
    Private Sub refreshCampos()
        Dim myUnidadTransporte As New UnidadTransporte_Class

        myUnidadTransporte.IDUnidadTransporte = CInt(Page.Request.QueryString.Get("IDUnidadTransporte"))
        myUnidadTransporte.SeleccionaProceso()

        If myUnidadTransporte.Err Then
            Common_Class.DisplayError(Me, myUnidadTransporte.ErrorStr)
        Else
            AsignaControles(myUnidadTransporte)
        End If

        myUnidadTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Read-only view: hides save, delete and the lookup buttons and locks every input. The ID box
    ''' is already locked by InhabilitaModifica.
    ''' </summary>
    Private Sub InhabilitaDetalle()

        Me.cmdAceptar.Visible = False
        Me.cmdBorrar.Visible = False
        Me.txtNombre.ReadOnly = True
        Me.txtIDTipoTransporte.ReadOnly = True
        Me.cmdTipo.Visible = False
        Me.txtIDEstadoUnidadTransporte.ReadOnly = True
        Me.cmdEstado.Visible = False
        Me.txtIDLineaTransporte.ReadOnly = True
        Me.cmdLinea.Visible = False
        Me.txtIDClaseUnidadTransporte.ReadOnly = True
        Me.cmdClase.Visible = False
        Me.txtPlacas.ReadOnly = True
        Me.txtNumeroEconomico.ReadOnly = True
        Me.txtPropietario.ReadOnly = True
        Me.ddlRefrigerador.Enabled = False

    End Sub

    ''' <summary>
    ''' Runs only for an existing record. The ID is locked because Actualiza takes the ID from the
    ''' query string in this mode. Detalle=SI turns the page into a pure view.
    ''' </summary>
    Private Sub InhabilitaModifica()

        ' Disabled only controls whether the button responds; ValidaPermisos sets its visibility
        ' separately.
        Me.cmdBorrar.Disabled = False
        Me.txtIDUnidadTransporte.ReadOnly = True

        If Page.Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If

    End Sub

    ''' <summary>
    ''' Runs on every request. On postbacks it calls EliminaCookie before validating. The base check
    ''' with 1, 5, 121 must pass, or the user is sent to the invalid-access page. The extra last
    ''' argument then picks the action: 4 for modify, 2 for add and 3 for delete.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim myPermiso As New Seguridad_Class

        If Page.IsPostBack Then
            myPermiso.EliminaCookie(Page)
        End If
        If Not myPermiso.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 121) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Page.Request.QueryString.Get("IDUnidadTransporte") <> "0" Then
                ' The caption on this button is decided by the mode, so the permission checked
                ' must match that mode.
                Me.cmdAceptar.Visible = myPermiso.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 121, 4)
            Else
                Me.cmdAceptar.Visible = myPermiso.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 121, 2)
            End If
            Me.cmdBorrar.Visible = myPermiso.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 121, 3)
        End If

        myPermiso = Nothing
    End Sub

#End Region

#Region "Page Events"

    ''' <summary>
    ''' ValidaPermisos runs before InhabilitaModifica, so in detail mode the hidden buttons stay
    ''' hidden whatever the permissions allow. Everything else happens only on the first request,
    ''' and postbacks keep the controls' state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            ' "NO" is passed as the starting choice for new units; refreshCampos overrides it when
            ' a record is loaded.
            Common_Class.LlenacomboSN(Me.ddlRefrigerador, "NO")
            If Page.Request.QueryString.Get("IDUnidadTransporte") <> "0" Then
                Me.cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                Maximo()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Actualiza decides between add and modify from the query string.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' The delete runs against the query-string ID no matter what the form shows.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

#End Region

End Class
