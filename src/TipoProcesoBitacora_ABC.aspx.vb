' Code-behind for a single-record form that adds, edits or deletes one record, chosen by the
' IDTipoProcesoBitacora query value. A value of "0" means add mode, where Maximo pre-fills the
' next ID and the form stays open after each save for more entries. Any other value means edit
' mode: the record is loaded, the ID is locked, and saving or deleting redirects back to the list.
' Button visibility follows permission checks that run on every request.
Imports System.Web.UI

Public Class TipoProcesoBitacora_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Se debe modificar usando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()

    End Sub

#End Region

    Private Sub Elimina()

        Dim Datos As New TipoProcesoBitacora_Class

        ' Deletes by the ID in the query string, not by the form field.
        Datos.IDTipoProcesoBitacora = Me.Page.Request.QueryString.Get("IDTipoProcesoBitacora")
        Datos.Elimina()

        If Datos.Err() Then
            DisplayError(Me, Datos.ErrorStr, False)
        Else
            DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/TipoProcesoBitacora.aspx")
        End If
        Datos = Nothing
    End Sub

    Private Sub Actualiza()
        Dim Datos As New TipoProcesoBitacora_Class


        ' The trimmed name goes through BuscaEliminaCadena with an apostrophe before it is stored.
        Datos.Nombre = BuscaEliminaCadena("'", Me.txtNombre.Text.Trim)
        Datos.Activo = Trim(Me.ddlActivo.SelectedValue)

        ' In add mode the key comes from txtID, which Maximo filled; in edit mode it comes from
        ' the query string.
        If Me.Page.Request.QueryString.Get("IDTipoProcesoBitacora") = "0" Then
            Datos.IDTipoProcesoBitacora = Me.txtID.Text
            Datos.Agrega()
        Else
            Datos.IDTipoProcesoBitacora = Me.Page.Request.QueryString.Get("IDTipoProcesoBitacora")
            Datos.Modifica()
        End If

        If Datos.Err() Then
            DisplayError(Me, Datos.ErrorStr, False)
        Else
            If Me.Page.Request.QueryString.Get("IDTipoProcesoBitacora") = "0" Then
                DisplayMsg(Me, "Agrega", "Información agregada", False)

                ' After an add succeeds, the form is cleared, Activo is reset to index 1, and a
                ' new next ID is fetched so another record can be entered.
                Me.txtID.Text = Nothing
                Me.txtNombre.Text = Nothing

                Me.ddlActivo.SelectedIndex = 1
                Maximo()

            Else
                DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/TipoProcesoBitacora.aspx")

            End If

        End If

        Datos = Nothing
    End Sub

    Private Sub Maximo()
        Dim Datos As New TipoProcesoBitacora_Class

        Dim Max As Long
        Max = Datos.Maximo()
        If Datos.Err() Then
            DisplayError(Me, Datos.ErrorStr, False)
        Else
            ' Suggests the next key as the current maximum plus one; a maximum of 7 shows "8".
            Me.txtID.Text = Max + 1
        End If
        Datos = Nothing
    End Sub

    Private Sub refreshCampos()
        Dim Datos As New TipoProcesoBitacora_Class


        Datos.IDTipoProcesoBitacora = Me.Page.Request.QueryString.Get("IDTipoProcesoBitacora")
        Datos.SeleccionaProceso()

        If Datos.Err() Then
            DisplayError(Me, Datos.ErrorStr, False)
        Else
            Me.txtID.Text = Datos.IDTipoProcesoBitacora
            Me.txtNombre.Text = Datos.Nombre
            ' BuscaEnCombo turns the stored Activo value into a list index, so ddlActivo must
            ' already be filled.
            Me.ddlActivo.SelectedIndex = BuscaEnCombo(Me.ddlActivo, Datos.Activo)
            Me.txtID.ReadOnly = True
        End If


        Datos = Nothing

    End Sub

    Private Sub ValidaPermisos()
        Dim seg As New Seguridad_Class

        If Page.IsPostBack Then
            seg.EliminaCookie(Page)
        End If
        If seg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 124) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' A missing query value is Nothing, which VB treats as unequal to "0", so that case
            ' gets the edit-mode check.
            If Me.Page.Request.QueryString.Get("IDTipoProcesoBitacora") <> "0" Then
                Me.cmdAceptar.Visible = seg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 124, 4)
            Else
                Me.cmdAceptar.Visible = seg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 124, 2)
            End If

            Me.cmdBorrar.Visible = seg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 124, 3)

        End If
        seg = Nothing
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Page.IsPostBack = False Then
            Me.lblUsuario.Text = User.Identity.Name

            ' ddlActivo must be filled before refreshCampos selects a value in it or Actualiza
            ' resets its index.
            LlenacomboSN(Me.ddlActivo, "NO")

            If Me.Page.Request.QueryString.Get("IDTipoProcesoBitacora") <> "0" Then
                Me.cmdAceptar.Value = "Modificar"
                NoEditable(Me.txtID)
                Me.cmdBorrar.Disabled = False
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
