' Builds a help index page that lists up to ten modules, each shown in a fixed slot made of an
' image, a link and a label. On load the page first requires the Cia session value; without it the
' user is logged out, signed out of forms authentication and sent back to the login page.
' Otherwise Modulo reads the module rows and passes each one, with its row position, to Control.
' Control fills the matching slot and stores the system and module IDs in text controls. A click
' on the image of slot 1 reads those IDs back to build the query string for the help menu page.
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Web.UI
Partial Public Class IndexAyuda
    Inherits System.Web.UI.Page

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        ' Shows the authenticated user's name as soon as the page initializes, before Load runs.
        lblUsuario.Text = User.Identity.Name
        '
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills slot iNumeroControl (0 to 9) by making its image, link and label visible and writing
    ''' the IDs, name and description into it. Any other number matches no Case, so that row is not
    ''' shown at all.
    ''' </summary>
    Private Sub Control(ByVal iNumeroControl As Integer, ByVal iIDSistema As Integer, ByVal iIDModulo As Integer, ByVal sNombre As String, ByVal sDescripcion As String)
        Select Case iNumeroControl
            Case 0
                ImgModulo0.Visible = True
                hlModulo0.Visible = True
                lblModulo0.Visible = True
                ' The IDs are kept as text so that a later click handler can read them back into a
                ' redirect URL.
                txtIDSistema0.Text = CStr(iIDSistema)
                txtIDModulo0.Text = CStr(iIDModulo)
                hlModulo0.Text = sNombre
                lblModulo0.Text = sDescripcion

            Case 1
                ImgModulo1.Visible = True
                hlModulo1.Visible = True
                lblModulo1.Visible = True
                txtIDSistema1.Text = CStr(iIDSistema)
                txtIDModulo1.Text = CStr(iIDModulo)
                hlModulo1.Text = sNombre
                lblModulo1.Text = sDescripcion

            Case 2
                ImgModulo2.Visible = True
                hlModulo2.Visible = True
                lblModulo2.Visible = True
                txtIDSistema2.Text = CStr(iIDSistema)
                txtIDModulo2.Text = CStr(iIDModulo)
                hlModulo2.Text = sNombre
                lblModulo2.Text = sDescripcion

            Case 3
                ImgModulo3.Visible = True
                hlModulo3.Visible = True
                lblModulo3.Visible = True
                txtIDSistema3.Text = CStr(iIDSistema)
                txtIDModulo3.Text = CStr(iIDModulo)
                hlModulo3.Text = sNombre
                lblModulo3.Text = sDescripcion

            Case 4
                ImgModulo4.Visible = True
                hlModulo4.Visible = True
                lblModulo4.Visible = True
                txtIDSistema4.Text = CStr(iIDSistema)
                txtIDModulo4.Text = CStr(iIDModulo)
                hlModulo4.Text = sNombre
                lblModulo4.Text = sDescripcion

            Case 5
                ImgModulo5.Visible = True
                hlModulo5.Visible = True
                lblModulo5.Visible = True
                txtIDSistema5.Text = CStr(iIDSistema)
                txtIDModulo5.Text = CStr(iIDModulo)
                hlModulo5.Text = sNombre
                lblModulo5.Text = sDescripcion

            Case 6
                ImgModulo6.Visible = True
                hlModulo6.Visible = True
                lblModulo6.Visible = True
                txtIDSistema6.Text = CStr(iIDSistema)
                txtIDModulo6.Text = CStr(iIDModulo)
                hlModulo6.Text = sNombre
                lblModulo6.Text = sDescripcion

            Case 7
                ImgModulo7.Visible = True
                hlModulo7.Visible = True
                lblModulo7.Visible = True
                txtIDSistema7.Text = CStr(iIDSistema)
                txtIDModulo7.Text = CStr(iIDModulo)
                hlModulo7.Text = sNombre
                lblModulo7.Text = sDescripcion

            Case 8
                ImgModulo8.Visible = True
                hlModulo8.Visible = True
                lblModulo8.Visible = True
                txtIDSistema8.Text = CStr(iIDSistema)
                txtIDModulo8.Text = CStr(iIDModulo)
                hlModulo8.Text = sNombre
                lblModulo8.Text = sDescripcion

            Case 9
                ImgModulo9.Visible = True
                hlModulo9.Visible = True
                lblModulo9.Visible = True
                txtIDSistema9.Text = CStr(iIDSistema)
                txtIDModulo9.Text = CStr(iIDModulo)
                hlModulo9.Text = sNombre
                lblModulo9.Text = sDescripcion

        End Select
    End Sub
    ''' <summary>
    ''' Loads every module row and maps each one onto a display slot in row order, reporting a load
    ''' error or an empty result through Common_Class.DisplayError.
    ''' </summary>
    Private Sub Modulo()
        Dim lModulo As New Modulo_Class
        Dim dtsModulo As DataSet
        Dim dtbModulo As DataTable
        Dim i, iIDSistema, iIDModulo As Integer
        Dim sNombre, sDescripcion As String

        i = 0
        ' Selecciona signals failure through its Err flag and ErrorStr rather than by throwing, so
        ' the flag must be checked before Tables(0) is used.
        dtsModulo = lModulo.Selecciona(False)
        If lModulo.Err Then
            Common_Class.DisplayError(Me, lModulo.ErrorStr, False)
        Else
            dtbModulo = dtsModulo.Tables(0)
            If dtbModulo.Rows.Count > 0 Then
                For Each dtrModulo As DataRow In dtbModulo.Rows
                    ' Rows are read through the counter i rather than dtrModulo, and the two
                    ' advance together, so i is also the slot number. For example, the third row
                    ' (i = 2) fills ImgModulo2, hlModulo2 and lblModulo2.
                    iIDSistema = CInt(dtbModulo.Rows(i)("IDSistema"))
                    iIDModulo = CInt(dtbModulo.Rows(i)("IDModulo"))
                    sNombre = CStr(dtbModulo.Rows(i)("Nombre"))
                    ' A null Descripcion is turned into Nothing first, because CStr cannot convert
                    ' a database null.
                    sDescripcion = CStr(IIf(dtbModulo.Rows(i).IsNull("Descripcion"), Nothing, dtbModulo.Rows(i)("Descripcion")))
                    sNombre = sNombre & " ..."

                    Control(i, iIDSistema, iIDModulo, sNombre, sDescripcion)
                    i = i + 1

                Next
            Else
                Common_Class.DisplayError(Me, "Falta información en la entidad Modulo", False)
            End If
        End If
        lModulo = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, so the slots are filled again before any click
    ''' handler reads their IDs.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim lUsuario As Usuario_Class

        'Si la variable de sesion Cia es nula, regresa al login, caso contrario es una recarga de pagina
        'Para que inicie session necesita:
        'Cia
        'Sesion
        'Usuario
        If Session("Cia") = Nothing Then
            lUsuario = New Usuario_Class
            lUsuario.LogOut(User.Identity.Name)
            System.Web.Security.FormsAuthentication.SignOut()
            Response.Redirect("/LORSANIX/Index.aspx")
            ' Leaving here keeps Modulo from running for a session that has no Cia value.
            Exit Sub
        Else
            Modulo()
        End If

    End Sub

    Private Sub ImgModulo0_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgModulo0.Click
    End Sub

    Private Sub ImgModulo1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgModulo1.Click
        ' With IDSistema 3 and IDModulo 7 in slot 1, the target becomes
        ' men_IndexAyuda.aspx?IDSistema=3&IDModulo=7, and every submodule, root-node and child
        ' parameter is fixed at 0.
        Response.Redirect("/LORSANIX/Menu/men_IndexAyuda.aspx?IDSistema=" & txtIDSistema1.Text & "&IDModulo=" & txtIDModulo1.Text & "&IDSubModulo=0" & _
        "&NodoRaiz=0" & _
        "&IDSistemaHijo=0" & _
        "&IDModuloHijo=0" & _
        "&IDSubmoduloHijo=0")
    End Sub

End Class
