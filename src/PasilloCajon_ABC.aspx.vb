' Lets a user add, edit or delete one aisle record, identified by warehouse, area and aisle ID and
' chosen through the IDBodega, IDAreaCajon and IDPasilloCajon query-string values. Page_Load
' checks permissions on every request. On the first request, when all three keys differ from "0",
' it locks the key fields and loads the record. The accept button goes to Actualiza and the delete
' button to Elimina. Each operation builds a new PasilloCajon_Class, calls one data method on it
' and checks its Err flag before showing an error or a message.
Partial Public Class PasilloCajon_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Procedimientos generales"
    'Elimina un pasillo
    Private Sub Elimina()
        Dim objPasilloCajon As New PasilloCajon_Class
        ' The keys come only from the query string, so the record deleted is the one the page was
        ' opened for, whatever the key text boxes contain.
        objPasilloCajon.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        objPasilloCajon.IDAreaCajon = CLng(Request.QueryString.Get("IDAreaCajon"))
        objPasilloCajon.IDPasilloCajon = Trim(Request.QueryString.Get("IDPasilloCajon"))

        objPasilloCajon.Elimina()
        ' Failures are reported through Err and ErrorStr rather than by an exception, so the page
        ' returns to the list only after a successful delete.
        If objPasilloCajon.Err Then
            Common_Class.DisplayError(Me, objPasilloCajon.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/PasilloCajon.aspx")
        End If

        objPasilloCajon = Nothing
    End Sub

    'Inicializa el contenido de los controles
    Private Sub Inicializa()
        ' Called after a successful add, so the emptied form is ready for the next aisle.
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDAreaCajon.Text = Nothing
        txtNombreAreaCajon.Text = Nothing
        txtIDPasilloCajon.Text = Nothing
        txtNombre.Text = Nothing
    End Sub

    Private Sub Actualiza()
        Dim objPasilloCajon As New PasilloCajon_Class

        objPasilloCajon.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)

        ' Add mode needs all three query values to be exactly "0". For example,
        ' IDBodega=0&IDAreaCajon=0&IDPasilloCajon=0 adds, while
        ' IDBodega=3&IDAreaCajon=0&IDPasilloCajon=0 takes the modify branch.
        If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDAreaCajon") = "0" And Request.QueryString.Get("IDPasilloCajon") = "0" Then          ' Se esta agregando un pasillo al area de cajones
            ' In add mode the keys come from the form fields, so they are checked as numeric
            ' before CLng converts them.
            If Not IsNumeric(txtIDBodega.Text) Or Not IsNumeric(txtIDAreaCajon.Text) Then
                Common_Class.DisplayError(Me, "Capture la bodega y el área de cajones")
                Exit Sub
            End If
            objPasilloCajon.IDBodega = CLng(txtIDBodega.Text)
            objPasilloCajon.IDAreaCajon = CLng(txtIDAreaCajon.Text)
            ' The aisle ID stays trimmed text and is not converted to a number, unlike the other
            ' two keys.
            objPasilloCajon.IDPasilloCajon = Trim(txtIDPasilloCajon.Text)

            objPasilloCajon.Agrega()
        Else                                   ' se esta modificando el pasillo
            ' Modify keys come from the query string, so any text left in the key boxes has no
            ' effect on which record is changed.
            objPasilloCajon.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
            objPasilloCajon.IDAreaCajon = CLng(Request.QueryString.Get("IDAreaCajon"))
            objPasilloCajon.IDPasilloCajon = Trim(Request.QueryString.Get("IDPasilloCajon"))

            objPasilloCajon.Modifica()
        End If
        If objPasilloCajon.Err Then
            Common_Class.DisplayError(Me, objPasilloCajon.ErrorStr)
        Else
            ' The add-mode test is repeated to choose the outcome: an add stays on the page with
            ' cleared fields, and an edit returns to the list.
            If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDAreaCajon") = "0" And Request.QueryString.Get("IDPasilloCajon") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/PasilloCajon.aspx")
            End If
        End If
        objPasilloCajon = Nothing
    End Sub

    Private Sub Maximo()
        Dim objPasilloCajon As New PasilloCajon_Class
        objPasilloCajon.IDBodega = CLng(txtIDBodega.Text)
        objPasilloCajon.IDAreaCajon = CLng(txtIDAreaCajon.Text)
        Dim Consecutivo As Long
        If objPasilloCajon.Err Then
            Common_Class.DisplayError(Me, objPasilloCajon.ErrorStr)
        Else
            txtIDPasilloCajon.Text = CStr(Consecutivo + 1)
        End If
        objPasilloCajon = Nothing
    End Sub


    'Muestra los valores del registro a modificar

    Private Sub refreshCampos()
        Dim objPasilloCajon As New PasilloCajon_Class

        ' CLng throws on non-numeric text, so a malformed query string raises an exception here
        ' instead of reaching the Err check.
        objPasilloCajon.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        objPasilloCajon.IDAreaCajon = CLng(Request.QueryString.Get("IDAreaCajon"))
        objPasilloCajon.IDPasilloCajon = Trim(Request.QueryString.Get("IDPasilloCajon"))

        objPasilloCajon.SeleccionaProceso()
        If objPasilloCajon.Err Then
            Common_Class.DisplayError(Me, objPasilloCajon.ErrorStr)
        Else
            ' SeleccionaProceso also fills the warehouse and area names, which are shown beside
            ' their IDs.
            txtIDBodega.Text = CStr(objPasilloCajon.IDBodega)
            txtNombreBodega.Text = objPasilloCajon.NombreBodega
            txtIDAreaCajon.Text = CStr(objPasilloCajon.IDAreaCajon)
            txtNombreAreaCajon.Text = objPasilloCajon.NombreAreaCajon
            txtIDPasilloCajon.Text = objPasilloCajon.IDPasilloCajon
            txtNombre.Text = objPasilloCajon.Nombre
        End If
        objPasilloCajon = Nothing
    End Sub

    'Inhabilita los campos que no se permitira modificar
    Private Sub InhabilitaModifica()
        ' Runs only from the edit branch of Page_Load, so delete is enabled and the key fields are
        ' locked only when an existing record is shown.
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDAreaCajon)
        cmdAreaCajon.Visible = False
        Common_Class.NoEditable(txtIDPasilloCajon)
    End Sub

    Private Sub ValidaPermisos()
        Dim objSeg As New Seguridad_Class
        If Page.IsPostBack Then
            objSeg.EliminaCookie(Page)
        End If
        ' The call without an action decides whether the page may be used at all; the later calls
        ' only show or hide individual buttons.
        If Not objSeg.Valida(User.Identity.Name, CInt(Session("Rol")), LORSANIX.CategoriaAcceso.catalogos, LORSANIX.Aplicacion.LORSANIX, LORSANIX.Pagina.Pasillo_Cajon_ABC) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Any values other than all three equal to "0" mean edit mode here, so editing checks
            ' write permission and adding checks add permission.
            If Not (Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDAreaCajon") = "0" And Request.QueryString.Get("IDPasilloCajon") = "0") Then
                cmdAceptar.Visible = objSeg.Valida(User.Identity.Name, CInt(Session("Rol")), LORSANIX.CategoriaAcceso.catalogos, LORSANIX.Aplicacion.LORSANIX, LORSANIX.Pagina.Pasillo_Cajon_ABC, Accion.Escritura)
            Else
                cmdAceptar.Visible = objSeg.Valida(User.Identity.Name, CInt(Session("Rol")), LORSANIX.CategoriaAcceso.catalogos, LORSANIX.Aplicacion.LORSANIX, LORSANIX.Pagina.Pasillo_Cajon_ABC, Accion.agregar)
            End If
            ' Delete visibility depends only on the delete permission, in both add and edit mode.
            cmdBorrar.Visible = objSeg.Valida(User.Identity.Name, CInt(Session("Rol")), LORSANIX.CategoriaAcceso.catalogos, LORSANIX.Aplicacion.LORSANIX, LORSANIX.Pagina.Pasillo_Cajon_ABC, Accion.Eliminar)
        End If
        objSeg = Nothing
    End Sub
#End Region

#Region "Procedimientos de eventos"

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every request, including postbacks, and Load comes before button click events,
        ' so the buttons are shown or hidden before any click handler runs.
        ValidaPermisos()

        'Checa si es primera vez que carga la pagina
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            ' verifica si es agregar o modificar
            If Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDAreaCajon") <> "0" And Request.QueryString.Get("IDPasilloCajon") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' Actualiza itself chooses add or modify from the query string.
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

#End Region

End Class
