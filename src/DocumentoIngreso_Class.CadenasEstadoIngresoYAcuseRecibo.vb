' Builds SQL SELECT statements as plain strings for the DocumentoIngreso table and its joined
' catalog, reception, appointment and task tables. The builders take their filter values from this
' instance's own properties, not from arguments, so callers must set IDBodega, IDCompania, the
' date fields, the IDs and the search or sort fields before calling one. Most builders add an
' optional condition only when its property differs from its default value. Text values are
' embedded as quoted literals with their single quotes doubled, while numeric IDs go in through
' ToString and dates through FormateaFecha. The report builders list the detail lines of one
' document from current, historical, total or transaction quantity tables, and _CreaAgrupadoDoctos
' returns only a GROUP BY clause chosen by an OpcionConsulta value.
Imports System.Data.SqlClient
Partial Public Class DocumentoIngreso_Class
    Inherits EntidadGenerica_Class

#Region " Metodos "

#Region "Creación de Cadenas SQL"

#Region "Creación Cadena para SELECT"


    ''' <summary>
    ''' Lists documents in state 1 or 2 that have both a transport reception and a transport
    ''' appointment, adding the reception state, reception ID and dock (IDAnden) plus the warehouse
    ''' configuration flags for the patio and appointment modules. All joins past Destino are INNER,
    ''' so a document with no ConfiguracionIngreso row for its warehouse, company and entry type, no
    ''' reception or no appointment does not appear. A document linked to two receptions and one
    ''' appointment comes back as two rows.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPendientesConAndenConModCitaConModPatio(ByVal cadOuter As String) As String

        Dim cadSQL As String

        cadSQL = "SELECT  DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, " _
                     & "DI.IDTipoIngreso, " _
                     & " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, " _
                     & "P.Nombre AS NombreProcedencia, DI.IDOrigen, " _
                     & " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, " _
                     & "D.Nombre AS NombreDestino, DI.DocumentoReferencia, " _
                     & " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, " _
                     & "ConfI.AplicaModuloPatios, ConfI.AplicaModuloCitas, R.IDEstadoRecepcion, " _
                     & " RDI.IDRecepcionTransporte, R.IDAnden"
        cadSQL = cadSQL & " FROM DocumentoIngreso AS DI INNER JOIN"
        cadSQL = cadSQL & " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        cadSQL = cadSQL & " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        cadSQL = cadSQL & " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        cadSQL = cadSQL & " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        cadSQL = cadSQL & " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        cadSQL = cadSQL & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        ' The LEFT OUTER JOIN on Destino keeps documents with no destination, with NombreDestino
        ' null; the later INNER JOINs match on DI columns, so they do not undo this.
        cadSQL = cadSQL & " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        cadSQL = cadSQL & " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        ' The configuration row is matched on the three-part key of warehouse, company and entry
        ' type.
        cadSQL = cadSQL & " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso INNER JOIN"
        cadSQL = cadSQL & " RecepcionDoctoIngreso AS RDI ON DI.IDDocumentoIngreso = RDI.IDDocumentoIngreso INNER JOIN"
        cadSQL = cadSQL & " RecepcionTransporte AS R ON RDI.IDRecepcionTransporte = R.IDRecepcionTransporte INNER JOIN"
        cadSQL = cadSQL & " CitaDoctoIngreso AS CDI ON DI.IDDocumentoIngreso = CDI.IDDocumentoIngreso INNER JOIN"
        cadSQL = cadSQL & " CitaTransporte AS CT ON CDI.IDCitaTransporte = CT.IDCitaTransporte"
        ' WHERE 1 = 1 lets every optional filter below start with AND, whichever of them are
        ' present.
        cadSQL = cadSQL & " WHERE 1 = 1"


        ' A zero warehouse or company ID means no filter on that column.
        If IDBodega <> 0 Then
            cadSQL = cadSQL & " AND DI.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> 0 Then
            cadSQL = cadSQL & " AND DI.IDCompania = " & IDCompania.ToString
        End If

        ' The state filter is always applied here, whatever the IDEstadoIngreso property holds.
        cadSQL = cadSQL & " AND DI.IDEstadoIngreso IN (1,2)"

        ' #12:00:00 AM# is the default Date value, so an unset FechaInicio or FechaFin adds no
        ' bound; in this builder both bound FechaDocumento, and both limits are inclusive.
        If FechaInicio <> #12:00:00 AM# Then
            cadSQL = cadSQL & " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicio)
        End If

        If FechaFin <> #12:00:00 AM# Then
            cadSQL = cadSQL & " AND DI.FechaDocumento <= " & FormateaFecha(FechaFin)
        End If

        ' In VB a string compared with Nothing is equal when it is empty, so an empty or unset
        ' appointment ID adds no condition. Doubling quotes keeps an embedded quote inside the
        ' literal, for example O'Brien is written as 'O''Brien'.
        If IDCitaTransporte <> Nothing Then
            cadSQL = cadSQL & " AND CT.IDCitaTransporte = '" & Replace(IDCitaTransporte, "'", "''") & "'"
        End If

        ' The default order applies when either sort property is empty, for example CampoOrdena
        ' "DI.FechaDocumento" with an empty TipoOrdena still sorts by document ID. Or is not
        ' short-circuit, so both properties are always read. CampoOrdena and TipoOrdena are
        ' appended as given, so they must hold a valid column expression and ASC or DESC.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadSQL = cadSQL & " ORDER BY DI.IDDocumentoIngreso"
        Else
            cadSQL = cadSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return cadSQL
    End Function

    ''' <summary>
    ''' Lists documents in state 1 or 2 that belong to the transport appointment in
    ''' IDCitaTransporte, without any reception join. The appointment condition is written straight
    ''' into the WHERE, so it is always present even when the property is empty, and the other
    ''' filters then follow with AND.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPendientesConCita(ByVal cadOuter As String) As String

        Dim cadSQL As String

        ' The constant 0 AS IDEstadoRecepcion keeps this column in the result although no
        ' reception table is joined, so readers that expect it from the reception-based query
        ' still find it.
        cadSQL = "SELECT DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, " _
                     & "DI.IDTipoIngreso, " _
                     & " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, " _
                     & "P.Nombre AS NombreProcedencia, DI.IDOrigen, " _
                     & " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, " _
                     & "D.Nombre AS NombreDestino, DI.DocumentoReferencia, " _
                     & " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, " _
                     & "ConfI.AplicaModuloCitas, " _
                     & " 0 AS IDEstadoRecepcion"
        cadSQL = cadSQL & " FROM DocumentoIngreso AS DI INNER JOIN"
        cadSQL = cadSQL & " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        cadSQL = cadSQL & " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        cadSQL = cadSQL & " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        cadSQL = cadSQL & " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        cadSQL = cadSQL & " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        cadSQL = cadSQL & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        cadSQL = cadSQL & " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        cadSQL = cadSQL & " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        cadSQL = cadSQL & " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso INNER JOIN"
        cadSQL = cadSQL & " CitaDoctoIngreso AS CDI ON DI.IDDocumentoIngreso = CDI.IDDocumentoIngreso INNER JOIN"
        cadSQL = cadSQL & " CitaTransporte AS CT ON CDI.IDCitaTransporte = CT.IDCitaTransporte"
        cadSQL = cadSQL & " WHERE CT.IDCitaTransporte = '" & Replace(IDCitaTransporte, "'", "''") & "'"

        If IDBodega <> 0 Then
            cadSQL = cadSQL & " AND DI.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> 0 Then
            cadSQL = cadSQL & " AND DI.IDCompania = " & IDCompania.ToString
        End If

        ' As in the reception-based version, states 1 and 2 are fixed and FechaInicio and FechaFin
        ' bound FechaDocumento, not the document's own start and end columns.
        cadSQL = cadSQL & " AND DI.IDEstadoIngreso IN (1,2)"

        If FechaInicio <> #12:00:00 AM# Then
            cadSQL = cadSQL & " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicio)
        End If

        If FechaFin <> #12:00:00 AM# Then
            cadSQL = cadSQL & " AND DI.FechaDocumento <= " & FormateaFecha(FechaFin)
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadSQL = cadSQL & " ORDER BY DI.IDDocumentoIngreso"
        Else
            cadSQL = cadSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return cadSQL
    End Function

    ''' <summary>
    ''' Adds state, date, origin, destination, document and search filters to the base query
    ''' returned by _SqlSelecciona. Every condition appended here begins with AND, so the base text
    ''' must already end inside a WHERE clause.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaEstadoIngreso(ByVal cadOuter As String) As String

        Dim cadSQL As String

        cadSQL = _SqlSelecciona(cadOuter)

        ' A nonzero IDEstadoIngreso and a ListaEstadoIngreso can both be set; then both conditions
        ' must hold.
        If IDEstadoIngreso <> 0 Then
            cadSQL = cadSQL & " AND DI.IDEstadoIngreso = " & IDEstadoIngreso.ToString
        End If

        ' ListaEstadoIngreso is inserted unquoted between the parentheses, so it must be a
        ' comma-separated list of numeric state codes, for example "1,3" gives IN (1,3).
        If ListaEstadoIngreso <> Nothing Then
            cadSQL = cadSQL & " AND DI.IDEstadoIngreso IN (" & ListaEstadoIngreso & ")"
        End If


        ' Here two date ranges are kept apart: FechaInicial and FechaFinal bound FechaDocumento,
        ' while FechaInicio and FechaFin bound the document's FechaInicio and FechaFin columns.
        ' Other builders in this class use FechaInicio and FechaFin on FechaDocumento instead.
        If FechaInicial <> #12:00:00 AM# Then
            cadSQL = cadSQL & " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicial)
        End If

        If FechaFinal <> #12:00:00 AM# Then
            cadSQL = cadSQL & " AND DI.FechaDocumento <= " & FormateaFecha(FechaFinal)
        End If

        If FechaInicio <> #12:00:00 AM# Then
            cadSQL = cadSQL & " AND DI.FechaInicio >= " & FormateaFecha(FechaInicio)
        End If

        If FechaFin <> #12:00:00 AM# Then
            cadSQL = cadSQL & " AND DI.FechaFin <= " & FormateaFecha(FechaFin)
        End If

        If IDOrigen <> Nothing Then
            cadSQL = cadSQL & " AND DI.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        End If

        ' A destination matches a document either through its header IDDestino or through any
        ' DistribucionIngreso line for that destination, so a document spread over several
        ' destinations is found under each of them.
        If IDDestino <> Nothing Then
            cadSQL = cadSQL & " AND (DI.IDDestino = '" & Replace(IDDestino, "'", "''") & "' OR DI.IDDocumentoIngreso IN (SELECT DISTINCT IDDocumentoIngreso FROM DistribucionIngreso WHERE IDDestino =  '" & Replace(IDDestino, "'", "''") & "'))"
        End If

        If IDDocumentoIngreso <> Nothing Then
            cadSQL = cadSQL & " AND DI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        End If

        ' The search applies only when ValorBusca is set and CampoBusca names one of the three
        ' cases; any other CampoBusca adds nothing. A document ID search is a prefix match, so
        ' "IN00" finds "IN0012", while origin and destination need exact values.
        If ValorBusca <> Nothing Then
            Select Case CampoBusca
                Case "IDDocumentoIngreso"
                    cadSQL = cadSQL & " AND DI.IDDocumentoIngreso LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
                Case "IDOrigen"
                    cadSQL = cadSQL & " AND DI.IDOrigen= '" & Replace(ValorBusca, "'", "''") & "'"
                Case "IDDestino"
                    cadSQL = cadSQL & " AND DI.IDDestino= '" & Replace(ValorBusca, "'", "''") & "'"
            End Select
        End If

        ' The default order names IDDocumentoIngreso without an alias, so it refers to the column
        ' as exposed by the base query from _SqlSelecciona.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadSQL = cadSQL & " ORDER BY IDDocumentoIngreso"
        Else
            cadSQL = cadSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return cadSQL
    End Function

    ''' <summary>
    ''' Same filters as _CreaCadenaSeleccionaEstadoIngreso, but built on a full query joined to the
    ''' reception tables so each row also carries the reception state, reception ID and dock. Only
    ''' documents with at least one reception appear, with one row per reception. Unlike that
    ''' method, FechaInicio and FechaFin bound FechaDocumento, and there is no
    ''' FechaInicial/FechaFinal pair.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaEstadoIngresoConAnden(ByVal cadOuter As String) As String

        Dim cadSQL As String

        cadSQL = "SELECT  DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, " _
                      & "DI.IDTipoIngreso, " _
                      & " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, " _
                      & "P.Nombre AS NombreProcedencia, DI.IDOrigen, " _
                      & " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, " _
                      & "D.Nombre AS NombreDestino, DI.DocumentoReferencia, " _
                      & " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, " _
                      & "R.IDEstadoRecepcion, RDI.IDRecepcionTransporte, R.IDAnden"
        cadSQL = cadSQL & " FROM DocumentoIngreso AS DI INNER JOIN"
        cadSQL = cadSQL & " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        cadSQL = cadSQL & " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        cadSQL = cadSQL & " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        cadSQL = cadSQL & " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        cadSQL = cadSQL & " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        cadSQL = cadSQL & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        cadSQL = cadSQL & " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        cadSQL = cadSQL & " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        cadSQL = cadSQL & " RecepcionDoctoIngreso AS RDI ON DI.IDDocumentoIngreso = RDI.IDDocumentoIngreso INNER JOIN"
        cadSQL = cadSQL & " RecepcionTransporte AS R ON RDI.IDRecepcionTransporte = R.IDRecepcionTransporte"
        ' WHERE 1 = 1 lets every optional filter below start with AND.
        cadSQL = cadSQL & " WHERE 1 = 1"

        If IDBodega <> 0 Then
            cadSQL = cadSQL & " AND DI.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> 0 Then
            cadSQL = cadSQL & " AND DI.IDCompania = " & IDCompania.ToString
        End If

        ' A nonzero IDEstadoIngreso and the list filter combine with AND when both are given.
        If IDEstadoIngreso <> 0 Then
            cadSQL = cadSQL & " AND DI.IDEstadoIngreso = " & IDEstadoIngreso.ToString
        End If

        If ListaEstadoIngreso <> Nothing Then
            cadSQL = cadSQL & " AND DI.IDEstadoIngreso IN (" & ListaEstadoIngreso & ")"
        End If

        If FechaInicio <> #12:00:00 AM# Then
            cadSQL = cadSQL & " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicio)
        End If

        If FechaFin <> #12:00:00 AM# Then
            cadSQL = cadSQL & " AND DI.FechaDocumento <= " & FormateaFecha(FechaFin)
        End If

        If IDOrigen <> Nothing Then
            cadSQL = cadSQL & " AND DI.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        End If

        If IDDestino <> Nothing Then
            ' The destination matches either the header IDDestino or any DistribucionIngreso line
            ' for that destination.
            cadSQL = cadSQL & " AND (DI.IDDestino = '" & Replace(IDDestino, "'", "''") & "' OR DI.IDDocumentoIngreso IN (SELECT DISTINCT IDDocumentoIngreso FROM DistribucionIngreso WHERE IDDestino =  '" & Replace(IDDestino, "'", "''") & "'))"
        End If

        If IDDocumentoIngreso <> Nothing Then
            cadSQL = cadSQL & " AND DI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        End If

        ' The search works as in _CreaCadenaSeleccionaEstadoIngreso: prefix match on document ID,
        ' exact match on origin or destination, nothing for other CampoBusca values.
        If ValorBusca <> Nothing Then
            Select Case CampoBusca
                Case "IDDocumentoIngreso"
                    cadSQL = cadSQL & " AND DI.IDDocumentoIngreso LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
                Case "IDOrigen"
                    cadSQL = cadSQL & " AND DI.IDOrigen= '" & Replace(ValorBusca, "'", "''") & "'"
                Case "IDDestino"
                    cadSQL = cadSQL & " AND DI.IDDestino= '" & Replace(ValorBusca, "'", "''") & "'"
            End Select
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadSQL = cadSQL & " ORDER BY DI.IDDocumentoIngreso"
        Else
            cadSQL = cadSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return cadSQL
    End Function

    ''' <summary>
    ''' Takes the base query from _SqlSelecciona and keeps only documents in states 1, 2 or 3 that
    ''' appear at least once in RecepcionDoctoIngreso; no property filters are added besides the
    ''' ordering.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaConAnden(ByVal cadOuter As String) As String

        Dim cadSQL As String

        cadSQL = _SqlSelecciona(cadOuter)
        cadSQL = cadSQL & " AND DI.IDEstadoIngreso IN (1,2,3)"
        ' An IN subquery is used rather than a join, so a document with several reception links
        ' still yields a single row.
        cadSQL = cadSQL & " AND DI.IDDocumentoIngreso IN (SELECT IDDocumentoIngreso"
        cadSQL = cadSQL & " FROM RecepcionDoctoIngreso)"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadSQL = cadSQL & " ORDER BY IDDocumentoIngreso"
        Else
            cadSQL = cadSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return cadSQL
    End Function

    ''' <summary>
    ''' Lists the document named by IDDocumentoIngreso once for each of its Conjunto rows that has a
    ''' ConjuntoTarea of type IDTipoTarea, so the result is empty when no such task exists. Here the
    ''' alias CT stands for ConjuntoTarea, not CitaTransporte as in the appointment queries above.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaTipoTarea(ByVal cadOuter As String) As String

        Dim cadSQL As String

        cadSQL = "SELECT DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, " _
                        & "DI.IDTipoIngreso, " _
                        & " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, " _
                        & "P.Nombre AS NombreProcedencia, DI.IDOrigen, " _
                        & " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, " _
                        & "D.Nombre AS NombreDestino, DI.DocumentoReferencia, " _
                        & " DI.DocumentoAlternativo, DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, " _
                        & "DI.Observacion, DI.Nota1, DI.Nota2"
        cadSQL = cadSQL & " FROM DocumentoIngreso AS DI INNER JOIN"
        cadSQL = cadSQL & " Conjunto AS Conj ON DI.IDDocumentoIngreso = Conj.IDDocumentoIngreso INNER JOIN"
        cadSQL = cadSQL & " ConjuntoTarea AS CT ON Conj.IDConjunto = CT.IDConjunto INNER JOIN"
        cadSQL = cadSQL & " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        cadSQL = cadSQL & " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        cadSQL = cadSQL & " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        cadSQL = cadSQL & " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        cadSQL = cadSQL & " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        cadSQL = cadSQL & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        cadSQL = cadSQL & " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        cadSQL = cadSQL & " Destino AS D ON DI.IDDestino = D.IDDestino"
        ' Both conditions are unconditional: IDDocumentoIngreso is quoted as text and IDTipoTarea
        ' is written as a number.
        cadSQL = cadSQL & " WHERE DI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        cadSQL = cadSQL & " AND CT.IDTipoTarea = " & IDTipoTarea.ToString
        ' Rows come out by conjunto ID, and no CampoOrdena or TipoOrdena override applies here.
        cadSQL = cadSQL & " ORDER BY Conj.IDConjunto"

        Return cadSQL
    End Function

