' Adds, edits or deletes one equipment type record, with the IDTipoEquipo query string value
' choosing it and "0" meaning a new record. Page_Load checks permissions on every request. On the
' first load it fills the dropdowns, then either loads the existing record into the controls or
' proposes the next free ID. The accept button copies the controls into a TipoEquipo_Class and
' calls Agrega or Modifica, and the delete button calls Elimina. After each database call the page
' checks the object's Err flag and shows ErrorStr instead of going on.
Imports System.Data.SqlClient


Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Public Class TipoEquipo_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'La siguiente declaración de marcador de posición es necesaria para el Diseñador de Web Forms.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the record named by the query string, not by txtID. Only when Err stays False does
    ''' it show the confirmation and return to the catalog list.
    ''' </summary>
    Private Sub Elimina()

        Dim tmpTipoEquipo As New TipoEquipo_Class

        tmpTipoEquipo.IDTipoEquipo = Request.QueryString.Get("IDTipoEquipo")
        tmpTipoEquipo.Elimina()

        If tmpTipoEquipo.Err = True Then
            Common_Class.DisplayError(Me, tmpTipoEquipo.ErrorStr, False)
            Exit Sub
        End If

        If tmpTipoEquipo.Err = True Then
            Common_Class.DisplayError(Me, tmpTipoEquipo.ErrorStr, False)
            Exit Sub
        End If

        Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)

        Response.Redirect("/LORSANIX/Catalogos/TipoEquipo.aspx")

        tmpTipoEquipo = Nothing

    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another record can be entered. SurtePaquetes goes
    ''' back to index 1, while the capacity dropdown goes back to index 0.
    ''' </summary>
    Private Sub Inicializa()

        txtID.Text = Nothing
        ddlTipoCapacidadEquipo.SelectedIndex = 0
        txtNombre.Text = Nothing
        txtMaximoTarimas.Text = Nothing
        txtMaximoPeso.Text = Nothing
        txtMaximoVolumen.Text = Nothing
        ddlSurtePaquetes.SelectedIndex = 1
        txtPaquetesPorViaje.Text = Nothing

    End Sub

    ''' <summary>
    ''' Copies the controls into the object but leaves IDTipoEquipo alone, because Actualiza sets it
    ''' from different sources for add and modify. Single quotes are stripped from the trimmed name
    ''' before it is stored.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _TipoEquipo As TipoEquipo_Class)

        _TipoEquipo.IDTipoCapacidadEquipo = ddlTipoCapacidadEquipo.SelectedValue
        _TipoEquipo.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        _TipoEquipo.MaximoTarimas = SSi(txtMaximoTarimas.Text, Nothing, txtMaximoTarimas.Text)
        _TipoEquipo.MaximoPeso = SSi(txtMaximoPeso.Text, Nothing, txtMaximoPeso.Text)
        _TipoEquipo.MaximoVolumen = SSi(txtMaximoVolumen.Text, Nothing, txtMaximoVolumen.Text)
        _TipoEquipo.SurtePaquetes = IIf(ddlSurtePaquetes.SelectedValue = Nothing, Nothing, ddlSurtePaquetes.SelectedValue)
        _TipoEquipo.PaquetesPorViaje = SSi(txtPaquetesPorViaje.Text, Nothing, txtPaquetesPorViaje.Text)

    End Sub

    ''' <summary>
    ''' A query string ID of "0" means add, using the number shown in txtID; any other value
    ''' modifies that record. After an add the page stays open, clears the form and proposes the
    ''' next ID, while a modify returns to the list.
    ''' </summary>
    Private Sub Actualiza()

        Dim TmpTipoEquipo As New TipoEquipo_Class

        AsignaPropiedades(TmpTipoEquipo)

        ' Properties are assigned before this branch, so both Agrega and Modifica receive the same
        ' field values.
        If Request.QueryString.Get("IDTipoEquipo") = "0" Then
            TmpTipoEquipo.IDTipoEquipo = txtID.Text
            TmpTipoEquipo.Agrega()
        Else
            TmpTipoEquipo.IDTipoEquipo = Request.QueryString.Get("IDTipoEquipo")
            TmpTipoEquipo.Modifica()
        End If


        If TmpTipoEquipo.Err = True Then
            Common_Class.DisplayError(Me, TmpTipoEquipo.ErrorStr, False)
            Exit Sub
        End If

        If Request.QueryString.Get("IDTipoEquipo") = "0" Then
            Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
            Inicializa()
            Maximo()
        Else
            Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
            Response.Redirect("/LORSANIX/Catalogos/TipoEquipo.aspx")
        End If

        TmpTipoEquipo = Nothing

    End Sub

    ''' <summary>
    ''' Proposes the next ID as the current maximum plus one, so a returned 7 shows 8 in txtID. On
    ''' error, txtID keeps its previous text.
    ''' </summary>
    Private Sub Maximo()
        Dim TmpTipoEquipo As New TipoEquipo_Class
        Dim MaximoReturn As Long

        MaximoReturn = TmpTipoEquipo.Maximo()

        If TmpTipoEquipo.Err = True Then
            Common_Class.DisplayError(Me, TmpTipoEquipo.ErrorStr, False)
            Exit Sub
        End If

        txtID.Text = MaximoReturn + 1

        TmpTipoEquipo = Nothing
    End Sub

    ''' <summary>
    ''' Reverses AsignaPropiedades. Dropdowns are positioned by looking up the stored value with
    ''' BuscaEnCombo, and a numeric field equal to Nothing is shown as an empty box.
    ''' </summary>
    Private Sub AsignaControles(ByVal _TipoEquipo As TipoEquipo_Class)

        txtID.Text = _TipoEquipo.IDTipoEquipo
        ddlTipoCapacidadEquipo.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoCapacidadEquipo, _TipoEquipo.IDTipoCapacidadEquipo)
        txtNombre.Text = _TipoEquipo.Nombre
        txtMaximoTarimas.Text = IIf(_TipoEquipo.MaximoTarimas = Nothing, Nothing, _TipoEquipo.MaximoTarimas)
        txtMaximoPeso.Text = IIf(_TipoEquipo.MaximoPeso = Nothing, Nothing, _TipoEquipo.MaximoPeso)
        txtMaximoVolumen.Text = IIf(_TipoEquipo.MaximoVolumen = Nothing, Nothing, _TipoEquipo.MaximoVolumen)
        ddlSurtePaquetes.SelectedIndex = Common_Class.BuscaEnCombo(ddlSurtePaquetes, _TipoEquipo.SurtePaquetes)
        txtPaquetesPorViaje.Text = IIf(_TipoEquipo.PaquetesPorViaje = Nothing, Nothing, _TipoEquipo.PaquetesPorViaje)


    End Sub

    ''' <summary>
    ''' Loads the record for edit mode and locks the ID, because the ID is the key that Modifica and
    ''' Elimina use. On error the controls keep their blank state.
    ''' </summary>
    Private Sub refreshCampos()
        Dim TmpTipoEquipo As New TipoEquipo_Class

        TmpTipoEquipo.IDTipoEquipo = Request.QueryString.Get("IDTipoEquipo")
        TmpTipoEquipo.SeleccionaProceso()
        If TmpTipoEquipo.Err = True Then
            Common_Class.DisplayError(Me, TmpTipoEquipo.ErrorStr, False)
            Exit Sub
        Else
            AsignaControles(TmpTipoEquipo)
            txtID.ReadOnly = True
        End If
        TmpTipoEquipo = Nothing

    End Sub

    ''' <summary>
    ''' Fills the capacity types from the database, and fills the yes/no list only if that load
    ''' succeeded.
    ''' </summary>
    Private Sub LlenaCombo()

        Dim TipoCapacidadEquipo_Class As New EntidadC_Class(EntidadC_Class.Entidad.TipoCapacidadEquipo)

        TipoCapacidadEquipo_Class.CargaComboDB(ddlTipoCapacidadEquipo)
        If TipoCapacidadEquipo_Class.Err = False Then
            Common_Class.LlenacomboSN(ddlSurtePaquetes, "NO")
        Else
            Common_Class.DisplayError(Me, TipoCapacidadEquipo_Class.ErrorStr, False)
            Exit Sub
        End If

        TipoCapacidadEquipo_Class = Nothing

    End Sub

    ''' <summary>
    ''' On postback the cookie is removed before validation. Failing the base check with 1, 5, 110
    ''' sends the user to the invalid-access page. Otherwise an extra argument sets button
    ''' visibility: 4 for accept when editing, 2 when adding, and 3 for delete.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim Seguridad_Class As New Seguridad_Class

        If IsPostBack Then
            Seguridad_Class.EliminaCookie(Page)
        End If


        If Seguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 110) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else

            If Request.QueryString.Get("IDTipoEquipo") <> "0" Then
                cmdAceptar.Visible = Seguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 110, 4)
            Else
                cmdAceptar.Visible = Seguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 110, 2)
            End If
            cmdBorrar.Visible = Seguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 110, 3)
        End If

        Seguridad_Class = Nothing

    End Sub


    ''' <summary>
    ''' ValidaPermisos runs before the IsPostBack test, so button postbacks are checked too. The
    ''' controls are filled only on the first load, which keeps the user's posted values from being
    ''' overwritten.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            LlenaCombo()
            ' For any ID other than "0" the page enters edit mode, relabels the button, enables
            ' delete and loads the record.
            If Request.QueryString.Get("IDTipoEquipo") <> "0" Then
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
