' Runs a step-by-step handheld workflow that moves stock from an origin location to a destination
' location and links it to a container for a chosen destination. Each step is a mobile form, and
' the current step name ("FormaActual") and each value entered are stored per user through
' VariablesRF_Class, so the sequence survives postbacks and re-entry. Every button handler first
' checks through _ValidaForma that the stored step matches its own form, then writes the next step
' name and switches ActiveForm. Cancel handlers delete the value written by the previous step and
' go back one form. The last accept calls Traspaso, which splits pallets as needed, transfers them
' and links the container.
Imports System.Web.UI.MobileControls

Public Class ra_AsociaContenedorXDestino
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Created again on every Page_Load, so addCommand can attach it to the destinations list on
    ''' postbacks as well as on the first request.
    ''' </summary>
    Public cmdSelDestino As System.Web.UI.MobileControls.ObjectListCommand
    ''' <summary>
    ''' Shared error text: Traspaso, TraspasoConjunto and DividirConjunto set it on failure, and
    ''' Traspaso copies it to the error label before returning.
    ''' </summary>
    Private MensajeError As String = Nothing

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        Dim Variable As New VariablesRF_Class
        ' The command name "Seleccionar" is what olDestinos_command checks for when an item is
        ' chosen.
        cmdSelDestino = New System.Web.UI.MobileControls.ObjectListCommand("Seleccionar", "Seleccionar")
        ' Setup and resume logic runs only on the first request; postbacks are handled by the
        ' button events, which do their own sequence checks.
        If Not Page.IsPostBack Then


            'Valida permisos de usuario.
            If ValidaPermisos(True) Then
                ' If the user's stored URL points to a different page, that other process is still
                ' open, so the user is sent back to it instead of starting this one.
                Variable.SeleccionaProceso(User.Identity.Name, "URL")
                If Variable.Err = False And Variable.Valor <> Nothing Then
                    If Variable.Valor <> "/LORSANIX/Radio/Contenedor/ra_AsociaContenedorXDestino.aspx" Then
                        RedirectToMobilePage(Variable.Valor)
                    End If
                End If
                ' Records this page as the user's current process, which _ValidaForma and
                ' _errorResume later compare against.
                Variable.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/Contenedor/ra_AsociaContenedorXDestino.aspx")
                'Obtiene la bodega del usuario y el rol del usuario si inicio sesión.
                If _usuarioBodega() Then
                    Variable.SeleccionaProceso(User.Identity.Name, "FormaActual")
                    ' SE ENCUENTRA EN PROCESO
                    If Variable.Err = False Then
                        _ActivaPantalla(Variable.Valor)
                        errorResume()
                    Else
                        Variable.Escribe(User.Identity.Name, "FormaActual", "frmSelUbicacionOrigen")
                        ActiveForm = frmSelUbicacionOrigen
                    End If
                Else
                    ' Setting the step to "Menu" makes a later resume through _ActivaForma or
                    ' errorResume call _goBack.
                    Variable.Escribe(User.Identity.Name, "FormaActual", "Menu")
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmNoAcceso
            End If
        End If

        ' Runs on every request, postback or not, against whatever form ended up active.
        AsignaEstiloRF(ActiveForm)
    End Sub

#Region "Funciones"

#End Region

