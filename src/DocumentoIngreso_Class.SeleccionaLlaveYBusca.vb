' Builds and runs read-only SQL queries for ingress documents, joining each DocumentoIngreso row
' to its catalog tables so names come back alongside IDs. One query fetches a single document by
' key, one filters by warehouse, company and a chosen search field, and one lists documents still
' open for appointment scheduling. All three take their parameters from the entity's own
' properties and run through the connection object returned by TipoDB. Each copies that
' connection's Err and ErrorStr into the entity, so callers check those after the call. When
' _EsTransaccion is set, each query runs on Me.Comando instead of a command of its own.
Partial Public Class DocumentoIngreso_Class
    Inherits EntidadGenerica_Class

#Region "[Propiedades]"

#End Region

#Region "[Selecciona un Registro]"

    ''' <summary>
    ''' Returns the document whose IDDocumentoIngreso equals the current property, in a table named
    ''' DocumentoIngreso. Unlike the two search queries, it also returns DocumentoAlternativo and
    ''' applies no ordering.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        ' objConn is declared without a type, so every call made on it is late bound.
        Dim objConn

        objConn = TipoDB("strConnSQL")

        Dim strSql As String

            ' The inner joins mean a document is not returned if any of its catalog IDs has no
            ' matching row in the joined table. The left join to Destino keeps documents without a
            ' destination and leaves NombreDestino null.
            strSql = "SELECT  DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
            strSql &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
            strSql &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
            strSql &= " DI.DocumentoAlternativo, DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2"
            strSql &= " FROM DocumentoIngreso AS DI INNER JOIN"
            strSql &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
            strSql &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
            strSql &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
            strSql &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
            strSql &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
            strSql &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
            strSql &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
            strSql &= " Destino AS D ON DI.IDDestino = D.IDDestino"
            ' Single quotes in the key are doubled, so O'Neil becomes O''Neil and stays inside the
            ' quoted literal.
            strSql &= " WHERE DI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"

        Dim dtsTemporal As DataSet
        ' During a transaction, the entity's Comando is handed to SeleccionaDB so this select
        ' shares it.
        If _EsTransaccion Then
                dtsTemporal = objConn.SeleccionaDB(strSql, "DocumentoIngreso", Me.Comando)
        Else
                dtsTemporal = objConn.SeleccionaDB(strSql, "DocumentoIngreso")
        End If

        ' Error state is copied even when the query succeeds, so the entity's previous Err and
        ' ErrorStr are replaced by the connection's current values.
        Me._Err = objConn.Err
        Me._ErrorStr = objConn.ErrorStr

        Return dtsTemporal

    End Function

#End Region

