' Builds the SQL text used to read DetalleEmbarque rows and runs it through a data object returned
' by TipoDB("strConnSQL"). _Selecciona asks _CreaCadenaConsulta for the query that matches a
' TipoConsulta option. _SeleccionaLlave and _SeleccionaBusca build their own joined query from the
' instance's IDEmbarque, IDDetalleEmbarque, CampoBusca, ValorBusca, CampoOrdena and TipoOrdena.
' Each one runs inside the current command when _EsTransaccion is set, and copies Err and ErrorStr
' into the instance, so callers must read those as well as the returned DataSet. _EsOrdenValido
' decides whether caller-supplied sort text may be placed in the ORDER BY clause.
Partial Public Class DetalleEmbarque_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Maps each TipoConsulta value to the private builder that returns its SQL string; the
    ''' builders read the instance's own properties, so those must be set before this is called.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As DetalleEmbarque_Class.TipoConsulta) As String

        ' An option with no matching Case falls past End Select, so the function returns Nothing
        ' and the caller receives no query text.
        Select Case OpcionConsulta

            Case DetalleEmbarque_Class.TipoConsulta.PorArmar
                Return _CreaCadenaConsultaPorArmar()
            Case DetalleEmbarque_Class.TipoConsulta.PorLiberar
                Return _CreaCadenaConsultaPorLiberar()
            Case DetalleEmbarque_Class.TipoConsulta.PorCerrar
                Return _CreaCadenaConsultaPorCerrar()
            Case DetalleEmbarque_Class.TipoConsulta.ReporteArmadoEmbarque
                Return _CreaCadenaConsultaReporteArmadoEmbarque()
            Case DetalleEmbarque_Class.TipoConsulta.ReporteEmbarque
                Return _CreaCadenaConsultaReporteEmbarque()
            Case DetalleEmbarque_Class.TipoConsulta.LiberadoEnAnden
                Return _CreaCadenaConsultaLiberadoEnAnden()
            Case DetalleEmbarque_Class.TipoConsulta.PorSurtirEnAnden
                Return _CreaCadenaConsultaPorSurtirEnAnden()
            Case DetalleEmbarque_Class.TipoConsulta.Activo
                Return _CreaCadenaConsultaActivo()
            Case DetalleEmbarque_Class.TipoConsulta.MasRecienteEnAnden
                Return _CreaCadenaConsultaMasRecienteEnAnden()
            Case DetalleEmbarque_Class.TipoConsulta.PorSurtirDoctoSalida
                Return _CreaCadenaConsultaPorSurtirDoctoSalida()
            Case DetalleEmbarque_Class.TipoConsulta.PorSurtirListaSurtido
                Return _CreaCadenaConsultaPorSurtirListaSurtido()
            Case DetalleEmbarque_Class.TipoConsulta.ReporteCarga
                Return _CreaCadenaConsultaReporteCarga()
            Case DetalleEmbarque_Class.TipoConsulta.EnEstadoEmbarque
                Return _CreaCadenaConsultaEnEstadoEmbarque()
            Case DetalleEmbarque_Class.TipoConsulta.EnListaEstadoEmbarque
                Return _CreaCadenaConsultaEnListaEstadoEmbarque()
            Case DetalleEmbarque_Class.TipoConsulta.EnEdoEmbarqueEdoSurtidoEdoCargaSICC
                Return _CreaCadenaConsultaEnEdoEmbarqueEdoSurtidoEdoCargaSICC()
            Case DetalleEmbarque_Class.TipoConsulta.EnSurtidoPorCargar
                Return _CreaCadenaConsultaEnSurtidoPorCargar()
            Case DetalleEmbarque_Class.TipoConsulta.EnSurtidoCargadoListoCierre
                Return _CreaCadenaConsultaEnSurtidoCargadoListoCierre()
            Case DetalleEmbarque_Class.TipoConsulta.PorRecepcionTransporte
                Return _CreaCadenaConsultaPorRecepcion()
            Case DetalleEmbarque_Class.TipoConsulta.PorAnden
                Return _CreaCadenaConsultaPorAnden()
            Case DetalleEmbarque_Class.TipoConsulta.EmbarquesPorSurtirse
                Return _CreaCadenaConsultaEmbarquesPorSurtirse()
            Case DetalleEmbarque_Class.TipoConsulta.SurtidoDestinoAutomatico
                Return _CreaCadenaConsultaEmbarqueSurtidoDestinoAutomatico()
            Case DetalleEmbarque_Class.TipoConsulta.AgrupadoPorDocumento
                Return _CreaAgrupadoPorDocumento()
            Case DetalleEmbarque_Class.TipoConsulta.AgrupadoPorDestino
                Return _CreaAgrupadoPorDestino()
            Case DetalleEmbarque_Class.TipoConsulta.AgrupadoPorEmbarque
                Return _CreaAgrupadoPorEmbarque()
            Case DetalleEmbarque_Class.TipoConsulta.AgrupadoPorProducto
                Return _CreaAgrupadoPorProducto()
            Case DetalleEmbarque_Class.TipoConsulta.AgrupadoPorConjunto
                Return _CreaAgrupadoPorConjunto()
            Case DetalleEmbarque_Class.TipoConsulta.AgrupadoPorContenedor
                Return _CreaAgrupadoPorContenedor()
            Case DetalleEmbarque_Class.TipoConsulta.FaltanteCarga
                Return CreaCadenaFaltanteCarga()
            Case DetalleEmbarque_Class.TipoConsulta.EmbarquesPorSurtirConsolidado
                Return CreaCadenaEmbarquesPorSurtirConsolidado()
            Case DetalleEmbarque_Class.TipoConsulta.EmbarquePorSurtirAutomatico
                Return _CreaCadenaEmbarquePorSurtirAutomatico()
            Case DetalleEmbarque_Class.TipoConsulta.PorCerrarRemision
                Return _CreaCadenaConsultaPorCerrarRemision()
        End Select

    End Function

    ''' <summary>
    ''' Runs the query chosen by OpcionConsulta and returns its rows, with the table in the DataSet
    ''' named DetalleEmbarque.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet

        '------------------------------------------------------
        'Función para: Buscar un Objeto en la BD
        '------------------------------------------------------

        Dim oDatos As Object
        Dim Resultado As DataSet
        '------------------------------------------------------
        'Inicia el Buscador de la Arquitectura: LORSANIX.
        '------------------------------------------------------
        oDatos = TipoDB("strConnSQL")

        ' The query is built before the branch below, so the transactional and non-transactional
        ' paths run exactly the same text.
        Dim Str As String = _CreaCadenaConsulta(OpcionConsulta)

        '------------------------------------------------------
        'Selecciona el objeto que le corresponde:
        '------------------------------------------------------
        If _EsTransaccion Then
            ' Passing Me.Comando runs the select on the command the instance already holds, so it
            ' can see rows written earlier in the same transaction.
            Resultado = oDatos.SeleccionaDB(Str, "DetalleEmbarque", Me.Comando)
        Else
            Resultado = oDatos.SeleccionaDB(Str, "DetalleEmbarque")
        End If

        ' Err and ErrorStr are copied after every call, replacing the values from any earlier
        ' operation; a failed select is reported here, not by an exception.
        _Err = oDatos.Err
        _ErrorStr = oDatos.ErrorStr
        '------------------------------------------------------
        'Destruye los objetos (Buscador de la Arquitectura: LORSANIX).
        '------------------------------------------------------

        oDatos = Nothing

        Return Resultado

    End Function

    ''' <summary>
    ''' Reads the single detail row named by the full key IDEmbarque plus IDDetalleEmbarque, with
    ''' every catalog name resolved.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        '--------------------------------------------------
        'Función para : Consultar por Llave completa
        '--------------------------------------------------
        Dim oDatos As Object
        Dim Resultado As DataSet
        oDatos = TipoDB("strConnSQL")
        CadenaOuter()

        Dim Str As String

        Str = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        Str += " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoembarque,"
        Str += " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        Str += " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        Str += " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        Str += " DE.IDRecepcionTransporte,DE.IDBodega,B.Nombre as NombreBodega,"
        Str += " DE.IDAnden, A.Nombre as NombreAnden,"

        Str += " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        Str += " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"

        Str += " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        Str += " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Str += " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        Str += " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        Str += " DE.IDTipoCargaCamion, TCC.Nombre as NombreTipoCargaCamion,"
        Str += " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,DE.CargaPiso,DE.CargaCamion,"
        Str += " DE.AplicaSurtidoConsolidado,DE.CierraEmbarqueAutomatico,"
        Str += " DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        Str += " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"

        ' EstadoEmbarque and TipoAgrupacion are inner-joined through the WHERE clause, so a detail
        ' whose state or grouping type has no catalog row is not returned at all.
        Str += " FROM EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "

        ' The LEFT JOINs bind to DetalleEmbarque DE, the last table in the comma list, so their ON
        ' clauses may refer only to DE and to tables joined earlier; a missing optional reference
        ' leaves its Nombre column NULL instead of dropping the row.
        Str += " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        Str += " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "

        Str += " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "

        ' Anden and Ubicacion are matched on IDBodega as well, because the same IDAnden or
        ' IDUbicacion can exist in several warehouses.
        Str += " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Str += " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        Str += " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "

        Str += " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Str += " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Str += " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "

        Str += " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "
        Str += " LEFT JOIN TipoCargaCamion TCC ON TCC.IDTipoCargaCamion = DE.IDTipoCargaCamion "

        Str += " WHERE DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        Str += " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"

        ' Apostrophes are doubled so the value stays inside its literal; for example O'A is sent
        ' as 'O''A'.
        Str += " AND DE.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        ' IDDetalleEmbarque is appended unquoted through ToString, so it must have a numeric type
        ' for this text to be a valid comparison.
        Str += " AND DE.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

        If _EsTransaccion Then
            Resultado = oDatos.SeleccionaDB(Str, "DetalleEmbarque", Me.Comando)
        Else
            Resultado = oDatos.SeleccionaDB(Str, "DetalleEmbarque")
        End If

        _Err = oDatos.Err
        _ErrorStr = oDatos.ErrorStr

        oDatos = Nothing

        Return Resultado

    End Function

    ''' <summary>
    ''' Returns every detail of the current IDEmbarque, optionally narrowed by CampoBusca and
    ''' ordered by the caller's choice or by the key.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        '--------------------------------------------------
        'Función para : Buscar Varios
        '--------------------------------------------------
        Dim oDatos As Object
        Dim Resultado As DataSet
        oDatos = TipoDB("strConnSQL")
        CadenaOuter()

        Dim Str As String

        Str = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        Str += " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoembarque,"
        Str += " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        Str += " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        Str += " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        Str += " DE.IDRecepcionTransporte,DE.IDBodega,B.Nombre as NombreBodega,"
        Str += " DE.IDAnden, A.Nombre as NombreAnden,"

        Str += " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        Str += " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        Str += " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        Str += " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Str += " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        Str += " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        Str += " DE.IDTipoCargaCamion, TCC.Nombre as NombreTipoCargaCamion,"
        Str += " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        Str += " DE.CargaPiso,DE.CargaCamion,DE.AplicaSurtidoConsolidado,DE.CierraEmbarqueAutomatico,"
        Str += " DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        Str += " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        Str += " FROM EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "

        Str += " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        Str += " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "

        Str += " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "

        Str += " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Str += " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        Str += " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "

        Str += " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Str += " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Str += " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "

        Str += " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "
        Str += " LEFT JOIN TipoCargaCamion TCC ON TCC.IDTipoCargaCamion = DE.IDTipoCargaCamion "

        ' The IDEmbarque filter is always applied, so this search never returns details from more
        ' than one shipment.
        Str += " WHERE DE.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"

        Str += " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        Str += " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"

        ' IDDetalleEmbarque is the only CampoBusca value handled; any other value adds no filter,
        ' and all details of the shipment are returned.
        Select Case CampoBusca
            Case "IDDetalleEmbarque"
                ' Here the value is sent as a quoted literal with apostrophes doubled, unlike the
                ' bare number used in _SeleccionaLlave.
                Str += " AND DE.IDDetalleEmbarque= '" & Replace(ValorBusca, "'", "''") & "'"
        End Select

        ' This reads as (CampoOrdena = Nothing Or TipoOrdena = Nothing) OrElse ..., so
        ' _EsOrdenValido is only reached when both are present and never calls Trim on Nothing.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _EsOrdenValido(CampoOrdena, TipoOrdena) Then
            ' The default order is the full key, which gives a repeatable order when no valid sort
            ' is supplied.
            Str = Str & " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque"
        Else
            ' The text is pasted as it stands, so only input that has passed _EsOrdenValido
            ' reaches this line; TipoOrdena keeps any surrounding spaces, which SQL ignores.
            Str = Str & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            Resultado = oDatos.SeleccionaDB(Str, "DetalleEmbarque", Me.Comando)
        Else
            Resultado = oDatos.SeleccionaDB(Str, "DetalleEmbarque")
        End If

        _Err = oDatos.Err
        _ErrorStr = oDatos.ErrorStr

        oDatos = Nothing

        Return Resultado

    End Function

    ''' <summary>
    ''' Accepts a sort only when Tipo is ASC or DESC and Campo is a plain list of column names.
    ''' </summary>
    Private Shared Function _EsOrdenValido(ByVal Campo As String, ByVal Tipo As String) As Boolean
        ' Trimming lets " desc " pass the check, while the comparisons below ignore case.
        Dim TipoLimpio As String = Tipo.Trim()
        If Not String.Equals(TipoLimpio, "ASC", StringComparison.OrdinalIgnoreCase) AndAlso _
           Not String.Equals(TipoLimpio, "DESC", StringComparison.OrdinalIgnoreCase) Then
            Return False
        End If
        ' Campo must be one or more identifiers separated by commas, each with an optional single
        ' alias prefix: "DE.Peso, Volumen" matches, while "DE.Peso DESC", "[Peso]" and "Peso;" are
        ' rejected because spaces inside an item, brackets and semicolons are not allowed.
        Return System.Text.RegularExpressions.Regex.IsMatch(Campo, _
            "^\s*[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?(\s*,\s*[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?)*\s*$")
    End Function

End Class
