' Builds and runs SQL Server queries over DocumentoIngreso. It finds intake documents in states 1
' or 2 whose start/end window covers today and that have no RecepcionDoctoIngreso row, and it
' builds COUNT queries and loads one document row into this object. Every query reads its filters
' from instance properties (IDBodega, IDCompania, the date fields, CampoBusca, ValorBusca,
' CampoOrdena, TipoOrdena), so callers set those first. Results come back as DataSets, with
' failures reported through _Err and _ErrorStr rather than exceptions. _SeleccionaBusca picks
' which search runs, and _CadenaOrden always supplies the closing ORDER BY.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Math


Partial Public Class DocumentoIngreso_Class
    Inherits EntidadGenerica_Class

    '+++++++++++++Atributos relacionados con otras clases+++++++++++++++++++

    '====================Codigo para Modificacion PAra Pendientes=============================

    Private Function _SeleccionaBuscaPendientesSinAnden() As DataSet
        ' Declared without a type, so every call on ConnSQL is late-bound, which Option Strict Off
        ' permits.
        Dim ConnSQL 'Objeto que contiene la cadena conexion
        Dim cadSQL As String

        ' Only SeleccionaDB, Err and ErrorStr are used on the object TipoDB returns.
        ConnSQL = TipoDB("strConnSQL")

        ' The ConfiguracionIngreso flags AplicaModuloPatios and AplicaModuloCitas come back with
        ' each row, so callers can tell per warehouse, company and intake type which modules
        ' apply.
        cadSQL = "SELECT  DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        cadSQL &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        cadSQL &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        cadSQL &= " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, ConfI.AplicaModuloCitas"
        cadSQL &= " FROM DocumentoIngreso AS DI INNER JOIN"
        cadSQL &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        cadSQL &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        cadSQL &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        cadSQL &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        cadSQL &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        cadSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        ' Destino is the only outer join, so a document with no destination still appears with
        ' NombreDestino null. A document missing any other lookup row, or lacking a
        ' ConfiguracionIngreso row for its IDBodega/IDCompania/IDTipoIngreso combination, is
        ' dropped.
        cadSQL &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        cadSQL &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        cadSQL &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
        cadSQL &= " WHERE DI.IDEstadoIngreso IN (1,2)"

        ' Both DateDiff(day, …) tests count calendar-day boundaries, so time of day is ignored. A
        ' window ending today gives DateDiff(today, today) = 0 and qualifies. One that ended
        ' yesterday gives -1 and is excluded, as is one starting tomorrow.
        cadSQL &= " AND DateDiff(day, DI.FechaInicio, getdate()) >= 0 and DateDiff(day, getdate(), DI.FechaFin ) >= 0 "

        ' Any document that already has a reception record is left out, whatever its state.
        cadSQL &= " AND DI.IDDocumentoIngreso NOT IN (SELECT IDDocumentoIngreso"
        cadSQL &= " FROM RecepcionDoctoIngreso)"

        ' Zero means "no filter" for both the warehouse and company IDs.
        If IDBodega <> 0 Then
            cadSQL &= " AND DI.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> 0 Then
            cadSQL &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        ' Nothing for a Date is its default value, so an unset date adds no condition. These
        ' properties filter DI.FechaDocumento, not the DI.FechaInicio/FechaFin window columns.
        ' FormateaFecha's result is concatenated without quotes, so it supplies the full literal.
        If FechaInicio <> Nothing Then
            cadSQL &= " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicio)
        End If
        If FechaFin <> Nothing Then
            cadSQL &= " AND DI.FechaDocumento <= " & FormateaFecha(FechaFin)
        End If

        Dim DtsTemp As DataSet
        ' Text fields use a prefix LIKE with single quotes doubled, so O'Brien becomes LIKE
        ' 'O''Brien%'. Numeric IDs go through Val and invariant formatting, so "12abc" becomes 12
        ' and non-numeric text becomes 0. A CampoBusca that matches no case adds nothing. The
        ' "IDBodega" case is ANDed with the IDBodega property filter above.
        Select Case CampoBusca
            Case "IDDocumentoIngreso"
                cadSQL &= " AND DI.IDDocumentoIngreso LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDBodega"
                cadSQL &= " AND DI.IDBodega= " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "Bodega"
                cadSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoIngreso"
                cadSQL &= " AND DI.IDTipoIngreso= " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "TipoIngreso"
                cadSQL &= " AND TI.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEstadoIngreso"
                cadSQL &= " AND DI.IDEstadoIngreso= " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "EstadoIngreso"
                cadSQL &= " AND EI.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDOrigen"
                ' IDOrigen is matched as a text prefix, unlike the other ID cases.
                cadSQL &= " AND DI.IDOrigen LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Origen"
                cadSQL &= " AND O.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia"
                cadSQL &= " AND DocumentoReferencia LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        ' The ORDER BY has to be the last clause, so it is appended only after every WHERE
        ' condition.
        cadSQL &= _CadenaOrden()

        ' Inside a transaction the instance's Comando is passed so the read goes through that
        ' command. Otherwise SeleccionaDB runs the query on its own.
        If _EsTransaccion = True Then
            DtsTemp = ConnSQL.SeleccionaDB(cadSQL, "DocumentoIngreso", Comando)
        Else
            DtsTemp = ConnSQL.SeleccionaDB(cadSQL, "DocumentoIngreso")
        End If

        ' DtsTemp is returned even when _Err is set, so callers must check _Err before using the
        ' DataSet.
        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr

        Return DtsTemp

    End Function

    ''' <summary>
    ''' Same base query and filters as _SeleccionaBuscaPendientesSinAnden, but CampoBusca is
    ''' ignored. ValorBusca is taken as an IDCitaTransporte, and only documents linked to that
    ''' appointment are kept.
    ''' </summary>
    Private Function _SeleccionaBuscaPendientesSinAndenConCita() As DataSet
        Dim ConnSQL 'Objeto que contiene la cadena conexion
        Dim cadSQL As String

        ConnSQL = TipoDB("strConnSQL")

        cadSQL = "SELECT  DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        cadSQL &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        cadSQL &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        cadSQL &= " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, ConfI.AplicaModuloCitas"
        cadSQL &= " FROM DocumentoIngreso AS DI INNER JOIN"
        cadSQL &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        cadSQL &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        cadSQL &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        cadSQL &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        cadSQL &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        cadSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        cadSQL &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        cadSQL &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        cadSQL &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
        cadSQL &= " WHERE DI.IDEstadoIngreso IN (1,2)"

        cadSQL &= " AND DateDiff(day, DI.FechaInicio, getdate()) >= 0 and DateDiff(day, getdate(), DI.FechaFin ) >= 0 "

        cadSQL &= " AND DI.IDDocumentoIngreso NOT IN (SELECT IDDocumentoIngreso"
        cadSQL &= " FROM RecepcionDoctoIngreso)"

        If IDBodega <> 0 Then
            cadSQL &= " AND DI.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> 0 Then
            cadSQL &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        If FechaInicio <> Nothing Then
            cadSQL &= " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicio)
        End If
        If FechaFin <> Nothing Then
            cadSQL &= " AND DI.FechaDocumento <= " & FormateaFecha(FechaFin)
        End If

        ' This is an exact match, not a prefix LIKE. The NOLOCK hint reads CitaDoctoIngreso
        ' without taking shared locks, so rows from uncommitted work can be seen.
        cadSQL &= " AND DI.IDDocumentoIngreso In (SELECT IDDocumentoIngreso From CitaDoctoIngreso(NOLOCK)Where IDCitaTransporte='" & Replace(ValorBusca, "'", "''") & "' )"

        cadSQL &= _CadenaOrden()

        Dim DtsTemp As DataSet

        If _EsTransaccion = True Then
            DtsTemp = ConnSQL.SeleccionaDB(cadSQL, "DocumentoIngreso", Comando)
        Else
            DtsTemp = ConnSQL.SeleccionaDB(cadSQL, "DocumentoIngreso")
        End If

        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr

        Return DtsTemp

    End Function




    ''' <summary>
    ''' Splits CampoOrdena on dots and brackets each part, so " DI.FechaDocumento " becomes
    ''' [DI].[FechaDocumento]. TipoOrdena only counts as ASC or DESC, in any letter case. Any other
    ''' value adds no direction, leaving SQL Server's default ascending order.
    ''' </summary>
    Private Function _CadenaOrden() As String
        Dim partes As String() = Trim(CStr(CampoOrdena)).Split("."c)
        For i As Integer = 0 To partes.Length - 1
            ' Existing outer brackets are stripped before rewrapping so "[B]" does not become
            ' "[[B]]". Any ] left inside is doubled, so a]b becomes [a]]b].
            partes(i) = "[" & Replace(partes(i).Trim().TrimStart("["c).TrimEnd("]"c), "]", "]]") & "]"
        Next
        Dim direccion As String = ""
        Dim tipo As String = Trim(CStr(TipoOrdena))
        If String.Equals(tipo, "DESC", StringComparison.OrdinalIgnoreCase) Then
            direccion = " DESC"
        ElseIf String.Equals(tipo, "ASC", StringComparison.OrdinalIgnoreCase) Then
            direccion = " ASC"
        End If
        Return " ORDER BY " & String.Join(".", partes) & direccion
    End Function

    ''' <summary>
    ''' Routes a search option to its query builder. An option not listed leaves the function result
    ''' at Nothing, with _Err untouched.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Select Case OpcionConsulta

            Case OpcionConsulta.SeleccionaPendientesSinAnden
                _SeleccionaBusca = _SeleccionaBuscaPendientesSinAnden()
            Case OpcionConsulta.SeleccionaPendientesConAnden
                _SeleccionaBusca = _SeleccionaBuscaPendientesConAnden()

            Case OpcionConsulta.SeleccionaPendientesSinAndenConModPatio
                _SeleccionaBusca = _SeleccionaBuscaPendientesSinAndenConModPatio()

            Case OpcionConsulta.SeleccionaPendientesSinAndenConModPatioSimultaneo
                _SeleccionaBusca = _SeleccionaBuscaPendientesSinAndenConModPatioSimultaneo()


            Case OpcionConsulta.SeleccionaPendientesSinAndenConModCita
                _SeleccionaBusca = _SeleccionaBuscaPendientesSinAndenConModCita()


            Case OpcionConsulta.SeleccionaPendientesSinAndenConCita
                _SeleccionaBusca = _SeleccionaBuscaPendientesSinAndenConCita()

        End Select

    End Function

    ''' <summary>
    ''' Runs one of three single-document queries and copies the first returned row into this
    ''' object's properties. Any extra rows are ignored.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        Dim dtsTemp As DataSet
        Dim dtTemp As DataTable
        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaLlave
                dtsTemp = _SeleccionaLlave()
            Case OpcionConsulta.SeleccionaTipoTarea
                dtsTemp = _Selecciona(OpcionConsulta)
            Case OpcionConsulta.SeleccionaDesgloseIngreso
                dtsTemp = _SeleccionaDesgloseIngreso()
            Case Else
        End Select

        ' _Err here is the value left by whichever query just ran.
        If _Err = False Then
            dtTemp = dtsTemp.Tables(0)
            If dtTemp.Rows.Count > 0 Then
                ' These columns are assigned with no null check, so each query's result must have
                ' non-null values in them.
                Me.IDDocumentoIngreso = dtTemp.Rows(0)("IDDocumentoIngreso")
                Me.IDBodega = dtTemp.Rows(0)("IDBodega")
                Me._NombreBodega = dtTemp.Rows(0)("NombreBodega")
                Me.IDCompania = dtTemp.Rows(0)("IDCompania")
                Me._NombreCompania = dtTemp.Rows(0)("NombreCompania")
                Me.IDTipoIngreso = dtTemp.Rows(0)("IDTipoIngreso")
                Me._NombreTipoIngreso = dtTemp.Rows(0)("NombreTipoIngreso")
                Me.IDEstadoIngreso = dtTemp.Rows(0)("IDEstadoIngreso")
                Me._NombreEstadoIngreso = dtTemp.Rows(0)("NombreEstadoIngreso")
                Me.IDProcedencia = dtTemp.Rows(0)("IDProcedencia")
                Me._NombreProcedencia = dtTemp.Rows(0)("NombreProcedencia")
                Me.IDOrigen = dtTemp.Rows(0)("IDOrigen")
                Me._NombreOrigen = dtTemp.Rows(0)("NombreOrigen")
                Me.IDCondicionIngreso = dtTemp.Rows(0)("IDCondicionIngreso")
                Me._NombreCondicionIngreso = dtTemp.Rows(0)("NombreCondicionIngreso")
                ' IsNull throws if the column is absent, so all three queries must return every
                ' column tested here, DocumentoAlternativo included. A DBNull value becomes
                ' Nothing.
                Me.IDDestino = IIf(dtTemp.Rows(0).IsNull("IDDestino"), Nothing, dtTemp.Rows(0)("IDDestino"))
                Me._NombreDestino = IIf(dtTemp.Rows(0).IsNull("NombreDestino"), Nothing, dtTemp.Rows(0)("NombreDestino"))
                Me.DocumentoReferencia = IIf(dtTemp.Rows(0).IsNull("DocumentoReferencia"), Nothing, dtTemp.Rows(0)("DocumentoReferencia"))
                Me.DocumentoAlternativo = IIf(dtTemp.Rows(0).IsNull("DocumentoAlternativo"), Nothing, dtTemp.Rows(0)("DocumentoAlternativo"))
                Me.FechaDocumento = IIf(dtTemp.Rows(0).IsNull("FechaDocumento"), Nothing, dtTemp.Rows(0)("FechaDocumento"))
                Me.FechaInicio = IIf(dtTemp.Rows(0).IsNull("FechaInicio"), Nothing, dtTemp.Rows(0)("FechaInicio"))
                Me.FechaFin = IIf(dtTemp.Rows(0).IsNull("FechaFin"), Nothing, dtTemp.Rows(0)("FechaFin"))
                Me.Observacion = IIf(dtTemp.Rows(0).IsNull("Observacion"), Nothing, dtTemp.Rows(0)("Observacion"))
                Me.Nota1 = IIf(dtTemp.Rows(0).IsNull("Nota1"), Nothing, dtTemp.Rows(0)("Nota1"))
                Me.Nota2 = IIf(dtTemp.Rows(0).IsNull("Nota2"), Nothing, dtTemp.Rows(0)("Nota2"))

            Else
                ' An empty result counts as an error. For SeleccionaDesgloseIngreso no message is
                ' set, so _ErrorStr keeps its previous value.
                _Err = True
                Select Case OpcionConsulta
                    Case OpcionConsulta.SeleccionaLlave
                        _ErrorStr = "Falta información en la entidad DocumentoIngreso para el IDDocumentoIngreso " & Me.IDDocumentoIngreso
                    Case OpcionConsulta.SeleccionaTipoTarea
                        _ErrorStr = "Falta información en la entidad DocumentoIngreso para el IDDocumentoIngreso " & Me.IDDocumentoIngreso & " o no se encuentran conjuntos en un tipo de tarea " & Me.IDTipoTarea.ToString
                End Select

            End If
        End If
        ' Both the DataSet and the DataTable are disposed on every path, whether or not rows were
        ' copied.
        If IsNothing(dtsTemp) = False Then
            dtsTemp.Dispose()
            dtsTemp = Nothing
        End If

        If IsNothing(dtTemp) = False Then
            dtTemp.Dispose()
            dtTemp = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Maps a selector index to the CampoBusca names that _SeleccionaBuscaPendientesSinAnden
    ''' recognises. Index 1 maps to DocumentoReferencia, out of sequence with the rest. Any index
    ''' outside 0–7 returns Nothing, which matches no search case and so adds no filter.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case 0
                _ComboSeleccion = "IDDocumentoIngreso"
            Case 2
                _ComboSeleccion = "IDTipoIngreso"
            Case 3
                _ComboSeleccion = "TipoIngreso"
            Case 4
                _ComboSeleccion = "IDEstadoIngreso"
            Case 5
                _ComboSeleccion = "EstadoIngreso"
            Case 6
                _ComboSeleccion = "IDOrigen"
            Case 7
                _ComboSeleccion = "Origen"
            Case 1
                _ComboSeleccion = "DocumentoReferencia"
        End Select

    End Function

    ''' <summary>
    ''' Counts rows with the current IDDocumentoIngreso, with quotes doubled. A result above zero
    ''' means the key already exists.
    ''' </summary>
    Private Function _CreaCadenaPorLlave() As String

        Dim cadSQL As String = "SELECT COUNT(*) AS nRegistros" & _
                                     " FROM DocumentoIngreso" & _
                                     " WHERE IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"
        Return cadSQL

    End Function


    ''' <summary>
    ''' Counts documents in states 1–3 for the current warehouse and company. Here
    ''' FechaInicial/FechaFinal bound FechaDocumento, while FechaInicio/FechaFin bound the window
    ''' columns themselves. That differs from the search, where FechaInicio/FechaFin bound
    ''' FechaDocumento.
    ''' </summary>
    Private Function _CreaCadenaCuentaTotalDoctos() As String
        Dim cadSQL As String

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++possobles estatus 1 pendientes 2 recibidos 3 chequeados 4 ubicados ++++++++++++++++

        cadSQL = "SELECT COUNT(*) AS nRegistros"
        cadSQL = cadSQL & " FROM DocumentoIngreso"

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++CADENA DE CONDICIONES +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        cadSQL = cadSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        cadSQL = cadSQL & " AND IDCompania = " & Me.IDCompania.ToString
        cadSQL = cadSQL & " AND IDEstadoIngreso IN (1,2,3)"

        If Me.FechaInicial <> Nothing Then
            cadSQL = cadSQL & " AND FechaDocumento >= " & FormateaFecha(Me.FechaInicial)
        End If
        If Me.FechaFinal <> Nothing Then
            cadSQL = cadSQL & " AND FechaDocumento <= " & FormateaFecha(Me.FechaFinal)
        End If

        If Me.FechaInicio <> Nothing Then
            cadSQL = cadSQL & " AND FechaInicio >= " & FormateaFecha(Me.FechaInicio)
        End If
        If Me.FechaFin <> Nothing Then
            cadSQL = cadSQL & " AND FechaFin <= " & FormateaFecha(Me.FechaFin)
        End If

        ' Comparing a String to Nothing treats Nothing as "", so both an unset and an empty
        ' IDOrigen skip this filter.
        If Me.IDOrigen <> Nothing Then
            cadSQL = cadSQL & " AND IDOrigen = '" & Replace(Me.IDOrigen, "'", "''") & "'"
        End If

        ' A destination matches either the document's own IDDestino or any DistribucionIngreso row
        ' for that document with the same destination. The OR is wrapped in parentheses so it does
        ' not escape the preceding ANDs.
        If Me.IDDestino <> Nothing Then
            cadSQL = cadSQL & " AND (IDDestino = '" & Replace(Me.IDDestino, "'", "''") & "' OR IDDocumentoIngreso IN"
            cadSQL = cadSQL & " (SELECT DISTINCT IDDocumentoIngreso FROM DistribucionIngreso"
            cadSQL = cadSQL & " WHERE IDDestino =  '" & Replace(Me.IDDestino, "'", "''") & "'))"
        End If


        Return cadSQL
    End Function

    ''' <summary>
    ''' Same filters as the total count, but restricted to the single state in IDEstadoIngreso. A
    ''' zero there is applied literally as state 0, not skipped.
    ''' </summary>
    Private Function _CreaCadenaCuentaDoctosEstado() As String
        Dim cadSQL As String


        cadSQL = "SELECT COUNT(*) AS nRegistros"
        cadSQL = cadSQL & " FROM DocumentoIngreso "

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++CADENA DE CONDICIONES ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        cadSQL = cadSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        cadSQL = cadSQL & " AND IDCompania = " & Me.IDCompania.ToString
        cadSQL = cadSQL & " AND IDEstadoIngreso = " & Me.IDEstadoIngreso.ToString

        If Me.FechaInicial <> Nothing Then
            cadSQL = cadSQL & " AND FechaDocumento >= " & FormateaFecha(Me.FechaInicial)
        End If
        If Me.FechaFinal <> Nothing Then
            cadSQL = cadSQL & " AND FechaDocumento <= " & FormateaFecha(Me.FechaFinal)
        End If

        If Me.FechaInicio <> Nothing Then
            cadSQL = cadSQL & " AND FechaInicio >= " & FormateaFecha(Me.FechaInicio)
        End If
        If Me.FechaFin <> Nothing Then
            cadSQL = cadSQL & " AND FechaFin <= " & FormateaFecha(Me.FechaFin)
        End If

        If Me.IDOrigen <> Nothing Then
            cadSQL = cadSQL & " AND IDOrigen = '" & Replace(Me.IDOrigen, "'", "''") & "'"
        End If

        If Me.IDDestino <> Nothing Then
            cadSQL = cadSQL & " AND (IDDestino = '" & Replace(Me.IDDestino, "'", "''") & "' OR IDDocumentoIngreso IN"
            cadSQL = cadSQL & " (SELECT DISTINCT IDDocumentoIngreso FROM DistribucionIngreso"
            cadSQL = cadSQL & " WHERE IDDestino =  '" & Replace(Me.IDDestino, "'", "''") & "'))"
        End If

        Return cadSQL
    End Function

    ''' <summary>
    ''' Returns the COUNT query text for the chosen count kind. A TipoCuenta value not listed
    ''' returns Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As TipoCuenta, ByVal cadOuter As String) As String

        Select Case OpcionCuenta
            Case Is = TipoCuenta.PorLlave
                _CreaCuentaCondicion = _CreaCadenaPorLlave()

            Case Is = TipoCuenta.TotalDoctos
                _CreaCuentaCondicion = _CreaCadenaCuentaTotalDoctos()
            Case Is = TipoCuenta.EstadoDocumento
                _CreaCuentaCondicion = _CreaCadenaCuentaDoctosEstado()

        End Select

    End Function




End Class
