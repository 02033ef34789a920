' Code-behind for a form that grants, changes or removes one user's access to one warehouse, plus
' the printer that user has there. The IDUsuario and IDBodega query-string values choose the mode:
' when both differ from "0" the record is loaded read-only for editing or deletion; otherwise the
' form captures a new pair. Saving goes Usuario, then optionally ValidaUsuario, then Actualiza and
' UsuarioImpresora. Deleting chains Elimina, EliminaPermisoNave and EliminaUsuarioBodegaCompania
' over one shared transaction object, and Procesa commits it at the end. Each step stops the chain
' on error and rolls back.
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls


Public Class PermisoBodega_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Undoes the shared transaction and only shows a message when the rollback itself reports an
    ''' error; the failure of the step that triggered it is reported by the caller.
    ''' </summary>
    Private Sub Rollback(ByVal TransaccionDB)
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            Common_Class.DisplayError(Me, TransaccionDB.ErrorStr, False)
        End If
    End Sub

    ''' <summary>
    ''' Last link of the delete chain. The user-printer row is removed only after a successful
    ''' commit and, because no transaction command is assigned to it, outside the transaction. The
    ''' page then redirects to the listing.
    ''' </summary>
    Private Sub Procesa(ByVal TransaccionDB)
        TransaccionDB.commit()
        If TransaccionDB.Err = False Then
            Me.EliminaUsuarioImpresora()
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/PermisoBodega.aspx")
        Else
            Common_Class.DisplayError(Me, TransaccionDB.ErrorStr, False)
            Me.Rollback(TransaccionDB)
        End If
    End Sub

    ''' <summary>
    ''' Uses the query-string keys, not the text boxes, because it runs during deletion. The row is
    ''' deleted only when the lookup found it (Err not set).
    ''' </summary>
    Private Sub EliminaUsuarioImpresora()
        Dim UsuarioImpresoraWhs As New UsuarioImpresora_Class

        With UsuarioImpresoraWhs
            .IDUsuario = Trim(Me.Page.Request.QueryString.Get("IDUsuario"))
            .IDBodega = Trim(Me.Page.Request.QueryString.Get("IDBodega"))
            .SeleccionaProceso(UsuarioImpresora_Class.OpcionConsulta.SeleccionaXUsuarioBodega)
            If Not .Err Then
                .Elimina()
            End If
        End With
        UsuarioImpresoraWhs = Nothing
    End Sub

    ''' <summary>
    ''' Third delete step. It shares the transaction's command, so its work commits or rolls back
    ''' together with the earlier steps.
    ''' </summary>
    Private Sub EliminaUsuarioBodegaCompania(ByVal TransaccionDB)
        Dim UsuarioBodegaCompaniaWHS As New UsuarioBodegaCompania_Class

        With UsuarioBodegaCompaniaWHS
            .Comando = TransaccionDB.cmd
            .IDUsuario = Trim(Me.Page.Request.QueryString.Get("IDUsuario"))
            .IDBodega = Me.Page.Request.QueryString.Get("IDBodega")
            .EliminaXUsuarioBodega()

            If .Err = True Then
                Me.Rollback(TransaccionDB)
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Me.Procesa(TransaccionDB)
            End If
        End With
        UsuarioBodegaCompaniaWHS = Nothing
    End Sub

    ''' <summary>
    ''' Second delete step, run only after the warehouse permission itself was deleted; on success
    ''' it passes the same transaction on.
    ''' </summary>
    Private Sub EliminaPermisoNave(ByVal TransaccionDB)
        Dim PermisoNaveWHS As New PermisoNave_Class

        With PermisoNaveWHS
            .Comando = TransaccionDB.cmd
            .IDUsuario = Trim(Me.Page.Request.QueryString.Get("IDUsuario"))
            .IDBodega = Me.Page.Request.QueryString.Get("IDBodega")
            .EliminaXUsuarioBodega()

            If .Err = True Then
                Me.Rollback(TransaccionDB)
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Me.EliminaUsuarioBodegaCompania(TransaccionDB)
            End If
        End With
        PermisoNaveWHS = Nothing
    End Sub

    ''' <summary>
    ''' Entry point for deletion. It opens a transaction on the "strConnSQL" connection. Each object
    ''' below gets TransaccionDB.cmd, so all deletes happen in that one transaction. Order:
    ''' warehouse permission, then nave permissions, then user-warehouse-company rows, then commit.
    ''' </summary>
    Private Sub Elimina()
        Dim PermisoBodegaWHS As New PermisoBodega_Class
        Dim TransaccionDB
        TransaccionDB = General_Module.TipoTransaccionDB("strConnSQL")

        With PermisoBodegaWHS
            .Comando = TransaccionDB.cmd
            .IDUsuario = Trim(Me.Page.Request.QueryString.Get("IDUsuario"))
            .IDBodega = Me.Page.Request.QueryString.Get("IDBodega")
            .Elimina()

            If .Err = True Then
                Me.Rollback(TransaccionDB)
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Me.EliminaPermisoNave(TransaccionDB)
            End If
        End With
        PermisoBodegaWHS = Nothing
    End Sub

    Private Sub Inicializa()

        ' Clears the fields after a successful add so the form is ready for another pair.
        Me.txtIDUsuario.Text = Nothing
        Me.txtNombreUsuario.Text = Nothing
        Me.txtIDBodega.Text = Nothing
        Me.txtNombreBodega.Text = Nothing

    End Sub

    ''' <summary>
    ''' Inserts the permission from the text boxes; only on success does it save the printer choice
    ''' and reset the form, so a failed insert keeps the user's input.
    ''' </summary>
    Private Sub Actualiza()
        Dim PermisoBodegaWHS As New PermisoBodega_Class

        With PermisoBodegaWHS
            .IDUsuario = Trim(Me.txtIDUsuario.Text)
            .IDBodega = Me.txtIDBodega.Text
            .Agrega()
            If .Err = True Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Me.UsuarioImpresora()
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Me.Inicializa()
            End If
        End With
        PermisoBodegaWHS = Nothing

    End Sub

    ''' <summary>
    ''' Enforces the rule for non-administrative users: they may hold only one warehouse permission.
    ''' A count of 0 for the user allows the insert; any other count, such as 1, shows the error
    ''' instead.
    ''' </summary>
    Private Sub ValidaUsuario()
        Dim PermisoBodegaWHS As New PermisoBodega_Class
        Dim intCuentaRegistros As Double

        With PermisoBodegaWHS
            .IDUsuario = Trim(Me.txtIDUsuario.Text)
            ' The count is taken over all warehouses for the user, not only the one entered.
            intCuentaRegistros = .CuentaPorCondicion(PermisoBodega_Class.OpcionCuenta.CuentaPorUsuario)
            If .Err = True Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                If intCuentaRegistros = 0 Then
                    Me.Actualiza()
                Else
                    Common_Class.DisplayError(Me, "El usuario es de tipo operativo no puede tener permiso a más de una bodega", False)
                End If
            End If
        End With
        PermisoBodegaWHS = Nothing

    End Sub

    ''' <summary>
    ''' Looks up the user's type to decide whether the one-warehouse limit applies. Type 1
    ''' (Administrativo) skips the count check; every other type goes through ValidaUsuario.
    ''' </summary>
    Private Sub Usuario()
        Dim UsuarioWHS As New Usuario_Class

        With UsuarioWHS
            .IDUsuario = Trim(Me.txtIDUsuario.Text)
            .SeleccionaProceso()
            If .Err = True Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Select Case .IDTipoUsuario
                    Case TipoUsuario.Administrativo
                        Me.Actualiza()
                    Case Else
                        Me.ValidaUsuario()
                End Select
            End If
        End With
        UsuarioWHS = Nothing

    End Sub

    ''' <summary>
    ''' Replaces, rather than updates, the printer link for the user and warehouse in the text
    ''' boxes: any existing row is deleted, then a new one is added.
    ''' </summary>
    Private Sub UsuarioImpresora()
        Dim UsuarioImpresoraWhs As New UsuarioImpresora_Class

        With UsuarioImpresoraWhs

            .IDUsuario = Trim(Me.txtIDUsuario.Text)
            .IDBodega = Trim(Me.txtIDBodega.Text)
            .SeleccionaProceso(UsuarioImpresora_Class.OpcionConsulta.SeleccionaXUsuarioBodega)
            If Not .Err Then
                .Elimina()
            End If

            ' Set after SeleccionaProceso, which fills IDImpresora with the stored value, so the
            ' combo's choice is what gets inserted.
            .IDImpresora = Me.ddlIDImpresora.SelectedValue
            .Agrega()
            If .Err = True Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            End If

        End With
        UsuarioImpresoraWhs = Nothing

    End Sub

    ''' <summary>
    ''' Copies the loaded record, including the display names, into the form fields.
    ''' </summary>
    Private Sub AsignaControles(ByVal _PermisoBodega As PermisoBodega_Class)
        With _PermisoBodega
            Me.txtIDUsuario.Text = .IDUsuario
            Me.txtNombreUsuario.Text = .NombreUsuario
            Me.txtIDBodega.Text = .IDBodega
            Me.txtNombreBodega.Text = .NombreBodega
        End With
    End Sub

    ''' <summary>
    ''' Loads the existing record named by the query string; on error the fields stay as they were.
    ''' </summary>
    Private Sub refreshCampos()
        Dim PermisoBodegaWHS As New PermisoBodega_Class

        With PermisoBodegaWHS
            .IDUsuario = Trim(Me.Page.Request.QueryString.Get("IDUsuario"))
            .IDBodega = Me.Page.Request.QueryString.Get("IDBodega")
            .SeleccionaProceso()
            If .Err = True Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Me.AsignaControles(PermisoBodegaWHS)
            End If
        End With
        PermisoBodegaWHS = Nothing

    End Sub

    ''' <summary>
    ''' Edit-mode layout: the key fields become read-only and their lookup buttons are hidden, so
    ''' the pair cannot change. Delete stays enabled.
    ''' </summary>
    Private Sub InhabilitaModifica()
        Me.cmdAceptar.Disabled = True
        Me.cmdBorrar.Disabled = False
        Me.txtIDUsuario.ReadOnly = True
        Me.cmdUsuario.Visible = False
        Me.txtIDBodega.ReadOnly = True
        Me.cmdBodega.Visible = False
    End Sub

    ''' <summary>
    ''' Runs on every request. Any failed base check sends the user to the invalid-access page, so
    ''' the button checks below never run for them.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim SeguridadWHS As New Seguridad_Class

        If Me.Page.IsPostBack = True Then
            ' The security cookie is only removed on postbacks, never on first load.
            SeguridadWHS.EliminaCookie(Me.Page)
        End If

        If SeguridadWHS.Valida(User.Identity.Name, Session("Rol"), 1, 6, 9) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Both keys must differ from "0" to be treated as an existing record; this test is
            ' repeated in Page_Load and must stay consistent with it.
            If ((Me.Page.Request.QueryString.Get("IDUsuario") <> "0") And (Me.Page.Request.QueryString.Get("IDBodega") <> "0")) Then
                ' The fourth argument differs by mode (4 for an existing record, 2 for a new one)
                ' and decides whether Aceptar is shown.
                Me.cmdAceptar.Visible = SeguridadWHS.Valida(User.Identity.Name, Session("Rol"), 1, 6, 9, 4)
            Else
                Me.cmdAceptar.Visible = SeguridadWHS.Valida(User.Identity.Name, Session("Rol"), 1, 6, 9, 2)
            End If
            Me.cmdBorrar.Visible = SeguridadWHS.Valida(User.Identity.Name, Session("Rol"), 1, 6, 9, 3)
        End If
        SeguridadWHS = Nothing

    End Sub

    ''' <summary>
    ''' Fills the printer dropdown with the printers of the warehouse typed in txtIDBodega, so it
    ''' must run after that field is set.
    ''' </summary>
    Private Sub CargaComboImpresora()

        Dim ImpresoraWhs As New Impresora_Class

        With ImpresoraWhs

            .IDBodega = Me.txtIDBodega.Text
            .CargaComboConID(Me.ddlIDImpresora)

        End With

    End Sub


    ''' <summary>
    ''' Compared against the user type loaded in Usuario; only value 1 skips the one-warehouse
    ''' check.
    ''' </summary>
    Private Enum TipoUsuario
        Administrativo = 1
    End Enum

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Permission checks precede everything else so the redirect happens before any data is
        ' loaded.
        Call Me.ValidaPermisos()

        If Not Me.Page.IsPostBack Then


            Me.lblUsuario.Text = User.Identity.Name

            If ((Me.Page.Request.QueryString.Get("IDUsuario") <> "0") And (Me.Page.Request.QueryString.Get("IDBodega") <> "0")) Then
                Me.cmdAceptar.Value = "Modificar"
                Me.cmdActualizaImpresora.Visible = True
                Me.InhabilitaModifica()
                Me.refreshCampos()

                'Llena el combo de Impresoras
                If Me.txtIDBodega.Text <> Nothing Then
                    Dim UsuarioImpresoraWhs As New UsuarioImpresora_Class
                    ' The combo must be filled before the stored printer can be selected in it.
                    Me.CargaComboImpresora()
                    With UsuarioImpresoraWhs
                        .IDUsuario = Trim(Me.txtIDUsuario.Text)
                        .IDBodega = Trim(Me.txtIDBodega.Text)
                        .SeleccionaProceso(UsuarioImpresora_Class.OpcionConsulta.SeleccionaXUsuarioBodega)
                        If Not .Err Then
                            ' Selects the stored printer through Common_Class.BuscaEnCombo, only
                            ' when a user-printer row exists.
                            Me.ddlIDImpresora.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlIDImpresora, CStr(.IDImpresora))
                        End If
                    End With
                    UsuarioImpresoraWhs = Nothing
                End If
            End If
        End If
    End Sub

    Private Sub cmdActualizaImpresora_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActualizaImpresora.ServerClick
        ' Lets the printer be changed for an existing pair without re-adding the warehouse
        ' permission.
        Me.UsuarioImpresora()
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Me.Usuario()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Me.Elimina()
    End Sub

    ''' <summary>
    ''' Reloads the printer list only for a non-empty numeric warehouse id, so partial or invalid
    ''' input leaves the combo unchanged.
    ''' </summary>
    Protected Sub txtIDBodega_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIDBodega.TextChanged
        If Me.txtIDBodega.Text <> Nothing Then
            If IsNumeric(Me.txtIDBodega.Text) Then
                Me.CargaComboImpresora()
            End If
        End If
    End Sub


End Class
