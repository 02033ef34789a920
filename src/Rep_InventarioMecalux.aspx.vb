' Lists pallets (Conjunto rows) that could cover unfilled outbound demand per product, and lets
' the user move the selected ones to quality state "A". datos builds the pallet ID list from two
' queries, _creaCadenaConsulta wraps that list in the grid query, and RefreshGrid binds the
' result; the grid is only bound from the filter button, a sort or Recupera. On accept, each
' checked row is first checked by RevisaCalidad, then either a confirmation is shown or
' RecorreCalidad applies the change row by row inside one transaction threaded through Calidad.
' The internal-movement document IDs that are created build up in ArregloDocumentos and are
' exported through Interfaz once the transaction closes.
Imports System.Data.SqlClient
Imports System.Drawing.Graphics
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf


Partial Class Rep_InventarioMecalux
    Inherits System.Web.UI.Page

    Public _err As Boolean
    Public _errorStr As String
    Public _IDDocto As String
    ''' <summary>
    ''' Holds the document IDs created during one RecorreCalidad run, filled by Calidad; indexes 0
    ''' to 999 give room for 1000 IDs, and a 1001st would throw an index error.
    ''' </summary>
    Private ArregloDocumentos(999) As String
    ''' <summary>
    ''' Count of used slots in ArregloDocumentos; reset at the start of RecorreCalidad.
    ''' </summary>
    Private TotalDocumentos As Integer


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Runs before the postback check, so every request, postbacks included, is redirected away
        ' when the session has no role.
        ValidaPermisosListoCierre()

        If Not Page.IsPostBack Then
            ' Must run before InicializaForma, which reads the warehouse ID this sets.
            _usuarioBodega()
            InicializaForma()
        End If


    End Sub

    ''' <summary>
    ''' Only the first warehouse row for the user is used; when the lookup errs or returns no rows,
    ''' the warehouse boxes stay empty.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean ' buscando el id de bodega dependiendo del usuario igresado
        Dim _usuario As String = User.Identity.Name
        Dim _dtsDoctos As DataSet
        Dim _usuarioBodegaCompania As New UsuarioBodegaCompania_Class
        _usuarioBodegaCompania.IDUsuario = _usuario
        _dtsDoctos = _usuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not _usuarioBodegaCompania.Err Then
            If _dtsDoctos.Tables(0).Rows.Count > 0 Then
                txtIDBodega.Text = _dtsDoctos.Tables(0).Rows(0).Item("IDBodega")
                txtNombreBodega.Text = _dtsDoctos.Tables(0).Rows(0).Item("Nombre")
            End If
        End If
        If Not _dtsDoctos Is Nothing Then
            _dtsDoctos.Dispose()
            _dtsDoctos = Nothing
        End If
    End Function

    ''' <summary>
    ''' Builds the grid query from the pallet ID list returned by datos, which is already quoted and
    ''' comma-separated, such as 'A','B'.
    ''' </summary>
    Private Function _creaCadenaConsulta(ByVal _campoOrdena As String) As String
        Dim _cadena As String
        Dim obtenerDatos As String = datos()

        _cadena = " select IDConjunto, idproducto, idubicacion, Cantidad, idestadocalidad from Conjunto"
        _cadena += "  where IDConjunto in (" & obtenerDatos & ")"

        ' A sort field that isn't one of the five selected columns is dropped, so only those names
        ' reach ORDER BY and anything else falls back to ordering by IDConjunto.
        If _campoOrdena <> Nothing AndAlso Not _esCampoConsulta(_campoOrdena) Then
            _campoOrdena = Nothing
        End If

        If _campoOrdena <> Nothing Then
            _cadena += " ORDER BY " & _campoOrdena
            ' The direction toggles on lblSort alone, not per column: an empty label gives DESC
            ' and stores "DESC", a filled one gives ASC and clears it, so two sort clicks in a row
            ' alternate DESC, ASC whatever columns were clicked.
            If lblSort.Text = Nothing Then
                _cadena += " DESC"
                lblSort.Text = "DESC"
            Else
                lblSort.Text = _campoOrdena
                _cadena += " ASC"
                lblSort.Text = Nothing
            End If
        Else
            _cadena += " ORDER BY IDConjunto ASC"
        End If
        _creaCadenaConsulta = _cadena
    End Function

    ''' <summary>
    ''' Case-insensitive whitelist check against the column names in the SELECT.
    ''' </summary>
    Private Shared Function _esCampoConsulta(ByVal _campo As String) As Boolean
        Dim _campos() As String = {"IDConjunto", "idproducto", "idubicacion", "Cantidad", "idestadocalidad"}
        For Each _nombre As String In _campos
            If String.Equals(_nombre, _campo, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub InicializaForma()

        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        If txtIDBodega.Text <> Nothing Then

            ' Replaces the name loaded by _usuarioBodega with the one Bodega_Class returns for the
            ' same ID.
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

        End If
    End Sub

    Private Sub AsignaPropiedades(ByVal _DocumentoSalida As DocumentoSalida_Class)
        _DocumentoSalida.IDBodega = txtIDBodega.Text
        _DocumentoSalida.IDCompania = txtIDCompania.Text
    End Sub

    Private Sub ValidaPermisosListoCierre()
        If Session("Rol") = Nothing Then
            ' Response.Redirect with a single argument ends the response, so the Exit Sub normally
            ' isn't reached.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        RefreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after all data items, so Items.Count here is the number of
                ' rows shown.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub RefreshGrid(Optional ByVal _campoOrdena As String = Nothing)
        Dim _dbnew As New DBNew_Class
        Dim _dts As DataSet

        ' Any sort field passes through the whitelist in _creaCadenaConsulta before it reaches the
        ' query.
        _dts = _dbnew.ObtienConsulta(_creaCadenaConsulta(_campoOrdena))
        DGDatos.DataSource = _dts
        DGDatos.DataBind()

        _dts = Nothing
    End Sub

    Private Sub cmdAplicaFiltro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.Click
        RefreshGrid()
    End Sub

    Protected Sub btnAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAceptar.Click

        ' Validation pass only: nothing is changed here; RecorreCalidad does the work.
        Dim TotalEliminacion As Long = DGDatos.Items.Count()
        Dim Renglon As Long
        Dim iDDocumento As String
        Dim Cantidad As Double
        Dim BanderaConjuntos As Boolean = False
        Dim BanderaCalidad As Boolean = False
        Dim BanderaAviso As Boolean = False

        For Renglon = 0 To TotalEliminacion - 1

            ' The selection checkbox sits in the last grid column, read as the second control of
            ' that cell; cell 0 holds IDConjunto and cell 3 holds Cantidad, matching the query's
            ' column order.
            If CType(CType(DGDatos.Items(Renglon).Cells((DGDatos.Columns.Count) - 1), TableCell).Controls(1), CheckBox).Checked Then
                BanderaConjuntos = True
                iDDocumento = DGDatos.Items(Renglon).Cells(0).Text
                Cantidad = CDbl(DGDatos.Items(Renglon).Cells(3).Text)


                BanderaCalidad = RevisaCalidad(iDDocumento, Cantidad, BanderaAviso)
                ' Stops at the first failed check or the first warning, so later rows aren't
                ' checked; RevisaCalidad resets BanderaAviso on every call, and the exit keeps the
                ' warning value.
                If Not BanderaCalidad OrElse BanderaAviso Then
                    Exit For
                End If
            End If


        Next Renglon

        ' When nothing is checked a message is shown; when a check failed, the error was already
        ' shown by RevisaCalidad and nothing else happens.
        If BanderaConjuntos Then
            If BanderaCalidad Then
                If BanderaAviso Then
                    ConfirmarCalidad()
                Else
                    RecorreCalidad()
                End If
            End If
        Else
            Common_Class.DisplayMsg(Me, "Control de Calidad", "Seleccionar al menos un pallet", False)

        End If

    End Sub

    ''' <summary>
    ''' Returns False only when ControlCalidad_Class reports an error, and shows that error;
    ''' otherwise it returns True and hands back the warning flag from RevisaControlCalidadConjunto
    ''' through BanderaAviso.
    ''' </summary>
    Private Function RevisaCalidad(ByVal _IDConjunto As String, ByVal _Cantidad As Double, ByRef BanderaAviso As Boolean) As Boolean
        Dim _ControlCalidad As New ControlCalidad_Class
        Dim Aviso As Boolean

        BanderaAviso = False
        Aviso = _ControlCalidad.RevisaControlCalidadConjunto(_IDConjunto, _Cantidad)

        If Not _ControlCalidad.Err Then
            BanderaAviso = Aviso
            Return True
        Else
            Common_Class.DisplayError(Me, _ControlCalidad.ErrorStr, False)
            Return False
        End If

    End Function

    Private Sub ConfirmarCalidad()
        Dim _title As String
        Dim _btnAceptar_txt As String
        Dim _btnCancelar_txt As String
        Dim _message As String

        _title = "Confirmar Calidad"
        _btnAceptar_txt = "Aceptar"
        _btnCancelar_txt = "Cancelar"
        _message = "¿Desea aplicar control de calidad al(los) pallet(s) aun cuando la cantidad(es) de este(os) producto(s) ya esta asignada?"

        Common_Class.confirmWindow(Me, _title, _btnAceptar_txt, _btnCancelar_txt, _message)
    End Sub

    ''' <summary>
    ''' The first call opens the transaction ("SI","NO") and each later call runs inside it
    ''' ("NO","NO") through the shared TransaccionDB, passed ByRef; a final call with ("NO","SI")
    ''' closes it. On the first failure the loop stops and no closing call is made.
    ''' </summary>
    Private Sub RecorreCalidad()
        Dim TotalEliminacion As Long = DGDatos.Items.Count()
        Dim Renglon As Long
        Dim iDDocumento As String
        Dim Cantidad As Double
        Dim CadenaEtiqueta, Extension As String
        Dim InicioTransaccion As String = "SI"
        Dim FinTransaccion As String = "NO"
        Dim TransaccionDB As Object
        Dim Bandera As Boolean = False
        Dim MensajeDocumentos As String
        Dim i As Integer

        TotalDocumentos = 0

        For Renglon = 0 To TotalEliminacion - 1

            If CType(CType(DGDatos.Items(Renglon).Cells((DGDatos.Columns.Count) - 1), TableCell).Controls(1), CheckBox).Checked Then
                iDDocumento = DGDatos.Items(Renglon).Cells(0).Text
                Cantidad = CDbl(DGDatos.Items(Renglon).Cells(3).Text)

                Bandera = Calidad(iDDocumento, Cantidad, CadenaEtiqueta, Extension, InicioTransaccion, FinTransaccion, TransaccionDB)
                If Bandera Then
                    InicioTransaccion = "NO"
                    FinTransaccion = "NO"
                Else
                    Bandera = False
                    Exit For
                End If

            End If

        Next Renglon

        If Bandera Then
            InicioTransaccion = "NO"
            FinTransaccion = "SI"
            ' The closing call reuses the last checked row's ID and quantity, since Calidad needs
            ' a row to pass along with the end-of-transaction flag.
            Bandera = Calidad(iDDocumento, Cantidad, CadenaEtiqueta, Extension, InicioTransaccion, FinTransaccion, TransaccionDB)
            If Bandera Then
                ' Clears the note and rebinds the grid, so pallets whose state changed drop out of
                ' the list built by datos.
                Recupera()
                For i = 0 To TotalDocumentos - 1
                    ' Each created document is exported after the transaction ends, and the IDs
                    ' are joined with commas for the success message.
                    Interfaz(ArregloDocumentos(i))
                    If MensajeDocumentos = Nothing Then
                        MensajeDocumentos = ArregloDocumentos(i)
                    Else
                        MensajeDocumentos = MensajeDocumentos & "," & ArregloDocumentos(i)
                    End If
                Next i
                Common_Class.DisplayMsg(Me, "Traspaso Interno", "Traspaso Interno Estado de Calidad completado con éxito con el (los) documento(s): " & MensajeDocumentos, False)

            End If
        End If

    End Sub


    Private Function Calidad(ByVal _IDConjunto As String, ByVal _Cantidad As Double, ByRef _CadenaEtiqueta As String, ByRef _Extension As String, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim _ControlCalidad As New ControlCalidad_Class
        Dim Usuario As String = User.Identity.Name
        Dim IDTipoMovimiento As Integer = 1
        Dim IDEstadoCalidadDestino As String = "A"
        Dim IDRolUsuario As Integer = Session("Rol")
        ' When the trimmed note isn't empty, this value is replaced below by the first 200
        ' characters of the trimmed text as typed, so the BuscaEliminaCadena result is kept only
        ' for an empty note.
        Dim Observacion As String = BuscaEliminaCadena("'", txtObservacion.Text.Trim())
        Dim IDTipotransacion As Integer = 1

        If txtObservacion.Text.Trim() <> Nothing Then
            Observacion = Mid(txtObservacion.Text.Trim(), 1, 200)
        End If
        _ControlCalidad.ControlCalidadConjunto(_IDConjunto, Usuario, IDTipoMovimiento, IDEstadoCalidadDestino, _Cantidad, IDRolUsuario, Observacion, IDTipotransacion, _CadenaEtiqueta, _Extension, _InicioTransaccion, _FinTransaccion, _TransaccionDB)


        ' The document ID is recorded before Err is checked, so an ID returned with an error is
        ' still kept in the array.
        If _ControlCalidad.IDDocumentoMovimientoInterno <> Nothing Then
            ArregloDocumentos(TotalDocumentos) = _ControlCalidad.IDDocumentoMovimientoInterno
            TotalDocumentos += 1
        End If

        If _ControlCalidad.Err Then
            Common_Class.DisplayError(Me, _ControlCalidad.ErrorStr, False)
            _ControlCalidad = Nothing
            Return False
        Else
            _ControlCalidad = Nothing
            Return True
        End If


    End Function

    Private Sub Recupera()
        txtObservacion.Text = Nothing
        RefreshGrid()

    End Sub

    Private Sub Interfaz(ByVal _IDDocumentoMovimientoInterno As String)
        Dim Intercambio As New Interfaz_Class

        Intercambio.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)

    End Sub

    Private Function _SeleccionaProducto() As DataSet
        ' TipoDB returns a late-bound object whose SeleccionaDB and Err/ErrorStr members are used
        ' below.
        Dim _strConnSQL = TipoDB("strConnSQL")
        Dim _ssql As String
        Dim _db As Object
        Dim _dts As DataSet

        ' Per product with unfilled DetalleSalida lines, Reabasto is demand minus available stock
        ' in state 'A' at this warehouse: demand 120 and stock 50 give (50-120)*(-1)=70. Rows with
        ' Reabasto below 0 are left out, and the largest shortfalls come first.
        _ssql = "   select Producto,Cantidad,Existencia,Reabasto from ("
        _ssql += " select D.idproducto as Producto, SUM(D.cantidadimportada) AS Cantidad,"
        ' CLng throws on an empty or non-numeric warehouse ID; datos catches that and returns an
        ' empty list.
        _ssql += " (SELECT sum(IT.Cantidad) FROM InvTotalLormetix IT WHERE IT.IDBodega=" & CLng(txtIDBodega.Text) & " and  IT.IDEstadoCalidad='A' and IT.IDProducto=D.IDProducto) Existencia,"
        _ssql += " (isnull((SELECT sum(IT.Cantidad) FROM InvTotalLormetix IT WHERE IT.IDBodega=" & CLng(txtIDBodega.Text) & " and  IT.IDEstadoCalidad ='A' and IT.IDProducto=D.IDProducto),0)-SUM(D.cantidadimportada))*(-1) Reabasto"
        _ssql += " from DetalleSalida D where D.IDEstadoSurtido is null "
        _ssql += " group by IDProducto) Almacen where 1=1 and Reabasto>=0"
        _ssql += " order by Reabasto desc"

        _db = _strConnSQL
        _dts = _db.SeleccionaDB(_ssql, "Almacen")
        ' Errors are copied to the page fields, but datos does not read them.
        _err = _db.Err
        _errorStr = _db.ErrorStr
        _db = Nothing

        Return _dts
    End Function

    Private Function _SeleccionaProducto2(ByVal producto As String) As DataSet
        Dim _strConnSQL = TipoDB("strConnSQL")
        Dim _ssql As String
        Dim _db As Object
        Dim _dts As DataSet

        _ssql = ""
        ' Candidate pallets of one product in quality state 'ME' with a transaction of type 1; the
        ' inner join on armado keeps only products that have armado rows, and there is no ORDER
        ' BY, so pallets are taken in whatever order the database returns them.
        _ssql += "select tc.FechaHora,c.IDConjunto,c.cantidad from conjunto c "
        _ssql += "inner join TransConjunto tc on c.idconjunto = tc.idconjunto "
        _ssql += "inner join producto p on c.idproducto = p.idproducto "
        _ssql += "inner join armado a on p.idproducto = a.idproducto "
        _ssql += "where c.idproducto = '" & Replace(producto, "'", "''") & "' and c.IDEstadoCalidad = 'ME' and tc.IDTipoTransaccion = 1"

        _db = _strConnSQL
        _dts = _db.SeleccionaDB(_ssql, "Productos")
        _err = _db.Err
        _errorStr = _db.ErrorStr
        _db = Nothing

        Return _dts
    End Function

    ''' <summary>
    ''' Walks each short product's 'ME' pallets, adding quantities until they cover Reabasto, and
    ''' returns their IDs as a quoted list for an IN clause.
    ''' </summary>
    Public Function datos() As String
        Try
            Dim _dtsReabasto As DataSet = Nothing
            Dim _dtsExistencia As DataSet = Nothing
            Dim TotalExist As Long = 0
            Dim TotalReab As Long = 0
            Dim Idconjunto As String = Nothing
            Dim CantPallets As Integer = 0
            Dim bandera As Boolean = False
            Dim cadenaDatos As String = "'"

            _dtsReabasto = _SeleccionaProducto()

            If _dtsReabasto.Tables(0).Rows.Count > 0 Then

                For Each _renglon As DataRow In _dtsReabasto.Tables(0).Rows

                    TotalReab = _renglon("reabasto").ToString

                    _dtsExistencia = _SeleccionaProducto2(_renglon("Producto").ToString)
                    bandera = False
                    TotalExist = 0

                    If _dtsExistencia.Tables(0).Rows.Count > 0 Then

                        For Each _renObtenido As DataRow In _dtsExistencia.Tables(0).Rows

                            Dim TotalRenglones As Integer = _dtsExistencia.Tables(0).Rows.Count
                            ' Example with Reabasto 100 and pallets of 60 and 50: after the first,
                            ' 100<=60 fails and ID1 is added once per pallet row (twice); after
                            ' the second, 110 covers it, ID2 is added and both loops exit.
                            TotalExist += CDbl(_renObtenido("cantidad").ToString)

                            For CantPallets = 0 To TotalRenglones - 1

                                ' With Reabasto 0, the first pallet always covers it, as long as
                                ' its quantity isn't negative.
                                If TotalReab <= TotalExist Then

                                    Idconjunto = _renObtenido("IDConjunto").ToString
                                    cadenaDatos += Replace(Idconjunto, "'", "''") + "','"

                                    bandera = True
                                    Exit For
                                Else
                                    Idconjunto = _renObtenido("IDConjunto").ToString
                                    cadenaDatos += Replace(Idconjunto, "'", "''") + "','"
                                    bandera = False
                                End If

                            Next

                            If bandera = True Then
                                Exit For
                            End If

                        Next

                        _dtsExistencia = Nothing

                    End If

                Next

            End If

            ' Each ID adds "ID','", so dropping the last two characters closes the list, for
            ' example "'A','B','" becomes "'A','B'"; with no IDs only the opening quote remains,
            ' and adding one more gives '' so the IN clause stays valid.
            If cadenaDatos.Length > 3 Then
                Dim longdatos = cadenaDatos.Remove(cadenaDatos.Length - 2)
                cadenaDatos = longdatos
                Return cadenaDatos
            Else
                cadenaDatos = cadenaDatos & "'"
                Return cadenaDatos
            End If
        Catch ex As Exception
            ' Any failure, including a bad warehouse ID, shows the message and returns an empty
            ' list, so the grid query finds no pallets.
            Common_Class.DisplayError(Me, ex.Message, False)
            Return "''"
        End Try
    End Function

End Class
