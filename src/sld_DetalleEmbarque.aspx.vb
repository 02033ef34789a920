''' <summary>
''' Web Forms page that lists, adds, edits and deletes the detail lines of one shipment, whose ID,
''' warehouse and shipment type arrive in the query string and are kept in read-only text boxes that
''' every data call reads back. Data goes from DetalleEmbarque_Class into the grid and the form
''' (refreshGrid, refreshCampos), and from the form back to the class (AsignaPropiedades, then
''' Agrega or Modifica). Per-field rows from ConfiguracionDocumentoEmbarque_Class decide each
''' input's visibility, editability and default value. Sort state lives in ViewState and lblSort,
''' and a grid selection switches the form from insert mode to update mode. Every load of the form
''' must fill the key boxes (InicializaForma) before the configuration and grid steps that read
''' them.
''' </summary>
Public Class sld_DetalleEmbarque
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " METODOS PRIVADOS "

    ''' <summary>
    ''' Returns True only when the count for the selected row with option CuentaAntesDeSurtir is
    ''' above zero. A count of zero gives False, and so does a failed call, which also shows the
    ''' class error. DGDatos_SelectedIndexChanged then refuses the edit, so after a failure the user
    ''' sees both the error and the refusal message.
    ''' </summary>
    Private Function ValidaDetalleEmbarque() As Boolean
        Dim _DetalleEmbarque As New DetalleEmbarque_Class
        Dim _Cuenta As Long
        Dim bRes As Boolean = False

        _DetalleEmbarque.IDEmbarque = Trim(txtDocto.Text)
        ' Cell 2 of the selected row holds the detail number. A row must be selected here, because
        ' SelectedItem is read without a check.
        _DetalleEmbarque.IDDetalleEmbarque = CType(DGDatos.SelectedItem.Cells(2).Text, Long)
        _DetalleEmbarque.IDUsuario = User.Identity.Name
        _Cuenta = _DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaAntesDeSurtir)
        If Not _DetalleEmbarque.Err Then
            If _Cuenta > 0 Then
                bRes = True
            Else
                bRes = False
            End If
        Else
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        End If
        _DetalleEmbarque = Nothing
        Return bRes

    End Function

    ''' <summary>
    ''' Rebinds the grid for the current shipment using the sort kept in ViewState by the other
    ''' overload, or the fixed order when no column was ever clicked.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _DetalleEmbarque As New DetalleEmbarque_Class
        Dim _dtsDetalleEmbarque As DataSet

        _DetalleEmbarque.IDEmbarque = Trim(txtDocto.Text)
        ' The fixed order until a column sort is chosen. After an add, delete, page change or paging
        ' toggle the grid keeps the last column sort, and lblSort keeps the last column clicked.
        _DetalleEmbarque.CampoOrdena = "IDEmbarque, IDDetalleEmbarque"
        _DetalleEmbarque.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DetalleEmbarque.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DetalleEmbarque.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        _dtsDetalleEmbarque = _DetalleEmbarque.Selecciona

        If _DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        Else
            DGDatos.DataSource = _dtsDetalleEmbarque
            ' Any exception from the first bind, such as a current page index past the last page
            ' after rows were removed, sends the grid to page 0 and binds once more. An exception
            ' from that second bind is not caught.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        _DetalleEmbarque = Nothing
        If Not IsNothing(_dtsDetalleEmbarque) Then
            _dtsDetalleEmbarque.Dispose()
            _dtsDetalleEmbarque = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Rebinds after a header click. It maps the sort expression to a column name, decides the
    ''' direction, and stores both in ViewState so later calls to the parameterless overload keep
    ''' the same order.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _DetalleEmbarque As New DetalleEmbarque_Class
        Dim _dtsDetalleEmbarque As DataSet

        ' These two sort expressions get the DE. prefix, and every other expression is passed to
        ' the class unchanged.
        Select Case _CampoOrdena
            Case "IDEstadoEmbarque"
                _DetalleEmbarque.CampoOrdena = "DE.IDEstadoEmbarque"
            Case "IDTipoAgrupacion"
                _DetalleEmbarque.CampoOrdena = "DE.IDTipoAgrupacion"
            Case Else
                _DetalleEmbarque.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the last raw expression clicked, which makes the direction toggle.
        ' Clicking X sets lblSort to X and sorts ASC. Clicking X again matches, clears lblSort and
        ' sorts DESC. A third click sorts ASC again, and clicking another column always starts at
        ' ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DetalleEmbarque.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DetalleEmbarque.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = _DetalleEmbarque.CampoOrdena
        ViewState("TipoOrdena") = _DetalleEmbarque.TipoOrdena

        _DetalleEmbarque.IDEmbarque = Trim(txtDocto.Text)
        _dtsDetalleEmbarque = _DetalleEmbarque.Selecciona

        If _DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        Else
            DGDatos.DataSource = _dtsDetalleEmbarque
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        _DetalleEmbarque = Nothing
        If Not IsNothing(_dtsDetalleEmbarque) Then
            _dtsDetalleEmbarque.Dispose()
            _dtsDetalleEmbarque = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Proposes the next detail number as the shipment's Maximo plus one, so a shipment whose
    ''' highest detail is 3 shows 4. On error the box keeps its previous text.
    ''' </summary>
    Private Sub MaxDetalle()
        Dim _DetalleEmbarque As New DetalleEmbarque_Class
        Dim _MaxDetalle As Long

        _DetalleEmbarque.IDEmbarque = Trim(txtDocto.Text)

        _MaxDetalle = _DetalleEmbarque.Maximo()

        If Not (_DetalleEmbarque.Err) Then
            txtDetalleEmbarque.Text = CType(_MaxDetalle + 1, String)
        Else
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        End If
        _DetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Creado (1) is the state every new detail starts in, written by InicializaForma.
    ''' </summary>
    Private Enum EstadoEmbarque
        Creado = 1
    End Enum

    ''' <summary>
    ''' Selects which configuration column IniciaCamposGrid obeys: Editable for Agrega, Modificable
    ''' for Modifica. Only Agrega applies default values.
    ''' </summary>
    Private Enum TipoInicia
        Agrega = 0
        Modifica = 1
    End Enum

    ''' <summary>
    ''' Shipment type 2 hides the plates, economic number and both factor inputs in
    ''' ValidaTipoEmbarque.
    ''' </summary>
    Private Enum TipoEmbarque
        SinUnidad = 2
    End Enum

    ''' <summary>
    ''' For type 2 the factor text boxes are not hidden but shrunk to 1 by 1 through CambioTamano,
    ''' the same way VisibleCamposGrid hides them. Any other type leaves the controls as they are.
    ''' On first load IniciaCamposGrid runs after this method, so a configuration row marked visible
    ''' can show these inputs again.
    ''' </summary>
    Private Sub ValidaTipoEmbarque()
        ' txtTipoEmbarqueID must hold an integer here, and InicializaForma guarantees that by
        ' converting the query value before storing it.
        If CType(txtTipoEmbarqueID.Text, Int32) = TipoEmbarque.SinUnidad Then
            lblFactorPeso.Visible = False
            Common_Class.CambioTamano(txtFactorPeso, 1, 1)
            lblFactorVolumen.Visible = False
            Common_Class.CambioTamano(txtFactorVolumen, 1, 1)
            lblPlacas.Visible = False
            txtPlacas.Visible = False
            lblNumeroEconomico.Visible = False
            txtNumeroEconomico.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Loads the shipment header and copies its observation and two notes into the detail's note
    ''' boxes as starting text. The next detail number and the type-2 hiding run only when the
    ''' header loads without error.
    ''' </summary>
    Private Sub Embarque()
        Dim _Embarque As New Embarque_Class

        _Embarque.IDEmbarque = txtDocto.Text.Trim

        _Embarque.SeleccionaProceso()
        If _Embarque.Err Then
            Common_Class.DisplayError(Me, _Embarque.ErrorStr, False)
        Else
            txtObs.Text = IIf(_Embarque.Observacion = Nothing, Nothing, _Embarque.Observacion)
            txtNota1.Text = IIf(_Embarque.Nota1 = Nothing, Nothing, _Embarque.Nota1)
            txtNota2.Text = IIf(_Embarque.Nota2 = Nothing, Nothing, _Embarque.Nota2)

            MaxDetalle()
            ValidaTipoEmbarque()
        End If

        _Embarque = Nothing

    End Sub

    ''' <summary>
    ''' Fills the key boxes from the query string and the session, then loads the header.
    ''' IniciaCamposGrid, resetCampos and every data method read these boxes, so this must run first
    ''' on each fresh form.
    ''' </summary>
    Private Sub InicializaForma()

        cmdTipoCargaCamion.Visible = False

        ' EmbarqueID, BodegaID and TipoEmbarqueID are all expected in the query string, and the
        ' last two must convert to numbers.
        txtDocto.Text = CType(Request.QueryString.Get("EmbarqueID"), String).Trim
        txtBodegaID.Text = CType(Request.QueryString.Get("BodegaID"), Long)
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtBodegaID.Text))
        txtTipoEmbarqueID.Text = CType(Request.QueryString.Get("TipoEmbarqueID"), Integer)
        txtNombreTipoEmbarque.Text = EntidadC_Class.readIndex(CInt(txtTipoEmbarqueID.Text), EntidadC_Class.Entidad.TipoEmbarque)
        ' Company ID and description come from the session keys Cia and CiaDesc. resetCampos later
        ' converts the ID to Long, so it must be numeric.
        txtCompaniaID.Text = CType(Session.Item("Cia"), String)
        txtCompaniaDesc.Text = CType(Session.Item("CiaDesc"), String)
        ' The state is always set to Creado here, whatever the grid shows. refreshCampos replaces
        ' it when a row is loaded.
        txtEstadoEmbarqueID.Text = CType(EstadoEmbarque.Creado, String)
        txtNombreEstadoEmbarque.Text = EntidadC_Class.readIndex(CInt(txtEstadoEmbarqueID.Text), EntidadC_Class.Entidad.EstadoEmbarque)

        Embarque()


    End Sub

    ''' <summary>
    ''' Returns the form to insert mode. The visible inputs are cleared and the dropdowns are set
    ''' from the configured defaults or fixed indexes. The final call to InicializaForma then writes
    ''' back the key boxes, the Creado state, the header notes and the next detail number.
    ''' </summary>
    Private Sub resetCampos()

        txtDetalleEmbarque.Text = Nothing

        txtEstadoEmbarqueID.Text = Nothing
        txtNombreEstadoEmbarque.Text = Nothing

        txtTipoAgrupacionID.Text = Nothing
        txtNombreTipoAgrupacion.Text = Nothing
        txtTipoTransporteID.Text = Nothing
        txtUnidadTransporteID.Text = Nothing
        txtIDRecepcion.Text = Nothing
        txtIDAnden.Text = Nothing
        txtIDTipoSecuenciaCarga.Text = Nothing
        txtIDUbicacion.Text = Nothing

        txtIDEstadoSurtido.Text = Nothing
        txtIDEstadoCarga.Text = Nothing
        txtIDEstadoPresurtido.Text = Nothing
        txtIDEstadoEmpaque.Text = Nothing

        txtPlacas.Text = Nothing
        txtNumeroEconomico.Text = Nothing

        txtPeso.Text = Nothing
        txtVolumen.Text = Nothing

        Dim sCargaPiso As String
        ' readValorDefault is keyed by warehouse, company, shipment type, entity DetalleEmbarque
        ' and field name. A non-empty result is handed to BuscaEnCombo. Without one, CargaPiso
        ' falls back to index 0, while the other dropdowns below fall back to index 1.
        sCargaPiso = ConfiguracionDocumentoEmbarque_Class.readValorDefault _
            (CLng(txtBodegaID.Text), CLng(txtCompaniaID.Text), CInt(txtTipoEmbarqueID.Text), "DetalleEmbarque", "CargaPiso")
        If sCargaPiso <> Nothing Then
            Common_Class.BuscaEnCombo(ddlCargaPiso, sCargaPiso)
        Else
            ddlCargaPiso.SelectedIndex = 0
        End If

        Dim sCargaCamion As String
        sCargaCamion = ConfiguracionDocumentoEmbarque_Class.readValorDefault _
            (CLng(txtBodegaID.Text), CLng(txtCompaniaID.Text), CInt(txtTipoEmbarqueID.Text), "DetalleEmbarque", "CargaCamion")
        If sCargaCamion <> Nothing Then
            Common_Class.BuscaEnCombo(ddlCargaCamion, sCargaCamion)
        Else
            ddlCargaCamion.SelectedIndex = 1
        End If

        Dim sAplicaSurtidoConsolidado As String
        sAplicaSurtidoConsolidado = ConfiguracionDocumentoEmbarque_Class.readValorDefault _
        (CLng(txtBodegaID.Text), CLng(txtCompaniaID.Text), CInt(txtTipoEmbarqueID.Text), "DetalleEmbarque", "AplicaSurtidoConsolidado")
        If sAplicaSurtidoConsolidado <> Nothing Then
            Common_Class.BuscaEnCombo(ddlAplicaSurtidoConsolidado, sAplicaSurtidoConsolidado)
        Else
            ddlAplicaSurtidoConsolidado.SelectedIndex = 1
        End If

        Dim sCierraEmbarqueAutomatico As String
        sCierraEmbarqueAutomatico = ConfiguracionDocumentoEmbarque_Class.readValorDefault _
        (CLng(txtBodegaID.Text), CLng(txtCompaniaID.Text), CInt(txtTipoEmbarqueID.Text), "DetalleEmbarque", "CierraEmbarqueAutomatico")
        If sCierraEmbarqueAutomatico <> Nothing Then
            Common_Class.BuscaEnCombo(ddlCierraEmbarqueAutomatico, sCierraEmbarqueAutomatico)
        Else
            ddlCierraEmbarqueAutomatico.SelectedIndex = 1
        End If

        txtFactorPeso.Text = Nothing
        txtFactorVolumen.Text = Nothing

        Dim sMultipleAnden As String
        sMultipleAnden = ConfiguracionDocumentoEmbarque_Class.readValorDefault _
        (CLng(txtBodegaID.Text), CLng(txtCompaniaID.Text), CInt(txtTipoEmbarqueID.Text), "DetalleEmbarque", "MultipleAnden")
        If sMultipleAnden <> Nothing Then
            Common_Class.BuscaEnCombo(ddlMultipleAnden, sMultipleAnden)
        Else
            ddlMultipleAnden.SelectedIndex = 1
        End If

        Dim sLiberaTareasSecuencias As String
        sLiberaTareasSecuencias = ConfiguracionDocumentoEmbarque_Class.readValorDefault _
        (CLng(txtBodegaID.Text), CLng(txtCompaniaID.Text), CInt(txtTipoEmbarqueID.Text), "DetalleEmbarque", "LiberaTareasSecuencias")
        If sLiberaTareasSecuencias <> Nothing Then
            Common_Class.BuscaEnCombo(ddlLiberaTareasSecuencias, sLiberaTareasSecuencias)
        Else
            ddlLiberaTareasSecuencias.SelectedIndex = 1
        End If

        txtObs.Text = Nothing
        txtNota1.Text = Nothing
        txtNota2.Text = Nothing

        Common_Class.Editable(txtDetalleEmbarque)

        ' Clearing the selection is what makes Agrega insert instead of update, and cmdBorrar
        ' stays disabled until a row is loaded again.
        DGDatos.SelectedIndex = -1
        cmdAceptar.Value = "Aceptar"
        cmdBorrar.Disabled = True

        ' Runs last, so the state, notes and detail number cleared above are written back from the
        ' header and query values.
        InicializaForma()
    End Sub

    ''' <summary>
    ''' Deletes the selected detail, using cell 2 as its number, and needs a selected row. On
    ''' success the form is reset before the grid is rebound, so the stale selection is gone first.
    ''' </summary>
    Private Sub Elimina()
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        _DetalleEmbarque.IDEmbarque = Trim(txtDocto.Text)
        _DetalleEmbarque.IDDetalleEmbarque = CType(DGDatos.SelectedItem.Cells(2).Text, Long)
        _DetalleEmbarque.Elimina()

        If _DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        Else
            resetCampos()
            refreshGrid()
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
        End If
        _DetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Copies the form into the given object, with the shipment and detail numbers as its key.
    ''' txtDetalleEmbarque, txtEstadoEmbarqueID and txtTipoAgrupacionID are converted directly, so
    ''' each must hold a number or the conversion throws. The other numeric boxes go through SSi
    ''' with Nothing before conversion.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _DetalleEmbarque As DetalleEmbarque_Class)

        _DetalleEmbarque.IDEmbarque = Trim(txtDocto.Text)
        _DetalleEmbarque.IDDetalleEmbarque = CLng(txtDetalleEmbarque.Text)

        _DetalleEmbarque.IDEstadoEmbarque = CInt(txtEstadoEmbarqueID.Text)

        _DetalleEmbarque.IDTipoAgrupacion = CInt(txtTipoAgrupacionID.Text)
        _DetalleEmbarque.IDTipoTransporte = CInt(SSi(txtTipoTransporteID.Text, Nothing, txtTipoTransporteID.Text))
        _DetalleEmbarque.IDUnidadTransporte = CInt(SSi(txtUnidadTransporteID.Text, Nothing, txtUnidadTransporteID.Text))
        ' The reception value becomes an integer and then text again, so "007" is sent as "7".
        _DetalleEmbarque.IDRecepcionTransporte = CStr(CInt(SSi(txtIDRecepcion.Text, Nothing, txtIDRecepcion.Text)))
        _DetalleEmbarque.IDBodega = CInt(SSi(txtBodegaID.Text, Nothing, txtBodegaID.Text))
        _DetalleEmbarque.IDAnden = CInt(SSi(txtIDAnden.Text, Nothing, txtIDAnden.Text))
        _DetalleEmbarque.IDTipoSecuenciaCarga = CLng(SSi(txtIDTipoSecuenciaCarga.Text, Nothing, txtIDTipoSecuenciaCarga.Text))
        _DetalleEmbarque.IDUbicacion = CLng(SSi(txtIDUbicacion.Text, Nothing, txtIDUbicacion.Text))

        _DetalleEmbarque.IDEstadoSurtido = CInt(SSi(txtIDEstadoSurtido.Text, Nothing, txtIDEstadoSurtido.Text))
        _DetalleEmbarque.IDEstadoCarga = CInt(SSi(txtIDEstadoCarga.Text, Nothing, txtIDEstadoCarga.Text))
        _DetalleEmbarque.IDEstadoPresurtido = CInt(SSi(txtIDEstadoPresurtido.Text, Nothing, txtIDEstadoPresurtido.Text))
        _DetalleEmbarque.IDEstadoEmpaque = CInt(SSi(txtIDEstadoEmpaque.Text, Nothing, txtIDEstadoEmpaque.Text))

        _DetalleEmbarque.Placas = txtPlacas.Text.Trim
        _DetalleEmbarque.NumeroEconomico = txtNumeroEconomico.Text.Trim

        _DetalleEmbarque.Peso = CDbl(SSi(txtPeso.Text, Nothing, txtPeso.Text))
        _DetalleEmbarque.Volumen = CDbl(SSi(txtVolumen.Text, Nothing, txtVolumen.Text))

        _DetalleEmbarque.CargaPiso = Trim(ddlCargaPiso.SelectedValue)
        _DetalleEmbarque.CargaCamion = Trim(ddlCargaCamion.SelectedValue)
        _DetalleEmbarque.AplicaSurtidoConsolidado = Trim(ddlAplicaSurtidoConsolidado.SelectedValue)
        _DetalleEmbarque.CierraEmbarqueAutomatico = Trim(ddlCierraEmbarqueAutomatico.SelectedValue)

        _DetalleEmbarque.FactorPeso = CDbl(SSi(txtFactorPeso.Text, Nothing, txtFactorPeso.Text))
        _DetalleEmbarque.FactorVolumen = CDbl(SSi(txtFactorVolumen.Text, Nothing, txtFactorVolumen.Text))
        _DetalleEmbarque.MultipleAnden = Trim(ddlMultipleAnden.SelectedValue)

        ' The free-text fields are trimmed and passed with a single quote to BuscaEliminaCadena
        ' before they reach the class.
        _DetalleEmbarque.Observacion = BuscaEliminaCadena("'", txtObs.Text.Trim)
        _DetalleEmbarque.Nota1 = BuscaEliminaCadena("'", txtNota1.Text.Trim)
        _DetalleEmbarque.Nota2 = BuscaEliminaCadena("'", txtNota2.Text.Trim)
        _DetalleEmbarque.LiberaTareasSecuencias = Trim(ddlLiberaTareasSecuencias.SelectedValue)

    End Sub

    ''' <summary>
    ''' Serves both the add and the modify button. A grid selection of -1 means insert, and any
    ''' other selection updates the selected detail.
    ''' </summary>
    Private Sub Agrega()
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        AsignaPropiedades(_DetalleEmbarque)

        ' After a successful insert, resetCampos sets the selection back to -1. That is why the
        ' check further down still picks the "agregada" message, while an update keeps its
        ' selection and shows "modificada".
        If DGDatos.SelectedIndex = -1 Then
            _DetalleEmbarque.Agrega()
            resetCampos()
            MaxDetalle()
        Else
            _DetalleEmbarque.Modifica()
        End If

        If _DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        Else
            If DGDatos.SelectedIndex = -1 Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
            End If
            refreshGrid()
            ' The delete button is disabled after an insert and enabled after an update, following
            ' whether a row is still selected.
            cmdBorrar.Disabled = (DGDatos.SelectedIndex = -1)
        End If
        _DetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Loads the selected row's detail into the form. Numeric IDs, weights, volumes and factors
    ''' equal to 0 are shown as empty boxes instead of "0". Each dropdown gets the index that
    ''' BuscaEnCombo returns for the stored value.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        _DetalleEmbarque.IDEmbarque = Trim(txtDocto.Text)
        _DetalleEmbarque.IDDetalleEmbarque = CType(DGDatos.SelectedItem.Cells(2).Text, Long)

        _DetalleEmbarque.SeleccionaProceso()

        If _DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        Else
            txtDetalleEmbarque.Text = _DetalleEmbarque.IDDetalleEmbarque

            txtEstadoEmbarqueID.Text = CStr(_DetalleEmbarque.IDEstadoEmbarque)
            txtNombreEstadoEmbarque.Text = _DetalleEmbarque.NombreEstadoEmbarque

            txtTipoAgrupacionID.Text = CStr(_DetalleEmbarque.IDTipoAgrupacion)
            txtNombreTipoAgrupacion.Text = _DetalleEmbarque.NombreTipoAgrupacion
            txtTipoTransporteID.Text = CStr(IIf(_DetalleEmbarque.IDTipoTransporte = 0, Nothing, _DetalleEmbarque.IDTipoTransporte))
            txtUnidadTransporteID.Text = CStr(IIf(_DetalleEmbarque.IDUnidadTransporte = 0, Nothing, _DetalleEmbarque.IDUnidadTransporte))
            txtIDRecepcion.Text = CStr(IIf(_DetalleEmbarque.IDRecepcionTransporte = Nothing, Nothing, _DetalleEmbarque.IDRecepcionTransporte))
            txtIDAnden.Text = CStr(IIf(_DetalleEmbarque.IDAnden = 0, Nothing, _DetalleEmbarque.IDAnden))
            txtIDTipoSecuenciaCarga.Text = CStr(IIf(_DetalleEmbarque.IDTipoSecuenciaCarga = 0, Nothing, _DetalleEmbarque.IDTipoSecuenciaCarga))
            txtIDUbicacion.Text = CStr(IIf(_DetalleEmbarque.IDUbicacion = 0, Nothing, _DetalleEmbarque.IDUbicacion))

            txtIDEstadoSurtido.Text = CStr(IIf(_DetalleEmbarque.IDEstadoSurtido = 0, Nothing, _DetalleEmbarque.IDEstadoSurtido))
            txtIDEstadoCarga.Text = CStr(IIf(_DetalleEmbarque.IDEstadoCarga = 0, Nothing, _DetalleEmbarque.IDEstadoCarga))
            txtIDEstadoPresurtido.Text = CStr(IIf(_DetalleEmbarque.IDEstadoPresurtido = 0, Nothing, _DetalleEmbarque.IDEstadoPresurtido))
            txtIDEstadoEmpaque.Text = CStr(IIf(_DetalleEmbarque.IDEstadoEmpaque = 0, Nothing, _DetalleEmbarque.IDEstadoEmpaque))

            txtPlacas.Text = _DetalleEmbarque.Placas
            txtNumeroEconomico.Text = _DetalleEmbarque.NumeroEconomico

            txtPeso.Text = CStr(IIf(_DetalleEmbarque.Peso = 0, Nothing, _DetalleEmbarque.Peso))
            txtVolumen.Text = CStr(IIf(_DetalleEmbarque.Volumen = 0, Nothing, _DetalleEmbarque.Volumen))

            ddlCargaPiso.SelectedIndex = Common_Class.BuscaEnCombo(ddlCargaPiso, _DetalleEmbarque.CargaPiso)
            ddlCargaCamion.SelectedIndex = Common_Class.BuscaEnCombo(ddlCargaCamion, _DetalleEmbarque.CargaCamion)
            ddlAplicaSurtidoConsolidado.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaSurtidoConsolidado, _DetalleEmbarque.AplicaSurtidoConsolidado)
            ddlCierraEmbarqueAutomatico.SelectedIndex = Common_Class.BuscaEnCombo(ddlCierraEmbarqueAutomatico, _DetalleEmbarque.CierraEmbarqueAutomatico)

            txtFactorPeso.Text = CStr(IIf(_DetalleEmbarque.FactorPeso = 0, Nothing, _DetalleEmbarque.FactorPeso))
            txtFactorVolumen.Text = CStr(IIf(_DetalleEmbarque.FactorVolumen = 0, Nothing, _DetalleEmbarque.FactorVolumen))

            ddlMultipleAnden.SelectedIndex = Common_Class.BuscaEnCombo(ddlMultipleAnden, _DetalleEmbarque.MultipleAnden)

            txtObs.Text = _DetalleEmbarque.Observacion
            txtNota1.Text = _DetalleEmbarque.Nota1
            txtNota2.Text = _DetalleEmbarque.Nota2

            ddlLiberaTareasSecuencias.SelectedIndex = Common_Class.BuscaEnCombo(ddlLiberaTareasSecuencias, _DetalleEmbarque.LiberaTareasSecuencias)

            ' Deletion is allowed only after a row has been loaded successfully.
            cmdBorrar.Disabled = False
        End If

        _DetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Applies one configuration row's ValorDefault to the input named by Campo, and a name not
    ''' listed is ignored. Dropdowns change only when the value is non-empty, while text boxes are
    ''' always overwritten.
    ''' </summary>
    Private Sub ValorCamposGrid(ByVal _ConfiguracionDocumentoEmbarque As ConfiguracionDocumentoEmbarque_Class)
        Dim sValor As String

        Select Case _ConfiguracionDocumentoEmbarque.Campo
            Case "CargaPiso"
                ' The text "NULL" counts as no value. With ValorDefault "NULL" the first IIf
                ' yields "NULL", the second yields Nothing, and the dropdown is left as it was.
                sValor = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                If sValor = "NULL" Then
                    sValor = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                End If
                If sValor <> Nothing Then
                    ddlCargaPiso.SelectedIndex = Common_Class.BuscaEnCombo(ddlCargaPiso, sValor)
                End If

            Case "CargaCamion"
                sValor = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                If sValor = "NULL" Then
                    sValor = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                End If
                If sValor <> Nothing Then
                    ddlCargaCamion.SelectedIndex = Common_Class.BuscaEnCombo(ddlCargaCamion, sValor)
                End If

            Case "AplicaSurtidoConsolidado"
                sValor = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                If sValor = "NULL" Then
                    sValor = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                End If
                If sValor <> Nothing Then
                    ddlAplicaSurtidoConsolidado.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaSurtidoConsolidado, sValor)
                End If

            Case "CierraEmbarqueAutomatico"
                sValor = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                If sValor = "NULL" Then
                    sValor = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                End If
                If sValor <> Nothing Then
                    ddlCierraEmbarqueAutomatico.SelectedIndex = Common_Class.BuscaEnCombo(ddlCierraEmbarqueAutomatico, sValor)
                End If

            Case "FactorPeso"
                ' For text boxes the "NULL" check runs on the box itself, so a default of "NULL"
                ' leaves the box empty instead of showing the word.
                txtFactorPeso.Text = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                If txtFactorPeso.Text = "NULL" Then
                    txtFactorPeso.Text = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                End If

            Case "FactorVolumen"
                txtFactorVolumen.Text = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                If txtFactorVolumen.Text = "NULL" Then
                    txtFactorVolumen.Text = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                End If

            Case "MultipleAnden"
                sValor = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                If sValor = "NULL" Then
                    sValor = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                End If
                If sValor <> Nothing Then
                    ddlMultipleAnden.SelectedIndex = Common_Class.BuscaEnCombo(ddlMultipleAnden, sValor)
                End If

            Case "Placas"
                txtPlacas.Text = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                If txtPlacas.Text = "NULL" Then
                    txtPlacas.Text = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                End If

            Case "NumeroEconomico"
                txtNumeroEconomico.Text = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                If txtNumeroEconomico.Text = "NULL" Then
                    txtNumeroEconomico.Text = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                End If

            Case "Observacion"
                txtObs.Text = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                If txtObs.Text = "NULL" Then
                    txtObs.Text = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                End If

            Case "Nota1"
                txtNota1.Text = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                If txtNota1.Text = "NULL" Then
                    txtNota1.Text = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                End If

            Case "Nota2"
                txtNota2.Text = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                If txtNota2.Text = "NULL" Then
                    txtNota2.Text = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                End If

            Case "LiberaTareasSecuencias"
                sValor = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                If sValor = "NULL" Then
                    sValor = CStr(IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault))
                End If
                If sValor <> Nothing Then
                    ddlLiberaTareasSecuencias.SelectedIndex = Common_Class.BuscaEnCombo(ddlLiberaTareasSecuencias, sValor)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Locks or unlocks the input named by Campo. Dropdowns use Enabled, while text boxes go
    ''' through Common_Class.Editable or NoEditable. A name not listed changes nothing.
    ''' </summary>
    Private Sub EditableCamposGrid(ByVal _ConfiguracionDocumentoEmbarque As ConfiguracionDocumentoEmbarque_Class, _
        ByVal bEditable As Boolean)

        Select Case _ConfiguracionDocumentoEmbarque.Campo
            Case "CargaPiso"
                If bEditable Then
                    ddlCargaPiso.Enabled = True
                Else
                    ddlCargaPiso.Enabled = False
                End If

            Case "CargaCamion"
                If bEditable Then
                    ddlCargaCamion.Enabled = True
                Else
                    ddlCargaCamion.Enabled = False
                End If

            Case "AplicaSurtidoConsolidado"
                If bEditable Then
                    ddlAplicaSurtidoConsolidado.Enabled = True
                Else
                    ddlAplicaSurtidoConsolidado.Enabled = False
                End If

            Case "CierraEmbarqueAutomatico"
                If bEditable Then
                    ddlCierraEmbarqueAutomatico.Enabled = True
                Else
                    ddlCierraEmbarqueAutomatico.Enabled = False
                End If

            Case "FactorPeso"
                If bEditable Then
                    Common_Class.Editable(txtFactorPeso)
                Else
                    Common_Class.NoEditable(txtFactorPeso)
                End If

            Case "FactorVolumen"
                If bEditable Then
                    Common_Class.Editable(txtFactorVolumen)
                Else
                    Common_Class.NoEditable(txtFactorVolumen)
                End If

            Case "MultipleAnden"
                If bEditable Then
                    ddlMultipleAnden.Enabled = True
                Else
                    ddlMultipleAnden.Enabled = False
                End If

            Case "Placas"
                If bEditable Then
                    Common_Class.Editable(txtPlacas)
                Else
                    Common_Class.NoEditable(txtPlacas)
                End If

            Case "NumeroEconomico"
                If bEditable Then
                    Common_Class.Editable(txtNumeroEconomico)
                Else
                    Common_Class.NoEditable(txtNumeroEconomico)
                End If

            Case "Observacion"
                If bEditable Then
                    Common_Class.Editable(txtObs)
                Else
                    Common_Class.NoEditable(txtObs)
                End If

            Case "Nota1"
                If bEditable Then
                    Common_Class.Editable(txtNota1)
                Else
                    Common_Class.NoEditable(txtNota1)
                End If

            Case "Nota2"
                If bEditable Then
                    Common_Class.Editable(txtNota2)
                Else
                    Common_Class.NoEditable(txtNota2)
                End If

            Case "LiberaTareasSecuencias"
                If bEditable Then
                    ddlLiberaTareasSecuencias.Enabled = True
                Else
                    ddlLiberaTareasSecuencias.Enabled = False
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Shows or hides the label and input named by Campo. The two factor boxes are never hidden but
    ''' resized, 22 by 50 when shown and 1 by 1 when hidden, while the other inputs use Visible.
    ''' </summary>
    Private Sub VisibleCamposGrid(ByVal _ConfiguracionDocumentoEmbarque As ConfiguracionDocumentoEmbarque_Class, _
            ByVal bVisible As Boolean)

        Select Case _ConfiguracionDocumentoEmbarque.Campo
            Case "CargaPiso"
                lblCargaPiso.Visible = bVisible
                ddlCargaPiso.Visible = bVisible

            Case "CargaCamion"
                lblCargaCamion.Visible = bVisible
                ddlCargaCamion.Visible = bVisible

            Case "AplicaSurtidoConsolidado"
                lblAplicaSurtidoConsolidado.Visible = bVisible
                ddlAplicaSurtidoConsolidado.Visible = bVisible

            Case "CierraEmbarqueAutomatico"
                lblCierraEmbarqueAutomatico.Visible = bVisible
                ddlCierraEmbarqueAutomatico.Visible = bVisible

            Case "FactorPeso"
                lblFactorPeso.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(txtFactorPeso, 22, 50)
                Else
                    Common_Class.CambioTamano(txtFactorPeso, 1, 1)
                End If

            Case "FactorVolumen"
                lblFactorVolumen.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(txtFactorVolumen, 22, 50)
                Else
                    Common_Class.CambioTamano(txtFactorVolumen, 1, 1)
                End If

            Case "MultipleAnden"
                lblMultipleAnden.Visible = bVisible
                ddlMultipleAnden.Visible = bVisible

            Case "Placas"
                lblPlacas.Visible = bVisible
                txtPlacas.Visible = bVisible

            Case "NumeroEconomico"
                lblNumeroEconomico.Visible = bVisible
                txtNumeroEconomico.Visible = bVisible

            Case "Observacion"
                lblObservacion.Visible = bVisible
                txtObs.Visible = bVisible

            Case "Nota1"
                lblNota1.Visible = bVisible
                txtNota1.Visible = bVisible

            Case "Nota2"
                lblNota2.Visible = bVisible
                txtNota2.Visible = bVisible

            Case "LiberaTareasSecuencias"
                lblLiberaTareasSecuencias.Visible = bVisible
                ddlLiberaTareasSecuencias.Visible = bVisible

        End Select

    End Sub

    ''' <summary>
    ''' Reads the DetalleEmbarque field configuration for this warehouse, session company and
    ''' shipment type, and applies it row by row. It reads txtBodegaID and txtTipoEmbarqueID, so
    ''' InicializaForma must have filled them.
    ''' </summary>
    Private Sub IniciaCamposGrid(ByVal iTipoInicia As Integer)
        Dim _ConfiguracionDocumentoEmbarque As New ConfiguracionDocumentoEmbarque_Class
        Dim _dtsConfiguracionDocumentoEmbarque As DataSet
        Dim _dtrConfiguracionDocumentoEmbarque As DataTable
        Dim i As Integer = 0

        _ConfiguracionDocumentoEmbarque.IDBodega = CType(txtBodegaID.Text, Long)
        _ConfiguracionDocumentoEmbarque.IDCompania = CType(Session.Item("Cia"), Long)
        _ConfiguracionDocumentoEmbarque.IDTipoEmbarque = CType(txtTipoEmbarqueID.Text, Integer)
        _ConfiguracionDocumentoEmbarque.Entidad = "DetalleEmbarque"

        _dtsConfiguracionDocumentoEmbarque = _ConfiguracionDocumentoEmbarque.SeleccionaBuscaGeneral()

        If _ConfiguracionDocumentoEmbarque.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionDocumentoEmbarque.ErrorStr, False)
        Else
            _dtrConfiguracionDocumentoEmbarque = _dtsConfiguracionDocumentoEmbarque.Tables(0)
            If (_dtrConfiguracionDocumentoEmbarque.Rows.Count > 0) Then
                ' Rows are read through the counter i, which moves forward in step with the loop,
                ' so Rows(i) is always the current row.
                For Each Row As DataRow In _dtrConfiguracionDocumentoEmbarque.Rows
                    _ConfiguracionDocumentoEmbarque.Campo = CStr(_dtrConfiguracionDocumentoEmbarque.Rows(i).Item("Campo"))
                    _ConfiguracionDocumentoEmbarque.Visible = CStr(_dtrConfiguracionDocumentoEmbarque.Rows(i).Item("Visible"))
                    _ConfiguracionDocumentoEmbarque.Editable = CStr(_dtrConfiguracionDocumentoEmbarque.Rows(i).Item("Editable"))
                    _ConfiguracionDocumentoEmbarque.Modificable = CStr(_dtrConfiguracionDocumentoEmbarque.Rows(i).Item("Modificable"))
                    _ConfiguracionDocumentoEmbarque.ValorDefault = CStr(IIf(_dtrConfiguracionDocumentoEmbarque.Rows(i).IsNull("ValorDefault"), _
                        Nothing, _dtrConfiguracionDocumentoEmbarque.Rows(i).Item("ValorDefault")))

                    ' Only the exact text "SI" shows a field, and anything else hides it. Likewise
                    ' only "NO" locks a field, and any other Editable or Modificable value leaves
                    ' it unlocked.
                    If _ConfiguracionDocumentoEmbarque.Visible = "SI" Then
                        Me.VisibleCamposGrid(_ConfiguracionDocumentoEmbarque, True)
                        If (iTipoInicia = TipoInicia.Agrega) Then
                            If (_ConfiguracionDocumentoEmbarque.Editable = "NO") Then
                                Me.EditableCamposGrid(_ConfiguracionDocumentoEmbarque, False)
                            Else
                                Me.EditableCamposGrid(_ConfiguracionDocumentoEmbarque, True)
                            End If
                            ' Defaults are applied only in Agrega mode and only when the row has
                            ' one. In Modifica mode refreshCampos supplies the values afterwards.
                            If _ConfiguracionDocumentoEmbarque.ValorDefault <> Nothing Then
                                Me.ValorCamposGrid(_ConfiguracionDocumentoEmbarque)
                            End If
                        Else
                            If (_ConfiguracionDocumentoEmbarque.Modificable = "NO") Then
                                Me.EditableCamposGrid(_ConfiguracionDocumentoEmbarque, False)
                            Else
                                Me.EditableCamposGrid(_ConfiguracionDocumentoEmbarque, True)
                            End If
                        End If

                    Else
                        Me.VisibleCamposGrid(_ConfiguracionDocumentoEmbarque, False)
                    End If

                    i = i + 1
                Next
            End If

        End If

        _ConfiguracionDocumentoEmbarque = Nothing
        If Not IsNothing(_dtsConfiguracionDocumentoEmbarque) Then
            _dtsConfiguracionDocumentoEmbarque.Dispose()
            _dtsConfiguracionDocumentoEmbarque = Nothing
        End If
        If Not IsNothing(_dtrConfiguracionDocumentoEmbarque) Then
            _dtrConfiguracionDocumentoEmbarque.Dispose()
            _dtrConfiguracionDocumentoEmbarque = Nothing
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Every request must pass Seguridad_Class.Valida for the user and the session role, or it is
    ''' redirected. Postbacks first call EliminaCookie.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _Seguridad As New Seguridad_Class

        If IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        If Not (_Seguridad.Valida(User.Identity.Name, CType(Session.Item("Rol"), Integer), 1, 1, 4, 5)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            _Seguridad = Nothing
        End If

        ' On first load the dropdowns are filled before any code selects in them. InicializaForma
        ' fills the key boxes before IniciaCamposGrid and refreshGrid read them, and the
        ' configuration defaults are applied after the header notes, so they win over the notes.
        If Not (IsPostBack) Then

            lblUsuario.Text = User.Identity.Name

            Common_Class.LlenacomboSN(ddlCargaPiso, "SI")
            Common_Class.LlenacomboSN(ddlCargaCamion, "NO")
            Common_Class.LlenacomboSN(ddlAplicaSurtidoConsolidado, "NO")
            Common_Class.LlenacomboSN(ddlCierraEmbarqueAutomatico, "NO")
            Common_Class.LlenacomboSN(ddlMultipleAnden, "NO")
            Common_Class.LlenacomboSN(ddlLiberaTareasSecuencias, "NO")

            InicializaForma()

            IniciaCamposGrid(TipoInicia.Agrega)

            refreshGrid()

        End If

    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Agrega()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    ''' <summary>
    ''' IniciaCamposGrid runs first, so resetCampos overwrites every value both touch, including the
    ''' configured text defaults, and then re-runs the header load. The configuration mainly
    ''' contributes visibility and editability here.
    ''' </summary>
    Private Sub cmdNuevo_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.ServerClick

        Me.IniciaCamposGrid(TipoInicia.Agrega)
        resetCampos()

    End Sub

    ''' <summary>
    ''' A row can be edited only if ValidaDetalleEmbarque allows it. Otherwise the selection is
    ''' cleared at once, so Agrega keeps inserting.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        If ValidaDetalleEmbarque() Then
            cmdAceptar.Value = "Modificar"

            ' The detail number is locked while editing, because it is the key used by Modifica.
            ' Modifica rules are applied before refreshCampos, so the loaded values are not
            ' replaced by defaults.
            Common_Class.NoEditable(txtDetalleEmbarque)
            IniciaCamposGrid(TipoInicia.Modifica)
            refreshCampos()
        Else
            DGDatos.SelectedIndex = -1
            Common_Class.DisplayMsg(Me, "Detalle Embarque", "No se puede modificar el detalle de embarque porque esta surtiendose", False)
        End If
    End Sub

    ''' <summary>
    ''' Changing page resets the form, which clears the selection, because the selected index would
    ''' otherwise point at a row on the new page.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        resetCampos()
        refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' In the footer, cell 0 gets a caption and cell 3 gets the number of items built so far, which
    ''' is the rows on the current page, or all rows when paging is off.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(3).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub

    ''' <summary>
    ''' The grid is rebound so the paging change shows at once, using the last column sort.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging simply mirrors the check box.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

#Region " Controles Web "

    ''' <summary>
    ''' Holds the shipment ID that every data method trims and sends as IDEmbarque.
    ''' </summary>
    Protected WithEvents txtDocto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtBodegaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblObservacion As System.Web.UI.WebControls.Label
    Protected WithEvents txtObs As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNota1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtNota1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNota2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtNota2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblLiberaTareasSecuencias As System.Web.UI.WebControls.Label
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Not a display label as such. It stores the last sort expression clicked, which refreshGrid
    ''' uses to toggle between ASC and DESC.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdNuevo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoEmbarque As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEstadoEmbarqueID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoEmbarque As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTipoAgrupacionID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoAgrupacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoAgrupacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblPlacas As System.Web.UI.WebControls.Label
    Protected WithEvents lblNumeroEconomico As System.Web.UI.WebControls.Label
    Protected WithEvents txtPlacas As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNumeroEconomico As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The detail number, which is proposed by MaxDetalle, editable only in insert mode, and read
    ''' back by AsignaPropiedades as the key.
    ''' </summary>
    Protected WithEvents txtDetalleEmbarque As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTipoEmbarqueID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTipoTransporteID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUnidadTransporteID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDRecepcion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoSecuenciaCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoEmpaque As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoPresurtido As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoSurtido As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVolumen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPeso As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents ddlAplicaSurtidoConsolidado As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlLiberaTareasSecuencias As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblAplicaSurtidoConsolidado As System.Web.UI.WebControls.Label
    Protected WithEvents txtFactorVolumen As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblFactorVolumen As System.Web.UI.WebControls.Label
    Protected WithEvents txtFactorPeso As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblFactorPeso As System.Web.UI.WebControls.Label
    Protected WithEvents ddlMultipleAnden As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblMultipleAnden As System.Web.UI.WebControls.Label
    Protected WithEvents lblCargaPiso As System.Web.UI.WebControls.Label
    Protected WithEvents ddlCargaPiso As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblCargaCamion As System.Web.UI.WebControls.Label
    Protected WithEvents ddlCargaCamion As System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblTipoCargaCamion As System.Web.UI.WebControls.Label
    Protected WithEvents txtIDTipoCargaCamion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoCargaCamion As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoCargaCamion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblCierraEmbarqueAutomatico As System.Web.UI.WebControls.Label
    Protected WithEvents ddlCierraEmbarqueAutomatico As System.Web.UI.WebControls.DropDownList

#End Region

End Class
