' Shows how far inventory counting has progressed over a warehouse's locations, with an optional
' narrower filter down to a single location. On first load it checks permissions and restores the
' user's saved filter from VariablesPC_Class, keyed by user and page path. Query-string values
' then override that filter, and the display names are looked up. Recupera copies the filter into
' a UbicacionInventario_Class and a Ubicacion_Class. UbicacionInventario counts locations stage by
' stage, stopping at the first error, and Porcentaje turns those counts into percentages and saves
' the filter. The filter button runs the same lookups and counts, and the text boxes carry all
' state between steps, with counts written as text and parsed back.
Imports System.Web.Mail
Imports System.Net.Dns
Imports System.Net.Mail

Public Class inv_MonitoreoInventario
    Inherits System.Web.UI.Page
#Region " ENUMERACIONES LOCALES"
#End Region
    ''' <summary>
    ''' The members are turned into text with CStr and joined into comma-separated lists for
    ''' ListaEstadoInventario, so their numeric values are what the count queries receive. Each
    ''' counting stage pairs a finished state with its in-progress state, for example "1,5" for the
    ''' first count.
    ''' </summary>
    Private Enum EstadoInventario
        PrimerConteo = 1
        SegundoConteo = 2
        TercerConteo = 3
        CuartoConteo = 4
        PrimerConteoEnProceso = 5
        SegundoConteoEnProceso = 6
        TercerConteoEnProceso = 7
        CuartoConteoEnProceso = 8
        Inventariada = 10
        EnProcesoAjuste = 11
        Ajustada = 12
    End Enum

    ''' <summary>
    ''' Both members are always sent together as the list "1,2", to the Ubicacion_Class filter in
    ''' Recupera and to the inventory object before the not-yet-inventoried count.
    ''' </summary>
    Private Enum UsoUbicacion
        AlmacenGeneral = 1
        SurtidoFijo = 2
    End Enum
