' Web Forms page that adds, edits or deletes one BodegaCompaniaCajon_Class record keyed by six
' query-string values: IDBodega, IDCompania, IDAreaCajon, IDPasilloCajon, IDLadoCajon and IDCajon.
' Page_Load runs ValidaPermisos on every request. On the first request it picks a mode: edit when
' all six keys differ from "0", which loads the record and locks key fields, otherwise add, which
' seeds the company from Session. cmdAceptar posts back into Actualiza, which reads the same query
' string again to choose Agrega or Modifica. cmdBorrar posts back into Elimina. Each data call
' reports failure through the object's Err/ErrorStr pair, shown with Common_Class.DisplayError.
Imports System.Web
Imports System.Web.HttpServerUtility
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Public Class BodegaCompaniaCajon_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Funciones --------------------------------------------------------------------------------------------------------"



#End Region

#Region "Eventos ----------------------------------------------------------------------------------------------------------"

    ''' <summary>
    ''' Deletes the record named by the query string, not by the text boxes. On success it sends the
    ''' browser back to the catalogue list.
    ''' </summary>
    Private Sub Elimina()
        Dim iCajon As New BodegaCompaniaCajon_Class

        With iCajon
            .IDBodega = Request.QueryString.Get("IDBodega")
            .IDCompania = Request.QueryString.Get("IDCompania")
            .IDAreaCajon = Request.QueryString.Get("IDAreaCajon")
            ' IDPasilloCajon is trimmed on every path (query string and text box), so the same
            ' aisle key is used for loading, adding, modifying and deleting.
            .IDPasilloCajon = Trim(Request.QueryString.Get("IDPasilloCajon"))
            .IDLadoCajon = Request.QueryString.Get("IDLadoCajon")
            .IDCajon = Request.QueryString.Get("IDCajon")

            .Elimina()

            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
                Response.Redirect("/LORSANIX/Catalogos/BodegaCompaniaCajon.aspx")
            End If
        End With

        iCajon = Nothing
    End Sub

    ''' <summary>
    ''' Clears the entry fields after a successful add so another record can be typed. txtIDCompania
    ''' and txtNombreCompania are left alone, so the company seeded from Session stays in place.
    ''' </summary>
    Private Sub Inicializa()

        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDAreaCajon.Text = Nothing
        txtIDPasilloCajon.Text = Nothing
        txtIDLadoCajon.Text = Nothing
        txtIDCajon.Text = Nothing
        txtPrioridad.Text = Nothing

    End Sub

    ''' <summary>
    ''' Prioridad always comes from the text box. With all six keys equal to "0" the keys also come
    ''' from the text boxes and Agrega inserts. Any other combination takes keys from the query
    ''' string and calls Modifica. For example, IDBodega=3 with the rest "0" modifies rather than
    ''' adds, so edited key boxes cannot change which record is updated.
    ''' </summary>
    Private Sub Actualiza()
        Dim iCajon As New BodegaCompaniaCajon_Class

        With iCajon
            .Prioridad = txtPrioridad.Text

            If Request.QueryString.Get("IDBodega") = "0" And _
               Request.QueryString.Get("IDCompania") = "0" And _
               Request.QueryString.Get("IDAreaCajon") = "0" And _
               Request.QueryString.Get("IDPasilloCajon") = "0" And _
               Request.QueryString.Get("IDLadoCajon") = "0" And _
               Request.QueryString.Get("IDCajon") = "0" Then

                .IDBodega = txtIDBodega.Text
                .IDCompania = txtIDCompania.Text
                .IDAreaCajon = txtIDAreaCajon.Text
                .IDPasilloCajon = Trim(txtIDPasilloCajon.Text)
                .IDLadoCajon = txtIDLadoCajon.Text
                .IDCajon = txtIDCajon.Text
                .Agrega()
            Else

                .IDBodega = Request.QueryString.Get("IDBodega")
                .IDCompania = Request.QueryString.Get("IDCompania")
                .IDAreaCajon = Request.QueryString.Get("IDAreaCajon")
                .IDPasilloCajon = Trim(Request.QueryString.Get("IDPasilloCajon"))
                .IDLadoCajon = Request.QueryString.Get("IDLadoCajon")
                .IDCajon = Request.QueryString.Get("IDCajon")
                .Modifica()
            End If

            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                ' The same all-"0" test decides the follow-up. After an add the page stays open
                ' with cleared fields. After a modify the browser returns to the list.
                If Request.QueryString.Get("IDBodega") = "0" And _
                  Request.QueryString.Get("IDCompania") = "0" And _
                  Request.QueryString.Get("IDAreaCajon") = "0" And _
                  Request.QueryString.Get("IDPasilloCajon") = "0" And _
                  Request.QueryString.Get("IDLadoCajon") = "0" And _
                  Request.QueryString.Get("IDCajon") = "0" Then
                    Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                    Inicializa()
                Else
                    Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                    Response.Redirect("/LORSANIX/Catalogos/BodegaCompaniaCajon.aspx")
                End If
            End If
        End With

        iCajon = Nothing
    End Sub


    ''' <summary>
    ''' Copies a loaded record into the form, including the NombreBodega and NombreCompania display
    ''' fields. refreshCampos is the only caller, after SeleccionaProceso succeeds.
    ''' </summary>
    Private Sub AsignaControles(ByVal _BodegaCompaniaCajon As BodegaCompaniaCajon_Class)

        txtIDBodega.Text = _BodegaCompaniaCajon.IDBodega
        txtNombreBodega.Text = _BodegaCompaniaCajon.NombreBodega
        txtIDCompania.Text = _BodegaCompaniaCajon.IDCompania
        txtNombreCompania.Text = _BodegaCompaniaCajon.NombreCompania
        txtIDAreaCajon.Text = _BodegaCompaniaCajon.IDAreaCajon
        txtIDPasilloCajon.Text = _BodegaCompaniaCajon.IDPasilloCajon
        txtIDLadoCajon.Text = _BodegaCompaniaCajon.IDLadoCajon
        txtIDCajon.Text = _BodegaCompaniaCajon.IDCajon
        txtPrioridad.Text = _BodegaCompaniaCajon.Prioridad

    End Sub

    ''' <summary>
    ''' Fills a new object with the six query-string keys, calls SeleccionaProceso, and shows the
    ''' values only when Err is not set.
    ''' </summary>
    Private Sub refreshCampos()

        Dim objPROVCAJON As New BodegaCompaniaCajon_Class

        With objPROVCAJON

            .IDBodega = Request.QueryString.Get("IDBodega")
            .IDCompania = Request.QueryString.Get("IDCompania")
            .IDAreaCajon = Request.QueryString.Get("IDAreaCajon")
            .IDPasilloCajon = Trim(Request.QueryString.Get("IDPasilloCajon"))
            .IDLadoCajon = Request.QueryString.Get("IDLadoCajon")
            .IDCajon = Request.QueryString.Get("IDCajon")


            .SeleccionaProceso()

            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                AsignaControles(objPROVCAJON)
            End If

        End With

        objPROVCAJON = Nothing
    End Sub

    ''' <summary>
    ''' Used in edit mode: enables the delete button and makes IDBodega and IDCajon read-only,
    ''' hiding their lookup buttons. Area, aisle and side stay editable, but Actualiza ignores them
    ''' when modifying.
    ''' </summary>
    Private Sub InhabilitaModifica()

        cmdBorrar.Disabled = False

        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDCajon)
        cmdCajon.Visible = False

    End Sub

    ''' <summary>
    ''' The base Valida call with 1, 5, 109 gates the whole page. Failing it redirects to the
    ''' invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSegurity As New Seguridad_Class

        If Page.IsPostBack Then
            ' On postback the cookie is removed through EliminaCookie before permissions are
            ' checked again.
            objSegurity.EliminaCookie(Page)
        End If

        If Not objSegurity.Valida(User.Identity.Name, Session("Rol"), 1, 5, 109) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Only three keys are tested here. When they are non-"0", cmdAceptar needs the extra
            ' argument 4; otherwise it needs 2. cmdBorrar always needs 3.
            If Request.QueryString.Get("IDBodega") <> "0" And _
               Request.QueryString.Get("IDCompania") <> "0" And _
               Request.QueryString.Get("IDCajon") <> "0" Then

                cmdAceptar.Visible = objSegurity.Valida(User.Identity.Name, Session("Rol"), 1, 5, 109, 4)
            Else

                cmdAceptar.Visible = objSegurity.Valida(User.Identity.Name, Session("Rol"), 1, 5, 109, 2)
            End If

            cmdBorrar.Visible = objSegurity.Valida(User.Identity.Name, Session("Rol"), 1, 5, 109, 3)

        End If

        objSegurity = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Because ValidaPermisos runs before the postback click handlers, button visibility is
    ''' recomputed on each round trip.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()
        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name
            If Request.QueryString.Get("IDBodega") <> "0" And _
                   Request.QueryString.Get("IDCompania") <> "0" And _
                   Request.QueryString.Get("IDAreaCajon") <> "0" And _
                   Request.QueryString.Get("IDPasilloCajon") <> "0" And _
                   Request.QueryString.Get("IDLadoCajon") <> "0" And _
                   Request.QueryString.Get("IDCajon") <> "0" Then


                ' The caption switches to edit wording; in add mode the markup's own caption
                ' stays.
                cmdAceptar.Value = "Modificar"

                'Deshabilita los campos que no se pueden modificar
                InhabilitaModifica()

                refreshCampos()

            Else


                ' A new record starts with the session's current company.
                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")

            End If
        End If

    End Sub

    ''' <summary>
    ''' Add or modify is decided inside Actualiza from the query string.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Delete uses the query-string keys, so it acts on the record the page was opened for.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
