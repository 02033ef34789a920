' Serves a form that either adds one new TipoTransporteAnden record or shows an existing one for
' deletion, chosen by the query-string keys IDTipoTransporte, IDBodega and IDAnden. Every request
' first runs ValidaPermisos, which may redirect and which decides whether the accept and delete
' buttons appear. On the first request with all three keys other than "0", the keys are locked and
' the record is loaded into the text boxes. With all three keys "0", the user types the keys and
' Actualiza adds them. Deletion takes its keys from the query string, not from the text boxes.
Imports System.Web.UI

Public Class IDTipoTransporteAnden_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAnden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDTipoTransporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoTransporte As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreTipoTransporte As System.Web.UI.WebControls.TextBox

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
    ''' Deletes the record named by the three query-string keys, never by the text boxes, so it acts
    ''' on the record the page was opened for even if a box was changed. IDBodega is read as Long
    ''' and the other two as Integer. On success the browser is sent back to the TipoTransporteAnden
    ''' list page.
    ''' </summary>
    Private Sub Elimina()
        Dim TipoTransporteAnden As New TipoTransporteAnden_Class

        TipoTransporteAnden.IDTipoTransporte = CInt(Request.QueryString.Get("IDTipoTransporte"))
        TipoTransporteAnden.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        TipoTransporteAnden.IDAnden = CInt(Request.QueryString.Get("IDAnden"))

        TipoTransporteAnden.Elimina()

        If TipoTransporteAnden.Err Then
            Common_Class.DisplayError(Me, TipoTransporteAnden.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/TipoTransporteAnden.aspx")
        End If

        TipoTransporteAnden = Nothing
    End Sub

    ''' <summary>
    ''' Clears keys and names after a successful add so the form is ready for another entry.
    ''' </summary>
    Private Sub Inicializa()
        txtIDTipoTransporte.Text = Nothing
        txtNombreTipoTransporte.Text = Nothing
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDAnden.Text = Nothing
        txtNombreAnden.Text = Nothing
    End Sub

    ''' <summary>
    ''' Adds only on the new-entry page, where all three query keys are exactly "0". Any other
    ''' combination, such as IDTipoTransporte=4&amp;IDBodega=0&amp;IDAnden=0, shows "No se agregó la
    ''' información" and writes nothing. Here the keys come from the text boxes, unlike in Elimina.
    ''' </summary>
    Private Sub Actualiza()
        Dim TipoTransporteAnden As New TipoTransporteAnden_Class

        'Agrega nuevo
        If Request.QueryString.Get("IDTipoTransporte") = "0" And _
        Request.QueryString.Get("IDBodega") = "0" And _
        Request.QueryString.Get("IDAnden") = "0" Then
            ' An empty or non-numeric text box shows an error and nothing is added.
            Try
                TipoTransporteAnden.IDTipoTransporte = CInt(Me.txtIDTipoTransporte.Text)
                TipoTransporteAnden.IDBodega = CLng(Me.txtIDBodega.Text)
                TipoTransporteAnden.IDAnden = CInt(Me.txtIDAnden.Text)
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                Common_Class.DisplayError(Me, "Las claves deben ser numéricas")
                TipoTransporteAnden = Nothing
                Exit Sub
            End Try
            ' Agrega reports failure through Err and ErrorStr rather than by throwing, so the
            ' result is checked below.
            TipoTransporteAnden.Agrega()
        Else
            Common_Class.DisplayError(Me, "No se agregó la información")
            TipoTransporteAnden = Nothing
            Exit Sub
        End If

        If TipoTransporteAnden.Err Then
            Common_Class.DisplayError(Me, TipoTransporteAnden.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
            Inicializa()
        End If

        TipoTransporteAnden = Nothing
    End Sub

    ''' <summary>
    ''' Copies a loaded record's keys and descriptive names into the text boxes. It is called only
    ''' after SeleccionaProceso has succeeded.
    ''' </summary>
    Private Sub AsignaControles(ByVal _TipoTransporteAnden As TipoTransporteAnden_Class)
        txtIDTipoTransporte.Text = CStr(_TipoTransporteAnden.IDTipoTransporte)
        txtNombreTipoTransporte.Text = _TipoTransporteAnden.NombreTipoTransporte
        txtIDBodega.Text = CStr(_TipoTransporteAnden.IDBodega)
        txtNombreBodega.Text = _TipoTransporteAnden.NombreBodega
        txtIDAnden.Text = CStr(_TipoTransporteAnden.IDAnden)
        txtNombreAnden.Text = _TipoTransporteAnden.NombreAnden
    End Sub
    ''' <summary>
    ''' Looks up the record for the three query keys and fills the form. On failure, the boxes keep
    ''' whatever they held and the error text is displayed.
    ''' </summary>
    Private Sub refreshCampos()
        Dim TipoTransporteAnden As New TipoTransporteAnden_Class

        TipoTransporteAnden.IDTipoTransporte = CInt(Request.QueryString.Get("IDTipoTransporte"))
        TipoTransporteAnden.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        TipoTransporteAnden.IDAnden = CInt(Request.QueryString.Get("IDAnden"))


        TipoTransporteAnden.SeleccionaProceso()

        If TipoTransporteAnden.Err Then
            Common_Class.DisplayError(Me, TipoTransporteAnden.ErrorStr)
        Else
            AsignaControles(TipoTransporteAnden)
        End If

        TipoTransporteAnden = Nothing
    End Sub

    ''' <summary>
    ''' Puts the form in view mode for an existing record. The keys can't be edited and the lookup
    ''' buttons are hidden. Aceptar is disabled because Actualiza only adds, and Borrar is enabled.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdAceptar.Disabled = True
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDTipoTransporte)
        cmdTipoTransporte.Visible = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDAnden)
        cmdAnden.Visible = False
    End Sub

    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        ' On a postback the cookie is removed before access is checked again.
        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If

        If Not oSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, OpcionID.IDTipoTransporteAnden_ABC) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Modify permission is checked only when all three keys differ from "0". If any one is
            ' "0", for example IDBodega=0 alone, the Alta permission decides whether Aceptar is
            ' visible. Borrar depends on Baja in both cases.
            If Not Page.Request.QueryString.Get("IDTipoTransporte") = "0" And _
                Not Page.Request.QueryString.Get("IDBodega") = "0" And _
                Not Page.Request.QueryString.Get("IDAnden") = "0" Then
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, OpcionID.IDTipoTransporteAnden_ABC, AccionID.Modificacion)
            Else
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, OpcionID.IDTipoTransporteAnden_ABC, AccionID.Alta)
            End If

            cmdBorrar.Visible = oSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, OpcionID.IDTipoTransporteAnden_ABC, AccionID.Baja)
        End If

        oSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' Runs the permission check on every request, including postbacks, before the button handlers
    ''' fire. The record is loaded only on the first request, so values posted from the text boxes
    ''' survive postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            If Not Me.Page.Request.QueryString.Get("IDTipoTransporte") = "0" And Not Me.Page.Request.QueryString.Get("IDBodega") = "0" And Not Me.Page.Request.QueryString.Get("IDAnden") = "0" Then
                Me.cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Fires after Page_Load, so ValidaPermisos has already set whether Borrar is visible.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
