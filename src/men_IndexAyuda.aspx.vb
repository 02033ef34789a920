' Shows a help menu of up to ten clickable entries, each built from one row of submodule data, and
' lets the user step down into an entry or back up a level. Page_Load checks the session. On the
' first request it copies query-string IDs into text boxes, then Submodulo fetches rows and
' Control fills one slot per row. The text boxes carry the current IDs, the parent IDs and the
' depth counter NodoRaiz across postbacks, so the click handlers read them rather than the query
' string. Going deeper redirects back to this page with new IDs; going back lowers NodoRaiz and
' either leaves the menu at depth 0 or reloads in place.
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class men_IndexAyuda
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents ImgModulo0 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents hlModulo0 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblModulo0 As System.Web.UI.WebControls.Label
    Protected WithEvents ImgModulo1 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents hlModulo1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblModulo1 As System.Web.UI.WebControls.Label
    Protected WithEvents ImgModulo2 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents hlModulo2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblModulo2 As System.Web.UI.WebControls.Label
    Protected WithEvents ImgModulo3 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents hlModulo3 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblModulo3 As System.Web.UI.WebControls.Label
    Protected WithEvents ImgModulo4 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents hlModulo4 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblModulo4 As System.Web.UI.WebControls.Label
    Protected WithEvents ImgModulo5 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents hlModulo5 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblModulo5 As System.Web.UI.WebControls.Label
    Protected WithEvents ImgModulo6 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents hlModulo6 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblModulo6 As System.Web.UI.WebControls.Label
    Protected WithEvents ImgModulo7 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents hlModulo7 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblModulo7 As System.Web.UI.WebControls.Label
    Protected WithEvents ImgModulo8 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents hlModulo8 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblModulo8 As System.Web.UI.WebControls.Label
    Protected WithEvents ImgModulo9 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents hlModulo9 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblModulo9 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Parent IDs: when all three are zero, Submodulo runs the top-level query. After a successful
    ''' load they hold the last row's IDs.
    ''' </summary>
    Protected WithEvents txtIDSubmoduloPadre As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Depth counter; Page_Load treats an empty value as a page that has not yet been initialized.
    ''' </summary>
    Protected WithEvents txtNodoRaiz As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSistema As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDModulo As System.Web.UI.WebControls.TextBox
    Protected WithEvents ImgRegresar As System.Web.UI.WebControls.ImageButton
    Protected WithEvents hlRegresar As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblRegresar As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The slot 0 and slot 1 boxes are the only per-slot storage for a row's IDs. ImgModulo0_Click
    ''' builds its redirect from the slot 0 boxes.
    ''' </summary>
    Protected WithEvents txtIDModulo0 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSistema0 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDModulo1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSistema1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSubmodulo0 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSubmodulo1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSistemaPadre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDModuloPadre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSubmodulo As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        ' Runs in Init, before Load, so the user name is set on every request, postbacks included.
        lblUsuario.Text = User.Identity.Name
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Fills slot iNumeroControl (0 to 9) with the row's name and description and makes its image,
    ''' link and label visible. Any other number matches no case and is skipped, so rows past the
    ''' tenth are not shown. Only slots 0 and 1 also record the three IDs.
    ''' </summary>
    Private Sub Control(iNumeroControl As Integer, iIDSistema As Integer, iIDModulo As Integer, iIDSubmodulo As Integer, sNombre As String, sDescripcion As String)

        Select Case iNumeroControl
            Case 0
                ImgModulo0.Visible = True
                hlModulo0.Visible = True
                lblModulo0.Visible = True
                txtIDSistema0.Text = iIDSistema
                txtIDModulo0.Text = iIDModulo
                txtIDSubmodulo0.Text = iIDSubmodulo
                hlModulo0.Text = sNombre
                lblModulo0.Text = sDescripcion
            Case 1
                ImgModulo1.Visible = True
                hlModulo1.Visible = True
                lblModulo1.Visible = True
                txtIDSistema1.Text = iIDSistema
                txtIDModulo1.Text = iIDModulo
                txtIDSubmodulo1.Text = iIDSubmodulo
                hlModulo1.Text = sNombre
                lblModulo1.Text = sDescripcion
            Case 2
                ImgModulo2.Visible = True
                hlModulo2.Visible = True
                lblModulo2.Visible = True
                hlModulo2.Text = sNombre
                lblModulo2.Text = sDescripcion
            Case 3
                ImgModulo3.Visible = True
                hlModulo3.Visible = True
                lblModulo3.Visible = True
                hlModulo3.Text = sNombre
                lblModulo3.Text = sDescripcion
            Case 4
                ImgModulo4.Visible = True
                hlModulo4.Visible = True
                lblModulo4.Visible = True
                hlModulo4.Text = sNombre
                lblModulo4.Text = sDescripcion
            Case 5
                ImgModulo5.Visible = True
                hlModulo5.Visible = True
                lblModulo5.Visible = True
                hlModulo5.Text = sNombre
                lblModulo5.Text = sDescripcion
            Case 6
                ImgModulo6.Visible = True
                hlModulo6.Visible = True
                lblModulo6.Visible = True
                hlModulo6.Text = sNombre
                lblModulo6.Text = sDescripcion
            Case 7
                ImgModulo7.Visible = True
                hlModulo7.Visible = True
                lblModulo7.Visible = True
                hlModulo7.Text = sNombre
                lblModulo7.Text = sDescripcion
            Case 8
                ImgModulo8.Visible = True
                hlModulo8.Visible = True
                lblModulo8.Visible = True
                hlModulo8.Text = sNombre
                lblModulo8.Text = sDescripcion
            Case 9
                ImgModulo9.Visible = True
                hlModulo9.Visible = True
                lblModulo9.Visible = True
                hlModulo9.Text = sNombre
                lblModulo9.Text = sDescripcion
        End Select

    End Sub

    ''' <summary>
    ''' Loads the rows for the current position and fills the slots. bSubeNivel says whether a
    ''' successful load also raises NodoRaiz.
    ''' </summary>
    Private Sub Submodulo(bSubeNivel As Boolean)

        Dim oSubModulo As New SubModulo_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim CountTable As Integer = 0
        Dim iNumeroControl As Integer = 0
        Dim IDSistema As Integer
        Dim IDModulo As Integer
        Dim IDSubmodulo As Integer
        Dim Nombre As String
        Dim Descripcion As String

        ' The current IDs must already be numeric in the text boxes, as InicializaForma leaves
        ' them; CInt throws on an empty or non-numeric value.
        oSubModulo.IDSistema = CInt(txtIDSistema.Text)
        oSubModulo.IDModulo = CInt(txtIDModulo.Text)
        ' All three parent IDs at zero means the top of the tree, so the search runs with only
        ' system and module set. Otherwise the parent IDs select that parent's children.
        If txtIDSistemaPadre.Text = 0 And txtIDModuloPadre.Text = 0 And txtIDSubmoduloPadre.Text = 0 Then
            ds = oSubModulo.SeleccionaBusca(True, False) 'Seleccion Principal
        Else
            oSubModulo.IDSistemaPadre = CInt(txtIDSistemaPadre.Text)
            oSubModulo.IDModuloPadre = CInt(txtIDModuloPadre.Text)
            oSubModulo.IDSubModuloPadre = CInt(txtIDSubmoduloPadre.Text)
            ds = oSubModulo.Selecciona(False, True)
        End If

        ' On a query error the message is shown, and the slots, parent fields and NodoRaiz stay as
        ' they were.
        If oSubModulo.Err = True Then
            Call Common_Class.DisplayError(Me, oSubModulo.ErrorStr, False)
        Else
            ' Only the first table of the result is used.
            dt = ds.Tables(0)

            If dt.Rows.Count > 0 Then
                ' CountTable serves as both the row index and the slot number, so row 0 goes to
                ' slot 0, row 1 to slot 1, and so on.
                For Each r As DataRow In dt.Rows
                    IDSistema = dt.Rows(CountTable)("IDSistema")
                    IDModulo = dt.Rows(CountTable)("IDModulo")
                    IDSubmodulo = dt.Rows(CountTable)("IDSubmodulo")
                    Nombre = dt.Rows(CountTable)("Nombre")
                    ' A null description becomes Nothing, so the label gets empty text instead of
                    ' failing on a DBNull conversion.
                    Descripcion = IIf(dt.Rows(CountTable).IsNull("Descripcion"), Nothing, dt.Rows(CountTable)("Descripcion"))
                    Call Control(CountTable, IDSistema, IDModulo, IDSubmodulo, Nombre, Descripcion)
                    CountTable += 1
                Next
                ' After the loop these hold the IDs of the last row read; with three rows, for
                ' example, they hold row 2's IDs. ImgRegresar_Click later reloads from these
                ' values.
                txtIDSistemaPadre.Text = IDSistema
                txtIDModuloPadre.Text = IDModulo
                txtIDSubmoduloPadre.Text = IDSubmodulo
                ' A successful load with bSubeNivel goes one level deeper, e.g. a first load with
                ' NodoRaiz 0 leaves it at 1.
                If bSubeNivel Then
                    txtNodoRaiz.Text = CInt(txtNodoRaiz.Text) + 1
                End If
            Else
                ' An empty result shows an error and leaves the parent fields and NodoRaiz
                ' unchanged.
                Call Common_Class.DisplayError(Me, "Falta información en la entidad Submodulo", False)
            End If
        End If

        oSubModulo = Nothing

    End Sub

    Private Sub InicializaForma()
        ' Copies the navigation state from the query string into the text boxes so later postbacks
        ' can rely on them. Each value passes through CInt, so each box holds a plain integer
        ' string.
        txtIDSistema.Text = CInt(Page.Request.QueryString.Get("IDSistema"))
        txtIDModulo.Text = CInt(Page.Request.QueryString.Get("IDModulo"))
        txtIDSubmodulo.Text = CInt(Page.Request.QueryString.Get("IDSubmodulo"))
        txtNodoRaiz.Text = CInt(Page.Request.QueryString.Get("NodoRaiz"))
        txtIDSistemaPadre.Text = CInt(Page.Request.QueryString.Get("IDSistemaPadre"))
        txtIDModuloPadre.Text = CInt(Page.Request.QueryString.Get("IDModuloPadre"))
        txtIDSubmoduloPadre.Text = CInt(Page.Request.QueryString.Get("IDSubmoduloPadre"))
    End Sub

    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        '------------------------------------------
        'Valida que la compañia no haya caducado
        '------------------------------------------
        If Session("Cia") = Nothing Then
            Dim usr As New Usuario_Class
            usr.LogOut(User.Identity.Name)
            FormsAuthentication.SignOut()
            Response.Redirect("/LORSANIX/Index.aspx")
            Exit Sub
        End If
        ' An empty depth box means no state has been posted yet, so the page initializes from the
        ' query string and loads one level deeper. On postbacks the boxes keep their posted values
        ' and nothing is reloaded here.
        If txtNodoRaiz.Text = Nothing Then
            Call InicializaForma()
            Call Submodulo(True)
        End If
    End Sub

    Private Sub ImgModulo0_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles ImgModulo0.Click
        ' Redirects to this same page with the slot 0 IDs as both the current and the parent IDs,
        ' plus the current NodoRaiz. The new request's first load then adds one, so NodoRaiz 1
        ' arrives as 1 and becomes 2.
        Response.Redirect("/LORSANIX/Menu/men_IndexAyuda.aspx?" & "IDSistema=" & txtIDSistema0.Text & "&IDModulo=" & txtIDModulo0.Text & "&IDSubmodulo=" & txtIDSubmodulo0.Text & "&NodoRaiz=" & txtNodoRaiz.Text & "&IDSistemaPadre=" & txtIDSistema0.Text & "&IDModuloPadre=" & txtIDModulo0.Text & "&IDSubmoduloPadre=" & txtIDSubmodulo0.Text)
    End Sub

    Private Sub ImgRegresar_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles ImgRegresar.Click
        Dim bel_reg As Boolean
        ' Going back one level: at depth 1 the counter reaches 0, and the user is sent to the help
        ' index page instead of reloading.
        txtNodoRaiz.Text = CInt(txtNodoRaiz.Text) - 1
        bel_reg = CBool(txtNodoRaiz.Text = 0)
        If (bel_reg) Then
            Response.Redirect("/LORSANIX/Menu/IndexAyuda.aspx")
        Else
            ' Reloads from the stored parent fields without raising NodoRaiz, e.g. 2 becomes 1
            ' here and stays 1 after the reload.
            Call Submodulo(False)
        End If
    End Sub

End Class
