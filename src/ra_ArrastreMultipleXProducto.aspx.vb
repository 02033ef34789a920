' Walks a mobile-form user through choosing a location, then a product, then a quantity, and for
' that many sets of the product pending task type 2 it assigns and confirms the chosen location.
' The current page and screen are kept in a per-user variable store under the keys "URL" and
' "FormaActual". Each button handler first checks them with _ValidaForma, and _ActivaForma is the
' single switch that shows a screen and resets its inputs. Steps report failure by writing to the
' shared label lblErrorMsg, and handlers test that label to decide whether to show frmError.
' _ErrorResume then returns the user to the stored screen.
Imports System.Web.UI.MobileControls

Partial Public Class ra_ArrastreMultipleXProducto
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Variables solo de documentacion"
    ''' <summary>
    ''' Numeric codes used by the page; TipoTarea is not referenced by name, but the literal 2 used
    ''' for IDTipoTarea in cmdAceptaCantidad_Click equals PorAsignarUbicacion.
    ''' </summary>
    Private Enum TipoTarea As Integer
        PorVerificarConjunto = 1
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
    End Enum
    Private Enum TipoReposicion As Integer
        Caja = 2
        Pieza = 3
    End Enum
    Private Enum UsoUbicacion As Integer
        SurtidoFijo = 2
    End Enum
    ''' <summary>
    ''' Value type holding a location's identifiers and display name, filled from either a
    ''' Ubicacion_Class or an UbicaManual_Class result.
    ''' </summary>
    Protected Structure Localidad
        Public IDUbicacion, IDNave, IDArea, IDSector, IDLado, PosX, PosY As Integer
        Public IDPasillo, NombreUbicacion As String
        ''' <summary>
        ''' Resets every field; the string fields become Nothing rather than an empty string.
        ''' </summary>
        Public Sub Reinicia()
            IDUbicacion = 0 : IDNave = 0 : IDArea = 0 : IDSector = 0 : IDPasillo = Nothing
            IDLado = 0 : PosX = 0 : PosY = 0 : NombreUbicacion = Nothing
        End Sub
        Public Sub AsignaUbicacion(ByVal Ubicacion As Ubicacion_Class)
            ' CInt narrows the source's IDUbicacion, so a value outside the Integer range raises
            ' an overflow error here.
            IDUbicacion = CInt(Ubicacion.IDUbicacion)
            IDNave = Ubicacion.IDNave
            IDArea = Ubicacion.IDArea
            IDSector = Ubicacion.IDSector
            IDPasillo = Ubicacion.IDPasillo
            IDLado = Ubicacion.IDLado
            PosX = Ubicacion.PosX
            PosY = Ubicacion.PosY
            NombreUbicacion = Ubicacion.NombreUbicacion
        End Sub
        Public Sub AsignaUbicaManual(ByVal UbicaManual As UbicaManual_Class)
            IDUbicacion = CInt(UbicaManual.IDUbicacion)
            IDNave = UbicaManual.IDNave
            IDArea = UbicaManual.IDArea
            IDSector = UbicaManual.IDSector
            IDPasillo = UbicaManual.IDPasillo
            IDLado = UbicaManual.IDLado
            PosX = UbicaManual.PosX
            PosY = UbicaManual.PosY
            NombreUbicacion = UbicaManual.NombreUbicacion
        End Sub
    End Structure
#End Region

    ''' <summary>
    ''' Runs the entry logic only on the first request; postbacks go straight to the button
    ''' handlers, which rely on the store entries written here.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _VariablesRF As New VariablesRF_Class

        If Not Page.IsPostBack Then
            If _ValidaPermisos(True) Then
                ' If the store holds a different page for this user, the user is sent back there
                ' to finish that process instead of starting this one.
                Call _VariablesRF.SeleccionaProceso(User.Identity.Name, "URL")

                If _VariablesRF.Err = False And _VariablesRF.Valor <> Nothing Then
                    If _VariablesRF.Valor <> "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreMultipleXProducto.aspx" Then
                        RedirectToMobilePage(_VariablesRF.Valor)
                    End If
                End If

                Call _VariablesRF.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreMultipleXProducto.aspx")
                ' A stored FormaActual means an interrupted run of this page, so that screen is
                ' resumed; when none is stored, the user's warehouse and role are checked first.
                Call _VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")

                If _VariablesRF.Err = False Then
                    Call _ActivaForma(_VariablesRF.Valor)
                Else
                    If _UsuarioBodega() = False Then
                        ' FormaActual is set to frmMenu so that, once the error is acknowledged,
                        ' _ErrorResume activates frmMenu, which clears the user's variables and
                        ' leaves the page.
                        Call _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                        Call _ActivaForma("frmError")
                    Else
                        Call _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                        Call _ActivaForma("frmSeleccionUbicacion")
                    End If
                End If
            Else
                Call _ActivaForma("frmNoAcceso")
            End If
        End If

        _VariablesRF = Nothing

        ' Runs on every request before postback command handlers, so it styles the form that was
        ' active when the page loaded.
        Call AsignaEstiloRF(ActiveForm)
    End Sub

    ''' <summary>
    ''' Accepting a location requires the stored screen to be frmSeleccionUbicacion, a numeric entry
    ''' and an existing location; _ValidaUbicacion has already advanced FormaActual when it
    ''' succeeds.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtIDUbicacion As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtIDUbicacion")
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim _VariablesRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionUbicacion") Then
            ' For example, "12" passes on to the existence check, while "12a" or a blank field
            ' gets the numeric-value message.
            If IsNumeric(Trim(txtIDUbicacion.Text)) Then
                If _ValidaUbicacion() = True Then
                    Call _ActivaForma("frmSeleccionProducto")
                    If lblError.Text <> Nothing Then
                        Call _ActivaForma("frmError")
                    End If
                Else
                    Call _ActivaForma("frmError")
                End If
            Else
                lblError.Text = "La ubicación debe ser un valor numérico"
                Call _ActivaForma("frmError")
            End If
        Else
            Call _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Going to frmMenu deletes all of the user's stored variables and redirects to the task menu.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionUbicacion") Then
            Call _ActivaForma("frmMenu")
        Else
            Call _ActivaForma("frmError")
        End If

        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' _ValidaProducto stores the typed ID, then _ConsultaProducto replaces it with the data
    ''' returned by product validation and moves on to the quantity screen.
    ''' </summary>
    Public Sub cmdAceptaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")

        If _ValidaForma("frmSeleccionProducto") Then
            If _ValidaProducto() = True Then
                Call _ConsultaProducto()
                If lblError.Text <> Nothing Then
                    Call _ActivaForma("frmError")
                End If
            Else
                Call _ActivaForma("frmError")
            End If
        Else
            Call _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' FormaActual is rewritten before the form is shown so that the sequence check on the next
    ''' postback expects the location screen.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") Then
            Call _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
            Call _ActivaForma("frmSeleccionUbicacion")
        Else
            Call _ActivaForma("frmError")
        End If

        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Processes the requested number of sets: validates the quantity, checks there are enough
    ''' pending sets, prepares picking at the chosen location once, then assigns and confirms a
    ''' location for each set in turn.
    ''' </summary>
    Public Sub cmdAceptaCantidad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtCantidad As TextBox = PanelConfirmaCantidad.Content.FindControl("txtCantidad")

        Dim _Conjunto As New Conjunto_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Conjuntos As DataSet
        Dim _Cont As Integer = 0

        Dim _Ubica As New Ubica_Class

        If _ValidaForma("frmConfirmaCantidad") Then
            ' Checks run in order: "abc" gives the numeric message, "0" gives the
            ' greater-than-zero message, and "3" reaches the availability count.
            If IsNumeric(txtCantidad.Text) Then
                If CInt(txtCantidad.Text) > 0 Then
                    ' Sorting by IDConjunto ascending makes the loop take the lowest set IDs
                    ' first, and row 0 is the set whose product drives _PickingDinamico.
                    _Conjunto.CampoOrdena = "C.IDConjunto"
                    _Conjunto.TipoOrdena = "ASC"

                    _Conjunto.IDBodega = CInt(_VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"))
                    _Conjunto.IDCompania = CInt(Session("Cia"))
                    _Conjunto.IDProducto = _VariablesRF.ObtieneValor(User.Identity.Name, "IDProducto")
                    _Conjunto.IDTipoTarea = 2

                    ' The distinct pallet count of pending sets must be at least the requested
                    ' quantity: with 5 pending, a request for 3 proceeds, while a request for 6
                    ' gets the "mayor a la cantidad disponible" message.
                    If _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.SumaDistintosConjuntoPorTipoTarea, Conjunto_Class.TipoCuenta.CuentaPallet) >= txtCantidad.Text Then
                        _Conjuntos = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaConDetalle)

                        If _Conjunto.Err = False Then
                            If _Conjuntos.Tables(0).Rows.Count > 0 Then
                                ' Its Boolean result is not used; a failure shows only through
                                ' lblError, which then blocks every confirmation at the check
                                ' inside the loop.
                                Call _PickingDinamico(_Conjuntos.Tables(0).Rows(0).Item("IDConjunto"))

                                ' Each row's IDConjunto is placed in the page field _IDConjunto,
                                ' which _UbicacionConjunto, _ConfirmaUbicacionConjunto and
                                ' _RechazaConjuntoConfirma all read, so it must be set before they
                                ' run.
                                For _Cont = 0 To CInt(txtCantidad.Text) - 1
                                    _IDConjunto = _Conjuntos.Tables(0).Rows(_Cont).Item("IDConjunto")
                                    Call _Ubica.ConsultaConjuntoParaUbica(_IDConjunto)

                                    If _Ubica.Err = False Then
                                        ' An IDUbicacion of 0 means the set has no location yet,
                                        ' so the stored location is assigned before confirming.
                                        If _Ubica.IDUbicacion = 0 Then
                                            Call _UbicacionConjunto()
                                        End If
                                        ' Once any error is recorded, confirmation is skipped for
                                        ' this and later sets, though the loop still queries and
                                        ' may assign them.
                                        If lblError.Text = Nothing Then
                                            Call _ConfirmaUbicacionConjunto()
                                        End If
                                    Else
                                        lblError.Text = _Ubica.ErrorStr
                                    End If
                                Next

                                '//Si se proceso el conjunto se redirecciona a la forma anterior.
                                If lblError.Text = Nothing Then
                                    Call _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                                    Call _ActivaForma("frmSeleccionUbicacion")
                                End If
                            End If
                        Else
                            lblError.Text = _Conjunto.ErrorStr
                        End If
                    Else
                        lblError.Text = "La cantidad seleccionada es mayor a la cantidad disponible pendiente de arrastrar"
                    End If
                Else
                    lblError.Text = "El valor debe ser mayor a cero"
                End If
            Else
                lblError.Text = "El valor debe ser numerico"
            End If
        End If

        ' Single exit gate: any message set along the way shows the error screen.
        If lblError.Text <> Nothing Then
            Call _ActivaForma("frmError")
        End If

        _Conjunto = Nothing
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Set for each set processed in cmdAceptaCantidad_Click; a new page instance is built per
    ''' request, so it does not carry over between postbacks.
    ''' </summary>
    Private _IDConjunto As String = ""
    ''' <summary>
    ''' Reserves the current set for this user, then confirms its location; if confirmation fails,
    ''' the reservation is released through _RechazaConjuntoConfirma.
    ''' </summary>
    Private Sub _ConfirmaUbicacionConjunto()
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _VariablesRF As New VariablesRF_Class

        Dim _ConfirmaUbica As New ConfirmaUbica_Class
        ' IDRol was stored by _UsuarioBodega on the first request.
        Dim _IDRol As Long = CInt(_VariablesRF.ObtieneValor(User.Identity.Name, "IDRol"))

        Call _ConfirmaUbica.ApartaConjuntoParaConfirmaUbica(_IDConjunto, User.Identity.Name)

        If _ConfirmaUbica.Err = False Then
            Call _ConfirmaUbica.ConfirmaUbicacion(_IDConjunto, User.Identity.Name, _IDRol, 0)

            If _ConfirmaUbica.Err = True Then
                ' If confirmation fails with message A, a successful release returns Nothing, so
                ' the label shows A; if the release also fails with B, the label shows A followed
                ' by B.
                lblError.Text = _ConfirmaUbica.ErrorStr & _RechazaConjuntoConfirma()
            End If
        Else
            lblError.Text = _ConfirmaUbica.ErrorStr
        End If
        _ConfirmaUbica = Nothing
    End Sub

    ''' <summary>
    ''' Releases the reservation on _IDConjunto and returns the release error, or Nothing on
    ''' success, so that it adds nothing to the caller's message when the release works.
    ''' </summary>
    Private Function _RechazaConjuntoConfirma() As String
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _ConfirmaUbica As New ConfirmaUbica_Class
        Dim _VariablesRF As New VariablesRF_Class

        Call _ConfirmaUbica.RechazaConjuntoParaConfirmaUbica(_IDConjunto, User.Identity.Name)

        If _ConfirmaUbica.Err = True Then
            lblError.Text = _ConfirmaUbica.ErrorStr
        Else
            lblError.Text = Nothing
        End If
        _ConfirmaUbica = Nothing

        Return lblError.Text
    End Function

    ''' <summary>
    ''' Assigns the location stored under "IDUbicacion" to the set in _IDConjunto, using the stored
    ''' warehouse and role; the stored strings are converted implicitly to Long.
    ''' </summary>
    Private Sub _UbicacionConjunto()
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _VariablesRF As New VariablesRF_Class
        Dim _UbicaManual As New UbicaManual_Class

        Dim _IDBodega As Long = _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
        Dim _IDRol As Long = CInt(_VariablesRF.ObtieneValor(User.Identity.Name, "IDRol"))
        Dim _IDUbicacion As Long = _VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacion")

        Call _UbicaManual.AsignaUbicacion(_IDConjunto, User.Identity.Name, _IDRol, _IDBodega, _IDUbicacion)

        If _UbicaManual.Err = False Then
            Dim _DatosUbicacion As New Localidad
            Call _DatosUbicacion.Reinicia()
            Call _DatosUbicacion.AsignaUbicaManual(_UbicaManual)

            If _UbicaManual.Err = True Then
                lblError.Text = _UbicaManual.ErrorStr
            End If
        Else
            lblError.Text = _UbicaManual.ErrorStr
        End If
        _UbicaManual = Nothing
    End Sub

    ''' <summary>
    ''' Writes only the IDUbicacion of the given Localidad, replacing the value _ValidaUbicacion
    ''' stored under the same key.
    ''' </summary>
    Private Sub _GuardaDatosUbicacion(ByVal _VariablesRF As VariablesRF_Class, ByVal _DatosUbicacion As Localidad)
        Call _VariablesRF.Escribe(User.Identity.Name, "IDUbicacion", _DatosUbicacion.IDUbicacion)
    End Sub

    ''' <summary>
    ''' Steps back to product selection, rewriting FormaActual first so the next sequence check
    ''' matches.
    ''' </summary>
    Public Sub cmdCancelaCantidad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class

        If _ValidaForma("frmConfirmaCantidad") Then
            Call _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            Call _ActivaForma("frmSeleccionProducto")
        Else
            Call _ActivaForma("frmError")
        End If

        _VariablesRF = Nothing
    End Sub

    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call _ErrorResume()
    End Sub

    ''' <summary>
    ''' Deleting only the stored URL keeps Page_Load from redirecting the user back to this page on
    ''' a later visit, because an empty stored value skips the redirect.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class

        Call _VariablesRF.Elimina(User.Identity.Name, "URL")
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub

    ''' <summary>
    ''' Makes sure a fixed-picking record exists for the set's warehouse, company and product at the
    ''' stored location. When the lookup reports an error, it switches the location's use to
    ''' SurtidoFijo and adds a record, then returns True once a record exists or was added.
    ''' </summary>
    Private Function _PickingDinamico(ByRef _IDConjuntoAux As String) As Boolean
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim _Surtido As New PasilloSurtido_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Ubicacion As New Ubicacion_Class
        Dim _Conjunto As New Conjunto_Class

        Dim _ExisteSurtido As Boolean = False

        Try
            ' Inside the Try, so a bad stored value that fails conversion is caught and shown as
            ' the error text.
            Dim _IDUbicacion As Long = _VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacion")
            _Conjunto.IDConjunto = _IDConjuntoAux

            Call _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

            If _Conjunto.Err = False Then
                '//Busca que exista el surtido fijo de lo que no hay dentro del almacen.
                _Surtido.IDBodega = _Conjunto.IDBodega
                _Surtido.IDCompania = _Conjunto.IDCompania
                _Surtido.IDProducto = _Conjunto.IDProducto
                _Surtido.IDUbicacion = _IDUbicacion

                Call _Surtido.SeleccionaProceso()

                ' Any lookup error, not only a missing record, leads to the creation path.
                If _Surtido.Err = True Then
                    '//Cambia el uso de la ubicación y la prioridad para que surta. 
                    _Ubicacion.IDBodega = _Conjunto.IDBodega
                    _Ubicacion.IDUbicacion = _IDUbicacion

                    Call _Ubicacion.SeleccionaProceso()

                    If _Ubicacion.Err = False Then
                        _Ubicacion.IDUsoUbicacion = UsoUbicacion.SurtidoFijo
                        Call _Ubicacion.Modifica()

                        If _Ubicacion.Err = False Then
                            '//Agrega el surtido.
                            _Surtido.IDTipoReposicion = TipoReposicion.Caja
                            _Surtido.Minimo = 1
                            _Surtido.DisponibleSurtido = "SI"
                            ' When PrioridadPS compares equal to Nothing, priority 1 is used;
                            ' otherwise the location's own priority is kept.
                            _Surtido.Prioridad = IIf(_Ubicacion.PrioridadPS = Nothing, 1, _Ubicacion.PrioridadPS)
                            ' The reorder point is one below capacity: a location with capacity 10
                            ' gets Reordenar 9.
                            _Surtido.Reordenar = _Ubicacion.Capacidad - 1

                            Call _Surtido.Agrega()

                            If _Surtido.Err = False Then
                                _ExisteSurtido = True
                            Else
                                lblError.Text = _Surtido.ErrorStr
                            End If
                        Else
                            lblError.Text = _Ubicacion.ErrorStr
                        End If
                    Else
                        lblError.Text = _Ubicacion.ErrorStr
                    End If
                Else
                    ' The lookup succeeded, so a record already exists and nothing is changed.
                    _ExisteSurtido = True
                End If
            Else
                lblError.Text = _Conjunto.ErrorStr
            End If
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try

        _VariablesRF = Nothing
        _Surtido = Nothing
        _Conjunto = Nothing

        Return _ExisteSurtido
    End Function

    ''' <summary>
    ''' Validates the product for the session's company; on success, the product data returned
    ''' through _DatosProducto replaces the stored IDProducto and the quantity screen becomes
    ''' current.
    ''' </summary>
    Private Sub _ConsultaProducto()
        Dim txtProducto As TextBox = PanelSeleccionProducto.Content.FindControl("txtProductoID")
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim _VariablesRF As New VariablesRF_Class

        Dim _Producto As New Producto_Class
        _Producto.IDCompania = CLng(Session("Cia"))
        _Producto.IDProducto = txtProducto.Text.Trim()

        Dim _DatosProducto As String = Nothing
        Dim _Existe As Boolean = False

        If _Producto.ValidaProducto(CLng(Session("Cia")), txtProducto.Text, _DatosProducto, _Existe) Then
            If _Producto.Err = False Then
                '//Asigna los datos del producto a la session.
                If lblError.Text = Nothing Then
                    Call _VariablesRF.Escribe(User.Identity.Name, "IDProducto", _DatosProducto)
                    Call _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaCantidad")
                    Call _ActivaForma("frmConfirmaCantidad")
                End If
            Else
                lblError.Text = _Producto.ErrorStr
            End If
        Else
            lblError.Text = "El producto es incorrecto o no contiene inventario en la bodega"
        End If

        _Producto = Nothing
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Only checks that the field is not blank; in Visual Basic a trimmed empty string compares
    ''' equal to Nothing, so spaces alone give "Falta el producto".
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim txtProducto As TextBox = PanelSeleccionProducto.Content.FindControl("txtProductoID")
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim _VariablesRF As New VariablesRF_Class

        Dim _Valida As Boolean = False

        If Trim(txtProducto.Text) <> Nothing Then
            _Valida = True
            Call _VariablesRF.Escribe(User.Identity.Name, "IDProducto", Trim(txtProducto.Text))
        Else
            lblError.Text = "Falta el producto"
        End If

        _VariablesRF = Nothing

        Return _Valida
    End Function

    ''' <summary>
    ''' Checks that the typed location exists in the stored warehouse. On success it stores the
    ''' trimmed ID and advances FormaActual to frmSeleccionProducto before the screen is shown.
    ''' </summary>
    Private Function _ValidaUbicacion() As Boolean
        Dim txtIDUbicacion As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtIDUbicacion")
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim _VariablesRF As New VariablesRF_Class
        Dim _Ubicacion As New Ubicacion_Class
        Dim _Valida As Boolean = False

        _Valida = False
        If Trim(txtIDUbicacion.Text) <> Nothing Then
            '//Valida la existencia de la ubicacion.
            _Ubicacion.IDUbicacion = txtIDUbicacion.Text
            _Ubicacion.IDBodega = _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
            Call _Ubicacion.SeleccionaProceso()

            If _Ubicacion.Err = False Then
                _Valida = True
                Call _VariablesRF.Escribe(User.Identity.Name, "IDUbicacion", Trim(txtIDUbicacion.Text))
                Call _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            Else
                lblError.Text = _Ubicacion.ErrorStr
            End If
        Else
            lblError.Text = "Falta la ubicacion"
        End If

        _VariablesRF = Nothing
        _Ubicacion = Nothing

        Return _Valida
    End Function

    ''' <summary>
    ''' Passes only when the stored URL is this page and the stored screen equals the one that
    ''' raised the event, which rejects clicks from stale screens such as those reached with the
    ''' browser's back button. On failure callers show frmError, and _ErrorResume then returns the
    ''' user to the stored screen.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim _VariablesRF As New VariablesRF_Class
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Valor As Boolean

        If _VariablesRF.ObtieneValor(User.Identity.Name, "URL") = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreMultipleXProducto.aspx" Then
            Call _VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")

            If _pantalla <> _VariablesRF.Valor Then
                lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                _Valor = False
            Else
                _Valor = True
            End If
        Else
            lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _Valor = False
        End If

        _VariablesRF = Nothing

        Return _Valor
    End Function

    ''' <summary>
    ''' Checks the user and session role with Seguridad_Class.Valida using fixed numeric arguments
    ''' and records the outcome under "PermisoModulo" as SI or NO. Page_Load passes True, so only
    ''' the short message is shown there.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim lblErrorAcceso As Label = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim _Seguridad As New Seguridad_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Valida As Boolean = False

        If _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 8, 55, 5) = False Then
            lblErrorAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            If InicioProceso = False Then
                lblErrorAcceso.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblErrorAcceso.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                lblErrorAcceso.Text += " porque se quedo el proceso del modulo sin terminar"
            End If
            Call _VariablesRF.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            Call _VariablesRF.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            _Valida = True
        End If
        _VariablesRF = Nothing

        Return _Valida
    End Function

    ''' <summary>
    ''' Requires exactly one warehouse row for the user, stores its IDBodega, and keeps the role in
    ''' step between the session and the store.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _VariablesRF As New VariablesRF_Class
        Dim _UsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim _DatosUsuario As DataSet = Nothing
        Dim _Usuario As String = User.Identity.Name
        Dim _Valida As Boolean = True

        lblErrorMsg.Text = Nothing

        _UsuarioBodegaCompania.IDUsuario = _Usuario

        _DatosUsuario = _UsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If _UsuarioBodegaCompania.Err = False Then
            ' Any count other than one, including zero, goes to the configuration message.
            If _DatosUsuario.Tables(0).Rows.Count = 1 Then
                Dim _IDBodega As Long = _DatosUsuario.Tables(0).Rows(0).Item("IDBodega")
                Call _VariablesRF.Escribe(User.Identity.Name, "IDBodega", _IDBodega.ToString())

                ' A missing session role is restored from the store; otherwise the session role is
                ' written to the store so later steps can read "IDRol".
                If Session("Rol") = Nothing Then
                    Call _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If _VariablesRF.Err = False Then
                        Session("Rol") = CLng(_VariablesRF.Valor)
                    Else
                        _Valida = False
                    End If
                Else
                    Call _VariablesRF.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString())
                End If

                If _Valida = False Then
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                _Valida = False
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            _Valida = False
            lblErrorMsg.Text = _UsuarioBodegaCompania.ErrorStr
        End If

        _UsuarioBodegaCompania = Nothing
        _VariablesRF = Nothing

        If _DatosUsuario IsNot Nothing Then
            _DatosUsuario.Dispose()
            _DatosUsuario = Nothing
        End If

        Return _Valida
    End Function

    ''' <summary>
    ''' Names not listed here match no case and leave the current form active, which includes an
    ''' empty stored FormaActual.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSeleccionUbicacion"
                Call _ActivafrmSeleccionUbicacion()
            Case "frmSeleccionProducto"
                Call _ActivafrmSeleccionProducto()
            Case "frmConfirmaCantidad"
                Call _ActivafrmConfirmaCantidad()
            Case "frmMenu"
                Call _MenuPrincipal()
            Case "frmError"
                ActiveForm = frmError
            Case "frmNoAcceso"
                ActiveForm = frmNoAcceso
        End Select
    End Sub

    ''' <summary>
    ''' Clears the quantity box and lblErrorMsg before showing the form, so any message written
    ''' earlier in the same request is lost once this runs.
    ''' </summary>
    Private Sub _ActivafrmConfirmaCantidad()
        Dim txtCantidad As TextBox = PanelConfirmaCantidad.Content.FindControl("txtCantidad")
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")

        txtCantidad.Text = Nothing
        lblError.Text = Nothing

        ActiveForm = frmConfirmaCantidad
    End Sub

    ''' <summary>
    ''' Clears the product box and lblErrorMsg before showing the form, with the same effect on
    ''' earlier messages.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProducto()
        Dim txtProducto As TextBox = PanelSeleccionProducto.Content.FindControl("txtProductoID")
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")

        txtProducto.Text = Nothing
        lblError.Text = Nothing

        ActiveForm = frmSeleccionProducto
    End Sub

    ''' <summary>
    ''' Clears the location box and lblErrorMsg before showing the form.
    ''' </summary>
    Private Sub _ActivafrmSeleccionUbicacion()
        Dim txtIDUbicacion As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtIDUbicacion")
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")

        txtIDUbicacion.Text = Nothing
        lblError.Text = Nothing

        ActiveForm = frmSeleccionUbicacion
    End Sub

    ''' <summary>
    ''' Deleting every variable for the user, URL and FormaActual included, makes the next visit
    ''' take Page_Load's first-entry path.
    ''' </summary>
    Private Sub _MenuPrincipal()
        '//Elimina las variables de session.
        Dim _VariablesRF As New VariablesRF_Class

        _VariablesRF.IDUsuario = User.Identity.Name
        _VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        '//Redirecciona a la pagina princial de acuerdo al proceso.
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub

    ''' <summary>
    ''' When the stored URL is this page, the stored screen is reactivated, for example returning to
    ''' product selection after an out-of-sequence click on the quantity screen; otherwise the user
    ''' is redirected to the stored page.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Pagina As String = _VariablesRF.ObtieneValor(User.Identity.Name, "URL")

        If _Pagina = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreMultipleXProducto.aspx" Then
            Call _VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
            Call _ActivaForma(_VariablesRF.Valor)
        Else
            RedirectToMobilePage(_Pagina)
        End If

        _VariablesRF = Nothing
    End Sub
End Class
