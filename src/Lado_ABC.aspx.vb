''' <summary>
''' Serves a page that adds, shows, or deletes one Lado record, keyed by IDBodega, IDNave, IDArea,
''' IDSector, IDPasillo and IDLado. The query string sets the mode: when all six keys equal "0" the
''' page adds a record, and any other values make it show an existing one. Every request first
''' passes ValidaPermisos, and the first load in edit mode locks the key fields and fills them
''' through Lado_Class.SeleccionaProceso. The two buttons post back to Actualiza or Elimina. Each of
''' these builds a fresh Lado_Class, calls one operation, then checks Err, and reports through
''' Common_Class or redirects to the Lado listing.
''' </summary>
Public Class Lado_ABC
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The key is read from the query string, not from the text boxes, so the record deleted is the
    ''' one the page was opened for, even though edit mode locks those boxes.
    ''' </summary>
    Private Sub Elimina()
        '*******************************************************
        'Objetivo:      Eliminará al Lado con su Pasillos y
        '               estanterias asociadas
        'Fecha:         04 de Febrero del 2014
        '*******************************************************
        Dim objLado As New Lado_Class
        ' CLng throws on a value that is not numeric, so a malformed query string stops the
        ' request here before anything reaches Lado_Class.
        objLado.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        objLado.IDNave = CLng(Page.Request.QueryString.Get("IDNave"))
        objLado.IDArea = CLng(Page.Request.QueryString.Get("IDArea"))
        objLado.IDSector = CLng(Page.Request.QueryString.Get("IDSector"))
        ' IDPasillo is the only key kept as text, so it is trimmed instead of converted to a
        ' number.
        objLado.IDPasillo = Trim(Page.Request.QueryString.Get("IDPasillo"))
        objLado.IDLado = CLng(Page.Request.QueryString.Get("IDLado"))
        objLado.Elimina()

        ' Lado_Class reports failure through its Err flag and ErrorStr text rather than by
        ' throwing, so the result has to be checked after the call.
        If objLado.Err Then
            Call Common_Class.DisplayError(Me, objLado.ErrorStr, False)
        Else
            Call Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            ' After a successful delete the user goes back to the Lado listing page.
            Response.Redirect("/LORSANIX/Catalogos/Lado.aspx")
        End If
        objLado = Nothing
    End Sub

    ''' <summary>
    ''' Clears the keys and the display names together, so that after a successful add the form is
    ''' empty and ready for the next record.
    ''' </summary>
    Private Sub Inicializa()
        '******************************************************
        'Objetivo:      Inicializar pantalla para ingresar registro
        'Fecha:         04 de Febrero del 2014
        '******************************************************
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDNave.Text = Nothing
        txtNombreNave.Text = Nothing
        txtIDArea.Text = Nothing
        txtNombreArea.Text = Nothing
        txtIDSector.Text = Nothing
        txtNombreSector.Text = Nothing
        txtIDPasillo.Text = Nothing
        txtNombrePasillo.Text = Nothing
        txtIDLado.Text = Nothing
    End Sub

    ''' <summary>
    ''' Only the add case copies values into Lado_Class and calls Agrega, so in that case the Err
    ''' check below reflects the result of the insert.
    ''' </summary>
    Private Sub Actualiza()
        '*****************************************************
        'Objetivo:      Ejecutar el SP para insertar el registro
        'Fecha:         04 de Febrero del 2014
        '******************************************************
        Dim objLado As New Lado_Class

        'Para Efecto de Agregar Campos
        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDNave") = "0" And Page.Request.QueryString.Get("IDArea") = "0" And Page.Request.QueryString.Get("IDSector") = "0" And Page.Request.QueryString.Get("IDPasillo") = "0" And Page.Request.QueryString.Get("IDLado") = "0" Then
            ' Keys come from the text boxes here because a new record has no keys in the query
            ' string; an empty or non-numeric box makes CLng throw.
            objLado.IDBodega = CLng(txtIDBodega.Text)
            objLado.IDNave = CLng(txtIDNave.Text)
            objLado.IDArea = CLng(txtIDArea.Text)
            objLado.IDSector = CLng(txtIDSector.Text)
            objLado.IDPasillo = Trim(txtIDPasillo.Text)
            objLado.IDLado = CLng(txtIDLado.Text)
            objLado.Agrega()
        End If

        If objLado.Err Then
            Call Common_Class.DisplayError(Me, objLado.ErrorStr, False)
        Else
            ' Repeats the add-mode test so the message matches the mode. An add keeps the user on
            ' the page with cleared fields, and the other case redirects to the listing.
            If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDNave") = "0" And Page.Request.QueryString.Get("IDArea") = "0" And Page.Request.QueryString.Get("IDSector") = "0" And Page.Request.QueryString.Get("IDPasillo") = "0" And Page.Request.QueryString.Get("IDLado") = "0" Then
                Call Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Call Inicializa()
            Else
                Call Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/Lado.aspx")
            End If
        End If

        objLado = Nothing
    End Sub

    ''' <summary>
    ''' Builds the parent part of the key from the text boxes, so the Bodega through Pasillo boxes
    ''' must already hold valid values before this runs.
    ''' </summary>
    Private Sub Maximo()
        '******************************************************
        'Objetivo:      Seleccionar el maximo+1
        'Fecha:         04 de Febrero del 2014
        '******************************************************
        Dim objLado As New Lado_Class
        objLado.IDBodega = CLng(txtIDBodega.Text)
        objLado.IDNave = CLng(txtIDNave.Text)
        objLado.IDArea = CLng(txtIDArea.Text)
        objLado.IDSector = CLng(txtIDSector.Text)
        objLado.IDPasillo = Trim(txtIDPasillo.Text)
        Dim lngMaximo As Long

        If objLado.Err Then
            Call Common_Class.DisplayError(Me, objLado.ErrorStr, False)
        Else
            txtIDLado.Text = lngMaximo + 1
        End If

        objLado = Nothing
    End Sub

    ''' <summary>
    ''' Fills the form from the record named by the query string. The same object carries the key
    ''' into SeleccionaProceso and carries the loaded values out.
    ''' </summary>
    Private Sub refreshCampos()
        '*******************************************************
        'Objetivo:      rellenará los valores del registro
        'Fecha:         04 de Febrero del 2014
        '*******************************************************
        Dim objLado As New Lado_Class
        objLado.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        objLado.IDNave = CLng(Page.Request.QueryString.Get("IDNave"))
        objLado.IDArea = CLng(Page.Request.QueryString.Get("IDArea"))
        objLado.IDSector = CLng(Page.Request.QueryString.Get("IDSector"))
        objLado.IDPasillo = Trim(Page.Request.QueryString.Get("IDPasillo"))
        objLado.IDLado = CLng(Page.Request.QueryString.Get("IDLado"))
        objLado.SeleccionaProceso()

        If objLado.Err Then
            Call Common_Class.DisplayError(Me, objLado.ErrorStr, False)
        Else
            ' Both the IDs and their names are copied back from the loaded object, and the numeric
            ' IDs are converted to text when assigned.
            txtIDBodega.Text = objLado.IDBodega
            txtNombreBodega.Text = objLado.NombreBodega
            txtIDNave.Text = objLado.IDNave
            txtNombreNave.Text = objLado.NombreNave
            txtIDArea.Text = objLado.IDArea
            txtNombreArea.Text = objLado.NombreArea
            txtIDSector.Text = objLado.IDSector
            txtNombreSector.Text = objLado.NombreSector
            txtIDPasillo.Text = objLado.IDPasillo
            txtNombrePasillo.Text = objLado.NombrePasillo
            txtIDLado.Text = objLado.IDLado
        End If

        objLado = Nothing
    End Sub

    ''' <summary>
    ''' Locks every key box and hides the lookup buttons, so the key shown stays the one from the
    ''' query string that Elimina will use.
    ''' </summary>
    Private Sub InhabilitaModifica()
        '*******************************************************
        'Objetivo:      inhabilitara los campos al actualizar datos
        'Fecha:         04 de Febrero del 2014
        '*******************************************************
        cmdAceptar.Disabled = True
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDNave)
        cmdNave.Visible = False
        Common_Class.NoEditable(txtIDArea)
        cmdArea.Visible = False
        Common_Class.NoEditable(txtIDSector)
        cmdSector.Visible = False
        Common_Class.NoEditable(txtIDPasillo)
        cmdPasillo.Visible = False
        Common_Class.NoEditable(txtIDLado)
    End Sub

    Private Sub ValidaPermisos()
        '*******************************************************
        'Objetivo:      validara que tenga permiso de ver la pagina
        'Fecha:         04 de Febrero del 2014
        '*******************************************************
        Dim objSeg As New Seguridad_Class
        ' The cookie is removed only on postbacks, before permissions are checked again.
        If Page.IsPostBack Then
            objSeg.EliminaCookie(Page)
        End If
        ' The first Valida call checks access to the page itself. The later calls add a fourth
        ' code per action, so each button can be hidden by itself.
        If Not objSeg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 93) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Add mode needs all six keys to be "0", as in Actualiza; any other keys mean edit mode.
            If Not (Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDNave") = "0" And Page.Request.QueryString.Get("IDArea") = "0" And Page.Request.QueryString.Get("IDSector") = "0" And Page.Request.QueryString.Get("IDPasillo") = "0" And Page.Request.QueryString.Get("IDLado") = "0") Then
                cmdAceptar.Visible = (objSeg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 93, 4)) 'Editar
            Else
                cmdAceptar.Visible = (objSeg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 93, 2)) 'Alta
            End If
            cmdBorrar.Visible = (objSeg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 93, 3)) 'Baja
        End If
        objSeg = Nothing
    End Sub

#Region "Componentes y Objetos"

    ''' <summary>
    ''' ValidaPermisos runs first so that a user without access is redirected before any record is
    ''' loaded.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()
        ' Edit-mode setup runs only on the first load. On postbacks the text boxes keep their
        ' posted values, and reloading them would overwrite what the user typed.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' A missing key counts as not "0" here, because the comparison treats Nothing as an
            ' empty string, so any incomplete query string opens edit mode.
            If Not (Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDNave") = "0" And Page.Request.QueryString.Get("IDArea") = "0" And Page.Request.QueryString.Get("IDSector") = "0" And Page.Request.QueryString.Get("IDPasillo") = "0" And Page.Request.QueryString.Get("IDLado") = "0") Then
                ' The accept button's caption is changed to show that it now modifies a record
                ' instead of adding one.
                cmdAceptar.Value = "Modificar"
                Call InhabilitaModifica()
                Call refreshCampos()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The accept button serves both add and modify, and Actualiza tells the two apart from the
    ''' query string.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptar.ServerClick
        Call Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBorrar.ServerClick
        Call Elimina()
    End Sub

#End Region

End Class