#Region "Pantalla Seleccion de Ubicacion"

    ''' <summary>
    ''' First step: checks that the typed origin location exists in the user's warehouse and holds
    ''' stock. If so, it stores the location as "IDUbicacion" and moves to the product screen.
    ''' </summary>
    Public Sub cmdAceptaUbicacionOrigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MsgError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim TextUbicacion As TextBox = CType(PanelSelUbicacionOrigen.Content.FindControl("txtIDUbicacionOrigen"), TextBox)
        Dim Variable As New VariablesRF_Class
        Dim Ubicacion As New Ubicacion_Class
        Dim IDBodega As Long

        If _ValidaForma("frmSelUbicacionOrigen") Then
            If IsNumeric(TextUbicacion.Text.Trim()) Then
                IDBodega = CLng(Variable.ObtieneValor(User.Identity.Name, "IDBodega"))


                ' The warehouse ID is read as Long but narrowed to Integer here, matching the
                ' types the location and pallet classes are given.
                Ubicacion.IDBodega = CInt(IDBodega)
                Ubicacion.IDUbicacion = CLng(TextUbicacion.Text.Trim())
                Ubicacion.SeleccionaProceso()
                If Not Ubicacion.Err Then

                    Dim IDUbicacion As Long
                    IDUbicacion = CLng(TextUbicacion.Text.Trim())
                    Dim IDProducto As String = Nothing
                    ' Passing no product only checks that the location has rows; the destinations
                    ' list is not bound on this call.
                    If _ConsultaPallet(IDBodega, IDUbicacion, IDProducto) Then
                        Variable.Escribe(User.Identity.Name, "IDUbicacion", TextUbicacion.Text.Trim())
                        Variable.Escribe(User.Identity.Name, "FormaActual", "frmSelProducto")
                        ActiveForm = frmSelProducto

                    Else
                        ActiveForm = frmError
                    End If
                Else
                    MsgError.Text = Ubicacion.ErrorStr
                    ActiveForm = frmError
                End If
            Else
                MsgError.Text = "La ubicacion debe ser numerica"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        ' The input is cleared on every path, so returning to this screen shows an empty box.
        TextUbicacion.Text = Nothing
        Ubicacion = Nothing
        Variable = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling at the first step abandons the whole process: _goBack deletes all of the user's
    ''' stored variables and returns to the menu.
    ''' </summary>
    Public Sub cmdCancelaUbicacionOrigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSelUbicacionOrigen") Then
            _goBack()
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Queries pallet rows by warehouse, company (from Session "Cia"), location and product,
    ''' grouped by destination. It returns True when at least one row exists. When a product is
    ''' given (not Nothing or empty), the rows are also bound to the destinations list for the
    ''' destination screen. On failure it writes the reason to the error label, and the caller only
    ''' switches to the error form.
    ''' </summary>
    Private Function _ConsultaPallet(ByRef _IDBodega As Long, ByRef _IDUbicacion As Long, Optional ByRef _IDProducto As String = Nothing) As Boolean
        Dim ListaDestinos As ObjectList = CType(PanelSelDestino.Content.FindControl("olDestinos"), ObjectList)
        Dim MsgError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Conjunto As New Conjunto_Class
        Dim ResultadoConsulta As DataSet
        Dim Resultado As Boolean = False

        Conjunto.IDBodega = CInt(_IDBodega)
        Conjunto.IDCompania = CInt(CLng(Session("Cia")))
        Conjunto.IDProducto = _IDProducto
        Conjunto.IDUbicacion = _IDUbicacion
        ResultadoConsulta = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorUbicacionPorProductoPorDestino)

        If Not Conjunto.Err Then
            ' Only the first table of the result is checked; zero rows means the location holds no
            ' matching stock.
            If ResultadoConsulta.Tables(0).Rows.Count > 0 Then

                If _IDProducto <> Nothing Then

                    ListaDestinos.DataSource = ResultadoConsulta
                    ListaDestinos.DataBind()
                End If
                Resultado = True
            Else
                MsgError.Text = "La ubicación no contiene inventario en la bodega"
            End If
        Else
            MsgError.Text = Conjunto.ErrorStr
        End If

        Conjunto = Nothing

        ' The result set is disposed here, so the list keeps only what DataBind already copied out
        ' of it.
        If ResultadoConsulta IsNot Nothing Then
            ResultadoConsulta.Dispose()
            ResultadoConsulta = Nothing
        End If

        Return Resultado
    End Function

#End Region

#Region "Pantalla Producto"

    ''' <summary>
    ''' Validates the typed product against the company, then confirms that the stored origin
    ''' location holds that product. On success it fills the product labels on the destination
    ''' screen, stores "IDProducto" and moves to destination selection.
    ''' </summary>
    Public Sub cmdAceptaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MsgError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim TextProducto As TextBox = CType(panelSelProducto.Content.FindControl("txtIDProducto"), TextBox)
        Dim LabelSelProducto As Label = CType(PanelSelDestino.Content.FindControl("lblIDProducto"), Label)
        Dim LabelSelNombre As Label = CType(PanelSelDestino.Content.FindControl("lblNombreProducto"), Label)
        Dim Variable As New VariablesRF_Class
        Dim Producto As New Producto_Class
        Dim ProductoEncontrado As String

        If _ValidaForma("frmSelProducto") Then

            Dim IDBodega As Long = CLng(Variable.ObtieneValor(User.Identity.Name, "IDBodega"))
            Dim IDUbicacion As Long = CLng(Variable.ObtieneValor(User.Identity.Name, "IDUbicacion"))

            ' ValidaProducto returns the resolved product code through ProductoEncontrado, and
            ' that code, not the raw text, is used for the pallet query and stored.
            If Producto.ValidaProducto(CLng(Session("Cia")), TextProducto.Text, ProductoEncontrado, False) Then
                If _ConsultaPallet(IDBodega, IDUbicacion, ProductoEncontrado) Then
                    LabelSelProducto.Text = Producto.IDProducto
                    LabelSelNombre.Text = Producto.Nombre
                    Variable.Escribe(User.Identity.Name, "IDProducto", ProductoEncontrado)
                    Variable.Escribe(User.Identity.Name, "FormaActual", "frmSelDestino")
                    ActiveForm = frmSelDestino

                Else
                    ActiveForm = frmError
                End If
            Else
                MsgError.Text = "El producto es incorrecto o no existe"
                ActiveForm = frmError

            End If


        Else
            ActiveForm = frmError
        End If

        TextProducto.Text = Nothing
        Producto = Nothing
        Variable = Nothing
    End Sub

    ''' <summary>
    ''' Steps back from product to origin location by deleting the stored "IDUbicacion" that the
    ''' origin step wrote.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variable As New VariablesRF_Class

        If _ValidaForma("frmSelProducto") Then
            Variable.IDUsuario = User.Identity.Name
            Variable.NombreVariable = "IDUbicacion"
            Variable.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            Variable.Escribe(User.Identity.Name, "FormaActual", "frmSelUbicacionOrigen")
            ActiveForm = frmSelUbicacionOrigen
        Else
            ActiveForm = frmError
        End If

        Variable = Nothing
    End Sub

#End Region

#Region "Pantalla Selección de Destino"

    ''' <summary>
    ''' Steps back from destination to product by deleting the stored "IDProducto".
    ''' </summary>
    Public Sub cmdCancelarDestino_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variable As New VariablesRF_Class

        If _ValidaForma("frmSelDestino") Then

            Variable.IDUsuario = User.Identity.Name
            Variable.NombreVariable = "IDProducto"
            Variable.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            Variable.Escribe(User.Identity.Name, "FormaActual", "frmSelProducto")
            ActiveForm = frmSelProducto
        Else
            ActiveForm = frmError
        End If

        Variable = Nothing

    End Sub


    ''' <summary>
    ''' Handles the list's show-commands event by adding the single "Seleccionar" command for the
    ''' item being shown.
    ''' </summary>
    Public Sub addCommand(ByVal sender As [Object], ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olDestinos As ObjectList = CType(PanelSelDestino.Content.FindControl("olDestinos"), ObjectList)
        olDestinos.Commands.Add(cmdSelDestino)
    End Sub

    ''' <summary>
    ''' Reads the chosen row by field position: 0 is the destination name shown, 1 is stored as
    ''' "IDDestino", 2 and 3 fill the product labels, and 4 pre-fills the quantity box. Changing the
    ''' column order of the pallet query changes these positions.
    ''' </summary>
    Public Sub olDestinos_command(ByVal sender As [Object], ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim NombreDestino As Label = CType(panelSolCantidad.Content.FindControl("lblNombreDestino"), Label)
        Dim SelProducto As Label = CType(panelSolCantidad.Content.FindControl("lblIDProducto"), Label)
        Dim NombreSelProducto As Label = CType(panelSolCantidad.Content.FindControl("lblNombreProducto"), Label)
        Dim TextCantidad As TextBox = CType(panelSolCantidad.Content.FindControl("txtCantidad"), TextBox)
        Dim Variable As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            ' Get the selected item.
            NombreDestino.Text = Trim(e.ListItem(0))
            SelProducto.Text = Trim(e.ListItem(2))
            NombreSelProducto.Text = Trim(e.ListItem(3))
            TextCantidad.Text = Trim(e.ListItem(4))
            Variable.Escribe(User.Identity.Name, "IDDestino", Trim(e.ListItem(1)))
            Variable.Escribe(User.Identity.Name, "FormaActual", "frmSolCantidad")
            ActiveForm = frmSolCantidad
        End If

        Variable = Nothing
    End Sub

#End Region

#Region "Pantalla Solicitud de Cantidad"

    ''' <summary>
    ''' Accepts any text that IsNumeric allows, such as "12" or "2.5", and stores it as text under
    ''' "Cantidad"; Traspaso later reads it back with CDbl.
    ''' </summary>
    Public Sub cmdAceptaCantidad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MsgError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim TextCantidad As TextBox = CType(panelSolCantidad.Content.FindControl("txtCantidad"), TextBox)
        Dim Variable As New VariablesRF_Class

        If _ValidaForma("frmSolCantidad") Then
            If IsNumeric(TextCantidad.Text) Then
                Variable.Escribe(User.Identity.Name, "Cantidad", TextCantidad.Text)
                Variable.Escribe(User.Identity.Name, "FormaActual", "frmSelUbicacionDestino")
                ActiveForm = frmSelUbicacionDestino
            Else
                MsgError.Text = "La cantidad debe ser numerica"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        TextCantidad.Text = Nothing
        Variable = Nothing
    End Sub

    ''' <summary>
    ''' Steps back from quantity to destination by deleting the stored "IDDestino".
    ''' </summary>
    Public Sub cmdCancelaCantidad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variable As New VariablesRF_Class

        If _ValidaForma("frmSolCantidad") Then
            Variable.IDUsuario = User.Identity.Name
            Variable.NombreVariable = "IDDestino"
            Variable.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            Variable.Escribe(User.Identity.Name, "FormaActual", "frmSelDestino")
            ActiveForm = frmSelDestino
        Else
            ActiveForm = frmError
        End If

        Variable = Nothing
    End Sub

#End Region

#Region "Pantalla Seleccion de Ubicacion Destino"

    ''' <summary>
    ''' The destination location must be numeric, must differ from the stored origin location and
    ''' must exist in the warehouse. Only then is it stored as "IDUbicacionDestino" and the
    ''' container screen opened. For example, origin 105 with a typed destination of 105 is rejected
    ''' before any lookup runs.
    ''' </summary>
    Public Sub cmdAceptaUbicacionDestino_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MsgError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim TextUbicacion As TextBox = CType(panelSelUbicacionDestino.Content.FindControl("txtIDUbicacionDestino"), TextBox)
        Dim Variable As New VariablesRF_Class
        Dim Ubicacion As New Ubicacion_Class


        If _ValidaForma("frmSelUbicacionDestino") Then

            If IsNumeric(TextUbicacion.Text) Then
                If CLng(TextUbicacion.Text.Trim()) <> CLng(Variable.ObtieneValor(User.Identity.Name, "IDUbicacion")) Then

                    Dim IDBodega As Long = CLng(Variable.ObtieneValor(User.Identity.Name, "IDBodega"))

                    Ubicacion.IDBodega = CInt(IDBodega)
                    Ubicacion.IDUbicacion = CLng(TextUbicacion.Text.Trim())
                    Ubicacion.SeleccionaProceso()
                    If Not Ubicacion.Err Then
                        Variable.Escribe(User.Identity.Name, "IDUbicacionDestino", TextUbicacion.Text.Trim())
                        Variable.Escribe(User.Identity.Name, "FormaActual", "frmSelContenedor")
                        ActiveForm = frmSelContenedor
                    Else
                        MsgError.Text = Ubicacion.ErrorStr
                        ActiveForm = frmError
                    End If
                Else
                    MsgError.Text = "Debe ser diferente a la ubicacion origen a la destino"
                    ActiveForm = frmError
                End If

            Else
                MsgError.Text = "La ubicacion debe ser numerica"
                ActiveForm = frmError
            End If

        Else
            ActiveForm = frmError
        End If

        TextUbicacion.Text = Nothing
        Ubicacion = Nothing
        Variable = Nothing
    End Sub

    ''' <summary>
    ''' Steps back from destination location to quantity by deleting the stored "Cantidad".
    ''' </summary>
    Public Sub cmdCancelaUbicacionDestino_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variable As New VariablesRF_Class

        If _ValidaForma("frmSelUbicacionDestino") Then
            Variable.IDUsuario = User.Identity.Name
            Variable.NombreVariable = "Cantidad"
            Variable.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            Variable.Escribe(User.Identity.Name, "FormaActual", "frmSolCantidad")
            ActiveForm = frmSolCantidad
        Else
            ActiveForm = frmError
        End If

        Variable = Nothing
    End Sub

#End Region

#Region "Pantalla de Contenedor"

    ''' <summary>
    ''' Last step: validates the container, then reads every stored value from the earlier steps and
    ''' runs the transfer. On success it deletes the per-transfer values but keeps "IDBodega" and
    ''' "IDUbicacion". The user then returns to the product screen and can move another product from
    ''' the same origin.
    ''' </summary>
    Public Sub cmdAceptaContenedor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MsgError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim TextContenedor As TextBox = CType(panelSelContenedor.Content.FindControl("txtIDContenedor"), TextBox)
        Dim Variable As New VariablesRF_Class

        Dim IDBodega As Long
        Dim IDUbicacionOrigen As Long
        Dim IDUbicacionDestino As Long
        Dim IDProducto As String
        Dim IDDestino As String
        Dim Cantidad As Double
        ' The container text is captured before the input is cleared at the end of the handler.
        Dim ContenedorNuevo As String = TextContenedor.Text
        If _ValidaForma("frmSelContenedor") Then
            If _ValidaContenedor() Then
                'Obtiene los valores para realizar el traspaso.
                IDBodega = CLng(Variable.ObtieneValor(User.Identity.Name, "IDBodega"))
                IDUbicacionOrigen = CLng(Variable.ObtieneValor(User.Identity.Name, "IDUbicacion"))
                IDUbicacionDestino = CLng(Variable.ObtieneValor(User.Identity.Name, "IDUbicacionDestino"))
                IDProducto = Variable.ObtieneValor(User.Identity.Name, "IDProducto")
                IDDestino = Variable.ObtieneValor(User.Identity.Name, "IDDestino")
                Cantidad = CDbl(Variable.ObtieneValor(User.Identity.Name, "Cantidad"))
                ' Traspaso takes its arguments ByRef and reduces the quantity it is given, so
                ' Cantidad no longer holds the requested amount after this call.
                If Traspaso(IDBodega, IDProducto, Cantidad, IDUbicacionOrigen, IDUbicacionDestino, ContenedorNuevo, IDDestino) Then
                    Variable.IDUsuario = User.Identity.Name
                    Variable.NombreVariable = "IDUbicacionDestino"
                    Variable.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)

                    Variable.NombreVariable = "Cantidad"
                    Variable.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)

                    Variable.NombreVariable = "IDDestino"
                    Variable.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
                    Variable.NombreVariable = "IDProducto"
                    Variable.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)

                    Variable.Escribe(User.Identity.Name, "FormaActual", "frmSelProducto")
                    ActiveForm = frmSelProducto
                Else
                    ActiveForm = frmError
                End If
            Else

                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        TextContenedor.Text = Nothing
        Variable = Nothing
    End Sub

    ''' <summary>
    ''' Steps back from container to destination location by deleting the stored
    ''' "IDUbicacionDestino".
    ''' </summary>
    Public Sub cmdCancelaContenedor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Variable As New VariablesRF_Class

        If _ValidaForma("frmSelContenedor") Then
            Variable.IDUsuario = User.Identity.Name
            Variable.NombreVariable = "IDUbicacionDestino"
            Variable.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            Variable.Escribe(User.Identity.Name, "FormaActual", "frmSelUbicacionDestino")
            ActiveForm = frmSelUbicacionDestino
        Else
            ActiveForm = frmError
        End If

        Variable = Nothing
    End Sub

    ''' <summary>
    ''' A container passes only if all of these hold: its text is not blank, ConsultaContenedor
    ''' reports no error, it has no row in HistTransConjunto, and any current Conjunto row for it
    ''' carries the same IDDestino the user chose. Each failure writes its own message to the error
    ''' label and returns False.
    ''' </summary>
    Private Function _ValidaContenedor() As Boolean
        Dim TextContenedor As TextBox = CType(panelSelContenedor.Content.FindControl("txtIDContenedor"), TextBox)
        Dim MsgError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim ContenedorBO As New AsociaContenedor_Class
        Dim resp As Boolean = False
        Dim Variable As New VariablesRF_Class
        Dim _LogicaDB As New DBNew_Class

        If Trim(TextContenedor.Text) <> Nothing Then

            ContenedorBO.ConsultaContenedor(Trim(TextContenedor.Text))

            If ContenedorBO.Err = False Then
                ' El contenedor existe y esta vacío
                ' Validacion que el contenedor no haya sido utilizado 
                Dim sConsulta As String = "SELECT TOP 1 * FROM HistTransConjunto(NOLOCK)WHERE IDContenedor='" + Replace(Trim(TextContenedor.Text), "'", "''") + "'"
                Dim ds As DataSet = _LogicaDB.ObtienConsulta(sConsulta)
                If ds.Tables.Count > 0 Then
                    ' Any existing history row for the container means it was already used, so it
                    ' is rejected even if it is empty now.
                    If ds.Tables(0).Rows.Count = 0 Then
                        'Verifica que el contendor disponible pertenezca al IDDestino
                        sConsulta = "SELECT TOP 1 IDDestino FROM Conjunto(NOLOCK)WHERE IDContenedor='" + Replace(Trim(TextContenedor.Text), "'", "''") + "'"
                        Dim resultado As String = _LogicaDB.ObtienePrimerDato(sConsulta)
                        ' A container already holding stock is accepted only for the same
                        ' destination. An empty lookup result is treated as not in use.
                        If Variable.ObtieneValor(User.Identity.Name, "IDDestino") = resultado _
                            Or resultado = "" Then
                            resp = True
                        Else
                            MsgError.Text = "El contenedor esta en uso para el IDDestino " & resultado
                        End If

                    Else
                        MsgError.Text = "El contenedor ya fue utilizado"
                    End If
                Else
                    MsgError.Text = "Error con el contenedor"
                End If


            Else
                MsgError.Text = ContenedorBO.ErrorStr
            End If
        Else
            MsgError.Text = "No ha indicado el contenedor"
        End If
        _LogicaDB.Dispose()
        _LogicaDB = Nothing
        ContenedorBO = Nothing
        Variable = Nothing
        Return resp
    End Function

#End Region

#Region "Traspaso"

    ''' <summary>
    ''' Moves the requested quantity from the origin location to the destination location, drawing
    ''' from pallet rows for the product and destination in ascending quantity order. Each whole
    ''' pallet smaller than or equal to the remaining need is moved as is. The first larger one is
    ''' split so that only the remainder moves. Every moved pallet is then linked to the container.
    ''' Returns True on success; on failure the reason is in MensajeError and on the error label.
    ''' </summary>
    Private Function Traspaso(ByRef _IDBodega As Long, _
                              ByRef _IDProducto As String, _
                              ByRef _Cantidad As Double, _
                              ByRef _IDUbicacionOrigen As Long, _
                              ByRef _IDUbicacionDestino As Long, _
                              ByRef _IDContenedor As String, _
                              ByRef _IDDestino As String) As Boolean
        Dim MsgError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim ContenedorBO As AsociaContenedor_Class ' Instancia 
        Dim _LogicaDB As New DBNew_Class() ' Instancia de logica DB 
        Dim ds As New DataSet() ' DataSet 
        Dim dt As New DataTable ' DataTable 
        Dim sConsulta As String '  String de Consulta
        Dim _IDConjunto As String
        Dim _CantidadConjunto As Double
        Dim _IDConjuntoNuevo As String
        Dim Error_Traspaso As Boolean = False ' Bandera de error 
        Dim i As Integer = 0 ' Variable integer para recorrer el dataset 

        'Primera iteraccion busca en inventario cercano a la cantidad a mover
        sConsulta = " SELECT IDConjunto,Cantidad FROM Conjunto "
        sConsulta += " WHERE IDBodega=" + _IDBodega.ToString() + " AND IDProducto='" + Replace(_IDProducto, "'", "''") + "' "
        sConsulta += " AND IDUbicacion=" + _IDUbicacionOrigen.ToString() + " AND IDDestino='" + Replace(_IDDestino, "'", "''") + "'"
        sConsulta += " ORDER BY Cantidad"
        ds = _LogicaDB.ObtienConsulta(sConsulta)

        If ds.Tables.Count > 0 Then
            ' Example: rows of 3, 5 and 10 with 7 requested. The 3 moves whole and leaves 4. The 5
            ' is larger than 4, so it is split, and the new 4-unit pallet moves, leaving 0. The
            ' loop exits before the 10 is touched.
            For i = 0 To ds.Tables(0).Rows.Count - 1
                _IDConjunto = ds.Tables(0).Rows(i).Item("IDConjunto").ToString()
                _CantidadConjunto = CDbl(ds.Tables(0).Rows(i).Item("Cantidad").ToString())

                If _CantidadConjunto > _Cantidad Then
                    'Es mayor al conjunto se necesita dividir el pallet 
                    _IDConjuntoNuevo = Nothing
                    ' DividirConjunto returns True on error; on success it gives back the ID of
                    ' the new pallet that holds exactly the remaining quantity.
                    Error_Traspaso = DividirConjunto(_IDConjunto, _Cantidad, _IDConjuntoNuevo)

                    If Error_Traspaso Then
                        Exit For
                    Else
                        ' From here on the split-off pallet, not the original, is transferred and
                        ' linked to the container.
                        _IDConjunto = _IDConjuntoNuevo
                        _CantidadConjunto = _Cantidad
                    End If

                End If

                _Cantidad = _Cantidad - _CantidadConjunto

                ' TraspasoConjunto also returns True on error, so a failed transfer stops the loop
                ' before the container is linked.
                Error_Traspaso = TraspasoConjunto(_IDBodega, _IDConjunto, _IDUbicacionDestino)
                If Error_Traspaso Then
                    Exit For
                End If

                ' Asocia el contenedor 
                ContenedorBO = New AsociaContenedor_Class
                ' The container is linked after each pallet's transfer, using the user name and
                ' the role from Session("Rol").
                ContenedorBO.AsociarConjunto(_IDContenedor, _IDConjunto, User.Identity.Name, CType(Session("Rol"), Integer))
                If ContenedorBO.Err Then
                    MensajeError = ContenedorBO.ErrorStr
                    Error_Traspaso = True
                    Exit For
                End If

                ContenedorBO = Nothing

                ' Stops as soon as the requested quantity is covered, so pallets later in the
                ' order are left untouched.
                If _Cantidad <= 0 Then
                    Exit For
                End If

            Next
        End If


        ' An empty result means there is no matching stock at the origin, and the transfer fails
        ' with that message.
        If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            MensajeError = "No hay inventario suficiente en la ubicacion origen para la cantidad solicitada"
            Error_Traspaso = True
        End If

        ds.Dispose()
        dt.Dispose()
        _LogicaDB.Dispose()
        ds = Nothing
        dt = Nothing
        _LogicaDB = Nothing
        If Error_Traspaso Then
            MsgError.Text = MensajeError
        End If
        Return Not (Error_Traspaso)
    End Function

    ''' <summary>
    ''' Moves one pallet to the given location through Traspaso_Class. It returns True when that
    ''' call reports an error and puts the error text in MensajeError. The warehouse ID arrives as a
    ''' string and is converted with CLng.
    ''' </summary>
    Private Function TraspasoConjunto(ByRef IDBodega As String, _
                                      ByRef IDConjunto As String, _
                                      ByRef _IDUbicacion As Long) As Boolean

        Dim Traspaso As New Traspaso_Class
        Dim Error_Traspaso As Boolean = False

        Traspaso.TraspasoInterno(IDConjunto, User.Identity.Name, CLng(IDBodega), _IDUbicacion, CType(Session("Rol"), Integer))

        If Traspaso.Err Then
            Error_Traspaso = True
            MensajeError = Traspaso.ErrorStr.ToString()

        End If

        Traspaso = Nothing

        Return Error_Traspaso
    End Function

#End Region

#Region "División de Pallet"

    'Realiza la División de pallet si esta permitida 
    Private Function DividirConjunto(ByRef _IDConjunto As String, _
                                     ByRef _Cantidad As Double, _
                                     ByRef _IDConjuntoNuevo As String) As Boolean
        ' Splits the given quantity off a pallet, returns True on error, and hands the new
        ' pallet's ID back through _IDConjuntoNuevo. Before splitting, it follows the pallet to
        ' its receiving document and that document's receiving configuration. If that
        ' configuration's NuevoLoteArmadoIncompleto is "SI", the split is flagged as incomplete.
        Dim ConjuntoDivisionBO As New DivisionConjunto_Class ' Instancia de DivisionConjunto_Class
        Dim _IDUsuario As String = User.Identity.Name ' Se obtiene el nombre del usuario.
        Dim _IDRol As Integer = CType(Session("Rol"), Integer) ' Se obtiene el Rol. 
        Dim _Comentario As String = "Division de pallet, opcion traspaso pieza."
        Dim _IDTipoDivision As Integer = 1
        Dim _ConjuntoIncompletoBO As New DocumentoIngreso_Class

        ' Stays False unless every lookup in the chain succeeds and the setting is "SI"; any
        ' failed lookup simply leaves the flag off.
        Dim _ConjuntoIncompleto As Boolean
        Dim _ConjuntoBO As New Conjunto_Class
        Dim _ConfigIngresoBO As New ConfiguracionIngreso_Class
        Dim _Error As Boolean

        'Validación de configuración de ingreso de armar incompleto.
        _ConjuntoBO.IDConjunto = _IDConjunto
        _ConjuntoBO.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _ConjuntoBO.Err Then
            _ConjuntoIncompletoBO.IDDocumentoIngreso = _ConjuntoBO.IDDocumentoIngreso
            _ConjuntoIncompletoBO.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
            If Not _ConjuntoIncompletoBO.Err Then
                _ConfigIngresoBO.IDBodega = _ConjuntoIncompletoBO.IDBodega
                _ConfigIngresoBO.IDCompania = _ConjuntoIncompletoBO.IDCompania
                _ConfigIngresoBO.IDTipoIngreso = _ConjuntoIncompletoBO.IDTipoIngreso
                _ConfigIngresoBO.SeleccionaProceso()
                If Not _ConfigIngresoBO.Err Then
                    If _ConfigIngresoBO.NuevoLoteArmadoIncompleto = "SI" Then
                        _ConjuntoIncompleto = True
                    End If
                End If
            End If
        End If

        _Error = False

        ConjuntoDivisionBO.ControlDivisionConjunto(_IDConjunto, _IDUsuario, _Cantidad, _IDRol, _Comentario, _IDTipoDivision, _ConjuntoIncompleto)

        If Not ConjuntoDivisionBO.Err Then
            _IDConjuntoNuevo = ConjuntoDivisionBO.IDConjuntoNuevo
        Else
            _Error = True
            MensajeError = ConjuntoDivisionBO.ErrorStr
        End If

        _ConjuntoIncompletoBO = Nothing
        _ConjuntoBO = Nothing
        _ConfigIngresoBO = Nothing
        ConjuntoDivisionBO = Nothing

        Return _Error
    End Function

#End Region

#Region "Funciones Generales"

    ''' <summary>
    ''' Guards every button handler. It returns True only when the stored URL is this page and the
    ''' stored "FormaActual" equals the form name the handler expects. This catches stale forms
    ''' reached through browser back or refresh. On failure it writes the out-of-sequence message;
    ''' the error form's accept button then sends the user to the correct step.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim Variable As New VariablesRF_Class
        Dim MsgError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim resultado As Boolean

        If Variable.ObtieneValor(User.Identity.Name, "URL") = "/LORSANIX/Radio/Contenedor/ra_AsociaContenedorXDestino.aspx" Then
            Variable.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If _pantalla <> Variable.Valor Then
                MsgError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                resultado = False
            Else
                resultado = True
            End If
        Else
            MsgError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            resultado = False
        End If

        Variable = Nothing
        Return resultado
    End Function

    ''' <summary>
    ''' Deletes every stored variable of the user, including the URL and the current step, so the
    ''' process can be started fresh, then returns to the menu.
    ''' </summary>
    Private Sub _goBack()
        Dim Variable As New VariablesRF_Class

        Variable.IDUsuario = User.Identity.Name
        Variable.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=AndenPatio")
    End Sub

    ''' <summary>
    ''' Maps a stored step name back to its form; "Menu" leaves the process through _goBack, and any
    ''' unrecognised name leaves ActiveForm unchanged.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        ' Selecciona de acuerdo al valor de Variable.Valor, el estado actual 

        Select Case NombreForma
            Case "frmSelUbicacionOrigen"
                ActiveForm = frmSelUbicacionOrigen
            Case "frmSelProducto"
                ActiveForm = frmSelProducto
            Case "frmSelDestino"
                ActiveForm = frmSelDestino
            Case "frmSolCantidad"
                ActiveForm = frmSolCantidad
            Case "frmSelUbicacionDestino"
                ActiveForm = frmSelUbicacionDestino
            Case "frmSelContenedor"
                ActiveForm = frmSelContenedor
            Case "Menu"
                _goBack()
            Case "frmError"
                ActiveForm = frmError
        End Select
    End Sub

    ''' <summary>
    ''' Requires the user to have exactly one warehouse row; any other count, including zero, fails
    ''' with the configuration message. It also keeps the role in sync: when Session("Rol") is
    ''' empty, the role is restored from the stored "IDRol", and otherwise the session role is
    ''' written to that store.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim MsgError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim IDUsuario As String = User.Identity.Name
        Dim IDBodega As Long = 0
        Dim Resultado As Boolean = True
        Dim UsuarioBodega As New UsuarioBodegaCompania_Class
        Dim ResultadoConsulta As DataSet
        Dim Variable As New VariablesRF_Class

        ' Clears the error label first, so only a message from this check can be left on it.
        MsgError.Text = Nothing
        UsuarioBodega.IDUsuario = IDUsuario
        ResultadoConsulta = UsuarioBodega.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not UsuarioBodega.Err Then
            If ResultadoConsulta.Tables(0).Rows.Count = 1 Then
                IDBodega = CLng(ResultadoConsulta.Tables(0).Rows(0).Item("IDBodega"))
                Variable.Escribe(User.Identity.Name, "IDBodega", IDBodega.ToString())
                If Session("Rol") = Nothing Then
                    Variable.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not Variable.Err Then
                        Session("Rol") = CLng(Variable.Valor)
                    Else
                        Resultado = False
                    End If
                Else
                    Variable.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString())
                End If
                If Not Resultado Then
                    MsgError.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                Resultado = False
                MsgError.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            Resultado = False
            MsgError.Text = UsuarioBodega.ErrorStr
        End If

        UsuarioBodega = Nothing
        Variable = Nothing

        If ResultadoConsulta IsNot Nothing Then
            ResultadoConsulta.Dispose()
            ResultadoConsulta = Nothing
        End If

        Return Resultado
    End Function

    ''' <summary>
    ''' Checks the user's role permissions with Seguridad_Class and records the outcome as
    ''' "PermisoModulo" ("SI" or "NO"). The extra explanation is added to the message only when
    ''' InicioProceso is False; Page_Load passes True.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim Seguridad As New Seguridad_Class
        Dim MsgAcceso As Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
        Dim Variable As New VariablesRF_Class
        Dim Resultado As Boolean = False

        If Not Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 8, 14, 5) Then
            MsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            If Not InicioProceso Then
                MsgAcceso.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                MsgAcceso.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                MsgAcceso.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            Variable.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            Variable.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            Resultado = True
        End If

        Variable = Nothing
        Return Resultado
    End Function

    ''' <summary>
    ''' Clears the origin location input when given that form's name; other names do nothing.
    ''' </summary>
    Private Sub _LimpiaControles(ByVal NombreForma As String)
        Dim TextUbicacion As TextBox = CType(PanelSelUbicacionOrigen.Content.FindControl("txtIDUbicacionOrigen"), TextBox)

        Select Case NombreForma
            Case "frmSelUbicacionOrigen"
                TextUbicacion.Text = Nothing
        End Select
    End Sub

    'Control de mensaje de error
    Public Sub cmdErrorAceptar_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
    )

        ' Error form accept: returns the user to the step stored for this process, or to whichever
        ' page the stored URL names.
        _errorResume()

    End Sub
    'Control de mensaje de no acceso
    Public Sub cmdAceptaNoAcceso_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
    )

        ' A numeric role in the session means the session is still alive, so the user goes back to
        ' the menu; otherwise to the time-out page.
        If IsNumeric(Session("Rol")) Then
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=AndenPatio")
        Else
            RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Used after the error form. If the stored URL is this page, it reopens the stored step
    ''' through _ActivaForma; otherwise it redirects to the stored URL.
    ''' </summary>
    Private Sub _errorResume()
        'Esta función reemplaza a errorResume pero en las paginas ASPX y solo para manejo de redirecciones con errores de paso
        Dim Variable As New VariablesRF_Class
        Dim _URL As String

        _URL = Variable.ObtieneValor(User.Identity.Name, "URL")
        If _URL = "/LORSANIX/Radio/Contenedor/ra_AsociaContenedorXDestino.aspx" Then
            Variable.SeleccionaProceso(User.Identity.Name, "FormaActual")
            _ActivaForma(Variable.Valor)
        Else
            RedirectToMobilePage(_URL)
        End If

        Variable = Nothing

    End Sub

    ''' <summary>
    ''' Used on first load to reopen a stored step. Unlike _ActivaForma it has no "frmError" case,
    ''' so a stored step it does not list leaves ActiveForm unchanged.
    ''' </summary>
    Private Sub errorResume()
        'Esta función se encarga de manejar la redirección de las paginas con la secuancia del LORSANIX
        Dim Variable As New VariablesRF_Class


        Variable.SeleccionaProceso(User.Identity.Name, "FormaActual")

        Select Case Variable.Valor
            Case "frmSelContenedor"
                ActiveForm = frmSelContenedor
            Case "frmSelDestino"
                ActiveForm = frmSelDestino
            Case "frmSelProducto"
                ActiveForm = frmSelProducto
            Case "frmSelUbicacionDestino"
                ActiveForm = frmSelUbicacionDestino
            Case "frmSelUbicacionOrigen"
                ActiveForm = frmSelUbicacionOrigen
            Case "frmSolCantidad"
                ActiveForm = frmSolCantidad

            Case "Menu"
                _goBack()

        End Select

        Variable = Nothing
    End Sub

    Public Sub _ActivaPantalla(ByVal _pantalla As String)

    End Sub

#End Region
End Class
