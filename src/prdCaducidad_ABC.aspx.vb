' Adds, edits or deletes one record chosen by the query string value IDCaducidad, where "0" means
' a new record. Page_Load checks permissions on every request. On the first load it either fills
' the fields from SeleccionaProceso or proposes the next id from Maximo. The accept button runs
' Actualiza (Agrega or Modifica) and the delete button runs Elimina. Each of these builds a new
' Caducidad_Class and checks Err/ErrorStr after the call. On success the page returns to the list,
' except after an insert, which clears the form and proposes the next id.
Imports System.Data.SqlClient
Public Class Caducidad_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    Private Sub Elimina()
        Dim Campos As New Caducidad_Class

        ' The id to delete comes from the query string, not from txtID.
        Campos.IDCaducidad = Me.Page.Request.QueryString.Get("IDCaducidad")
        Campos.Elimina()

        If Campos.Err Then
            Call DisplayError(Me, Campos.ErrorStr)
        Else
            ' The redirect to the list happens only on success; after an error the user stays on
            ' the form.
            Call DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/Caducidad.aspx")
        End If
        Campos = Nothing
    End Sub

    Private Sub Actualiza()
        Dim Campos As New Caducidad_Class

        ' Both day counts are passed as the raw text of the boxes.
        Campos.DiasReanalisis = txtDiasReanalisis.Text
        Campos.DiasCaducidad = txtDiasCaducidad.Text

        ' A new record takes its id from txtID, while an existing record takes its id from the
        ' query string.
        If Me.Page.Request.QueryString.Get("IDCaducidad") = "0" Then
            Campos.IDCaducidad = txtID.Text
            Campos.Agrega()
        Else
            Campos.IDCaducidad = Me.Page.Request.QueryString.Get("IDCaducidad")
            Campos.Modifica()
        End If

        If Campos.Err Then
            Call DisplayError(Me, Campos.ErrorStr)
        Else
            If Me.Page.Request.QueryString.Get("IDCaducidad") = "0" Then
                Call DisplayMsg(Me, "Agrega", "Información agregada")
                txtID.Text = Nothing
                txtDiasReanalisis.Text = Nothing
                txtDiasCaducidad.Text = Nothing
                ' After an insert the form stays open, cleared, with a new proposed id so that
                ' records can be added one after another.
                Maximo()
            Else
                Call DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/Caducidad.aspx")
            End If
        End If

        Campos = Nothing
    End Sub

    Private Sub Maximo()
        Dim Campos As New Caducidad_Class
        Dim IDMaximo As Long
        IDMaximo = Campos.Maximo()
        If Campos.Err Then
            Call DisplayError(Me, Campos.ErrorStr)
        Else
            ' The proposed id is the stored maximum plus one; for example, a maximum of 41 gives
            ' 42. Agrega later reads it from txtID.
            txtID.Text = IDMaximo + 1
        End If
        Campos = Nothing
    End Sub

    Private Sub refreshCampos()
        Dim Campos As New Caducidad_Class
        Campos.IDCaducidad = Me.Page.Request.QueryString.Get("IDCaducidad")
        Campos.SeleccionaProceso()
        If Campos.Err Then
            Call DisplayError(Me, Campos.ErrorStr)
        Else
            txtID.Text = Campos.IDCaducidad
            txtDiasReanalisis.Text = Campos.DiasReanalisis
            txtDiasCaducidad.Text = Campos.DiasCaducidad
            ' The id of an existing record cannot be edited.
            txtID.ReadOnly = True
        End If
        Campos = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class
        ' Validar si ya tiene cookiews generados
        If Me.Page.IsPostBack = True Then
            ' Ya tiene cookies generados
            Seguridad.EliminaCookie(Me.Page)
        End If

        ' Validar si el usuario tiene acceso a esta opcion
        If Seguridad.Valida(User.Identity.Name, Session("Rol"), TipoSistema.TMS, TipoMenu.CATMUNICIPIOS, 78) = False Then
            ' No tiene acceso
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' For an existing record the accept button needs the Modificar permission, for a new
            ' record it needs Guardar, and the delete button needs Borrar.
            If Me.Page.Request.QueryString.Get("IDCaducidad") <> "0" Then
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), TipoSistema.TMS, TipoMenu.CATMUNICIPIOS, 78, Acciones.Modificar)
            Else
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), TipoSistema.TMS, TipoMenu.CATMUNICIPIOS, 78, Acciones.Guardar)
            End If
            cmdBorrar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), TipoSistema.TMS, TipoMenu.CATMUNICIPIOS, 78, Acciones.Borrar)
        End If
        Seguridad = Nothing
    End Sub

    Private Sub Page_Load( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles MyBase.Load
        ValidaPermisos()
        If Not (Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            ' A missing IDCaducidad gives Nothing, which VB compares as "", so it also counts as
            ' an existing record. Such a record gets the Modificar label and an enabled delete
            ' button.
            If Me.Page.Request.QueryString.Get("IDCaducidad") <> "0" Then
                cmdAceptar.Value = "Modificar"
                cmdBorrar.Disabled = False
                refreshCampos()
            Else
                Maximo()
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles cmdAceptar.ServerClick
        Call Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles cmdBorrar.ServerClick
        Call Elimina()
    End Sub

End Class
