Public Class Ubicacion_ABCBloque
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCapacidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBloqueo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBloqueo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDVolumen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVolumen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDGrupoUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreGrupo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUsoUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstado As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdNave As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdArea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdSector As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdPasillo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBloqueo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdVolumen As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdGrupo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUso As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEstado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtPosXi As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosYi As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosXf As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosYf As System.Web.UI.WebControls.TextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

#End Region

#Region "Added manual code"

    Private Enum TipoOperacion
        Agrega
        Modifica
        Elimina
    End Enum

    Private Enum EstadoUbicacion
        Libre = 1
    End Enum

    Private Enum Bloqueo
        SinBloqueo = 1
    End Enum

    Private Sub Inicializa()
        '
        ' Inicializa los controles de la forma.
        '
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

        txtPosXi.Text = Nothing
        txtPosYi.Text = Nothing
        txtPosXf.Text = Nothing
        txtPosYf.Text = Nothing

        txtIDUbicacion.Text = Nothing

        txtCapacidad.Text = Nothing

        txtIDBloqueo.Text = Nothing
        txtNombreBloqueo.Text = Nothing

        txtIDVolumen.Text = Nothing
        txtVolumen.Text = Nothing

        txtIDGrupoUbicacion.Text = Nothing
        txtNombreGrupo.Text = Nothing

        txtIDUsoUbicacion.Text = Nothing
        txtNombreUso.Text = Nothing

        txtIDTipoUbicacion.Text = Nothing
        txtNombreTipo.Text = Nothing

        txtIDEstadoUbicacion.Text = Nothing
        txtNombreEstado.Text = Nothing

        ' After a successful add the form is cleared and these defaults are put back, ready for
        ' the next block.
        InicializaForma()

    End Sub

    Private Sub AsignaPropiedades(ByVal _Ubicacion As Ubicacion_Class, ByVal _PosX As Integer, ByVal _PosY As Integer)
        '
        ' Recibe: Objeto de la clase a la cual se van a asignar las propiedades.
        ' Descripcion: Copia los valores leidos de la forma a las propiedades de la clase
        '
        Dim sTemp As String

        ' CType throws on empty or non-numeric text, so these id fields must be filled before
        ' saving.
        _Ubicacion.IDNave = CType(txtIDNave.Text, Long)
        _Ubicacion.IDArea = CType(txtIDArea.Text, Long)
        _Ubicacion.IDSector = CType(txtIDSector.Text, Long)

        ' The aisle id is stored uppercase and trimmed, so " a1 " and "A1" become the same aisle.
        sTemp = txtIDPasillo.Text
        sTemp = sTemp.ToUpper
        sTemp = Trim(sTemp)
        _Ubicacion.IDPasillo = sTemp

        _Ubicacion.IDLado = CType(txtIDLado.Text, Long)
        _Ubicacion.PosX = _PosX
        _Ubicacion.PosY = _PosY

        _Ubicacion.Capacidad = txtCapacidad.Text
        _Ubicacion.IDBloqueo = txtIDBloqueo.Text
        _Ubicacion.IDVolumen = txtIDVolumen.Text
        _Ubicacion.IDGrupoUbicacion = txtIDGrupoUbicacion.Text
        _Ubicacion.IDUsoUbicacion = txtIDUsoUbicacion.Text
        _Ubicacion.IDTipoUbicacion = txtIDTipoUbicacion.Text
        _Ubicacion.IDEstadoUbicacion = txtIDEstadoUbicacion.Text

    End Sub


    ''' <summary>
    ''' Looks up the id by coordinates in the warehouse typed in txtIDBodega. On error it shows the
    ''' message and returns 0, the default value of Long.
    ''' </summary>
    Private Function Ubicacion(ByVal _PosX As Integer, ByVal _PosY As Integer) As Long
        Dim _Ubicacion As New Ubicacion_Class

        AsignaPropiedades(_Ubicacion, _PosX, _PosY)
        _Ubicacion.IDBodega = CType(txtIDBodega.Text, Long)
        _Ubicacion.SeleccionaProceso(Ubicacion_Class.OpcionConsulta.PorCoordenadas)


        If _Ubicacion.Err Then
            Common_Class.DisplayError(Me, _Ubicacion.ErrorStr, False)
        Else
            Ubicacion = _Ubicacion.IDUbicacion
        End If

        _Ubicacion = Nothing
    End Function

    ''' <summary>
    ''' Returns the highest id in the warehouse plus one; for example, a highest id of 120 gives
    ''' 121. On error the text box keeps its previous value and that value is returned. If that
    ''' value is empty, the conversion throws.
    ''' </summary>
    Private Function Maximo() As Long
        Dim _Ubicacion As New Ubicacion_Class

        Dim c As Long

        _Ubicacion.IDBodega = CType(txtIDBodega.Text, Long)

        c = _Ubicacion.Maximo
        If _Ubicacion.Err Then
            Common_Class.DisplayError(Me, _Ubicacion.ErrorStr, False)
        Else
            txtIDUbicacion.Text = c + 1
        End If

        _Ubicacion = Nothing
        Return CType(txtIDUbicacion.Text, Long)
    End Function

    ''' <summary>
    ''' Called once per position with Fin "NO", then once more with Fin "SI" to end the transaction.
    ''' On failure the error is displayed and False is returned.
    ''' </summary>
    Private Function Actualiza(ByVal _PosX As Integer, ByVal _PosY As Integer, ByVal bTipoOperacion As TipoOperacion, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        '
        ' Descripcion: Lee los valores capturados en la forma y los asigna a las propiedades al objeto de la Clase que se va a procesar
        ' Recibe: Tipo de operacion a realizarse (Agrega, Modifica o Elimina).
        ' Regresa: TRUE si pudo realizar la operacion, False si hubo error.
        '
        Dim _Ubicacion As New Ubicacion_Class

        ' 1. Asigna los valores que se leen de la forma a las propiedades del Objeto de la Clase
        If _FinTransaccion = "NO" Then
            ' Reached only when Fin is "NO". On the closing call the object keeps its defaults and
            ' only ProcesaBloque runs.
            AsignaPropiedades(_Ubicacion, _PosX, _PosY)

            ' 2. Para la operacion Agrega obtiene el nuevo codigo de la ubicacion
            Select Case bTipoOperacion
                Case TipoOperacion.Agrega
                    If _FinTransaccion = "NO" Then
                        _Ubicacion.IDBodega = CType(txtIDBodega.Text, Long)
                        ' The first position gets its id from Maximo, which also writes it to
                        ' txtIDUbicacion; Maximo reads outside the block's transaction and does not
                        ' see its rows, so each later position takes the previous id plus one. After
                        ' a block the form shows the last id assigned.
                        If _InicioTransaccion = "SI" Then
                            _Ubicacion.IDUbicacion = Maximo()
                        Else
                            txtIDUbicacion.Text = CType(txtIDUbicacion.Text, Long) + 1
                            _Ubicacion.IDUbicacion = CType(txtIDUbicacion.Text, Long)
                        End If
                    End If
                Case TipoOperacion.Modifica
                    If _FinTransaccion = "NO" Then
                        ' For changes and deletes the warehouse comes from the query string, not
                        ' from the text box.
                        _Ubicacion.IDBodega = CType(Me.Page.Request.QueryString.Get("IDBodega"), Long)
                        _Ubicacion.IDUbicacion = Ubicacion(_PosX, _PosY)
                    End If
                Case TipoOperacion.Elimina
                    If _FinTransaccion = "NO" Then
                        _Ubicacion.IDBodega = CType(Me.Page.Request.QueryString.Get("IDBodega"), Long)
                        _Ubicacion.IDUbicacion = Ubicacion(_PosX, _PosY)
                    End If
                Case Else

            End Select
        End If

        _Ubicacion.ProcesaBloque(_InicioTransaccion, bTipoOperacion, _FinTransaccion, _TransaccionDB)
        If _Ubicacion.Err Then
            Common_Class.DisplayError(Me, _Ubicacion.ErrorStr, False)
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Processes every position of the rectangle PosXi..PosXf by PosYi..PosYf as one transaction. X
    ''' varies fastest inside each Y row. Example: X 1 to 3 and Y 1 to 2 gives six calls, (1,1)
    ''' (2,1) (3,1) (1,2) (2,2) (3,2), then a seventh call that closes the transaction.
    ''' </summary>
    Private Sub RecorrePosicion(ByVal bTipoOperacion As TipoOperacion)
        Dim PosXi, PosXf, PosYi, PosYf, i, j As Integer
        ' Only the first Actualiza call gets Inicio "SI". Every later call gets "NO", so the
        ' transaction is opened once.
        Dim Inicio As String = "SI"
        Dim Fin As String = "NO"
        ' Despite its name, Err holds True when the last Actualiza succeeded, and False before any
        ' call is made.
        Dim Err As Boolean = False

        ' TransaccionDB is passed ByRef through every call, so all positions and the closing call
        ' share the same object.
        Dim TransaccionDB As Object

        ' An empty or non-numeric coordinate throws here, before any position is processed.
        PosXi = CType(txtPosXi.Text, Integer)
        PosXf = CType(txtPosXf.Text, Integer)
        PosYi = CType(txtPosYi.Text, Integer)
        PosYf = CType(txtPosYf.Text, Integer)

        i = PosXi
        j = PosYi

        While PosYi <= PosYf
            While PosXi <= PosXf
                Err = Actualiza(i, j, bTipoOperacion, Inicio, Fin, TransaccionDB)

                If Err Then
                    Inicio = "NO"
                    Fin = "NO"
                    i = i + 1
                Else
                    Err = False
                    Exit While
                End If

                PosXi = PosXi + 1
            End While
            ' Resets X to the start of the next row, because the inner loop left PosXi past PosXf.
            PosXi = CType(txtPosXi.Text, Integer)
            i = PosXi
            j = j + 1
            PosYi = PosYi + 1
            If Not Err Then Exit While
        End While

        ' The closing call with Fin "SI" runs only if the last call succeeded. If the block is
        ' empty (an initial value greater than its final), no call is made, Err stays False and no
        ' message is shown.
        If Err Then
            Inicio = "NO"
            Fin = "SI"
            ' On this call Actualiza skips reading the form, so i and j, which are already past
            ' the block, are not stored.
            Err = Actualiza(i, j, bTipoOperacion, Inicio, Fin, TransaccionDB)
            If Err Then
                Select Case bTipoOperacion
                    Case TipoOperacion.Agrega
                        Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                        Inicializa()

                    Case TipoOperacion.Modifica
                        Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                        Response.Redirect("/LORSANIX/Catalogos/Ubicacion.aspx")

                    Case TipoOperacion.Elimina
                        Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
                        Response.Redirect("/LORSANIX/Catalogos/Ubicacion.aspx")

                    Case Else

                End Select
            End If
        End If


    End Sub

    Private Sub AsignaControles(ByVal _Ubicacion As Ubicacion_Class)
        '
        ' Recibe: Objeto de clase Ubicacion
        ' Descripcion: Asigna los datos de las propiedades del Objeto de Ubicacion a los controles de la forma
        '
        txtIDBodega.Text = _Ubicacion.IDBodega
        txtNombreBodega.Text = _Ubicacion.NombreBodega

        txtIDNave.Text = _Ubicacion.IDNave
        txtNombreNave.Text = _Ubicacion.NombreNave

        txtIDArea.Text = _Ubicacion.IDArea
        txtNombreArea.Text = _Ubicacion.NombreArea

        txtIDSector.Text = _Ubicacion.IDSector
        txtNombreSector.Text = _Ubicacion.NombreSector

        txtIDPasillo.Text = _Ubicacion.IDPasillo
        txtNombrePasillo.Text = _Ubicacion.NombrePasillo
        txtIDLado.Text = _Ubicacion.IDLado

        txtCapacidad.Text = _Ubicacion.Capacidad
        txtIDBloqueo.Text = _Ubicacion.IDBloqueo
        txtNombreBloqueo.Text = _Ubicacion.NombreBloqueo
        txtIDVolumen.Text = _Ubicacion.IDVolumen
        txtVolumen.Text = _Ubicacion.Volumen
        txtIDGrupoUbicacion.Text = _Ubicacion.IDGrupoUbicacion
        txtNombreGrupo.Text = _Ubicacion.NombreGrupo

        txtIDUsoUbicacion.Text = _Ubicacion.IDUsoUbicacion
        txtNombreUso.Text = _Ubicacion.NombreUso
        txtIDTipoUbicacion.Text = _Ubicacion.IDTipoUbicacion
        txtNombreTipo.Text = _Ubicacion.NombreTipo
        txtIDEstadoUbicacion.Text = _Ubicacion.IDEstadoUbicacion
        txtNombreEstado.Text = _Ubicacion.NombreEstado


    End Sub

    Private Sub refreshCampos()
        '		
        'Cuando se ha posteado la forma, resetea las propiedades del Objeto de la Clase de acuerdo a los valores de los controles
        '
        Dim _Ubicacion As New Ubicacion_Class

        ' Lee los campos que el formulario trajo de la página que lo mandó a llamar
        ' Estos valores vienen en el URL y se recuperan del arreglo REQUEST.QUERYSTRING
        _Ubicacion.IDBodega = CType(Me.Page.Request.QueryString.Get("IDBodega"), Long)
        _Ubicacion.IDUbicacion = Me.Page.Request.QueryString.Get("IDUbicacion")
        ' Loads the single location named in the query string so its values can be shown.
        _Ubicacion.SeleccionaProceso()


        If _Ubicacion.Err Then
            Common_Class.DisplayError(Me, _Ubicacion.ErrorStr, False)
        Else
            AsignaControles(_Ubicacion)
        End If

        _Ubicacion = Nothing
    End Sub


    Private Sub InhabilitaDetalle()
        '
        'Descripcion: Inhabilita las propiedades de los controles para desplegar en modo de solo lectura ( empleado cuando se hace una consulta )
        '				

        cmdAceptar.Visible = False
        cmdBorrar.Visible = False

        Common_Class.NoEditable(txtIDNave)
        cmdNave.Visible = False
        Common_Class.NoEditable(txtIDArea)
        cmdArea.Visible = False
        Common_Class.NoEditable(txtIDSector)
        cmdSector.Visible = False
        Common_Class.NoEditable(txtIDPasillo)
        cmdPasillo.Visible = False
        Common_Class.NoEditable(txtIDLado)
        cmdLado.Visible = False

        Common_Class.NoEditable(txtPosXi)
        Common_Class.NoEditable(txtPosYi)
        Common_Class.NoEditable(txtPosXf)
        Common_Class.NoEditable(txtPosYf)

        Common_Class.NoEditable(txtCapacidad)
        Common_Class.NoEditable(txtIDBloqueo)
        cmdBloqueo.Visible = False
        Common_Class.NoEditable(txtIDVolumen)
        cmdVolumen.Visible = False
        Common_Class.NoEditable(txtIDGrupoUbicacion)
        cmdGrupo.Visible = False
        Common_Class.NoEditable(txtIDUsoUbicacion)
        cmdUso.Visible = False
        Common_Class.NoEditable(txtIDTipoUbicacion)
        cmdTipo.Visible = False
        Common_Class.NoEditable(txtIDEstadoUbicacion)
        cmdEstado.Visible = False

    End Sub

    Private Sub InhabilitaModifica()
        '
        'Descripcion: Inhabilita las propiedades de los controles para desplegar en modo de solo lectura ( empleado cuando se hace una consulta )
        '
        cmdBorrar.Disabled = False

        ' In edit mode the warehouse and location ids cannot be changed. Detalle "SI" additionally
        ' makes the whole form read-only.
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False

        Common_Class.NoEditable(txtIDUbicacion)

        If Me.Page.Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        Else

        End If

    End Sub

    Private Sub InicializaForma()
        ' New blocks start with lock and status id 1, with their names looked up, so the user does
        ' not have to pick them.
        txtIDBloqueo.Text = CType(EstadoUbicacion.Libre, String)
        txtNombreBloqueo.Text = EntidadABC_Class.readIndex(CType(txtIDBloqueo.Text, Integer), EntidadABC_Class.Entidad.Bloqueo)

        txtIDEstadoUbicacion.Text = CType(EstadoUbicacion.Libre, String)
        txtNombreEstado.Text = EntidadC_Class.readIndex(CType(txtIDEstadoUbicacion.Text, Integer), EntidadC_Class.Entidad.EstadoUbicacion)

    End Sub

    Private Sub ValidaPermisos()
        '
        'Descripcion: Valida los permisos del usuario y activa los botones correspondientes
        '
        Dim ocSeguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            ocSeguridad.EliminaCookie(Me.Page)
        End If

        ' Valida si la acción que se está solicitando está permitida para el Rol del Usuario
        If Not ocSeguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 94) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Activa o inactiva los botones de acuerdo a las propiedades de cada usuario y al objeto de seguridad
            If Me.Page.Request.QueryString.Get("IDBodega") <> "0" And Me.Page.Request.QueryString.Get("IDUbicacion") <> "0" Then
                ' The accept button is checked against a different permission value for a change
                ' than for an add. Delete is checked separately below.
                cmdAceptar.Visible = ocSeguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 94, 4)
            Else
                cmdAceptar.Visible = ocSeguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 94, 2)
            End If

            cmdBorrar.Visible = ocSeguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 94, 3)
        End If

        ocSeguridad = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' Edit mode needs both query values to differ from "0". A missing value compares as an
            ' empty string, so it also counts as edit mode. cmdAceptar_ServerClick and
            ' ValidaPermisos apply the same rule.
            If Me.Page.Request.QueryString.Get("IDBodega") <> "0" And Me.Page.Request.QueryString.Get("IDUbicacion") <> "0" Then
                ' Despliega la informacion de la ubicacion que se mandó a llamar
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                InicializaForma()
            End If
        End If
    End Sub


    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        If Me.Page.Request.QueryString.Get("IDBodega") <> "0" And Me.Page.Request.QueryString.Get("IDUbicacion") <> "0" Then
            RecorrePosicion(TipoOperacion.Modifica)
        Else
            RecorrePosicion(TipoOperacion.Agrega)
        End If
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        RecorrePosicion(TipoOperacion.Elimina)
    End Sub


#End Region

End Class
