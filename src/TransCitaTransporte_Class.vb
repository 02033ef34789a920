' Records timestamped transaction rows for a transport appointment in the TransCitaTransporte
' table, and reads, deletes or archives them, building each SQL statement as text from the
' inherited appointment fields plus FechaHora, IDUsuario and IDTipoTransaccion. Each public method
' forwards to a private one that gets a database object from TipoDB("strConnSQL"), runs the
' statement and copies that object's Err and ErrorStr into _Err and _ErrorStr, so callers check
' those after every call. Once Comando is assigned, every statement runs with it, letting several
' calls share one transaction, so it must be set before the first call that should join it. A row
' can be filled by CopiaCita, given its FechaHora, IDUsuario and IDTipoTransaccion, then written
' with Agrega; those same four values find it again in Elimina() and SeleccionaLlave.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Web.UI.WebControls

Public Class TransCitaTransporte_Class
    Inherits CitaTransporteGenerica_Class

    ''' <summary>
    ''' Passed untouched as the extra argument to EjecutaDB and SeleccionaDB whenever _EsTransaccion
    ''' is True.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True only through the Comando setter and nothing here sets it back, so an instance
    ''' stays in transaction mode for the rest of its life.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _FechaHora As Date
    Private _IDUsuario As String
    Private _IDTipoTransaccion As Integer
    ''' <summary>
    ''' Count of failed insert attempts made by _Agrega. It is not reset here, so the count carries
    ''' over between calls on the same instance.
    ''' </summary>
    Private _Intento As Integer

    ''' <summary>
    ''' The ordinals 0, 1 and 2 are what _ComboSeleccion receives as an Integer.
    ''' </summary>
    Private Enum TipoBusqueda
        IDCitaTransporte
        IDBodega
        IDCompania
    End Enum
    ''' <summary>
    ''' Used by the Elimina overload and by _CreaCadenaElimina to choose the WHERE clause of the
    ''' delete.
    ''' </summary>
    Public Enum TipoElimina
        PorCita
    End Enum

    ''' <summary>
    ''' Assigning any value, even Nothing, switches every later statement onto the transaction path.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal value As Date)
            _FechaHora = value
        End Set
    End Property
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal value As String)
            _IDUsuario = value
        End Set
    End Property
    Public Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal value As Integer)
            _IDTipoTransaccion = value
        End Set
    End Property

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Function _Comillas(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Turns the inherited CampoOrdena and TipoOrdena into an ORDER BY clause, accepting only
    ''' columns from this list and writing them with the list's own spelling.
    ''' </summary>
    Private Function _Ordenamiento(ByVal OrdenPredeterminado As String) As String
        Dim Campos() As String = {"IDCitaTransporte", "FechaHora", "IDUsuario", "IDTipoTransaccion", "IDBodega", "IDCompania", _
                                  "IDTipoRecepcion", "IDEstadoCita", "IDTipoTransporte", "IDUnidadTransporte", "IDAnden", _
                                  "IDOrigen", "IDDestino", "IDPeriodoCita", "FechaHoraInicio", "FechaHoraFin", "FechaHoraEntrada", _
                                  "NombreOperador", "PlacaTractor", "PlacaRemolque1", "PlacaRemolque2", _
                                  "NoEcoTractor", "NoEcoRemolque1", "NoEcoRemolque2", "Observacion", "Nota1", "Nota2"}
        Dim Campo As String = Trim(CStr(CampoOrdena))
        Dim Tipo As String = UCase(Trim(CStr(TipoOrdena)))

        ' The direction is trimmed and upper-cased first, so " desc " passes, while any other word
        ' returns OrdenPredeterminado.
        If Tipo <> "ASC" And Tipo <> "DESC" Then
            Return OrdenPredeterminado
        End If

        ' Matching ignores case. For example CampoOrdena "placatractor" with TipoOrdena "Desc"
        ' gives " ORDER BY PlacaTractor DESC", while an unlisted column gives the default clause.
        For Each Nombre As String In Campos
            If String.Equals(Nombre, Campo, StringComparison.OrdinalIgnoreCase) Then
                Return " ORDER BY " & Nombre & " " & Tipo
            End If
        Next

        Return OrdenPredeterminado
    End Function

    ''' <summary>
    ''' Builds the INSERT for all 27 columns in one fixed order, so the column list and the VALUES
    ''' list must change together.
    ''' </summary>
    Private Function _CadenaAgrega() As String
        Dim CadenaSQL As String

        CadenaSQL = "INSERT INTO TransCitaTransporte(IDCitaTransporte, FechaHora, IDUsuario, IDTipoTransaccion,"
        CadenaSQL &= " IDBodega, IDCompania, IDTipoRecepcion, IDEstadoCita, IDTipoTransporte,"
        CadenaSQL &= " IDUnidadTransporte, IDAnden, IDOrigen, IDDestino, IDPeriodoCita,"
        CadenaSQL &= " FechaHoraInicio, FechaHoraFin, FechaHoraEntrada,"
        CadenaSQL &= " NombreOperador, PlacaTractor, PlacaRemolque1, PlacaRemolque2, NoEcoTractor,"
        CadenaSQL &= " NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2)"
        ' FechaHora is written with FormateaFechaHora, while the other dates below use
        ' FormateaFecha.
        CadenaSQL &= " VALUES('" & _Comillas(IDCitaTransporte) & "'," & FormateaFechaHora(FechaHora) & ",'"
        CadenaSQL &= _Comillas(IDUsuario) & "'," & IDTipoTransaccion.ToString & "," & IDBodega.ToString & ","
        CadenaSQL &= IDCompania.ToString & "," & IDTipoRecepcion.ToString & "," & IDEstadoCita.ToString & ","
        ' A zero ID is stored as NULL here and for IDUnidadTransporte, IDAnden and IDPeriodoCita;
        ' IDBodega, IDCompania, IDTipoRecepcion and IDEstadoCita are written as numbers even when
        ' zero. For example IDAnden 0 gives "NULL," and IDAnden 7 gives "7,".
        CadenaSQL &= IIf(IDTipoTransporte = 0, "NULL", IDTipoTransporte.ToString) & ","
        CadenaSQL &= IIf(IDUnidadTransporte = 0, "NULL", IDUnidadTransporte.ToString) & ","
        CadenaSQL &= IIf(IDAnden = 0, "NULL", IDAnden.ToString) & ","
        ' A value equal to Nothing becomes NULL, and for a String that test is also true for an
        ' empty string. IIf evaluates both arguments, so _Comillas runs even when NULL is chosen.
        CadenaSQL &= IIf(IDOrigen = Nothing, "NULL", "'" & _Comillas(IDOrigen) & "'") & ","
        CadenaSQL &= IIf(IDDestino = Nothing, "NULL", "'" & _Comillas(IDDestino) & "'") & ","
        CadenaSQL &= IIf(IDPeriodoCita = 0, "NULL", IDPeriodoCita.ToString) & ","
        CadenaSQL &= FormateaFecha(FechaHoraInicio) & ","
        ' A Date equal to Nothing is its default value, so an unset FechaHoraFin or
        ' FechaHoraEntrada is stored as NULL; FechaHoraInicio has no such test.
        CadenaSQL &= IIf(FechaHoraFin = Nothing, "NULL", FormateaFecha(FechaHoraFin)) & ","
        CadenaSQL &= IIf(FechaHoraEntrada = Nothing, "NULL", FormateaFecha(FechaHoraEntrada)) & ","
        CadenaSQL &= IIf(NombreOperador = Nothing, "NULL", "'" & _Comillas(NombreOperador) & "'") & ","
        CadenaSQL &= IIf(PlacaTractor = Nothing, "NULL", "'" & _Comillas(PlacaTractor) & "'") & ","
        CadenaSQL &= IIf(PlacaRemolque1 = Nothing, "NULL", "'" & _Comillas(PlacaRemolque1) & "'") & ","
        CadenaSQL &= IIf(PlacaRemolque2 = Nothing, "NULL", "'" & _Comillas(PlacaRemolque2) & "'") & ","
        CadenaSQL &= IIf(NoEcoTractor = Nothing, "NULL", "'" & _Comillas(NoEcoTractor) & "'") & ","
        CadenaSQL &= IIf(NoEcoRemolque1 = Nothing, "NULL", "'" & _Comillas(NoEcoRemolque1) & "'") & ","
        CadenaSQL &= IIf(NoEcoRemolque2 = Nothing, "NULL", "'" & _Comillas(NoEcoRemolque2) & "'") & ","
        CadenaSQL &= IIf(Observacion = Nothing, "NULL", "'" & _Comillas(Observacion) & "'") & ","
        CadenaSQL &= IIf(Nota1 = Nothing, "NULL", "'" & _Comillas(Nota1) & "'") & ","
        CadenaSQL &= IIf(Nota2 = Nothing, "NULL", "'" & _Comillas(Nota2) & "'") & ")"

        Return CadenaSQL
    End Function

    ''' <summary>
    ''' Runs the insert and retries itself on any exception, moving FechaHora one second forward
    ''' each time. Since FechaHora is one of the four columns that Elimina() and SeleccionaLlave
    ''' match on, each retry writes a different key value.
    ''' </summary>
    Private Sub _Agrega()

        Try
            ' Allows attempts with _Intento from 0 to 59. The call made after the 60th failure
            ' only sets the error, so the recursion is at most 61 calls deep.
            If _Intento < 60 Then
                Dim oDB As Object = TipoDB("strConnSQL")
                Dim CadenaSQL As String = _CadenaAgrega()

                If _EsTransaccion Then
                    ' A failure reported through oDB.Err instead of an exception is not retried;
                    ' it is passed on in _Err and _ErrorStr.
                    oDB.EjecutaDB(CadenaSQL, Comando)
                Else
                    oDB.EjecutaDB(CadenaSQL)
                End If

                _Err = oDB.Err
                _ErrorStr = oDB.ErrorStr
            Else
                _Err = True
                _ErrorStr = "No se logro insertar la transaccion"
            End If

        Catch ex As Exception
            ' For example, a FechaHora of 10:00:00 with three failed attempts is finally written
            ' as 10:00:03, and the FechaHora property keeps that value after the call.
            _Intento += 1
            FechaHora = DateAdd(DateInterval.Second, 1, FechaHora)
            _Agrega()
        End Try

    End Sub
    ''' <summary>
    ''' Deletes the one row matched by the full key IDCitaTransporte, FechaHora, IDUsuario and
    ''' IDTipoTransaccion, with FechaHora in the same format used by the insert.
    ''' </summary>
    Private Sub _Elimina()
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim CadenaSQL As String

        CadenaSQL = "DELETE FROM TransCitaTransporte"
        CadenaSQL &= " WHERE IDCitaTransporte = '" & _Comillas(IDCitaTransporte) & "'"
        CadenaSQL &= " AND FechaHora = " & FormateaFechaHora(FechaHora)
        CadenaSQL &= " AND IDUsuario = '" & _Comillas(IDUsuario) & "'"
        CadenaSQL &= " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString

        If _EsTransaccion Then
            oDB.EjecutaDB(CadenaSQL, Comando)
        Else
            oDB.EjecutaDB(CadenaSQL)
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Sub
    ''' <summary>
    ''' Deletes the rows chosen by TipoEliminacion, using the same transaction and error handling as
    ''' the keyed delete.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoElimina)

        Dim oDB As Object = TipoDB("strConnSQL")
        Dim CadenaSQL As String = _CreaCadenaElimina(TipoEliminacion)

        If _EsTransaccion Then
            oDB.EjecutaDB(CadenaSQL, Comando)
        Else
            oDB.EjecutaDB(CadenaSQL)
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Sub
    ''' <summary>
    ''' PorCita restricts the delete to IDCitaTransporte alone, so it removes every transaction row
    ''' of that appointment.
    ''' </summary>
    Private Function _CreaCadenaElimina(ByVal TipoEliminacion As TipoElimina)
        Dim CadenaSQL As String

        CadenaSQL = "DELETE FROM TransCitaTransporte"

        Select Case TipoEliminacion
            Case TipoElimina.PorCita
                CadenaSQL &= " WHERE IDCitaTransporte = '" & _Comillas(IDCitaTransporte) & "'"
        End Select

        Return CadenaSQL

    End Function

    ''' <summary>
    ''' Returns every transaction row of the current IDCitaTransporte, as a table named
    ''' TransCitaTransporte in the DataSet.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim CadenaSQL As String
        Dim ODs As DataSet

        CadenaSQL = "SELECT IDCitaTransporte, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega, IDCompania,"
        CadenaSQL &= " IDTipoRecepcion, IDEstadoCita, IDTipoTransporte, IDUnidadTransporte, IDAnden,"
        CadenaSQL &= " IDOrigen, IDDestino, IDPeriodoCita, FechaHoraInicio, FechaHoraFin, FechaHoraEntrada,"
        CadenaSQL &= " NombreOperador, PlacaTractor, PlacaRemolque1, PlacaRemolque2,"
        CadenaSQL &= " NoEcoTractor, NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2"
        CadenaSQL &= " FROM TransCitaTransporte"
        CadenaSQL &= " WHERE IDCitaTransporte = '" & _Comillas(IDCitaTransporte) & "'"
        ' With no valid CampoOrdena and TipoOrdena, rows come back oldest first within the
        ' appointment.
        CadenaSQL &= _Ordenamiento(" ORDER BY IDCitaTransporte, FechaHora")

        If _EsTransaccion Then
            ODs = oDB.SeleccionaDB(CadenaSQL, "TransCitaTransporte", Comando)
        Else
            ODs = oDB.SeleccionaDB(CadenaSQL, "TransCitaTransporte")
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return ODs

    End Function
    ''' <summary>
    ''' Matches the same four columns as Elimina(), so at most the row written by one Agrega is
    ''' expected, and no ORDER BY is added.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim CadenaSQL As String
        Dim ODs As DataSet

        CadenaSQL = "SELECT IDCitaTransporte, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega, IDCompania,"
        CadenaSQL &= " IDTipoRecepcion, IDEstadoCita, IDTipoTransporte, IDUnidadTransporte, IDAnden,"
        CadenaSQL &= " IDOrigen, IDDestino, IDPeriodoCita, FechaHoraInicio, FechaHoraFin, FechaHoraEntrada,"
        CadenaSQL &= " NombreOperador, PlacaTractor, PlacaRemolque1, PlacaRemolque2,"
        CadenaSQL &= " NoEcoTractor, NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2"
        CadenaSQL &= " FROM TransCitaTransporte"
        CadenaSQL &= " WHERE IDCitaTransporte = '" & _Comillas(IDCitaTransporte) & "'"
        CadenaSQL &= " AND FechaHora = " & FormateaFechaHora(FechaHora)
        CadenaSQL &= " AND IDUsuario = '" & _Comillas(IDUsuario) & "'"
        CadenaSQL &= " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString

        If _EsTransaccion Then
            ODs = oDB.SeleccionaDB(CadenaSQL, "TransCitaTransporte", Comando)
        Else
            ODs = oDB.SeleccionaDB(CadenaSQL, "TransCitaTransporte")
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return ODs

    End Function
    ''' <summary>
    ''' Searches by prefix on the column named in the inherited CampoBusca, using ValorBusca as the
    ''' prefix.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim CadenaSQL As String
        Dim ODs As DataSet

        CadenaSQL = "SELECT IDCitaTransporte, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega, IDCompania,"
        CadenaSQL &= " IDTipoRecepcion, IDEstadoCita, IDTipoTransporte, IDUnidadTransporte, IDAnden,"
        CadenaSQL &= " IDOrigen, IDDestino, IDPeriodoCita, FechaHoraInicio, FechaHoraFin, FechaHoraEntrada,"
        CadenaSQL &= " NombreOperador, PlacaTractor, PlacaRemolque1, PlacaRemolque2,"
        CadenaSQL &= " NoEcoTractor, NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2"
        CadenaSQL &= " FROM TransCitaTransporte"

        ' ValorBusca "AB" gives LIKE 'AB%'. Only these two column names add a WHERE clause; any
        ' other CampoBusca returns every row in the table.
        Select Case CampoBusca
            Case "IDCitaTransporte"
                CadenaSQL &= " WHERE IDCitaTransporte LIKE '" & _Comillas(ValorBusca) & "%'"
            Case "PlacaTractor"
                CadenaSQL &= " WHERE PlacaTractor LIKE '" & _Comillas(ValorBusca) & "%'"
        End Select

        CadenaSQL &= _Ordenamiento(" ORDER BY IDCitaTransporte, FechaHora")

        If _EsTransaccion Then
            ODs = oDB.SeleccionaDB(CadenaSQL, "TransCitaTransporte", Comando)
        Else
            ODs = oDB.SeleccionaDB(CadenaSQL, "TransCitaTransporte")
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return ODs

    End Function

    ''' <summary>
    ''' Maps the TipoBusqueda ordinals 0, 1 and 2 to the names IDCitaTransporte, Bodega and
    ''' Compania; any other number leaves Campo unassigned, so Nothing is returned.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim Campo As String

        Select Case Seleccion
            Case TipoBusqueda.IDCitaTransporte
                Campo = "IDCitaTransporte"
            Case TipoBusqueda.IDBodega
                Campo = "Bodega"
            Case TipoBusqueda.IDCompania
                Campo = "Compania"
        End Select

        Return Campo

    End Function
    ''' <summary>
    ''' Copies the appointment fields from a CitaTransporte_Class. FechaHora, IDUsuario and
    ''' IDTipoTransaccion are not copied, so the caller sets them before Agrega.
    ''' </summary>
    Private Sub _CopiaCita(ByVal _CitaTransporte As CitaTransporte_Class)

        IDCitaTransporte = _CitaTransporte.IDCitaTransporte
        IDBodega = _CitaTransporte.IDBodega
        IDCompania = _CitaTransporte.IDCompania
        IDTipoRecepcion = _CitaTransporte.IDTipoRecepcion
        IDEstadoCita = _CitaTransporte.IDEstadoCita
        IDTipoTransporte = _CitaTransporte.IDTipoTransporte
        IDUnidadTransporte = _CitaTransporte.IDUnidadTransporte
        IDAnden = _CitaTransporte.IDAnden
        IDOrigen = _CitaTransporte.IDOrigen
        IDDestino = _CitaTransporte.IDDestino
        IDPeriodoCita = _CitaTransporte.IDPeriodoCita
        FechaHoraInicio = _CitaTransporte.FechaHoraInicio
        FechaHoraFin = _CitaTransporte.FechaHoraFin
        FechaHoraEntrada = _CitaTransporte.FechaHoraEntrada
        NombreOperador = _CitaTransporte.NombreOperador
        PlacaTractor = _CitaTransporte.PlacaTractor
        PlacaRemolque1 = _CitaTransporte.PlacaRemolque1
        PlacaRemolque2 = _CitaTransporte.PlacaRemolque2
        NoEcoTractor = _CitaTransporte.NoEcoTractor
        NoEcoRemolque1 = _CitaTransporte.NoEcoRemolque1
        NoEcoRemolque2 = _CitaTransporte.NoEcoRemolque2
        Observacion = _CitaTransporte.Observacion
        Nota1 = _CitaTransporte.Nota1
        Nota2 = _CitaTransporte.Nota2

    End Sub
    ''' <summary>
    ''' Copies every transaction row of the current IDCitaTransporte into HistTransCitaTransporte
    ''' with a single INSERT ... SELECT, keeping the column order the same on both sides. The source
    ''' rows stay in place; Elimina(TipoElimina.PorCita) matches the same rows.
    ''' </summary>
    Private Sub _CopiaAHistorico()
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim CadenaSQL As String

        CadenaSQL = "INSERT INTO HistTransCitaTransporte(IDCitaTransporte, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega, IDCompania,"
        CadenaSQL &= " IDTipoRecepcion, IDEstadoCita, IDTipoTransporte, IDUnidadTransporte,"
        CadenaSQL &= " IDAnden, IDOrigen, IDDestino, IDPeriodoCita, FechaHoraInicio,"
        CadenaSQL &= " FechaHoraFin, FechaHoraEntrada, NombreOperador,"
        CadenaSQL &= " PlacaTractor, PlacaRemolque1, PlacaRemolque2, NoEcoTractor,"
        CadenaSQL &= " NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2)"
        CadenaSQL &= " SELECT IDCitaTransporte, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega, IDCompania,"
        CadenaSQL &= " IDTipoRecepcion, IDEstadoCita, IDTipoTransporte, IDUnidadTransporte,"
        CadenaSQL &= " IDAnden, IDOrigen, IDDestino, IDPeriodoCita, FechaHoraInicio,"
        CadenaSQL &= " FechaHoraFin, FechaHoraEntrada, NombreOperador,"
        CadenaSQL &= " PlacaTractor, PlacaRemolque1, PlacaRemolque2, NoEcoTractor,"
        CadenaSQL &= " NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2"
        CadenaSQL &= " FROM TransCitaTransporte"
        CadenaSQL &= " WHERE IDCitaTransporte = '" & _Comillas(IDCitaTransporte) & "'"

        If _EsTransaccion Then
            oDB.EjecutaDB(CadenaSQL, Comando)
        Else
            oDB.EjecutaDB(CadenaSQL)
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Agrega, Elimina, Selecciona, SeleccionaLlave, SeleccionaBusca and CopiaAHistorico each
    ''' forward to their private version; _Err and _ErrorStr hold the result of the latest call
    ''' only.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    ''' <summary>
    ''' Lets the caller choose the delete scope through TipoElimina instead of the full key.
    ''' </summary>
    Public Sub Elimina(ByVal TipoEliminacion As TipoElimina)
        _Elimina(TipoEliminacion)
    End Sub
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    ''' <summary>
    ''' Always passes "IDCitaTransporte" to the inherited _ComboBusqueda along with the given list
    ''' control.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDCitaTransporte", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    Public Sub CopiaCita(ByVal _CitaTransporte As CitaTransporte_Class)
        _CopiaCita(_CitaTransporte)
    End Sub
    Public Sub CopiaAHistorico()
        _CopiaAHistorico()
    End Sub

End Class
