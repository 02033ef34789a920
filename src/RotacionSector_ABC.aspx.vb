' Serves an add, edit and delete form for one rotation-sector record, chosen by the IDRotacionABC
' query-string value, where "0" means a new record. Page_Load first checks permissions, then on
' the first request for an existing record fills the text boxes through refreshCampos. The accept
' and delete buttons post back and run Actualiza or Elimina, which pass the values to
' RotacionSector_Class. Every path checks that class's Err flag before showing a message or
' redirecting.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class RotacionSector_ABC
    Inherits System.Web.UI.Page

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        '  No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region " Elimina "
    ''' <summary>
    ''' Deletes by the query-string key, not the text box. On success it goes back to the catalog
    ''' list; on error it stays on the page and shows ErrorStr.
    ''' </summary>
    Private Sub Elimina()
        Dim RotacionABC As New RotacionSector_Class
        RotacionABC.IDRotacionABC = Me.Page.Request.QueryString.Get("IDRotacionABC")
        RotacionABC.Elimina()
        If RotacionABC.Err Then
            Common_Class.DisplayError(Me, RotacionABC.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/RotacionSector.aspx")
        End If
        RotacionABC = Nothing
    End Sub
#End Region

#Region " Actualiza "
    ''' <summary>
    ''' Copies every text box into the entity first. The query string then picks the operation: "0"
    ''' adds using the typed key, and any other value modifies.
    ''' </summary>
    Private Sub Actualiza()
        Dim RotacionSector As New RotacionSector_Class
        RotacionSector.IDRotacionABC = txtIDRotacionABC.Text
        RotacionSector.IDBodega = txtIDBodega.Text
        RotacionSector.IDNave = txtIDNave.Text
        RotacionSector.IDArea = txtIDArea.Text
        RotacionSector.IDSector = txtIDSector.Text
        RotacionSector.Capacidad = txtCapacidad.Text
        RotacionSector.Prioridad = txtPrioridad.Text

        If Me.Page.Request.QueryString.Get("IDRotacionABC") = "0" Then
            RotacionSector.IDRotacionABC = txtIDRotacionABC.Text
            RotacionSector.Agrega()
        Else
            ' When editing, the key in the query string overrides the text box, so the record that
            ' was loaded is the one updated.
            RotacionSector.IDRotacionABC = Me.Page.Request.QueryString.Get("IDRotacionABC")
            RotacionSector.Modifica()
        End If

        If RotacionSector.Err Then
            Common_Class.DisplayError(Me, RotacionSector.ErrorStr, False)
        Else
            ' After an add, the boxes are cleared so the next record can be typed on the same
            ' page. After a modify, it returns to the list.
            If Me.Page.Request.QueryString.Get("IDRotacionABC") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)

                txtIDRotacionABC.Text = Nothing
                txtIDBodega.Text = Nothing
                txtIDNave.Text = Nothing
                txtIDArea.Text = Nothing
                txtIDSector.Text = Nothing
                txtCapacidad.Text = Nothing
                txtPrioridad.Text = Nothing
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/RotacionSector.aspx")
            End If
        End If
        RotacionSector = Nothing
    End Sub
#End Region

#Region " Maximo "
    ''' <summary>
    ''' Proposes the next key as the current maximum plus one. For example, a maximum of 41 puts 42
    ''' in the key box. On error the box is left unchanged.
    ''' </summary>
    Private Sub Maximo()
        Dim RotacionSector As New RotacionSector_Class
        Dim IDRotacionABC As Long
        IDRotacionABC = RotacionSector.Maximo
        If RotacionSector.Err Then
            Common_Class.DisplayError(Me, RotacionSector.ErrorStr, False)
        Else
            txtIDRotacionABC.Text = IDRotacionABC + 1
        End If
        RotacionSector = Nothing
    End Sub
#End Region