#Region " CONTROLES WEB "
    ''' <summary>
    ''' The ID boxes hold the filter that EscribeValores saves and Recupera reads, and the matching
    ''' name boxes show the lookups made from those IDs.
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The numbered totals are filled in UbicacionInventario, one per stage, and Porcentaje parses
    ''' them back with CDbl.
    ''' </summary>
    Protected WithEvents txtTotalUbicaciones1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalUbicaciones2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalUbicaciones3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalUbicaciones4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdNave As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdArea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdSector As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombrePasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdPasillo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDLado As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdLado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdUbicacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtPosX As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosY As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCapacidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The boxes ending in U show the stored coordinates of the selected location. Coordenadas
    ''' fills them and LimpiaCoordenadas empties them, and they are separate from the filter boxes.
    ''' </summary>
    Protected WithEvents txtIDNaveU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasilloU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDAreaU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLadoU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSectorU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalUbicaciones As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Each percentage box matches the total box with the same suffix and is written only by
    ''' Porcentaje.
    ''' </summary>
    Protected WithEvents txtPorcentajeUbicaciones1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeUbicaciones2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeUbicaciones3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeUbicaciones4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeUbicaciones As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdPrimerConteo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdSegundoConteo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTercerConteo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCuartoConteo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtPorcentajeUbicaciones5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdInventariada As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtTotalUbicaciones6 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeUbicaciones6 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalUbicaciones5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTodas As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtTipoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalUbicacionesSC As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeUbicacionesSC As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalUbicacionesB As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeIC As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdAjustada As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTodasSC As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

#End Region
#Region " VARIABLES GLOBALES "
#End Region
#Region " PROCEDIMIENTOS LOCALES "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Each value is stored under the page's absolute path plus a dot and a field name, scoped by
    ''' the user name in lblUsuario. ObtieneValores reads the same keys, so a renamed key stops that
    ''' value from being restored. Err is checked once after all nine writes, so a single message
    ''' covers a failure in any of them.
    ''' </summary>
    Private Sub EscribeValores()
        Dim VariablesProceso As New VariablesPC_Class
        With VariablesProceso
            .Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDBodega", txtIDBodega.Text)
            .Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDCompania", txtIDCompania.Text)
            .Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDNave", txtIDNave.Text)
            .Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDArea", txtIDArea.Text)
            .Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDSector", txtIDSector.Text)
            .Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDPasillo", txtIDPasillo.Text)
            .Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDLado", txtIDLado.Text)
            .Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDUbicacion", txtIDUbicacion.Text)
            .Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".TipoInventario", txtTipoInventario.Text)
            If .Err Then
                Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Each stage share is the stage total divided by the overall total, times 100, rounded to two
    ''' decimals. For example, 50 of 200 gives "25%", and 1 of 3 gives 33.333…, shown as "33.33%".
    ''' </summary>
    Private Sub Porcentaje()
        Dim Porcentaje, PorcentajeTotalUbicaciones1, PorcentajeTotalUbicaciones2, PorcentajeTotalUbicaciones3, PorcentajeTotalUbicaciones4, PorcentajeTotalUbicaciones5, PorcentajeTotalUbicaciones6 As Double
        Dim PorcentajeUbicacionesSC, PorcentajeTotalIC As Double
        ' Only the location total is checked for zero. When it is zero, the percentage boxes
        ' are cleared. The filter is saved in either case, because EscribeValores is called
        ' only from here.
        If CDbl(txtTotalUbicaciones.Text) > 0 Then
            ' The value 100 is both the multiplier and the figure shown for the overall total,
            ' which is by definition all of the filtered locations.
            Porcentaje = 100
            PorcentajeTotalUbicaciones1 = CDbl(txtTotalUbicaciones1.Text) / CDbl(txtTotalUbicaciones.Text) * Porcentaje
            PorcentajeTotalUbicaciones2 = CDbl(txtTotalUbicaciones2.Text) / CDbl(txtTotalUbicaciones.Text) * Porcentaje
            PorcentajeTotalUbicaciones3 = CDbl(txtTotalUbicaciones3.Text) / CDbl(txtTotalUbicaciones.Text) * Porcentaje
            PorcentajeTotalUbicaciones4 = CDbl(txtTotalUbicaciones4.Text) / CDbl(txtTotalUbicaciones.Text) * Porcentaje
            PorcentajeTotalUbicaciones5 = CDbl(txtTotalUbicaciones5.Text) / CDbl(txtTotalUbicaciones.Text) * Porcentaje
            PorcentajeTotalUbicaciones6 = CDbl(txtTotalUbicaciones6.Text) / CDbl(txtTotalUbicaciones.Text) * Porcentaje
            ' These two ratios divide by txtTotalUbicacionesB, the count from Ubicacion_Class, not
            ' by the inventory total. For example, 200 inventory locations out of 250 gives 80%
            ' for the IC box.
            PorcentajeUbicacionesSC = CDbl(txtTotalUbicacionesSC.Text) / CDbl(txtTotalUbicacionesB.Text) * Porcentaje
            PorcentajeTotalIC = CDbl(txtTotalUbicaciones.Text) / CDbl(txtTotalUbicacionesB.Text) * Porcentaje
            txtPorcentajeUbicaciones.Text = Math.Round(Porcentaje, 2) & "%"
            txtPorcentajeUbicaciones1.Text = Math.Round(PorcentajeTotalUbicaciones1, 2) & "%"
            txtPorcentajeUbicaciones2.Text = Math.Round(PorcentajeTotalUbicaciones2, 2) & "%"
            txtPorcentajeUbicaciones3.Text = Math.Round(PorcentajeTotalUbicaciones3, 2) & "%"
            txtPorcentajeUbicaciones4.Text = Math.Round(PorcentajeTotalUbicaciones4, 2) & "%"
            txtPorcentajeUbicaciones5.Text = Math.Round(PorcentajeTotalUbicaciones5, 2) & "%"
            txtPorcentajeUbicaciones6.Text = Math.Round(PorcentajeTotalUbicaciones6, 2) & "%"
            txtPorcentajeUbicacionesSC.Text = Math.Round(PorcentajeUbicacionesSC, 2) & "%"
            txtPorcentajeIC.Text = Math.Round(PorcentajeTotalIC, 2) & "%"
        Else
            txtPorcentajeUbicaciones.Text = Nothing
            txtPorcentajeUbicaciones1.Text = Nothing
            txtPorcentajeUbicaciones2.Text = Nothing
            txtPorcentajeUbicaciones3.Text = Nothing
            txtPorcentajeUbicaciones4.Text = Nothing
            txtPorcentajeUbicaciones5.Text = Nothing
            txtPorcentajeUbicaciones6.Text = Nothing
            txtPorcentajeUbicacionesSC.Text = Nothing
            txtPorcentajeIC.Text = Nothing
        End If
        EscribeValores()
    End Sub
    ''' <summary>
    ''' One inventory object is reused for every count, and before each call its
    ''' ListaEstadoInventario is set to the states of that stage. Each later count runs only if the
    ''' previous one left Err False. On the first error its message is shown, and every later box
    ''' keeps whatever text it already held. Porcentaje is reached only when all nine counts
    ''' succeed.
    ''' </summary>
    Private Sub UbicacionInventario(ByVal _UbicacionInventario As UbicacionInventario_Class, ByVal _Ubicacion As Ubicacion_Class)
        _UbicacionInventario.ListaEstadoInventario = CStr(EstadoInventario.PrimerConteo) & "," & CStr(EstadoInventario.PrimerConteoEnProceso)
        txtTotalUbicaciones1.Text = CStr(_UbicacionInventario.CuentaPorCondicion(UbicacionInventario_Class.OpcionCuenta.CuentaPorEstadoInventario))
        If _UbicacionInventario.Err = False Then
            _UbicacionInventario.ListaEstadoInventario = CStr(EstadoInventario.SegundoConteo) & "," & CStr(EstadoInventario.SegundoConteoEnProceso)
            txtTotalUbicaciones2.Text = CStr(_UbicacionInventario.CuentaPorCondicion(UbicacionInventario_Class.OpcionCuenta.CuentaPorEstadoInventario))
            If _UbicacionInventario.Err = False Then
                _UbicacionInventario.ListaEstadoInventario = CStr(EstadoInventario.TercerConteo) & "," & CStr(EstadoInventario.TercerConteoEnProceso)
                txtTotalUbicaciones3.Text = CStr(_UbicacionInventario.CuentaPorCondicion(UbicacionInventario_Class.OpcionCuenta.CuentaPorEstadoInventario))
                If _UbicacionInventario.Err = False Then
                    _UbicacionInventario.ListaEstadoInventario = CStr(EstadoInventario.CuartoConteo) & "," & CStr(EstadoInventario.CuartoConteoEnProceso)
                    txtTotalUbicaciones4.Text = CStr(_UbicacionInventario.CuentaPorCondicion(UbicacionInventario_Class.OpcionCuenta.CuentaPorEstadoInventario))
                    If _UbicacionInventario.Err = False Then
                        ' Inventariada is a single state and has no in-progress partner, so its
                        ' list holds one value.
                        _UbicacionInventario.ListaEstadoInventario = CStr(EstadoInventario.Inventariada)
                        txtTotalUbicaciones5.Text = CStr(_UbicacionInventario.CuentaPorCondicion(UbicacionInventario_Class.OpcionCuenta.CuentaPorEstadoInventario))
                        If _UbicacionInventario.Err = False Then
                            ' Adjustment in progress and adjusted are counted together in the
                            ' sixth total.
                            _UbicacionInventario.ListaEstadoInventario = CStr(EstadoInventario.EnProcesoAjuste) & "," & CStr(EstadoInventario.Ajustada)
                            txtTotalUbicaciones6.Text = CStr(_UbicacionInventario.CuentaPorCondicion(UbicacionInventario_Class.OpcionCuenta.CuentaPorEstadoInventario))
                            If _UbicacionInventario.Err = False Then
                                ' The state list is cleared before this count, which fills the
                                ' overall total that Porcentaje divides every stage total by.
                                _UbicacionInventario.ListaEstadoInventario = Nothing
                                txtTotalUbicaciones.Text = CStr(_UbicacionInventario.CuentaPorCondicion(UbicacionInventario_Class.OpcionCuenta.CuentaPorEstadoInventario))
                                If _UbicacionInventario.Err = False Then
                                    ' The use list is set on the inventory object only here, so it
                                    ' applies to this not-inventoried count and to nothing counted
                                    ' earlier.
                                    _UbicacionInventario.ListaUsoUbicacion = CStr(UsoUbicacion.AlmacenGeneral) & "," & CStr(UsoUbicacion.SurtidoFijo)
                                    txtTotalUbicacionesSC.Text = CStr(_UbicacionInventario.CuentaPorCondicion(UbicacionInventario_Class.OpcionCuenta.CuentaPorNoInventariada))
                                    If _UbicacionInventario.Err = False Then
                                        ' This count comes from the Ubicacion_Class object, whose
                                        ' filter and use list Recupera set, and it becomes the
                                        ' denominator for the SC and IC percentages.
                                        txtTotalUbicacionesB.Text = CStr(_Ubicacion.CuentaPorCondicion(Ubicacion_Class.OpcionCuenta.CuentaPorUsoUbicacion))
                                        If _Ubicacion.Err = False Then
                                            Porcentaje()
                                        Else
                                            Common_Class.DisplayError(Me, _Ubicacion.ErrorStr, False)
                                        End If
                                    Else
                                        Common_Class.DisplayError(Me, _UbicacionInventario.ErrorStr, False)
                                    End If
                                Else
                                    Common_Class.DisplayError(Me, _UbicacionInventario.ErrorStr, False)
                                End If
                            Else
                                Common_Class.DisplayError(Me, _UbicacionInventario.ErrorStr, False)
                            End If
                        Else
                            Common_Class.DisplayError(Me, _UbicacionInventario.ErrorStr, False)
                        End If
                    Else
                        Common_Class.DisplayError(Me, _UbicacionInventario.ErrorStr, False)
                    End If
                Else
                    Common_Class.DisplayError(Me, _UbicacionInventario.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, _UbicacionInventario.ErrorStr, False)
            End If
        Else
            Common_Class.DisplayError(Me, _UbicacionInventario.ErrorStr, False)
        End If
    End Sub
    ''' <summary>
    ''' Both objects get the same filter, so the inventory counts and the location count cover the
    ''' same set of locations. The warehouse is required, because CLng throws on empty text. Each
    ''' lower level is set only when its box has text. IDPasillo is passed as trimmed text, IDLado
    ''' as an Integer, and the other levels as Long.
    ''' </summary>
    Private Sub Recupera()
        Dim _UbicacionInventario As New UbicacionInventario_Class
        Dim _Ubicacion As New Ubicacion_Class
        _Ubicacion.IDBodega = CLng(txtIDBodega.Text)
        _Ubicacion.ListaUsoUbicacion = CStr(UsoUbicacion.AlmacenGeneral) & "," & CStr(UsoUbicacion.SurtidoFijo)
        _UbicacionInventario.IDBodega = CLng(txtIDBodega.Text)
        If txtIDNave.Text <> Nothing Then
            _Ubicacion.IDNave = CLng(txtIDNave.Text)
            _UbicacionInventario.IDNave = CLng(txtIDNave.Text)
        End If
        If txtIDArea.Text <> Nothing Then
            _Ubicacion.IDArea = CLng(txtIDArea.Text)
            _UbicacionInventario.IDArea = CLng(txtIDArea.Text)
        End If
        If txtIDSector.Text <> Nothing Then
            _Ubicacion.IDSector = CLng(txtIDSector.Text)
            _UbicacionInventario.IDSector = CLng(txtIDSector.Text)
        End If
        If txtIDPasillo.Text <> Nothing Then
            _Ubicacion.IDPasillo = CStr((txtIDPasillo.Text.Trim))
            _UbicacionInventario.IDPasillo = CStr((txtIDPasillo.Text.Trim))
        End If
        If txtIDLado.Text <> Nothing Then
            _Ubicacion.IDLado = CInt(txtIDLado.Text.Trim)
            _UbicacionInventario.IDLado = CInt(txtIDLado.Text.Trim)
        End If
        If txtIDUbicacion.Text <> Nothing Then
            _Ubicacion.IDUbicacion = CLng(txtIDUbicacion.Text)
            _UbicacionInventario.IDUbicacion = CLng(txtIDUbicacion.Text)
        End If
        UbicacionInventario(_UbicacionInventario, _Ubicacion)
        ' Both objects are released once the counts are written to the page, and nothing else
        ' keeps a reference to them.
        _UbicacionInventario = Nothing
        _Ubicacion = Nothing
    End Sub
    ''' <summary>
    ''' Clears the coordinate boxes so data from a previously selected location does not stay on
    ''' screen after the filter drops the location.
    ''' </summary>
    Private Sub LimpiaCoordenadas()
        txtIDNaveU.Text = Nothing
        txtIDAreaU.Text = Nothing
        txtIDSectorU.Text = Nothing
        txtIDPasilloU.Text = Nothing
        txtIDLadoU.Text = Nothing
        txtPosX.Text = Nothing
        txtPosY.Text = Nothing
        txtCapacidad.Text = Nothing
    End Sub
    ''' <summary>
    ''' Needs numeric warehouse and location IDs, because both go through CLng. SeleccionaProceso
    ''' loads the location's record, and its fields are copied into the U boxes. If Err is set, the
    ''' error is shown and the boxes keep their previous contents.
    ''' </summary>
    Private Sub Coordenadas()
        Dim _Ubicacion As New Ubicacion_Class
        _Ubicacion.IDBodega = CLng(txtIDBodega.Text)
        _Ubicacion.IDUbicacion = CLng(txtIDUbicacion.Text)
        _Ubicacion.SeleccionaProceso()
        If _Ubicacion.Err = False Then
            txtIDNaveU.Text = CStr(_Ubicacion.IDNave)
            txtIDAreaU.Text = CStr(_Ubicacion.IDArea)
            txtIDSectorU.Text = CStr(_Ubicacion.IDSector)
            txtIDPasilloU.Text = _Ubicacion.IDPasillo
            txtIDLadoU.Text = CStr(_Ubicacion.IDLado)
            txtPosX.Text = CStr(_Ubicacion.PosX)
            txtPosY.Text = CStr(_Ubicacion.PosY)
            txtCapacidad.Text = CStr(_Ubicacion.Capacidad)
        Else
            Common_Class.DisplayError(Me, _Ubicacion.ErrorStr, False)
        End If
        _Ubicacion = Nothing
    End Sub
    ''' <summary>
    ''' Restores the filter saved by EscribeValores for this user and page. TipoInventario from the
    ''' query string takes precedence over the stored value, and the stored value is used only when
    ''' the parameter is absent. IDCompania is not read back here, because InicializaForma takes it
    ''' from the session.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim VariablesProceso As New VariablesPC_Class
        With VariablesProceso
            txtIDBodega.Text = .ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDBodega")
            txtIDNave.Text = .ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDNave")
            txtIDArea.Text = .ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDArea")
            txtIDSector.Text = .ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDSector")
            txtIDPasillo.Text = .ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDPasillo")
            txtIDLado.Text = .ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDLado")
            txtIDUbicacion.Text = .ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDUbicacion")
            If Me.Page.Request.QueryString.Get("TipoInventario") <> Nothing Then
                txtTipoInventario.Text = Me.Page.Request.QueryString.Get("TipoInventario")
            Else
                txtTipoInventario.Text = .ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".TipoInventario")
            End If
        End With
        VariablesProceso = Nothing
    End Sub
    ''' <summary>
    ''' The company comes from session values, and the filter comes from ObtieneValores. Only a
    ''' stored warehouse leads to the lookups and the count, so a user with no saved warehouse gets
    ''' an empty form.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
        ObtieneValores()
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            ' Each level below the warehouse is taken from the query string even when the
            ' parameter is missing, because Get then returns Nothing. A restored IDNave, IDArea,
            ' IDSector, IDPasillo, IDLado or IDUbicacion therefore survives only if the URL
            ' supplies it again.
            txtIDNave.Text = Me.Page.Request.QueryString.Get("IDNave")
            If txtIDNave.Text <> Nothing Then
                txtNombreNave.Text = Nave_Class.readIndex(CLng(txtIDBodega.Text), CLng(txtIDNave.Text))
            End If
            txtIDArea.Text = Me.Page.Request.QueryString.Get("IDArea")
            If txtIDArea.Text <> Nothing Then
                ' A level's name is looked up only when its own ID is present, and the parent IDs
                ' are passed through SSi as they stand.
                txtNombreArea.Text = Area_Class.readIndex(CLng(txtIDBodega.Text), CLng(SSi(txtIDNave.Text, Nothing, txtIDNave.Text)), CLng(txtIDArea.Text))
            End If
            txtIDSector.Text = Me.Page.Request.QueryString.Get("IDSector")
            If txtIDSector.Text <> Nothing Then
                txtNombreSector.Text = Sector_Class.readIndex(CLng(txtIDBodega.Text), CLng(SSi(txtIDNave.Text, Nothing, txtIDNave.Text)), CLng(SSi(txtIDArea.Text, Nothing, txtIDArea.Text)), CLng(txtIDSector.Text))
            End If
            txtIDPasillo.Text = Me.Page.Request.QueryString.Get("IDPasillo")
            If txtIDPasillo.Text <> Nothing Then
                txtNombrePasillo.Text = Pasillo_Class.readIndex(CLng(txtIDBodega.Text), CLng(SSi(txtIDNave.Text, Nothing, txtIDNave.Text)), CLng(SSi(txtIDArea.Text, Nothing, txtIDArea.Text)), CLng(SSi(txtIDSector.Text, Nothing, txtIDSector.Text)), CStr((txtIDPasillo.Text.Trim)))
            End If
            ' IDLado has no name box, so it is only copied. IDUbicacion also triggers the
            ' coordinate lookup.
            txtIDLado.Text = Me.Page.Request.QueryString.Get("IDLado")
            txtIDUbicacion.Text = Me.Page.Request.QueryString.Get("IDUbicacion")
            If txtIDUbicacion.Text <> Nothing Then
                Coordenadas()
            End If
            ' Recupera runs on every first load that has a warehouse, which also saves this filter
            ' through Porcentaje.
            Recupera()
        End If
    End Sub
    ''' <summary>
    ''' On a postback the cookie is removed through EliminaCookie before access is checked. Valida
    ''' receives the user name, the role from the session, and three fixed numbers. A failed check
    ''' redirects to the invalid-access page, and Response.Redirect ends the request at that point.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class
        If Me.Page.IsPostBack Then
            _Seguridad.EliminaCookie(Me.Page)
        End If
        If _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 39) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        _Seguridad = Nothing
    End Sub
    ''' <summary>
    ''' Permissions are checked on every request, postbacks included. lblUsuario is set only on the
    ''' first load and then kept by view state, and both EscribeValores and ObtieneValores use it as
    ''' the user key.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
        End If
    End Sub

    ''' <summary>
    ''' Unlike InicializaForma, this uses the IDs as currently typed in the boxes instead of the
    ''' query string. It clears the name of every empty level so no name from an earlier filter
    ''' remains.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' Without a warehouse nothing is loaded, because CLng throws on an empty string.
        If txtIDBodega.Text = Nothing Then
            Exit Sub
        End If
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        If txtIDNave.Text <> Nothing Then
            txtNombreNave.Text = Nave_Class.readIndex(CLng(txtIDBodega.Text), CLng(txtIDNave.Text))
        Else
            txtNombreNave.Text = Nothing
        End If
        If txtIDArea.Text <> Nothing Then
            txtNombreArea.Text = Area_Class.readIndex(CLng(txtIDBodega.Text), CLng(SSi(txtIDNave.Text, Nothing, txtIDNave.Text)), CLng(txtIDArea.Text))
        Else
            txtNombreArea.Text = Nothing
        End If
        If txtIDSector.Text <> Nothing Then
            txtNombreSector.Text = Sector_Class.readIndex(CLng(txtIDBodega.Text), CLng(SSi(txtIDNave.Text, Nothing, txtIDNave.Text)), CLng(SSi(txtIDArea.Text, Nothing, txtIDArea.Text)), CLng(txtIDSector.Text))
        Else
            txtNombreSector.Text = Nothing
        End If
        If txtIDPasillo.Text <> Nothing Then
            txtNombrePasillo.Text = Pasillo_Class.readIndex(CLng(txtIDBodega.Text), CLng(SSi(txtIDNave.Text, Nothing, txtIDNave.Text)), CLng(SSi(txtIDArea.Text, Nothing, txtIDArea.Text)), CLng(SSi(txtIDSector.Text, Nothing, txtIDSector.Text)), CStr((txtIDPasillo.Text.Trim)))
        Else
            txtNombrePasillo.Text = Nothing
        End If
        ' A location filter refreshes the coordinate boxes, and without one they are cleared.
        If txtIDUbicacion.Text <> Nothing Then
            Coordenadas()
        Else
            LimpiaCoordenadas()
        End If
        ' Recupera recomputes the counts and, through Porcentaje, saves this filter for the user.
        Recupera()
    End Sub
#End Region

End Class
