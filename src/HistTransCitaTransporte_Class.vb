''' <summary>
''' Records and reads a history of transport appointments, with each history row keyed by
''' appointment ID plus timestamp, user and transaction type. Callers set the inherited appointment
''' fields and this class's four key fields, then call a public method. That method forwards to a
''' private builder that assembles SQL text, runs it through the helper object returned by
''' TipoDB("strConnSQL"), and copies the helper's Err and ErrorStr into the inherited error fields.
''' Once Comando has been assigned, every statement runs through the helper's overload that takes
''' it. The state query combines live CitaTransporte rows with history rows, and the counting
''' methods return distinct appointment totals.
''' </summary>
Public Class HistTransCitaTransporte_Class
    Inherits CitaTransporteGenerica_Class

    ''' <summary>
    ''' _EsTransaccion is set to True only by the Comando setter and is never cleared here. After
    ''' that, every insert, delete, select and count passes Comando to the helper.
    ''' </summary>
    Private _Comando As Object, _EsTransaccion As Boolean = False
    ''' <summary>
    ''' FechaHora, IDUsuario and IDTipoTransaccion, together with the inherited IDCitaTransporte,
    ''' form the key that _Elimina() and _SeleccionaLlave match on.
    ''' </summary>
    Private _FechaHora As Date
    Private _IDUsuario As String
    Private _IDTipoTransaccion As Integer

    'Propiedades
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            ' Any assignment switches later calls to the transactional path, even one of Nothing,
            ' because the flag is raised without checking the value.
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property
    Public Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a SQL string literal. For example,
    ''' O'Hara becomes O''Hara. Nothing is returned unchanged, and the surrounding &amp;
    ''' concatenation treats it as empty text. This matters because IIf evaluates both branches, so
    ''' _Texto runs even on the NULL path.
    ''' </summary>
    Private Function _Texto(ByVal Valor As String) As String
        If Valor Is Nothing Then Return Valor
        Return Valor.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Splits CampoOrdena on dots, wraps each part in brackets and doubles any closing bracket. It
    ''' then accepts only ASC or DESC, in any case, as the direction and falls back to ASC
    ''' otherwise. Example: CampoOrdena " CT.FechaHora " with TipoOrdena "desc" gives
    ''' "[CT].[FechaHora] DESC", and TipoOrdena "up" would give ASC.
    ''' </summary>
    Private Function _Ordenamiento() As String
        Dim Partes() As String = CampoOrdena.Trim().Split("."c)
        For i As Integer = 0 To Partes.Length - 1
            Partes(i) = "[" & Partes(i).Replace("]", "]]") & "]"
        Next
        Dim Sentido As String = TipoOrdena.Trim().ToUpperInvariant()
        If Sentido <> "ASC" AndAlso Sentido <> "DESC" Then
            Sentido = "ASC"
        End If
        Return String.Join(".", Partes) & " " & Sentido
    End Function

    ''' <summary>
    ''' Inserts one history row that copies the current appointment values under the four key
    ''' fields. The VALUES list must keep the same order and count as the 27 columns named above.
    ''' </summary>
    Private Sub _Agrega()
        Dim objDB As Object = TipoDB("strConnSQL")

        Dim strSQL As String = "INSERT INTO HistTransCitaTransporte(IDCitaTransporte, FechaHora, IDUsuario, IDTipoTransaccion,"
        strSQL += " IDBodega, IDCompania, IDTipoRecepcion, IDEstadoCita, IDTipoTransporte,"
        strSQL += " IDUnidadTransporte, IDAnden, IDOrigen, IDDestino, IDPeriodoCita,"
        strSQL += " FechaHoraInicio, FechaHoraFin, FechaHoraEntrada,"
        strSQL += " NombreOperador, PlacaTractor, PlacaRemolque1, PlacaRemolque2, NoEcoTractor,"
        strSQL += " NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2)"
        ' The key and the mandatory IDs are always written. IDTipoTransaccion, IDBodega,
        ' IDCompania, IDTipoRecepcion and IDEstadoCita are written even when zero, unlike the
        ' optional IDs that follow.
        strSQL += " VALUES(" & "'" & _Texto(IDCitaTransporte) & "'," & FormateaFechaHora(FechaHora) & ",'" & _Texto(IDUsuario) & "'," & IDTipoTransaccion.ToString & "," & IDBodega.ToString & "," & IDCompania.ToString & "," & IDTipoRecepcion.ToString & "," & IDEstadoCita.ToString & ","
        ' For the optional numeric IDs, zero means "not set" and is stored as NULL. For example,
        ' IDAnden = 0 writes NULL, while IDAnden = 4 writes 4.
        strSQL += IIf(IDTipoTransporte = 0, "NULL", IDTipoTransporte.ToString) & ","
        strSQL += IIf(IDUnidadTransporte = 0, "NULL", IDUnidadTransporte.ToString) & ","
        strSQL += IIf(IDAnden = 0, "NULL", IDAnden.ToString) & ","
        ' In VB, comparing a String to Nothing with = is true both for Nothing and for "", so
        ' empty text fields are stored as NULL as well.
        strSQL += IIf(IDOrigen = Nothing, "NULL", "'" & _Texto(IDOrigen) & "'") & ","
        strSQL += IIf(IDDestino = Nothing, "NULL", "'" & _Texto(IDDestino) & "'") & ","
        strSQL += IIf(IDPeriodoCita = 0, "NULL", IDPeriodoCita.ToString) & ","
        ' FechaHoraInicio has no empty check and is always written.
        strSQL += FormateaFecha(FechaHoraInicio) & ","
        ' A Date compared to Nothing matches the default Date value, so an unassigned end time or
        ' entry time is stored as NULL.
        strSQL += IIf(FechaHoraFin = Nothing, "NULL", FormateaFecha(FechaHoraFin)) & ","
        strSQL += IIf(FechaHoraEntrada = Nothing, "NULL", FormateaFecha(FechaHoraEntrada)) & ","
        strSQL += IIf(NombreOperador = Nothing, "NULL", "'" & _Texto(NombreOperador) & "'") & ","
        strSQL += IIf(PlacaTractor = Nothing, "NULL", "'" & _Texto(PlacaTractor) & "'") & ","
        strSQL += IIf(PlacaRemolque1 = Nothing, "NULL", "'" & _Texto(PlacaRemolque1) & "'") & ","
        strSQL += IIf(PlacaRemolque2 = Nothing, "NULL", "'" & _Texto(PlacaRemolque2) & "'") & ","
        strSQL += IIf(NoEcoTractor = Nothing, "NULL", "'" & _Texto(NoEcoTractor) & "'") & ","
        strSQL += IIf(NoEcoRemolque1 = Nothing, "NULL", "'" & _Texto(NoEcoRemolque1) & "'") & ","
        strSQL += IIf(NoEcoRemolque2 = Nothing, "NULL", "'" & _Texto(NoEcoRemolque2) & "'") & ","
        strSQL += IIf(Observacion = Nothing, "NULL", "'" & _Texto(Observacion) & "'") & ","
        strSQL += IIf(Nota1 = Nothing, "NULL", "'" & _Texto(Nota1) & "'") & ","
        strSQL += IIf(Nota2 = Nothing, "NULL", "'" & _Texto(Nota2) & "'") & ")"

        ' The same choice appears in every data method: it passes Comando when one has been set,
        ' otherwise it makes the plain call.
        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        ' The error state is copied after every run, so callers should read Err and ErrorStr right
        ' after the call.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes the history rows that match all four key parts, so the caller must set the same
    ''' FechaHora, IDUsuario and IDTipoTransaccion that were used when the row was added.
    ''' </summary>
    Private Sub _Elimina()
        Dim objDB As Object = TipoDB("strConnSQL")

        Dim strSQL As String = "DELETE FROM HistTransCitaTransporte"
        strSQL += " WHERE IDCitaTransporte = '" & _Texto(IDCitaTransporte) & "'"
        strSQL += " AND FechaHora = " & FormateaFechaHora(FechaHora)
        strSQL += " AND IDUsuario = '" & _Texto(IDUsuario) & "'"
        strSQL += " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    ''' <summary>
    ''' PorCita is the only deletion mode defined.
    ''' </summary>
    Public Enum TipoElimina
        PorCita = 0
    End Enum
    ''' <summary>
    ''' With PorCita, the WHERE clause matches only IDCitaTransporte. Every history entry of that
    ''' appointment is removed, whatever its time, user or transaction type.
    ''' </summary>
    Private Function _CreaCadenaElimina(ByVal TipoEliminacion As TipoElimina)
        Dim strSQL As String = "DELETE FROM HistTransCitaTransporte"

        Select Case TipoEliminacion
            Case TipoElimina.PorCita
                strSQL += " WHERE IDCitaTransporte = '" & _Texto(IDCitaTransporte) & "'"
        End Select

        Return strSQL
    End Function
    ''' <summary>
    ''' This is the bulk-delete path. The statement comes from _CreaCadenaElimina and runs through
    ''' the same transactional or plain branch as the single-row delete.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoElimina)
        Dim objDB As Object = TipoDB("strConnSQL")
        'Elimina el Historico
        Dim strSQL As String = _CreaCadenaElimina(TipoEliminacion)

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns every history row for IDCitaTransporte as a table named HistTransCitaTransporte. By
    ''' default the rows are ordered by appointment and then FechaHora, which lists transactions in
    ''' time order.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")

        Dim strSQL As String = "SELECT IDCitaTransporte, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega, IDCompania,"
        strSQL += " IDTipoRecepcion, IDEstadoCita, IDTipoTransporte, IDUnidadTransporte, IDAnden,"
        strSQL += " IDOrigen, IDDestino, IDPeriodoCita, FechaHoraInicio, FechaHoraFin, FechaHoraEntrada,"
        strSQL += " NombreOperador, PlacaTractor, PlacaRemolque1, PlacaRemolque2,"
        strSQL += " NoEcoTractor, NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2"
        strSQL += " FROM HistTransCitaTransporte"
        strSQL += " WHERE IDCitaTransporte = '" & _Texto(IDCitaTransporte) & "'"
        ' A blank CampoOrdena or TipoOrdena also counts as Nothing here. A custom order is used
        ' only when both are filled in, and it is then cleaned by _Ordenamiento.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL += " ORDER BY IDCitaTransporte, FechaHora"
        Else
            strSQL += " ORDER BY " & _Ordenamiento()
        End If

        If _EsTransaccion Then
            _Selecciona = objDB.SeleccionaDB(strSQL, "HistTransCitaTransporte", Comando)
        Else
            _Selecciona = objDB.SeleccionaDB(strSQL, "HistTransCitaTransporte")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function
    ''' <summary>
    ''' Builds one query that stacks current appointments from CitaTransporte on top of history rows
    ''' with UNION ALL, and adds display names from the lookup tables to both halves. The inner
    ''' joins drop any row whose warehouse, company, reception type or state has no lookup match.
    ''' The left joins keep rows whose dock, transport type, unit, origin, destination or period is
    ''' NULL.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaEnEstadoCitaConHistorico(ByVal cadOuter As String) As String
        '*******************TABLA CitaTransporte*******************************
        Dim strSQL As String = "SELECT CT.IDCitaTransporte, CT.IDBodega, B.Nombre AS NombreBodega, CT.IDCompania, C.Nombre AS NombreCompania, CT.IDTipoRecepcion, "
        strSQL += " TR.Nombre AS NombreTipoRecepcion, CT.IDEstadoCita, EC.Nombre AS NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL += " CT.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, CT.IDAnden, A.Nombre AS NombreAnden, CT.IDOrigen, O.Nombre AS NombreOrigen, CT.IDDestino, "
        strSQL += " D.Nombre AS NombreDestino, CT.IDPeriodoCita, PC.Nombre AS NombrePeriodoCita, CT.FechaHoraInicio, CT.FechaHoraFin, CT.FechaHoraEntrada, "
        strSQL += " CT.NombreOperador, CT.PlacaTractor, CT.PlacaRemolque1, CT.PlacaRemolque2, CT.NoEcoTractor, CT.NoEcoRemolque1, CT.NoEcoRemolque2, CT.Observacion, "
        strSQL += " CT.Nota1, CT.Nota2"
        strSQL += " FROM CitaTransporte AS CT INNER JOIN"
        strSQL += " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSQL += " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN"
        ' Docks are matched on both warehouse and dock ID, so the same IDAnden can name different
        ' docks in different warehouses.
        strSQL += " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL += " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL += " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL += " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        strSQL += " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN"
        strSQL += " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita"
        ' WHERE 1 = 1 lets each optional filter below start with AND without tracking whether it
        ' is the first condition.
        strSQL += " WHERE 1 = 1"

        'Condiciones
        If IDEstadoCita <> 0 Then
            ' A zero IDEstadoCita adds no filter. The same zero-means-any rule applies to IDBodega
            ' and IDCompania just below.
            strSQL += " AND CT.IDEstadoCita =" & IDEstadoCita.ToString
        End If
        If IDBodega <> 0 Then
            strSQL += " AND CT.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> 0 Then
            strSQL += " AND CT.IDCompania = " & IDCompania.ToString
        End If
        '--> Busqueda
        Select Case CampoBusca
            ' CampoBusca selects at most one search condition, and an unmatched or empty value
            ' adds none. The LIKE cases are prefix matches: ValorBusca "AB" with the appended %
            ' matches "AB17" but not "XAB".
            Case "IDCitaTransporte"
                strSQL += " AND IDCitaTransporte LIKE '" & _Texto(ValorBusca) & "%'"
            Case "FechaCita"
                ' ValorBusca must parse as a date. The lower bound is that date as given, and the
                ' upper bound is the same day at 23:59:59. So a search for day D returns
                ' appointments starting anywhere from D through the end of D.
                strSQL += " AND FechaHoraInicio >= " & FormateaFecha(CDate(ValorBusca))
                Dim FechaFin As Date = AgregaHoraAFecha(ConvierteFecha(ValorBusca.Trim), 23, 59, 59)
                strSQL += " AND FechaHoraInicio <= " & FormateaFecha(FechaFin)
            Case "IDTipoRecepcion"
                ' ID searches compare the column with a quoted literal, so ValorBusca is sent as
                ' text rather than as a number.
                strSQL += " AND CT.IDTipoRecepcion = '" & _Texto(ValorBusca) & "'"
            Case "TipoRecepcion"
                strSQL += " AND TR.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "IDEstadoCita"
                strSQL += " AND CT.IDEstadoCita = '" & _Texto(ValorBusca) & "'"
            Case "EstadoCita"
                strSQL += " AND EC.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "IDAnden"
                strSQL += " AND CT.IDAnden = '" & _Texto(ValorBusca) & "'"
            Case "Anden"
                strSQL += " AND A.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "PlacaTractor"
                strSQL += " AND PlacaTractor LIKE '" & _Texto(ValorBusca) & "%'"
            Case "NoEcoTractor"
                strSQL += " AND NoEcoTractor LIKE '" & _Texto(ValorBusca) & "%'"
        End Select
        '****************FIN TABLA CitaTransporte *****************************

        'Union
        strSQL += " UNION ALL"

        '*******************TABLA HistTransCitaTransporte*******************************
        strSQL += " SELECT  HTCT.IDCitaTransporte, HTCT.IDBodega, B.Nombre AS NombreBodega, HTCT.IDCompania, C.Nombre AS NombreCompania, HTCT.IDTipoRecepcion, "
        ' This second SELECT must return the same number of columns, in the same order and with
        ' compatible types, as the first one, or the UNION ALL fails.
        strSQL += " TR.Nombre AS NombreTipoRecepcion, HTCT.IDEstadoCita, EC.Nombre AS NombreEstadoCita, HTCT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL += " HTCT.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, HTCT.IDAnden, A.Nombre AS NombreAnden, HTCT.IDOrigen, O.Nombre AS NombreOrigen, "
        strSQL += " HTCT.IDDestino, D.Nombre AS NombreDestino, HTCT.IDPeriodoCita, PC.Nombre AS NombrePeriodoCita, HTCT.FechaHoraInicio, HTCT.FechaHoraFin, "
        strSQL += " HTCT.FechaHoraEntrada, HTCT.NombreOperador, HTCT.PlacaTractor, HTCT.PlacaRemolque1, HTCT.PlacaRemolque2, HTCT.NoEcoTractor, HTCT.NoEcoRemolque1, "
        strSQL += " HTCT.NoEcoRemolque2, HTCT.Observacion, HTCT.Nota1, HTCT.Nota2"
        strSQL += " FROM HistTransCitaTransporte AS HTCT INNER JOIN"
        strSQL += " Bodega AS B ON HTCT.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON HTCT.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoRecepcion AS TR ON HTCT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSQL += " EstadoCita AS EC ON HTCT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN"
        strSQL += " Anden AS A ON HTCT.IDBodega = A.IDBodega AND HTCT.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL += " TipoTransporte AS TT ON HTCT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL += " UnidadTransporte AS UT ON HTCT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL += " Origen AS O ON HTCT.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        strSQL += " Destino AS D ON HTCT.IDDestino = D.IDDestino LEFT OUTER JOIN"
        strSQL += " PeriodoCita AS PC ON HTCT.IDPeriodoCita = PC.IDPeriodoCita"
        strSQL += " WHERE 1 = 1"

        'Condiciones
        If IDTipoTransaccion <> 0 Then
            ' In the history half, the first filter is IDTipoTransaccion rather than IDEstadoCita.
            ' A state filter therefore narrows only the live appointments, and a transaction-type
            ' filter narrows only the history rows.
            strSQL += " AND HTCT.IDTipoTransaccion =" & IDTipoTransaccion.ToString
        End If
        If IDBodega <> 0 Then
            strSQL += " AND HTCT.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> 0 Then
            strSQL += " AND HTCT.IDCompania = " & IDCompania.ToString
        End If
        '--> Busqueda
        Select Case CampoBusca
            ' The search block is repeated so that both halves of the union apply the same
            ' CampoBusca criterion.
            Case "IDCitaTransporte"
                strSQL += " AND IDCitaTransporte LIKE '" & _Texto(ValorBusca) & "%'"
            Case "FechaCita"
                strSQL += " AND FechaHoraInicio >= " & FormateaFecha(CDate(ValorBusca))
                Dim FechaFin As Date = AgregaHoraAFecha(ConvierteFecha(ValorBusca.Trim), 23, 59, 59)
                strSQL += " AND FechaHoraInicio <= " & FormateaFecha(FechaFin)
            Case "IDTipoRecepcion"
                strSQL += " AND HTCT.IDTipoRecepcion = '" & _Texto(ValorBusca) & "'"
            Case "TipoRecepcion"
                strSQL += " AND TR.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "IDEstadoCita"
                strSQL += " AND HTCT.IDEstadoCita = '" & _Texto(ValorBusca) & "'"
            Case "EstadoCita"
                strSQL += " AND EC.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "IDAnden"
                strSQL += " AND HTCT.IDAnden = '" & _Texto(ValorBusca) & "'"
            Case "Anden"
                strSQL += " AND A.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "PlacaTractor"
                strSQL += " AND PlacaTractor LIKE '" & _Texto(ValorBusca) & "%'"
            Case "NoEcoTractor"
                strSQL += " AND NoEcoTractor LIKE '" & _Texto(ValorBusca) & "%'"
        End Select

        'Columna Ordenadora
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            ' The ORDER BY comes after the second SELECT, so it sorts the combined result. The
            ' default groups all live and historic rows of an appointment together, with no set
            ' order within each group.
            strSQL += " ORDER BY " & _Ordenamiento()
        Else
            strSQL += " ORDER BY IDCitaTransporte"
        End If

        Return strSQL
    End Function
    ''' <summary>
    ''' Maps the requested query option to its builder. SeleccionaEnEstadoCita is the only option
    ''' defined, and cadOuter is passed through to it.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim strSQL As String

        Select Case OpcionConsulta
            Case HistTransCitaTransporte_Class.OpcionConsulta.SeleccionaEnEstadoCita
                strSQL = _CreaCadenaSeleccionaEnEstadoCitaConHistorico(cadOuter)
        End Select

        Return strSQL
    End Function
    ''' <summary>
    ''' The option arrives as an Integer, because the public overload passes its enum value to this
    ''' parameter, and it is matched against OpcionConsulta in _CreaCondicion.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        ' CadenaOuter comes from the base class, and its result is forwarded to the query builder.
        Dim cadOuter As String = CadenaOuter()

        'Obtiene el query dependiendo de las condiciones dadas
        Dim strSQL As String = _CreaCondicion(OpcionConsulta, cadOuter)
        If _EsTransaccion Then
            _Selecciona = objDB.SeleccionaDB(strSQL, "HistTransCitaTransporte", Comando)
        Else
            _Selecciona = objDB.SeleccionaDB(strSQL, "HistTransCitaTransporte")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function

    ''' <summary>
    ''' Reads the single history entry identified by the full four-part key, which is the same match
    ''' _Elimina() uses.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")

        Dim strSQL As String = "SELECT IDCitaTransporte, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega, IDCompania,"
        strSQL += " IDTipoRecepcion, IDEstadoCita, IDTipoTransporte, IDUnidadTransporte, IDAnden,"
        strSQL += " IDOrigen, IDDestino, IDPeriodoCita, FechaHoraInicio, FechaHoraFin, FechaHoraEntrada,"
        strSQL += " NombreOperador, PlacaTractor, PlacaRemolque1, PlacaRemolque2,"
        strSQL += " NoEcoTractor, NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2"
        strSQL += " FROM HistTransCitaTransporte"
        strSQL += " WHERE IDCitaTransporte = '" & _Texto(IDCitaTransporte) & "'"
        strSQL += " AND FechaHora = " & FormateaFechaHora(FechaHora)
        strSQL += " AND IDUsuario = '" & _Texto(IDUsuario) & "'"
        strSQL += " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString

        If _EsTransaccion Then
            _SeleccionaLlave = objDB.SeleccionaDB(strSQL, "HistTransCitaTransporte", Comando)
        Else
            _SeleccionaLlave = objDB.SeleccionaDB(strSQL, "HistTransCitaTransporte")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function
    ''' <summary>
    ''' Runs a prefix search on IDCitaTransporte or PlacaTractor, chosen by CampoBusca. Any other
    ''' CampoBusca adds no WHERE clause and returns every history row, with no ORDER BY.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")

        Dim strSQL As String = "SELECT IDCitaTransporte, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega, IDCompania,"
        strSQL += " IDTipoRecepcion, IDEstadoCita, IDTipoTransporte, IDUnidadTransporte, IDAnden,"
        strSQL += " IDOrigen, IDDestino, IDPeriodoCita, FechaHoraInicio, FechaHoraFin, FechaHoraEntrada,"
        strSQL += " NombreOperador, PlacaTractor, PlacaRemolque1, PlacaRemolque2,"
        strSQL += " NoEcoTractor, NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2"
        strSQL += " FROM HistTransCitaTransporte"
        Select Case CampoBusca
            Case "IDCitaTransporte"
                strSQL += " WHERE IDCitaTransporte LIKE '" & _Texto(ValorBusca) & "%'"
            Case "PlacaTractor"
                strSQL += " WHERE PlacaTractor LIKE '" & _Texto(ValorBusca) & "%'"
        End Select

        If _EsTransaccion Then
            _SeleccionaBusca = objDB.SeleccionaDB(strSQL, "HistTransCitaTransporte", Comando)
        Else
            _SeleccionaBusca = objDB.SeleccionaDB(strSQL, "HistTransCitaTransporte")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function

    ''' <summary>
    ''' The members take the values 0 to 7 in the listed order. _ComboSeleccion turns these
    ''' positions into the CampoBusca strings that the search builders recognise.
    ''' </summary>
    Private Enum TipoBusqueda
        IDCitaTransporte
        FechaCita
        IDTipoRecepcion
        TipoRecepcion
        IDEstadoCita
        EstadoCita
        IDAnden
        Anden
    End Enum
    Public Enum OpcionConsulta
        SeleccionaEnEstadoCita
    End Enum
    ''' <summary>
    ''' This is the monitoring list, with values 0 to 3. PlacasTractor maps to the column name
    ''' PlacaTractor, not to its own name.
    ''' </summary>
    Private Enum TipoBusquedaMonitoreo
        IDCitaTransporte
        IDAnden
        PlacasTractor
        NoEcoTractor
    End Enum
    ''' <summary>
    ''' Converts a selected position into a CampoBusca string for the given list. For example,
    ''' Seleccion 2 gives "IDTipoRecepcion" under "General" and "PlacaTractor" under "Monitoreo". An
    ''' unknown Tipo or an out-of-range position assigns nothing, so the result is Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal Tipo As String = "General") As String
        Select Case Tipo
            Case "General"
                Select Case Seleccion
                    Case TipoBusqueda.IDCitaTransporte
                        _ComboSeleccion = "IDCitaTransporte"
                    Case TipoBusqueda.FechaCita
                        _ComboSeleccion = "FechaCita"
                    Case TipoBusqueda.IDTipoRecepcion
                        _ComboSeleccion = "IDTipoRecepcion"
                    Case TipoBusqueda.TipoRecepcion
                        _ComboSeleccion = "TipoRecepcion"
                    Case TipoBusqueda.IDEstadoCita
                        _ComboSeleccion = "IDEstadoCita"
                    Case TipoBusqueda.EstadoCita
                        _ComboSeleccion = "EstadoCita"
                    Case TipoBusqueda.IDAnden
                        _ComboSeleccion = "IDAnden"
                    Case TipoBusqueda.Anden
                        _ComboSeleccion = "Anden"
                End Select
            Case "Monitoreo"
                Select Case Seleccion
                    Case TipoBusquedaMonitoreo.IDCitaTransporte
                        _ComboSeleccion = "IDCitaTransporte"
                    Case TipoBusquedaMonitoreo.IDAnden
                        _ComboSeleccion = "IDAnden"
                    Case TipoBusquedaMonitoreo.PlacasTractor
                        _ComboSeleccion = "PlacaTractor"
                    Case TipoBusquedaMonitoreo.NoEcoTractor
                        _ComboSeleccion = "NoEcoTractor"
                End Select
        End Select
    End Function

    ''' <summary>
    ''' CuentaTodos counts by warehouse and company, and CuentaEstadoCita also filters by state.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaTodos
        CuentaEstadoCita
    End Enum
    ''' <summary>
    ''' Counts distinct appointments in history, so an appointment with several transactions counts
    ''' once. The warehouse and company filters are always applied, even when zero.
    ''' </summary>
    Private Function _CreaCadenaCuentaTodos() As String
        Dim strSQL As String = "SELECT Count(Distinct IDCitaTransporte) AS nRegistros"
        strSQL += " FROM HistTransCitaTransporte"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        strSQL += " AND IDCompania = " & IDCompania.ToString

        Return strSQL
    End Function
    ''' <summary>
    ''' This matches the overall count but also requires IDEstadoCita to equal the current value.
    ''' </summary>
    Private Function _CreaCadenaCuentaEstadoCita() As String
        Dim strSQL As String = "SELECT Count(Distinct IDCitaTransporte) AS nRegistros"
        strSQL += " FROM HistTransCitaTransporte"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        strSQL += " AND IDCompania = " & IDCompania.ToString
        strSQL += " AND IDEstadoCita = " & IDEstadoCita.ToString

        Return strSQL
    End Function
    ''' <summary>
    ''' Picks the count builder for the option. cadOuter is accepted but not used in building either
    ''' count.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim strSQL As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaTodos
                strSQL = _CreaCadenaCuentaTodos()
            Case OpcionCuenta.CuentaEstadoCita
                strSQL = _CreaCadenaCuentaEstadoCita()
        End Select

        Return strSQL
    End Function
    ''' <summary>
    ''' Runs the count and returns nRegistros from the first row. The result is 0 when there are no
    ''' rows, when the value is NULL (Nothing converts to 0) or when the helper reports an error.
    ''' The value is held in an Integer and widened to Double on return.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim dblCuenta As Integer = 0

        'Crea objeto DB
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim dsCuenta As DataSet
        Dim dtCuenta As DataTable
        Dim cadOuter As String = CadenaOuter()

        Dim strSQL As String
        ' Appending to an unassigned String works because VB treats Nothing as empty text in
        ' concatenation.
        strSQL += _CreaCuentaCondicion(OpcionCuenta, cadOuter)
        If _EsTransaccion Then
            dsCuenta = objDB.SeleccionaDB(strSQL, "HistTransCitaTransporte", Comando)
        Else
            dsCuenta = objDB.SeleccionaDB(strSQL, "HistTransCitaTransporte")
        End If

        ' Unlike the other methods, this copies Err and ErrorStr only when the helper reports a
        ' failure.
        If Not objDB.err Then
            dtCuenta = dsCuenta.Tables(0)
            If dtCuenta.Rows.Count > 0 Then
                dblCuenta = IIf(dtCuenta.Rows(0).IsNull("nRegistros"), Nothing, dtCuenta.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = objDB.Err
            _ErrorStr = objDB.ErrorStr
        End If

        'Cierra y libera objetos
        If dsCuenta IsNot Nothing Then
            ' The count has already been copied into dblCuenta, so the DataSet and DataTable can
            ' be released before returning.
            dsCuenta.Dispose()
            dsCuenta = Nothing
        End If
        If dtCuenta IsNot Nothing Then
            dtCuenta.Dispose()
            dtCuenta = Nothing
        End If

        Return dblCuenta
    End Function

    'Metodos
    Public Sub Agrega()
        ' The public methods below forward to the private implementations above, so callers must
        ' set the key, filter and Comando properties before calling them.
        _Agrega()
    End Sub
    Public Overloads Sub Elimina()
        _Elimina()
    End Sub
    Public Overloads Sub Elimina(ByVal TipoEliminacion As TipoElimina)
        ' The single-row Elimina needs the full key, while this overload removes the whole
        ' appointment history.
        _Elimina(TipoEliminacion)
    End Sub
    Public Overloads Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function
    Public Overloads Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        ' Returns the combined live-and-history query result for the chosen option.
        Selecciona = _Selecciona(OpcionConsulta)
    End Function
    Public Overloads Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function
    Public Overloads Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function
    Public Overloads Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' Hands the drop-down, passed by reference, to _ComboBusqueda with "IDCitaTransporte" as
        ' the field argument.
        _ComboBusqueda("IDCitaTransporte", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal Tipo As String = "General") As String
        ' The caller's combo index becomes the string to place in CampoBusca before running a
        ' search.
        ComboSeleccion = _ComboSeleccion(Seleccion, Tipo)
    End Function
    Public Overloads Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        ' The result is the distinct appointment count, or 0 on error, so check Err to tell a real
        ' zero from a failure.
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function
End Class
