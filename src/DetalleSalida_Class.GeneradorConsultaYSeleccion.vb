' Builds SQL text for outbound document detail rows and runs it against the database, with results
' and errors kept on the entity. _CreaCadenaConsulta maps a TipoConsulta value to a builder method
' that returns the query string, and _Selecciona runs that string as a DataSet. _maxDetalle and
' _maxSubDetalle read the highest detail and subdetail numbers already stored for the current
' document, and _SeleccionaLlave reads one detail by its three-part key with the names of its
' related records joined in. Each database method builds its filters from the current
' IDDocumentoSalida, IDDetalleSalida and IDSubDetalleSalida values, so those must be set before
' the call. Afterwards it copies Sql.Err and Sql.ErrorStr into _Err and _ErrorStr, where callers
' read the outcome.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports Sistema.AccesoDatos
Imports Sistema.Datos


Partial Public Class DetalleSalida_Class
    Inherits EntidadGenerica_Class
#Region "Atributos y Propiedades"

#End Region

#Region "Metodos Generador"
    ''' <summary>
    ''' Returns the SQL for the requested option by delegating to one builder per case. A value that
    ''' matches no Case reaches End Function with no Return, so the function gives Nothing, the
    ''' default for a String result. Several options share a builder and differ only in the argument
    ''' passed, so one builder change can alter many options.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Select Case OpcionConsulta
            Case TipoConsulta.AsignaExistencia
                Return _CreaCadenaConsultaAsignaExistencia()

            Case TipoConsulta.DetallesSinAsignaciondeExistencias
                Return _CreaCadenaConsultaDetallesSinAsignaciondeExistencias()

            Case TipoConsulta.DetallesConAsignaciondeExistencias
                Return _CreaCadenaConsultaDetallesConAsignaciondeExistencias()

            Case TipoConsulta.DetallesConSinAsignaciondeExistencias
                Return _CreaCadenaConsultaDetallesConSinAsignaciondeExistencias()

            Case TipoConsulta.PorEmbarcar
                Return _CreaCadenaConsultaPorEmbarcar()

            Case TipoConsulta.DetallesDoctoEmbarque
                Return _CreaCadenaConsultaDetallesDoctoEmbarque()

            Case TipoConsulta.AsignaSecuenciaDestino
                Return _CreaCadenaConsultaAsignaSecuenciaDestino()

            Case TipoConsulta.AsignaSecuenciaDocumento
                Return _CreaCadenaConsultaAsignaSecuenciaDocumento()

            Case TipoConsulta.AsignaSecuenciaPartida
                Return _CreaCadenaConsultaAsignaSecuenciaPartida()

            Case TipoConsulta.PreparaSurtido_DALTETRO
                Return _CreaCadenaConsultaPreparaSurtido_DALTETRO()

            Case TipoConsulta.PreparaSurtidoDetalles_DALTETRO
                Return _CreaCadenaConsultaPreparaSurtidoDetalles_DALTETRO()

            Case TipoConsulta.ArmadoEmbarque
                Return _CreaCadenaConsultaArmadoEmbarque()

            Case TipoConsulta.NoCriterioSurtido
                Return _CreaCadConsultaNoCriterioSurtido()

            Case TipoConsulta.SecuenciasDeCargaEmbarque
                Return _CreaCadenaConsultaSecuenciasDeCargaEmbarque()

            Case TipoConsulta.PreparaSurtido
                Return _CreaCadenaConsultaPreparaSurtido()

            Case TipoConsulta.PreparaSurtidoDetalles
                Return _CreaCadenaConsultaPreparaSurtidoDetalles()

            Case TipoConsulta.DesAsignaExistencia
                Return _CreaCadenaDesAsignaExistencia()

            Case TipoConsulta.DetallesDeDetalleEmbarque
                Return _CreaCadenaConsultaDetallesDeDetalleEmbarque()

            Case TipoConsulta.DetallesDeDetalleEmbarqueGeneral
                Return _CreaCadenaConsultaDetallesDeDetalleEmbarqueGeneral()

            Case TipoConsulta.DetallesDeDocumentoEmbarque
                Return _CreaCadenaConsultaDetallesDeDocumentoEmbarque()

            Case TipoConsulta.PreparaSurtidoConPeso
                Return _CreaCadenaConsultaPreparaSurtidoConPeso()

            Case TipoConsulta.PreparaSurtidoDetallesConPeso
                Return _CreaCadenaConsultaPreparaSurtidoDetallesConPeso()

            Case TipoConsulta.DetallesPorSurtir
                Return _CreaCadenaConsultaDetallesPorSurtir()

            Case TipoConsulta.SecuenciasPorSurtirDestino
                ' Both secuencias options use the same builder and differ only in the text
                ' argument, "Surtido" here and "Vista" in the next case.
                Return _CreaCadenaConsultaSecuenciasPorSurtirDestino("Surtido")

            Case TipoConsulta.SecuenciasPorSurtirDestinoVista
                Return _CreaCadenaConsultaSecuenciasPorSurtirDestino("Vista")

            Case TipoConsulta.DetallesDeUnDocumento
                Return _CreaCadenaDetallesDeUnDocumento()

            Case TipoConsulta.DoctosAsignados
                Return _CreaCadenaDoctosAsignados()

            Case TipoConsulta.DoctosFalAsignacion
                Return _CreaCadenaDoctosFalAsignacion()

            Case TipoConsulta.DoctosProcesoNoEmb
                Return _CreaCadenaDoctosProcesoNoEmb()

            Case TipoConsulta.DoctosProcesoEmb
                Return _CreaCadenaDoctosProcesoEmb()

            Case TipoConsulta.DoctosFacturados
                Return _CreaCadenaDoctosFacturados()

            Case TipoConsulta.DiferenciaCierreEmbarque
                Return _CreaCadenaDiferenciaCierreEmbarque()

            Case TipoConsulta.ProductoPorSurtirEmbarque
                Return _CreaCadenaProductoPorSurtirEmbarque()

            Case TipoConsulta.ProductosPorSurtirPCEmbarque
                Return _CreaCadenaProductosPorSurtirPCEmbarque()

            Case TipoConsulta.DetallesDeUnDocumentoConEmbarque
                Return _CreaCadenaDetallesDeUnDocumentoConEmbarque()

            Case TipoConsulta.DetallesDeUnDocumentoSinEmbarqueParaCancelar
                Return _CreaCadenaDetallesDeUnDocumentoSinEmbarqueParaCancelar()

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoConAnden
                ' For each producto family the numeric argument follows the name suffix: 1 for
                ' ConAnden, 2 for SinAnden and 3 for EnAnden. The PorPeriodo options go to a
                ' separate builder with the same 1, 2, 3 pattern.
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoRequerido(1)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoSinAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoRequerido(2)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoEnAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoRequerido(3)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoPorPeriodoConAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoRequeridoPorPeriodo(1)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoPorPeriodoSinAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoRequeridoPorPeriodo(2)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoPorPeriodoEnAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoRequeridoPorPeriodo(3)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoConAnden
                ' These Surtido options call the Requerido builders with the same arguments as the
                ' matching Requerido options, so each pair returns identical SQL. Consumo and
                ' Ajuste further down have their own builders.
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoRequerido(1)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoSinAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoRequerido(2)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoEnAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoRequerido(3)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoPorPeriodoConAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoRequeridoPorPeriodo(1)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoPorPeriodoSinAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoRequeridoPorPeriodo(2)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoPorPeriodoEnAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoRequeridoPorPeriodo(3)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoConsumoConAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoConsumo(1)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoConsumoSinAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoConsumo(2)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoConsumoEnAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoConsumo(3)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoConsumoPorPeriodoConAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoConsumoPorPeriodo(1)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoConsumoPorPeriodoSinAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoConsumoPorPeriodo(2)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoConsumoPorPeriodoEnAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoConsumoPorPeriodo(3)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoAjusteConAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoAjuste(1)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoAjusteSinAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoAjuste(2)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoAjusteEnAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoAjuste(3)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoAjustePorPeriodoConAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoAjustePorPeriodo(1)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoAjustePorPeriodoSinAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoAjustePorPeriodo(2)

            Case TipoConsulta.DetallesDeUnDocumentoPorProductoAjustePorPeriodoEnAnden
                Return _CreaCadenaDetallesDeUnDocumentoPorProductoAjustePorPeriodo(3)

            Case TipoConsulta.DetallesDeUnDocumentoCancelados
                Return _CreaCadenaDetallesDeUnDocumentoCancelados()

            Case TipoConsulta.EmbarquesPorSurtirse
                Return _CreaCadenaEmbarquesPorSurtirse()

            Case TipoConsulta.DocumentosVencidos
                Return _CreaCadenaDocumentosVencidos()

            Case TipoConsulta.GuiaDetalleEmbarque
                ' The subproject comes from the session's "Cia" value. Only the two listed names
                ' get the Elvovia variant, called with empty strings and False; every other value
                ' uses the general query.
                Dim Valores As String = Common_Class.ObtieneSubProyecto(CStr(Web.HttpContext.Current.Session("Cia")))
                If Valores = "ELVOVIA" OrElse Valores = "Talnerex" Then
                    Return _CreaCadenaGuiaDetalleEmbarqueElvovia("", "", False)
                Else
                    Return _CreaCadenaGuiaDetalleEmbarque()
                End If

            Case TipoConsulta.LibSurtidoConsolidado
                Return _CreaCadenaLibSurtidoConsolidado()

            Case TipoConsulta.EmbarquesDocumento
                Return _CreaCadenaEmbarquesDocumento()

            Case TipoConsulta.DetalleSurtido
                Return _CreaCadenaDetalleSurtido()

            Case TipoConsulta.EtiquetaMaestra
                Return _CreaCadenaEtiquetaMaestra()

            Case TipoConsulta.MaximoDetalle
                ' Built inline rather than by a builder. Single quotes in the document ID are
                ' doubled so the value stays inside the quoted literal. For example, O'Neil
                ' becomes 'O''Neil'. The maximum is aliased IDDetalleSalida so callers read it as
                ' a DataSet column, while _maxDetalle runs a similar query as a single scalar.
                Return " select max(iddetallesalida) as IDDetalleSalida from detallesalida where iddocumentosalida ='" & Replace(IDDocumentoSalida, "'", "''") & "'"

            Case TipoConsulta.DetallesSurtidoPorTraspaso
                Return _CreaCadenaSurtidosPorTraspaso()

            Case TipoConsulta.ObtineDocumentoEmbarqueOriginal
                Return _CreaCadenaConsultaDocumentoCamionRemision()

        End Select
    End Function
#End Region

#Region "Metodos Base de Datos"
    ''' <summary>
    ''' Runs the SQL for the chosen option and names the resulting table "DetalleSalida". The
    ''' connection is chosen in a fixed order: Comando when _EsTransaccion is set, even if
    ''' _ConConexion is also set, then the open Conexion, and otherwise the database object's own
    ''' connection. Sql is typed Object, so SeleccionaDB, Err and ErrorStr are bound at run time.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim Sql As Object = TipoDB("strConnSQL")
        Dim Cnn As String = _CreaCadenaConsulta(OpcionConsulta)

        If _EsTransaccion Then
            _Selecciona = CType(Sql.SeleccionaDB(Cnn, "DetalleSalida", Comando), DataSet)
        ElseIf _ConConexion Then
            _Selecciona = CType(Sql.SeleccionaDB(Cnn, "DetalleSalida", Conexion), DataSet)
        Else : _Selecciona = CType(Sql.SeleccionaDB(Cnn, "DetalleSalida"), DataSet)
        End If

        ' The error state is copied after every call, successful or not, so it replaces whatever
        ' an earlier operation left in _Err and _ErrorStr.
        _Err = Sql.Err
        _ErrorStr = Sql.ErrorStr
    End Function

    ''' <summary>
    ''' Returns the highest IDDetalleSalida stored for the current document. CampoDB gives the
    ''' single field as text, and Val reads its leading number. For example "7" becomes 7, and text
    ''' with no leading number becomes 0.
    ''' </summary>
    Private Function _maxDetalle() As Long
        Dim Str As String
        Dim Sql As Object = TipoDB("strConnSQL")

        Dim Cadena As String = "Select Max(IDDetalleSalida) From DetalleSalida"
        Cadena &= " WHERE IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"

        ' Only the transaction flag is checked here, so outside a transaction this query ignores
        ' any Conexion set through _ConConexion, unlike _Selecciona.
        If _EsTransaccion Then
            Str = CStr(Sql.CampoDB(Cadena, Comando))
        Else : Str = CStr(Sql.CampoDB(Cadena))
        End If

        ' CLng converts the Double from Val to Long, rounding any fraction to the nearest whole
        ' number.
        _maxDetalle = CLng(Val(Str))

        _Err = Sql.Err
        _ErrorStr = Sql.ErrorStr
    End Function

    ''' <summary>
    ''' Returns the highest IDSubDetalleSalida within one detail, so the filter needs both the
    ''' document and the detail number. For example, document A1 and detail 3 give the filter WHERE
    ''' IDDocumentoSalida = 'A1' AND IDDetalleSalida = 3.
    ''' </summary>
    Private Function _maxSubDetalle() As Long
        Dim Str As String
        Dim Sql As Object = TipoDB("strConnSQL")

        Dim Cadena As String = "Select Max(IDSubDetalleSalida) FROM DetalleSalida"
        Cadena &= " WHERE IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        ' IDDetalleSalida is numeric and is appended without quotes. Only the text key goes
        ' through the quote doubling.
        Cadena &= " AND IDDetalleSalida = " & IDDetalleSalida.ToString()

        ' Same connection choice as _maxDetalle: the transaction command or the default
        ' connection, never Conexion.
        If _EsTransaccion Then
            Str = CStr(Sql.CampoDB(Cadena, Comando))
        Else : Str = CStr(Sql.CampoDB(Cadena))
        End If

        ' Same text-to-number step as _maxDetalle. The result is 0 when the field text has no
        ' leading number.
        _maxSubDetalle = CLng(Val(Str))

        _Err = Sql.Err
        _ErrorStr = Sql.ErrorStr
    End Function

