' Code-behind for a web page that edits the detail lines of one outbound document, the one named
' by the IDDocumentoSalida query-string value. It lists the lines in the DGDatos grid, loads a
' selected line into the form, and adds, updates or deletes lines through DetalleSalida_Class. On
' the first request InicializaForma runs a chain of loads: the document header, the picking
' configuration, the company configuration and the next line number. IniciaCamposGrid then shows,
' locks and pre-fills the form fields from configuration rows. The grid selection and the
' cmdAceptar caption together hold the page mode: SelectedIndex -1 with caption "Aceptar" means
' adding, and a selected row with "Modificar" means editing. The sort field and direction are kept
' in ViewState, so each postback rebinds the grid in the same order.
#Region " Imports "

Imports System.Data
Imports System.Runtime.CompilerServices

Imports Microsoft.VisualBasic
Imports System.Web.UI

Imports System.Drawing
Imports System.Web.UI.WebControls

#End Region

Partial Class doc_SalidaDet
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs before Page_Load, so the designer hook is in place before ValidaPermisos and the form
    ''' setup run.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Enumeraciones "

    ''' <summary>
    ''' Starting states written only for new lines, in the Else branch of AsignaPropiedades. For
    ''' example, a new line gets IDProcedencia 2 and IDEstadoAsignacion 1.
    ''' </summary>
    Private Enum Procedencia
        CapturadoPorElUsuario = 2
    End Enum

    Private Enum EstadoAsignacion
        PorAsignar = 1
    End Enum

    Private Enum EstadoSurtido
        PorSurtir = 1
    End Enum

    Private Enum EstadoEmpaque
        SinEmpacar = 1
    End Enum

    Private Enum EstadoCarga
        PorCargar = 1
    End Enum
#End Region

    ''' <summary>
    ''' Outcome of the last Validacion call. Here True means the input passed, and _ErrorStr holds
    ''' the text that cmdAceptar_ServerClick shows when it did not.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String

    ''' <summary>
    ''' Passed to IniciaCamposGrid to choose which configuration column decides whether a field can
    ''' be edited: Editable when adding, Modificable when editing.
    ''' </summary>
    Private Enum TipoInicia
        Agrega = 0
        Modifica = 1
    End Enum

    ''' <summary>
    ''' Checks the lot entry before any save and returns _Err. With lot type "Ninguno" the lot text
    ''' is cleared and the check passes. With another lot type and an empty lot it fails with a
    ''' message. In every other case it passes. Comparing Text to Nothing in Visual Basic also
    ''' matches an empty string, so a blank text box counts as missing.
    ''' </summary>
    Private Function Validacion() As Boolean
        If ddlTipoLote.SelectedValue = "Ninguno" Then
            txtLote.Text = Nothing
            _Err = True
            _ErrorStr = Nothing
        ElseIf txtLote.Text = Nothing Then
            _Err = False
            _ErrorStr = "Falta valor en Lote"
        Else
            _Err = True
            _ErrorStr = Nothing
        End If
        Return _Err
    End Function

    ''' <summary>
    ''' Rebinds DGDatos with every line of the current document. It uses the default key order
    ''' unless refreshGrid(String) has stored a sort in ViewState, so later postbacks keep the sort
    ''' the user chose.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oDetalleSalida As New DetalleSalida_Class
        Dim dtsDetalleSalida As DataSet

        oDetalleSalida.IDDocumentoSalida = Trim(txtDocto.Text)
        oDetalleSalida.CampoOrdena = "IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida"
        oDetalleSalida.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oDetalleSalida.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oDetalleSalida.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        dtsDetalleSalida = oDetalleSalida.Selecciona()
        If oDetalleSalida.Err Then
            Common_Class.DisplayError(Me, oDetalleSalida.ErrorStr, False)
        Else
            DGDatos.DataSource = dtsDetalleSalida
            ' DataBind throws when CurrentPageIndex is past the last page. For example, the user
            ' is on page 3 of 3 and deletes the last row on that page. The Catch then returns to
            ' the first page and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' When the result has no rows the grid is bound to Nothing, so no rows from an
                ' earlier binding stay on screen.
                If DGDatos.Items.Count <= 0 Then
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        oDetalleSalida = Nothing
        ' The DataSet is disposed here whether or not the bind worked, because the grid has
        ' already bound its rows.
        If Not dtsDetalleSalida Is Nothing Then
            dtsDetalleSalida.Dispose()
            dtsDetalleSalida = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Handles a header click from DGDatos_SortCommand. The expression "IDProducto" becomes the
    ''' qualified column "DS.IDProducto", and any other expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oDetalleSalida As New DetalleSalida_Class
        Dim dtsDetalleSalida As DataSet

        Select Case _CampoOrdena
            Case "IDProducto"
                oDetalleSalida.CampoOrdena = "DS.IDProducto"
            Case Else
                oDetalleSalida.CampoOrdena = _CampoOrdena
        End Select
        ' lblSort keeps the raw expression of the last ascending sort, which makes a repeated
        ' click a toggle. First click on IDProducto: lblSort is empty, so the sort is ASC and
        ' lblSort becomes "IDProducto". Second click: the values match, so the sort is DESC and
        ' lblSort is cleared. A third click is ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oDetalleSalida.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oDetalleSalida.TipoOrdena = "ASC"
        End If
        ' The mapped column and the direction are saved so that the refreshGrid overload with no
        ' parameters, which Page_Load calls on every request, repeats this order.
        ViewState("CampoOrdena") = oDetalleSalida.CampoOrdena
        ViewState("TipoOrdena") = oDetalleSalida.TipoOrdena
        oDetalleSalida.IDDocumentoSalida = Trim(txtDocto.Text)
        dtsDetalleSalida = oDetalleSalida.Selecciona()
        If oDetalleSalida.Err Then
            Common_Class.DisplayError(Me, oDetalleSalida.ErrorStr, False)
        Else
            DGDatos.DataSource = dtsDetalleSalida
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                If DGDatos.Items.Count <= 0 Then
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        oDetalleSalida = Nothing
        If Not dtsDetalleSalida Is Nothing Then
            dtsDetalleSalida.Dispose()
            dtsDetalleSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Suggests the next line number as the current maximum for the document plus one. For example,
    ''' if the highest existing IDDetalleSalida is 4, the text box shows 5. On error the text box
    ''' keeps its old value.
    ''' </summary>
    Private Sub MaxDetalle()
        Dim oDetalleSalida As New DetalleSalida_Class
        Dim lngMaxDetalleSalida As Long

        oDetalleSalida.IDDocumentoSalida = Trim(txtDocto.Text)
        lngMaxDetalleSalida = oDetalleSalida.maxDetalle()
        If Not oDetalleSalida.Err Then
            txtDetalleSalida.Text = lngMaxDetalleSalida + 1
        Else
            Common_Class.DisplayError(Me, oDetalleSalida.ErrorStr, False)
        End If

        oDetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Third link of the chain started by InicializaForma. It loads the company configuration for
    ''' the session company and goes on to MaxDetalle only if that load reported no error.
    ''' </summary>
    Private Sub ConfiguracionCompania()
        Dim oConfiguracionCompania As New ConfiguracionCompania_Class

        oConfiguracionCompania.IDCompania = Session("Cia")
        oConfiguracionCompania.SeleccionaProceso()
        If oConfiguracionCompania.Err Then
            Common_Class.DisplayError(Me, oConfiguracionCompania.ErrorStr, False)
        Else
            MaxDetalle()
        End If

        oConfiguracionCompania = Nothing
    End Sub

    ''' <summary>
    ''' Second link of the chain. It needs txtBodegaID and txtTipoSalidaID already filled by
    ''' InicializaForma, because CLng and CInt on empty text throw. On success it fills the lot-type
    ''' list, fixes the quality state from the configuration and locks that field, then calls
    ''' ConfiguracionCompania.
    ''' </summary>
    Private Sub ConfiguracionSurtido()
        Dim oConfiguracionSurtido As New ConfiguracionSurtido_Class

        oConfiguracionSurtido.IDBodega = CLng(txtBodegaID.Text)
        oConfiguracionSurtido.IDCompania = CLng(Session("Cia"))
        oConfiguracionSurtido.IDTipoSalida = CInt(txtTipoSalidaID.Text)
        oConfiguracionSurtido.SeleccionaProceso()
        If oConfiguracionSurtido.Err Then
            Common_Class.DisplayError(Me, oConfiguracionSurtido.ErrorStr, False)
        Else
            ' "Ninguno" is passed as the first list entry. Validacion and AsignaPropiedades treat
            ' that value as having no lot type.
            Common_Class.LlenacomboIDTipoLote(ddlTipoLote, "Ninguno", oConfiguracionSurtido.AsignaExistencias)
            txtEstadoCalidadID.Text = oConfiguracionSurtido.IDEstadoCalidad
            txtEstadoCalidadDesc.Text = EntidadABCStr_Class.readIndex(txtEstadoCalidadID.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)
            ' The quality state comes from the configuration and is not typed by the user, so the
            ' field is locked and its lookup button is hidden.
            Common_Class.NoEditable(txtEstadoCalidadID)
            cmdEstadoCalidad.Visible = False

            ConfiguracionCompania()
        End If

        oConfiguracionSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Start of the load chain. The IDDocumentoSalida query-string value must be present, because
    ''' Trim on the Nothing returned for a missing key throws. The header values are copied into
    ''' text boxes so that later steps, the validation procedures and AsignaPropiedades can read
    ''' them on every postback.
    ''' </summary>
    Private Sub InicializaForma()
        Dim oDocumentoSalida As New DocumentoSalida_Class

        txtDocto.Text = Request.QueryString.Get("IDDocumentoSalida").Trim()
        oDocumentoSalida.IDDocumentoSalida = txtDocto.Text.Trim()
        oDocumentoSalida.SeleccionaProceso()
        If oDocumentoSalida.Err Then
            Common_Class.DisplayError(Me, oDocumentoSalida.ErrorStr, False)
        Else
            txtBodegaID.Text = oDocumentoSalida.IDBodega
            txtNombreBodega.Text = oDocumentoSalida.NombreBodega
            txtCompaniaID.Text = oDocumentoSalida.IDCompania
            txtCompaniaDesc.Text = oDocumentoSalida.NombreCompania
            txtTipoSalidaID.Text = oDocumentoSalida.IDTipoSalida
            txtNombreTipoSalida.Text = oDocumentoSalida.NombreTipoSalida
            txtIDDestino.Text = oDocumentoSalida.IDDestino
            txtIDOrigen.Text = oDocumentoSalida.IDOrigen

            ConfiguracionSurtido()
        End If

        oDocumentoSalida = Nothing
    End Sub

    ''' <summary>
    ''' Returns the form to add mode. It clears the entry fields, unlocks the line number, drops the
    ''' grid selection, sets the caption back to "Aceptar" and disables delete. It then runs
    ''' InicializaForma again, which refills the header fields and the quality state it has just
    ''' cleared and suggests a new line number. The field configuration is not reapplied here;
    ''' cmdNuevo_ServerClick does that separately.
    ''' </summary>
    Private Sub resetCampos()
        txtDetalleSalida.Text = Nothing
        txtProductoID.Text = Nothing
        txtProductoDesc.Text = Nothing
        txtTipoContenedorID.Text = Nothing
        txtTipoContenedorDesc.Text = Nothing
        txtLote.Text = Nothing
        txtArmadoID.Text = Nothing
        txtUnidadXCaja.Text = Nothing
        txtCajaXConjunto.Text = Nothing
        txtIDMotivoCancelacion.Text = Nothing
        txtMotivoCancelacionDesc.Text = Nothing
        txtEstadoCalidadID.Text = Nothing
        txtEstadoCalidadDesc.Text = Nothing
        txtEstadoAsignacion.Text = Nothing
        txtEstadoSurtido.Text = Nothing
        txtEstadoEmpaque.Text = Nothing
        txtEstadoCarga.Text = Nothing
        txtIDProcedencia.Text = Nothing
        txtCantidadImportada.Text = Nothing
        txtCantidadRequerida.Text = Nothing
        txtCantidadAsignada.Text = Nothing
        txtCantidadXPresurtir.Text = Nothing
        txtCantidadPresurtida.Text = Nothing
        txtCantidadSurtida.Text = Nothing
        txtCantidadEmpacada.Text = Nothing
        txtCantidadCargada.Text = Nothing
        txtObs.Text = Nothing
        txtNota1.Text = Nothing
        txtNota2.Text = Nothing
        Common_Class.Editable(txtDetalleSalida)
        DGDatos.SelectedIndex = -1
        cmdAceptar.Value = "Aceptar"
        cmdBorrar.Disabled = True
        cmdInventarioDisponible.Disabled = False

        InicializaForma()
    End Sub

    ''' <summary>
    ''' Deletes the line selected in the grid. Its two key parts are read from the first two cells
    ''' of the selected row, so a selection must exist. resetCampos keeps cmdBorrar disabled until a
    ''' row is picked. After success the form is reset before the grid is rebound.
    ''' </summary>
    Private Sub Elimina()
        Dim oDetalleSalida As New DetalleSalida_Class

        oDetalleSalida.IDDocumentoSalida = Trim(txtDocto.Text)
        oDetalleSalida.IDDetalleSalida = CLng(DGDatos.SelectedItem.Cells(0).Text)
        oDetalleSalida.IDSubDetalleSalida = CLng(DGDatos.SelectedItem.Cells(1).Text)
        oDetalleSalida.Elimina()
        If oDetalleSalida.Err Then
            Common_Class.DisplayError(Me, oDetalleSalida.ErrorStr, False)
        Else
            resetCampos()
            refreshGrid()
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
        End If

        oDetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Copies the form into a DetalleSalida_Class before Agrega or Modifica. The Boolean test on
    ''' DGDatos.SelectedIndex decides the workflow fields. An edited line keeps the states and
    ''' quantities loaded into the form by refreshCampos. A new line gets the starting states from
    ''' the enums and zero for every quantity except CantidadRequerida.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _DetalleSalida As DetalleSalida_Class)
        _DetalleSalida.IDDocumentoSalida = Trim(txtDocto.Text)
        _DetalleSalida.IDDetalleSalida = CLng(txtDetalleSalida.Text)
        _DetalleSalida.IDSubDetalleSalida = CLng(txtSubdetalleSalida.Text)
        _DetalleSalida.IDCompania = CLng(txtCompaniaID.Text)
        _DetalleSalida.IDProducto = txtProductoID.Text
        _DetalleSalida.IDTipoContenedor = CInt(SSi(txtTipoContenedorID.Text, Nothing, txtTipoContenedorID.Text))
        _DetalleSalida.Lote = txtLote.Text.Trim
        ' The list entry "Ninguno" is stored as Nothing, and any other entry is stored trimmed.
        _DetalleSalida.IDTipoLote = IIf(ddlTipoLote.SelectedValue = "Ninguno", Nothing, Trim(ddlTipoLote.SelectedValue))
        _DetalleSalida.UnidadXCaja = SSi(txtUnidadXCaja.Text, Nothing, txtUnidadXCaja.Text)
        _DetalleSalida.CajaXConjunto = SSi(txtCajaXConjunto.Text, Nothing, txtCajaXConjunto.Text)
        _DetalleSalida.IDMotivoCancelacion = CInt(SSi(txtIDMotivoCancelacion.Text, Nothing, txtIDMotivoCancelacion.Text))
        _DetalleSalida.IDEstadoCalidad = txtEstadoCalidadID.Text.Trim
        _DetalleSalida.CantidadRequerida = txtCantidadRequerida.Text

        ' The single quote character is passed to BuscaEliminaCadena along with each free-text
        ' field before it is stored.
        _DetalleSalida.Observacion = BuscaEliminaCadena("'", txtObs.Text.Trim)
        _DetalleSalida.Nota1 = BuscaEliminaCadena("'", txtNota1.Text.Trim)
        _DetalleSalida.Nota2 = BuscaEliminaCadena("'", txtNota2.Text.Trim)
        If DGDatos.SelectedIndex <> -1 Then
            _DetalleSalida.IDEstadoAsignacion = CInt(SSi(txtEstadoAsignacion.Text, Nothing, txtEstadoAsignacion.Text))
            _DetalleSalida.IDEstadoSurtido = CInt(SSi(txtEstadoSurtido.Text, Nothing, txtEstadoSurtido.Text))
            _DetalleSalida.IDEstadoEmpaque = CInt(SSi(txtEstadoEmpaque.Text, Nothing, txtEstadoEmpaque.Text))
            _DetalleSalida.IDEstadoCarga = CInt(SSi(txtEstadoCarga.Text, Nothing, txtEstadoCarga.Text))
            _DetalleSalida.IDProcedencia = CInt(SSi(txtIDProcedencia.Text, Nothing, txtIDProcedencia.Text))
            _DetalleSalida.CantidadImportada = CDbl(SSi(txtCantidadImportada.Text, Nothing, txtCantidadImportada.Text))
            _DetalleSalida.CantidadAsignada = CDbl(SSi(txtCantidadAsignada.Text, Nothing, txtCantidadAsignada.Text))
            _DetalleSalida.CantidadXPresurtir = CDbl(SSi(txtCantidadXPresurtir.Text, Nothing, txtCantidadXPresurtir.Text))
            _DetalleSalida.CantidadPresurtida = CDbl(SSi(txtCantidadPresurtida.Text, Nothing, txtCantidadPresurtida.Text))
            _DetalleSalida.CantidadSurtida = CDbl(SSi(txtCantidadSurtida.Text, Nothing, txtCantidadSurtida.Text))
            _DetalleSalida.CantidadEmpacada = CDbl(SSi(txtCantidadEmpacada.Text, Nothing, txtCantidadEmpacada.Text))
            _DetalleSalida.CantidadCargada = CDbl(SSi(txtCantidadCargada.Text, Nothing, txtCantidadCargada.Text))
        Else
            _DetalleSalida.IDEstadoAsignacion = EstadoAsignacion.PorAsignar
            _DetalleSalida.IDEstadoSurtido = EstadoSurtido.PorSurtir
            _DetalleSalida.IDEstadoEmpaque = EstadoEmpaque.SinEmpacar
            _DetalleSalida.IDEstadoCarga = EstadoCarga.PorCargar
            _DetalleSalida.IDProcedencia = Procedencia.CapturadoPorElUsuario
            _DetalleSalida.CantidadImportada = 0
            _DetalleSalida.CantidadAsignada = 0
            _DetalleSalida.CantidadXPresurtir = 0
            _DetalleSalida.CantidadPresurtida = 0
            _DetalleSalida.CantidadSurtida = 0
            _DetalleSalida.CantidadEmpacada = 0
            _DetalleSalida.CantidadCargada = 0
        End If

    End Sub


    'ClientesPorAlma
    Private Function _ValidaProductoUsuario() As Boolean
        Dim oData As Object = New Object
        Dim lParamSP As Collection = New Collection
        Dim paramArticulo As SqlClient.SqlParameter = New SqlClient.SqlParameter("@Articulo", SqlDbType.Int, ParameterDirection.Input)
        Dim paramComprador As SqlClient.SqlParameter = New SqlClient.SqlParameter("@Comprador", SqlDbType.Int, ParameterDirection.Input)
        Dim paramMensaje As SqlClient.SqlParameter = New SqlClient.SqlParameter("@Mensaje", SqlDbType.VarChar, 100, CStr(QParameterDirection.Output))
        Dim paramRetorno As SqlClient.SqlParameter = New SqlClient.SqlParameter("RETURN_VALUE", SqlDbType.Int)

        Dim strSPName As String
        Dim strMsgError As String
        Dim bReturn As Boolean = False
        ' oData is typed Object, so EjecutaSP below is bound at run time against whatever TipoDB
        ' returns.
        oData = TipoDB("strConnSQL")

        paramArticulo.Value = txtProductoID.Text.Trim
        paramComprador.Value = lblUsuario.Text.Trim
        ' The message and return-value directions are set here, after construction, so the
        ' procedure can fill both values read after EjecutaSP.
        paramMensaje.Direction = ParameterDirection.Output
        paramRetorno.Direction = ParameterDirection.ReturnValue

        lParamSP.Add(paramArticulo)
        lParamSP.Add(paramComprador)
        lParamSP.Add(paramMensaje)
        lParamSP.Add(paramRetorno)

        Try
            strSPName = txtBDHost.Text + ".dbo.t_reparto_valida_comprador"
            oData.EjecutaSP(strSPName, lParamSP)

            If paramRetorno.Value = QWarning_Stauts.SG_NoError Then
                bReturn = True
            Else
                strMsgError = paramMensaje.Value
                Common_Class.DisplayError(Me, strMsgError, False)
            End If
        Catch ex As Exception
            Common_Class.DisplayError(Me, "No se ejecuto " & strSPName & ex.Message, False)
        End Try

        Return bReturn
    End Function

    'ClientesPorAlma
    Private Function _ValidaProductoDestino() As Boolean
        Dim oData As Object = New Object
        Dim lParamSP As Collection = New Collection
        Dim paramArticulo As SqlClient.SqlParameter = New SqlClient.SqlParameter("@Articulo", SqlDbType.Int, ParameterDirection.Input)
        Dim paramSucursal As SqlClient.SqlParameter = New SqlClient.SqlParameter("@Sucursal", SqlDbType.SmallInt, ParameterDirection.Input)
        Dim paramMensaje As SqlClient.SqlParameter = New SqlClient.SqlParameter("@Mensaje", SqlDbType.VarChar, 100, CStr(QParameterDirection.Output))
        Dim paramRetorno As SqlClient.SqlParameter = New SqlClient.SqlParameter("RETURN_VALUE", SqlDbType.Int)

        Dim strSPName As String
        Dim strMsgError As String
        Dim bReturn As Boolean = False
        oData = TipoDB("strConnSQL")

        paramArticulo.Value = txtProductoID.Text.Trim
        paramSucursal.Value = txtIDDestino.Text.Trim
        paramMensaje.Direction = ParameterDirection.Output
        paramRetorno.Direction = ParameterDirection.ReturnValue

        lParamSP.Add(paramArticulo)
        lParamSP.Add(paramSucursal)
        lParamSP.Add(paramMensaje)
        lParamSP.Add(paramRetorno)

        Try
            strSPName = txtBDHost.Text + ".dbo.t_reparto_valida_sucursal"
            oData.EjecutaSP(strSPName, lParamSP)

            If paramRetorno.Value = QWarning_Stauts.SG_NoError Then
                bReturn = True
            Else
                strMsgError = paramMensaje.Value
                Common_Class.DisplayError(Me, strMsgError, False)
            End If
        Catch ex As Exception
            Common_Class.DisplayError(Me, "No se ejecuto " & strSPName & ex.Message, False)
        End Try

        Return bReturn
    End Function

    'Costeo PorSku
    Private Function _ValidaProductoOrigen() As Boolean
        Dim oData As Object = New Object
        Dim lParamSP As Collection = New Collection
        Dim paramArticulo As SqlClient.SqlParameter = New SqlClient.SqlParameter("@Articulo", SqlDbType.Int, ParameterDirection.Input)
        Dim paramProveedor As SqlClient.SqlParameter = New SqlClient.SqlParameter("@Proveedor", SqlDbType.Int, ParameterDirection.Input)
        Dim paramCantidad As SqlClient.SqlParameter = New SqlClient.SqlParameter("@Cantidad", SqlDbType.Float, ParameterDirection.Input)
        Dim paramMensaje As SqlClient.SqlParameter = New SqlClient.SqlParameter("@Mensaje", SqlDbType.VarChar, 100, CStr(QParameterDirection.Output))
        Dim paramRetorno As SqlClient.SqlParameter = New SqlClient.SqlParameter("RETURN_VALUE", SqlDbType.Int)

        Dim strSPName As String
        Dim strMsgError As String
        Dim bReturn As Boolean = False
        oData = TipoDB("strConnSQL")

        paramArticulo.Value = txtProductoID.Text.Trim
        paramProveedor.Value = txtIDOrigen.Text.Trim
        ' The quantity is passed as the raw trimmed text of txtCantidadRequerida. The Float
        ' parameter receives whatever conversion the call applies to that value.
        paramCantidad.Value = txtCantidadRequerida.Text.Trim
        paramMensaje.Direction = ParameterDirection.Output
        paramRetorno.Direction = ParameterDirection.ReturnValue

        lParamSP.Add(paramArticulo)
        lParamSP.Add(paramProveedor)
        lParamSP.Add(paramCantidad)
        lParamSP.Add(paramMensaje)
        lParamSP.Add(paramRetorno)

        Try
            strSPName = txtBDHost.Text + ".dbo.t_Costeo_Valida_DP_Articulo"
            oData.EjecutaSP(strSPName, lParamSP)

            If paramRetorno.Value = QWarning_Stauts.SG_NoError Then
                bReturn = True
            Else
                strMsgError = paramMensaje.Value
                Common_Class.DisplayError(Me, strMsgError, False)
            End If
        Catch ex As Exception
            Common_Class.DisplayError(Me, "No se ejecuto " & strSPName & ex.Message, False)
        End Try

        Return bReturn
    End Function

    'verificar si existe la variable de configuracion para dar de alta, si estra vacia la variable de configuracion.
    Private Function _ValorConfiguracionInterfaz() As String
        Dim strInterfaz As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)
        Dim bReturn As Boolean = False
        Dim cStrErr As String

        txtBDHost.Text = Persistencia_Class._LeerConfiguracion(strInterfaz, "BDHost")
        If Not Persistencia_Class.Err Then
            bReturn = True
        Else
            cStrErr = Persistencia_Class.ErrStr
            Common_Class.DisplayError(Me, cStrErr, False)
        End If

        Return bReturn
    End Function

    ''' <summary>
    ''' Decides whether a save may go ahead, based on the strProyecto app setting. Every project
    ''' value except one returns True at once. That one value first loads the database prefix and
    ''' then chooses checks by the output type in txtTipoSalidaID. AsignaClientes needs both the
    ''' destination check and the user check to pass, Costeo needs an origin and the origin check,
    ''' and any other type passes. If loading the prefix fails, the result stays False.
    ''' </summary>
    Private Function ValidaAgrega() As Boolean
        Dim strProyecto As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        Dim lOQInterfaz As QInterfaz
        Dim bReturn As Boolean = False

        Select Case strProyecto
            Case "VELLERA"
                bReturn = True
            Case "LANLATIX"
                If _ValorConfiguracionInterfaz() Then
                    lOQInterfaz = txtTipoSalidaID.Text
                    Select Case lOQInterfaz
                        Case QInterfaz.AsignaClientes
                            Try
                                'validar User
                                Dim lQTmp As Long = lblUsuario.Text
                                'Pero el cliente si, para validar que ha usado pocas piezas
                                If _ValidaProductoDestino() Then
                                    bReturn = _ValidaProductoUsuario()
                                End If
                            Catch ex As Exception
                                Common_Class.DisplayError(Me, "El usuario con el que esta firmado debe ser un usuario valido con valor numerico", False)
                            End Try

                        Case QInterfaz.Costeo
                            ' Comparing to Nothing also catches an empty text box, so a document
                            ' with no origin stops here without calling the procedure.
                            If txtIDOrigen.Text <> Nothing Then
                                bReturn = _ValidaProductoOrigen()
                            Else
                                Common_Class.DisplayError(Me, "Falta el valor del origen del producto", False)
                            End If
                        Case Else
                            bReturn = True
                    End Select
                End If
            Case "ABA"
                bReturn = True
            Case Else
                bReturn = True
        End Select

        Return bReturn
    End Function

    ''' <summary>
    ''' Handles both adding and updating. The grid selection picks Agrega for SelectedIndex -1 and
    ''' Modifica otherwise, after ValidaAgrega allows it. After an update the row stays selected
    ''' with delete enabled. After an insert the form returns to add mode with a fresh line number.
    ''' In both cases the grid is then rebound.
    ''' </summary>
    Private Sub Agrega()
        Dim oDetalleSalida As New DetalleSalida_Class

        If ValidaAgrega() Then
            AsignaPropiedades(oDetalleSalida)

            If DGDatos.SelectedIndex = -1 Then
                oDetalleSalida.Agrega()
            Else
                oDetalleSalida.Modifica()
            End If

            If oDetalleSalida.Err Then
                Common_Class.DisplayError(Me, oDetalleSalida.ErrorStr, False)
            Else
                If DGDatos.SelectedIndex <> -1 Then
                    Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                    cmdBorrar.Disabled = False
                    cmdInventarioDisponible.Disabled = True
                Else
                    resetCampos()
                    MaxDetalle()
                End If
                refreshGrid()
            End If
        End If

        oDetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Loads the selected line into the form. The key is read from the first two cells of the
    ''' selected row. Numeric fields pass through IIf(x = Nothing, Nothing, x), so a stored zero
    ''' shows as a blank box; for example, a CantidadAsignada of 0 displays empty. CantidadRequerida
    ''' is copied directly and shows 0. txtArmadoID is not set here, which is why
    ''' DGDatos_SelectedIndexChanged clears it first.
    ''' </summary>
    Private Sub refreshCampos()
        Dim oDetalleSalida As New DetalleSalida_Class

        oDetalleSalida.IDDocumentoSalida = Trim(txtDocto.Text)
        oDetalleSalida.IDDetalleSalida = CLng(DGDatos.SelectedItem.Cells(0).Text)
        oDetalleSalida.IDSubDetalleSalida = CLng(DGDatos.SelectedItem.Cells(1).Text)
        oDetalleSalida.SeleccionaProceso()
        If oDetalleSalida.Err Then
            Common_Class.DisplayError(Me, oDetalleSalida.ErrorStr, False)
        Else
            txtDetalleSalida.Text = oDetalleSalida.IDDetalleSalida
            txtProductoID.Text = oDetalleSalida.IDProducto
            txtProductoDesc.Text = oDetalleSalida.NombreProducto
            txtTipoContenedorID.Text = IIf(oDetalleSalida.IDTipoContenedor = Nothing, Nothing, oDetalleSalida.IDTipoContenedor)
            txtTipoContenedorDesc.Text = oDetalleSalida.NombreTipoContenedor
            txtLote.Text = oDetalleSalida.Lote
            ' Index 0 is the first entry filled by LlenacomboIDTipoLote, which is "Ninguno". A
            ' line with no lot type therefore shows that entry.
            ddlTipoLote.SelectedIndex = IIf(oDetalleSalida.IDTipoLote = Nothing, 0, Common_Class.BuscaEnCombo(ddlTipoLote, oDetalleSalida.IDTipoLote))
            txtUnidadXCaja.Text = IIf(oDetalleSalida.UnidadXCaja = Nothing, Nothing, oDetalleSalida.UnidadXCaja)
            txtCajaXConjunto.Text = IIf(oDetalleSalida.CajaXConjunto = Nothing, Nothing, oDetalleSalida.CajaXConjunto)
            txtIDMotivoCancelacion.Text = IIf(oDetalleSalida.IDMotivoCancelacion = Nothing, Nothing, oDetalleSalida.IDMotivoCancelacion)
            txtMotivoCancelacionDesc.Text = oDetalleSalida.NombreMotivoCancelacion
            txtEstadoCalidadID.Text = oDetalleSalida.IDEstadoCalidad
            txtEstadoCalidadDesc.Text = oDetalleSalida.NombreEstadoCalidad
            txtEstadoAsignacion.Text = IIf(oDetalleSalida.IDEstadoAsignacion = Nothing, Nothing, oDetalleSalida.IDEstadoAsignacion)
            txtEstadoSurtido.Text = IIf(oDetalleSalida.IDEstadoSurtido = Nothing, Nothing, oDetalleSalida.IDEstadoSurtido)
            txtEstadoEmpaque.Text = IIf(oDetalleSalida.IDEstadoEmpaque = Nothing, Nothing, oDetalleSalida.IDEstadoEmpaque)
            txtEstadoCarga.Text = IIf(oDetalleSalida.IDEstadoCarga = Nothing, Nothing, oDetalleSalida.IDEstadoCarga)
            txtIDProcedencia.Text = IIf(oDetalleSalida.IDProcedencia = Nothing, Nothing, oDetalleSalida.IDProcedencia)
            txtCantidadImportada.Text = IIf(oDetalleSalida.CantidadImportada = Nothing, Nothing, oDetalleSalida.CantidadImportada)
            txtCantidadRequerida.Text = oDetalleSalida.CantidadRequerida
            txtCantidadAsignada.Text = IIf(oDetalleSalida.CantidadAsignada = Nothing, Nothing, oDetalleSalida.CantidadAsignada)
            txtCantidadXPresurtir.Text = IIf(oDetalleSalida.CantidadXPresurtir = Nothing, Nothing, oDetalleSalida.CantidadXPresurtir)
            txtCantidadPresurtida.Text = IIf(oDetalleSalida.CantidadPresurtida = Nothing, Nothing, oDetalleSalida.CantidadPresurtida)
            txtCantidadSurtida.Text = IIf(oDetalleSalida.CantidadSurtida = Nothing, Nothing, oDetalleSalida.CantidadSurtida)
            txtCantidadEmpacada.Text = IIf(oDetalleSalida.CantidadEmpacada = Nothing, Nothing, oDetalleSalida.CantidadEmpacada)
            txtCantidadCargada.Text = IIf(oDetalleSalida.CantidadCargada = Nothing, Nothing, oDetalleSalida.CantidadCargada)
            txtObs.Text = oDetalleSalida.Observacion
            txtNota1.Text = oDetalleSalida.Nota1
            txtNota2.Text = oDetalleSalida.Nota2
            cmdBorrar.Disabled = False
            cmdInventarioDisponible.Disabled = True
        End If

        oDetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Writes a configured default into the field named by Campo. The literal text "NULL" means
    ''' blank: ValorDefault "NULL" first puts "NULL" in the box, and the second statement replaces
    ''' it with Nothing. A value such as "5" is kept as is. Campo values not listed here are
    ''' ignored.
    ''' </summary>
    Private Sub ValorCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class)
        Dim strTipoLote As String

        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "IDMotivoCancelacion"
                txtIDMotivoCancelacion.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtIDMotivoCancelacion.Text = "NULL" Then txtIDMotivoCancelacion.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
            Case "IDTipoContenedor"
                txtTipoContenedorID.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtTipoContenedorID.Text = "NULL" Then txtTipoContenedorID.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
            Case "IDTipoLote"
                strTipoLote = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If strTipoLote = "NULL" Then strTipoLote = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                ' The list selection changes only when a lot type is configured, so an empty
                ' default leaves the current selection in place.
                If Not strTipoLote = Nothing Then
                    ddlTipoLote.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoLote, strTipoLote)
                End If
            Case "Lote"
                txtLote.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtLote.Text = "NULL" Then txtLote.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
            Case "Armado"
                txtArmadoID.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtArmadoID.Text = "NULL" Then txtArmadoID.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
            Case "Observacion"
                txtObs.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtObs.Text = "NULL" Then txtObs.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
            Case "Nota1"
                txtNota1.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtNota1.Text = "NULL" Then txtNota1.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
            Case "Nota2"
                txtNota2.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtNota2.Text = "NULL" Then txtNota2.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
        End Select
    End Sub

    ''' <summary>
    ''' Locks or unlocks the control for one configured field and shows or hides its lookup button
    ''' to match. IniciaCamposGrid calls this after VisibleCamposGrid, so for a visible field the
    ''' button state set here is the final one.
    ''' </summary>
    Private Sub EditableCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class, ByVal bEditable As Boolean)
        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "IDMotivoCancelacion"
                If bEditable Then
                    Common_Class.Editable(txtIDMotivoCancelacion)
                    cmdMotivoCancelacion.Visible = True
                Else
                    Common_Class.NoEditable(txtIDMotivoCancelacion)
                    cmdMotivoCancelacion.Visible = False
                End If
            Case "IDTipoContenedor"
                If bEditable Then
                    Common_Class.Editable(txtTipoContenedorID)
                    cmdTipoContenedor.Visible = True
                Else
                    Common_Class.NoEditable(txtTipoContenedorID)
                    cmdTipoContenedor.Visible = False
                End If
            Case "IDTipoLote"
                If bEditable Then
                    ddlTipoLote.Enabled = True
                Else
                    ddlTipoLote.Enabled = False
                End If
            Case "Lote"
                If bEditable Then
                    Common_Class.Editable(txtLote)
                Else
                    Common_Class.NoEditable(txtLote)
                End If
            Case "Armado"
                If bEditable Then
                    Common_Class.Editable(txtArmadoID)
                    cmdArmado.Visible = True
                Else
                    Common_Class.NoEditable(txtArmadoID)
                    cmdArmado.Visible = False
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
        End Select
    End Sub

    ''' <summary>
    ''' Shows or hides the label, input and lookup controls for one configured field. "Armado" also
    ''' controls the UnidadXCaja and CajaXConjunto boxes, so hiding it hides those quantities as
    ''' well.
    ''' </summary>
    Private Sub VisibleCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class, ByVal bVisible As Boolean)
        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "IDMotivoCancelacion"
                lblMotivoCancelacion.Visible = bVisible
                txtIDMotivoCancelacion.Visible = bVisible
                txtMotivoCancelacionDesc.Visible = bVisible
                cmdMotivoCancelacion.Visible = bVisible
            Case "IDTipoContenedor"
                lblTipoContenedor.Visible = bVisible
                txtTipoContenedorID.Visible = bVisible
                txtTipoContenedorDesc.Visible = bVisible
                cmdTipoContenedor.Visible = bVisible
            Case "IDTipoLote"
                lblTipoLote.Visible = bVisible
                ddlTipoLote.Visible = bVisible
            Case "Lote"
                lblLote.Visible = bVisible
                txtLote.Visible = bVisible
            Case "Armado"
                lblArmado.Visible = bVisible
                txtArmadoID.Visible = bVisible
                lblCajaXConjunto.Visible = bVisible
                txtCajaXConjunto.Visible = bVisible
                lblUnidadXCaja.Visible = bVisible
                txtUnidadXCaja.Visible = bVisible
                cmdArmado.Visible = bVisible
            Case "Observacion"
                lblObservacion.Visible = bVisible
                txtObs.Visible = bVisible
            Case "Nota1"
                lblNota1.Visible = bVisible
                txtNota1.Visible = bVisible
            Case "Nota2"
                lblNota2.Visible = bVisible
                txtNota2.Visible = bVisible
        End Select
    End Sub

    ''' <summary>
    ''' Applies the field rules for the DetalleSalida entity of this warehouse, company and output
    ''' type, one configuration row at a time. A row whose Visible value is not "SI" hides the
    ''' field. A visible field is then made editable or locked according to Editable when adding, or
    ''' Modificable when editing. Defaults are written only when adding, so values loaded for an
    ''' existing line are never overwritten. Needs txtBodegaID and txtTipoSalidaID filled first.
    ''' </summary>
    Private Sub IniciaCamposGrid(ByVal iTipoInicia As Integer)
        Dim oConfiguracionDocumentoSalida As New ConfiguracionDocumentoSalida_Class
        Dim dtsConfiguracionDocumentoSalida As DataSet
        Dim dtbConfiguracionDocumentoSalida As DataTable
        Dim iRow As Integer = 0

        oConfiguracionDocumentoSalida.IDBodega = CLng(txtBodegaID.Text)
        oConfiguracionDocumentoSalida.IDCompania = CLng(Session("Cia"))
        oConfiguracionDocumentoSalida.IDTipoSalida = CInt(txtTipoSalidaID.Text)
        oConfiguracionDocumentoSalida.Entidad = "DetalleSalida"
        dtsConfiguracionDocumentoSalida = oConfiguracionDocumentoSalida.SeleccionaBuscaGeneral()
        If oConfiguracionDocumentoSalida.Err Then
            Common_Class.DisplayError(Me, oConfiguracionDocumentoSalida.ErrorStr, False)
        Else
            dtbConfiguracionDocumentoSalida = dtsConfiguracionDocumentoSalida.Tables(0)
            If dtbConfiguracionDocumentoSalida.Rows.Count > 0 Then
                For Each dtrConfiguracion As DataRow In dtbConfiguracionDocumentoSalida.Rows
                    ' iRow advances in step with the For Each, so Rows(iRow) is the same row as
                    ' dtrConfiguracion.
                    oConfiguracionDocumentoSalida.Campo = dtbConfiguracionDocumentoSalida.Rows(iRow).Item("Campo")
                    oConfiguracionDocumentoSalida.Visible = dtbConfiguracionDocumentoSalida.Rows(iRow).Item("Visible")
                    oConfiguracionDocumentoSalida.Editable = dtbConfiguracionDocumentoSalida.Rows(iRow).Item("Editable")
                    oConfiguracionDocumentoSalida.Modificable = dtbConfiguracionDocumentoSalida.Rows(iRow).Item("Modificable")
                    oConfiguracionDocumentoSalida.ValorDefault = IIf(dtbConfiguracionDocumentoSalida.Rows(iRow).IsNull("ValorDefault"), Nothing, dtbConfiguracionDocumentoSalida.Rows(iRow).Item("ValorDefault"))

                    If oConfiguracionDocumentoSalida.Visible = "SI" Then
                        VisibleCamposGrid(oConfiguracionDocumentoSalida, True)
                        If iTipoInicia = TipoInicia.Agrega Then
                            If oConfiguracionDocumentoSalida.Editable = "NO" Then
                                EditableCamposGrid(oConfiguracionDocumentoSalida, False)
                            Else
                                EditableCamposGrid(oConfiguracionDocumentoSalida, True)
                            End If
                            If Not oConfiguracionDocumentoSalida.ValorDefault = Nothing Then
                                ValorCamposGrid(oConfiguracionDocumentoSalida)
                            End If
                        Else
                            If oConfiguracionDocumentoSalida.Modificable = "NO" Then
                                EditableCamposGrid(oConfiguracionDocumentoSalida, False)
                            Else
                                EditableCamposGrid(oConfiguracionDocumentoSalida, True)
                            End If
                        End If
                    Else
                        VisibleCamposGrid(oConfiguracionDocumentoSalida, False)
                    End If

                    iRow += 1
                Next
            End If
        End If

        oConfiguracionDocumentoSalida = Nothing
        If Not dtsConfiguracionDocumentoSalida Is Nothing Then
            dtsConfiguracionDocumentoSalida.Dispose()
            dtsConfiguracionDocumentoSalida = Nothing
        End If
        If Not dtbConfiguracionDocumentoSalida Is Nothing Then
            dtbConfiguracionDocumentoSalida.Dispose()
            dtbConfiguracionDocumentoSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Checks menu access for the signed-in user and role, and leaves the page for the
    ''' invalid-access page when it is denied. Each button's visibility follows its own permission
    ''' item. The accept button is also shown whenever the new button is, because a new line has to
    ''' be saved with it.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            ' EliminaCookie runs only on postbacks, before the permission checks.
            oSeguridad.EliminaCookie(Me.Page)
        End If

        If Not oSeguridad.Valida(User.Identity.Name, Session("Rol"), Common_Class.TipoAplicacion.LORSANIX, SubMenu.OperandoEmbarques, Menu.OperandoEmbarques.Registro) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdNuevo.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), Common_Class.TipoAplicacion.LORSANIX, SubMenu.OperandoEmbarques, Menu.OperandoEmbarques.Registro, _
                                Item.OperandoEmbarques.Registro.PanelDetalle)
            cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), Common_Class.TipoAplicacion.LORSANIX, SubMenu.OperandoEmbarques, Menu.OperandoEmbarques.Registro, _
                                Item.OperandoEmbarques.Registro.PanelDetalle_AgregarRegistro) Or cmdNuevo.Visible
            cmdBorrar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), Common_Class.TipoAplicacion.LORSANIX, SubMenu.OperandoEmbarques, Menu.OperandoEmbarques.Registro, _
                                Item.OperandoEmbarques.Registro.PanelDetalle_EliminarRegistro)
        End If

        oSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request. Permissions are checked first. The one-time setup runs only on the
    ''' first request: it stores the user name that the user-check procedure sends and applies the
    ''' field rules in add mode. The caption "Aceptar" marks add mode, so while adding, the next
    ''' line number is recalculated on each postback. Button handlers run after this method and
    ''' rebind the grid themselves after their changes.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            InicializaForma()

            IniciaCamposGrid(TipoInicia.Agrega)
        End If
        If cmdAceptar.Value = "Aceptar" Then MaxDetalle()

        ' Rebinding on every request keeps the grid filled, using the sort saved in ViewState.
        refreshGrid()
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' The save is attempted only after the lot check passes. The message Validacion set is
        ' shown otherwise.
        If Validacion() Then
            Agrega()
        Else
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    Private Sub cmdNuevo_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.ServerClick
        ' resetCampos does not reapply the field rules, so they are run here in add mode to
        ' restore visibility, editability and defaults.
        resetCampos()
        IniciaCamposGrid(TipoInicia.Agrega)
    End Sub

    ''' <summary>
    ''' Switches to edit mode. The caption changes, the line number is locked because it is part of
    ''' the key, and the modify-mode field rules are applied before refreshCampos loads the row
    ''' values into the fields.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        cmdAceptar.Value = "Modificar"
        txtArmadoID.Text = Nothing
        Common_Class.NoEditable(txtDetalleSalida)
        IniciaCamposGrid(TipoInicia.Modifica)
        refreshCampos()
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The form is reset so that no line from the previous page stays selected, then the grid
        ' is rebound at the new page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        resetCampos()
        refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Fills the footer with a label in the third cell and the grid's Items.Count at footer binding
    ''' time in the fourth. Every other item type is left as bound.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer 'Acciones para el footer
                e.Item.Cells(2).Text = "Registros:"
                e.Item.Cells(3).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Switches DGDatos paging on or off to match the check box, then rebinds so the change shows
    ''' immediately.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
End Class
