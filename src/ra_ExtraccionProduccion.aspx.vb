' Runs a step-by-step extraction of one supplier lot. The operator enters the lot, its quality
' state and a box count, is sent to each location holding that lot, confirms location and pallet,
' and each confirmed pallet (or a split-off part of it) is moved. Distribution then zeroes the
' collected sets and re-enters them in container-sized batches at the final location. Progress
' lives in per-user variables read with ObtieneValor and written with Escribe, keyed by the user
' name: FormaActual names the step to show and Cuenta the current row of the lot query. Every
' postback and every message acknowledgement resumes from FormaActual through _ActivaForma.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class ra_ExtraccionProduccion
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Controls declared from the page markup. Six HtmlForm containers (frmSolicitaLote,
    ''' frmSolicitaUbicacion, frmSolicitaPallet, frmDistribuir, frmImprimir, frmMuestraMensaje) each
    ''' hold one step's panel, and _ActivaForma makes exactly one of them visible.
    ''' </summary>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents frmSolicitaLote As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents PanelSolicitaLote As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtLote As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtCajasXModelo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtEstadoCalidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdAceptarLote As Global.System.Web.UI.WebControls.Button
    Protected WithEvents cmdCancelarLote As Global.System.Web.UI.WebControls.Button
    Protected WithEvents frmSolicitaUbicacion As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents PnlSolicitaUbicacion As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the location the operator must go to. Its text survives the postback and is read back
    ''' by _ValidaUbicacion and by _ExisteProductoPorRecolectar, which converts it with CInt, so it
    ''' must hold a number there.
    ''' </summary>
    Protected WithEvents lblUbicacion As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblSector As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LblPasillo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPosX As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPosY As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtIDUbicacion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdAceptarUbicacion As Global.System.Web.UI.WebControls.Button
    Protected WithEvents frmSolicitaPallet As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents pnlSolicitaPallet As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the pallet id the operator must scan; _ValidaPallet compares the scanned text against
    ''' it.
    ''' </summary>
    Protected WithEvents lblPallet As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProducto As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblMuestraCantidad As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCantidad As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TxtPallet As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdAceptarPallet As Global.System.Web.UI.WebControls.Button
    Protected WithEvents frmDistribuir As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents pnlDistribuir As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdDistribuir As Global.System.Web.UI.WebControls.Button
    Protected WithEvents frmImprimir As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents pnlImprimir As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdImprimir As Global.System.Web.UI.WebControls.Button
    Protected WithEvents frmMuestraMensaje As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents PanelMuestraMensaje As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Shared message label that every helper writes into on failure; callers then activate
    ''' frmMuestraMensaje to display it.
    ''' </summary>
    Protected WithEvents lblMensaje As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptarMensaje As Global.System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Moves one set during distribution and records how much of it counts toward the current
    ''' container. It reads IDConjunto, CantidadConjunto (what the set holds) and Cantidad (what is
    ''' requested). A larger set is split and the split-off part is moved, with CantidadAsociada set
    ''' to the request and Faltante to 0. Otherwise the whole set moves, CantidadAsociada becomes
    ''' its quantity, and Faltante becomes CajaXContenedor minus it. Returns True on success, the
    ''' inverse of the helpers it calls.
    ''' </summary>
    Private Function _TraspasoDist() As Boolean
        Dim ConjuntoNegocios As WMS.Conjunto_Class
        Dim DataSet As System.Data.DataSet
        Dim VariablesRFNegocios As WMS.VariablesRF_Class
        Dim IDConjunto As String
        Dim Cantidad As Double
        Dim CantidadSolicitada As Double
        Dim HuboError As Boolean = False

        ConjuntoNegocios = New WMS.Conjunto_Class
        VariablesRFNegocios = New WMS.VariablesRF_Class

        IDConjunto = VariablesRFNegocios.ObtieneValor(User.Identity.Name, "IDConjunto")

        Cantidad = VariablesRFNegocios.ObtieneValor(User.Identity.Name, "CantidadConjunto")
        CantidadSolicitada = VariablesRFNegocios.ObtieneValor(User.Identity.Name, "Cantidad")

        ' Example: the set holds 30 and 20 are requested, so 20 are split off, moved and recorded
        ' as CantidadAsociada 20 with Faltante 0.
        If Cantidad > CantidadSolicitada Then
            ' _DividirConjunto returns True on error, so HuboError keeps that meaning and a failed
            ' split skips the move entirely.
            HuboError = _DividirConjunto(IDConjunto, CantidadSolicitada)
            If Not (HuboError) Then
                ConjuntoNegocios.ConjuntoOrigen = IDConjunto
                ' The split-off set is looked up by its origin set and the initial location. Row 0
                ' of the result is read without a row-count check, so the search has to return it.
                ConjuntoNegocios.IDUbicacion = VariablesRFNegocios.ObtieneValor(User.Identity.Name, "IDUbicacionInicial")
                VariablesRFNegocios.Escribe(User.Identity.Name, "CantidadAsociada", CantidadSolicitada)
                DataSet = ConjuntoNegocios.SeleccionaBuscaGeneral(False)
                ' A null IDConjunto in that row becomes Nothing before it is moved and stored.
                IDConjunto = CStr(IIf(DataSet.Tables(0).Rows(0).IsNull("IDConjunto"), Nothing, DataSet.Tables(0).Rows(0).Item("IDConjunto")))
                CantidadSolicitada = CantidadSolicitada - Cantidad
                ' In this branch the warehouse comes from the found row, not from the IDBodega
                ' variable used in the whole-set branch.
                HuboError = _TraspasoConjunto(DataSet.Tables(0).Rows(0).Item("IDBodega"), IDConjunto)
                VariablesRFNegocios.Escribe(User.Identity.Name, "IDConjunto", IDConjunto)
                VariablesRFNegocios.Escribe(User.Identity.Name, "Faltante", 0)
            End If
        ElseIf Cantidad <= CantidadSolicitada Then
            ' Whole-set branch: the set holds no more than requested, so it moves unchanged under
            ' its own id with the warehouse taken from the user variables.
            HuboError = _TraspasoConjunto(VariablesRFNegocios.ObtieneValor(User.Identity.Name, "IDBodega"), IDConjunto)
            VariablesRFNegocios.Escribe(User.Identity.Name, "IDConjunto", IDConjunto)
            VariablesRFNegocios.Escribe(User.Identity.Name, "CantidadAsociada", Cantidad)
            ' The inner CInt converts the stored text and the outer one rounds the Double
            ' difference. Example: CajaXContenedor 20 and a set holding 8 give Faltante 12, which
            ' _Distribucion then requests from the next set.
            Dim Faltante As Integer = CInt(CInt(VariablesRFNegocios.ObtieneValor(User.Identity.Name, "CajaXContenedor")) - Cantidad)
            VariablesRFNegocios.Escribe(User.Identity.Name, "Faltante", Faltante)
        End If

        VariablesRFNegocios = Nothing
        ConjuntoNegocios = Nothing

        ' The result is inverted here, so callers read True as success.
        If (HuboError) Then
            _TraspasoDist = False
        Else
            _TraspasoDist = True
        End If
    End Function
    ''' <summary>
    ''' Returns the IDContenedor of the first row when containers are sorted descending by
    ''' IDContenedor. If the query errors or returns no rows, the function value is never assigned
    ''' and the result is Nothing.
    ''' </summary>
    Private Function IDContenedor() As String
        Dim Contenedores As WMS.Contenedor_Class
        Dim Contenedor As System.Data.DataSet

        Contenedores = New WMS.Contenedor_Class

        Contenedores.CampoOrdena = "IDContenedor"
        Contenedores.TipoOrdena = "Desc"
        Contenedor = Contenedores.SeleccionaBusca
        If Not Contenedores.Err Then
            If Contenedor.Tables(0).Rows.Count > 0 Then
                IDContenedor = Contenedor.Tables(0).Rows(0).Item("IDContenedor")
            End If
        End If

    End Function
    ''' <summary>
    ''' Checks that the user is tied to exactly one warehouse and stores that warehouse in the user
    ''' variables. It also makes sure company and role agree between the session and the variables.
    ''' On any problem it returns False, sets a message and writes FormaActual = frmMenu, so
    ''' acknowledging the message leads to _MenuPrincipal.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim IDUsuario As String
        Dim IDBodega As Long
        Dim Resultado As Boolean
        Dim BodegasNegocios As WMS.UsuarioBodegaCompania_Class
        Dim Bodegas As DataSet
        Dim Variables As WMS.VariablesRF_Class

        IDUsuario = User.Identity.Name
        ' Assigning Nothing to a Long sets it to 0.
        IDBodega = Nothing
        Resultado = True
        BodegasNegocios = New WMS.UsuarioBodegaCompania_Class
        Variables = New WMS.VariablesRF_Class
        ' The message is cleared first, so only text from this check is shown afterwards.
        lblMensaje.Text = Nothing

        BodegasNegocios.IDUsuario = IDUsuario

        Bodegas = BodegasNegocios.Selecciona(WMS.UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not (BodegasNegocios.Err) Then
            ' Any count other than exactly one, including zero, takes the configuration-error
            ' branch, whose text speaks of more than one warehouse.
            If Bodegas.Tables(0).Rows.Count = 1 Then
                IDBodega = CLng(Bodegas.Tables(0).Rows(0).Item("IDBodega"))
                Variables.Escribe(User.Identity.Name, "IDBodega", IDBodega.ToString)
                ' Company is synchronized in whichever direction has the value. An empty session
                ' loads it from the stored IDCia variable; otherwise the session value is written
                ' into the variable.
                If Session("Cia") = Nothing Then
                    Variables.SeleccionaProceso(User.Identity.Name, "IDCia")
                    If Not (Variables.Err) Then
                        Session("Cia") = CLng(Variables.Valor)
                    Else
                        Resultado = False
                    End If

                Else
                    Variables.Escribe(User.Identity.Name, "IDCia", Session("Cia").ToString)
                End If
                ' Role follows the same rule as company, using IDRol and Session("Rol").
                If Session("Rol") = Nothing Then
                    Variables.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not (Variables.Err) Then
                        Session("Rol") = CLng(Variables.Valor)
                    Else
                        Resultado = False
                    End If

                Else
                    Variables.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If
                ' A failure on either company or role is reported once, after both have been
                ' tried.
                If Resultado = False Then
                    lblMensaje.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                    Variables.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                End If
            Else
                Resultado = False
                lblMensaje.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
                Variables.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
            End If
        Else
            Resultado = False
            lblMensaje.Text = BodegasNegocios.ErrorStr
            Variables.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
        End If
        ' The dataset is disposed on every path, including the error branches.
        If Bodegas IsNot Nothing Then
            Bodegas.Dispose()
            Bodegas = Nothing
        End If
        Return Resultado
    End Function
    ''' <summary>
    ''' Hands the accumulated label text and its extension to the label class to produce the
    ''' container-label output, passing 0 copies and a final argument of 1 unchanged. Returns True
    ''' on success; on error the class's message goes to lblMensaje.
    ''' </summary>
    Private Function GeneraArchivo(ByVal _Extension As String, ByVal _CadenaEtiqueta As String) As Boolean
        Dim EtiquetaNegocio As WMS.GeneraEtiqueta_Class
        Dim IDUsuario As String
        Dim Copias As Integer
        Dim Resultado As Boolean

        EtiquetaNegocio = New WMS.GeneraEtiqueta_Class

        IDUsuario = User.Identity.Name
        Copias = 0

        EtiquetaNegocio.GeneraArchivo(IDUsuario, Copias, WMS.GeneraEtiqueta_Class.TipoEtiqueta.Contenedor, _Extension, _CadenaEtiqueta, 1)

        If EtiquetaNegocio.Err Then
            lblMensaje.Text = EtiquetaNegocio.ErrorStr
            Resultado = False
        Else
            Resultado = True
        End If

        Return Resultado
    End Function
    ''' <summary>
    ''' Builds the label for one container through GeneraEtiqueta_Class.Contenedor, with warehouse
    ''' and company from the user variables and one copy. _CadenaEtiqueta and _Extension are ByRef
    ''' and passed straight through, so whatever the label class leaves in them reaches the caller.
    ''' _Imprimir reuses the same two variables for every container and then hands them to
    ''' GeneraArchivo. Returns True on success, or False with the class's message.
    ''' </summary>
    Private Function Imprimir(ByVal _IDContenedor As String, ByVal _IDTipoContenedor As Integer, ByRef _CadenaEtiqueta As String, ByRef _Extension As String) As Boolean
        Dim VariablesNegocios As WMS.VariablesRF_Class
        Dim EtiquetaNegocio As WMS.GeneraEtiqueta_Class
        Dim TipoEtiqueta As Integer
        Dim IDBodega As Long
        Dim IDCia As Long
        Dim IDUsuario As String
        Dim Copias As Long

        VariablesNegocios = New WMS.VariablesRF_Class
        EtiquetaNegocio = New WMS.GeneraEtiqueta_Class

        TipoEtiqueta = _IDTipoContenedor
        IDBodega = CLng(VariablesNegocios.ObtieneValor(User.Identity.Name, "IDBodega"))
        IDCia = CLng(VariablesNegocios.ObtieneValor(User.Identity.Name, "IDCia"))
        IDUsuario = User.Identity.Name
        Copias = 1

        ' Fix on a whole Long returns the same value, so exactly one copy is requested.
        EtiquetaNegocio.Contenedor(IDBodega, IDCia, _IDTipoContenedor, _IDContenedor, IDUsuario, Fix(Copias), _CadenaEtiqueta, _Extension)

        If EtiquetaNegocio.Err Then
            lblMensaje.Text = EtiquetaNegocio.ErrorStr
            Imprimir = False
        Else
            Imprimir = True
        End If

    End Function
    ''' <summary>
    ''' Confirms the scanned pallet by comparing the textbox and lblPallet, both trimmed; it reads
    ''' TxtPallet itself rather than the parameter. On a match the trimmed text is stored as
    ''' IDConjunto, which _Traspaso reads next.
    ''' </summary>
    Private Function _ValidaPallet(ByVal _IDPallet As String) As Boolean
        Dim Resultado As Boolean = False
        Dim VariablesNegocios As WMS.VariablesRF_Class

        VariablesNegocios = New WMS.VariablesRF_Class

        If TxtPallet.Text.Trim = lblPallet.Text.Trim Then
            VariablesNegocios.Escribe(User.Identity.Name, "IDConjunto", TxtPallet.Text.Trim)
            Resultado = True
        Else
            ' The expected pallet is repeated in the message so the operator knows what to scan.
            lblMensaje.Text = "El Pallet no corresponde, favor de digitar el pallet " & lblPallet.Text
        End If
        VariablesNegocios = Nothing
        Return Resultado
    End Function
    ''' <summary>
    ''' The scanned location must be numeric and, once trimmed, equal the text of lblUbicacion,
    ''' which is not trimmed. Example: "105" against a label of "105" passes, while "105a" fails the
    ''' numeric check. On either failure the input is cleared so the operator scans again.
    ''' </summary>
    Private Function _ValidaUbicacion(ByVal _IDUbicacion As String) As Boolean
        Dim Resultado As Boolean = False
        If IsNumeric(_IDUbicacion) = True Then
            If txtIDUbicacion.Text.Trim = lblUbicacion.Text Then
                Resultado = True
            Else
                txtIDUbicacion.Text = Nothing
                lblMensaje.Text = "La ubicacion no corresponde, favor de dirigirse a la ubicacion " & lblUbicacion.Text
            End If
        Else
            lblMensaje.Text = "Debe de ser numerico la Ubicacion.."
            txtIDUbicacion.Text = Nothing
        End If
        Return Resultado
    End Function
    ''' <summary>
    ''' Splits _Cantidad off set _IDConjunto through DivisionConjunto_Class. It first follows the
    ''' set to its ingreso document and that document's ingreso configuration (warehouse, company,
    ''' ingreso type). MantenerMismoLote is True only if all three lookups succeed and
    ''' NuevoLoteArmadoIncompleto is "SI". Role comes from the IDRol variable, the client is fixed
    ''' at 1 and the process name is fixed text. Returns True when the split fails, with the message
    ''' in lblMensaje, and False when it succeeds.
    ''' </summary>
    Private Function _DividirConjunto(ByRef _IDConjunto As String, ByRef _Cantidad As Double) As Boolean
        Dim DivisionConjuntoNegocios As WMS.DivisionConjunto_Class
        Dim VariablesRfNegocios As WMS.VariablesRF_Class
        Dim IDUsuario As String
        Dim IDRol As Integer
        Dim NombreProceso As String
        Dim IDCliente As Integer
        Dim MantenerMismoLote As Boolean

        DivisionConjuntoNegocios = New WMS.DivisionConjunto_Class
        VariablesRfNegocios = New WMS.VariablesRF_Class

        IDUsuario = User.Identity.Name
        IDRol = VariablesRfNegocios.ObtieneValor(User.Identity.Name, "IDRol")
        NombreProceso = "Division de pallet, opcion Extraccion de produccion."
        IDCliente = 1

        Dim ConfiguracionNegocio As WMS.ConfiguracionIngreso_Class
        Dim NegociosConjunto As WMS.Conjunto_Class
        Dim DocIngresoNegocios As WMS.DocumentoIngreso_Class

        ConfiguracionNegocio = New WMS.ConfiguracionIngreso_Class
        NegociosConjunto = New WMS.Conjunto_Class
        DocIngresoNegocios = New WMS.DocumentoIngreso_Class

        NegociosConjunto.IDConjunto = _IDConjunto
        NegociosConjunto.SeleccionaProceso(WMS.Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        ' A failed lookup is not reported; the split still runs with MantenerMismoLote left False.
        If Not NegociosConjunto.Err Then
            DocIngresoNegocios.IDDocumentoIngreso = NegociosConjunto.IDDocumentoIngreso
            DocIngresoNegocios.SeleccionaProceso(WMS.DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
            If Not DocIngresoNegocios.Err Then
                ConfiguracionNegocio.IDBodega = DocIngresoNegocios.IDBodega
                ConfiguracionNegocio.IDCompania = DocIngresoNegocios.IDCompania
                ConfiguracionNegocio.IDTipoIngreso = DocIngresoNegocios.IDTipoIngreso
                ConfiguracionNegocio.SeleccionaProceso()
                If Not (ConfiguracionNegocio.Err) Then
                    If ConfiguracionNegocio.NuevoLoteArmadoIncompleto = "SI" Then
                        MantenerMismoLote = True
                    End If
                End If
            End If
        End If

        ' The result is set to False before the call, so only a division error turns it True.
        _DividirConjunto = False
        DivisionConjuntoNegocios.ControlDivisionConjunto(_IDConjunto, IDUsuario, _Cantidad, IDRol, NombreProceso, IDCliente, MantenerMismoLote)

        If DivisionConjuntoNegocios.Err Then
            _DividirConjunto = True
            lblMensaje.Text = DivisionConjuntoNegocios.ErrorStr
        End If
        DocIngresoNegocios = Nothing
        ConfiguracionNegocio = Nothing
        NegociosConjunto = Nothing
        DivisionConjuntoNegocios = Nothing
    End Function
    ''' <summary>
    ''' Moves one set internally to the location stored in IDUbicacionDestino, within the given
    ''' warehouse and using the user's role. IDBodega arrives as text or a data-row value and is
    ''' converted with CLng. Returns True on error, with the message set, and False on success.
    ''' </summary>
    Private Function _TraspasoConjunto(ByRef IDBodega As String, ByRef IDConjunto As String) As Boolean
        Dim TraspasoNegocio As WMS.Traspaso_Class
        Dim VariablesNegocios As WMS.VariablesRF_Class

        TraspasoNegocio = New WMS.Traspaso_Class
        VariablesNegocios = New WMS.VariablesRF_Class

        _TraspasoConjunto = False

        TraspasoNegocio.TraspasoInterno(IDConjunto, User.Identity.Name, CLng(IDBodega), VariablesNegocios.ObtieneValor(User.Identity.Name, "IDUbicacionDestino"), VariablesNegocios.ObtieneValor(User.Identity.Name, "IDRol"))

        If TraspasoNegocio.Err Then
            _TraspasoConjunto = True
            lblMensaje.Text = TraspasoNegocio.ErrorStr.ToString
        End If
        TraspasoNegocio = Nothing
        VariablesNegocios = Nothing
    End Function
    ''' <summary>
    ''' Moves the pallet the operator just confirmed during collection. If the set holds more than
    ''' requested (CantidadConjunto against Cantidad), the requested amount is split off. The set
    ''' with the highest IDConjunto among those whose origin is the original is then moved.
    ''' Otherwise the whole set moves. Either way IDConjunto is rewritten to the set that moved,
    ''' with IDUbicacionDestino as the destination. Returns True on success.
    ''' </summary>
    Private Function _Traspaso() As Boolean
        Dim ConjuntoNegocios As WMS.Conjunto_Class
        Dim DataSet As System.Data.DataSet
        Dim VariablesRFNegocios As WMS.VariablesRF_Class
        Dim IDConjunto As String
        Dim Cantidad As Double
        Dim CantidadSolicitada As Double
        Dim HuboError As Boolean = False

        ConjuntoNegocios = New WMS.Conjunto_Class
        VariablesRFNegocios = New WMS.VariablesRF_Class

        IDConjunto = VariablesRFNegocios.ObtieneValor(User.Identity.Name, "IDConjunto")

        Cantidad = VariablesRFNegocios.ObtieneValor(User.Identity.Name, "CantidadConjunto")
        CantidadSolicitada = VariablesRFNegocios.ObtieneValor(User.Identity.Name, "Cantidad")

        ' Example: the pallet holds 100 and 60 are requested, so 60 are split off and the set
        ' found below is the one moved.
        If Cantidad > CantidadSolicitada Then
            HuboError = _DividirConjunto(IDConjunto, CantidadSolicitada)
            If Not (HuboError) Then
                ConjuntoNegocios.ConjuntoOrigen = IDConjunto
                ' Sorting by IDConjunto descending puts the highest id with this origin in row 0,
                ' and row 0 is read without a count check.
                ConjuntoNegocios.CampoOrdena = "IDConjunto"
                ConjuntoNegocios.TipoOrdena = "Desc"
                DataSet = ConjuntoNegocios.SeleccionaBuscaGeneral(False)
                IDConjunto = CStr(IIf(DataSet.Tables(0).Rows(0).IsNull("IDConjunto"), Nothing, DataSet.Tables(0).Rows(0).Item("IDConjunto")))
                CantidadSolicitada = CantidadSolicitada - Cantidad
                HuboError = _TraspasoConjunto(DataSet.Tables(0).Rows(0).Item("IDBodega"), IDConjunto)
                VariablesRFNegocios.Escribe(User.Identity.Name, "IDConjunto", IDConjunto)
            End If
        ElseIf Cantidad <= CantidadSolicitada Then
            ' In the whole-set branch the warehouse comes from the IDBodega variable written by
            ' _usuarioBodega.
            HuboError = _TraspasoConjunto(VariablesRFNegocios.ObtieneValor(User.Identity.Name, "IDBodega"), IDConjunto)
            VariablesRFNegocios.Escribe(User.Identity.Name, "IDConjunto", IDConjunto)
        End If

        VariablesRFNegocios = Nothing
        ConjuntoNegocios = Nothing

        If (HuboError) Then
            _Traspaso = False
        Else
            _Traspaso = True
        End If
    End Function
    ''' <summary>
    ''' Advances to the next row of the lot query still to be collected and chooses the next step.
    ''' It returns True when another row remains, having written FormaActual as frmSolicitaPallet
    ''' (same location as before) or frmSolicitaUbicacion (a new location). It returns False when
    ''' nothing remains, after writing FormaActual = frmDistribuir and a message. A failed query
    ''' returns False with the error message.
    ''' </summary>
    Private Function _ExisteProductoPorRecolectar() As Boolean
        Dim ConjuntoNegocios As WMS.Conjunto_Class
        Dim VariablesNegocios As WMS.VariablesRF_Class
        Dim Conjunto As System.Data.DataSet
        Dim Contador As Integer
        Dim Cuenta As Integer
        Dim Ubicacion As Integer

        _ExisteProductoPorRecolectar = False
        ConjuntoNegocios = New WMS.Conjunto_Class
        VariablesNegocios = New WMS.VariablesRF_Class

        Cuenta = VariablesNegocios.ObtieneValor(User.Identity.Name, "Cuenta")
        ' The location just visited is read from the label and the label is then cleared, so the
        ' scan below can tell whether any row qualified.
        Ubicacion = CInt(lblUbicacion.Text)
        lblUbicacion.Text = Nothing

        ConjuntoNegocios.LoteProveedor = VariablesNegocios.ObtieneValor(User.Identity.Name, "LoteProveedor")
        ConjuntoNegocios.IDEstadoCalidad = VariablesNegocios.ObtieneValor(User.Identity.Name, "IDEstadoCalidad")
        Conjunto = ConjuntoNegocios.Selecciona(WMS.Conjunto_Class.OpcionConsulta.SeleccionaPorLoteProveedorExtraccion)
        ' Cuenta moves past the row just collected. Example: with Cuenta stored as 2, the scan
        ' starts at row 3.
        Cuenta = Cuenta + 1

        If Not ConjuntoNegocios.Err Then
            ' Row Cuenta exists only if Rows.Count exceeds it; with 4 rows and Cuenta 4 the else
            ' branch runs.
            If Conjunto.Tables(0).Rows.Count > Cuenta Then
                For Contador = Cuenta To Conjunto.Tables(0).Rows.Count - 1 Step 1
                    ' Rows at the initial or final location are skipped. Collected pallets are
                    ' moved into the initial location, and distribution fills the final one.
                    If Conjunto.Tables(0).Rows(Contador).Item("IDUbicacion") <> VariablesNegocios.ObtieneValor(User.Identity.Name, "IDUbicacionInicial") And Conjunto.Tables(0).Rows(Contador).Item("IDUbicacion") <> VariablesNegocios.ObtieneValor(User.Identity.Name, "IDUbicacionFinal") Then

                        lblUbicacion.Text = Conjunto.Tables(0).Rows(Contador).Item("IDUbicacion")
                        Cuenta = Contador
                        Exit For
                    End If
                Next
                ' The label is empty when no row qualified, and VB treats an empty string as equal
                ' to Nothing.
                If lblUbicacion.Text <> Nothing Then
                    VariablesNegocios.Escribe(User.Identity.Name, "Cuenta", Cuenta)
                    Dim CajasXModelo As Double
                    ' The integer location is compared with the label text through VB conversion.
                    ' A match means the next pallet is where the operator already stands, so the
                    ' location prompt is skipped and the same fields cmdAceptarUbicacion fills are
                    ' filled here.
                    If Ubicacion = lblUbicacion.Text Then
                        _ExisteProductoPorRecolectar = True
                        ' The re-query uses txtLote.Text with the IDEstadoCalidad already set, and
                        ' row Cuenta is read on the assumption that both queries return rows in
                        ' the same order.
                        ConjuntoNegocios.LoteProveedor = txtLote.Text
                        Conjunto = ConjuntoNegocios.Selecciona(WMS.Conjunto_Class.OpcionConsulta.SeleccionaPorLoteProveedorExtraccion)
                        If Not ConjuntoNegocios.Err Then
                            CajasXModelo = VariablesNegocios.ObtieneValor(User.Identity.Name, "CajasXModelo")
                            lblPallet.Text = Conjunto.Tables(0).Rows(Cuenta).Item("IDConjunto")

                            lblProducto.Text = Conjunto.Tables(0).Rows(Cuenta).Item("IDProducto") & " | " & Conjunto.Tables(0).Rows(Cuenta).Item("NombreProducto")

                            lblCantidad.Text = (Conjunto.Tables(0).Rows(Cuenta).Item("UnidadXCaja") * CajasXModelo)
                            lblMuestraCantidad.Text = CStr(CajasXModelo) & " cajas de " & Conjunto.Tables(0).Rows(Cuenta).Item("UnidadXCaja") & " piezas c/u = " & lblCantidad.Text & " piezas"
                            VariablesNegocios.Escribe(User.Identity.Name, "Cantidad", lblCantidad.Text)
                            VariablesNegocios.Escribe(User.Identity.Name, "CantidadT", lblCantidad.Text)
                            ' txtIDUbicacion still holds the location scanned at the last
                            ' confirmation, so it is recorded again as the current location.
                            VariablesNegocios.Escribe(User.Identity.Name, "IDUbicacion", txtIDUbicacion.Text)
                            VariablesNegocios.Escribe(User.Identity.Name, "IDUbicacionPrimera", txtIDUbicacion.Text)

                            VariablesNegocios.Escribe(User.Identity.Name, "CantidadConjunto", Conjunto.Tables(0).Rows(Cuenta).Item("Cantidad"))
                            VariablesNegocios.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaPallet")
                            TxtPallet.Text = Nothing
                        End If
                    Else
                        ' For a different location its details are loaded into the labels. If that
                        ' lookup fails, the result stays False and the message from
                        ' _valoresUbicacion is shown.
                        If _valoresUbicacion(lblUbicacion.Text) Then
                            VariablesNegocios.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
                            txtIDUbicacion.Text = Nothing
                            _ExisteProductoPorRecolectar = True
                        End If
                    End If
                Else
                    ' When nothing remains, Cuenta is saved, IDUbicacionPrimera is removed and
                    ' FormaActual points to distribution, so acknowledging the message opens
                    ' frmDistribuir.
                    VariablesNegocios.Escribe(User.Identity.Name, "Cuenta", Cuenta)
                    VariablesNegocios.Elimina(User.Identity.Name, "IDUbicacionPrimera")
                    VariablesNegocios.Escribe(User.Identity.Name, "FormaActual", "frmDistribuir")
                    lblMensaje.Text = "No hay mas Poductos por recolectar"
                End If
            Else
                ' On this path Cuenta is incremented a second time before it is saved.
                Cuenta = Cuenta + 1

                VariablesNegocios.Escribe(User.Identity.Name, "Cuenta", Cuenta)
                VariablesNegocios.Elimina(User.Identity.Name, "IDUbicacionPrimera")
                VariablesNegocios.Escribe(User.Identity.Name, "FormaActual", "frmDistribuir")
                lblMensaje.Text = "No hay mas Poductos por recolectar"
            End If
        Else
            lblMensaje.Text = ConjuntoNegocios.ErrorStr
        End If


        ConjuntoNegocios = Nothing
        VariablesNegocios = Nothing
    End Function
    ''' <summary>
    ''' Creates _numContenedores container records through InventarioContenedor, using warehouse,
    ''' company and container type from the user variables, and returns the new IDContenedor through
    ''' the ByRef argument. Returns True on success and False on failure, whatever the local name
    ''' suggests; on failure _IDContenedor is left as it was passed.
    ''' </summary>
    Private Function GeneraEtiquetaContenedor(ByVal _numContenedores As Integer, ByRef _IDContenedor As String) As Boolean
        Dim variablesnegocios As WMS.VariablesRF_Class
        Dim Cbarras As WMS.GeneraEtiqueta_Class
        Dim HuboError As Boolean

        variablesnegocios = New WMS.VariablesRF_Class
        Cbarras = New WMS.GeneraEtiqueta_Class

        HuboError = True

        Cbarras.InventarioContenedor(CLng(variablesnegocios.ObtieneValor(User.Identity.Name, "IDBodega")), CLng(variablesnegocios.ObtieneValor(User.Identity.Name, "IDCia")),
        CInt(variablesnegocios.ObtieneValor(User.Identity.Name, "IDTipoContenedor")), User.Identity.Name, _numContenedores)

        If Not (Cbarras.Err) Then
            _IDContenedor = Cbarras.IDContenedor
        Else
            lblMensaje.Text = Cbarras.ErrorStr
            HuboError = False
        End If
        Cbarras = Nothing
        variablesnegocios = Nothing
        Return HuboError
    End Function
    ''' <summary>
    ''' Looks up a location in the user's warehouse and fills the aisle, sector and X/Y labels, or
    ''' clears them and sets the error message. Callers pass label text, which VB converts to
    ''' Integer, so a non-numeric label raises a conversion error before the lookup.
    ''' </summary>
    Private Function _valoresUbicacion(ByVal _IDUbicacion As Integer) As Boolean
        _valoresUbicacion = False
        Dim UbicacionNegocios As WMS.Ubicacion_Class
        Dim VariablesNegocios As WMS.VariablesRF_Class

        UbicacionNegocios = New WMS.Ubicacion_Class
        VariablesNegocios = New WMS.VariablesRF_Class

        UbicacionNegocios.IDBodega = CInt(VariablesNegocios.ObtieneValor(User.Identity.Name, "IDBodega"))
        UbicacionNegocios.IDUbicacion = _IDUbicacion
        UbicacionNegocios.SeleccionaProceso()

        If Not UbicacionNegocios.Err Then
            LblPasillo.Text = UbicacionNegocios.NombrePasillo
            lblSector.Text = UbicacionNegocios.NombreSector
            lblPosX.Text = UbicacionNegocios.PosX
            lblPosY.Text = UbicacionNegocios.PosY
            _valoresUbicacion = True
        Else
            LblPasillo.Text = Nothing
            lblSector.Text = Nothing
            lblPosX.Text = Nothing
            lblPosY.Text = Nothing
            lblMensaje.Text = UbicacionNegocios.ErrorStr
        End If
        VariablesNegocios = Nothing
        UbicacionNegocios = Nothing
    End Function
    ''' <summary>
    ''' Validates the box count in txtCajasXModelo after trimming. Examples: "" gives the empty
    ''' message, "abc" the numeric message, "0" or "-2" the greater-than-zero message, and "5" or
    ''' "2.5" returns True.
    ''' </summary>
    Private Function _ValidaCantidad() As Boolean
        Dim Cantidad As String
        Dim EsNumerica As Boolean

        _ValidaCantidad = False
        Cantidad = txtCajasXModelo.Text.Trim

        If Cantidad <> Nothing Then
            EsNumerica = IsNumeric(Cantidad)

            If EsNumerica = True Then
                If CDbl(Cantidad) > 0 Then
                    _ValidaCantidad = True
                Else
                    lblMensaje.Text = "La cantidad debe ser mayor a 0"
                End If
            Else
                lblMensaje.Text = "La cantidad debe ser del tipo numerico"
            End If
        Else
            lblMensaje.Text = "Debe ingresar una cantidad valida"
        End If
    End Function
    ''' <summary>
    ''' Prints labels for the containers stored as Contenedor1 to ContenedorN, where N is
    ''' ContenedoresTotales, stopping at the first failure. The file is generated only if every
    ''' label succeeded, and success sends the flow back to the lot step. With ContenedoresTotales
    ''' at 0 the loop never runs, Lista stays False and the select-a-container message appears.
    ''' </summary>
    Private Sub _Imprimir()
        Dim VariablesNegocioSesion As WMS.VariablesRF_Class
        Dim Contador As Integer
        Dim idcontenedor As String
        Dim Rango As Integer
        Dim tipocontenedor As Integer
        Dim Cadena As String
        Dim Extension As String
        Dim Lista As Boolean
        Dim resp As Boolean

        Cadena = Nothing
        Extension = Nothing
        Lista = False
        resp = False
        VariablesNegocioSesion = New WMS.VariablesRF_Class

        ' The print form is hidden before the result is known.
        frmImprimir.Visible = False
        Rango = CInt(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "ContenedoresTotales"))
        For Contador = 1 To Rango
            Lista = True
            idcontenedor = VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "Contenedor" & Contador)
            tipocontenedor = CInt(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDTipoContenedor"))

            resp = Imprimir(idcontenedor, tipocontenedor, Cadena, Extension)

            If Not (resp) Then
                Exit For
            End If
        Next
        ' When a label or the file fails, lblMensaje keeps the error but this method activates no
        ' form.
        If (Lista) Then
            If (resp) Then
                resp = GeneraArchivo(Extension, Cadena)
                If resp Then
                    lblMensaje.Text = "Impresión completada con exito"
                    txtLote.Text = Nothing
                    VariablesNegocioSesion.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaLote")
                    _ActivaForma("frmMuestraMensaje")
                End If
            End If
        Else
            lblMensaje.Text = "Seleccionar al menos un contenedor"
            _ActivaForma("frmMuestraMensaje")
        End If
        VariablesNegocioSesion = Nothing
    End Sub
    ''' <summary>
    ''' Redistributes the collected stock of the lot held at the initial location. It sums this
    ''' user's sets of the lot there (LoteFabricante = user name) and zeroes each set with an
    ''' adjustment, using the type's motive and class. It then re-enters the total at the final
    ''' location in batches of UnidadPorCaja × CajaXContenedor pieces, the last batch holding the
    ''' remainder. Example: 12 units per box × 20 boxes = 240, so a total of 500 becomes entries of
    ''' 240, 240 and 20.
    ''' </summary>
    Private Sub _DistribucionNueva()
        Dim VariablesNegocioSesion As WMS.VariablesRF_Class
        Dim conjuntonegocios As WMS.Conjunto_Class
        Dim cantidadrestante As Double
        Dim idtipocontenedor As Integer
        Dim lote As String
        Dim cajasxcontenedor As Integer
        Dim unidadxcaja As Double
        Dim idubicacion As Integer
        Dim idubicacionfinal As Integer
        Dim idmotivoajuste As Integer
        Dim idclasemotivoajuste As Integer
        Dim indtipoingreso As Integer
        Dim idorigen As String
        Dim idproducto As String
        Dim IDEstadoCalidad As String
        Dim cantidadpiezas As Double
        Dim NegociosAjuste As WMS.Ajuste_Class
        Dim NumeroIngresosDetalle As System.Data.DataSet
        Dim NumeroIngresos As WMS.IngresoUbicacion_Class
        Dim idbodega As Integer
        Dim idcia As Integer

        VariablesNegocioSesion = New WMS.VariablesRF_Class
        conjuntonegocios = New WMS.Conjunto_Class

        idtipocontenedor = CInt(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDTipoContenedor"))
        lote = VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "LoteProveedor")
        unidadxcaja = CDbl(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "UnidadPorCaja"))
        cajasxcontenedor = CInt(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "CajaXContenedor"))
        idubicacion = CInt(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDUbicacionInicial"))
        idubicacionfinal = CInt(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDUbicacionFinal"))
        idmotivoajuste = CInt(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDMotivoAjuste"))
        idclasemotivoajuste = CInt(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDClaseMotivoAjuste"))
        indtipoingreso = CInt(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDTipoIngreso"))
        idorigen = VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDOrigen")
        idproducto = VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDProducto")
        IDEstadoCalidad = VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDEstadoCalidad")
        idbodega = CInt(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDBodega"))
        idcia = CInt(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDCia"))

        cantidadpiezas = unidadxcaja * cajasxcontenedor
        conjuntonegocios.LoteFabricante = User.Identity.Name
        conjuntonegocios.LoteProveedor = lote
        conjuntonegocios.IDUbicacion = idubicacion
        NumeroIngresosDetalle = conjuntonegocios.Selecciona(WMS.Conjunto_Class.OpcionConsulta.SumaPorLoteProveedorParaDistribuir)
        ' With no rows or a zero sum, nothing is adjusted or entered and no form is activated.
        If NumeroIngresosDetalle IsNot Nothing AndAlso NumeroIngresosDetalle.Tables.Count > 0 AndAlso NumeroIngresosDetalle.Tables(0).Rows.Count > 0 Then
            If CDbl(NumeroIngresosDetalle.Tables(0).Rows(0).Item("Cantidad")) > 0 Then
                cantidadrestante = NumeroIngresosDetalle.Tables(0).Rows(0).Item("Cantidad")
                NumeroIngresosDetalle = conjuntonegocios.Selecciona(WMS.Conjunto_Class.OpcionConsulta.SeleccionaPorLoteProveedorParaDistribuir)
                Dim HuboError As Boolean = False
                ' Every set is zeroed before any ingreso is made. A failed adjustment stops this
                ' loop and skips all ingresos, while sets already adjusted stay zeroed.
                For i As Integer = 0 To NumeroIngresosDetalle.Tables(0).Rows.Count - 1
                    NegociosAjuste = New WMS.Ajuste_Class
                    NegociosAjuste.AjustaConjunto(NumeroIngresosDetalle.Tables(0).Rows(i).Item("IDConjunto"), User.Identity.Name, idmotivoajuste, idclasemotivoajuste, WMS.Ajuste_Class.TipoDeAjuste.AjusteACero, NumeroIngresosDetalle.Tables(0).Rows(i).Item("Cantidad"), -1, "Extraccion", Nothing, Nothing)
                    If NegociosAjuste.Err Then
                        lblMensaje.Text = NegociosAjuste.ErrorStr
                        HuboError = True
                        Exit For
                    End If
                Next
                ' HuboError is tested on every pass, so a failed ingreso stops the loop after that
                ' batch has been subtracted.
                While cantidadrestante > 0 AndAlso Not HuboError
                    ' Only the final batch shrinks, to whatever remains.
                    If cantidadrestante < cantidadpiezas Then
                        cantidadpiezas = cantidadrestante
                    End If
                    NumeroIngresos = New WMS.IngresoUbicacion_Class
                    NumeroIngresos.IngresoProductoUbicacion(idbodega, idcia, User.Identity.Name, -1, indtipoingreso, idorigen, idubicacionfinal, idproducto, idtipocontenedor, IDEstadoCalidad, -1, Nothing, lote, Nothing, 0, Nothing,
                Nothing, cantidadpiezas, "Extraccion", 1, Nothing, Nothing, 0, 0, 0, 0)
                    If NumeroIngresos.Err Then
                        lblMensaje.Text = NumeroIngresos.ErrorStr
                        HuboError = True
                    End If
                    cantidadrestante = cantidadrestante - cantidadpiezas
                End While
                ' On success the lot field is cleared and FormaActual returns to the lot step. The
                ' message form is shown on both outcomes.
                If Not HuboError Then
                    lblMensaje.Text = "Impresión completada con exito"
                    txtLote.Text = Nothing
                    VariablesNegocioSesion.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaLote")
                End If
                _ActivaForma("frmMuestraMensaje")
            End If
        End If
        conjuntonegocios = Nothing
        VariablesNegocioSesion = Nothing
    End Sub
    ''' <summary>
    ''' Packs sets into containers one at a time. It computes the number of containers, creates an
    ''' id for each, and moves sets from the initial location toward the final location with
    ''' _TraspasoDist. Each moved set is associated with the current container until the container
    ''' holds CaP. cmdDistribuir is disabled while this runs.
    ''' </summary>
    Private Sub _Distribucion()
        cmdDistribuir.Enabled = False
        Dim VariablesNegocioSesion As WMS.VariablesRF_Class
        Dim conjuntonegocios As WMS.Conjunto_Class
        Dim ContenedorNegocios As WMS.Contenedor_Class
        Dim Contador As Integer
        Dim CantidadT As Double
        Dim Contenedor As Double
        Dim ContenedorEntero As Integer
        Dim idcontenedor As String
        Dim Conjunto As System.Data.DataSet
        Dim CaP As Double
        Dim CajasXModelo As Double
        Dim unidadxcaja As Double
        Dim cajasxcontenedor As Double
        Dim BanderaGen As Boolean
        Dim CiclosDist As Integer = 0

        frmDistribuir.Visible = False
        VariablesNegocioSesion = New WMS.VariablesRF_Class
        conjuntonegocios = New WMS.Conjunto_Class
        ContenedorNegocios = New WMS.Contenedor_Class

        CajasXModelo = CDbl(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "CajasXModelo"))
        CantidadT = CDbl(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "CantidadT"))
        unidadxcaja = CDbl(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "UnidadPorCaja"))
        cajasxcontenedor = CDbl(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "CajaXContenedor"))
        ' CaP is the pieces per container, so Contenedor works out to CantidadT divided by
        ' CajaXContenedor.
        CaP = CDbl(unidadxcaja) * CDbl(cajasxcontenedor)
        Contenedor = CantidadT * unidadxcaja / CaP
        ' CInt rounds to the nearest integer (banker's rounding at .5) and the check below bumps
        ' it up, giving a ceiling. Example: CantidadT 50, UnidadPorCaja 12 and CajaXContenedor 20
        ' give CaP 240 and 600/240 = 2.5, which CInt makes 2 and the check raises to 3 containers;
        ' 2.6 rounds to 3 and stays 3.
        ContenedorEntero = CInt(Contenedor)

        If Contenedor > ContenedorEntero Then
            Contenedor = ContenedorEntero + 1
        Else
            Contenedor = ContenedorEntero
        End If
        ' The container count is stored for _Imprimir, which loops up to it.
        VariablesNegocioSesion.Escribe(User.Identity.Name, "ContenedoresTotales", Contenedor)
        conjuntonegocios.LoteFabricante = User.Identity.Name
        conjuntonegocios.LoteProveedor = VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "LoteProveedor")
        conjuntonegocios.IDUbicacion = CLng(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDUbicacionInicial"))
        If Not conjuntonegocios.Err Then

            For Contenedor2 As Integer = 0 To Contenedor - 1
                GeneraEtiquetaContenedor(1, idcontenedor)
                Dim CantidadCaja As Double = 0
                ' & binds more loosely than +, so the key is "Contenedor" & (Contenedor2 + 1). The
                ' first container is stored as "Contenedor1", which is what _Imprimir reads.
                VariablesNegocioSesion.Escribe(User.Identity.Name, "Contenedor" & Contenedor2 + 1, idcontenedor)
                ' At most 10001 passes. Each pass re-queries the sets left at the initial
                ' location, because moves change them, and stops once CantidadCaja reaches CaP.
                For ControlEntradas As Integer = 0 To 10000
                    Conjunto = conjuntonegocios.Selecciona(WMS.Conjunto_Class.OpcionConsulta.SeleccionaPorLoteProveedorParaDistribuir)
                    ' CiclosDist is reset each pass and indexes the rows instead of Contador. It
                    ' only advances after a successful move, so a failed move retries the same row
                    ' for the rest of the pass.
                    CiclosDist = 0
                    If CantidadCaja >= CaP Then
                        Exit For
                    End If
                    For Contador = 0 To Conjunto.Tables(0).Rows.Count - 1
                        VariablesNegocioSesion.Escribe(User.Identity.Name, "CantidadConjunto", Conjunto.Tables(0).Rows(CiclosDist).Item("Cantidad"))
                        VariablesNegocioSesion.Escribe(User.Identity.Name, "IDConjunto", Conjunto.Tables(0).Rows(CiclosDist).Item("IDConjunto"))
                        ' A shortfall left by the previous whole-set move is requested first;
                        ' otherwise a full CajaXContenedor is requested.
                        If CInt(VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "Faltante")) > 0 Then
                            VariablesNegocioSesion.Escribe(User.Identity.Name, "Cantidad", VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "Faltante"))
                        Else
                            VariablesNegocioSesion.Escribe(User.Identity.Name, "Cantidad", VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "CajaXContenedor"))
                        End If
                        ' The destination switches to the final location, replacing the initial
                        ' location that _EscribeVariablesTipoContenedor wrote.
                        VariablesNegocioSesion.Escribe(User.Identity.Name, "IDUbicacionDestino", VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDUbicacionFinal"))
                        If _TraspasoDist() Then
                            Asociar(idcontenedor, VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDConjunto"), VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDRol"))
                            ' CantidadAsociada is the amount _TraspasoDist recorded for the set it
                            ' just moved.
                            CantidadCaja = CantidadCaja + VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "CantidadAsociada")
                            BanderaGen = True
                            ContenedorNegocios.IDContenedor = idcontenedor
                            ContenedorNegocios.Nombre = VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "LoteProveedor")
                            ContenedorNegocios.Modifica(WMS.Contenedor_Class.TipoModificacion.NombreContenedor)

                            VariablesNegocioSesion.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaLote")
                            ' An exact match leaves the row loop, and the next pass's >= check
                            ' then leaves the pass loop.
                            If CantidadCaja = CaP Then
                                Exit For
                            Else
                                CiclosDist = CiclosDist + 1
                            End If
                        End If
                    Next
                Next
            Next
        End If
        ContenedorNegocios = Nothing
        conjuntonegocios = Nothing
        Conjunto = Nothing
        cmdDistribuir.Enabled = True
        ' BanderaGen stays False when no move succeeded, and the message form then shows whatever
        ' lblMensaje holds.
        If BanderaGen = False Then
            _ActivaForma("frmMuestraMensaje")
        Else
            lblMensaje.Text = "Impresión completada con exito"
            txtLote.Text = Nothing
            VariablesNegocioSesion.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaLote")
            _ActivaForma("frmMuestraMensaje")

        End If
        VariablesNegocioSesion = Nothing
    End Sub
    ''' <summary>
    ''' Links a set to a container under the given role. On failure the message form is activated
    ''' immediately, even while the caller's loop keeps running.
    ''' </summary>
    Private Sub Asociar(ByVal _IDContenedor As String, ByVal _IDConjunto As String, ByVal _IDRol As Integer)
        Dim AsociarContenedorNegocios As WMS.AsociaContenedor_Class
        Dim IDUsuario As String

        AsociarContenedorNegocios = New WMS.AsociaContenedor_Class

        IDUsuario = User.Identity.Name

        AsociarContenedorNegocios.AsociarConjunto(_IDContenedor, _IDConjunto, IDUsuario, _IDRol)

        If AsociarContenedorNegocios.Err Then
            lblMensaje.Text = AsociarContenedorNegocios.ErrorStr
            _ActivaForma("frmMuestraMensaje")
        End If

        AsociarContenedorNegocios = Nothing

    End Sub
    ''' <summary>
    ''' Copies the container type's configuration into the user variables that later steps reread.
    ''' IDUbicacionDestino starts as the initial location, so pallets moved during collection land
    ''' there until _Distribucion switches it to the final location.
    ''' </summary>
    Private Sub _EscribeVariablesTipoContenedor(ByRef _TipoContenedor As WMS.TipoContenedor_Class)
        Dim VariablesNegocio As WMS.VariablesRF_Class

        VariablesNegocio = New WMS.VariablesRF_Class

        VariablesNegocio.Escribe(User.Identity.Name, "IDTipoContenedor", _TipoContenedor.IDTipoContenedor)
        VariablesNegocio.Escribe(User.Identity.Name, "UnidadPorCaja", _TipoContenedor.UnidadPorCaja)
        VariablesNegocio.Escribe(User.Identity.Name, "CajaXContenedor", _TipoContenedor.CajaXContenedor)
        VariablesNegocio.Escribe(User.Identity.Name, "IDUbicacionInicial", _TipoContenedor.IDUbicacionInicial)
        VariablesNegocio.Escribe(User.Identity.Name, "IDUbicacionFinal", _TipoContenedor.IDUbicacionFinal)
        VariablesNegocio.Escribe(User.Identity.Name, "IDUbicacionDestino", _TipoContenedor.IDUbicacionInicial)
        VariablesNegocio.Escribe(User.Identity.Name, "IDMotivoAjuste", _TipoContenedor.IDMotivoAjuste)
        VariablesNegocio.Escribe(User.Identity.Name, "IDClaseMotivoAjuste", _TipoContenedor.IDClaseMotivoAjuste)
        VariablesNegocio.Escribe(User.Identity.Name, "IDTipoIngreso", _TipoContenedor.IDTipoIngreso)
        VariablesNegocio.Escribe(User.Identity.Name, "IDOrigen", _TipoContenedor.IDOrigen)
        VariablesNegocio.Escribe(User.Identity.Name, "IDProducto", _TipoContenedor.IDProducto)
        VariablesNegocio.Escribe(User.Identity.Name, "IDEstadoCalidad", _TipoContenedor.IDEstadoCalidad)
    End Sub
    ''' <summary>
    ''' Deletes every variable of this user and redirects to the index page. Response.Redirect with
    ''' only a URL ends the current response, so no code after it runs.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim VariablesNegocioSesion As WMS.VariablesRF_Class

        VariablesNegocioSesion = New WMS.VariablesRF_Class

        VariablesNegocioSesion.IDUsuario = User.Identity.Name
        VariablesNegocioSesion.Elimina(WMS.VariablesRF_Class.TipoEliminacion.PorUsuario)
        Response.Redirect("/Lorsanix/Radio/ra_Index.aspx")
    End Sub
    ''' <summary>
    ''' Hides all six forms, then shows the named one and focuses its input. A name matching no
    ''' case, including an empty FormaActual, leaves every form hidden, and "frmMenu" leaves the
    ''' page through _MenuPrincipal.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        frmDistribuir.Visible = False
        frmImprimir.Visible = False
        frmMuestraMensaje.Visible = False
        frmSolicitaLote.Visible = False
        frmSolicitaPallet.Visible = False
        frmSolicitaUbicacion.Visible = False

        Select Case NombreForma
            Case "frmImprimir"
                frmImprimir.Visible = True
            Case "frmDistribuir"
                frmDistribuir.Visible = True
            Case "frmSolicitaPallet"
                frmSolicitaPallet.Visible = True
                SetFocus(TxtPallet)
            Case "frmSolicitaUbicacion"
                frmSolicitaUbicacion.Visible = True
                SetFocus(txtIDUbicacion)
            Case "frmSolicitaLote"
                frmSolicitaLote.Visible = True
                SetFocus(txtLote)
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmMuestraMensaje"
                frmMuestraMensaje.Visible = True
        End Select
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Added on every load. The client script disables the button on click and still posts back
        ' through the generated postback reference, so a second tap cannot submit again.
        cmdDistribuir.Attributes.Add("onclick", " this.disabled = true; " + Page.ClientScript.GetPostBackEventReference(cmdDistribuir, ""))
        Dim VariablesNegocioSesion As WMS.VariablesRF_Class = New WMS.VariablesRF_Class

        ' Only on the first load does the page resume the step stored in FormaActual. If that
        ' variable cannot be read, the page starts fresh at the lot form and records this page's
        ' URL.
        If Not (Page.IsPostBack) Then
            If _usuarioBodega() Then
                VariablesNegocioSesion.SeleccionaProceso(User.Identity.Name, "FormaActual")
                If Not (VariablesNegocioSesion.Err) Then
                    _ActivaForma(VariablesNegocioSesion.Valor)
                Else
                    VariablesNegocioSesion.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/Traspasos/ra_ExtraccionProduccion.aspx")
                    VariablesNegocioSesion.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaLote")
                    _ActivaForma("frmSolicitaLote")
                End If
            Else
                ' After a failed user check, acknowledging the message opens frmMenu, which clears
                ' the variables and leaves the page.
                VariablesNegocioSesion.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                _ActivaForma("frmMuestraMensaje")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Cancelling goes to the menu, which deletes all of this user's variables.
    ''' </summary>
    Protected Sub cmdCancelarLote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarLote.Click
        frmSolicitaLote.Visible = False
        _ActivaForma("frmMenu")
    End Sub
    ''' <summary>
    ''' Starts an extraction. It validates the box count and the lot, counts detail rows for the lot
    ''' and quality state, and uses that count to pick the container type, whose settings are
    ''' stored. It then picks the first location to visit from the lot's sets.
    ''' </summary>
    Protected Sub cmdAceptarLote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarLote.Click
        Dim DetalleIngresoNegocios As WMS.DetalleIngreso_Class
        Dim VariablesNegocioSesion As WMS.VariablesRF_Class
        Dim TipoContenedorNegocios As WMS.TipoContenedor_Class
        Dim ConjuntoNegocios As WMS.Conjunto_Class
        Dim Conjunto As System.Data.DataSet
        Dim Contador As Integer
        Dim numdetalle As Double

        DetalleIngresoNegocios = New WMS.DetalleIngreso_Class
        VariablesNegocioSesion = New WMS.VariablesRF_Class
        TipoContenedorNegocios = New WMS.TipoContenedor_Class
        ConjuntoNegocios = New WMS.Conjunto_Class

        frmSolicitaLote.Visible = False

        If _ValidaCantidad() Then
            ' An empty lot shows the lot form again with no message.
            If txtLote.Text <> Nothing Then

                DetalleIngresoNegocios.LoteProveedor = txtLote.Text
                DetalleIngresoNegocios.IDEstadoCalidad = txtEstadoCalidad.Text
                numdetalle = DetalleIngresoNegocios.CuentaPorCondicion(WMS.DetalleIngreso_Class.OpcionCuenta.CuentaProductosPorLoteProveedor)

                If numdetalle > 0 Then

                    ' The detail count is used as the UnidadPorCaja key for the container-type
                    ' lookup.
                    TipoContenedorNegocios.UnidadPorCaja = numdetalle

                    TipoContenedorNegocios.SeleccionaProceso(WMS.TipoContenedor_Class.OpcionConsulta.SeleccionaPorUnidadPorCaja)

                    If Not (TipoContenedorNegocios.Err) Then

                        _EscribeVariablesTipoContenedor(TipoContenedorNegocios)
                        ConjuntoNegocios.LoteProveedor = txtLote.Text

                        ConjuntoNegocios.IDEstadoCalidad = txtEstadoCalidad.Text
                        Conjunto = ConjuntoNegocios.Selecciona(WMS.Conjunto_Class.OpcionConsulta.SeleccionaPorLoteProveedorExtraccion)

                        If Not ConjuntoNegocios.Err Then
                            ' Only the first row's location is checked for null before the loop.
                            If Conjunto.Tables(0).Rows.Count > 0 AndAlso Not Conjunto.Tables(0).Rows(0).IsNull("IDUbicacion") Then
                                ' The loop stops at the first row outside the initial and final
                                ' locations. If no row qualifies, lblUbicacion ends at the last
                                ' row's location and Contador ends at Rows.Count, which is why the
                                ' stored Cuenta is capped.
                                For Contador = 0 To Conjunto.Tables(0).Rows.Count - 1
                                    lblUbicacion.Text = Conjunto.Tables(0).Rows(Contador).Item("IDUbicacion")
                                    If Conjunto.Tables(0).Rows(Contador).Item("IDUbicacion") <> VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDUbicacionInicial") And Conjunto.Tables(0).Rows(Contador).Item("IDUbicacion") <> VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDUbicacionFinal") Then
                                        Exit For
                                    End If
                                Next
                                If _valoresUbicacion(lblUbicacion.Text) Then
                                    ' Cuenta starts at the chosen row, so the location step reads
                                    ' that row of the same lot query.
                                    VariablesNegocioSesion.Escribe(User.Identity.Name, "Cuenta", CStr(Math.Min(Contador, Conjunto.Tables(0).Rows.Count - 1)))
                                    ' These values are what _ExisteProductoPorRecolectar and
                                    ' cmdAceptarUbicacion reread; CajasXModelo is stored as the
                                    ' text that was typed.
                                    VariablesNegocioSesion.Escribe(User.Identity.Name, "IDEstadoCalidad", txtEstadoCalidad.Text)
                                    VariablesNegocioSesion.Escribe(User.Identity.Name, "LoteProveedor", txtLote.Text)
                                    VariablesNegocioSesion.Escribe(User.Identity.Name, "CajasXModelo", txtCajasXModelo.Text)

                                    VariablesNegocioSesion.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
                                    _ActivaForma("frmSolicitaUbicacion")
                                Else
                                    _ActivaForma("frmMuestraMensaje")
                                End If
                            Else
                                lblMensaje.Text = "No tiene ubicacion asignada"
                                _ActivaForma("frmMuestraMensaje")
                            End If
                        Else
                            lblMensaje.Text = ConjuntoNegocios.ErrorStr
                            _ActivaForma("frmMuestraMensaje")
                        End If
                    Else
                        lblMensaje.Text = TipoContenedorNegocios.ErrorStr
                        _ActivaForma("frmMuestraMensaje")
                    End If
                Else
                    lblMensaje.Text = "El Lote proveedor no cuenta con productos disponibles"
                    _ActivaForma("frmMuestraMensaje")
                End If
            Else
                frmSolicitaLote.Visible = True
            End If
        Else
            _ActivaForma("frmMuestraMensaje")
        End If
        ConjuntoNegocios = Nothing
        TipoContenedorNegocios = Nothing
        VariablesNegocioSesion = Nothing
        DetalleIngresoNegocios = Nothing
    End Sub
    ''' <summary>
    ''' Resumes whatever FormaActual names, so each path that shows a message sets FormaActual
    ''' beforehand to decide where acknowledging leads.
    ''' </summary>
    Protected Sub cmdAceptarMensaje_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarMensaje.Click
        Dim VariablesNegocioSesion As WMS.VariablesRF_Class

        VariablesNegocioSesion = New WMS.VariablesRF_Class
        frmMuestraMensaje.Visible = False

        VariablesNegocioSesion.SeleccionaProceso(User.Identity.Name, "FormaActual")
        _ActivaForma(VariablesNegocioSesion.Valor)
        VariablesNegocioSesion = Nothing
    End Sub
    ''' <summary>
    ''' Confirms the scanned location and prepares the pallet prompt for row Cuenta of the lot
    ''' query.
    ''' </summary>
    Protected Sub cmdAceptarUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarUbicacion.Click
        Dim ConjuntoNegocios As WMS.Conjunto_Class
        Dim VariablesNegocioSesion As WMS.VariablesRF_Class
        Dim Conjunto As System.Data.DataSet
        Dim CajasXModelo As Double
        Dim Cuenta As Integer

        ConjuntoNegocios = New WMS.Conjunto_Class
        VariablesNegocioSesion = New WMS.VariablesRF_Class

        Cuenta = VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "Cuenta")
        frmSolicitaUbicacion.Visible = False
        ' FormaActual points back to this step first, so a failed check returns here once the
        ' message is acknowledged.
        VariablesNegocioSesion.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
        If _ValidaUbicacion(txtIDUbicacion.Text) Then
            ConjuntoNegocios.LoteProveedor = txtLote.Text

            ConjuntoNegocios.IDEstadoCalidad = VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "IDEstadoCalidad")
            Conjunto = ConjuntoNegocios.Selecciona(WMS.Conjunto_Class.OpcionConsulta.SeleccionaPorLoteProveedorExtraccion)
            If Not ConjuntoNegocios.Err Then
                CajasXModelo = VariablesNegocioSesion.ObtieneValor(User.Identity.Name, "CajasXModelo")
                ' Row Cuenta was chosen by cmdAceptarLote or _ExisteProductoPorRecolectar against
                ' the same lot query, and it is read without a count check.
                lblPallet.Text = Conjunto.Tables(0).Rows(Cuenta).Item("IDConjunto")

                lblProducto.Text = Conjunto.Tables(0).Rows(Cuenta).Item("IDProducto") & " | " & Conjunto.Tables(0).Rows(Cuenta).Item("NombreProducto")

                ' Example: UnidadXCaja 12 and CajasXModelo 5 give 60, shown as "5 cajas de 12
                ' piezas c/u = 60 piezas". Cantidad and CantidadT both become 60, and _Traspaso
                ' compares the set's quantity against that.
                lblCantidad.Text = (Conjunto.Tables(0).Rows(Cuenta).Item("UnidadXCaja") * CajasXModelo)
                lblMuestraCantidad.Text = CStr(CajasXModelo) & " cajas de " & Conjunto.Tables(0).Rows(Cuenta).Item("UnidadXCaja") & " piezas c/u = " & lblCantidad.Text & " piezas"
                VariablesNegocioSesion.Escribe(User.Identity.Name, "Cantidad", lblCantidad.Text)
                VariablesNegocioSesion.Escribe(User.Identity.Name, "CantidadT", lblCantidad.Text)
                VariablesNegocioSesion.Escribe(User.Identity.Name, "IDUbicacion", txtIDUbicacion.Text)
                VariablesNegocioSesion.Escribe(User.Identity.Name, "IDUbicacionPrimera", txtIDUbicacion.Text)

                VariablesNegocioSesion.Escribe(User.Identity.Name, "CantidadConjunto", Conjunto.Tables(0).Rows(Cuenta).Item("Cantidad"))
                VariablesNegocioSesion.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaPallet")
                TxtPallet.Text = Nothing
                _ActivaForma("frmSolicitaPallet")
            Else
                lblMensaje.Text = ConjuntoNegocios.ErrorStr
                _ActivaForma("frmMuestraMensaje")
            End If
        Else
            _ActivaForma("frmMuestraMensaje")
        End If

        VariablesNegocioSesion = Nothing
        ConjuntoNegocios = Nothing
    End Sub
    ''' <summary>
    ''' Confirms the scanned pallet, moves it, then advances to the next row. An empty input changes
    ''' nothing and leaves the pallet form visible.
    ''' </summary>
    Protected Sub cmdAceptarPallet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarPallet.Click
        Dim VariablesNegocio As WMS.VariablesRF_Class

        VariablesNegocio = New WMS.VariablesRF_Class
        If TxtPallet.Text <> Nothing Then
            frmSolicitaPallet.Visible = False
            If _ValidaPallet(TxtPallet.Text) Then
                If _Traspaso() Then
                    If _ExisteProductoPorRecolectar() Then
                        ' FormaActual was just written by _ExisteProductoPorRecolectar: either the
                        ' pallet prompt or the location prompt.
                        _ActivaForma(VariablesNegocio.ObtieneValor(User.Identity.Name, "FormaActual"))
                    Else
                        _ActivaForma("frmMuestraMensaje")
                    End If
                Else
                    _ActivaForma("frmMuestraMensaje")
                End If
            Else
                _ActivaForma("frmMuestraMensaje")
            End If
        End If
        VariablesNegocio = Nothing
    End Sub
    ''' <summary>
    ''' The distribute button runs the adjustment-based redistribution in _DistribucionNueva.
    ''' </summary>
    Protected Sub cmdDistribuir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDistribuir.Click
        _DistribucionNueva()
    End Sub
End Class
