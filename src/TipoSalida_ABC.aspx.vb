' Adds, edits or deletes one record through TipoSalida_Class, picking the mode from the
' IDTipoSalida query-string value, where "0" means a new record. Page_Load checks permissions on
' every request. On the first load it fills the combo, then either loads the existing record with
' refreshCampos or proposes the next ID with Maximo. The two buttons call Actualiza or Elimina.
' Each routine creates its own TipoSalida_Class, checks Err after the call and shows either
' ErrorStr or a success message, so only the form controls and the query string carry state
' between steps.
Imports System.Web.UI.WebControls

Public Class TipoSalida_ABC
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the record keyed by the query-string ID, not by whatever txtID shows; on success it
    ''' returns to the list page.
    ''' </summary>
    Private Sub Elimina()

        Dim oTipoSalida As New TipoSalida_Class

        oTipoSalida.IDTipoSalida = Request.QueryString.Get("IDTipoSalida")

        oTipoSalida.Elimina()

        If oTipoSalida.Err Then
            Common_Class.DisplayError(Me, oTipoSalida.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/TipoSalida.aspx")
        End If

        oTipoSalida = Nothing

    End Sub


    ''' <summary>
    ''' The query string decides insert or update: an insert takes its key from txtID, which Maximo
    ''' prefilled and the user may change, while an update takes it from the query string, so edits
    ''' to txtID are ignored.
    ''' </summary>
    Private Sub Actualiza()

        Dim oTipoSalida As New TipoSalida_Class


        oTipoSalida.Nombre = General_Module.BuscaEliminaCadena("'", txtNombre.Text.Trim)
        oTipoSalida.Fraccionar = Trim(ddlFraccionar.SelectedValue)

        If Request.QueryString.Get("IDTipoSalida") = "0" Then
            oTipoSalida.IDTipoSalida = txtID.Text
            oTipoSalida.Agrega()
        Else
            oTipoSalida.IDTipoSalida = Request.QueryString.Get("IDTipoSalida")
            oTipoSalida.Modifica()
        End If


        If oTipoSalida.Err Then
            Common_Class.DisplayError(Me, oTipoSalida.ErrorStr, False)
        Else
            ' After a successful insert the form stays open for another entry: the fields are
            ' cleared and Maximo proposes a new key.
            If Request.QueryString.Get("IDTipoSalida") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                txtID.Text = Nothing
                txtNombre.Text = Nothing
                ddlFraccionar.SelectedIndex = 1
                Maximo()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/TipoSalida.aspx")
            End If
        End If


        oTipoSalida = Nothing

    End Sub


    ''' <summary>
    ''' Proposes the next key as the current maximum plus one, so a Maximo result of 7 puts 8 in
    ''' txtID; on error the box is left unchanged.
    ''' </summary>
    Private Sub Maximo()


        Dim oTipoSalida As New TipoSalida_Class
        Dim iId As Long

        iId = oTipoSalida.Maximo

        If oTipoSalida.Err Then
            Common_Class.DisplayError(Me, oTipoSalida.ErrorStr, False)
        Else
            txtID.Text = iId + 1
        End If

        oTipoSalida = Nothing

    End Sub

    ''' <summary>
    ''' Loads the record into the form, selects the combo entry found by BuscaEnCombo and locks the
    ''' key box so an edit cannot change it.
    ''' </summary>
    Private Sub refreshCampos()


        Dim oTipoSalida As New TipoSalida_Class

        oTipoSalida.IDTipoSalida = Request.QueryString.Get("IDTipoSalida")

        oTipoSalida.SeleccionaProceso()

        If oTipoSalida.Err Then
            Common_Class.DisplayError(Me, oTipoSalida.ErrorStr, False)
        Else
            txtID.Text = oTipoSalida.IDTipoSalida
            txtNombre.Text = oTipoSalida.Nombre
            ddlFraccionar.SelectedIndex = Common_Class.BuscaEnCombo(ddlFraccionar, oTipoSalida.Fraccionar)

            txtID.ReadOnly = True
        End If

        oTipoSalida = Nothing

    End Sub


    ''' <summary>
    ''' On postbacks EliminaCookie runs before the check. A failed base check redirects, which by
    ''' default ends the response, so Page_Load does no more work. Otherwise each button is shown
    ''' only if a further Valida call with an extra argument passes, and the accept button's
    ''' argument differs between new and existing records.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim oValidacion As New Seguridad_Class

        If Page.IsPostBack Then
            oValidacion.EliminaCookie(Me.Page)
        End If

        If Not oValidacion.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 124) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Request.QueryString.Get("IDTipoSalida") = "0" Then
                cmdAceptar.Visible = oValidacion.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 124, 2)
            Else
                cmdAceptar.Visible = oValidacion.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 124, 4)
            End If
            cmdBorrar.Visible = oValidacion.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 124, 3)
        End If

        oValidacion = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Common_Class.LlenacomboSN(ddlFraccionar, "NO")
            ' A missing query-string value is Nothing, which VB compares as an empty string, so it
            ' takes this edit branch rather than the new-record branch.
            If Request.QueryString.Get("IDTipoSalida") <> "0" Then
                cmdAceptar.Value = "Modificar"
                Common_Class.NoEditable(txtID)
                cmdBorrar.Disabled = False
                refreshCampos()
            Else
                Maximo()
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
