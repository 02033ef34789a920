' Web Forms page that adds, edits, views and deletes a single warehouse (Bodega) record, with each
' database operation delegated to Bodega_Class. Page_Load checks permissions first. On the first
' request, the IDBodega query value picks the mode: "0" means a new record, so the next free ID is
' proposed; any other value loads that record and locks the ID. The paired Aceptar and Borrar
' buttons post back to Actualiza or Elimina. Each method creates its own Bodega_Class instance and
' checks its Err and ErrorStr after every call.
Imports System.Web.UI.WebControls.WebControl
Public Class Bodega_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar ni mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Elimina()
        'Creamos un objeto de la clase y asignamos la propiedad de IDBodega
        Dim _Bodega As New Bodega_Class
        ' The record to delete comes only from the query string, not from the form's ID box.
        _Bodega.IDBodega = Trim(Request.QueryString.Get("IDBodega"))

        'Llamamos el método de Eliminar
        _Bodega.Elimina()

        'Verificar errores
        If _Bodega.Err Then
            Common_Class.DisplayError(Me, _Bodega.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            ' Returns to the warehouse list only on success; on error the user stays on this page.
            Response.Redirect("/LORSANIX/Catalogos/Bodega.aspx")
        End If

        _Bodega = Nothing
    End Sub

    ''' <summary>
    ''' Clears every input, including the ID box, so that after an add the form is ready for another
    ''' record.
    ''' </summary>
    Private Sub Inicializa()
        'Inicializamos los controles
        txtIDBodega.Text = Nothing
        txtNombre.Text = Nothing
        txtRazonSocial.Text = Nothing
        txtRFC.Text = Nothing
        txtNmonico.Text = Nothing
        txtCalleNumero.Text = Nothing
        txtColoniaPoblacion.Text = Nothing
        txtDelegacionMunicipio.Text = Nothing
        txtEstadoFederativo.Text = Nothing
        txtPais.Text = Nothing
        txtCodigoPostal.Text = Nothing
        txtLada.Text = Nothing
        txtTelefono1.Text = Nothing
        txtTelefono2.Text = Nothing
        txtFax.Text = Nothing
        txtCorreoElectronico.Text = Nothing
        txtContacto.Text = Nothing
        txtObservacion.Text = Nothing
        txtNota1.Text = Nothing
        txtNota2.Text = Nothing

    End Sub


    ''' <summary>
    ''' Copies the form into the object, trimming each value and passing it through
    ''' BuscaEliminaCadena with a single quote. CodigoPostal is the one field assigned without that
    ''' call. IDBodega is not set here; Actualiza sets it from a source that depends on the mode.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Bodega As Bodega_Class)

        _Bodega.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        _Bodega.RazonSocial = BuscaEliminaCadena("'", txtRazonSocial.Text.Trim)
        _Bodega.RFC = BuscaEliminaCadena("'", txtRFC.Text.Trim)
        _Bodega.Nmonico = BuscaEliminaCadena("'", txtNmonico.Text.Trim)
        _Bodega.CalleNumero = BuscaEliminaCadena("'", txtCalleNumero.Text.Trim)
        _Bodega.ColoniaPoblacion = BuscaEliminaCadena("'", txtColoniaPoblacion.Text.Trim)
        _Bodega.DelegacionMunicipio = BuscaEliminaCadena("'", txtDelegacionMunicipio.Text.Trim)
        _Bodega.EstadoFederativo = BuscaEliminaCadena("'", txtEstadoFederativo.Text.Trim)
        _Bodega.Pais = BuscaEliminaCadena("'", txtPais.Text.Trim)
        _Bodega.CodigoPostal = txtCodigoPostal.Text.Trim
        _Bodega.Lada = BuscaEliminaCadena("'", txtLada.Text.Trim)
        _Bodega.Telefono1 = BuscaEliminaCadena("'", txtTelefono1.Text.Trim)
        _Bodega.Telefono2 = BuscaEliminaCadena("'", txtTelefono2.Text.Trim)
        _Bodega.Fax = BuscaEliminaCadena("'", txtFax.Text.Trim)
        _Bodega.CorreoElectronico = BuscaEliminaCadena("'", txtCorreoElectronico.Text.Trim)
        _Bodega.Contacto = BuscaEliminaCadena("'", txtContacto.Text.Trim)
        ' The three notes are assigned only when not blank, so an empty box leaves the property at
        ' whatever Bodega_Class defaults to. Mid keeps at most the first 200 characters (100 for
        ' the notes), and this cut happens after BuscaEliminaCadena.
        If txtObservacion.Text.Trim <> Nothing Then _Bodega.Observacion = Mid(BuscaEliminaCadena("'", txtObservacion.Text.Trim), 1, 200)
        If txtNota1.Text.Trim <> Nothing Then _Bodega.Nota1 = Mid(BuscaEliminaCadena("'", txtNota1.Text.Trim), 1, 100)
        If txtNota2.Text.Trim <> Nothing Then _Bodega.Nota2 = Mid(BuscaEliminaCadena("'", txtNota2.Text.Trim), 1, 100)

    End Sub


    Private Sub Actualiza()
        'Crear un objeto de la clase
        Dim _Bodega As New Bodega_Class

        'Asignar las propiedades
        AsignaPropiedades(_Bodega)

        ' A query value of "0" means insert; any other value means update the record named in the
        ' query string.
        If Request.QueryString.Get("IDBodega") = "0" Then
            Dim iCuenta, iAutorizados As Integer
            iAutorizados = Licencia_Class.licUsuarios() ' Cantidad de usuarios Autorizados en la licencia
            ' The insert is allowed only if the table after the insert would still be within the
            ' licence limit. For example, with licUsuarios returning 3 and Cuenta returning 3,
            ' iCuenta is 4 and the add is refused.
            iCuenta = _Bodega.Cuenta() + 1 ' Cantidad de registros en la tabla + 1
            ' Checked before the comparison so that a failed count cannot be mistaken for a valid
            ' number.
            If _Bodega.Err Then
                Common_Class.DisplayError(Me, _Bodega.ErrorStr, False)
                Exit Sub
            End If
            If iCuenta <= iAutorizados Then
                Try
                    ' On insert, the ID is taken from the editable text box. CLng throws
                    ' InvalidCastException on empty or non-numeric text and OverflowException on
                    ' values outside Long, and both abort before Agrega runs.
                    _Bodega.IDBodega = CLng(Trim(txtIDBodega.Text))
                Catch ex As InvalidCastException
                    Common_Class.DisplayError(Me, "La clave de la bodega debe ser un valor numérico", False)
                    Exit Sub
                Catch ex As OverflowException
                    Common_Class.DisplayError(Me, "La clave de la bodega debe ser un valor numérico", False)
                    Exit Sub
                End Try


                'Llamar el método Agrega
                _Bodega.Agrega()
            Else
                Common_Class.DisplayError(Me, "La licencia con la que se cuenta solo permite un numero maximo de bodegas igual a " & iAutorizados.ToString, False)
                Exit Sub
            End If
        Else
            _Bodega.IDBodega = Trim(Request.QueryString.Get("IDBodega"))
            'LLamamos el método de Modifica
            _Bodega.Modifica()
        End If

        If _Bodega.Err Then
            Common_Class.DisplayError(Me, _Bodega.ErrorStr, False)
        Else
            ' After a successful insert the page stays open, clears the form and proposes the next
            ' ID. A successful update returns to the list instead.
            If Request.QueryString.Get("IDBodega") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
                Maximo()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/Bodega.aspx")
            End If
        End If

        'Asignamos el objeto a nothing
        _Bodega = Nothing

    End Sub


    ''' <summary>
    ''' Mirror of AsignaPropiedades in the other direction, but it also fills the ID box and copies
    ''' values unchanged.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Bodega As Bodega_Class)

        txtIDBodega.Text = _Bodega.IDBodega
        txtNombre.Text = _Bodega.Nombre
        txtRazonSocial.Text = _Bodega.RazonSocial
        txtRFC.Text = _Bodega.RFC
        txtNmonico.Text = _Bodega.Nmonico
        txtCalleNumero.Text = _Bodega.CalleNumero
        txtColoniaPoblacion.Text = _Bodega.ColoniaPoblacion
        txtDelegacionMunicipio.Text = _Bodega.DelegacionMunicipio
        txtEstadoFederativo.Text = _Bodega.EstadoFederativo
        txtPais.Text = _Bodega.Pais
        txtCodigoPostal.Text = _Bodega.CodigoPostal
        txtLada.Text = _Bodega.Lada
        txtTelefono1.Text = _Bodega.Telefono1
        txtTelefono2.Text = _Bodega.Telefono2
        txtFax.Text = _Bodega.Fax
        txtCorreoElectronico.Text = _Bodega.CorreoElectronico
        txtContacto.Text = _Bodega.Contacto
        txtObservacion.Text = _Bodega.Observacion
        txtNota1.Text = _Bodega.Nota1
        txtNota2.Text = _Bodega.Nota2


    End Sub


    ''' <summary>
    ''' Proposes a new ID as the current maximum plus one, for example Maximo returning 12 puts 13
    ''' in the box. The user can still overwrite it, since the box stays editable in insert mode.
    ''' </summary>
    Private Sub Maximo()
        'Crear el objeto de la clase
        Dim _Bodega As New Bodega_Class

        'Asignar el método de maximo a una variable
        Dim l As Long
        l = _Bodega.Maximo()

        'Validamos si hubo error
        If _Bodega.Err Then
            Common_Class.DisplayError(Me, _Bodega.ErrorStr, False)
        Else
            'Concatenamos el resultado con el control de ID
            txtIDBodega.Text = l + 1
        End If

        _Bodega = Nothing
    End Sub

    Private Sub refreshCampos()
        'Crear el objeto de la clase
        Dim _Bodega As New Bodega_Class
        ' Loads the record named in the query string; the form is filled only if the load reported
        ' no error.
        _Bodega.IDBodega = Trim(Request.QueryString.Get("IDBodega"))
        _Bodega.SeleccionaProceso()

        'Verificar errores
        If _Bodega.Err Then
            Common_Class.DisplayError(Me, _Bodega.ErrorStr, False)
        Else
            AsignaControles(_Bodega)
        End If

        _Bodega = Nothing
        'La clave ID (Autonumerico) no es editable
    End Sub

    ''' <summary>
    ''' Read-only mode. It hides both pairs of action buttons, overriding the visibility
    ''' ValidaPermisos set earlier in Page_Load, and locks every data field.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.visible = False
        cmdAceptar1.visible = False
        cmdBorrar.visible = False
        cmdBorrar1.visible = False
        Common_Class.NoEditable(txtNombre)
        Common_Class.NoEditable(txtRazonSocial)
        Common_Class.NoEditable(txtRFC)
        Common_Class.NoEditable(txtNmonico)
        Common_Class.NoEditable(txtCalleNumero)
        Common_Class.NoEditable(txtColoniaPoblacion)
        Common_Class.NoEditable(txtDelegacionMunicipio)
        Common_Class.NoEditable(txtEstadoFederativo)
        Common_Class.NoEditable(txtPais)
        Common_Class.NoEditable(txtCodigoPostal)
        Common_Class.NoEditable(txtLada)
        Common_Class.NoEditable(txtTelefono1)
        Common_Class.NoEditable(txtTelefono2)
        Common_Class.NoEditable(txtFax)
        Common_Class.NoEditable(txtCorreoElectronico)
        Common_Class.NoEditable(txtContacto)
        Common_Class.NoEditable(txtObservacion)
        Common_Class.NoEditable(txtNota1)
        Common_Class.NoEditable(txtNota2)

    End Sub

    ''' <summary>
    ''' Runs only for existing records. The ID is locked because it identifies the row being edited.
    ''' </summary>
    Private Sub InhabilitaModifica()
        '' Si la consulta es de detalle, solo se muestra el botón de regresar, el resto se inhabilita
        cmdBorrar.Disabled = False
        cmdBorrar1.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        ' Detail mode is requested with Detalle=SI and further removes editing and deleting.
        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If
        'Poner los datos no editables
    End Sub

    ''' <summary>
    ''' Runs on every request, before any other Page_Load work, so a user without access is
    ''' redirected before data is loaded.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class
        If Page.IsPostBack Then
            ' On postbacks only, EliminaCookie is called before the access check.
            _Seguridad.EliminaCookie(Page)
        End If
        ' The first check, with only the arguments 1, 5, 38, decides access to the page. The same
        ' call with an extra fourth value then gates each button.
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 38) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Request.QueryString.Get("IDBodega") <> "0" Then
                ' The save button's gate uses the value 4 when editing and 2 when inserting, so it
                ' depends on the mode.
                cmdAceptar.visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 38, 4)
                cmdAceptar1.visible = cmdAceptar.visible
            Else 'Si es Nuevo se puede escribir
                cmdAceptar.visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 38, 2)
                cmdAceptar1.visible = cmdAceptar.visible
            End If
            ' The delete buttons use the value 3 in both modes.
            cmdBorrar.visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 38, 3)
            cmdBorrar1.visible = cmdBorrar.visible
        End If
        _Seguridad = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Mode setup runs only on the first request; on postbacks the control values survive and
        ' the click handlers do the work.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            If Request.QueryString.Get("IDBodega") <> "0" Then
                ' Relabels both save buttons, since the same handler serves insert and update.
                cmdAceptar.Value = "Modificar"
                cmdAceptar1.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                Maximo()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both save buttons share one handler, and Actualiza decides insert or update from the query
    ''' string.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick, cmdAceptar1.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Both delete buttons share one handler that deletes the record named in the query string.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick, cmdBorrar1.ServerClick
        Elimina()
    End Sub

End Class
