' Builds and runs three searches over inbound documents whose state is 1 or 2, joined to their
' warehouse, company, type, state, provenance, origin, condition, optional destination and intake
' configuration. Each method concatenates a fixed SELECT with optional filters read from the
' instance's properties and appends the ORDER BY from _ClausulaOrden. It then runs the text
' through the connection from TipoDB, inside the shared Comando when _EsTransaccion is True. The
' connection's Err and ErrorStr are then copied into _Err and _ErrorStr, so callers should check
' those after each call, because the DataSet alone does not show a failure. The three searches
' differ only in the yard-module condition, the reception tables and the VariablesPC exclusion.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Text.RegularExpressions

Partial Public Class DocumentoIngreso_Class
	Inherits EntidadGenerica_Class

    ' Transacción

    '
    ' Seleccionar los documentos de ingreso que no tiene anden asignado
    ' PERO QUE TIENE MODULO DE PATIOS
    '
    ' 20120824.
	Private Function _SeleccionaBuscaPendientesSinAndenConModPatio() As DataSet
		' Objeto Conexion
		Dim Conexion = TipoDB("strConnSQL")
		' Comando
		Dim strSQL As String
		' DataSet
		Dim objDataSet As DataSet

		' Crear la senteacia SQL
		strSQL = "SELECT DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
		strSQL &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
		strSQL &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
		' Both configuration flags are returned with each row, so callers can read
		' AplicaModuloCitas even though only AplicaModuloPatios is filtered on.
		strSQL &= " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, ConfI.AplicaModuloCitas"
		strSQL &= " FROM DocumentoIngreso AS DI INNER JOIN"
		strSQL &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
		strSQL &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
		strSQL &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
		strSQL &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
		strSQL &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
		strSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
		' Destino is the only outer join, so a document with no destination still appears, with
		' NombreDestino null. A missing match in any other joined table drops the document.
		strSQL &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
		strSQL &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
		' Configuration is matched on the warehouse, company and type triple. Each matching
		' configuration row yields its own copy of the document row.
		strSQL &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
		' The flag is compared to the literal text 'SI', so any other value, including null,
		' excludes the document.
		strSQL &= " WHERE ConfI.AplicaModuloPatios = 'SI'"
		strSQL &= " AND DI.IDEstadoIngreso IN (1,2)"
		' Keeps only documents not yet linked to any reception in RecepcionDoctoIngreso, which is
		' what separates this search from the one that needs an assigned dock.
		strSQL &= " AND DI.IDDocumentoIngreso NOT IN (SELECT IDDocumentoIngreso"
		strSQL &= " FROM RecepcionDoctoIngreso)"

		' Verificar que el condigo de la Bodega sea valido
		If IDBodega <> Nothing Then
			' The value is concatenated as a number without quotes. A value equal to Nothing,
			' which is 0 for a numeric property, adds no warehouse filter, so all warehouses are
			' returned.
			strSQL &= " AND DI.IDBodega = " & IDBodega.ToString
		End If

		' Verificar que el codigo de la compania sea valido
		If IDCompania <> Nothing Then
			' Same rule as the warehouse filter: Nothing or 0 means every company.
			strSQL &= " AND DI.IDCompania = " & IDCompania.ToString
		End If

		' Verificar que el codigo del usuario no sea nulo
		If IDUsuario <> Nothing And NombreVariable <> Nothing Then
			' Hides documents whose ID is stored as Valor in VariablesPC for this user under a
			' variable name starting with NombreVariable. For example, "Ingreso" also matches
			' "Ingreso2". Both strings must be non-empty, and single quotes are doubled so they
			' stay inside the SQL literal.
			strSQL &= " AND DI.IDDocumentoIngreso NOT IN (SELECT Valor FROM VariablesPC"
			strSQL &= " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
			strSQL &= " AND NombreVariable LIKE '" & Replace(NombreVariable, "'", "''") & "%')"
		End If

		' Verificar que la fecha inicio no sea nulo
		If FechaInicio <> Nothing Then
			' Both date bounds are inclusive and use whatever literal FormateaFecha produces.
			' Either bound can be set without the other.
			strSQL &= " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicio)
		End If

		' Verificar que la fecha fin no sea nulo
		If FechaFin <> Nothing Then
			strSQL &= " AND DI.FechaDocumento <= " & FormateaFecha(FechaFin)
		End If

        ' Only one search field applies per call. A CampoBusca that matches no Case adds no
        ' condition. Name and text fields use a prefix LIKE. Numeric ID fields go through Val,
        ' which keeps leading digits: "12abc" gives 12, and "abc" gives 0. IDOrigen is matched
        ' with LIKE rather than Val.
        Select Case CampoBusca
            Case "IDDocumentoIngreso"
                strSQL &= " AND DI.IDDocumentoIngreso LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDBodega"
                strSQL &= " AND DI.IDBodega= " & Val(ValorBusca)
            Case "Bodega"
                strSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoIngreso"
                strSQL &= " AND DI.IDTipoIngreso= " & Val(ValorBusca)
            Case "TipoIngreso"
                strSQL &= " AND TI.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEstadoIngreso"
                strSQL &= " AND DI.IDEstadoIngreso= " & Val(ValorBusca)
            Case "EstadoIngreso"
                strSQL &= " AND EI.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDOrigen"
                strSQL &= " AND DI.IDOrigen LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Origen"
                strSQL &= " AND O.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia"
                strSQL &= " AND DocumentoReferencia LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        ' Verificar el orden
        strSQL &= _ClausulaOrden()

		' Verificar el comando para crear la transaccion
		If _EsTransaccion = True Then
			' Ejecutar el query
            objDataSet = Conexion.SeleccionaDB(strSQL, "DocumentoIngreso", Comando)
		Else
			' Ejecutar el query
            objDataSet = Conexion.SeleccionaDB(strSQL, "DocumentoIngreso")
		End If

		' Salvar el error
		_Err = Conexion.Err
		' Both error values are overwritten on every call, so a success clears the error from an
		' earlier failed call.
		_ErrorStr = Conexion.ErrorStr

		' Resultado
		Return objDataSet
	End Function

    ' '
    ' ' Seleccionar los documentos de ingreso pendientes que tienen modulo de patios
    ' '
    Private Function _SeleccionaBuscaPendientesSinAndenConModPatioSimultaneo() As DataSet
        ' Objeto Conexion
        Dim Conexion = TipoDB("strConnSQL")
        ' Comando
        Dim strSQL As String
        ' DataSet
        Dim objDataSet As DataSet

        ' Crear la senteacia SQL
        strSQL = "SELECT  DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        ' Same select list and joins as the first search, but without the RecepcionDoctoIngreso
        ' exclusion. Documents with the yard module are returned whether or not they are already
        ' linked to a reception.
        strSQL &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        strSQL &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        strSQL &= " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, ConfI.AplicaModuloCitas"
        strSQL &= " FROM DocumentoIngreso AS DI INNER JOIN"
        strSQL &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSQL &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        strSQL &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        strSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        strSQL &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        strSQL &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        strSQL &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
        strSQL &= " WHERE ConfI.AplicaModuloPatios = 'SI'"
        ' Because there is no NOT IN on receptions here, a document can appear both in this result
        ' and in the one from _SeleccionaBuscaPendientesConAnden.
        strSQL &= " AND DI.IDEstadoIngreso IN (1,2)"

        ' Verificar que el condigo de la Bodega sea valido
        If IDBodega <> Nothing Then
            strSQL &= " AND DI.IDBodega = " & IDBodega.ToString
        End If

        ' Verificar que el codigo de la compania sea valido
        If IDCompania <> Nothing Then
            strSQL &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        ' Verificar que el codigo del usuario no sea nulo
        If IDUsuario <> Nothing And NombreVariable <> Nothing Then
            ' The same per-user VariablesPC exclusion as the first search, with the same rule that
            ' both IDUsuario and NombreVariable must be non-empty.
            strSQL &= " AND DI.IDDocumentoIngreso NOT IN (SELECT Valor FROM VariablesPC"
            strSQL &= " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
            strSQL &= " AND NombreVariable LIKE '" & Replace(NombreVariable, "'", "''") & "%')"
        End If

        ' Verificar que la fecha inicio no sea nulo
        If FechaInicio <> Nothing Then
            strSQL &= " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicio)
        End If

        ' Verificar que la fecha fin no sea nulo
        If FechaFin <> Nothing Then
            strSQL &= " AND DI.FechaDocumento <= " & FormateaFecha(FechaFin)
        End If

        ' The same field-to-condition mapping as the first search; the three copies must be kept
        ' in step when a field is added.
        Select Case CampoBusca
            Case "IDDocumentoIngreso"
                strSQL &= " AND DI.IDDocumentoIngreso LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDBodega"
                strSQL &= " AND DI.IDBodega= " & Val(ValorBusca)
            Case "Bodega"
                strSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoIngreso"
                strSQL &= " AND DI.IDTipoIngreso= " & Val(ValorBusca)
            Case "TipoIngreso"
                strSQL &= " AND TI.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEstadoIngreso"
                strSQL &= " AND DI.IDEstadoIngreso= " & Val(ValorBusca)
            Case "EstadoIngreso"
                strSQL &= " AND EI.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDOrigen"
                strSQL &= " AND DI.IDOrigen LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Origen"
                strSQL &= " AND O.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia"
                strSQL &= " AND DocumentoReferencia LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        ' Verificar el orden
        strSQL &= _ClausulaOrden()

        ' Verificar el comando para crear la transaccion
        If _EsTransaccion = True Then
            ' Ejecutar el query
            objDataSet = Conexion.SeleccionaDB(strSQL, "DocumentoIngreso", Comando)
        Else
            ' Ejecutar el query
            objDataSet = Conexion.SeleccionaDB(strSQL, "DocumentoIngreso")
        End If

        ' Salvar el error
        _Err = Conexion.Err
        ' Copied after every run, so the last call decides what _Err and _ErrorStr hold.
        _ErrorStr = Conexion.ErrorStr

        ' Resultado
        Return objDataSet
    End Function

    ' '
    ' ' Seleccionar los documentos de ingreso que tiene anden asignado
    ' '
    ' 20131018.
    Private Function _SeleccionaBuscaPendientesConAnden() As DataSet
        ' Objeto Conexion
        Dim Conexion = TipoDB("strConnSQL")
        ' Comando
        Dim strSQL As String
        ' DataSet
        Dim objDataSet As DataSet

        ' Crear la senteacia SQL
        strSQL = "SELECT DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        strSQL &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        strSQL &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        ' Adds the reception state, reception ID and dock (IDAnden) from the reception tables to
        ' the shared column list.
        strSQL &= " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, ConfI.AplicaModuloCitas, R.IDEstadoRecepcion, "
        strSQL &= " RDI.IDRecepcionTransporte, R.IDAnden"
        strSQL &= " FROM DocumentoIngreso AS DI INNER JOIN"
        strSQL &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSQL &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        strSQL &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        strSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        strSQL &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        strSQL &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        strSQL &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso INNER JOIN"
        ' These inner joins keep only documents linked to a reception. A document linked to
        ' several receptions is returned once per link. There is no yard-module condition here.
        strSQL &= " RecepcionDoctoIngreso AS RDI ON DI.IDDocumentoIngreso = RDI.IDDocumentoIngreso INNER JOIN"
        strSQL &= " RecepcionTransporte AS R ON RDI.IDRecepcionTransporte = R.IDRecepcionTransporte"
        ' Only the state condition is fixed. Unlike the other two searches, this one never applies
        ' the VariablesPC exclusion.
        strSQL &= " WHERE DI.IDEstadoIngreso IN (1,2)"

        ' Verificar que el condigo de la Bodega sea valido
        If IDBodega <> Nothing Then
            strSQL &= " AND DI.IDBodega = " & IDBodega.ToString
        End If

        ' Verificar que el codigo de la compania sea valido
        If IDCompania <> Nothing Then
            strSQL &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        ' Verificar que la fecha inicio no sea nulo
        If FechaInicio <> Nothing Then
            strSQL &= " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicio)
        End If

        ' Verificar que la fecha fin no sea nulo
        If FechaFin <> Nothing Then
            strSQL &= " AND DI.FechaDocumento <= " & FormateaFecha(FechaFin)
        End If

        ' Same search mapping as the other two methods, applied on top of the reception joins.
        Select Case CampoBusca
            Case "IDDocumentoIngreso"
                strSQL &= " AND DI.IDDocumentoIngreso LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDBodega"
                strSQL &= " AND DI.IDBodega= " & Val(ValorBusca)
            Case "Bodega"
                strSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoIngreso"
                strSQL &= " AND DI.IDTipoIngreso= " & Val(ValorBusca)
            Case "TipoIngreso"
                strSQL &= " AND TI.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEstadoIngreso"
                strSQL &= " AND DI.IDEstadoIngreso= " & Val(ValorBusca)
            Case "EstadoIngreso"
                strSQL &= " AND EI.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDOrigen"
                strSQL &= " AND DI.IDOrigen LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Origen"
                strSQL &= " AND O.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia"
                strSQL &= " AND DocumentoReferencia LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        ' Verificar el orden
        strSQL &= _ClausulaOrden()

        ' Verificar el comando para crear la transaccion
        If _EsTransaccion = True Then
            ' Ejecutar el query
            objDataSet = Conexion.SeleccionaDB(strSQL, "DocumentoIngreso", Comando)
        Else
            ' Ejecutar el query
            objDataSet = Conexion.SeleccionaDB(strSQL, "DocumentoIngreso")
        End If

        ' Salvar el error
        _Err = Conexion.Err
        ' The error copy here works the same way as in the other two searches.
        _ErrorStr = Conexion.ErrorStr

        ' Resultado
        Return objDataSet
    End Function

    ' '
    ' ' Construir la clausula ORDER BY con nombres de columna y direccion validos
    ' '
    Private Function _ClausulaOrden() As String
        ' A null CampoOrdena becomes an empty string. An empty string fails the pattern below, so
        ' no ORDER BY is added and the row order is left to the database.
        Dim Columnas As String = If(CampoOrdena Is Nothing, "", CampoOrdena.ToString)
        Dim Direccion As String = If(TipoOrdena Is Nothing, "", TipoOrdena.ToString.Trim)

        ' Accepts only a comma-separated list of names made of word characters, dots and square
        ' brackets, with spaces allowed around commas. "DI.FechaDocumento, B.Nombre" passes.
        ' "FechaDocumento DESC" fails because of the inner space, so the whole clause is dropped
        ' rather than partly applied.
        If Not Regex.IsMatch(Columnas, "^\s*[\w\.\[\]]+\s*(,\s*[\w\.\[\]]+\s*)*$") Then
            Return ""
        End If

        ' After Trim, only ASC or DESC in any case is kept, for example "desc". Any other text is
        ' dropped, so the ordering falls back to the database default direction.
        If Direccion <> "" AndAlso Not Regex.IsMatch(Direccion, "^(ASC|DESC)$", RegexOptions.IgnoreCase) Then
            Direccion = ""
        End If

        ' The leading space lets the result be appended straight after the last WHERE condition.
        ' When the direction is empty, the trailing space is harmless.
        Return " ORDER BY " & Columnas & " " & Direccion
    End Function

End Class