#End Region

#Region "Metodos Internos"
    ''' <summary>
    ''' Reads a single detail row by document, detail and subdetail number. The row carries the
    ''' display names of its company, product, container type, cancellation reason and each status,
    ''' so callers don't need separate lookups.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim Sql As Object = TipoDB("strConnSQL")

        CadenaOuter()

        ' Columns without a table prefix, such as Lote or CantidadRequerida, work only while no
        ' joined table has a column of the same name. Otherwise SQL Server rejects the query as
        ' ambiguous.
        Dim Cadena As String = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,DS.IDCompania,"
        Cadena &= " C.Nombre NombreCompania,DS.IDProducto,Pr.Nombre NombreProducto,DS.IDTipoContenedor,"
        Cadena &= " TC.Nombre NombreTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto,DS.IDMotivoCancelacion,"
        Cadena &= " MC.Nombre NombreMotivoCancelacion,DS.IDEstadoCalidad,ECal.Nombre NombreEstadoCalidad,"
        Cadena &= " DS.IDEstadoAsignacion,EA.Nombre NombreEstadoAsignacion,DS.IDEstadoSurtido,"
        Cadena &= " ES.Nombre NombreEstadoSurtido,DS.IDEstadoEmpaque,EE.Nombre NombreEstadoEmpaque,"
        Cadena &= " DS.IDEstadoCarga,EC.Nombre NombreEstadoCarga,DS.IDProcedencia,P.Nombre NombreProcedencia,"
        Cadena &= " IDEmbarque,IDDetalleEmbarque,SecuenciaCarga,CantidadImportada,CantidadRequerida,CantidadAsignada,"
        Cadena &= " CantidadXPresurtir,CantidadPresurtida,CantidadSurtida,CantidadEmpacada,CantidadCargada,"
        Cadena &= " DS.EtiquetaMaestra,DS.Observacion, DS.Nota1, DS.Nota2"
        ' Compania and Producto are inner joins, so a detail whose company or product row is
        ' missing returns no row at all. The other lookups are left outer joins, so a missing
        ' status or reason only leaves its Nombre column NULL.
        Cadena &= " FROM DetalleSalida AS DS INNER JOIN"
        Cadena &= " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"
        ' Products are matched on both company and product ID, so the same IDProducto under
        ' another company is never joined.
        Cadena &= " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN"
        Cadena &= " TipoContenedor AS TC ON DS.IDTipoContenedor = TC.IDTipoContenedor LEFT OUTER JOIN"
        Cadena &= " MotivoCancelacion AS MC ON DS.IDMotivoCancelacion = MC.IDMotivoCancelacion LEFT OUTER JOIN"
        Cadena &= " EstadoCalidad AS ECal ON DS.IDEstadoCalidad = ECal.IDEstadoCalidad LEFT OUTER JOIN"
        Cadena &= " EstadoAsignacion AS EA ON DS.IDEstadoAsignacion = EA.IDEstadoAsignacion LEFT OUTER JOIN"
        Cadena &= " EstadoSurtido AS ES ON DS.IDEstadoSurtido = ES.IDEstadoSurtido LEFT OUTER JOIN"
        Cadena &= " EstadoEmpaque AS EE ON DS.IDEstadoEmpaque = EE.IDEstadoEmpaque LEFT OUTER JOIN"
        Cadena &= " EstadoCarga AS EC ON DS.IDEstadoCarga = EC.IDEstadoCarga LEFT OUTER JOIN"
        Cadena &= " Procedencia AS P ON DS.IDProcedencia = P.IDProcedencia"
        Cadena &= " WHERE DS.IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"    ' Va seleccionar sólo los detalles que pertenecen al pasado documento
        ' The two numeric key parts are appended unquoted through ToString, as in _maxSubDetalle.
        Cadena &= " AND DS.IDDetalleSalida = " & IDDetalleSalida.ToString()
        Cadena &= " AND DS.IDSubDetalleSalida = " & IDSubDetalleSalida.ToString()

        ' Same connection precedence as _Selecciona: the transaction command first, then the open
        ' connection, then the default one.
        If _EsTransaccion Then
            _SeleccionaLlave = CType(Sql.SeleccionaDB(Cadena, "DetalleSalida", Comando), DataSet)
        ElseIf _ConConexion Then
            _SeleccionaLlave = CType(Sql.SeleccionaDB(Cadena, "DetalleSalida", Conexion), DataSet)
        Else : _SeleccionaLlave = CType(Sql.SeleccionaDB(Cadena, "DetalleSalida"), DataSet)
        End If

        ' The error state is copied after the query runs, whether or not it succeeded.
        _Err = Sql.Err
        _ErrorStr = Sql.ErrorStr
    End Function
#End Region

End Class