#Region "[Buscar]"

    ''' <summary>
    ''' Search query: optional warehouse and company filters, at most one CampoBusca filter, then
    ''' the ORDER BY built by _OrdenSql.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim objConn

        objConn = TipoDB("strConnSQL")

        Dim strSql As String

        strSql = "SELECT  DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        strSql &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        strSql &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        strSql &= " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2"
        strSql &= " FROM DocumentoIngreso AS DI INNER JOIN"
        strSql &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        strSql &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        strSql &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSql &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        strSql &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        strSql &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        strSql &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        strSql &= " Destino AS D ON DI.IDDestino = D.IDDestino"
        ' The always-true condition lets each optional filter below start with AND, whichever
        ' combination is applied.
        strSql &= " WHERE 1 = 1"

        ' Zero means no filter, so a search with IDBodega = 0 spans all warehouses; IDCompania = 0
        ' works the same way.
        If Me.IDBodega <> 0 Then
            strSql &= " AND DI.IDBodega = " & IDBodega.ToString
        End If

        If Me.IDCompania <> 0 Then
            strSql &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        'Propiedades Reservadas:
        'NroPagina; CantPorPagina; CampoBusca; ValorBusca; CampoOrdena; TipoOrdena 

        Select Case Me.CampoBusca
            ' A CampoBusca value not listed here adds no filter. ID fields compared numerically go
            ' through Val, which reads leading digits: "12abc" gives 12 and "abc" gives 0. Name
            ' fields use a prefix LIKE, so "Cen" matches "Central".
            Case "IDDocumentoIngreso"
                strSql &= " AND IDDocumentoIngreso LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDBodega"
                strSql &= " AND DI.IDBodega= " & Val(Me.ValorBusca)
            Case "Bodega"
                strSql &= " AND B.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDTipoIngreso"
                strSql &= " AND DI.IDTipoIngreso= " & Val(Me.ValorBusca)
            Case "TipoIngreso"
                strSql &= " AND TI.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDEstadoIngreso"
                strSql &= " AND DI.IDEstadoIngreso= " & Val(Me.ValorBusca)
            Case "EstadoIngreso"
                strSql &= " AND EI.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDOrigen"
                ' IDOrigen is matched as a quoted text prefix, unlike IDBodega, IDTipoIngreso and
                ' IDEstadoIngreso, which go through Val.
                strSql &= " AND DI.IDOrigen LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "Origen"
                strSql &= " AND O.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia"
                strSql &= " AND DocumentoReferencia LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        End Select

        ' Sorting is appended after every filter.
        strSql &= " ORDER BY " & _OrdenSql()

        Dim dtsTemporal As DataSet
        If _EsTransaccion Then
            dtsTemporal = objConn.SeleccionaDB(strSql, "DocumentoIngreso", Me.Comando)
        Else
            dtsTemporal = objConn.SeleccionaDB(strSql, "DocumentoIngreso")
        End If

        Me._Err = objConn.Err
        Me._ErrorStr = objConn.ErrorStr

        Return dtsTemporal

    End Function

#End Region

#Region "[Buscar para Programar Citas]"

    ''' <summary>
    ''' Lists documents of the current IDOrigen whose configuration uses the appointment module, in
    ''' state 1 or 2, and not yet present in CitaDoctoIngreso or RecepcionDoctoIngreso. It also
    ''' applies the search filters, per-user exclusions and an optional date range.
    ''' </summary>
    Private Function _SeleccionaBuscaPendientesSinAndenConModCita() As DataSet

        Dim objConn

        objConn = TipoDB("strConnSQL")

        Dim strSql As String
        '(DI.IDEstadoIngreso = 1 OR DI.IDEstadoIngreso = 2) -> Estado Pendiente o Programado
        'ConfI.AplicaModuloCitas = 'SI' -> Si se aplica Modulo Citas
        strSql = "SELECT DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        strSql &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        strSql &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        strSql &= " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, ConfI.AplicaModuloCitas"
        strSql &= " FROM DocumentoIngreso AS DI INNER JOIN"
        strSql &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        strSql &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        strSql &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSql &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        strSql &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        strSql &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        strSql &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        strSql &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        ' This inner join matches warehouse, company and ingress type together, so a document with
        ' no matching ConfiguracionIngreso row is dropped before the AplicaModuloCitas check.
        strSql &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
        strSql &= " WHERE 1 = 1"

        ' This filter is always applied, so IDOrigen must be set before calling; its string form
        ' is compared as quoted text.
        strSql &= " AND DI.IDOrigen='" + Replace(Me.IDOrigen.ToString, "'", "''") + "'"

        strSql &= " AND ConfI.AplicaModuloCitas = 'SI'"

        ' Estados “Pendiente” y “Programado”
        strSql &= " AND DI.IDEstadoIngreso IN (1,2)"

        ' Sin Andén
        strSql &= " AND DI.IDDocumentoIngreso NOT IN (SELECT IDDocumentoIngreso"
        ' The subquery excludes any document already linked to an appointment.
        strSql &= " FROM CitaDoctoIngreso)"

        ' Sin Finalizar
        strSql &= " AND DI.IDDocumentoIngreso NOT IN (SELECT IDDocumentoIngreso"
        ' Documents already recorded in RecepcionDoctoIngreso are excluded in the same way.
        strSql &= " FROM RecepcionDoctoIngreso)"

        If Me.IDBodega <> 0 Then
            strSql &= " AND DI.IDBodega = " & IDBodega.ToString
        End If

        If Me.IDCompania <> 0 Then
            strSql &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        ' And, not AndAlso, evaluates both comparisons. The exclusion applies only when both
        ' properties differ from Nothing.
        If Me.IDUsuario <> Nothing And Me.NombreVariable <> Nothing Then
            ' Removes documents whose ID is stored as Valor in this user's VariablesPC rows whose
            ' NombreVariable starts with the given name.
            strSql &= " AND DI.IDDocumentoIngreso NOT IN (SELECT Valor FROM VariablesPC"
            strSql &= " WHERE IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
            strSql &= " AND NombreVariable LIKE '" + Replace(NombreVariable, "'", "''") + "%')"
        End If

        'Fecha(Desde / Hasta):
        If Me.FechaInicio <> Nothing Then
            ' FormateaFecha's result is concatenated with no quotes around it, so it supplies the
            ' whole date literal. Both bounds are inclusive, and a property equal to Nothing
            ' leaves that side open.
            strSql &= " AND DI.FechaDocumento >= " & FormateaFecha(Me.FechaInicio)
        End If
        If Me.FechaFin <> Nothing Then
            strSql &= " AND DI.FechaDocumento <= " & FormateaFecha(Me.FechaFin)
        End If

        'Propiedades Reservadas:
        'NroPagina; CantPorPagina; CampoBusca; ValorBusca; CampoOrdena; TipoOrdena 

        Select Case Me.CampoBusca
            ' Same CampoBusca filters as _SeleccionaBusca, except that this case qualifies the
            ' column with DI.
            Case "IDDocumentoIngreso"
                strSql &= " AND DI.IDDocumentoIngreso LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDBodega"
                strSql &= " AND DI.IDBodega= " & Val(Me.ValorBusca)
            Case "Bodega"
                strSql &= " AND B.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDTipoIngreso"
                strSql &= " AND DI.IDTipoIngreso= " & Val(Me.ValorBusca)
            Case "TipoIngreso"
                strSql &= " AND TI.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDEstadoIngreso"
                strSql &= " AND DI.IDEstadoIngreso= " & Val(Me.ValorBusca)
            Case "EstadoIngreso"
                strSql &= " AND EI.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDOrigen"
                strSql &= " AND DI.IDOrigen LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "Origen"
                strSql &= " AND O.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia"
                strSql &= " AND DocumentoReferencia LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        End Select

        ' Sorting is appended after every filter, exactly as in _SeleccionaBusca.
        strSql &= " ORDER BY " & _OrdenSql()

        Dim dtsTemporal As DataSet
        If _EsTransaccion Then
            dtsTemporal = objConn.SeleccionaDB(strSql, "DocumentoIngreso", Me.Comando)
        Else
            dtsTemporal = objConn.SeleccionaDB(strSql, "DocumentoIngreso")
        End If

        Me._Err = objConn.Err
        Me._ErrorStr = objConn.ErrorStr

        Return dtsTemporal

    End Function

    ''' <summary>
    ''' Builds the ORDER BY body from CampoOrdena and TipoOrdena. Each comma-separated field is
    ''' split on dots, and each part is trimmed, stripped of outer brackets, rebracketed, and has
    ''' any inner ] doubled. Example: "DI.FechaDocumento, [B].Nombre" becomes
    ''' "[DI].[FechaDocumento], [B].[Nombre]", and "a]b" becomes "[a]]b]".
    ''' </summary>
    Private Function _OrdenSql() As String
        Dim columnas As New System.Collections.Generic.List(Of String)
        For Each campo As String In Convert.ToString(Me.CampoOrdena).Split(","c)
            Dim partes As New System.Collections.Generic.List(Of String)
            For Each parte As String In campo.Split("."c)
                partes.Add("[" & parte.Trim().TrimStart("["c).TrimEnd("]"c).Replace("]", "]]") & "]")
            Next
            columnas.Add(String.Join(".", partes.ToArray()))
        Next
        ' Direction is matched case-insensitively: "desc" becomes DESC, and anything other than
        ' ASC or DESC becomes empty, so the database default order applies.
        Dim direccion As String = Convert.ToString(Me.TipoOrdena).Trim().ToUpperInvariant()
        If direccion <> "ASC" AndAlso direccion <> "DESC" Then direccion = ""
        ' The direction is appended once, after the joined list, so with several columns it
        ' applies only to the last one. An empty direction leaves a trailing space, which SQL
        ' ignores.
        Return String.Join(", ", columnas.ToArray()) & " " & direccion
    End Function

#End Region

End Class