#Region " refreshCampos "
    ''' <summary>
    ''' Loads the record named in the query string, then looks up the display name of each related
    ''' entity. Each lookup reads the first row of the first table, so every stored key must match
    ''' an existing row.
    ''' </summary>
    Private Sub refreshCampos()
        Dim RotacionSector As New RotacionSector_Class
        Dim RotacionABC As New RotacionABC_Class
        Dim Bodega As New Bodega_Class
        Dim Nave As New Nave_Class
        Dim Area As New Area_Class
        Dim Sector As New Sector_Class
        Dim DS As DataSet
        Dim DT As DataTable

        RotacionSector.IDRotacionABC = Me.Page.Request.QueryString.Get("IDRotacionABC")
        RotacionSector.SeleccionaProceso()
        If RotacionSector.Err Then
            Common_Class.DisplayError(Me, RotacionSector.ErrorStr, False)
        Else
            RotacionABC.IDRotacionABC = RotacionSector.IDRotacionABC
            DS = RotacionABC.SeleccionaLlave()
            DT = DS.Tables(0)
            txtNombreRotacionABC.Text = DT.Rows(0).Item("Nombre")
            RotacionABC = Nothing

            Bodega.IDBodega = RotacionSector.IDBodega
            DS = Bodega.SeleccionaLlave()
            DT = DS.Tables(0)
            TxtNombreBodega.Text = DT.Rows(0).Item("Nombre")
            Bodega = Nothing

            ' Nave, Area and Sector are keyed by their parent IDs as well as their own, so each
            ' lookup passes the whole chain down from IDBodega.
            Nave.IDNave = RotacionSector.IDNave
            Nave.IDBodega = RotacionSector.IDBodega
            DS = Nave.SeleccionaLlave()
            DT = DS.Tables(0)
            txtNombreNave.Text = DT.Rows(0).Item("Nombre")
            Nave = Nothing

            Area.IDArea = RotacionSector.IDArea
            Area.IDBodega = RotacionSector.IDBodega
            Area.IDNave = RotacionSector.IDNave
            DS = Area.SeleccionaLlave()
            DT = DS.Tables(0)
            txtNombreArea.Text = DT.Rows(0).Item("Nombre")
            Area = Nothing

            Sector.IDSector = RotacionSector.IDSector
            Sector.IDBodega = RotacionSector.IDBodega
            Sector.IDNave = RotacionSector.IDNave
            Sector.IDArea = RotacionSector.IDArea
            DS = Sector.SeleccionaLlave()
            DT = DS.Tables(0)
            txtNombreSector.Text = DT.Rows(0).Item("Nombre")
            Sector = Nothing


            txtIDRotacionABC.Text = RotacionSector.IDRotacionABC
            txtIDBodega.Text = RotacionSector.IDBodega
            txtIDNave.Text = RotacionSector.IDNave
            txtIDArea.Text = RotacionSector.IDArea
            txtIDSector.Text = RotacionSector.IDSector
            txtCapacidad.Text = RotacionSector.Capacidad
            txtPrioridad.Text = RotacionSector.Prioridad

            ' The key is locked once an existing record is shown, because Actualiza updates by the
            ' query-string key anyway.
            txtIDRotacionABC.ReadOnly = True
        End If

        RotacionSector = Nothing
        ' DS and DT hold only the last lookup's results, from Sector. On the error branch they
        ' were never assigned and stay Nothing.
        If Not (DS Is Nothing) Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not (DT Is Nothing) Then
            DT.Dispose()
            DT = Nothing
        End If
    End Sub
#End Region

#Region " ValidaPermisos "
    ''' <summary>
    ''' Runs on every request, postbacks included, and redirects users without base access before
    ''' anything else runs. The accept button is checked with a final argument of 4 for an existing
    ''' record or 2 for a new one. The delete button is checked with 3.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        ' On a postback the cookie is removed before validation.
        If Page.IsPostBack = True Then
            Seguridad.EliminaCookie(Me.Page)
        End If
        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 79) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Me.Page.Request.QueryString.Get("IDRotacionABC") <> "0" Then
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 79, 4)
            Else
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 79, 2)
            End If
            cmdBorrar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 79, 3)
        End If

        Seguridad = Nothing
    End Sub
#End Region

#Region " Page_Load "
    ''' <summary>
    ''' Permissions are checked before the fields are filled. The fields are filled only on the
    ''' first request, so on a postback the click handlers, which run after Load, read the values
    ''' the user typed rather than reloaded ones.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' For an existing record the accept button is relabeled to "Modificar" and the delete
            ' button is enabled.
            If Me.Page.Request.QueryString.Get("IDRotacionABC") <> "0" Then
                cmdAceptar.Value = "Modificar"
                cmdBorrar.Disabled = False
                refreshCampos()
            End If
        End If

    End Sub
#End Region

#Region " cmdAceptar_ServerClick "
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub
#End Region

#Region " cmdBorrar_ServerClick "
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
#End Region

End Class
