' Runs a step-by-step transfer of stock from a source location to a destination location that is
' registered as a picking-aisle entry for the product. The steps are source location, product,
' quantity, destination location and confirmation. Progress is kept per user through
' VariablesRF_Class under the login name ("URL", "FormaActual", "IDUbicacion", "IDProducto",
' "CantidadDisp", "CantidadSol", "IDUbicacionDestino"). Each button handler first checks through
' _ValidaForma that the stored "FormaActual" is the form it belongs to, then stores the next form
' name and shows it through _ActivaForma. On confirmation, the destination's PasilloSurtido record
' is updated or created, the matching conjuntos are moved (splitting one when it holds more than
' is still needed), and the source's record may be removed.
Imports System.Web.UI.WebControls
Partial Class ra_PasilloSurtidoDinamico
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Checks the user and Session("Rol") with Seguridad.Valida and writes "SI" or "NO" under
    ''' "PermisoModulo". InicioProceso is False when a step is already in progress, and then the
    ''' message also names the role and user. Returns True only when access is granted.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim Seguridad As Seguridad_Class = New Seguridad_Class
        Dim Var As VariablesRF_Class = New VariablesRF_Class
        Dim PermisoModulo As Boolean = False

        'validamos si tiene permisos para accesar
        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 8, 10, 5) Then
            lblMensaje.Text = "No se tiene permiso para accesar a este modulo. "

            If Not InicioProceso Then
                lblMensaje.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblMensaje.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                lblMensaje.Text += " porque se quedo el proceso del modulo sin terminar"
            End If

            ' The refusal is stored as well as shown, so the stored flag matches the last check.
            Var.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            Var.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            PermisoModulo = True
        End If

        Var = Nothing

        Return PermisoModulo
    End Function

    ''' <summary>
    ''' Only checks that the text is numeric. Whether the location exists or is usable is checked
    ''' afterwards by _ValidaEstadoUbicacion.
    ''' </summary>
    Private Function _ValidaUbicacion(ByVal _IDUbicacion As String) As Boolean
        'validamos que la ubicacion exista con respecto a la bodega
        If Not IsNumeric(_IDUbicacion) Then
            lblMensaje.Text = "Debe de ser numerico la Ubicacion.."
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Stores the user's single warehouse under "IDBodega" and keeps Session("Cia") and
    ''' Session("Rol") in step with the stored "IDCia" and "IDRol". On any failure it returns False,
    ''' sets lblMensaje and stores "Menu" as the current form.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim IDUsuario As String = User.Identity.Name
        Dim IDBodega As Long = 0
        Dim Ok As Boolean = True

        Dim UsuarioBodegaCompania As UsuarioBodegaCompania_Class = New UsuarioBodegaCompania_Class
        Dim dsBodega As DataSet
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        lblMensaje.Text = Nothing

        'verificamos si esta asignado una bodega
        UsuarioBodegaCompania.IDUsuario = IDUsuario
        dsBodega = UsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        ' Err is checked before the DataSet is read, so a failed query never reaches Tables(0).
        If Not UsuarioBodegaCompania.Err Then
            'validamos que solo tenga asignada una bodega
            If dsBodega.Tables(0).Rows.Count = 1 Then
                IDBodega = CLng(dsBodega.Tables(0).Rows(0).Item("IDBodega"))
                Var.Escribe(User.Identity.Name, "IDBodega", IDBodega.ToString)

                'si no tiene session varible de compañia la creamos
                If Session("Cia") = Nothing Then
                    Var.SeleccionaProceso(User.Identity.Name, "IDCia")
                    If Not Var.Err Then
                        Session("Cia") = CLng(Var.Valor)
                    Else
                        Ok = False
                    End If
                Else
                    Var.Escribe(User.Identity.Name, "IDCia", Session("Cia").ToString)
                End If

                'si no tiene session varible de rol la creamos
                If Session("Rol") = Nothing Then
                    Var.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not Var.Err Then
                        Session("Rol") = CLng(Var.Valor)
                    Else
                        Ok = False
                    End If
                Else
                    Var.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If

                If Ok = False Then
                    lblMensaje.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                    Var.Escribe(User.Identity.Name, "FormaActual", "Menu")
                End If
            Else
                Ok = False
                lblMensaje.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
                Var.Escribe(User.Identity.Name, "FormaActual", "Menu")
            End If
        Else
            Ok = False
            lblMensaje.Text = UsuarioBodegaCompania.ErrorStr
            Var.Escribe(User.Identity.Name, "FormaActual", "Menu")
        End If

        ' The DataSet is released on every path, including the failure branches.
        If Not dsBodega Is Nothing Then
            dsBodega.Dispose()
            dsBodega = Nothing
        End If

        Return Ok
    End Function

    ''' <summary>
    ''' Guards each postback against the browser's back, refresh or resubmit. The stored "URL" must
    ''' be this page's path, and the stored "FormaActual" must equal _pantalla. For example, after
    ''' the product step has stored "frmSolicitaCantidad", an old resubmitted source-location form
    ''' fails here and shows the message instead.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        'corroboramos que estemos en la misma pantalla
        If Var.ObtieneValor(User.Identity.Name, "URL") = "/Radio/Traspasos/ra_PasilloSurtidoDinamico.aspx" Then

            Var.SeleccionaProceso(User.Identity.Name, "FormaActual")

            If _pantalla <> Var.Valor Then
                lblMensaje.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                Return False
            End If
        Else
            lblMensaje.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            Return False
        End If

        Var = Nothing

        Return True
    End Function

    ''' <summary>
    ''' A location passes only if SeleccionaBuscaGeneral returns at least one row for this location,
    ''' with state filter 1, in the stored warehouse and company. Zero rows is reported as a blocked
    ''' location.
    ''' </summary>
    Private Function _ValidaEstadoUbicacion(ByVal _IDUbicacion As Integer) As Boolean
        Dim Ubicacion As Ubicacion_Class = New Ubicacion_Class
        Dim Var As VariablesRF_Class = New VariablesRF_Class
        Dim dsUbicacion As DataSet

        Ubicacion.IDUbicacion = _IDUbicacion
        Ubicacion.IDEstadoUbicacion = 1
        Ubicacion.IDUsuario = User.Identity.Name
        ' CInt on the stored values expects _usuarioBodega to have stored "IDBodega" and "IDCia"
        ' on page load.
        Ubicacion.IDBodega = CInt(Var.ObtieneValor(User.Identity.Name, "IDBodega"))
        Ubicacion.IDCompania = CInt(Var.ObtieneValor(User.Identity.Name, "IDCia"))

        'obtenemos los datos
        dsUbicacion = Ubicacion.SeleccionaBuscaGeneral()

        If Not Ubicacion.Err Then
            If dsUbicacion.Tables(0).Rows.Count > 0 Then
                Return True
            Else
                lblMensaje.Text = "La ubicacion se encuentra bloqueada.."
                Return False
            End If
        Else
            lblMensaje.Text = Ubicacion.ErrorStr
            Return False
        End If

    End Function

    ''' <summary>
    ''' Reads the first row for the typed source location and requires its Cantidad to be above
    ''' zero.
    ''' </summary>
    Private Function _ValidaCantidadUbicacion() As Boolean
        Dim Conjunto As Conjunto_Class = New Conjunto_Class
        Dim Var As VariablesRF_Class = New VariablesRF_Class
        Dim DsConjunto As DataSet

        'consulta para obtener datos
        Conjunto.IDUbicacion = CLng(txtIDUbicacion.Text.Trim)
        Conjunto.IDBodega = CInt(Var.ObtieneValor(User.Identity.Name, "IDBodega"))
        Conjunto.IDCompania = CInt(Var.ObtieneValor(User.Identity.Name, "IDCompania"))

        DsConjunto = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaBuscaLocalidadProducto)

        If Not Conjunto.Err Then
            If DsConjunto.Tables(0).Rows.Count > 0 Then
                If DsConjunto.Tables(0).Rows(0).Item("Cantidad") > 0 Then
                    Return True
                Else
                    lblMensaje.Text = "La ubicacion no tiene inventario.."
                    Return False
                End If
            Else
                lblMensaje.Text = "No se ha encontrado la ubicacion.." '--------------------------------MENSAJE DE ERROR-------------------------------------
                Return False
            End If
        Else
            lblMensaje.Text = Conjunto.ErrorStr
            Return False
        End If

    End Function

    ''' <summary>
    ''' An empty product box is rejected before any lookup. Otherwise the check is delegated to
    ''' Producto._ValidaProducto with the stored company.
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim Producto As Producto_Class = New Producto_Class
        Dim Var As VariablesRF_Class = New VariablesRF_Class
        Dim ProductoValido As Boolean

        If txtProducto.Text <> Nothing Then
            ProductoValido = Producto._ValidaProducto(CLng(Var.ObtieneValor(User.Identity.Name, "IDCia")),
                                                      txtProducto.Text.Trim,
                                                      txtProducto.Text,
                                                      Nothing)

            If ProductoValido Then
                Return True
            Else
                lblMensaje.Text = "El producto no existe en la bodega.." '--------------------------------MENSAJE DE ERROR-------------------------------------
                Return False
            End If
        Else
            lblMensaje.Text = "Debe ingresar un producto.." '--------------------------------MENSAJE DE ERROR-------------------------------------
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks up the typed product at the source location stored by the previous step, and requires
    ''' the first row's Cantidad to be above zero.
    ''' </summary>
    Private Function _ValidaCantidadProducto() As Boolean
        Dim Conjunto As Conjunto_Class = New Conjunto_Class
        Dim Var As VariablesRF_Class = New VariablesRF_Class
        Dim DsConjunto As DataSet

        Conjunto.IDBodega = CInt(Var.ObtieneValor(User.Identity.Name, "IDBodega"))
        Conjunto.IDCompania = CInt(Var.ObtieneValor(User.Identity.Name, "IDCia"))
        Conjunto.IDUbicacion = CLng(Var.ObtieneValor(User.Identity.Name, "IDUbicacion"))
        Conjunto.IDProducto = txtProducto.Text.Trim

        DsConjunto = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaBuscaLocalidadProducto)

        If Not Conjunto.Err Then
            If DsConjunto.Tables(0).Rows.Count > 0 Then
                If DsConjunto.Tables(0).Rows(0).Item("Cantidad") > 0 Then
                    ' This quantity is what _ValidaCantidadSolicitada compares against, and what
                    ' _ModificaUbicacionesPorInventario compares with the requested amount.
                    Var.Escribe(User.Identity.Name, "CantidadDisp", DsConjunto.Tables(0).Rows(0).Item("Cantidad"))
                    Return True
                Else
                    lblMensaje.Text = "El producto no tiene inventario disponible.." '--------------------------------MENSAJE DE ERROR-------------------------------------
                    Return False
                End If
            Else
                lblMensaje.Text = "El producto no tiene inventario disponible.." '--------------------------------MENSAJE DE ERROR-------------------------------------
                Return False
            End If
        Else
            lblMensaje.Text = Conjunto.ErrorStr
            Return False
        End If

    End Function

    ''' <summary>
    ''' Accepts any numeric amount up to the stored "CantidadDisp". For example, with 12 available,
    ''' 12 passes but 12.5 fails with the "greater than" message.
    ''' </summary>
    Private Function _ValidaCantidadSolicitada() As Boolean
        Dim Var As VariablesRF_Class = New VariablesRF_Class
        Dim _CantidadDisponible As Double

        _CantidadDisponible = Var.ObtieneValor(User.Identity.Name, "CantidadDisp")

        If IsNumeric(txtCantidad.Text) Then
            If _CantidadDisponible >= CDbl(txtCantidad.Text) Then
                Return True
            Else
                lblMensaje.Text = "La cantidad es mayor a la que contiene la ubicacion.." '--------------------------------MENSAJE DE ERROR-------------------------------------
                Return False
            End If
        Else
            lblMensaje.Text = "La cantidad debe ser un numero.." '--------------------------------MENSAJE DE ERROR-------------------------------------
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when both of these load: the PasilloSurtido entry for the destination,
    ''' warehouse, company and product, and the destination Ubicacion. It then fills Minimo,
    ''' Reordenar and the location's PrioridadPS into the confirm form. On False the caller falls
    ''' back to _RecuperaDatosPasilloSurtido.
    ''' </summary>
    Private Function _ValidaPasilloSurtido() As Boolean
        Dim Var As VariablesRF_Class = New VariablesRF_Class
        Dim PasilloSurtido As PasilloSurtido_Class = New PasilloSurtido_Class
        Dim Ubicacion As Ubicacion_Class = New Ubicacion_Class

        PasilloSurtido.IDUbicacion = CLng(txtIDUbicacionDestino.Text)
        PasilloSurtido.IDBodega = CInt(Var.ObtieneValor(User.Identity.Name, "IDBodega"))
        PasilloSurtido.IDCompania = CInt(Var.ObtieneValor(User.Identity.Name, "IDCia"))
        PasilloSurtido.IDProducto = Var.ObtieneValor(User.Identity.Name, "IDProducto")
        PasilloSurtido.SeleccionaProceso()

        If Not PasilloSurtido.Err Then
            Ubicacion.IDBodega = PasilloSurtido.IDBodega
            Ubicacion.IDUbicacion = CLng(txtIDUbicacionDestino.Text)
            Ubicacion.SeleccionaProceso()

            If Not Ubicacion.Err Then
                TxtMinimoOrdenar.Text = CStr(PasilloSurtido.Minimo)
                TxtReordenar.Text = CStr(PasilloSurtido.Reordenar)
                TxtPrioridad.Text = CStr(Ubicacion.PrioridadPS)
                Return True
            Else
                lblMensaje.Text = Ubicacion.ErrorStr
                Return False
            End If
        Else
            lblMensaje.Text = PasilloSurtido.ErrorStr
            Return False
        End If
    End Function

    ''' <summary>
    ''' Used when the destination has no entry for the product. It searches entries by warehouse,
    ''' company and product only, and copies the first row's Minimo and Reordenar as defaults.
    ''' Priority still comes from the destination location itself.
    ''' </summary>
    Private Function _RecuperaDatosPasilloSurtido() As Boolean
        Dim Var As VariablesRF_Class = New VariablesRF_Class
        Dim PasilloSurtido As PasilloSurtido_Class = New PasilloSurtido_Class
        Dim Ubicacion As Ubicacion_Class = New Ubicacion_Class

        Dim dsPasillo As DataSet

        PasilloSurtido.IDBodega = CInt(Var.ObtieneValor(User.Identity.Name, "IDBodega"))
        PasilloSurtido.IDCompania = CInt(Var.ObtieneValor(User.Identity.Name, "IDCia"))
        PasilloSurtido.IDProducto = Var.ObtieneValor(User.Identity.Name, "IDProducto")
        dsPasillo = PasilloSurtido.SeleccionaBuscaGeneral()

        If Not PasilloSurtido.Err Then
            Ubicacion.IDBodega = PasilloSurtido.IDBodega
            Ubicacion.IDUbicacion = CLng(txtIDUbicacionDestino.Text)
            Ubicacion.SeleccionaProceso()

            If Not Ubicacion.Err Then
                ' With no rows, the minimum and reorder boxes keep whatever they held, and only
                ' priority is set.
                If dsPasillo.Tables(0).Rows.Count > 0 Then
                    TxtMinimoOrdenar.Text = dsPasillo.Tables(0).Rows(0).Item("Minimo").ToString
                    TxtReordenar.Text = dsPasillo.Tables(0).Rows(0).Item("Reordenar").ToString
                End If
                TxtPrioridad.Text = CStr(Ubicacion.PrioridadPS)
                Return True
            Else
                lblMensaje.Text = Ubicacion.ErrorStr
                Return False
            End If
        Else
            lblMensaje.Text = PasilloSurtido.ErrorStr
            Return False
        End If
    End Function

    ''' <summary>
    ''' Checks priority first, then minimum, then reorder, and reports only the first non-numeric
    ''' one. This lets ActualizaPasilloSurtido convert all three with CDbl/CInt.
    ''' </summary>
    Private Function _ValidaDatos() As Boolean
        If IsNumeric(TxtPrioridad.Text) Then
            If IsNumeric(TxtMinimoOrdenar.Text) Then
                If IsNumeric(TxtReordenar.Text) Then
                    Return True
                Else
                    lblMensaje.Text = "El maximo a reordenar debe ser un dato numerico"
                    Return False
                End If
            Else
                lblMensaje.Text = "El minimo a ordenar debe ser un dato numerico"
                Return False
            End If
        Else
            lblMensaje.Text = "La prioridad debe ser un dato numerico"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when the split FAILED, not on success. _Traspaso treats True as the signal to
    ''' stop. _Cantidad is the amount to split off the conjunto.
    ''' </summary>
    Private Function _DividirConjunto(ByRef _IDConjunto As String, ByRef _Cantidad As Double) As Boolean
        Dim DivisionConjunto As DivisionConjunto_Class = New DivisionConjunto_Class
        Dim Var As VariablesRF_Class = New VariablesRF_Class
        Dim Err As Boolean

        Dim _IDUsuario As String = User.Identity.Name
        Dim _IDRol As Integer = CInt(Var.ObtieneValor(User.Identity.Name, "IDRol"))
        Dim _Observacion As String = "Division de pallet, opcion traspaso Pasillo surtido dimamico."
        Dim _TipoBloqueo As Integer = 1

        Err = False

        'llamamos al metodo que hace toda la validacion y divide el conjunto
        DivisionConjunto.ControlDivisionConjunto(_IDConjunto, _IDUsuario, _Cantidad, _IDRol, _Observacion, _TipoBloqueo, False)

        If DivisionConjunto.Err Then
            Err = True
            lblMensaje.Text = DivisionConjunto.ErrorStr
        End If

        DivisionConjunto = Nothing

        Return Err

    End Function

    ''' <summary>
    ''' Also returns True on failure. It moves one conjunto to the destination typed in
    ''' txtIDUbicacionDestino, using the user's stored role.
    ''' </summary>
    Private Function _TraspasoConjunto(ByRef IDBodega As String, ByRef IDConjunto As String) As Boolean


        Dim Traspaso As Traspaso_Class = New Traspaso_Class
        Dim Var As VariablesRF_Class = New VariablesRF_Class
        Dim Err As Boolean

        Err = False

        'llamamos al metodo que hace toda la validacion del traspaso    
        Traspaso.TraspasoInterno(IDConjunto, _
                                 User.Identity.Name, _
                                 CLng(IDBodega), _
                                 CLng(txtIDUbicacionDestino.Text), _
                                 CInt(Var.ObtieneValor(User.Identity.Name, "IDRol")))

        If Traspaso.Err Then
            Err = True
            lblMensaje.Text = Traspaso.ErrorStr.ToString
        End If

        Traspaso = Nothing
        Var = Nothing

        Return Err

    End Function

    ''' <summary>
    ''' Moves the requested quantity out of the source location by walking its conjuntos for the
    ''' product, sorted by Cantidad ascending. Whole conjuntos are moved while they fit. The first
    ''' one larger than what remains is split, and only the split-off part is moved. Returns True
    ''' only when no step failed.
    ''' </summary>
    Private Function _Traspaso() As Boolean
        Dim Conjunto As Conjunto_Class = New Conjunto_Class
        Dim Var As VariablesRF_Class = New VariablesRF_Class
        Dim dsConjunto As DataSet
        Dim dtConjunto As DataTable
        Dim drConjunto As DataRow
        Dim IDConjunto As String
        Dim Cantidad As Double
        Dim Cancelar As Boolean = False
        ' The remaining amount to move. It starts from the value stored by the quantity step and
        ' is reduced after each conjunto.
        Dim CantidadSolicitada As Double = Var.ObtieneValor(User.Identity.Name, "CantidadSol")
        Dim dsUbicacion As DataSet

        Conjunto.IDBodega = CInt(Var.ObtieneValor(User.Identity.Name, "IDBodega"))
        Conjunto.IDUbicacion = CLng(Var.ObtieneValor(User.Identity.Name, "IDUbicacion"))
        Conjunto.IDProducto = Var.ObtieneValor(User.Identity.Name, "IDProducto")
        Conjunto.CampoBusca = "Cantidad"
        Conjunto.TipoOrdena = "ASC"

        dsConjunto = Conjunto.SeleccionaBuscaGeneral(False)

        If Not Conjunto.Err Then
            If dsConjunto.Tables(0).Rows.Count > 0 Then
                dtConjunto = dsConjunto.Tables(0)

                For Each drConjunto In dtConjunto.Rows
                    IDConjunto = drConjunto("IDConjunto").ToString
                    ' The text is converted back to Double by the assignment.
                    Cantidad = drConjunto("Cantidad").ToString

                    ' Example: 15 requested, conjuntos of 10 and 20. The 10 fits and is moved
                    ' whole, leaving 5. The 20 is larger than 5, so 5 is split off and that new
                    ' conjunto is moved.
                    If Cantidad > CantidadSolicitada Then
                        'llamamos al metodo que divide el pallet
                        Cancelar = _DividirConjunto(IDConjunto, CantidadSolicitada)

                        If Cancelar = True Then
                            Exit For
                        End If

                        'obtenemos el ID conjunto sub conjunto nuevo
                        Conjunto.ConjuntoOrigen = IDConjunto
                        dsUbicacion = Conjunto.SeleccionaBuscaGeneral(False)

                        IDConjunto = IIf(dsUbicacion.Tables(0).Rows(0).IsNull("IDConjunto"), Nothing, dsUbicacion.Tables(0).Rows(0).Item("IDConjunto"))
                    End If

                    ' The full original Cantidad is subtracted even after a split. Because a split
                    ' only happens when Cantidad exceeds the remainder, the result then drops to
                    ' zero or below, and the loop always ends after a split. In the example, 5 -
                    ' 20 = -15.
                    CantidadSolicitada -= Cantidad

                    'llamamos al metodo que hace el traspaso
                    Cancelar = _TraspasoConjunto(Conjunto.IDBodega, IDConjunto)

                    If Cancelar = True Then
                        Exit For
                    End If

                    If CantidadSolicitada <= 0 Then
                        Exit For
                    End If
                Next
            Else
                ' An empty result is treated as a failure, with a message naming the product.
                Cancelar = True
                lblMensaje.Text = "No se han encontrado conjuntos para el producto " + Conjunto.IDProducto
            End If
        Else
            Cancelar = True
            lblMensaje.Text = Conjunto.ErrorStr
        End If

        If Cancelar = True Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' True when PasilloSurtido.SeleccionaProceso finds an entry for the given location with the
    ''' stored warehouse, company and product without raising Err.
    ''' </summary>
    Private Function _ESPasilloSurtido(ByVal _IDUbicacion As Integer) As Boolean
        Dim PasilloSurtido As PasilloSurtido_Class = New PasilloSurtido_Class
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        PasilloSurtido.IDUbicacion = _IDUbicacion
        PasilloSurtido.IDBodega = CInt(Var.ObtieneValor(User.Identity.Name, "IDBodega"))
        PasilloSurtido.IDCompania = CInt(Var.ObtieneValor(User.Identity.Name, "IDCia"))
        PasilloSurtido.IDProducto = Var.ObtieneValor(User.Identity.Name, "IDProducto")

        PasilloSurtido.SeleccionaProceso()
        If Not PasilloSurtido.Err Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs after a successful transfer. If the source location is itself a picking-aisle entry for
    ''' the product, and the requested amount equals the available amount found earlier, that entry
    ''' is removed. For example, 30 available with 30 moved removes it, and 25 moved keeps it.
    ''' </summary>
    Private Sub _ModificaUbicacionesPorInventario()
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        Dim _IDUbicacion As Integer = Var.ObtieneValor(User.Identity.Name, "IDUbicacion")
        Dim _IDUbicacionDestino As Integer = Var.ObtieneValor(User.Identity.Name, "IDUbicacionDestino")
        Dim _CantidadDisp As Double = Var.ObtieneValor(User.Identity.Name, "CantidadDisp")
        Dim _CantidadSol As Double = Var.ObtieneValor(User.Identity.Name, "CantidadSol")

        If _ESPasilloSurtido(_IDUbicacion) Then
            If _CantidadDisp = _CantidadSol Then
                _EliminaPasilloSurtido(_IDUbicacion)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the destination entry from the confirm form's values. The replenishment type is
    ''' fixed at 2 and DisponibleSurtido at "SI". The caller verifies the result with
    ''' _ESPasilloSurtido, since the Err state of this instance is not returned.
    ''' </summary>
    Private Sub _CreaPasilloSurtido(ByVal _IDUbicacion As Integer)
        Dim PasilloSurtido As PasilloSurtido_Class = New PasilloSurtido_Class
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        PasilloSurtido.IDBodega = CInt(Var.ObtieneValor(User.Identity.Name, "IDBodega"))
        PasilloSurtido.IDCompania = CInt(Var.ObtieneValor(User.Identity.Name, "IDCia"))
        PasilloSurtido.IDUbicacion = _IDUbicacion
        PasilloSurtido.IDProducto = Var.ObtieneValor(User.Identity.Name, "IDProducto")
        PasilloSurtido.Minimo = CDbl(TxtMinimoOrdenar.Text)
        PasilloSurtido.Reordenar = CDbl(TxtReordenar.Text)
        PasilloSurtido.Prioridad = CInt(TxtPrioridad.Text)

        PasilloSurtido.IDTipoReposicion = 2
        PasilloSurtido.DisponibleSurtido = "SI"

        PasilloSurtido.Agrega()

        Var = Nothing
    End Sub

    ''' <summary>
    ''' Removes the entry keyed by warehouse, company, location and stored product.
    ''' </summary>
    Private Sub _EliminaPasilloSurtido(ByVal _IDUbicacion As Integer)
        Dim PasilloSurtido As PasilloSurtido_Class = New PasilloSurtido_Class
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        PasilloSurtido.IDBodega = CInt(Var.ObtieneValor(User.Identity.Name, "IDBodega"))
        PasilloSurtido.IDCompania = CInt(Var.ObtieneValor(User.Identity.Name, "IDCia"))
        PasilloSurtido.IDUbicacion = _IDUbicacion
        PasilloSurtido.IDProducto = Var.ObtieneValor(User.Identity.Name, "IDProducto")

        PasilloSurtido.Elimina()

        Var = Nothing
    End Sub

    ''' <summary>
    ''' Deletes every stored variable of this user, so the next visit starts fresh with no "URL" or
    ''' "FormaActual". Response.Redirect with one argument then ends the current response.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        Var.IDUsuario = User.Identity.Name
        Var.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Response.Redirect("/Lorsanix/Radio/ra_Index.aspx")

    End Sub

    ''' <summary>
    ''' Shows the named panel and moves focus to its input. Panels are hidden by the handlers before
    ''' this is called. "frmMenu" leaves the page entirely. "frmNoAcceso", and any name not listed
    ''' such as the "Menu" stored by _usuarioBodega, shows nothing.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmConfirmaDatos"
                frmConfirmaDatos.Visible = True
                SetFocus(TxtPrioridad)
            Case "frmSolicitaUbicacionDestino"
                frmSolicitaUbicacionDestino.Visible = True
                SetFocus(txtIDUbicacionDestino)
            Case "frmSolicitaCantidad"
                frmSolicitaCantidad.Visible = True
                SetFocus(txtCantidad)
            Case "frmSolicitaProducto"
                frmSolicitaProducto.Visible = True
                SetFocus(txtProducto)
            Case "frmSolicitaUbicacion"
                frmSolicitaUbicacion.Visible = True
                SetFocus(txtIDUbicacion)
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmMuestraMensaje"
                'no se pone el foco ya que se ocultan los controles
                frmMuestraMensaje.Visible = True
            Case "frmNoAcceso"
        End Select
    End Sub

    ''' <summary>
    ''' Work happens only on the first request. On postbacks the button handlers drive the steps.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        If Not Page.IsPostBack Then
            If _ValidaPermisos(True) = True Then
                Var.SeleccionaProceso(User.Identity.Name, "URL")
                ' If the user has a stored URL for another page, they are sent back there, so a
                ' process left unfinished elsewhere is resumed before this one can start.
                If Not Var.Err And Var.Valor <> Nothing Then
                    If Var.Valor <> "/Radio/Traspasos/ra_PasilloSurtidoDinamico.aspx" Then
                        Response.Redirect(Var.Valor)
                    End If
                End If

                ' Claims the stored URL for this page. _ValidaForma then requires it on every
                ' later postback.
                Var.Escribe(User.Identity.Name, "URL", "/Radio/Traspasos/ra_PasilloSurtidoDinamico.aspx")

                'validamos que la bodega sea valida
                If _usuarioBodega() = True Then
                    Var.SeleccionaProceso(User.Identity.Name, "FormaActual")
                    ' Resumes at the stored step when one exists. A failed read means a new
                    ' process, which starts at the source location.
                    If Not Var.Err Then
                        _ActivaForma(Var.Valor)
                    Else
                        Var.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
                        frmSolicitaUbicacion.Visible = True
                        SetFocus(txtIDUbicacion)
                    End If
                Else
                    ' "frmMenu" replaces the "Menu" written by _usuarioBodega, so that accepting
                    ' the error message goes through _ActivaForma to the main menu.
                    Var.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                    frmMuestraMensaje.Visible = True
                End If
            Else
                frmMuestraMensaje.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaves the process from its first step. _MenuPrincipal clears the stored variables and
    ''' redirects.
    ''' </summary>
    Protected Sub cmdCancelarUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarUbicacion.Click
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        frmSolicitaUbicacion.Visible = False
        _ActivaForma("frmMenu")
    End Sub

    Private Sub cmdAceptarUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarUbicacion.Click
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        frmSolicitaUbicacion.Visible = False

        ' The stored step advances only after the form check, the numeric check and the state
        ' check all pass. Any failure shows the message, and the stored step stays at the source
        ' location.
        If _ValidaForma("frmSolicitaUbicacion") Then
            If _ValidaUbicacion(txtIDUbicacion.Text.Trim) Then
                If _ValidaEstadoUbicacion(CInt(txtIDUbicacion.Text.Trim)) = True Then
                    ' Stored as typed, untrimmed. Later steps read it back with CLng.
                    Var.Escribe(User.Identity.Name, "IDUbicacion", txtIDUbicacion.Text)
                    Var.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaProducto")
                    _ActivaForma("frmSolicitaProducto")
                Else
                    _ActivaForma("frmMuestraMensaje")
                End If
            Else
                _ActivaForma("frmMuestraMensaje")
            End If
        Else
            _ActivaForma("frmMuestraMensaje")
        End If

        Var = Nothing
    End Sub

    ''' <summary>
    ''' After the user accepts a message, control returns to whatever step is stored. This is also
    ''' how the success message leads back to the first step.
    ''' </summary>
    Private Sub cmdAceptarMensaje_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarMensaje.Click
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        ' Se oculta el error
        frmMuestraMensaje.Visible = False

        'corroboramos si no hay una forma actual.
        Var.SeleccionaProceso(User.Identity.Name, "FormaActual")
        ' No stored step means there is nothing to resume, so the user goes to the menu.
        If Var.Valor = Nothing Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma(Var.Valor)
        End If

        Var = Nothing

    End Sub

    ''' <summary>
    ''' Each cancel button steps back one form, stores that form as current and clears its input.
    ''' Other stored values are left alone and are overwritten when the step is repeated.
    ''' </summary>
    Private Sub cmdCancelarProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarProducto.Click
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        frmSolicitaProducto.Visible = False

        If _ValidaForma("frmSolicitaProducto") Then
            Var.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
            txtIDUbicacion.Text = Nothing
            _ActivaForma("frmSolicitaUbicacion")
        Else
            _ActivaForma("frmMuestraMensaje")
        End If

        Var = Nothing
    End Sub

    Private Sub cmdAceptarProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarProducto.Click
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        frmSolicitaProducto.Visible = False

        If _ValidaForma("frmSolicitaProducto") Then
            If _ValidaProducto() Then
                ' The product is stored only after the inventory check, which has already stored
                ' "CantidadDisp" for the next step.
                If _ValidaCantidadProducto() Then
                    Var.Escribe(User.Identity.Name, "IDProducto", txtProducto.Text.Trim)
                    Var.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaCantidad")
                    _ActivaForma("frmSolicitaCantidad")
                Else
                    _ActivaForma("frmMuestraMensaje")
                End If
            Else
                _ActivaForma("frmMuestraMensaje")
            End If
        Else
            _ActivaForma("frmMuestraMensaje")
        End If

    End Sub

    Private Sub cmdAceptarCantidad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarCantidad.Click
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        frmSolicitaCantidad.Visible = False

        ' AndAlso skips the quantity check when the form is out of sequence, so lblMensaje keeps
        ' the sequence message.
        If _ValidaForma("frmSolicitaCantidad") AndAlso _ValidaCantidadSolicitada() Then
            ' Stored after CDbl and CStr so that _Traspaso reads back a plain number.
            Var.Escribe(User.Identity.Name, "CantidadSol", CStr(CDbl(txtCantidad.Text)))
            Var.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacionDestino")
            _ActivaForma("frmSolicitaUbicacionDestino")
        Else
            _ActivaForma("frmMuestraMensaje")
        End If

        Var = Nothing

    End Sub

    Private Sub cmdCancelarCantidad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarCantidad.Click
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        frmSolicitaCantidad.Visible = False

        If _ValidaForma("frmSolicitaCantidad") Then
            Var.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaProducto")
            txtProducto.Text = Nothing
            _ActivaForma("frmSolicitaProducto")
        Else
            _ActivaForma("frmMuestraMensaje")
        End If

        Var = Nothing

    End Sub

    Private Sub cmdCancelarUbicacionDestino_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarUbicacionDestino.Click
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        frmSolicitaUbicacionDestino.Visible = False

        If _ValidaForma("frmSolicitaUbicacionDestino") Then
            Var.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaCantidad")
            txtCantidad.Text = Nothing
            _ActivaForma("frmSolicitaCantidad")
        Else
            _ActivaForma("frmMuestraMensaje")
        End If

        Var = Nothing
    End Sub

    Private Sub cmdAcptarUbicacionDestino_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAcptarUbicacionDestino.Click
        Dim Var As VariablesRF_Class = New VariablesRF_Class
        Dim Ubicacion As Ubicacion_Class = New Ubicacion_Class

        frmSolicitaUbicacionDestino.Visible = False

        If _ValidaForma("frmSolicitaUbicacionDestino") Then
            If _ValidaUbicacion(txtIDUbicacionDestino.Text.Trim) Then
                If _ValidaEstadoUbicacion(CInt(txtIDUbicacionDestino.Text.Trim)) = True Then
                    ' Both branches go on to the confirm form. They differ only in where the
                    ' proposed minimum, reorder and priority values come from.
                    If _ValidaPasilloSurtido() Then
                        Var.Escribe(User.Identity.Name, "IDUbicacionDestino", txtIDUbicacionDestino.Text.Trim)
                        Var.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaDatos")
                        _ActivaForma("frmConfirmaDatos")
                    Else
                        _RecuperaDatosPasilloSurtido()
                        Var.Escribe(User.Identity.Name, "IDUbicacionDestino", txtIDUbicacionDestino.Text.Trim)
                        Var.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaDatos")
                        _ActivaForma("frmConfirmaDatos")
                    End If
                Else
                    _ActivaForma("frmMuestraMensaje")
                End If
            Else
                _ActivaForma("frmMuestraMensaje")
            End If
        Else
            _ActivaForma("frmMuestraMensaje")
        End If

        Var = Nothing

    End Sub

    Private Sub BtnCancelarConfirma_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCancelarConfirma.Click
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        frmConfirmaDatos.Visible = False

        If _ValidaForma("frmConfirmaDatos") Then
            Var.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacionDestino")
            txtIDUbicacionDestino.Text = Nothing
            _ActivaForma("frmSolicitaUbicacionDestino")
        Else
            _ActivaForma("frmMuestraMensaje")
        End If

        Var = Nothing
    End Sub

    ''' <summary>
    ''' Order matters. First the destination entry is saved, then the stock is moved, and only after
    ''' a successful move is the source entry reviewed. A failure at any stage shows the message and
    ''' keeps "FormaActual" at "frmConfirmaDatos", so the user can retry from the confirm form.
    ''' </summary>
    Private Sub BtnAceptaConfirma_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnAceptaConfirma.Click
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        frmConfirmaDatos.Visible = False

        If _ValidaForma("frmConfirmaDatos") AndAlso _ValidaDatos() Then
            If ActualizaPasilloSurtido() Then
                'Ahora generamos el traspaso
                If _Traspaso() = True Then
                    'verificamos si la ubicacion del lugar es un pasillo surtido , si lo es la eliminamos.
                    _ModificaUbicacionesPorInventario()

                    ' Resets to the first step for the next transfer. The success text is shown
                    ' first, and accepting it resumes at "frmSolicitaUbicacion".
                    txtIDUbicacion.Text = Nothing
                    Var.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
                    lblMensaje.Text = "Traspaso realizado con exito!!"
                    _ActivaForma("frmMuestraMensaje")
                Else
                    _ActivaForma("frmMuestraMensaje")
                End If
            Else
                _ActivaForma("frmMuestraMensaje")
            End If
        Else
            _ActivaForma("frmMuestraMensaje")
        End If

        Var = Nothing
    End Sub

    ''' <summary>
    ''' Saves the confirm form's values for the destination, warehouse, company and product. An
    ''' existing entry keeps its replenishment type and DisponibleSurtido and gets new minimum,
    ''' reorder and priority values through Modifica. With no entry, one is created and then looked
    ''' up again to confirm it exists.
    ''' </summary>
    Private Function ActualizaPasilloSurtido() As Boolean
        Dim PasilloSurtido As PasilloSurtido_Class = New PasilloSurtido_Class
        Dim Var As VariablesRF_Class = New VariablesRF_Class
        Dim dsPasilloSurtido As DataSet

        PasilloSurtido.IDUbicacion = CLng(txtIDUbicacionDestino.Text)
        PasilloSurtido.IDBodega = CInt(Var.ObtieneValor(User.Identity.Name, "IDBodega"))
        PasilloSurtido.IDCompania = CInt(Var.ObtieneValor(User.Identity.Name, "IDCia"))
        PasilloSurtido.IDProducto = Var.ObtieneValor(User.Identity.Name, "IDProducto")

        dsPasilloSurtido = PasilloSurtido.SeleccionaLlave()

        If dsPasilloSurtido.Tables(0).Rows.Count > 0 Then
            PasilloSurtido.IDTipoReposicion = CInt(dsPasilloSurtido.Tables(0).Rows(0).Item("IDTipoReposicion").ToString)
            PasilloSurtido.DisponibleSurtido = dsPasilloSurtido.Tables(0).Rows(0).Item("DisponibleSurtido").ToString
            PasilloSurtido.Minimo = CDbl(TxtMinimoOrdenar.Text)
            PasilloSurtido.Reordenar = CDbl(TxtReordenar.Text)
            PasilloSurtido.Prioridad = CInt(TxtPrioridad.Text)
            PasilloSurtido.Modifica()
        Else
            _CreaPasilloSurtido(CInt(txtIDUbicacionDestino.Text.Trim))
            If Not _ESPasilloSurtido(CInt(txtIDUbicacionDestino.Text.Trim)) Then
                lblMensaje.Text = "No se pudo registrar la ubicacion destino en el pasillo surtido.."
                Return False
            End If
        End If

        ' Err is read from this instance, which ran SeleccionaLlave and, for an existing entry,
        ' Modifica.
        If PasilloSurtido.Err Then
            lblMensaje.Text = PasilloSurtido.ErrorStr
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Counts the source location's pallets for the stored warehouse, company and product, through
    ''' CuentaPorCondicion with the location, product and quantity option.
    ''' </summary>
    Private Function ValidaCantidadUbicacionOrigen() As Double
        Dim Conjunto As Conjunto_Class = New Conjunto_Class
        Dim Var As VariablesRF_Class = New VariablesRF_Class

        Conjunto.IDBodega = CInt(Var.ObtieneValor(User.Identity.Name, "IDBodega"))
        Conjunto.IDUbicacion = CLng(Var.ObtieneValor(User.Identity.Name, "IDUbicacion"))
        Conjunto.IDCompania = CInt(Var.ObtieneValor(User.Identity.Name, "IDCia"))
        Conjunto.IDProducto = Var.ObtieneValor(User.Identity.Name, "IDProducto")

        Return Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdCantidad, Conjunto_Class.TipoCuenta.CuentaPallet)

    End Function

End Class
