' Edits one adjustment reason, with the mode chosen by the IDMotivoAjuste query value: "0" means a
' new record, and any other value opens the existing record identified together with
' IDClaseMotivoAjuste. Page_Load checks permissions on every request. On the first request it
' fills the class combo, then either loads the record and enables deletion or proposes the next id
' from Maximo. The accept button calls Actualiza to add or modify, and the delete button calls
' Elimina. After an add the form is cleared for the next entry, while a modify or delete returns
' to the list page.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Web.UI.HtmlControls


Public Class MotivoAjuste_ABC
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
    ''' The key comes from the query string, not from the form, so the deleted row is always the one
    ''' the page was opened for.
    ''' </summary>
    Private Sub Elimina()
        Dim _MotivoAjuste As New MotivoAjuste_Class

        _MotivoAjuste.IDMotivoAjuste = Request.QueryString.Get("IDMotivoAjuste")
        _MotivoAjuste.IDClaseMotivoAjuste = Request.QueryString.Get("IDClaseMotivoAjuste")
        _MotivoAjuste.Elimina()

        If _MotivoAjuste.Err Then
            DisplayError(Me, _MotivoAjuste.ErrorStr, False)
        Else
            DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/MotivoAjuste.aspx")
        End If

        _MotivoAjuste = Nothing
    End Sub

    Private Sub Actualiza()
        Dim _MotivoAjuste As New MotivoAjuste_Class

        ' The class comes from the combo for both add and modify, and the trimmed name is passed
        ' with a single quote to BuscaEliminaCadena before it is stored.
        _MotivoAjuste.IDClaseMotivoAjuste = ddlClase.SelectedValue()
        _MotivoAjuste.Nombre = BuscaEliminaCadena("'", Me.txtNombre.Text.Trim)


        ' When adding, the id comes from txtID, which Maximo pre-fills but the user can change.
        ' When modifying, the query-string id is used and txtID is ignored.
        If Request.QueryString.Get("IDMotivoAjuste") = "0" Then
            ' Agregar
            _MotivoAjuste.IDMotivoAjuste = Me.txtID.Text
            _MotivoAjuste.Agrega()
        Else
            ' Modificar
            _MotivoAjuste.IDMotivoAjuste = Request.QueryString.Get("IDMotivoAjuste")
            _MotivoAjuste.Modifica()
        End If

        If _MotivoAjuste.Err Then
            DisplayError(Me, _MotivoAjuste.ErrorStr, False)
        Else
            ' A successful add resets the fields and asks for a fresh id, so several records can
            ' be entered without leaving the page.
            If Request.QueryString.Get("IDMotivoAjuste") = "0" Then
                ' Agregar
                DisplayMsg(Me, "Agrega", "Información agregada", False)
                Me.txtID.Text = Nothing
                Me.ddlClase.SelectedIndex = 0
                Me.txtNombre.Text = Nothing

                ' Obtiene siguiente Folio para captura
                Maximo()
            Else
                ' Modificar
                DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/MotivoAjuste.aspx")
            End If

        End If

        _MotivoAjuste = Nothing
    End Sub

    ''' <summary>
    ''' Proposes the next id as the current maximum plus one; for example, a maximum of 12 puts 13
    ''' in txtID. On error the text box is left unchanged.
    ''' </summary>
    Private Sub Maximo()
        Dim _MotivoAjuste As New MotivoAjuste_Class, _Maximo As Long

        _Maximo = _MotivoAjuste.Maximo()

        If _MotivoAjuste.Err Then
            DisplayError(Me, _MotivoAjuste.ErrorStr, False)
        Else
            Me.txtID.Text = _Maximo + 1
        End If

        _MotivoAjuste = Nothing
    End Sub

    ''' <summary>
    ''' Loads the record named by both query-string keys into the form. This depends on LlenaCombo
    ''' having run first, so BuscaEnCombo can find the class among the combo items.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _MotivoAjuste As New MotivoAjuste_Class

        _MotivoAjuste.IDMotivoAjuste = Request.QueryString.Get("IDMotivoAjuste")
        _MotivoAjuste.IDClaseMotivoAjuste = Request.QueryString.Get("IDClaseMotivoAjuste")
        _MotivoAjuste.SeleccionaProceso()

        If _MotivoAjuste.Err Then
            DisplayError(Me, _MotivoAjuste.ErrorStr, False)
        Else
            Me.txtID.Text = _MotivoAjuste.IDMotivoAjuste

            Me.ddlClase.SelectedIndex = BuscaEnCombo(ddlClase, _MotivoAjuste.IDClaseMotivoAjuste)

            Me.txtNombre.Text = _MotivoAjuste.Nombre


            'Habilita/Deshabilita Controles de captura  
            NoEditable(txtID)
        End If

        _MotivoAjuste = Nothing
    End Sub


    ''' <summary>
    ''' Fills ddlClase from the ClaseMotivoAjuste entity. An error is shown, but the page continues
    ''' with whatever the combo holds.
    ''' </summary>
    Private Sub LlenaCombo()

        Dim _ClaseMotivoAjuste As New EntidadC_Class(EntidadC_Class.Entidad.ClaseMotivoAjuste)

        _ClaseMotivoAjuste.CargaComboDB(Me.ddlClase)
        If _ClaseMotivoAjuste.Err Then
            DisplayError(Me, _ClaseMotivoAjuste.ErrorStr, False)
        End If


        _ClaseMotivoAjuste = Nothing
    End Sub

    ''' <summary>
    ''' The accept button needs the add or modify right depending on the mode, and the delete button
    ''' needs its own right. All three checks run on every request, before Page_Load does anything
    ''' else.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If
        ' Valida si el usuario puede ver esta página
        If Not Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 48) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Request.QueryString.Get("IDMotivoAjuste") <> "0" Then
                ' Valida si el usuario puede modificar
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 48, 4)
            Else
                ' Valida si el usuario puede dar de alta
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 48, 2)
            End If
            ' Valida si el usuario puede eliminar
            cmdBorrar.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 48, 3)
        End If
        Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()

        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            LlenaCombo()

            ' The button caption and delete enabling are set only when editing. Adding skips
            ' refreshCampos and only proposes an id.
            If Request.QueryString.Get("IDMotivoAjuste") <> "0" Then
                ' Modificar
                Me.cmdAceptar.Value = "Modificar"
                cmdBorrar.Disabled = False
                refreshCampos()
            Else
                ' Agregar
                Me.Maximo()
            End If

        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Call Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Call Elimina()
    End Sub

End Class
