' Backs a web form that adds, edits and deletes one PeriodoCita record through PeriodoCita_Class.
' The IDPeriodoCita query-string value chooses the mode: "0" means add, and any other value edits
' that record. Every request first checks permissions, which may redirect away. The first load
' then fills the day list and either loads the record or proposes the next ID. The accept button
' saves through Actualiza and the delete button calls Elimina, and each data call is followed by a
' check of the object's Err flag, with ErrorStr shown on failure.
Option Explicit On 
Imports System
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports LORSANIX.General_Module
Imports LORSANIX.Common_Class
Imports LORSANIX.DB

Partial Public Class PeriodoCita_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

#Region "Modificacion, Altas,Bajas, validacion, reportes, etc"

    ''' <summary>
    ''' Deletes the record named by the query string. CType throws if that value is not numeric. On
    ''' success the user is sent back to the catalog list.
    ''' </summary>
    Private Sub Elimina()

        Dim objeto As PeriodoCita_Class

        objeto = New PeriodoCita_Class()

        'enviar los datos a la clase para la baja
        objeto.IDPeriodoCita = CType(Page.Request.QueryString.Get("IDPeriodoCita"), Integer)
        objeto.Elimina()

        If objeto.Err Then
            DisplayError(Me, objeto.ErrorStr, False)
        Else
            DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/PeriodoCita.aspx")
        End If

        objeto = Nothing

    End Sub

    Private Sub Actualiza()

        Dim objeto As PeriodoCita_Class

        objeto = New PeriodoCita_Class()
        objeto.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        objeto.Dia = Trim(ddlDia.SelectedValue)
        ' Hora is built as hour, minute and second joined by colons, so 9, 30 and 0 give "9:30:0".
        ' The parts are neither padded nor range-checked here.
        objeto.Hora = txtHora.Text.Trim + ":" + txtMinuto.Text.Trim + ":" + txtSegundo.Text.Trim

        If Page.Request.QueryString.Get("IDPeriodoCita") = "0" Then
            ' In add mode the ID comes from the text box, so a user can change the proposed value.
            ' A non-numeric value is rejected with a message.
            Dim idNuevo As Integer
            If Not Integer.TryParse(txtID.Text.Trim, idNuevo) Then
                DisplayError(Me, "El ID debe ser un número entero", False)
                Exit Sub
            End If
            objeto.IDPeriodoCita = idNuevo
            objeto.Agrega()
        Else
            ' In edit mode the ID comes from the query string rather than the text box, which is
            ' made non-editable on load.
            objeto.IDPeriodoCita = CType(Page.Request.QueryString.Get("IDPeriodoCita"), Integer)
            objeto.Modifica()
        End If

        ' After an add, the form is cleared and Maximo proposes the next ID, so several records
        ' can be entered in a row. An edit returns to the list instead.
        If objeto.Err Then
            DisplayError(Me, objeto.ErrorStr, False)
        Else
            If Page.Request.QueryString.Get("IDPeriodoCita") = "0" Then
                DisplayMsg(Me, "Agrega", "Información agregada", False)
                txtID.Text = Nothing
                txtNombre.Text = Nothing
                ddlDia.SelectedIndex = 0
                txtHora.Text = Nothing
                txtMinuto.Text = Nothing
                txtSegundo.Text = Nothing
                Maximo()
           Else
                DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/PeriodoCita.aspx")
            End If
        End If

        objeto = Nothing

    End Sub

    ''' <summary>
    ''' Proposes a new ID one above the current maximum, so a maximum of 12 puts "13" in txtID. On
    ''' error, txtID is left unchanged.
    ''' </summary>
    Private Sub Maximo()

        Dim objeto As PeriodoCita_Class
        Dim max As Long

        objeto = New PeriodoCita_Class()
        max = objeto.Maximo()
        If objeto.Err Then
            DisplayError(Me, objeto.ErrorStr, False)
        Else
            txtID.Text = CType(max + 1, String)
        End If

        objeto = Nothing

    End Sub
#End Region

#Region "Metodos Privados"
    ''' <summary>
    ''' Loads the record for the query-string ID into the form and makes the ID read-only. Each of
    ''' the three time boxes is filled from ObtieneSubCadena with the same Hora value and separator.
    ''' </summary>
    Private Sub refreshCampos()
        Dim objeto As PeriodoCita_Class

        objeto = New PeriodoCita_Class()

        objeto.IDPeriodoCita = CType(Page.Request.QueryString.Get("IDPeriodoCita"), Integer)
        objeto.SeleccionaProceso()
        If objeto.Err Then
            DisplayError(Me, objeto.ErrorStr, False)
        Else
            txtID.Text = CType(objeto.IDPeriodoCita, String)
            txtNombre.Text = objeto.Nombre
            ddlDia.SelectedIndex = BuscaEnCombo(ddlDia, objeto.Dia)
            txtHora.Text = ObtieneSubCadena(objeto.Hora, ":")
            txtMinuto.Text = ObtieneSubCadena(objeto.Hora, ":")
            txtSegundo.Text = ObtieneSubCadena(objeto.Hora, ":")
            txtID.ReadOnly = True
        End If

        objeto = Nothing
    End Sub
    ''' <summary>
    ''' Runs on every request. On postback, the cookie is removed before checking. Failing the base
    ''' check with 1, 5, 124 redirects to the invalid-access page. Otherwise, the accept button's
    ''' visibility uses an extra argument of 4 when editing and 2 when adding, and the delete
    ''' button's visibility uses 3.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objeto As Seguridad_Class

        objeto = New Seguridad_Class()
        If Page.IsPostBack Then
            objeto.EliminaCookie(Page)
        End If

        If Not objeto.Valida(User.Identity.Name, Session("Rol"), 1, 5, 124) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Page.Request.QueryString.Get("IDPeriodoCita") <> "0" Then
                cmdAceptar.Visible = objeto.Valida(User.Identity.Name, Session("Rol"), 1, 5, 124, 4)
            Else
                cmdAceptar.Visible = objeto.Valida(User.Identity.Name, Session("Rol"), 1, 5, 124, 2)
            End If
            cmdBorrar.Visible = objeto.Valida(User.Identity.Name, Session("Rol"), 1, 5, 124, 3)
        End If
        objeto = Nothing
    End Sub
#End Region

#Region "Page load y eventos change"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Permissions are checked before anything else, so a redirect happens before the form is
        ' filled.
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            LlenacomboDia(ddlDia)

            ' Edit mode relabels the button, locks the ID, enables delete and loads the record.
            ' Add mode only proposes an ID.
            If Page.Request.QueryString.Get("IDPeriodoCita") <> "0" Then
                cmdAceptar.Value = "Modificar"
                NoEditable(txtID)
                cmdBorrar.Disabled = False
                refreshCampos()
            Else
                Maximo()
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Both adding and modifying go through Actualiza, which picks the mode from the query string
    ''' again.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Deletion uses the query-string ID, not the text box value.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub


End Class
