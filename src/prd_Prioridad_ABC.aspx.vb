' Adds, modifies or deletes one priority record. When the query string's IDPrioridad and Nombre
' are both other than "0", the page edits that ID and reads its name back from the database;
' otherwise it adds a new record. ValidaPermisos runs first on each request and chooses which
' buttons to show using the same mode test. A successful save or delete redirects to the priority
' list.
Option Explicit On
Partial Public Class Prioridad_ABC
    Inherits System.Web.UI.Page

#Region " Método Load "

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Page.IsPostBack = False Then
            Me.lblUsuario.Text = User.Identity.Name

            ' A missing query value is Nothing, which VB treats as unequal to "0", so a URL
            ' without these values opens in edit mode. Nombre only selects the mode; the name
            ' shown comes from the database.
            If Me.Page.Request.QueryString.Get("IDPrioridad") <> "0" And Me.Page.Request.QueryString.Get("Nombre") <> "0" Then
                Me.cmdAceptar.Text = "Modificar"
                Me.txtIDPrioridad.Text = Me.Page.Request.QueryString.Get("IDPrioridad")
                Dim _Nombre As String = NombrePrioridad(Me.Page.Request.QueryString.Get("IDPrioridad"))
                Me.txtNombrePrioridad.Text = _Nombre
                ' When the lookup fails, Aceptar is disabled so that nothing can be saved with an
                ' empty name.
                If _Nombre Is Nothing Then
                    Me.cmdAceptar.Enabled = False
                    Common_Class.DisplayError(Me, "No se pudo obtener el nombre de la prioridad", False)
                End If
                Me.txtIDPrioridad.Enabled = False
            Else
                Me.cmdAceptar.Text = "Aceptar"
                Me.txtIDPrioridad.Text = Nothing
                Me.txtNombrePrioridad.Text = Nothing
                Me.txtIDPrioridad.Enabled = True
            End If
        End If
    End Sub

#End Region

#Region " Metodos de inicializacion de valores "

    ''' <summary>
    ''' Returns Nothing when CLng throws on a non-numeric ID, when the query sets Err, or when no
    ''' row is returned. Every exception is swallowed, so the caller checks only for Nothing.
    ''' </summary>
    Private Function NombrePrioridad(ByRef _IDPrioridad As String) As String
        Dim o As New Prioridad_Class
        Dim ds As DataSet
        Dim _Nombre As String = Nothing

        Try
            o.IDPrioridad = CLng(_IDPrioridad)
            ds = o.SeleccionaLlave()
            If Not o.Err Then
                _Nombre = ds.Tables(0).Rows(0).Item("Nombre").ToString
            End If
        Catch ex As Exception
        End Try
        o = Nothing
        Return _Nombre
    End Function

#End Region

#Region " Metodo para control de Permisos "

    ''' <summary>
    ''' Read permission 1/5/127 opens the page; Aceptar needs modify (4) in edit mode or add (2) in add
    ''' mode, and Borrar needs delete (3).
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim obj As New Seguridad_Class

        If Page.IsPostBack Then obj.EliminaCookie(Me.Page)
        'Se valida que el usuario tenga permisos de lectura
        If obj.Valida(User.Identity.Name, Session("Rol"), 1, 5, 127) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Me.Page.Request.QueryString.Get("IDPrioridad") <> "0" And Me.Page.Request.QueryString.Get("Nombre") <> "0" Then
                Me.cmdAceptar.Visible = obj.Valida(User.Identity.Name, Session("Rol"), 1, 5, 127, 4)
            Else
                Me.cmdAceptar.Visible = obj.Valida(User.Identity.Name, Session("Rol"), 1, 5, 127, 2)
            End If
            Me.cmdBorrar.Visible = obj.Valida(User.Identity.Name, Session("Rol"), 1, 5, 127, 3)
        End If
        obj = Nothing
    End Sub

#End Region

#Region " Mantenimiento de Tabla "

    Protected Sub cmdBorrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.Click
        Dim obj As New Prioridad_Class

        obj.IDPrioridad = Me.txtIDPrioridad.Text
        obj.Elimina()

        ' On failure the page stays open and shows the message.
        If obj.Err = False Then
            Response.Redirect("/LORSANIX/Catalogos/Prioridad.aspx")
        Else
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        End If
        obj = Nothing
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        Dim obj As New Prioridad_Class

        ' IsNumeric guards the implicit conversion of the ID text. Single quotes are stripped from
        ' the name, and Porcentaje is always 100. The button text set in Page_Load persists across
        ' the postback and decides between Modifica and Agrega.
        If IsNumeric(Me.txtIDPrioridad.Text) Then
            obj.IDPrioridad = Me.txtIDPrioridad.Text
            obj.Nombre = Me.txtNombrePrioridad.Text.Replace("'", "").Trim
            obj.Porcentaje = 100
            If Me.cmdAceptar.Text = "Modificar" Then
                obj.Modifica()
            Else
                obj.Agrega()
            End If
            If obj.Err = False Then
                Response.Redirect("/LORSANIX/Catalogos/Prioridad.aspx")
            Else
                Common_Class.DisplayError(Me, obj.ErrorStr, False)
            End If
        Else
            Common_Class.DisplayError(Me, "El campo IDPrioridad debe ser numerico", False)
        End If
        obj = Nothing
    End Sub

#End Region

End Class
