' Exposes the public entry points of the picking-record entity, most of which forward to private
' implementations, plus counts, totals and a status lookup for a master label. Counts go through
' _CuentaPorCondicion, which asks _CreaCuentaCondicion for the SQL matching an OpcionCuenta and
' reads the nRegistros column of the first row. _ConsultaEtiqueta runs six of those counts after
' _ObtieneDatosGrales loads the label's company, warehouse and dock, and turns them into a
' readable state name. Queries run on Comando when _EsTransaccion is set. Several methods take
' their filters from instance properties, so they overwrite EtiquetaMaestra before querying, and
' failures are reported through _Err and _ErrorStr.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Web

Partial Public Class RegistroSurtido_Class
    Inherits EntidadGenerica_Class

#Region "Declaracion de propiedades"
#End Region

#Region "Metodos de la clase"
#Region "Metodos generados"
    ''' <summary>
    ''' _Intento is set back to 1 on each public call before _Agrega runs.
    ''' </summary>
    Public Sub Agrega()
        _Intento = 1
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Elimina(ByVal OpcionElimina As TipoElimina)
        _Elimina(OpcionElimina)
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Sub Modifica(ByVal OpcionModifica As TipoModificacion)
        _Modifica(OpcionModifica)
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Function SeleccionaDetalleEtiquetaEmpaque() As DataSet
        Return _SeleccionaDetalleEtiquetaEmpaque()
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Function SeleccionaBuscaEmpacados() As DataSet
        Return _SeleccionaBuscaEmpacados()
    End Function

    Public Function SeleccionaMultipleEmpaque(ByVal EtiquetasMaestras As String, ByVal TipoAgrupacion As String, ByVal IDDestino As String) As DataSet
        Return _SeleccionaMultipleEmpaque(EtiquetasMaestras, TipoAgrupacion, IDDestino)
    End Function

    Public Function SeleccionaMultipleEmpaqueConjuntos(ByVal EtiquetasMaestras As String, ByVal IDDestino As String) As DataSet
        Return _SeleccionaMultipleEmpaqueConjuntos(EtiquetasMaestras, IDDestino)
    End Function

    Public Function BuscaProductosEmpaque(ByVal EtiquetasMaestras As String, ByVal TipoAgrupacion As String, ByVal IDDestino As String, ByVal IDProducto As String) As String
        Return _BuscaProductosEmpaque(EtiquetasMaestras, TipoAgrupacion, IDDestino, IDProducto)
    End Function

    Public Function SeleccionaBuscaPorProducto() As DataSet
        Return _SeleccionaBuscaPorProducto()
    End Function

    Public Function SeleccionaBuscaPorDoctoSalida() As DataSet
        Return _SeleccionaBuscaPorDoctoSalida()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' The search combo is built from the "Nombre" field on every call.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("Nombre", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Function ExistenRegistros(ByVal OpcionConsulta As TipoConsulta) As Integer
        Return _ExistenRegistros(OpcionConsulta)
    End Function
#End Region

#Region "Metodos definidos por el usuario"
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

   ''' <summary>
   ''' Maps each OpcionCuenta member to the builder of its count query; every member of the
   ''' enumeration has a case, and a value outside it falls through and returns Nothing.
   ''' </summary>
   Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
      Select Case OpcionCuenta
         Case OpcionCuenta.CuentaTarMtrasEsperaDeCarga
            Return _CreaCadenaCuentaTarMtrasEsperaDeCarga()
         Case OpcionCuenta.CuentaTarMtrasCargadas
            Return _CreaCadenaCuentaTarMtrasCargadas()
         Case OpcionCuenta.CuentaAndenesEsperaDeCarga
            Return _CreaCadenaCuentaAndenesEsperaDeCarga()
         Case OpcionCuenta.CuentaEnAndenEsperaDeCarga
            Return _CreaCadenaCuentaEnAndenEsperaDeCarga()
         Case OpcionCuenta.CuentaAndenesCargadas
            Return _CreaCadenaCuentaAndenesCargadas()
         Case OpcionCuenta.MaxPaquetesActual
            Return _CreaCadenaCuentaMaxPaqueteActual()
         Case OpcionCuenta.CuentaEnTransito
            Return _CreaCadenaCuentaEnTransito()
         Case OpcionCuenta.CuentaEnEmpaque
            Return _CreaCadenaCantidadEnEmpaque()
         ' Pending-packing uses the same builder as in-packing, so both options return the same
         ' count.
         Case OpcionCuenta.CuentaPendientesEmpaque
            Return _CreaCadenaCantidadEnEmpaque()
         Case OpcionCuenta.CuentaListaCarga
            Return _CreaCadenaCuentaListaCarga()
         Case OpcionCuenta.CuentaCargando
             Return _CreaCadenaCuentaCargando()
         Case OpcionCuenta.CuentaCargada
             Return _CreaCadenaCuentaCargada()
         Case OpcionCuenta.CuentaEnStagin
             Return _CreaCadenaCuentaEnStagin()
         Case OpcionCuenta.CuentaPorDocumentosSalTipoSalida
             Return _CreaCadenaCuentaPorDocumentosSalTipoSalida()
         Case OpcionCuenta.CuentaPorEmbarqueDetEmbarque
             Return _CreaCadenaCuentaPorEmbarqueDetEmbarque()
         Case OpcionCuenta.CuentaListoCierre
             Return _CreaCadenaCuentaListoCierre()
      End Select
   End Function

    ''' <summary>
    ''' Counts records matching one condition: builds the SQL, runs it on the transaction command
    ''' when _EsTransaccion is set, and returns nRegistros from the first row, or 0 when there is no
    ''' row, the value is null or the query fails.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim cResultado As Integer = 0
        Dim sCadena As String
        Dim ds As DataSet
        Dim dt As DataTable
        Dim objDatos

        objDatos = TipoDB("strConnSQL")

        CadenaOuter()

        sCadena = _CreaCuentaCondicion(OpcionCuenta)

        If _EsTransaccion Then
            ds = objDatos.SeleccionaDB(sCadena, "RegistroSurtido", Comando)
        Else
            ds = objDatos.SeleccionaDB(sCadena, "RegistroSurtido")
        End If

        ' _Err and _ErrorStr are written here only on failure; a successful count leaves them as
        ' they were.
        If Not objDatos.err Then

            dt = ds.Tables(0)

            If dt.Rows.Count > 0 Then
                ' IIf evaluates both branches and yields Nothing for a null column, which becomes
                ' 0 in the Integer; because cResultado is Integer, a fractional nRegistros is
                ' rounded before the Double return, e.g. 7.6 gives 8.
                cResultado = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0).Item("nRegistros"))
            End If
        Else
            'error
            _Err = objDatos.Err
            _ErrorStr = objDatos.ErrorStr
        End If

        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        ' dt is assigned only on success, so after a failed query it is still Nothing and skipped.
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

        Return cResultado
    End Function

    Public Function TotalCantidadEtiquetaProducto() As Double
        Return _TotalCantidadEtiquetaProducto()
    End Function

    ''' <summary>
    ''' Follows the same flow as _CuentaPorCondicion for the quantity still to load for a label and
    ''' product, but holds the result in a Double, so fractions survive, e.g. 7.6 stays 7.6; no
    ''' CadenaOuter call precedes this query.
    ''' </summary>
    Private Function _TotalCantidadEtiquetaProducto() As Double
        Dim cResultado As Double = 0
        Dim sCadena As String
        Dim ds As DataSet
        Dim dt As DataTable
        Dim objDatos

        objDatos = TipoDB("strConnSQL")

        sCadena = _CreaCadenaCuentaCantidadTotalPorCargarEtiquetaProducto()

        If _EsTransaccion Then
            ds = objDatos.SeleccionaDB(sCadena, "RegistroSurtido", Comando)
        Else
            ds = objDatos.SeleccionaDB(sCadena, "RegistroSurtido")
        End If

        If Not objDatos.err Then

            dt = ds.Tables(0)

            If dt.Rows.Count > 0 Then
                cResultado = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0).Item("nRegistros"))
            End If
        Else
            'error
            _Err = objDatos.Err
            _ErrorStr = objDatos.ErrorStr
        End If

        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

        Return cResultado
    End Function

    Public Sub AgregaHistRegistroSurtido()
        _AgregaHistRegistroSurtido()
    End Sub

    Public Sub TotalPesoVolumenEtiqueta(ByVal EtiquetaMaestra As String, ByRef dVolumen As Double, ByRef dPeso As Double)
        _TotalPesoVolumenEtiqueta(EtiquetaMaestra, dVolumen, dPeso)
    End Sub

    ''' <summary>
    ''' Runs the total weight and volume query for one master label and writes the first row's
    ''' Volumen and Peso to the ByRef arguments, with null columns becoming 0.
    ''' </summary>
    Public Sub _TotalPesoVolumenEtiqueta(ByVal sEtiquetaMaestra As String, ByRef dVolumen As Double, ByRef dPeso As Double)
        Dim objDatos

        objDatos = TipoDB("strConnSQL")

        ' The string builder takes no argument, so the label is stored on the instance first, and
        ' it stays there after the call.
        EtiquetaMaestra = sEtiquetaMaestra

        Dim sCadena = _CreaCadenaTotalPesoVolumenEtiqueta()
        Dim ds As DataSet
        Dim dt As DataTable

        If _EsTransaccion Then
            ds = objDatos.SeleccionaDB(sCadena, "RegistroSurtido", Comando)
        Else
            ds = objDatos.SeleccionaDB(sCadena, "RegistroSurtido")
        End If

        If Not objDatos.err Then

            dt = ds.Tables(0)

            ' With no row returned or a failed query, dVolumen and dPeso keep whatever values the
            ' caller passed in.
            If dt.Rows.Count > 0 Then
                dVolumen = IIf(dt.Rows(0).IsNull("Volumen"), Nothing, dt.Rows(0).Item("Volumen"))
                dPeso = IIf(dt.Rows(0).IsNull("Peso"), Nothing, dt.Rows(0).Item("Peso"))
            End If
        Else
            'error
            _Err = objDatos.Err
            _ErrorStr = objDatos.ErrorStr
        End If

        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

    End Sub

    Public Sub Copia(ByVal _RegistroSurtidoOriginal As RegistroSurtido_Class)
        _Copia(_RegistroSurtidoOriginal)
    End Sub

    ''' <summary>
    ''' Copies the record's fields one by one from another instance; NumeroSubPaquete and the name
    ''' fields loaded by _ObtieneDatosGrales are not part of the copy.
    ''' </summary>
    Private Sub _Copia(ByVal _RegistroSurtidoOriginal As RegistroSurtido_Class)
        IDDocumentoSalida = _RegistroSurtidoOriginal.IDDocumentoSalida
        IDDetalleSalida = _RegistroSurtidoOriginal.IDDetalleSalida
        IDSubDetalleSalida = _RegistroSurtidoOriginal.IDSubDetalleSalida
        FechaHoraSurtido = _RegistroSurtidoOriginal.FechaHoraSurtido
        IDCompania = _RegistroSurtidoOriginal.IDCompania
        IDProducto = _RegistroSurtidoOriginal.IDProducto
        IDBodega = _RegistroSurtidoOriginal.IDBodega
        IDUbicacionActual = _RegistroSurtidoOriginal.IDUbicacionActual
        IDUsuario = _RegistroSurtidoOriginal.IDUsuario
        IDEquipo = _RegistroSurtidoOriginal.IDEquipo
        IDEmbarque = _RegistroSurtidoOriginal.IDEmbarque
        IDDetalleEmbarque = _RegistroSurtidoOriginal.IDDetalleEmbarque
        CantidadSurtida = _RegistroSurtidoOriginal.CantidadSurtida
        IDEstadoRegistroSurtido = _RegistroSurtidoOriginal.IDEstadoRegistroSurtido
        EtiquetaMaestra = _RegistroSurtidoOriginal.EtiquetaMaestra
        EtiquetaEmpaque = _RegistroSurtidoOriginal.EtiquetaEmpaque
        Peso = _RegistroSurtidoOriginal.Peso
        Volumen = _RegistroSurtidoOriginal.Volumen
        IDEstadoCalidad = _RegistroSurtidoOriginal.IDEstadoCalidad
        IDTipoContenedor = _RegistroSurtidoOriginal.IDTipoContenedor
        IDTipoLote = _RegistroSurtidoOriginal.IDTipoLote
        Lote = _RegistroSurtidoOriginal.Lote
        UnidadXCaja = _RegistroSurtidoOriginal.UnidadXCaja
        CajaXConjunto = _RegistroSurtidoOriginal.CajaXConjunto
        AsignaExistencias = _RegistroSurtidoOriginal.AsignaExistencias
        SurtidoInterno = _RegistroSurtidoOriginal.SurtidoInterno
        IDUbicacionDestino = _RegistroSurtidoOriginal.IDUbicacionDestino
        IDAnden = _RegistroSurtidoOriginal.IDAnden
        CantidadCargada = _RegistroSurtidoOriginal.CantidadCargada
        CantidadFaltante = _RegistroSurtidoOriginal.CantidadFaltante
        IDConjunto = _RegistroSurtidoOriginal.IDConjunto
        NumeroPaquete = _RegistroSurtidoOriginal.NumeroPaquete
    End Sub

    ''' <summary>
    ''' Loads company, warehouse, dock and their names for a master label through the
    ''' DatosGralesEtiqueta query, using only the first row. An empty result is turned into an error
    ''' whose message names the label, which stops _ConsultaEtiqueta before it counts anything.
    ''' </summary>
    Private Sub _ObtieneDatosGrales(ByVal EtiquetaMaestra As String)
        Dim ds As DataSet
        Dim dt As DataTable
        ' _Selecciona takes only the option, so the label is placed on the instance first.
        Me.EtiquetaMaestra = EtiquetaMaestra

        ds = _Selecciona(TipoConsulta.DatosGralesEtiqueta)

        If Not _Err Then
            dt = ds.Tables(0)

            If dt.Rows.Count > 0 Then
                IDCompania = IIf(dt.Rows(0).IsNull("IDCompania"), Nothing, dt.Rows(0).Item("IDCompania"))
                IDBodega = IIf(dt.Rows(0).IsNull("IDBodega"), Nothing, dt.Rows(0).Item("IDBodega"))
                IDAnden = IIf(dt.Rows(0).IsNull("IDAnden"), Nothing, dt.Rows(0).Item("IDAnden"))
                _NombreBodega = IIf(dt.Rows(0).IsNull("NombreBodega"), Nothing, dt.Rows(0).Item("NombreBodega"))
                _NombreCompania = IIf(dt.Rows(0).IsNull("NombreCompania"), Nothing, dt.Rows(0).Item("NombreCompania"))
                _NombreAnden = IIf(dt.Rows(0).IsNull("NombreAnden"), Nothing, dt.Rows(0).Item("NombreAnden"))
            Else
                _Err = True
                _ErrorStr = "No hay información de surtido para la etiqueta maestra " & Me.EtiquetaMaestra
            End If
        End If

        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    Public Sub ConsultaEtiqueta(ByVal EtiquetaMaestra As String)
        _ConsultaEtiqueta(EtiquetaMaestra)
    End Sub

    ''' <summary>
    ''' Derives a readable state for a master label: after loading its general data it computes six
    ''' counts, then tests them in a fixed priority (transit, packing, ready to load, loading,
    ''' loaded, staging) and stops at the first match.
    ''' </summary>
    Private Sub _ConsultaEtiqueta(ByVal EtiquetaMaestra As String)
        Dim CantidadTransito As Double
        Dim CantidadEmpaque As Double
        Dim CantidadListaCarga As Double
        Dim CantidadCargando As Double
        Dim CantidadCargada As Double
        Dim cantidadStagin As Double

        _ObtieneDatosGrales(EtiquetaMaestra)

        ' All six counts are computed before any test, so every query runs even when the first one
        ' already decides the state.
        If Not Err Then
            CantidadTransito = _CuentaPorCondicion(OpcionCuenta.CuentaEnTransito)
            CantidadEmpaque = _CuentaPorCondicion(OpcionCuenta.CuentaEnEmpaque)
            CantidadListaCarga = _CuentaPorCondicion(OpcionCuenta.CuentaListaCarga)
            CantidadCargando = _CuentaPorCondicion(OpcionCuenta.CuentaCargando)
            CantidadCargada = _CuentaPorCondicion(OpcionCuenta.CuentaCargada)
            cantidadStagin = _CuentaPorCondicion(OpcionCuenta.CuentaEnStagin)
            If CantidadTransito <> 0 Then
                _NombreEstadoRegistroSurtido = "Proceso de surtido"
                Return
            End If

            If CantidadEmpaque <> 0 Then
                _NombreEstadoRegistroSurtido = "Proceso de empaque"
                Return
            End If

            ' Ready to load needs nothing loading or loaded, e.g. 5 ready, 0 loading and 0 loaded
            ' gives "Por cargarse"; with 5 ready and 3 loaded, neither this test nor the next two
            ' match, and only staging can still set a name.
            If CantidadListaCarga <> 0 And CantidadCargando = 0 And CantidadCargada = 0 Then
                _NombreEstadoRegistroSurtido = "Por cargarse"
                Return
            End If

            If CantidadCargando <> 0 Then
                _NombreEstadoRegistroSurtido = "En proceso de carga"
                Return
            End If

            If CantidadListaCarga = 0 And CantidadCargando = 0 And CantidadCargada <> 0 Then
                _NombreEstadoRegistroSurtido = "Cargada en unidad de transporte"
                Return
            End If

            ' When no test matches, _NombreEstadoRegistroSurtido keeps its previous value.
            If cantidadStagin <> 0 Then
                _NombreEstadoRegistroSurtido = "En area de staging"
            End If
        End If

    End Sub

    Public Function ObtieneDatosCamionRemision(ByVal EtiquetaMaestra As String) As DataSet
        Return _ObtieneDatosCamionRemision(EtiquetaMaestra)
    End Function

    ''' <summary>
    ''' Returns the DatosCamionRemision data set for a label, or Nothing when _Err is set; the data
    ''' set is not disposed here, so the caller owns it.
    ''' </summary>
    Private Function _ObtieneDatosCamionRemision(ByVal EtiquetaMaestra As String) As DataSet
        Dim ds As DataSet

        Me.EtiquetaMaestra = EtiquetaMaestra

        ds = _Selecciona(TipoConsulta.DatosCamionRemision)

        If Not _Err Then
            Return ds
        Else
            Return Nothing
        End If
    End Function

    Public Sub CargaComboDoctoSalida(ByRef ComboBox As UI.WebControls.DropDownList)
        _CargaComboDoctoSalida(ComboBox)
    End Sub

    Public Sub CargaComboDoctoSalidaEmpaque(ByRef ComboBox As UI.WebControls.DropDownList)
        _CargaComboDoctoSalidaEmpaque(ComboBox)
    End Sub

    Public Function RegresaEmpaque() As Boolean
        Return _RegresaEmpaque()
    End Function

    ''' <summary>
    ''' Puts every row of one IDConjunto within one IDDocumentoSalida back to state 2, clearing
    ''' IDUsuario and EtiquetaEmpaque and setting EtiquetaMaestra to the instance's value. The
    ''' result is True whenever EjecutaQuery returns without throwing; an exception gives False and
    ''' fills _Err and _ErrorStr.
    ''' </summary>
    Private Function _RegresaEmpaque() As Boolean
        Dim cUpdate As String
        Dim odb As New DBNew_Class
        Dim blnResultado As Boolean = False

        Try
            cUpdate = "UPDATE RegistroSurtido SET"
            cUpdate += " IDUsuario = NULL,IDEstadoRegistroSurtido = 2,EtiquetaEmpaque = NULL,"
            ' All three text values have their single quotes doubled so each stays one SQL
            ' literal.
            cUpdate += " EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'"
            cUpdate += " WHERE IDConjunto = '" & Replace(IDConjunto, "'", "''") & "' and IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"

            odb.EjecutaQuery(cUpdate)
            blnResultado = True
            odb = Nothing
        Catch ex As Exception
            blnResultado = False
            _Err = True
            _ErrorStr = ex.Message
        End Try

        Return blnResultado


    End Function

    ''' <summary>
    ''' Works like _CargaComboDoctoSalida, but takes rows in state 2 or 3 and matches the label list
    ''' against either EtiquetaMaestra or EtiquetaEmpaque.
    ''' </summary>
    Private Sub _CargaComboDoctoSalidaEmpaque(ByRef ComboBox As UI.WebControls.DropDownList)
        Dim objDatos = TipoDB("strConnSQL")
        Dim cSelect As String
        Dim dstDocSal As DataSet
        Dim dttDocSal As DataTable
        Dim drwDocSal As DataRow

        cSelect = "SELECT DISTINCT IDDocumentoSalida"
        cSelect += " FROM RegistroSurtido(NOLOCK)"
        cSelect += " WHERE IDEstadoRegistroSurtido in (2,3)"
        cSelect += " AND IDBodega = " & IDBodega.ToString
        cSelect += " AND IDCompania = " & IDCompania.ToString
        ' The parentheses keep the OR inside the label test; without them, since AND binds
        ' tighter, a row matching EtiquetaEmpaque would be taken from any warehouse, company or
        ' state.
        cSelect += " AND (EtiquetaMaestra IN (" & ListaEtiquetaMaestra & ")"
        cSelect += " OR EtiquetaEmpaque in (" & ListaEtiquetaMaestra & "))"

        dstDocSal = objDatos.SeleccionaDB(cSelect, "RegistroSurtido")

        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        ' As in the other loader, the combo is cleared only when the query succeeds, so a failure
        ' leaves its old items in place.
        If Not _Err Then
            dttDocSal = dstDocSal.Tables(0)
            ComboBox.Items.Clear()
            If dttDocSal.Rows.Count > 0 Then
                For Each drwDocSal In dttDocSal.Rows
                    ComboBox.Items.Add(drwDocSal("IDDocumentoSalida"))
                    ComboBox.Items.Item(ComboBox.Items.Count - 1).Value = drwDocSal("IDDocumentoSalida")
                Next
            End If
        End If

        If dstDocSal IsNot Nothing Then
            dstDocSal.Dispose()
            dstDocSal = Nothing
        End If

        If dttDocSal IsNot Nothing Then
            dttDocSal.Dispose()
            dttDocSal = Nothing
        End If
    End Sub


#End Region
#End Region

End Class
