' Serves one add, edit and delete form for the three catalog tables EstadoCalidad, CentroCosto and
' Filial, each holding an ID and a name. The query string's Entidad picks the table, and
' Identificador picks the record, with "0" meaning a new one. Page_Load checks permissions first.
' On the first request it then stores the table name, sets the captions and, for an existing
' record, locks the ID and loads its values. On postback the buttons call Actualiza or Elimina,
' which build the catalog object through Clase, drive it by late binding, and then show the error
' or redirect back to the list.
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Public Class EntidadABCStr_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    Protected WithEvents txtID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblNombreCampo As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set once on the first request from the Entidad query value; because a label keeps its text
    ''' across postbacks, later handlers read the table name from here.
    ''' </summary>
    Protected WithEvents lblNombreTabla As System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo As System.Web.UI.WebControls.Label
    Protected WithEvents txtNombreTabla As System.Web.UI.WebControls.TextBox

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Only the three names shown map to a catalog object, and any other yields Nothing. The result
    ''' is untyped, so callers reach ID, Nombre, Err and ErrorStr by late binding.
    ''' </summary>
    Private Function Clase()
        Select Case lblNombreTabla.Text
            Case "EstadoCalidad"
                Return New EntidadABCStr_Class(EntidadABCStr_Class.Entidad.EstadoCalidad)
            Case "CentroCosto"
                Return New EntidadABCStr_Class(EntidadABCStr_Class.Entidad.CentroCosto)
            Case "Filial"
                Return New EntidadABCStr_Class(EntidadABCStr_Class.Entidad.Filial)
        End Select
        Return Nothing
    End Function
    Private Sub Elimina()
        Dim lcProceso As Object
        lcProceso = Clase()
        ' The key comes from the query string, so the delete acts on the record the page was
        ' opened for, not on what the ID box holds.
        lcProceso.ID = Page.Request.QueryString.Get("Identificador")
        lcProceso.Elimina()
        If lcProceso.Err Then
            Common_Class.DisplayError(Me, lcProceso.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/EntidadABCStr.aspx?Entidad=" + lblNombreTabla.Text)
        End If

        'Libera memoria
        lcProceso = Nothing
    End Sub
    Private Sub Inicializa()
        txtID.Text = Nothing
        txtNombre.Text = Nothing
    End Sub
    Private Sub Actualiza()
        Dim lcProceso As Object
        lcProceso = Clase()
        ' The trimmed name is passed to BuscaEliminaCadena with an apostrophe before being stored.
        lcProceso.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        'Aqui verificamos si el Identificador  que viene por QueryString es o no CERO, si es CERO entonces
        'se deberá agregar el proceso, en caso contrario se deberá modificar 
        If Page.Request.QueryString.Get("Identificador") = "0" Then
            ' For a new record the user types the key; for an existing one the box is read-only,
            ' so the query string value is used instead.
            lcProceso.ID = txtID.Text
            lcProceso.Agrega()
        Else
            lcProceso.ID = Page.Request.QueryString.Get("Identificador")
            lcProceso.Modifica()
        End If

        If lcProceso.Err Then
            Common_Class.DisplayError(Me, lcProceso.ErrorStr, False)
        Else
            ' After an add the form is cleared so another record can be entered on the same page;
            ' after a change the user returns to the list for the same table.
            If Page.Request.QueryString.Get("Identificador") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/EntidadABCStr.aspx?Entidad=" + lblNombreTabla.Text)
            End If
        End If

        'Libera memoria
        lcProceso = Nothing
    End Sub
    Private Sub refreshCampos()
        Dim lcProceso As Object

        lcProceso = Clase()
        lcProceso.ID = Page.Request.QueryString.Get("Identificador")
        lcProceso.SeleccionaProceso()
        If lcProceso.Err Then
            Common_Class.DisplayError(Me, lcProceso.ErrorStr, False)
        Else
            ' On failure the boxes are left as they were, which is empty on a first request.
            txtID.Text = lcProceso.ID
            txtNombre.Text = lcProceso.Nombre
        End If

        lcProceso = Nothing
    End Sub
    Private Sub ObtieneTitulo()
        Select Case lblNombreTabla.Text
            Case "EstadoCalidad"
                lblTitulo.Text = "Estado Calidad"
            Case "CentroCosto"
                lblTitulo.Text = "Centro Costo"
            Case "Filial"
                lblTitulo.Text = "Filial"
        End Select
    End Sub
    Private Sub ObtieneCampo()
        Select Case lblNombreTabla.Text
            Case "EstadoCalidad"
                lblNombreCampo.Text = "IDEstadoCalidad"
            Case "CentroCosto"
                lblNombreCampo.Text = "IDCentroCosto"
            Case "Filial"
                lblNombreCampo.Text = "IDFilial"
        End Select
    End Sub
    Private Sub IniciaCamposGrid()
        ObtieneCampo()
        ObtieneTitulo()
    End Sub
    ''' <summary>
    ''' Called only for an existing record: it enables the delete button and locks the ID box so the
    ''' key cannot be edited.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtID)
    End Sub
    Private Sub ValidaPermisos()
        Dim lcProceso As Seguridad_Class
        Dim liNIS As Integer
        Dim liEntity As Integer

        lcProceso = New Seguridad_Class

        If Page.IsPostBack Then
            lcProceso.EliminaCookie(Page)
        End If

        ' All three tables share the values 5 and 101; an unrecognised Entidad leaves both at
        ' zero.
        Select Case Page.Request.QueryString.Get("Entidad")
            Case "EstadoCalidad"
                liNIS = 5
                liEntity = 101
            Case "CentroCosto"
                liNIS = 5
                liEntity = 101
            Case "Filial"
                liNIS = 5
                liEntity = 101
        End Select

        ' The five-argument check decides whether the page may be used at all, and failing it
        ' sends the user to the invalid-access page. The six-argument calls then set each button's
        ' visibility, passing 4 when editing an existing record, 2 when adding and 3 for delete.
        If lcProceso.Valida(User.Identity.Name, Session("Rol"), 1, liNIS, liEntity) Then
            If Page.Request.QueryString.Get("Identificador") <> "0" Then
                cmdAceptar.Visible = lcProceso.Valida(User.Identity.Name, Session("Rol"), 1, liNIS, liEntity, 4)
            Else
                cmdAceptar.Visible = lcProceso.Valida(User.Identity.Name, Session("Rol"), 1, liNIS, liEntity, 2)
            End If

            cmdBorrar.Visible = lcProceso.Valida(User.Identity.Name, Session("Rol"), 1, liNIS, liEntity, 3)
        Else
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        lcProceso = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This runs on every request, postbacks included, so button visibility is recomputed
        ' before any click handler fires.
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' The table name goes from the query string through txtNombreTabla into
            ' lblNombreTabla, which IniciaCamposGrid and Clase then read.
            txtNombreTabla.Text = Page.Request.QueryString.Get("Entidad")
            lblNombreTabla.Text = txtNombreTabla.Text
            IniciaCamposGrid()
            'Verificamos si se trata de un alta de proceso o de un proceso que existe para poder hacer la modificación, en caso
            'de ser alta de proceso el botón footerButton deberá tener la leyenda de "Agregar" si es modificación de proceso , el botón de footerButton
            'deberá tener la leyenda de "Modificar" 
            If Page.Request.QueryString.Get("Identificador") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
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
