''' <summary>
''' Reads and writes the HistRecepcionDoctoIngreso table, which pairs a transport reception ID with
''' an inbound document ID. It builds SQL text and runs it through the database object returned by
''' TipoDB("strConnSQL"). Callers set the ID properties, and for some queries the inherited sort and
''' search fields, before calling a public method, and each public method forwards to a private one
''' of the same name. Every database call copies Err and ErrorStr from the database object into the
''' inherited _Err and _ErrorStr, so callers check those after each call. Once Comando is assigned,
''' every operation except CargaComboDB runs on that command. Lookups either return a DataSet or, in
''' SeleccionaProceso, load the first row's IDs back into the properties.
''' </summary>
Public Class HistRecepcionDoctoIngreso_Class
	Inherits EntidadGenerica_Class

	''' <summary>
	''' Passed unchanged as the extra argument to EjecutaDB and SeleccionaDB whenever _EsTransaccion
	''' is True.
	''' </summary>
	Private _Comando As Object
	''' <summary>
	''' Chooses between the plain and the command-taking overloads of the database calls. Only the
	''' Comando setter changes it, and only to True. Assigning Comando = Nothing still leaves it
	''' True, and Reinicia does not clear it, so once Comando has been set the instance keeps using
	''' the command path.
	''' </summary>
	Private _EsTransaccion As Boolean = False
	Private _IDRecepcionTransporte As String
	Private _IDDocumentoIngreso As String
	''' <summary>
	''' Warehouse filter read only by the SeleccionaXAnden query, where it is inserted as an
	''' unquoted number; Reinicia leaves it unchanged.
	''' </summary>
	Private _IDBodega As Long
	''' <summary>
	''' Dock filter used together with _IDBodega in SeleccionaXAnden and likewise kept by Reinicia.
	''' </summary>
	Private _IDAnden As Integer

	''' <summary>
	''' SeleccionaLlave is served by SeleccionaProceso through _SeleccionaLlave. Values 1 to 4 are
	''' built by _CreaCondicion for Selecciona(OpcionConsulta). For SeleccionaBusca(OpcionConsulta),
	''' only SeleccionaXRecepcionPendientes is built, by _CreaCondicionBusca. SeleccionaProceso
	''' accepts only values 0 and 1.
	''' </summary>
	Public Enum OpcionConsulta
		SeleccionaLlave = 0
		SeleccionaXDoctoIngreso = 1
		SeleccionaXRecepcion = 2
        SeleccionaXAnden = 3
        SeleccionaXRecepcionPendientes = 4
    End Enum

	''' <summary>
	''' Positions of the search names offered for the RecepcionDoctoIngreso combo. Values 0 and 1
	''' follow the order of the name list passed in ComboBusqueda, and _ComboSeleccion converts a
	''' position back to a name through this enum.
	''' </summary>
	Private Enum TipoBusquedaRDI
		IDRecepcionTransporte
		IDDocumentoIngreso
	End Enum

	''' <summary>
	''' Same role for the DocumentoIngreso combo. The eight members, numbered 0 to 7, are in the
	''' same order as the names in ComboBusqueda, so reordering one without the other makes an index
	''' resolve to a different CampoBusca name.
	''' </summary>
	Private Enum TipoBusquedaDI
		IDDocumentoIngreso
		IDTipoIngreso
		TipoIngreso
		IDEstadoIngreso
		EstadoIngreso
		IDOrigen
		Origen
		DocumentoReferencia
	End Enum

	''' <summary>
	''' RecepcionTransporte has no case in ComboBusqueda or _ComboSeleccion, so for it nothing is
	''' loaded and no name is returned.
	''' </summary>
	Public Enum TipoComboBusqueda
		RecepcionDoctoIngreso
		DocumentoIngreso
		RecepcionTransporte
	End Enum

	''' <summary>
	''' Bulk delete criteria for Elimina(TipoEliminacion); PorRecepcion removes every pairing that
	''' belongs to one reception.
	''' </summary>
	Public Enum TipoElimina
		PorRecepcion
	End Enum

	''' <summary>
	''' Picks which key columns restrict the Count(*) built in _CreaCuentaCondicion.
	''' </summary>
	Public Enum OpcionCuenta
		CuentaPorLlave
		CuentaPorRecepcion
		CuentaPorDoctoIngreso
	End Enum

	Public Property Comando() As Object
		Get
			Return (_Comando)
		End Get

		Set(ByVal Value As Object)
			' Setting the command is what switches the instance to the command path; there is no
			' other way to turn it on.
			_Comando = Value
			_EsTransaccion = True
		End Set
	End Property

	Public Property IDRecepcionTransporte() As String
		Get
			Return (_IDRecepcionTransporte)
		End Get

		Set(ByVal Value As String)
			_IDRecepcionTransporte = Value
		End Set
	End Property

	Public Property IDDocumentoIngreso() As String
		Get
			Return (_IDDocumentoIngreso)
		End Get

		Set(ByVal Value As String)
			_IDDocumentoIngreso = Value
		End Set
	End Property

	Public Property IDBodega() As Long
		Get
			Return (_IDBodega)
		End Get

		Set(ByVal Value As Long)
			_IDBodega = Value
		End Set
	End Property

	Public Property IDAnden() As Integer
		Get
			Return (_IDAnden)
		End Get

		Set(ByVal Value As Integer)
			_IDAnden = Value
		End Set
	End Property

	''   Duplica las comillas simples para que un valor no rompa la cadena SQL
	Private Shared Function _TextoSQL(ByVal Valor As Object) As String
		' Example: A'B becomes A''B, which the server reads back as A'B inside the quoted literal.
		' Every string ID and search value in this class passes through here before being placed
		' between quotes.
		Return Replace(CStr(Valor), "'", "''")
	End Function

	''   Comprueba que el campo de ordenamiento sea un nombre de columna y el tipo sea ASC o DESC
	Private Function _OrdenValido() As Boolean
		' A blank or unset field fails the IsNullOrEmpty check, so callers fall back to their
		' default ORDER BY.
		Dim Campo As String = Trim(CStr(CampoOrdena))
		Dim Tipo As String = Trim(CStr(TipoOrdena))
		If String.IsNullOrEmpty(Campo) Then Return False
		' Accepts a single word or dotted words, such as IDDocumentoIngreso or HRDI.FechaInicio.
		' Anything containing a space, comma, parenthesis or quote, for example "Nombre DESC", is
		' rejected, and the caller's default order is used instead.
		If Not System.Text.RegularExpressions.Regex.IsMatch(Campo, "^\w+(\.\w+)*\z") Then Return False
		' An empty sort type passes and leaves the database's default direction. Case is ignored,
		' so "desc" is accepted.
		Return Tipo = "" OrElse String.Equals(Tipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(Tipo, "DESC", StringComparison.OrdinalIgnoreCase)
	End Function

	''' <summary>
	''' Inserts one row holding only the two IDs; IDBodega and IDAnden are not written.
	''' </summary>
	Private Sub _Agrega()
		''   DATABASE:Objeto en el que la librería de DB accede según el motor escogido.
		''   SQLCommand:Cadena de Texto temporal donde se arma el query para luego ejecutarse en el objeto DB
		''   SQLFieldsCommand:Variable de Texto temporal donde se arma los campos en el query para luego ejecutarse en el objeto DB
		''   SQLValuesCommand:Variable de Texto temporal donde se arma los valores en el query para luego ejecutarse en el objeto DB

		Dim DATABASE = TipoDB("strConnSQL")
		Dim SQLCommand As String = "INSERT INTO HistRecepcionDoctoIngreso(" _
				& "IDRecepcionTransporte, " _
				& "IDDocumentoIngreso)" _
				& " VALUES ('" _
				& _TextoSQL(Me.IDRecepcionTransporte) & "','" _
				& _TextoSQL(Me.IDDocumentoIngreso) & "')"

		' With a command set, the statement runs on the caller's command; otherwise the database
		' layer executes it on its own.
		If _EsTransaccion = True Then
			DATABASE.EjecutaDB(SQLCommand, Me.Comando)
		Else
			DATABASE.EjecutaDB(SQLCommand)
		End If

		' These two assignments are the class's only error channel. They overwrite any earlier
		' error state, so a success here also clears a previous failure.
		_Err = DATABASE.Err
		_ErrorStr = DATABASE.ErrorStr
	End Sub

	''' <summary>
	''' Deletes the row matching both ID properties; a pair that does not exist deletes nothing.
	''' </summary>
	Private Sub _Elimina()
		''   DATABASE:Objeto en el que la librería de DB accede según el motor escogido.
		''   SQLCommand:Cadena de Texto temporal donde se arma el query para luego ejecutarse en el objeto DB
		Dim DATABASE = TipoDB("strConnSQL")
		Dim SQLCommand As String = "DELETE FROM HistRecepcionDoctoIngreso" _
				& " WHERE IDRecepcionTransporte = '" & _TextoSQL(Me.IDRecepcionTransporte) & "'" _
				& " AND IDDocumentoIngreso = '" & _TextoSQL(Me.IDDocumentoIngreso) & "'"

		If _EsTransaccion = True Then
			DATABASE.EjecutaDB(SQLCommand, Me.Comando)
		Else
			DATABASE.EjecutaDB(SQLCommand)
		End If

		_Err = DATABASE.Err
		_ErrorStr = DATABASE.ErrorStr
	End Sub

	''' <summary>
	''' Builds the bulk DELETE. The statement starts without a filter, and the PorRecepcion case
	''' narrows it to one reception. For example, 'R1' gives DELETE FROM HistRecepcionDoctoIngreso
	''' WHERE IDRecepcionTransporte = 'R1', which removes every document linked to that reception.
	''' </summary>
	Private Function _CreaCadenaElimina(ByVal TipoEliminacion As TipoElimina)
		''   SQLCommand:Cadena de Texto temporal donde se arma el query para luego ejecutarse en el objeto DB
		Dim SQLCommand As String = "DELETE FROM HistRecepcionDoctoIngreso"
		Select Case TipoEliminacion
			Case Is = TipoElimina.PorRecepcion
				SQLCommand = SQLCommand _
						& " WHERE IDRecepcionTransporte = '" & _TextoSQL(Me.IDRecepcionTransporte) & "'"
		End Select
		Return (SQLCommand)
	End Function

	''' <summary>
	''' Overload chosen by the TipoElimina argument; it differs from the parameterless _Elimina only
	''' in where its SQL comes from.
	''' </summary>
	Private Sub _Elimina(ByVal TipoEliminacion As TipoElimina)
		''   DATABASE:Objeto en el que la librería de DB accede según el motor escogido.
		''   SQLCommand:Cadena de Texto temporal donde se arma el query para luego ejecutarse en el objeto DB
		Dim DATABASE = TipoDB("strConnSQL")

		Dim SQLCommand As String = _CreaCadenaElimina(TipoEliminacion)

		If _EsTransaccion = True Then
			DATABASE.EjecutaDB(SQLCommand, Me.Comando)
		Else
			DATABASE.EjecutaDB(SQLCommand)
		End If

		_Err = DATABASE.Err
		_ErrorStr = DATABASE.ErrorStr
	End Sub

	''' <summary>
	''' Returns every pairing with its document's details. Names come from INNER JOINs, so a pairing
	''' is left out if its document has no DocumentoIngreso row, or lacks a matching Bodega,
	''' Compania, TipoIngreso, EstadoIngreso, Procedencia, Origen or CondicionIngreso row. Destino
	''' is a LEFT JOIN, so a document without one still appears, with NombreDestino null.
	''' </summary>
	Private Function _Selecciona() As DataSet
		''   DATABASE:Objeto en el que la librería de DB accede según el motor escogido.
		''   SQLCommand:Cadena de Texto temporal donde se arma el query para luego ejecutarse en el objeto DB
		''   TmpDataSet:Resultado temporal de un datadapter al ejecutar la cadena sql en el objeto DB
		Dim DATABASE = TipoDB("strConnSQL")
		Dim SQLCommand As String = "SELECT  HRDI.IDRecepcionTransporte, HRDI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, "
		SQLCommand &= " DI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, "
		SQLCommand &= " DI.IDOrigen, O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, "
		SQLCommand &= " DI.DocumentoReferencia, DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2"

		SQLCommand &= " FROM HistRecepcionDoctoIngreso AS HRDI INNER JOIN"
		SQLCommand &= " DocumentoIngreso AS DI ON HRDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
		SQLCommand &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
		SQLCommand &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
		SQLCommand &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
		SQLCommand &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
		SQLCommand &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
		SQLCommand &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
		SQLCommand &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
		SQLCommand &= " Destino AS D ON DI.IDDestino = D.IDDestino" 

		' The caller's sort is used only if it passes _OrdenValido; otherwise rows come ordered by
		' document ID.
		If _OrdenValido() Then
			SQLCommand &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
		Else
			SQLCommand &= " ORDER BY HRDI.IDDocumentoIngreso"
		End If

		Dim TmpDataSet As DataSet
		If _EsTransaccion = True Then
			TmpDataSet = DATABASE.SeleccionaDB(SQLCommand, "HistRecepcionDoctoIngreso", Me.Comando)
		Else
			TmpDataSet = DATABASE.SeleccionaDB(SQLCommand, "HistRecepcionDoctoIngreso")
		End If

		_Err = DATABASE.Err
		_ErrorStr = DATABASE.ErrorStr

		Return (TmpDataSet)
	End Function

	''' <summary>
	''' Builds a complete SELECT for Selecciona(OpcionConsulta). Cases exist for options 1 to 4;
	''' SeleccionaLlave is handled by _SeleccionaLlave instead.
	''' </summary>
	Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
		''   SQLCommand:Cadena de Texto temporal donde se arma el query para luego ejecutarse en el objeto DB
		Dim SQLCommand As String

        Select Case OpcionConsulta
            Case Is = LORSANIX.HistRecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso
                ' Plain lookup on the history table alone, with no joins, so a document's
                ' receptions are returned even when its detail rows are missing.
                SQLCommand = "SELECT IDRecepcionTransporte, IDDocumentoIngreso"

                SQLCommand &= " FROM HistRecepcionDoctoIngreso"

                SQLCommand &= " WHERE IDDocumentoIngreso = '" & _TextoSQL(Me.IDDocumentoIngreso) & "'"

                ' The caller's sort is applied only when CampoOrdena and TipoOrdena are both set
                ' and pass _OrdenValido; otherwise the fixed order is used.
                If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
                    SQLCommand &= " ORDER BY IDDocumentoIngreso"
                Else
                    SQLCommand &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
                End If

            ' Same columns as _Selecciona plus ConfI.AplicaModuloPatios, restricted to one
            ' reception.
            Case Is = LORSANIX.HistRecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcion
                SQLCommand = "SELECT   HRDI.IDRecepcionTransporte, HRDI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, "
                SQLCommand &= " DI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, "
                SQLCommand &= " DI.IDOrigen, O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, "
                SQLCommand &= " DI.DocumentoReferencia, DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios"
                SQLCommand &= " FROM HistRecepcionDoctoIngreso AS HRDI INNER JOIN"
                SQLCommand &= " DocumentoIngreso AS DI ON HRDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
                SQLCommand &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
                SQLCommand &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
                SQLCommand &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
                SQLCommand &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
                SQLCommand &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
                SQLCommand &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
                SQLCommand &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
                SQLCommand &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
                ' This INNER JOIN matches IDBodega, IDCompania and IDTipoIngreso together. It
                ' drops any document with no ConfiguracionIngreso row for that exact combination,
                ' and repeats a document once per matching row if several match.
                SQLCommand &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"

                SQLCommand = SQLCommand _
                        & " WHERE HRDI.IDRecepcionTransporte = '" & _TextoSQL(Me.IDRecepcionTransporte) & "'"

                If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
                    SQLCommand &= " ORDER BY HRDI.IDDocumentoIngreso"
                Else
                    SQLCommand &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
                End If
            ' Lists the documents at one dock of one warehouse. The filters use IDBodega and
            ' IDAnden stored on the history row, inserted as unquoted numbers through ToString.
            ' Output columns are renamed to Documento, TipoIngreso, Descripcion and Origen, so
            ' consumers must read those aliases. The sort is fixed and ignores CampoOrdena.
            Case Is = LORSANIX.HistRecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXAnden
                SQLCommand = "SELECT HRDI.IDRecepcionTransporte, HRDI.IDDocumentoIngreso AS Documento, DI.IDTipoIngreso AS TipoIngreso, TI.Nombre AS Descripcion, DI.IDOrigen AS Origen, "
                SQLCommand += " O.Nombre AS NombreOrigen"
                SQLCommand += " FROM HistRecepcionDoctoIngreso AS HRDI INNER JOIN"
                SQLCommand += " DocumentoIngreso AS DI ON HRDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
                SQLCommand += " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
                SQLCommand += " Origen AS O ON DI.IDOrigen = O.IDOrigen"
                ' Only documents whose IDEstadoIngreso is 1 or 2 are listed; the pending options
                ' below use the same filter.
                SQLCommand += " WHERE DI.IDEstadoIngreso IN (1,2)"
                SQLCommand += " AND HRDI.IDBodega = " & Me.IDBodega.ToString() & " "
                SQLCommand += " AND HRDI.IDAnden = " & Me.IDAnden.ToString() & " "
                SQLCommand += " ORDER BY HRDI.IDDocumentoIngreso"
            ' Same as SeleccionaXRecepcion with the added state filter, which is why the reception
            ' condition starts with AND instead of WHERE.
            Case Is = LORSANIX.HistRecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcionPendientes
                SQLCommand = "SELECT  HRDI.IDRecepcionTransporte, HRDI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, "
                SQLCommand &= " DI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, "
                SQLCommand &= " DI.IDOrigen, O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, "
                SQLCommand &= " DI.DocumentoReferencia, DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios"
                SQLCommand &= " FROM HistRecepcionDoctoIngreso AS HRDI INNER JOIN"
                SQLCommand &= " DocumentoIngreso AS DI ON HRDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
                SQLCommand &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
                SQLCommand &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
                SQLCommand &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
                SQLCommand &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
                SQLCommand &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
                SQLCommand &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
                SQLCommand &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
                SQLCommand &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
                SQLCommand &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
                SQLCommand &= " WHERE DI.IDEstadoIngreso IN (1,2)"

                SQLCommand = SQLCommand _
                        & " AND HRDI.IDRecepcionTransporte = '" & _TextoSQL(Me.IDRecepcionTransporte) & "'"

                If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
                    SQLCommand &= " ORDER BY HRDI.IDDocumentoIngreso"
                Else
                    SQLCommand &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
                End If
        End Select

		Return (SQLCommand)

	End Function

	''' <summary>
	''' Runs the statement from _CreaCondicion. The option arrives as Integer and is converted back
	''' to the enum when passed on, so the public overload's value reaches the builder unchanged.
	''' </summary>
	Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
		''   DATABASE:Objeto en el que la librería de DB accede según el motor escogido.
		''   SQLCommand:Cadena de Texto temporal donde se arma el query para luego ejecutarse en el objeto DB
		''   TmpDataSet:Resultado temporal de un datadapter al ejecutar la cadena sql en el objeto DB
		Dim DATABASE = TipoDB("strConnSQL")

		Dim cadOuter As String = CadenaOuter()
		Dim SQLCommand As String = _CreaCondicion(OpcionConsulta, cadOuter)

		Dim TmpDataSet As DataSet
		If _EsTransaccion = True Then
			TmpDataSet = DATABASE.SeleccionaDB(SQLCommand, "HistRecepcionDoctoIngreso", Me.Comando)
		Else
			TmpDataSet = DATABASE.SeleccionaDB(SQLCommand, "HistRecepcionDoctoIngreso")
		End If

		_Err = DATABASE.Err
		_ErrorStr = DATABASE.ErrorStr

		Return (TmpDataSet)
	End Function

	''' <summary>
	''' Fetches one pairing by both keys with the same columns and joins as _Selecciona. A stored
	''' pairing whose lookup rows are missing therefore returns zero rows, and SeleccionaProceso
	''' then reports it as missing.
	''' </summary>
	Private Function _SeleccionaLlave() As DataSet
		''   DATABASE:Objeto en el que la librería de DB accede según el motor escogido.
		''   SQLCommand:Cadena de Texto temporal donde se arma el query para luego ejecutarse en el objeto DB
		''   TmpDataSet:Resultado temporal de un datadapter al ejecutar la cadena sql en el objeto DB
		Dim DATABASE = TipoDB("strConnSQL")
		Dim SQLCommand As String = "SELECT HRDI.IDRecepcionTransporte, HRDI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, "
		SQLCommand &= " DI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, "
		SQLCommand &= " DI.IDOrigen, O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, "
		SQLCommand &= " DI.DocumentoReferencia, DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2"
		SQLCommand &= " FROM HistRecepcionDoctoIngreso AS HRDI INNER JOIN"
		SQLCommand &= " DocumentoIngreso AS DI ON HRDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
		SQLCommand &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
		SQLCommand &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
		SQLCommand &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
		SQLCommand &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
		SQLCommand &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
		SQLCommand &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
		SQLCommand &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
		SQLCommand &= " Destino AS D ON DI.IDDestino = D.IDDestino"

		SQLCommand = SQLCommand _
				& " WHERE HRDI.IDRecepcionTransporte = '" & _TextoSQL(Me.IDRecepcionTransporte) & "'"

		SQLCommand = SQLCommand _
				& " AND HRDI.IDDocumentoIngreso = '" & _TextoSQL(Me.IDDocumentoIngreso) & "'"

		Dim TmpDataSet As DataSet
		If _EsTransaccion = True Then
			TmpDataSet = DATABASE.SeleccionaDB(SQLCommand, "HistRecepcionDoctoIngreso", Me.Comando)
		Else
			TmpDataSet = DATABASE.SeleccionaDB(SQLCommand, "HistRecepcionDoctoIngreso")
		End If

		_Err = DATABASE.Err
		_ErrorStr = DATABASE.ErrorStr

		Return (TmpDataSet)
	End Function

	''' <summary>
	''' Prefix search over all pairings, driven by the inherited CampoBusca and ValorBusca.
	''' </summary>
	Private Function _SeleccionaBusca() As DataSet
		''   DATABASE:Objeto en el que la librería de DB accede según el motor escogido.
		''   SQLCommand:Cadena de Texto temporal donde se arma el query para luego ejecutarse en el objeto DB
		''   TmpDataSet:Resultado temporal de un datadapter al ejecutar la cadena sql en el objeto DB
		Dim DATABASE = TipoDB("strConnSQL")
		Dim SQLCommand As String = "SELECT HRDI.IDRecepcionTransporte, HRDI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, "
		SQLCommand &= " DI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, "
		SQLCommand &= " DI.IDOrigen, O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, "
		SQLCommand &= " DI.DocumentoReferencia, DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2"

		SQLCommand &= " FROM HistRecepcionDoctoIngreso AS HRDI INNER JOIN"
		SQLCommand &= " DocumentoIngreso AS DI ON HRDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
		SQLCommand &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
		SQLCommand &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
		SQLCommand &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
		SQLCommand &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
		SQLCommand &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
		SQLCommand &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
		SQLCommand &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
		SQLCommand &= " Destino AS D ON DI.IDDestino = D.IDDestino"

		' The always-true 1 = 1 lets each optional filter start with AND without checking whether
		' a WHERE already exists.
		SQLCommand &= " WHERE 1 = 1"

		' Only two CampoBusca names add a filter here; any other name, including the
		' DocumentoIngreso combo names, returns every row. Example: CampoBusca
		' "IDDocumentoIngreso" with ValorBusca "DI1" adds HRDI.IDDocumentoIngreso LIKE 'DI1%',
		' which matches DI1, DI10 and DI1A.
		Select Case CampoBusca
			Case Is = "IDRecepcionTransporte"
				SQLCommand &= " AND HRDI.IDRecepcionTransporte LIKE '" & _TextoSQL(Me.ValorBusca) & "%'"
			Case Is = "IDDocumentoIngreso"
				SQLCommand &= " AND HRDI.IDDocumentoIngreso LIKE '" & _TextoSQL(Me.ValorBusca) & "%'"
		End Select


		' Same sort rule as _Selecciona: validated caller order, or document ID.
		If _OrdenValido() Then
			SQLCommand &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
		Else
			SQLCommand &= " ORDER BY HRDI.IDDocumentoIngreso"
		End If

		Dim TmpDataSet As DataSet
		If _EsTransaccion = True Then
			TmpDataSet = DATABASE.SeleccionaDB(SQLCommand, "HistRecepcionDoctoIngreso", Me.Comando)
		Else
			TmpDataSet = DATABASE.SeleccionaDB(SQLCommand, "HistRecepcionDoctoIngreso")
		End If

		_Err = DATABASE.Err
		_ErrorStr = DATABASE.ErrorStr

		Return (TmpDataSet)
	End Function

	''' <summary>
	''' Builds the search for SeleccionaBusca(OpcionConsulta). Only SeleccionaXRecepcionPendientes
	''' has a case; it combines the pending-reception query for one reception with at most one
	''' CampoBusca filter.
	''' </summary>
	Private Function _CreaCondicionBusca(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
		''   SQLCommand:Cadena de Texto temporal donde se arma el query para luego ejecutarse en el objeto DB
		Dim SQLCommand As String

		Select Case OpcionConsulta
			Case Is = LORSANIX.HistRecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcionPendientes
				SQLCommand = "SELECT HRDI.IDRecepcionTransporte, HRDI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, "
				SQLCommand &= " HRDI.IDRecepcionTransporte, DI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, "
				SQLCommand &= " DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, "
				SQLCommand &= " DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, "
				SQLCommand &= " ConfI.AplicaModuloPatios"
				SQLCommand &= " FROM HistRecepcionDoctoIngreso AS HRDI INNER JOIN"
				SQLCommand &= " DocumentoIngreso AS DI ON HRDI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
				SQLCommand &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
				SQLCommand &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
				SQLCommand &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
				SQLCommand &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
				SQLCommand &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
				SQLCommand &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
				SQLCommand &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
				SQLCommand &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
				SQLCommand &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
				SQLCommand &= " WHERE DI.IDEstadoIngreso IN (1,2)"
				SQLCommand = SQLCommand _
						& " AND HRDI.IDRecepcionTransporte = '" & _TextoSQL(Me.IDRecepcionTransporte) & "'"

				' These names match what ComboSeleccion returns for the DocumentoIngreso combo.
				' ComboSeleccion never returns IDBodega or Bodega, so those two apply only when
				' CampoBusca is set directly. Name columns and IDOrigen use a prefix LIKE, while
				' the other ID columns use equality against a quoted value. An unlisted name adds
				' no filter.
				Select Case CampoBusca
					Case Is = "IDDocumentoIngreso"
						SQLCommand &= " AND HRDI.IDDocumentoIngreso LIKE '" & _TextoSQL(Me.ValorBusca) & "%'"
					Case Is = "IDBodega"
						SQLCommand &= " AND DI.IDBodega= '" & _TextoSQL(Me.ValorBusca) & "'"
					Case Is = "Bodega"
						SQLCommand &= " AND B.Nombre LIKE '" & _TextoSQL(Me.ValorBusca) & "%'"
					Case Is = "IDTipoIngreso"
						SQLCommand &= " AND DI.IDTipoIngreso= '" & _TextoSQL(Me.ValorBusca) & "'"
					Case Is = "TipoIngreso"
						SQLCommand &= " AND TI.Nombre LIKE '" & _TextoSQL(Me.ValorBusca) & "%'"
					Case Is = "IDEstadoIngreso"
						SQLCommand &= " AND DI.IDEstadoIngreso= '" & _TextoSQL(Me.ValorBusca) & "'"
					Case Is = "EstadoIngreso"
						SQLCommand &= " AND EI.Nombre LIKE '" & _TextoSQL(Me.ValorBusca) & "%'"
					Case Is = "IDOrigen"
						SQLCommand &= " AND DI.IDOrigen LIKE '" & _TextoSQL(Me.ValorBusca) & "%'"
					Case Is = "Origen"
						SQLCommand &= " AND O.Nombre LIKE '" & _TextoSQL(Me.ValorBusca) & "%'"
					Case Is = "DocumentoReferencia"
						SQLCommand &= " AND DocumentoReferencia LIKE '" & _TextoSQL(Me.ValorBusca) & "%'"
				End Select

				' Same sort rule as in _CreaCondicion: both sort values must be set and pass
				' _OrdenValido.
				If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
					SQLCommand &= " ORDER BY HRDI.IDDocumentoIngreso"
				Else
					SQLCommand &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
				End If
		End Select

		Return (SQLCommand)

	End Function

	''' <summary>
	''' Runs the statement from _CreaCondicionBusca with the same command choice and error copying
	''' as the other selects.
	''' </summary>
	Private Function _SeleccionaBusca(ByVal OpcionConsulta As Integer) As DataSet
		''   DATABASE:Objeto en el que la librería de DB accede según el motor escogido.
		''   SQLCommand:Cadena de Texto temporal donde se arma el query para luego ejecutarse en el objeto DB
		''   TmpDataSet:Resultado temporal de un datadapter al ejecutar la cadena sql en el objeto DB
		Dim DATABASE = TipoDB("strConnSQL")

		Dim cadOuter As String = CadenaOuter()
		Dim SQLCommand As String = _CreaCondicionBusca(OpcionConsulta, cadOuter)

		Dim TmpDataSet As DataSet
		If _EsTransaccion = True Then
			TmpDataSet = DATABASE.SeleccionaDB(SQLCommand, "HistRecepcionDoctoIngreso", Me.Comando)
		Else
			TmpDataSet = DATABASE.SeleccionaDB(SQLCommand, "HistRecepcionDoctoIngreso")
		End If

		_Err = DATABASE.Err
		_ErrorStr = DATABASE.ErrorStr

		Return (TmpDataSet)
	End Function

	''' <summary>
	''' Loads a single pairing into the properties instead of returning rows. Only SeleccionaLlave
	''' and SeleccionaXDoctoIngreso are accepted. With SeleccionaXDoctoIngreso, the first row in
	''' sort order supplies IDRecepcionTransporte, so a document linked to several receptions yields
	''' just one of them.
	''' </summary>
	Private Sub _SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
		''   TmpDataSet:Resultado temporal de un datadapter al ejecutar la cadena sql en el objeto DB
		''   TmpDataTable:Resultado temporal de un datatable al buscar en TmpDataSet.tables(0)
		Dim TmpDataSet As DataSet
		Dim TmpDataTable As DataTable

		Select Case OpcionConsulta
			Case Is = LORSANIX.HistRecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaLlave
				TmpDataSet = _SeleccionaLlave()
			Case Is = LORSANIX.HistRecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso
				TmpDataSet = _Selecciona(OpcionConsulta)
			' Any other option sets the error, and no query is run.
			Case Else
				_Err = True
				_ErrorStr = "Opción de consulta no válida para SeleccionaProceso en la entidad HistRecepcionDoctoIngreso"
		End Select

		' _Err here reflects the selector just run, or the invalid option, because each selector
		' overwrites it. An earlier error therefore does not block this read.
		If _Err = False Then
			TmpDataTable = TmpDataSet.Tables(0)
			' An empty result is turned into an error. Its message quotes the IDs as currently
			' set, which still hold the caller's input because nothing was copied.
			If TmpDataTable.Rows.Count > 0 Then
				Me.IDRecepcionTransporte = TmpDataTable.Rows(0)("IDRecepcionTransporte")
				Me.IDDocumentoIngreso = TmpDataTable.Rows(0)("IDDocumentoIngreso")
			Else
				''   No existe información a desplegar
				_Err = True
				_ErrorStr = "Falta información en la entidad HistRecepcionDoctoIngreso para el IDRecepcionTransporte " & Me.IDRecepcionTransporte & " y IDDocumentoIngreso " & Me.IDDocumentoIngreso
			End If
		End If

		' Both objects are disposed whether or not the lookup succeeded.
		If Not (TmpDataSet Is Nothing) Then
			TmpDataSet.Dispose()
			TmpDataSet = Nothing
		End If
		If Not (TmpDataTable Is Nothing) Then
			TmpDataTable.Dispose()
			TmpDataTable = Nothing
		End If

	End Sub

	''' <summary>
	''' Turns a combo position back into a CampoBusca name through the private enums. Example:
	''' DocumentoIngreso with Seleccion 4 matches TipoBusquedaDI.EstadoIngreso and returns
	''' "EstadoIngreso". An unknown combo type or an out-of-range position leaves CampoBusqueda
	''' unassigned, and the function returns Nothing.
	''' </summary>
	Private Function _ComboSeleccion(ByVal iTipoComboBusqueda As TipoComboBusqueda, ByVal Seleccion As Integer) As String
		Dim CampoBusqueda As String
		Select Case iTipoComboBusqueda
			Case Is = LORSANIX.HistRecepcionDoctoIngreso_Class.TipoComboBusqueda.RecepcionDoctoIngreso
				Select Case Seleccion
					Case Is = TipoBusquedaRDI.IDRecepcionTransporte
						CampoBusqueda = "IDRecepcionTransporte"
					Case Is = TipoBusquedaRDI.IDDocumentoIngreso
						CampoBusqueda = "IDDocumentoIngreso"
				End Select
			Case Is = LORSANIX.HistRecepcionDoctoIngreso_Class.TipoComboBusqueda.DocumentoIngreso
				Select Case Seleccion
					Case Is = TipoBusquedaDI.IDDocumentoIngreso
						CampoBusqueda = "IDDocumentoIngreso"
					Case Is = TipoBusquedaDI.IDTipoIngreso
						CampoBusqueda = "IDTipoIngreso"
					Case Is = TipoBusquedaDI.TipoIngreso
						CampoBusqueda = "TipoIngreso"
					Case Is = TipoBusquedaDI.IDEstadoIngreso
						CampoBusqueda = "IDEstadoIngreso"
					Case Is = TipoBusquedaDI.EstadoIngreso
						CampoBusqueda = "EstadoIngreso"
					Case Is = TipoBusquedaDI.IDOrigen
						CampoBusqueda = "IDOrigen"
					Case Is = TipoBusquedaDI.Origen
						CampoBusqueda = "Origen"
					Case Is = TipoBusquedaDI.DocumentoReferencia
						CampoBusqueda = "DocumentoReferencia"
				End Select
		End Select
		Return (CampoBusqueda)
	End Function

	''' <summary>
	''' Clears only the two IDs and the error state; IDBodega, IDAnden, Comando and the command path
	''' are kept.
	''' </summary>
	Private Sub _Reinicia()
		Me.IDRecepcionTransporte = Nothing
		Me.IDDocumentoIngreso = Nothing

		_Err = False
		_ErrorStr = Nothing
	End Sub
	''' <summary>
	''' Builds a Count(*) query that returns one row with column nRegistros. CuentaPorLlave tells
	''' whether a given pairing exists; the other two count pairings per reception or per document.
	''' </summary>
	Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
		''   SQLCommand:Cadena de Texto temporal donde se arma el query para luego ejecutarse en el objeto DB
		Dim SQLCommand As String

		Select Case OpcionCuenta
			Case Is = LORSANIX.HistRecepcionDoctoIngreso_Class.OpcionCuenta.CuentaPorLlave
				SQLCommand = "SELECT Count(*) AS nRegistros"
				SQLCommand &= " FROM HistRecepcionDoctoIngreso"
				SQLCommand = SQLCommand _
						& " WHERE IDRecepcionTransporte = '" & _TextoSQL(Me.IDRecepcionTransporte) & "'"

				SQLCommand = SQLCommand _
						& " AND IDDocumentoIngreso = '" & _TextoSQL(Me.IDDocumentoIngreso) & "'"

			Case Is = LORSANIX.HistRecepcionDoctoIngreso_Class.OpcionCuenta.CuentaPorRecepcion
				SQLCommand = "SELECT Count(*) AS nRegistros"
				SQLCommand &= " FROM HistRecepcionDoctoIngreso"
				SQLCommand = SQLCommand _
						& " WHERE IDRecepcionTransporte = '" & _TextoSQL(Me.IDRecepcionTransporte) & "'"

			Case Is = LORSANIX.HistRecepcionDoctoIngreso_Class.OpcionCuenta.CuentaPorDoctoIngreso
				SQLCommand = "SELECT Count(*) AS nRegistros"
				SQLCommand &= " FROM HistRecepcionDoctoIngreso"
				SQLCommand = SQLCommand _
						& " WHERE IDDocumentoIngreso = '" & _TextoSQL(Me.IDDocumentoIngreso) & "'"

		End Select

		Return (SQLCommand)

	End Function

	''' <summary>
	''' Runs the count and returns it. On a database failure the result stays 0 and the error is
	''' copied into _Err and _ErrorStr.
	''' </summary>
	Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
		Dim n As Integer = 0
		Dim DATABASE = TipoDB("strConnSQL")
		Dim cadOuter As String = CadenaOuter()
		Dim SQLCommand As String
		SQLCommand &= _CreaCuentaCondicion(OpcionCuenta, cadOuter)

		Dim ds As DataSet
		If _EsTransaccion = True Then
			ds = DATABASE.SeleccionaDB(SQLCommand, "HistRecepcionDoctoIngreso", Me.Comando)
		Else
			ds = DATABASE.SeleccionaDB(SQLCommand, "HistRecepcionDoctoIngreso")
		End If

		Dim tabla As DataTable

		If Not DATABASE.err Then
			tabla = ds.Tables(0)
			If tabla.Rows.Count > 0 Then
				' A null count becomes 0, because IIf yields Nothing and Nothing converts to
				' Integer 0.
				n = IIf(tabla.Rows(0).IsNull("nRegistros"), Nothing, tabla.Rows(0)("nRegistros"))
			End If
		Else
			_Err = DATABASE.Err
			_ErrorStr = DATABASE.ErrorStr
		End If

		If Not (ds Is Nothing) Then
			ds.Dispose()
			ds = Nothing
		End If
		If Not (tabla Is Nothing) Then
			tabla.Dispose()
			tabla = Nothing
		End If

		Return (n)
	End Function

	''' <summary>
	''' Fills a web DropDownList with the receptions linked to IDDocumentoIngreso, ordered by
	''' reception ID. Each item's text and value are both the reception ID. Unlike the other
	''' queries, it always uses the plain call, even when Comando is set.
	''' </summary>
	Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
		''   DATABASE:Objeto en el que la librería de DB accede según el motor escogido.
		''   SQLCommand:Cadena de Texto temporal donde se arma el query para luego ejecutarse en el objeto DB
		''   TmpDataSet:Resultado temporal de un datadapter al ejecutar la cadena sql en el objeto DB
		''   TmpDataTable:Resultado temporal de un datatable al buscar en TmpDataSet.tables(0)
		''   TmpDataRow:Resultado temporal de un datarow al hacer un loop por cada uno de los registros en TmpDataTable
		Dim DATABASE = TipoDB("strConnSQL")
		Dim SQLCommand As String = "SELECT IDRecepcionTransporte" _
				& " FROM HistRecepcionDoctoIngreso"
		SQLCommand = SQLCommand _
				& " WHERE IDDocumentoIngreso = '" & _TextoSQL(Me.IDDocumentoIngreso) & "'"
		SQLCommand &= " ORDER BY IDRecepcionTransporte"
		Dim TmpDataSet As DataSet = DATABASE.SeleccionaDB(SQLCommand, "HistRecepcionDoctoIngreso")
		Dim TmpDataTable As DataTable
		Dim TmpDataRow As DataRow
		_Err = DATABASE.Err
		_ErrorStr = DATABASE.ErrorStr
		If _Err = False Then
			TmpDataTable = TmpDataSet.Tables(0)
			' The list is cleared only after a successful query, so a failed query leaves the
			' previous items in place.
			ComboBox.Items.Clear()
			If TmpDataTable.Rows.Count > 0 Then
				For Each TmpDataRow In TmpDataTable.Rows
					ComboBox.Items.Add(TmpDataRow("IDRecepcionTransporte"))
					ComboBox.Items(ComboBox.Items.Count - 1).Value = TmpDataRow("IDRecepcionTransporte")
				Next
			End If
		End If
		If Not (TmpDataSet Is Nothing) Then
			TmpDataSet.Dispose()
			TmpDataSet = Nothing
		End If
		If Not (TmpDataTable Is Nothing) Then
			TmpDataTable.Dispose()
			TmpDataTable = Nothing
		End If
	End Sub

	Public Sub Agrega()
		_Agrega()
	End Sub

	Public Sub Elimina()
		_Elimina()
	End Sub

	''' <summary>
	''' Bulk delete; see _CreaCadenaElimina for the filter each TipoElimina value produces.
	''' </summary>
	Public Sub Elimina(ByVal TipoEliminacion As TipoElimina)
		_Elimina(TipoEliminacion)
	End Sub

	''' <summary>
	''' All pairings with document details, in the validated caller order or by document ID.
	''' </summary>
	Public Function Selecciona() As DataSet
		Return (_Selecciona())
	End Function

	''' <summary>
	''' Accepts options 1 to 4; see _CreaCondicion for each query's filters and columns.
	''' </summary>
	Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
		Return (_Selecciona(OpcionConsulta))
	End Function

	Public Function SeleccionaLlave() As DataSet
		Return (_SeleccionaLlave())
	End Function

	''' <summary>
	''' Searches using CampoBusca and ValorBusca; only the IDRecepcionTransporte and
	''' IDDocumentoIngreso names filter.
	''' </summary>
	Public Function SeleccionaBusca() As DataSet
		Return (_SeleccionaBusca())
	End Function

	''' <summary>
	''' Searches the pending documents of IDRecepcionTransporte; the other CampoBusca names apply
	''' here.
	''' </summary>
	Public Function SeleccionaBusca(ByVal OpcionConsulta As OpcionConsulta) As DataSet
		Return (_SeleccionaBusca(OpcionConsulta))
	End Function

	''' <summary>
	''' Reports its result through the ID properties, _Err and _ErrorStr rather than a return value.
	''' </summary>
	Public Sub SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
		_SeleccionaProceso(OpcionConsulta)
	End Sub

	''' <summary>
	''' Passes a comma-separated name list to the inherited _ComboBusqueda. Each list's order
	''' matches the private enum that ComboSeleccion uses to map a chosen position back to a name.
	''' </summary>
	Public Sub ComboBusqueda(ByVal iTipoComboBusqueda As TipoComboBusqueda, ByRef ddlBusqueda As Object)
		Select Case iTipoComboBusqueda
			Case Is = LORSANIX.HistRecepcionDoctoIngreso_Class.TipoComboBusqueda.RecepcionDoctoIngreso
				_ComboBusqueda("IDRecepcionTransporte, IDDocumentoIngreso", ddlBusqueda)

			Case Is = LORSANIX.HistRecepcionDoctoIngreso_Class.TipoComboBusqueda.DocumentoIngreso
                _ComboBusqueda("IDDocumentoIngreso, IDTipoIngreso, TipoIngreso, IDEstadoIngreso, EstadoIngreso, IDOrigen, Origen, DocumentoReferencia", ddlBusqueda)

        End Select

	End Sub

	''' <summary>
	''' The empty-string initializer is overwritten, so an unmatched combo type or position returns
	''' Nothing rather than "".
	''' </summary>
	Public Function ComboSeleccion(ByVal iTipoComboBusqueda As TipoComboBusqueda, ByVal Seleccion As Integer) As String
		Dim CampoBusqueda As String = ""
		CampoBusqueda = _ComboSeleccion(iTipoComboBusqueda, Seleccion)
		Return (CampoBusqueda)
	End Function

	Public Sub Reinicia()
		_Reinicia()
	End Sub

	''' <summary>
	''' The count is computed as an Integer and returned widened to Double.
	''' </summary>
	Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
		Return (_CuentaPorCondicion(OpcionCuenta))
	End Function

	''' <summary>
	''' Fills the given list from the database; see _CargaComboDB for how items are built and when
	''' they are cleared.
	''' </summary>
	Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
		_CargaComboDB(ComboBox)
	End Sub

End Class
