' Builds and runs the SQL that updates and reads DocumentoSalida rows for this partial entity
' class. The update paths and the general select get a database object from TipoDB("strConnSQL").
' When _EsTransaccion is set they run their text on the shared Comando, and afterwards they copy
' the object's Err and ErrorStr into the entity so callers can check the result. String values are
' embedded as literals after EscapaComillas doubles their quotes, and caller-supplied sort
' settings must pass OrdenValido before they reach an ORDER BY. _CreaCadenaDesAsignaExistencia
' only returns query text, choosing SQL Server, Oracle or DB2 syntax from the strDB application
' setting.
Imports System.Data
Imports System.Text.RegularExpressions

Partial Public Class DocumentoSalida_Class
    Inherits EntidadGenerica_Class


#Region " Declaracion de Variables "
    ' Variable que indica si se esta realizando una transacción de BD

    ' Variable que indica si la transacción de BD involucra el uso de una conexión de BD ya creada

#End Region

#Region " Funciones y Procedimientos Privados "

    ''' <summary>
    ''' Doubles every single quote so a value stays inside its quoted SQL literal; for example it's
    ''' becomes it''s. Each string concatenated between quotes below goes through this.
    ''' </summary>
    Private Function EscapaComillas(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Accepts a sort only when TipoOrdena is ASC or DESC and CampoOrdena is one identifier with at
    ''' most one dotted qualifier. Both values are later concatenated into ORDER BY as they stand.
    ''' </summary>
    Private Function OrdenValido() As Boolean
        ' Trimming and uppercasing let " desc " pass. The ORDER BY still uses the trimmed original
        ' text, which is fine because SQL keywords ignore case.
        Dim tipo As String = CStr(Me.TipoOrdena).Trim().ToUpperInvariant()
        If tipo <> "ASC" AndAlso tipo <> "DESC" Then
            Return False
        End If
        ' For example, "DS.FechaDocumento" and "Cantidad" match, while "A.B.C", "Fecha DESC" or
        ' anything with spaces, commas or parentheses do not.
        Return Regex.IsMatch(CStr(Me.CampoOrdena).Trim(), "^[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?$")
    End Function

    ''' <summary>
    ''' Rewrites every column of the row whose key is IDDocumentoSalida from the current property
    ''' values. Unlike _Selecciona, it never uses Conexion, only Comando or the object's own
    ''' connection.
    ''' </summary>
    Private Sub _Modifica()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "UPDATE DocumentoSalida SET "
        strSQL += " IDBodega = " + Me.IDBodega.ToString + ","
        strSQL += " IDCompania = " + Me.IDCompania.ToString + ","
        strSQL += " IDTipoSalida = " + Me.IDTipoSalida.ToString + ","
        strSQL += " IDDestino = '" & EscapaComillas(Me.IDDestino) & "',"
        ' In VB a String compared with Nothing is also equal when it is empty, so an empty
        ' IDOrigen is stored as NULL rather than ''. The same rule holds for every IIf column
        ' below: a property equal to its type's default writes NULL.
        strSQL += " IDOrigen = " + IIf(Me.IDOrigen = Nothing, "NULL", "'" & EscapaComillas(Me.IDOrigen) & "'") + ","
        strSQL += " IDProducto = " + IIf(Me.IDProducto = Nothing, "NULL", "'" & EscapaComillas(Me.IDProducto) & "'") + ","
        strSQL += " IDPrioridad = " + IIf(Me.IDPrioridad = Nothing, "NULL", Me.IDPrioridad.ToString) + ","
        strSQL += " IDTipoBackOrder = " + Me.IDTipoBackOrder.ToString + ","
        strSQL += " DocumentoReferencia = " + IIf(Me.DocumentoReferencia = Nothing, "NULL", "'" & EscapaComillas(Me.DocumentoReferencia) & "'") + ","
        strSQL += " DocumentoAlternativo = " + IIf(Me.DocumentoAlternativo = Nothing, "NULL", "'" & EscapaComillas(Me.DocumentoAlternativo) & "'") + ","
        strSQL += " FechaDocumento = " + FormateaFecha(Me.FechaDocumento) + ","
        strSQL += " FechaInicio = " + FormateaFecha(Me.FechaInicio) + ","
        strSQL += " FechaFin = " + FormateaFecha(Me.FechaFin) + ","
        ' Formatting with the invariant culture keeps the decimal separator a dot whatever the
        ' thread culture is, so 12,5 in a comma locale is written as 12.5.
        strSQL += " Cantidad = " + IIf(Me.Cantidad = Nothing, "NULL", Me.Cantidad.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += " FechaCaducidad = " + IIf(Me.FechaCaducidad = Nothing, "NULL", FormateaFecha(Me.FechaCaducidad)) + ","
        strSQL += " Observacion= " + IIf(Me.Observacion = Nothing, "NULL", "'" & EscapaComillas(Me.Observacion) & "'") + ","
        strSQL += " Nota1 = " + IIf(Me.Nota1 = Nothing, "NULL", "'" & EscapaComillas(Me.Nota1) & "'") + ","
        strSQL += " Nota2 = " + IIf(Me.Nota2 = Nothing, "NULL", "'" & EscapaComillas(Me.Nota2) & "'") + ","
        ' IDEstadoExportacion is set only when it has a non-default value. Otherwise the column
        ' keeps its stored value instead of being nulled.
        If Not Me.IDEstadoExportacion = Nothing Then
            strSQL += " IDEstadoExportacion = " & Me.IDEstadoExportacion & ","
        End If

        strSQL += " IDClienteDestino = " + IIf(Me.IDClienteDestino = Nothing, "NULL", "'" & EscapaComillas(Me.IDClienteDestino) & "'") + ","
        ' The last assignment has no trailing comma because WHERE follows directly. A column added
        ' after it must move the comma.
        strSQL += " IDRuta = " + IIf(Me.IDRuta = Nothing, "NULL", Me.IDRuta.ToString)

        strSQL += " WHERE IDDocumentoSalida = '" + EscapaComillas(Me.IDDocumentoSalida) + "'"
        ' Inside a transaction the statement runs on the shared Comando, so it commits or rolls
        ' back with the rest of that transaction.
        If Me._EsTransaccion Then
            objDB.EjecutaDB(strSQL, Me.Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If
        ' Err and ErrorStr are overwritten after each call, so callers must read them before the
        ' next database operation.
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Builds an UPDATE for one column chosen by TipoMod. Unlike the full _Modifica, these branches
    ''' always quote the value, so an empty DocumentoReferencia, DocumentoAlternativo or Observacion
    ''' is stored as '' rather than NULL.
    ''' </summary>
    Private Function GeneraCadenaModificacion(ByVal TipoMod As TipoModificacion)
        Dim strSQL As String = "UPDATE DocumentoSalida SET "
        Select Case TipoMod
            Case TipoModificacion.TipoSalida
                strSQL += " IDTipoSalida = " + Me.IDTipoSalida.ToString
                strSQL += " WHERE IDDocumentoSalida = '" + EscapaComillas(Me.IDDocumentoSalida) + "'"

            Case TipoModificacion.DocumentoReferencia
                strSQL += " DocumentoReferencia = '" + EscapaComillas(Me.DocumentoReferencia) + "'"
                strSQL += " WHERE IDDocumentoSalida = '" + EscapaComillas(Me.IDDocumentoSalida) + "'"

            Case TipoModificacion.DocumentoAlternativo
                strSQL += " DocumentoAlternativo = '" + EscapaComillas(Me.DocumentoAlternativo) + "'"
                strSQL += " WHERE IDDocumentoSalida = '" + EscapaComillas(Me.IDDocumentoSalida) + "'"

            Case TipoModificacion.Observacion
                strSQL += " Observacion = '" + EscapaComillas(Me.Observacion) + "'"
                strSQL += " WHERE IDDocumentoSalida = '" + EscapaComillas(Me.IDDocumentoSalida) + "'"

        End Select

        Return strSQL

    End Function

    ''' <summary>
    ''' Same execution and error-copying sequence as the full _Modifica, but the statement text
    ''' comes from GeneraCadenaModificacion.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoMod As TipoModificacion)
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = GeneraCadenaModificacion(TipoMod)
        If Me._EsTransaccion Then
            objDB.EjecutaDB(strSQL, Me.Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Returns the documents with the display names of their related rows, in a table named
    ''' DocumentoSalida. It is filtered only by IDBodega and IDCompania when those are non-zero.
    ''' </summary>
    Private Function _Selecciona() As System.Data.DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsTemporal As DataSet

        strSQL = "SELECT DS.IDDocumentoSalida, DS.IDBodega, B.Nombre AS NombreBodega, DS.IDCompania, C.Nombre AS NombreCompania, DS.IDTipoSalida, "
        strSQL += " TS.Nombre AS NombreTipoSalida, DS.IDDestino, D.Nombre AS NombreDestino, DS.IDOrigen, O.Nombre AS NombreOrigen, DS.IDProducto, "
        strSQL += " Pr.Nombre AS NombreProducto, DS.IDPrioridad, P.Nombre AS NombrePrioridad, DS.IDTipoBackOrder, TB.Nombre AS NombreTipoBackOrder, "
        strSQL += " DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Cantidad, DS.FechaCaducidad, DS.Observacion, "
        strSQL += " DS.Nota1, DS.Nota2, DS.IDClienteDestino, CD.Nombre AS NombreClienteDestino,DS.IDRuta"
        strSQL += " FROM DocumentoSalida AS DS INNER JOIN"
        strSQL += " Bodega AS B ON DS.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        ' Bodega, Compania, TipoSalida, Destino and TipoBackOrder use INNER JOIN, so a document
        ' whose key for any of them has no match is left out. Origen, Producto, Prioridad and
        ' ClienteDestino are outer joins and yield NULL names instead.
        strSQL += " Destino AS D ON DS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        strSQL += " Origen AS O ON DS.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        ' Producto is matched on the company as well as the product code, so the same product code
        ' under another company does not join.
        strSQL += " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN"
        strSQL += " Prioridad AS P ON DS.IDPrioridad = P.IDPrioridad INNER JOIN"
        strSQL += " TipoBackOrder AS TB ON DS.IDTipoBackOrder = TB.IDTipoBackOrder LEFT OUTER JOIN"
        strSQL += " ClienteDestino AS CD ON DS.IDClienteDestino = CD.IDClienteDestino"
        ' The always-true condition lets each optional filter below begin with AND whether or not
        ' an earlier filter was added.
        strSQL += " WHERE 1 = 1"

        If Not Me.IDBodega = Nothing Then
            strSQL = strSQL + " AND DS.IDBodega = " + Me.IDBodega.ToString
        End If
        If Not Me.IDCompania = Nothing Then
            strSQL = strSQL + " AND DS.IDCompania = " + Me.IDCompania.ToString
        End If

        ' Or groups the two emptiness tests first, and OrElse then calls OrdenValido only when
        ' both values are set. Any empty or rejected sort falls back to the key order.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing OrElse Not OrdenValido() Then
            strSQL += " ORDER BY IDDocumentoSalida"
        Else
            ' For example, CampoOrdena "DS.FechaDocumento" and TipoOrdena "DESC" give ORDER BY
            ' DS.FechaDocumento DESC.
            strSQL += " ORDER BY " + CStr(Me.CampoOrdena).Trim() + " " + CStr(Me.TipoOrdena).Trim()
        End If


        ' Three ways to run the query: on the transaction's Comando, on an already open Conexion
        ' when _ConConexion is set, or on a connection the database object handles itself.
        If Me._EsTransaccion Then
            dsTemporal = objDB.SeleccionaDB(strSQL, "DocumentoSalida", Me.Comando)
        Else
            If Me._ConConexion Then
                dsTemporal = objDB.SeleccionaDB(strSQL, "DocumentoSalida", Me.Conexion)
            Else
                dsTemporal = objDB.SeleccionaDB(strSQL, "DocumentoSalida")
            End If
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
        Return dsTemporal

    End Function

    ''' <summary>
    ''' Builds the query text that lists the documents of companies configured with
    ''' AsignaExistencias = 'SI', in bodegas the user is linked to for that company. Each document
    ''' listed has at least one detail line with a DetalleAsignaExistencia row that is not tied to a
    ''' shipment, or whose shipment detail can still be released.
    ''' </summary>
    Private Function _CreaCadenaDesAsignaExistencia() As String
        Dim strSQL As String
        ' The first value of the strDB setting selects the SQL dialect. Only "SQL", "ORA" and
        ' "DB2" have branches below.
        Dim strDB As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        strSQL = " SELECT DS.IDDocumentoSalida,DS.IDBodega,DS.IDCompania,DS.IDTipoSalida,"
        strSQL += " TS.Nombre NombreTipoSalida,DS.IDDestino,DS.IDOrigen,DS.IDProducto,DS.IDPrioridad,"
        strSQL += " DS.IDTipoBackOrder,DS.DocumentoReferencia,DS.DocumentoAlternativo,"
        strSQL += " DS.FechaDocumento,DS.FechaInicio,DS.FechaFin,Cantidad,"
        strSQL += " DS.FechaCaducidad,DS.Observacion,DS.Nota1,DS.Nota2,D.Nombre as NombreDestino,"
        strSQL += " D.IDPrioridad as IDPrioridadDestino, "

        Select Case strDB
            Case "SQL"
                ' PrioridadTotal multiplies the document and destination priorities, counting NULL
                ' as 0. For example, 2 and 3 give 6, and a document with no priority gives 0.
                strSQL += " ISNULL(DS.IDPrioridad,0)*ISNULL(D.IDPrioridad,0) as PrioridadTotal"
            Case "ORA"
                strSQL += " NVL(DS.IDPrioridad,0)*NVL(D.IDPrioridad,0) as PrioridadTotal"
            Case "DB2"
                strSQL += " VALUE(DS.IDPrioridad,0)*VALUE(D.IDPrioridad,0) as PrioridadTotal"
        End Select
        strSQL += " FROM DocumentoSalida AS DS INNER JOIN"
        strSQL += " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        strSQL += " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN"
        strSQL += " ConfiguracionCompania AS CC ON DS.IDCompania = CC.IDCompania"
        strSQL += " WHERE CC.AsignaExistencias = 'SI'"

        If Not Me.IDBodega = Nothing Then
            strSQL += " AND DS.IDBodega = " + IDBodega.ToString
        End If

        ' Company is always required, unlike bodega. The subquery that follows also restricts
        ' bodegas to those linked to IDUsuario for this company.
        strSQL += " AND DS.IDCompania = " + IDCompania.ToString

        strSQL += " AND DS.IDBodega IN "
        strSQL += " (SELECT IDBodega FROM UsuarioBodegaCompania "
        strSQL += " WHERE IDUsuario = '" + EscapaComillas(Me.IDUsuario) + "'"
        strSQL += " AND IDCompania = " + Me.IDCompania.ToString + ")"

        If Not Me.DocumentoReferencia = Nothing Then
            ' The filters on text values use LIKE, so a caller can pass % or _ wildcards. Without
            ' wildcards they behave as an exact match.
            strSQL += " AND DS.DocumentoReferencia LIKE '" + EscapaComillas(Me.DocumentoReferencia) + "'"
        End If

        If Not Me.IDDocumentoSalida = Nothing Then
            strSQL += " AND DS.IDDocumentoSalida LIKE '" + EscapaComillas(Me.IDDocumentoSalida) + "'"
        End If

        If Not Me.IDTipoSalida = Nothing Then
            strSQL += " AND DS.IDTipoSalida = " + Me.IDTipoSalida.ToString
        End If

        If Not Me.IDDestino = Nothing Then
            strSQL += " AND DS.IDDestino LIKE '" + EscapaComillas(Me.IDDestino) + "'"
        End If

        Select Case strDB
            Case "SQL"
                ' A shipment detail qualifies when its DetalleEmbarque state is 2, or state 3 with
                ' no DetalleTareaSurtido in state 5 that has a user. The LEFT JOIN with
                ' DEDTS.IDEmbarque IS NULL keeps only rows that have no such task. IDEmbarque and
                ' IDDetalleEmbarque are each tested against their own list here, not as a pair.
                strSQL += " AND DS.IDDocumentoSalida IN (SELECT DISTINCT DetSal.IDDocumentoSalida "
                strSQL += "				FROM DetalleSalida DetSal"
                strSQL += "				INNER JOIN DetalleAsignaExistencia DAE"
                strSQL += "				ON DetSal.IDDocumentoSalida = DAE.IDDocumentoSalida"
                strSQL += "				AND DetSal.IDDetalleSalida = DAE.IDDetalleSalida"
                strSQL += "				AND DetSal.IDSubDetalleSalida = DAE.IDSubDetalleSalida"
                strSQL += "				WHERE ((DetSal.IDEmbarque IS NULL AND DetSal.IDDetalleEmbarque IS NULL)"
                strSQL += "				OR (DetSal.IDEmbarque IS NOT NULL AND DetSal.IDDetalleEmbarque IS NOT NULL"
                strSQL += "				AND ((DetSal.IDEmbarque IN (SELECT DISTINCT DE.IDEmbarque"
                strSQL += "						FROM DetalleEmbarque DE"
                strSQL += "						LEFT JOIN (SELECT DISTINCT DE.IDEmbarque, DE.IDDetalleEmbarque"
                strSQL += "								FROM DetalleEmbarque DE"
                strSQL += "								INNER JOIN DetalleTareaSurtido DTS"
                strSQL += "								ON DE.IDEmbarque = DTS.IDEmbarque"
                strSQL += "								AND DE.IDDetalleEmbarque = DTS.IDDetalleEmbarque"
                strSQL += "								AND DTS.IDEstadoTarea = 5"
                strSQL += "								AND DTS.IDUsuario IS NOT NULL) DEDTS"
                strSQL += "						ON DE.IDEmbarque = DEDTS.IDEmbarque"
                strSQL += "						AND DE.IDDetalleEmbarque = DEDTS.IDDetalleEmbarque"
                strSQL += "						WHERE DE.IDEstadoEmbarque = 2"
                strSQL += "						OR (DE.IDEstadoEmbarque = 3 AND DEDTS.IDEmbarque IS NULL)))"
                strSQL += "				AND (DetSal.IDDetalleEmbarque IN (SELECT DISTINCT DE.IDDetalleEmbarque"
                strSQL += "						FROM DetalleEmbarque DE"
                strSQL += "						LEFT JOIN (SELECT DISTINCT DE.IDEmbarque, DE.IDDetalleEmbarque"
                strSQL += "								FROM DetalleEmbarque DE"
                strSQL += "								INNER JOIN DetalleTareaSurtido DTS"
                strSQL += "								ON DE.IDEmbarque = DTS.IDEmbarque"
                strSQL += "								AND DE.IDDetalleEmbarque = DTS.IDDetalleEmbarque"
                strSQL += "								AND DTS.IDEstadoTarea = 5"
                strSQL += "								AND DTS.IDUsuario IS NOT NULL) DEDTS"
                strSQL += "						ON DE.IDEmbarque = DEDTS.IDEmbarque"
                strSQL += "						AND DE.IDDetalleEmbarque = DEDTS.IDDetalleEmbarque"
                strSQL += "						WHERE DE.IDEstadoEmbarque = 2"
                strSQL += "						OR (DE.IDEstadoEmbarque = 3 AND DEDTS.IDEmbarque IS NULL)))"
                strSQL += "				)"
                strSQL += "				)"
                strSQL += "				)"
                strSQL += "				)"

            Case "ORA"
                strSQL += " AND DS.IDDocumentoSalida IN (SELECT DetSal.IDDocumentoSalida"
                strSQL += " FROM DetalleSalida AS DetSal INNER JOIN"
                strSQL += " DetalleAsignaExistencia AS DAE ON DetSal.IDDocumentoSalida = DAE.IDDocumentoSalida AND DetSal.IDDetalleSalida = DAE.IDDetalleSalida AND "
                strSQL += " DetSal.IDSubDetalleSalida = DAE.IDSubDetalleSalida"
                strSQL += " WHERE ((DetSal.IDEmbarque IS NULL AND DetSal.IDDetalleEmbarque IS NULL)"
                strSQL += " OR (DetSal.IDEmbarque IS NOT NULL AND DetSal.IDDetalleEmbarque IS NOT NULL"
                ' Oracle compares the pair (IDEmbarque, IDDetalleEmbarque) directly with row-value
                ' IN and NOT IN.
                strSQL += " AND (DetSal.IDEmbarque,DetSal.IDDetalleEmbarque) IN ("
                strSQL += " SELECT DISTINCT IDEmbarque,IDDetalleEmbarque"
                strSQL += " FROM DetalleEmbarque"
                strSQL += " WHERE IDEstadoEmbarque = 2"
                strSQL += " OR ( IDEstadoEmbarque = 3 "
                strSQL += " AND (IDEmbarque,IDDetalleEmbarque) NOT IN "
                strSQL += " (SELECT DISTINCT IDEmbarque ,IDDetalleEmbarque"
                strSQL += " FROM DetalleTareaSurtido"
                strSQL += " WHERE IDEstadoTarea = 5"
                strSQL += " AND IDUsuario IS NOT NULL ))))))"


            Case "DB2"
                strSQL += " AND DS.IDDocumentoSalida IN (SELECT DetSal.IDDocumentoSalida"
                strSQL += " FROM DetalleSalida DetSal, DetalleAsignaExistencia DAE"
                strSQL += " WHERE DetSal.IDDocumentoSalida = DAE.IDDocumentoSalida"
                strSQL += " AND DetSal.IDDetalleSalida = DAE.IDDetalleSalida"
                strSQL += " AND DetSal.IDSubDetalleSalida = DAE.IDSubDetalleSalida"
                strSQL += " AND ((DetSal.IDEmbarque IS NULL AND DetSal.IDDetalleEmbarque IS NULL)"
                strSQL += " OR (DetSal.IDEmbarque IS NOT NULL AND DetSal.IDDetalleEmbarque IS NOT NULL"
                ' DB2 compares the pair as one string, IDEmbarque concatenated with
                ' CHAR(IDDetalleEmbarque), on both sides of IN and NOT IN.
                strSQL += " AND DetSal.IDEmbarque CONCAT CHAR(DetSal.IDDetalleEmbarque) IN ("
                strSQL += " SELECT DISTINCT IDEmbarque CONCAT CHAR(IDDetalleEmbarque)"
                strSQL += " FROM DetalleEmbarque"
                strSQL += " WHERE IDEstadoEmbarque = 2"
                strSQL += " OR ( IDEstadoEmbarque = 3 "
                strSQL += " AND IDEmbarque CONCAT CHAR(IDDetalleEmbarque) NOT IN "
                strSQL += " (SELECT DISTINCT IDEmbarque CONCAT CHAR(IDDetalleEmbarque)"
                strSQL += " FROM DetalleTareaSurtido"
                strSQL += " WHERE IDEstadoTarea = 5"
                strSQL += " AND IDUsuario IS NOT NULL ))))))"

        End Select

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing OrElse Not OrdenValido() Then
            ' The fallback is qualified with DS because IDDocumentoSalida would be ambiguous here
            ' without the alias.
            strSQL += " ORDER BY DS.IDDocumentoSalida"
        Else
            strSQL += " ORDER BY " + CStr(Me.CampoOrdena).Trim() + " " + CStr(Me.TipoOrdena).Trim()
        End If

        Return strSQL

    End Function


#End Region



End Class