#End Region

#Region "Creación Cadena para INFORMES"

    ''' <summary>
    ''' Lists each detail line of the document in IDDocumentoIngreso with its reception quantities
    ''' from RecepcionDetIngreso, next to the imported quantity from DetalleIngreso. The detail join
    ''' uses both document and detail IDs, so each reception row is paired with its own line.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaAcuseReciboVigente() As String

        Dim cadSQL As String

        cadSQL = "SELECT DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DTI.IDDetalleIngreso, " _
                        & "DTI.IDProducto, " _
                        & "P.Nombre AS NombreProducto, " _
                        & " DTI.CantidadImportada, RDI.CantidadPedida, RDI.CantidadRecibida, RDI.CantidadAduana, " _
                        & "DI.FechaInicio, DI.FechaFin, " _
                        & "ISNULL(P.Peso, 0)" _
                        & " * ISNULL(DTI.CantidadAduana, 0) AS Peso, " _
                        & "ISNULL(P.Volumen, 0) * ISNULL(DTI.CantidadAduana, 0) AS Volumen, " _
                        & "DTI.LoteFabricante, " _
                        & "DTI.LoteProveedor"
        cadSQL = cadSQL & " FROM DocumentoIngreso AS DI INNER JOIN"
        cadSQL = cadSQL & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        cadSQL = cadSQL & " RecepcionDetIngreso AS RDI ON DI.IDDocumentoIngreso = RDI.IDDocumentoIngreso INNER JOIN"
        cadSQL = cadSQL & " DetalleIngreso AS DTI ON RDI.IDDocumentoIngreso = DTI.IDDocumentoIngreso AND " _
                                    & "RDI.IDDetalleIngreso = DTI.IDDetalleIngreso INNER JOIN"
        ' Products are matched on company plus product ID, so the same product code under another
        ' company is never joined.
        cadSQL = cadSQL & " Producto AS P ON DTI.IDCompania = P.IDCompania AND DTI.IDProducto = P.IDProducto"
        cadSQL = cadSQL & " WHERE DI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        cadSQL = cadSQL & " ORDER BY DI.IDDocumentoIngreso, DTI.IDDetalleIngreso"

        Return cadSQL
    End Function

    ''' <summary>
    ''' Same report as _CreaCadenaSeleccionaAcuseReciboVigente, but the pedida, recibida and aduana
    ''' quantities come from HistRecepcionDetIngreso, so it needs both IDDocumentoIngreso and
    ''' IDRecepcionTransporte set.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaAcuseReciboHistorico() As String

        Dim cadSQL As String

        cadSQL = "SELECT DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DTI.IDDetalleIngreso, " _
                        & "DTI.IDProducto, " _
                        & "P.Nombre AS NombreProducto, " _
                        & " DTI.CantidadImportada, HRDI.CantidadPedida, HRDI.CantidadRecibida, HRDI.CantidadAduana, " _
                        & "DI.FechaInicio, DI.FechaFin, " _
                        & "ISNULL(P.Peso, 0)" _
                        & " * ISNULL(DTI.CantidadAduana, 0) AS Peso, " _
                        & "ISNULL(P.Volumen, 0) * ISNULL(DTI.CantidadAduana, 0) AS Volumen, " _
                        & "DTI.LoteFabricante, " _
                        & "DTI.LoteProveedor"
        cadSQL = cadSQL & " FROM DocumentoIngreso AS DI INNER JOIN"
        cadSQL = cadSQL & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        cadSQL = cadSQL & " HistRecepcionDetIngreso AS HRDI ON DI.IDDocumentoIngreso = HRDI.IDDocumentoIngreso INNER JOIN"
        cadSQL = cadSQL & " DetalleIngreso AS DTI ON HRDI.IDDocumentoIngreso = DTI.IDDocumentoIngreso AND " _
                                    & "HRDI.IDDetalleIngreso = DTI.IDDetalleIngreso INNER JOIN"
        cadSQL = cadSQL & " Producto AS P ON DTI.IDCompania = P.IDCompania AND DTI.IDProducto = P.IDProducto"
        cadSQL = cadSQL & " WHERE DI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        ' Limiting to one transport reception keeps one historical row per detail line for the
        ' reception asked for.
        cadSQL = cadSQL & " AND HRDI.IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
        cadSQL = cadSQL & " ORDER BY DI.IDDocumentoIngreso, DTI.IDDetalleIngreso"

        Return cadSQL
    End Function

    ''' <summary>
    ''' Takes all four quantities straight from DetalleIngreso for the document in
    ''' IDDocumentoIngreso, with no reception table involved.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaAcuseReciboTotal() As String

        Dim cadSQL As String

        cadSQL = "SELECT  DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DTI.IDDetalleIngreso, " _
                        & "DTI.IDProducto, " _
                        & "P.Nombre AS NombreProducto, " _
                        & " DTI.CantidadImportada, DTI.CantidadPedida, DTI.CantidadRecibida, DTI.CantidadAduana, " _
                        & "DI.FechaInicio, DI.FechaFin, " _
                        & "ISNULL(P.Peso, 0)" _
                        & " * ISNULL(DTI.CantidadAduana, 0) AS Peso, " _
                        & "ISNULL(P.Volumen, 0) * ISNULL(DTI.CantidadAduana, 0) AS Volumen, " _
                        & "DTI.LoteFabricante, " _
                        & "DTI.LoteProveedor"
        cadSQL = cadSQL & " FROM DocumentoIngreso AS DI INNER JOIN"
        cadSQL = cadSQL & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        cadSQL = cadSQL & " DetalleIngreso AS DTI ON DI.IDDocumentoIngreso = DTI.IDDocumentoIngreso INNER JOIN"
        cadSQL = cadSQL & " Producto AS P ON DTI.IDCompania = P.IDCompania AND DTI.IDProducto = P.IDProducto"
        ' Lines whose customs quantity is zero, negative or null are left out, since a null fails
        ' the comparison.
        cadSQL = cadSQL & " WHERE DTI.CantidadAduana > 0"
        cadSQL = cadSQL & " AND DI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        cadSQL = cadSQL & " ORDER BY DI.IDDocumentoIngreso, DTI.IDDetalleIngreso"

        Return cadSQL
    End Function

    ''' <summary>
    ''' Lists the rows of TransDetalleIngreso for the document in IDDocumentoIngreso, each with its
    ''' FechaHora and the quantities stored in that row. Unlike the other report builders it has no
    ''' lot columns, and weight and volume use the row's own CantidadAduana.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaAcuseReciboTrans() As String

        Dim cadSQL As String

        cadSQL = "SELECT  TDTI.FechaHora, DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre AS NombreOrigen, TDTI.IDDetalleIngreso, " _
                        & "TDTI.IDProducto, " _
                        & " P.Nombre AS NombreProducto, " _
                        & "TDTI.CantidadImportada, TDTI.CantidadPedida, TDTI.CantidadRecibida, TDTI.CantidadAduana, " _
                        & "DI.FechaInicio, DI.FechaFin, " _
                        & " ISNULL(P.Peso, 0) * ISNULL(TDTI.CantidadAduana, 0) AS Peso, " _
                        & "ISNULL(P.Volumen, 0) * ISNULL(TDTI.CantidadAduana, 0) AS Volumen"
        cadSQL = cadSQL & " FROM DocumentoIngreso AS DI INNER JOIN"
        cadSQL = cadSQL & " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        ' The product is matched through TDTI's own company and product columns, with no join to
        ' DetalleIngreso.
        cadSQL = cadSQL & " TransDetalleIngreso AS TDTI ON DI.IDDocumentoIngreso = TDTI.IDDocumentoIngreso INNER JOIN"
        cadSQL = cadSQL & " Producto AS P ON TDTI.IDCompania = P.IDCompania AND TDTI.IDProducto = P.IDProducto"
        cadSQL = cadSQL & " WHERE DI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        ' Several rows for one detail line keep no fixed order between them, since FechaHora is
        ' not part of the ORDER BY.
        cadSQL = cadSQL & " ORDER BY DI.IDDocumentoIngreso, TDTI.IDDetalleIngreso"

        Return cadSQL
    End Function

    ''' <summary>
    ''' Returns only a GROUP BY clause for the given option, to be appended to a totals SELECT built
    ''' elsewhere. That SELECT must use the aliases DI, O, D, DetI, P and I, and every column it
    ''' shows without an aggregate must be listed in the clause chosen here.
    ''' </summary>
    Private Function _CreaAgrupadoDoctos(ByVal OpcionConsulta As OpcionConsulta) As String

        ' cadSQL starts as Nothing; VB's & treats Nothing as an empty string, so the first append
        ' gives just the clause text. An option with no matching case returns Nothing.
        Dim cadSQL As String

        Select Case OpcionConsulta
            Case [OpcionConsulta].SeleccionaTotalDoctosAgrupadoDocto
                ' The options without SF group by FechaDocumento, FechaInicio and FechaFin as
                ' well, so totals split by document date and the date columns can stand in the
                ' select list without aggregation.
                cadSQL = cadSQL & " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre,"
                cadSQL = cadSQL & " FechaDocumento, FechaInicio, FechaFin"
            Case [OpcionConsulta].SeleccionaTotalDoctosDetalleAgrupadoDetalle
                cadSQL = cadSQL & " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre,"
                cadSQL = cadSQL & " DetI.FacturaOriginal, DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre, FechaDocumento, FechaInicio, FechaFin,"
                cadSQL = cadSQL & " DetI.LoteProveedor"
            Case [OpcionConsulta].SeleccionaTotalDoctosAgrupadoOrigen
                cadSQL = cadSQL & " GROUP BY DI.IDOrigen, O.Nombre, FechaDocumento, FechaInicio, FechaFin"
            Case [OpcionConsulta].SeleccionaTotalDoctosAgrupadoOrigenProducto
                cadSQL = cadSQL & " GROUP BY DI.IDOrigen, O.Nombre, DetI.IDProducto, P.Nombre,"
                cadSQL = cadSQL & " FechaDocumento, FechaInicio, FechaFin"
            Case [OpcionConsulta].SeleccionaTotalDoctosAgrupadoDestino
                cadSQL = cadSQL & " GROUP BY DI.IDDestino, D.Nombre, FechaDocumento, FechaInicio, FechaFin"
            Case [OpcionConsulta].SeleccionaTotalDoctosAgrupadoDestinoProducto
                cadSQL = cadSQL & " GROUP BY DI.IDDestino, D.Nombre, DetI.IDProducto, P.Nombre,"
                cadSQL = cadSQL & " FechaDocumento, FechaInicio, FechaFin"
            Case [OpcionConsulta].SeleccionaTotalDoctosAgrupadoProducto
                ' The product grouping includes the expression ISNULL(I.Inventario,0) -
                ' ISNULL(I.Asignado,0), so the SELECT can show that difference per product; with
                ' Inventario 50 and Asignado 20 it groups under 30, and nulls count as 0.
                cadSQL = cadSQL & " GROUP BY DetI.IDProducto, P.Nombre, ISNULL(I.Inventario,0) - ISNULL(I.Asignado,0),"
                cadSQL = cadSQL & " FechaDocumento, FechaInicio, FechaFin"
            ' The SF options match the ones above but leave out the three date columns, giving one
            ' total per group over all dates.
            Case [OpcionConsulta].SeleccionaTotalDoctosSFAgrupadoDocto
                cadSQL = cadSQL & " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre"
            Case [OpcionConsulta].SeleccionaTotalDoctosSFDetalleAgrupadoDetalle
                cadSQL = cadSQL & " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre,"
                cadSQL = cadSQL & " DetI.FacturaOriginal, DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre, "
                cadSQL = cadSQL & " DetI.LoteProveedor"
            Case [OpcionConsulta].SeleccionaTotalDoctosSFAgrupadoOrigen
                cadSQL = cadSQL & " GROUP BY DI.IDOrigen, O.Nombre"
            Case [OpcionConsulta].SeleccionaTotalDoctosSFAgrupadoOrigenProducto
                cadSQL = cadSQL & " GROUP BY DI.IDOrigen, O.Nombre, DetI.IDProducto, P.Nombre"
            Case [OpcionConsulta].SeleccionaTotalDoctosSFAgrupadoDestino
                cadSQL = cadSQL & " GROUP BY DI.IDDestino, D.Nombre"
            Case [OpcionConsulta].SeleccionaTotalDoctosSFAgrupadoDestinoProducto
                cadSQL = cadSQL & " GROUP BY DI.IDDestino, D.Nombre, DetI.IDProducto, P.Nombre"
            Case [OpcionConsulta].SeleccionaTotalDoctosSFAgrupadoProducto
                ' This keeps the same inventory-minus-assigned expression as the dated product
                ' grouping, so the select list must repeat it exactly.
                cadSQL = cadSQL & " GROUP BY DetI.IDProducto, P.Nombre, ISNULL(I.Inventario,0) - ISNULL(I.Asignado,0)"
        End Select

        Return cadSQL

    End Function


#End Region


#End Region


#End Region

End Class
