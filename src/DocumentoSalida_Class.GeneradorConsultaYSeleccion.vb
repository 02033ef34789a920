' Builds SQL text for queries on outgoing documents, runs it through the helper returned by
' TipoDB("strConnSQL") and returns the rows as a DataSet whose table is named "DocumentoSalida".
' _CreaCadenaConsulta turns a TipoConsulta into query text that _Selecciona runs, while the dock,
' key and search readers build their own text. Every reader picks its route the same way: the
' shared Comando when _EsTransaccion is set, else the shared Conexion when _ConConexion is set,
' else the overload given neither. After each call the helper's Err and ErrorStr are copied into
' _Err and _ErrorStr, so callers read them once the method returns. Search ordering goes through
' _IdentificadorOrden and _DireccionOrden before reaching ORDER BY.
Partial Public Class DocumentoSalida_Class
    Inherits EntidadGenerica_Class
#Region " Atributos "

#End Region

#Region " Metodos "


#Region " Metodos reservados para consultar datos en la base SQL "
    ''' <summary>
    ''' Maps each query kind to the builder that writes its text. The Select Case has no Case Else,
    ''' so a kind not listed leaves strConsulta unassigned and the function returns Nothing.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal TipoConsulta As TipoConsulta) As String

        ' Computed once, before the branch, and handed to each builder that takes an outer-join
        ' fragment, even when the chosen kind never uses it.
        Dim str_Outer As String = CadenaOuter()
        Dim strConsulta As String
        Select Case TipoConsulta
            Case TipoConsulta.AsignaExistencias
                strConsulta = _AsignaExistencias()
            Case TipoConsulta.PorEmbarcar
                strConsulta = _PorEmbarcar()
            Case TipoConsulta.PorEmbarcarPrimeroCalificarDocumento
                strConsulta = _PorEmbarcarPrimeroCalificarDocumento()
            Case TipoConsulta.EnEmbarque
                strConsulta = _EnEmbarque()
            Case TipoConsulta.DesAsignaExistencias
                strConsulta = _CreaCadenaDesAsignaExistencia()
            Case TipoConsulta.TotalDoctos
                strConsulta = _CreaCadenaTotalDoctos()
            Case TipoConsulta.DoctosAsignados
                strConsulta = _CreaCadenaDoctosAsignados()
            Case TipoConsulta.DoctosFalAsignacion
                strConsulta = _CreaCadenaDoctosFalAsignacion()
            Case TipoConsulta.DoctosProcesoNoEmb
                strConsulta = _CreaCadenaDoctosProcesoNoEmb()
            Case TipoConsulta.DoctosProcesoEmb
                strConsulta = _CreaCadenaDoctosProcesoEmb()
            Case TipoConsulta.DoctosFacturados
                strConsulta = _CreaCadenaDoctosFacturados()
            Case TipoConsulta.EmbarquesPorSurtirse
                strConsulta = _CreaCadenaEmbarquesPorSurtirse()
            Case TipoConsulta.DoctosFalAsignacionConFecha
                ' The plain and Historico variants of each late-assignment query share one builder
                ' and differ only in the Boolean. This case passes False, and the matching
                ' Historico case below passes True.
                strConsulta = _CreaCadenaDoctosFalAsignacionConFecha(False, str_Outer)
            Case TipoConsulta.DoctosFalAsignacionConFechaConsolDestino
                strConsulta = _CreaCadenaDoctosFalAsignacionConFechaConsolDestino(False, str_Outer)
            Case TipoConsulta.DoctosFalAsignacionConFechaConsolProducto
                strConsulta = _CreaCadenaDoctosFalAsignacionConFechaConsolProducto(False, str_Outer)
            Case TipoConsulta.DoctosFalAsignacionConFechaHistorico
                strConsulta = _CreaCadenaDoctosFalAsignacionConFecha(True, str_Outer)
            Case TipoConsulta.DoctosFalAsignacionConFechaConsolDestinoHistorico
                strConsulta = _CreaCadenaDoctosFalAsignacionConFechaConsolDestino(True, str_Outer)
            Case TipoConsulta.DoctosFalAsignacionConFechaConsolProductoHistorico
                strConsulta = _CreaCadenaDoctosFalAsignacionConFechaConsolProducto(True, str_Outer)
            ' These seven grouping kinds all share one builder. It receives the kind itself so it
            ' can choose the grouping, rather than each kind having its own method.
            Case _
                TipoConsulta.SeleccionaTotalDoctosAgrupadoDocto, _
                TipoConsulta.SeleccionaTotalDoctosDetalleAgrupadoDetalle, _
                TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigen, _
                TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigenProducto, _
                TipoConsulta.SeleccionaTotalDoctosAgrupadoDestino, _
                TipoConsulta.SeleccionaTotalDoctosAgrupadoDestinoProducto, _
                TipoConsulta.SeleccionaTotalDoctosAgrupadoProducto
                strConsulta = _CreaCadenaTotalDoctos(TipoConsulta, str_Outer)
            ' The E-suffixed counterparts of the grouping kinds go to a separate builder, again
            ' passing the kind through.
            Case _
                TipoConsulta.SeleccionaTotalDoctosAgrupadoDoctoE, _
                TipoConsulta.SeleccionaTotalDoctosDetalleAgrupadoDetalleE, _
                TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigenE, _
                TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigenProductoE, _
                TipoConsulta.SeleccionaTotalDoctosAgrupadoDestinoE, _
                TipoConsulta.SeleccionaTotalDoctosAgrupadoDestinoProductoE, _
                TipoConsulta.SeleccionaTotalDoctosAgrupadoProductoE
                strConsulta = _CreaCadenaTotalDoctosE(TipoConsulta, str_Outer)
            Case TipoConsulta.SeleccionaDocumentosEnEmbarqueSinCerrar
                strConsulta = _CreaCadenaSeleccionaDocumentosEnEmbarqueSinCerrar(str_Outer)
            Case TipoConsulta.SeleccionaDocumentosEnEmbarqueSinCerrarConEquipo
                strConsulta = _CreaCadenaSeleccionaDocumentosEnEmbarqueSinCerrarConEquipo(str_Outer)
            Case TipoConsulta.SeleccionaDocumentosAlMenosCerrado
                strConsulta = _CreaCadenaSeleccionaDocumentosAlMenosCerrado(str_Outer)
            Case TipoConsulta.SeleccionaPorDocumentoReferencia
                strConsulta = _CreaCadenaSeleccionaPorDocumentoReferencia(str_Outer)
            Case TipoConsulta.SeleccionaPorEmbarque
                strConsulta = _CreaCadenaSeleccionaPorEmbarque(str_Outer)
            Case TipoConsulta.SeleccionaDocumentosSinEmbarqueSinCerrarConEquipo
                strConsulta = _CreaCadenaSeleccionaDocumentosSinEmbarqueSinCerrarConEquipo(str_Outer)
            Case TipoConsulta.SeleccionaDocumentosSinEmbarqueSinCerrarConAnden
                strConsulta = _CreaCadenaSeleccionaDocumentosSinEmbarqueSinCerrarConAnden(str_Outer)
            Case TipoConsulta.SeleccionaDocumentosPorSurtir
                strConsulta = _CreaCadenaSeleccionaDocumentosPorSurtir()
            Case TipoConsulta.SeleccionaDocumentosEnEmbarqueLiberadosSinCerrar
                strConsulta = _CreaCadenaSeleccionaDocumentosEnEmbarqueLiberadosSinCerrar(CadenaOuter())
            Case TipoConsulta.AndenRemision
                ' Joins on both IDAnden and IDBodega, so a dock number only matches rows in the
                ' same warehouse. The result is the dock id and name linked to the current
                ' document.
                strConsulta = "SELECT AN.IDAnden,AN.Nombre FROM anden AS AN inner join AndenDoctoSalida AS ANS on "
                strConsulta &= " AN.IDAnden = ANS.IDAnden and AN.IDBodega = ANS.IDBodega"
                ' Single quotes are doubled so the id stays inside the SQL string literal, e.g.
                ' O'Hara becomes 'O''Hara'.
                strConsulta &= " where IdDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"

        End Select

        Return strConsulta


    End Function


    ''' <summary>
    ''' Runs whichever query _CreaCadenaConsulta produces for OpcionConsulta. A kind with no text
    ''' yields Nothing as the query passed on.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        'Regresa Todos los Campos de la tabla DocumentoSalida
        Dim dtsDatosTabla As DataSet

        Dim SQLConn = TipoDB("strConnSQL")
        Dim Qry As String

        Qry = _CreaCadenaConsulta(OpcionConsulta)

        ' Inside a transaction the query must go through Comando so it shares the transaction.
        ' Otherwise an open Conexion is reused when one is flagged.
        If _EsTransaccion Then
            dtsDatosTabla = SQLConn.SeleccionaDB(Qry, "DocumentoSalida", Comando)
        Else
            If _ConConexion Then
                dtsDatosTabla = SQLConn.SeleccionaDB(Qry, "DocumentoSalida", Conexion)
            Else
                dtsDatosTabla = SQLConn.SeleccionaDB(Qry, "DocumentoSalida")
            End If
        End If

        ' Errors are not thrown here. The helper's status is copied so the caller can inspect _Err
        ' and _ErrorStr after the call.
        _Err = SQLConn.Err
        _ErrorStr = SQLConn.ErrorStr

        Return dtsDatosTabla
    End Function

    ''' <summary>
    ''' Lists each document assigned to the given dock, with its CargaCamion value and type,
    ''' reference and destination. Both joins also match IDBodega, so dock, assignment and document
    ''' must share a warehouse.
    ''' </summary>
    Private Function _SeleccionaAndenCargaRemision(ByVal IDAnden As Long) As DataSet
        Dim DTS As DataSet

        Dim SqlConn = TipoDB("strConnSQL")
        Dim Qry As String = " SELECT "

        Qry &= "    AN.IDAnden, AN.Nombre, ANS.IDDocumentoSalida, ANS.CargaCamion, "
        Qry &= "    DS.IDTipoSalida, DS.DocumentoReferencia,DS.IDDestino "
        Qry &= " FROM "
        Qry &= "    Anden AN Inner join AndenDoctoSalida AS ANS on "
        Qry &= "       AN.IDAnden = ANS.IDAnden and "
        Qry &= "       AN.IDBodega = ANS.IDBodega "
        Qry &= "    Inner join DocumentoSalida AS DS on  "
        Qry &= "       DS.IdDocumentoSalida = ANS.IDDocumentoSalida and "
        Qry &= "       DS.IDBodega = ANS.IDBodega "
        Qry &= " Where "
        ' IDAnden is a Long, so its text is only digits and a sign and needs no quoting.
        Qry &= "    AN.IDAnden = " & IDAnden.ToString


        If _EsTransaccion Then
            DTS = SqlConn.SeleccionaDB(Qry, "DocumentoSalida", Comando)
        Else
            If _ConConexion Then
                DTS = SqlConn.SeleccionaDB(Qry, "DocumentoSalida", Conexion)
            Else
                DTS = SqlConn.SeleccionaDB(Qry, "DocumentoSalida")
            End If
        End If
        _Err = SqlConn.Err
        _ErrorStr = SqlConn.ErrorStr

        Return DTS

    End Function


    ''' <summary>
    ''' Loads one document with the display names of its related catalogs. The INNER joins drop the
    ''' document if its Bodega, Compania, TipoSalida, Destino or TipoBackOrder row is missing.
    ''' Origen, Producto, Prioridad and ClienteDestino are LEFT joins, so their names come back null
    ''' when absent.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        'Regresa la llave de la tabla DocumentoSalida
        Dim dtsDatosTabla As DataSet

        Dim SQLConn = TipoDB("strConnSQL")
        Dim Qry As String = "SELECT  DS.IDDocumentoSalida, DS.IDBodega, B.Nombre AS NombreBodega, DS.IDCompania, C.Nombre AS NombreCompania, DS.IDTipoSalida, "
        Qry &= " TS.Nombre AS NombreTipoSalida, DS.IDDestino, D.Nombre AS NombreDestino, DS.IDOrigen, O.Nombre AS NombreOrigen, DS.IDProducto, "
        Qry &= " Pr.Nombre AS NombreProducto, DS.IDPrioridad, P.Nombre AS NombrePrioridad, DS.IDTipoBackOrder, TB.Nombre AS NombreTipoBackOrder, "
        Qry &= " DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Cantidad, DS.FechaCaducidad, DS.Observacion, "
        Qry &= " DS.Nota1, DS.Nota2, DS.IDClienteDestino, CD.Nombre AS NombreClienteDestino"
        Qry &= " FROM DocumentoSalida AS DS INNER JOIN"
        Qry &= " Bodega AS B ON DS.IDBodega = B.IDBodega INNER JOIN"
        Qry &= " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"
        Qry &= " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        Qry &= " Destino AS D ON DS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        Qry &= " Origen AS O ON DS.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        ' Products are keyed per company, so the join matches both IDCompania and IDProducto.
        Qry &= " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN"
        Qry &= " Prioridad AS P ON DS.IDPrioridad = P.IDPrioridad INNER JOIN"
        Qry &= " TipoBackOrder AS TB ON DS.IDTipoBackOrder = TB.IDTipoBackOrder LEFT OUTER JOIN"
        Qry &= " ClienteDestino AS CD ON DS.IDClienteDestino = CD.IDClienteDestino"
        Qry &= " WHERE DS.IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"

        If _EsTransaccion Then
            dtsDatosTabla = SQLConn.SeleccionaDB(Qry, "DocumentoSalida", Comando)
        Else
            If _ConConexion Then
                dtsDatosTabla = SQLConn.SeleccionaDB(Qry, "DocumentoSalida", Conexion)
            Else
                dtsDatosTabla = SQLConn.SeleccionaDB(Qry, "DocumentoSalida")
            End If
        End If

        _Err = SQLConn.Err
        _ErrorStr = SQLConn.ErrorStr

        Return dtsDatosTabla
    End Function

    ''' <summary>
    ''' Searches documents with the same columns as _SeleccionaLlave except the ClienteDestino ones.
    ''' Optional warehouse, company and field filters are applied, then an ordering.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        'Regresa el resultado de la busqueda de la tabla DocumentoSalida
        Dim dtsDatosTabla As DataSet

        Dim SQLConn = TipoDB("strConnSQL")
        Dim Qry As String = "SELECT DS.IDDocumentoSalida, DS.IDBodega, B.Nombre AS NombreBodega, DS.IDCompania, C.Nombre AS NombreCompania, DS.IDTipoSalida, "
        Qry &= " TS.Nombre AS NombreTipoSalida, DS.IDDestino, D.Nombre AS NombreDestino, DS.IDOrigen, O.Nombre AS NombreOrigen, DS.IDProducto, "
        Qry &= " Pr.Nombre AS NombreProducto, DS.IDPrioridad, P.Nombre AS NombrePrioridad, DS.IDTipoBackOrder, TB.Nombre AS NombreTipoBackOrder, "
        Qry &= " DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Cantidad, DS.FechaCaducidad, DS.Observacion, "
        Qry &= " DS.Nota1, DS.Nota2"
        Qry &= " FROM DocumentoSalida AS DS INNER JOIN"
        Qry &= " Bodega AS B ON DS.IDBodega = B.IDBodega INNER JOIN"
        Qry &= " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"
        Qry &= " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        Qry &= " Destino AS D ON DS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        Qry &= " Origen AS O ON DS.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        Qry &= " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN"
        Qry &= " Prioridad AS P ON DS.IDPrioridad = P.IDPrioridad INNER JOIN"
        Qry &= " TipoBackOrder AS TB ON DS.IDTipoBackOrder = TB.IDTipoBackOrder"
        ' The always-true condition lets every later filter start with AND, whichever of them are
        ' present.
        Qry &= " WHERE 1 = 1"
        ' Zero means no filter, so a search with IDBodega = 0 spans all warehouses.
        If IDBodega <> 0 Then Qry &= " AND DS.IDBodega = " & IDBodega.ToString
        If IDCompania <> 0 Then Qry &= " AND DS.IDCompania = " & IDCompania.ToString

        ' Only one field filter applies, chosen by CampoBusca. An unlisted or empty CampoBusca
        ' adds none. The LIKE cases are prefix matches, e.g. ValorBusca "AB" matches "AB123" but
        ' not "XAB".
        Select Case CampoBusca
            Case "IDDocumentoSalida"
                Qry &= " AND DS.IDDocumentoSalida LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoSalida"
                ' Val reads the leading number, e.g. "12abc" gives 12 and "abc" gives 0. Invariant
                ' culture keeps the decimal separator a dot in the SQL.
                Qry &= " AND DS.IDTipoSalida = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "TipoSalida"
                Qry &= " AND TS.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDDestino"
                Qry &= " AND DS.IDDestino LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Destino"
                Qry &= " AND D.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDOrigen"
                Qry &= " AND DS.IDOrigen LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia"
                Qry &= " AND DS.DocumentoReferencia LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        ' In VB, comparing a String to Nothing with = is also true for "", so a blank field or
        ' direction falls back to ordering by IDDocumentoSalida.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Qry &= " ORDER BY IDDocumentoSalida"
        Else
            ' The field is rewritten as bracketed identifiers and the direction reduced to ASC or
            ' DESC, so neither value reaches the SQL as raw text.
            Qry &= " ORDER BY " & _IdentificadorOrden(CampoOrdena) & " " & _DireccionOrden(TipoOrdena)
        End If

        If _EsTransaccion Then
            dtsDatosTabla = SQLConn.SeleccionaDB(Qry, "DocumentoSalida", Comando)
        Else
            If _ConConexion Then
                dtsDatosTabla = SQLConn.SeleccionaDB(Qry, "DocumentoSalida", Conexion)
            Else
                dtsDatosTabla = SQLConn.SeleccionaDB(Qry, "DocumentoSalida")
            End If
        End If

        _Err = SQLConn.Err
        _ErrorStr = SQLConn.ErrorStr

        Return dtsDatosTabla
    End Function

    ''' <summary>
    ''' Splits the name on dots and brackets each part, removing an existing outer pair first so it
    ''' is not doubled. Any remaining ] is doubled. "DS.Fecha" becomes "[DS].[Fecha]", "[DS].Nombre"
    ''' becomes "[DS].[Nombre]" and "a]b" becomes "[a]]b]". A blank part, as in "DS..X", becomes [].
    ''' </summary>
    Private Function _IdentificadorOrden(ByVal Campo As String) As String
        Dim partes() As String = Campo.Trim().Split("."c)
        For i As Integer = 0 To partes.Length - 1
            Dim parte As String = partes(i).Trim()
            If parte.StartsWith("[") AndAlso parte.EndsWith("]") AndAlso parte.Length >= 2 Then
                parte = parte.Substring(1, parte.Length - 2)
            End If
            partes(i) = "[" & parte.Replace("]", "]]") & "]"
        Next
        Return String.Join(".", partes)
    End Function

    ''' <summary>
    ''' Trimmed, case-insensitive: "desc " gives DESC, while any other text, such as "down", gives
    ''' ASC.
    ''' </summary>
    Private Function _DireccionOrden(ByVal Direccion As String) As String
        If String.Equals(Direccion.Trim(), "DESC", StringComparison.OrdinalIgnoreCase) Then
            Return "DESC"
        End If
        Return "ASC"
    End Function
#End Region

#End Region

End Class
