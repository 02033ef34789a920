' Builds count queries over the DetalleEmbarque table and exposes the class's public entry points
' as thin wrappers over private implementations. Each private _Cuenta function reads the
' instance's current property values (IDEmbarque, IDDetalleEmbarque, IDBodega, IDCompania, the
' state IDs and IDAnden) and concatenates them into a SELECT Count(*) AS nRegistros statement.
' _CreaCuentaCondicion picks one of those builders from an OpcionCuenta value. _CuentaPorCondicion
' then runs the resulting SQL through a late-bound data object, using the shared Comando when
' _EsTransaccion is set, and returns the count from the first row. Callers must set the relevant
' properties before calling CuentaPorCondicion, because every builder reads them at the moment it
' is called.
Partial Public Class DetalleEmbarque_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Chooses which update variant the Modifica overload hands to _Modifica.
    ''' </summary>
    Public Enum TipoModificacion
        PorArmado 'acutaliza los detalles de un embarque armado desde otro
        EstadoEmbarque 'modica IDEstadoEmbarque
        EstadoCarga 'actualiza el estado de carga se utiliza en facturacion
    End Enum

    ''' <summary>
    ''' Members are in the same order as the General column list in ComboBusqueda, so each member's
    ''' numeric value equals that column's position in the list, from IDEmbarque = 0 to
    ''' MultipleAnden = 23.
    ''' </summary>
    Private Enum TipoBusqueda
        IDEmbarque
        IDDetalleEmbarque
        IDEstadoEmbarque
        IDTipoAgrupacion
        IDTipoTransporte
        IDUnidadTransporte
        IDRecepcionTransporte
        IDBodega
        IDAnden
        IDTipoSecuenciaCarga
        IDUbicacion
        IDEstadoSurtido
        IDEstadoCarga
        IDEstadoPresurtido
        IDEstadoEmpaque
        Placas
        NumeroEconomico
        Peso
        Volumen
        CargaPiso
        CargaCamion
        FactorPeso
        FactorVolumen
        MultipleAnden
    End Enum

    ''' <summary>
    ''' Members are in the same order as the Monitoreo column list in ComboBusqueda, so values 0 to
    ''' 5 run from IDEmbarque through Volumen.
    ''' </summary>
    Private Enum TipoBusquedaMonitoreo
        IDEmbarque
        IDDetalleEmbarque
        IDAnden
        Placas
        Peso
        Volumen
    End Enum

    ''' <summary>
    ''' Selects the query variant that Selecciona and SeleccionaProceso pass on to their private
    ''' counterparts.
    ''' </summary>
    Public Enum TipoConsulta
        PorArmar ' BUSCA EMBARQUES QUE SE ARMARON EN FACTURACION PARA LISTAR
        PorLiberar ' BUSCA EMBARQUES QUE SE ARMARON EN FACTURACION PARA LIBERAR
        PorCerrar ' BUSCA EMBARQUES QUE SE SURTIERON PARA CERRAR
        ReporteArmadoEmbarque 'es el reporte de armado de embarque (contenido de embarque) parecido al normal pero si tiene codigo de producto y no trae tareas
        ReporteEmbarque 'es el reporte normal con numero de carnes y tareas de surtido
        LiberadoEnAnden
        PorSurtirEnAnden
        Activo
        MasRecienteEnAnden
        PorSurtirDoctoSalida
        PorSurtirListaSurtido
        ReporteCarga ' USADO POR EMBARQUES QUE PROCEDEN DE FACTURACION
        EnEstadoEmbarque
        EnListaEstadoEmbarque
        EnEdoEmbarqueEdoSurtidoEdoCargaSICC
        EnSurtidoPorCargar 'PARA QUE ESTA LISTO LISTO PARA CARGARCORRER EL STORE SPInfROBJETIVO
        EnSurtidoCargadoListoCierre 'PARA QUE ESTA LISTO LISTO PARA CIERRO CORRER EL STORE SPInfROBJETIVO
        PorRecepcionTransporte
        PorAnden 'Busca todos los embarques con un estado entre 3 y 6 para pode verlos en asignacion de trabajo de andenes
        EmbarquesPorSurtirse
        SurtidoDestinoAutomatico
        AgrupadoPorDocumento
        AgrupadoPorDestino
        AgrupadoPorEmbarque
        AgrupadoPorProducto
        AgrupadoPorConjunto
        AgrupadoPorContenedor
        FaltanteCarga
        EmbarquesPorSurtirConsolidado
        EmbarquePorSurtirAutomatico
        PorCerrarRemision
    End Enum

    ''' <summary>
    ''' Each member maps to one builder in _CreaCuentaCondicion, so a new member needs its own Case
    ''' there.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
        CuentaAntesDeSurtir
        CuentaTodos
        CuentaEstadoEmbarque
        CuentaEstadoEmbarqueEstadoSurtido
        CuentaEstadoEmbarqueEstadoSurtidoEstadoCargaSICC
        CuentaSurtidoCargadoListoCierre
        CuentaPorEmbarque
        CuentaAndenEnUso
        CuentaPorEmbarqueListoCierre
    End Enum


    ''' <summary>
    ''' Counts only the single detail identified by IDEmbarque and IDDetalleEmbarque, so the result
    ''' is 1 when it meets the conditions and 0 otherwise. A detail in state 1 or 2 qualifies
    ''' outright. A detail in state 3 qualifies only if IDEstadoSurtido is null or 1 and no
    ''' DetalleTareaSurtido row with task state 5 or 13 and a non-null IDUsuario exists for the same
    ''' key.
    ''' </summary>
    Private Function _CuentaAntesDeSurtir() As String

        Dim STR_Qry As String

        ' * Colocar en el WHERE clause que no este surtiéndose
        ' * Que no se haya surtido previamente (IDEstadoSurtido IS NULL)

        Dim STR_Motor As String = CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))

        STR_Qry = " SELECT Count(*) AS nRegistros"
        STR_Qry = STR_Qry & " FROM DetalleEmbarque"
        ' Doubling single quotes lets IDEmbarque sit inside a quoted literal; for example, O'X is
        ' written as 'O''X'.
        STR_Qry = STR_Qry & " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        STR_Qry = STR_Qry & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        ' Opens the outer OR group and the state-3 branch; the dialect-specific text below closes
        ' all three open parentheses.
        STR_Qry = STR_Qry & " AND ((IDEstadoEmbarque IN (1,2))"
        STR_Qry = STR_Qry & " OR  (IDEstadoEmbarque = 3 "
        STR_Qry = STR_Qry & " AND (IDEstadoSurtido IS NULL OR IDEstadoSurtido = 1)"
        ' The strDB app setting selects the SQL dialect for the composite-key NOT IN test. Any
        ' value other than SQL, ORA or DB2 appends neither the subquery nor the closing
        ' parentheses.
        Select Case STR_Motor
            Case "SQL"
                ' The key is built the same way on both sides of NOT IN. STR right-aligns the
                ' number in 10 characters, so embarque E1 with detail 5 becomes E1 followed by
                ' nine spaces and 5.
                STR_Qry = STR_Qry & " AND (IDEmbarque + STR(IDDetalleEmbarque)) NOT IN ("
                STR_Qry = STR_Qry & " SELECT IDEmbarque + STR(IDDetalleEmbarque)"
                STR_Qry = STR_Qry & " FROM DetalleTareaSurtido"
                STR_Qry = STR_Qry & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                STR_Qry = STR_Qry & " AND IDUsuario IS NOT NULL)))"

            Case "ORA"
                ' Oracle compares the (IDEmbarque, IDDetalleEmbarque) pair directly as a row
                ' value, so no concatenated key is needed.
                STR_Qry = STR_Qry & " AND (IDEmbarque,IDDetalleEmbarque) NOT IN ("
                STR_Qry = STR_Qry & " SELECT IDEmbarque,IDDetalleEmbarque"
                STR_Qry = STR_Qry & " FROM DetalleTareaSurtido"
                STR_Qry = STR_Qry & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                STR_Qry = STR_Qry & " AND IDUsuario IS NOT NULL)))"

            Case "DB2"
                ' DB2 builds the same style of concatenated key with CONCAT and CHAR. The same
                ' expression is used on both sides, so the formats match.
                STR_Qry = STR_Qry & " AND (IDEmbarque CONCAT CHAR(IDDetalleEmbarque)) NOT IN ("
                STR_Qry = STR_Qry & " SELECT IDEmbarque CONCAT CHAR(IDDetalleEmbarque)"
                STR_Qry = STR_Qry & " FROM DetalleTareaSurtido"
                STR_Qry = STR_Qry & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                STR_Qry = STR_Qry & " AND IDUsuario IS NOT NULL)))"

        End Select

        _CuentaAntesDeSurtir = STR_Qry

    End Function


    ''' <summary>
    ''' Counts every detail whose parent Embarque row matches the current IDBodega and IDCompania.
    ''' The comma join relies on the DE.IDEmbarque = E.IDEmbarque condition to pair rows.
    ''' </summary>
    Private Function _CuentaTodos() As String

        Dim STR_Qry As String

        STR_Qry = " SELECT Count(*) AS nRegistros"
        STR_Qry = STR_Qry & " FROM DetalleEmbarque DE,Embarque E"
        STR_Qry = STR_Qry & " WHERE DE.IDEmbarque = E.IDEmbarque"
        STR_Qry = STR_Qry & " AND E.IDBodega = " & IDBodega.ToString
        STR_Qry = STR_Qry & " AND E.IDCompania = " & IDCompania.ToString

        _CuentaTodos = STR_Qry

    End Function


    ''' <summary>
    ''' Uses the same join and warehouse/company filter as _CuentaTodos and adds the
    ''' IDEstadoEmbarque filter.
    ''' </summary>
    Private Function _CuentaEstadoEmbarque() As String

        Dim STR_Qry As String

        STR_Qry = " SELECT Count(*) AS nRegistros"
        STR_Qry = STR_Qry & " FROM DetalleEmbarque DE,Embarque E"
        STR_Qry = STR_Qry & " WHERE DE.IDEmbarque = E.IDEmbarque"
        STR_Qry = STR_Qry & " AND E.IDBodega = " & IDBodega.ToString
        STR_Qry = STR_Qry & " AND E.IDCompania = " & IDCompania.ToString
        STR_Qry = STR_Qry & " AND DE.IDEstadoEmbarque = " & IDEstadoEmbarque.ToString

        _CuentaEstadoEmbarque = STR_Qry

    End Function

    ''' <summary>
    ''' Reuses the text of _CuentaEstadoEmbarque and appends one condition, so any change to that
    ''' base query carries over here.
    ''' </summary>
    Private Function _CuentaEstadoEmbarqueEstadoSurtido() As String

        _CuentaEstadoEmbarqueEstadoSurtido = _CuentaEstadoEmbarque() & " AND DE.IDEstadoSurtido = " & IDEstadoSurtido.ToString

    End Function

    ''' <summary>
    ''' Repeats the state-filtered query in full and adds truck-load filters. Only details with
    ''' CargaCamion = 'SI' and the current IDEstadoCarga are counted.
    ''' </summary>
    Private Function _CuentaEstadoEmbarqueEstadoSurtidoEstadoCargaSICC() As String

        Dim STR_Qry As String

        STR_Qry = " SELECT Count(*) AS nRegistros"
        STR_Qry = STR_Qry & " FROM DetalleEmbarque DE,Embarque E"
        STR_Qry = STR_Qry & " WHERE DE.IDEmbarque = E.IDEmbarque"
        STR_Qry = STR_Qry & " AND E.IDBodega = " & IDBodega.ToString
        STR_Qry = STR_Qry & " AND E.IDCompania = " & IDCompania.ToString
        STR_Qry = STR_Qry & " AND DE.IDEstadoEmbarque = " & IDEstadoEmbarque.ToString
        STR_Qry = STR_Qry & " AND DE.IDEstadoSurtido = " & IDEstadoSurtido.ToString
        STR_Qry = STR_Qry & " AND DE.CargaCamion = 'SI'"
        STR_Qry = STR_Qry & " AND DE.IDEstadoCarga = " & IDEstadoCarga.ToString

        _CuentaEstadoEmbarqueEstadoSurtidoEstadoCargaSICC = STR_Qry

    End Function

    ''' <summary>
    ''' Accepts three load combinations: loaded by truck with IDEstadoCarga 3, or not loaded by
    ''' truck with IDEstadoCarga null or 1. The null case needs its own IS NULL test because an =
    ''' comparison never matches NULL.
    ''' </summary>
    Private Function _CuentaSurtidoCargadoListoCierre() As String

        Dim STR_Qry As String

        STR_Qry = " SELECT Count(*) AS nRegistros"
        STR_Qry = STR_Qry & " FROM DetalleEmbarque DE,Embarque E"
        STR_Qry = STR_Qry & " WHERE DE.IDEmbarque = E.IDEmbarque"
        STR_Qry = STR_Qry & " AND E.IDBodega = " & IDBodega.ToString
        STR_Qry = STR_Qry & " AND E.IDCompania = " & IDCompania.ToString
        STR_Qry = STR_Qry & " AND DE.IDEstadoEmbarque = " & IDEstadoEmbarque.ToString
        STR_Qry = STR_Qry & " AND DE.IDEstadoSurtido = " & IDEstadoSurtido.ToString
        STR_Qry = STR_Qry & " AND ((DE.CargaCamion = 'SI' AND DE.IDEstadoCarga = 3)"
        STR_Qry = STR_Qry & " OR   (DE.CargaCamion = 'NO' AND DE.IDEstadoCarga IS NULL)"
        STR_Qry = STR_Qry & " OR   (DE.CargaCamion = 'NO' AND DE.IDEstadoCarga = 1))"

        _CuentaSurtidoCargadoListoCierre = STR_Qry

    End Function

    ''' <summary>
    ''' Counts all details of one shipment regardless of state, bodega or company.
    ''' </summary>
    Private Function _CuentaPorEmbarque() As String

        Dim STR_Qry As String

        STR_Qry = " SELECT Count(*) AS nRegistros"
        STR_Qry = STR_Qry & " FROM DetalleEmbarque"
        STR_Qry = STR_Qry & " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"

        _CuentaPorEmbarque = STR_Qry

    End Function

    ''' <summary>
    ''' Filters on DetalleEmbarque's own IDBodega, without joining Embarque. A nonzero result means
    ''' at least one detail in states 3 through 6 is assigned to this dock.
    ''' </summary>
    Private Function _CuentaAndenEnUso() As String

        Dim STR_Qry As String

        STR_Qry = " SELECT Count(*) AS nRegistros"
        STR_Qry = STR_Qry & " FROM DetalleEmbarque"
        STR_Qry = STR_Qry & " WHERE IDEstadoEmbarque >= 3"
        STR_Qry = STR_Qry & " AND IDEstadoEmbarque <= 6"
        STR_Qry = STR_Qry & " AND IDBodega = " & IDBodega.ToString
        STR_Qry = STR_Qry & " AND IDAnden = " & IDAnden.ToString

        _CuentaAndenEnUso = STR_Qry

    End Function


    ''' <summary>
    ''' Applies the same three load combinations as _CuentaSurtidoCargadoListoCierre, but to a
    ''' single detail key with both states fixed at 6 instead of read from properties.
    ''' </summary>
    Private Function _CuentaPorEmbarqueListoCierre() As String

        Dim STR_Qry As String

        STR_Qry = " SELECT Count(*) AS nRegistros"
        STR_Qry = STR_Qry & " FROM DetalleEmbarque"
        STR_Qry = STR_Qry & " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        STR_Qry = STR_Qry & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        STR_Qry = STR_Qry & " AND IDEstadoEmbarque = 6"
        STR_Qry = STR_Qry & " AND IDEstadoSurtido = 6"
        STR_Qry = STR_Qry & " AND ((CargaCamion = 'SI' AND IDEstadoCarga = 3)"
        STR_Qry = STR_Qry & " OR   (CargaCamion = 'NO' AND IDEstadoCarga IS NULL)"
        STR_Qry = STR_Qry & " OR   (CargaCamion = 'NO' AND IDEstadoCarga = 1))"

        _CuentaPorEmbarqueListoCierre = STR_Qry

    End Function


    ''' <summary>
    ''' Returns the SQL of the builder that matches OpcionCuenta. Each builder reads the instance
    ''' properties at the moment it is called.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String

        Dim CadenaCuenta As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                CadenaCuenta = _CuentaPorLlave()
            Case OpcionCuenta.CuentaAntesDeSurtir
                CadenaCuenta = _CuentaAntesDeSurtir()
            Case OpcionCuenta.CuentaTodos
                CadenaCuenta = _CuentaTodos()
            Case OpcionCuenta.CuentaEstadoEmbarque
                CadenaCuenta = _CuentaEstadoEmbarque()
            Case OpcionCuenta.CuentaEstadoEmbarqueEstadoSurtido
                CadenaCuenta = _CuentaEstadoEmbarqueEstadoSurtido()
            Case OpcionCuenta.CuentaEstadoEmbarqueEstadoSurtidoEstadoCargaSICC
                CadenaCuenta = _CuentaEstadoEmbarqueEstadoSurtidoEstadoCargaSICC()
            Case OpcionCuenta.CuentaSurtidoCargadoListoCierre
                CadenaCuenta = _CuentaSurtidoCargadoListoCierre()
            Case OpcionCuenta.CuentaPorEmbarque
                CadenaCuenta = _CuentaPorEmbarque()
            Case OpcionCuenta.CuentaAndenEnUso
                CadenaCuenta = _CuentaAndenEnUso()
            Case OpcionCuenta.CuentaPorEmbarqueListoCierre
                CadenaCuenta = _CuentaPorEmbarqueListoCierre()
        End Select

        Return CadenaCuenta

    End Function


    ''' <summary>
    ''' Returns 0 when the result has no rows, when nRegistros is NULL, or when the query fails. On
    ''' failure the data object's Err and ErrorStr are copied to _Err and _ErrorStr, so callers can
    ''' tell a failure apart from a genuine zero.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        Dim CompaniaDatos As Object

        Dim dsDatos As DataSet
        Dim dtDatos As DataTable

        Dim nCuenta As Integer

        Dim cadOuter As String
        Const NombreTabla As String = "DetalleEmbarque"

        nCuenta = 0

        ' CompaniaDatos is typed Object, so SeleccionaDB, err and ErrorStr are resolved by late
        ' binding at run time.
        CompaniaDatos = TipoDB("strConnSQL")

        cadOuter = CadenaOuter()

        Dim CadenaCuenta As String = _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        ' Inside a transaction, the shared Comando is passed so the count runs on the instance's
        ' current command.
        If _EsTransaccion Then
            dsDatos = CompaniaDatos.SeleccionaDB(CadenaCuenta, NombreTabla, Comando)
        Else
            dsDatos = CompaniaDatos.SeleccionaDB(CadenaCuenta, NombreTabla)
        End If

        If Not CompaniaDatos.err Then
            dtDatos = dsDatos.Tables(0)

            If dtDatos.Rows.Count > 0 Then
                ' A NULL count yields Nothing, which converts to 0 for the Integer nCuenta.
                nCuenta = IIf(dtDatos.Rows(0).IsNull("nRegistros"), Nothing, dtDatos.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = CompaniaDatos.Err
            _ErrorStr = CompaniaDatos.ErrorStr
        End If

        ' Releases the data object, then disposes the DataSet and DataTable only if they were
        ' assigned.
        CompaniaDatos = Nothing

        If Not IsNothing(dsDatos) Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

        If Not IsNothing(dtDatos) Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If

        ' The Integer count widens to the Double return type.
        Return nCuenta

    End Function


    ''' <summary>
    ''' This and the members below forward unchanged to the underscored private implementation of
    ''' the same name.
    ''' </summary>
    Public Overloads Sub Agrega()
        _Agrega()
    End Sub

    Public Overloads Sub Elimina()
        _Elimina()
    End Sub

    Public Overloads Sub Modifica()
        _Modifica()
    End Sub

    ''' <summary>
    ''' Passes the chosen TipoModificacion through so _Modifica can run the matching update variant.
    ''' </summary>
    Public Overloads Sub Modifica(ByVal OpcionModificacion As TipoModificacion)
        _Modifica(OpcionModificacion)
    End Sub

    Public Overloads Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Overloads Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Overloads Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Overloads Sub SeleccionaProceso(ByVal OpcionConsulta As TipoConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Function SurtidoDestinoAutomatico() As Boolean
        Return _SurtidoDestinoAutomatico()
    End Function

    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    ''' <summary>
    ''' Fills the search combo from a comma-separated column list chosen by Tipo. Any Tipo other
    ''' than General or Monitoreo leaves ddlBusqueda untouched.
    ''' </summary>
    Public Overloads Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal Tipo As String = "General")

        Select Case Tipo

            Case "General"

                _ComboBusqueda("IDEmbarque,IDDetalleEmbarque," & _
                                "IDEstadoEmbarque," & _
                                "IDTipoAgrupacion,IDTipoTransporte,IDUnidadTransporte," & _
                                "IDRecepcionTransporte,IDBodega,IDAnden," & _
                                "IDTipoSecuenciaCarga,IDUbicacion," & _
                                "IDEstadoSurtido,IDEstadoCarga,IDEstadoPresurtido," & _
                                "IDEstadoEmpaque,Placas,NumeroEconomico," & _
                                "Peso,Volumen,CargaPiso,CargaCamion," & _
                                "FactorPeso,FactorVolumen,MultipleAnden", ddlBusqueda)

            Case "Monitoreo"

                _ComboBusqueda("IDEmbarque,IDDetalleEmbarque,IDAnden,Placas,Peso,Volumen", ddlBusqueda)

            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Forwards the selected index together with Tipo, which defaults to General as in
    ''' ComboBusqueda.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal Tipo As String = "General") As String

        Return _ComboSeleccion(Seleccion, Tipo)

    End Function


    ''' <summary>
    ''' Public entry point for the counts. The properties that the chosen OpcionCuenta reads must be
    ''' set before this call.
    ''' </summary>
    Public Overloads Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function


End Class
