' Maps rows of the PeriodoCita table to an object whose properties carry the values for inserts,
' updates, deletes and filtered queries. Each data method gets a helper from
' General_Module.TipoDB("strConnSQL"), builds a SQL string by concatenation, runs it, and copies
' the helper's Err and ErrorStr into the inherited _Err and _ErrorStr, so callers check Err after
' each call. Queries return DataSets, while SeleccionaProceso loads the matching row back into the
' properties. Sorting uses the inherited CampoOrdena and TipoOrdena, but only when they pass
' _OrdenValido. readIndex shows the usual sequence: set IDPeriodoCita, call SeleccionaProceso,
' then read Err before using the properties.
Imports System.Web.UI.WebControls
Public Class PeriodoCita_Class
    Inherits EntidadGenerica_Class
    Private _IDPeriodoCita As Integer
    Private _Nombre As String
    Private _Dia As String
    Private _Hora As String
    ''' <summary>
    ''' Only the availability query reads Fecha, to limit counted appointments to one day; insert
    ''' and update never write it.
    ''' </summary>
    Private _Fecha As Date
    Public Property IDPeriodoCita() As Integer
        Get
            Return _IDPeriodoCita
        End Get
        Set(ByVal Value As Integer)
            _IDPeriodoCita = Value
        End Set
    End Property
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property
    Public Property Dia() As String
        Get
            Return _Dia
        End Get
        Set(ByVal Value As String)
            _Dia = Value
        End Set
    End Property
    Public Property Hora() As String
        Get
            Return _Hora
        End Get
        Set(ByVal Value As String)
            _Hora = Value
        End Set
    End Property

    Public Property Fecha() As Date
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As Date)
            _Fecha = Value
        End Set

    End Property
    ''' <summary>
    ''' Doubles each single quote so the value stays inside a quoted SQL literal, e.g. a'b becomes
    ''' a''b.
    ''' </summary>
    Private Shared Function _Texto(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function
    ''' <summary>
    ''' True only when TipoOrdena trims to ASC or DESC in any case and CampoOrdena trims to one of
    ''' the four column names, or to Identificador when the alias is in use; e.g. " nombre " with
    ''' "desc" passes. Callers then append the untrimmed values, and the surrounding spaces do no
    ''' harm in SQL.
    ''' </summary>
    Private Function _OrdenValido(ByVal bAlias As Boolean) As Boolean
        Dim Campo As String = Trim(CampoOrdena)
        Dim Tipo As String = Trim(TipoOrdena)
        If Not (String.Equals(Tipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(Tipo, "DESC", StringComparison.OrdinalIgnoreCase)) Then
            Return False
        End If
        ' Identificador exists only as the alias emitted when bAlias is True, so without the alias
        ' it is rejected.
        If bAlias AndAlso String.Equals(Campo, "Identificador", StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If
        For Each Columna As String In New String() {"IDPeriodoCita", "Nombre", "Dia", "Hora"}
            If String.Equals(Campo, Columna, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function
    Private Sub _Agrega()
        Dim DBSQL = General_Module.TipoDB("strConnSQL")
        Dim StrSql As String

        ' IDPeriodoCita is written exactly as set on the object; the statement does not generate a
        ' key.
        StrSql = "INSERT INTO PeriodoCita(IDPeriodoCita,Nombre,Dia,Hora)"
        StrSql += " VALUES (" & IDPeriodoCita.ToString & ",'" & _Texto(Nombre) & "','" & _Texto(Dia) & "','" & _Texto(Hora) & "')"

        DBSQL.EjecutaDB(StrSql)

        _Err = DBSQL.Err
        _ErrorStr = DBSQL.ErrorStr
    End Sub
    Private Sub _Elimina()
        Dim DBSQL = General_Module.TipoDB("strConnSQL")
        Dim StrSql As String
        ' Only the key is used; the other properties are ignored.
        StrSql = "DELETE FROM PeriodoCita"
        StrSql += " WHERE IDPeriodoCita = " & IDPeriodoCita.ToString

        DBSQL.EjecutaDB(StrSql)

        _Err = DBSQL.Err
        _ErrorStr = DBSQL.ErrorStr
    End Sub
    Private Sub _Modifica()
        Dim DBSQL = General_Module.TipoDB("strConnSQL")
        Dim StrSql As String

        ' All three text columns are overwritten with the current property values, so the caller
        ' must load the row first (e.g. with SeleccionaProceso) before changing one field, or the
        ' others get whatever the properties hold.
        StrSql = "UPDATE PeriodoCita "
        StrSql += " SET Nombre = '" & _Texto(Nombre) & "',"
        StrSql += " Dia = '" & _Texto(Dia) & "',"
        StrSql += " Hora = '" & _Texto(Hora) & "'"
        StrSql += " WHERE IDPeriodoCita = " & IDPeriodoCita.ToString

        DBSQL.EjecutaDB(StrSql)

        _Err = DBSQL.Err
        _ErrorStr = DBSQL.ErrorStr
    End Sub
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim DBSQL = General_Module.TipoDB("strConnSQL")
        Dim StrSql As String

        StrSql = "SELECT IDPeriodoCita"
        If bAlias = True Then
            StrSql += " AS Identificador"
        End If

        StrSql += " ,Nombre, Dia, Hora"
        StrSql += " FROM PeriodoCita"
        ' VB evaluates this as (A Or B) OrElse C, so _OrdenValido runs only when both sort values
        ' are set; comparing a String with Nothing is also True for "", so empty values fall back
        ' to ordering by key.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(bAlias) Then
            StrSql += " ORDER BY IDPeriodoCita"
        Else
            StrSql += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim DataSet As DataSet = DBSQL.SeleccionaDB(StrSql, "PeriodoCita")

        _Err = DBSQL.Err
        _ErrorStr = DBSQL.ErrorStr
        Return DataSet
    End Function
    Private Function _CreaCadenaSeleccionaPeriodoCitaDisponible() As String
        Dim StrSql As String
        ' Counts, for each period, its joined appointment rows outside states 4 and 5, and keeps
        ' the period while that count is below the CitasSimultaneas of the matching configuration,
        ' or below 999 when none matches. COUNT(*) counts joined rows, so a period with no
        ' matching appointment still counts 1.
        StrSql = "SELECT a.IDPeriodoCita,a.Nombre,a.Dia,A.Hora,Count(*)"
        StrSql += " FROM PeriodoCita a"
        StrSql += " 	LEFT JOIN CitaTransporte b(NOLOCK)ON a.IDPeriodoCita=b.IDPeriodoCita and b.IDEstadoCita Not In (4,5)"
        ' A Date equals Nothing only at its default value, so an unset Fecha counts appointments
        ' on every day.
        If Fecha <> Nothing Then
            ' The day filter sits in the JOIN, not the WHERE, so periods stay in the result even
            ' when no appointment falls on that day; month and day are padded so month 3 becomes
            ' "03", matching the yyyymmdd text of style 112.
            StrSql += " 		And convert(varchar(10),b.FechaHoraInicio,112)='" & Fecha.Year.ToString & Fecha.Month.ToString.PadLeft(2, "0") & Fecha.Day.ToString.PadLeft(2, "0") & "'"
        End If
        StrSql += " 	LEFT JOIN ConfiguracionCita c(NOLOCK)ON c.IDBodega=b.IDBodega And c.IDCompania=b.IDCompania"
        StrSql += " WHERE 1 = 1"
        ' An Integer equals Nothing when it is 0, so key 0 cannot be used as a filter; likewise an
        ' empty string skips its filter.
        If IDPeriodoCita <> Nothing Then
            StrSql += " AND a.IDPeriodoCita = " & IDPeriodoCita.ToString
        End If

        If Nombre <> Nothing Then
            StrSql += " AND a.Nombre = '" & _Texto(Nombre) & "'"
        End If

        If Dia <> Nothing Then
            StrSql += " AND a.Dia = '" & _Texto(Dia) & "'"
        End If

        If Hora <> Nothing Then
            ' Hora is compared as text with >=, so "10:00" sorts before "9:00" and the result
            ' depends on how the hours are stored.
            StrSql += " AND a.Hora >= '" & _Texto(Hora) & "'"
        End If
        ' The capacity expression is in the GROUP BY so that HAVING can compare the count against
        ' it.
        StrSql += " GROUP BY a.IDPeriodoCita,a.Nombre,a.Dia,A.Hora,ISNULL(c.CitasSimultaneas,999)"
        StrSql += " HAVING COUNT(*)<ISNULL(c.CitasSimultaneas,999)"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(False) Then
            StrSql += " ORDER BY a.IDPeriodoCita"
        Else
            ' The column gets the a. prefix, and _OrdenValido(False) rules out Identificador here.
            StrSql += " ORDER BY a." & CampoOrdena & " " & TipoOrdena
        End If

        Return StrSql
    End Function
    ''' <summary>
    ''' Returns Nothing for any option other than SeleccionaPeriodoCitaDisponible.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String
        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaPeriodoCitaDisponible
                Return _CreaCadenaSeleccionaPeriodoCitaDisponible()
        End Select
    End Function
    Private Function _Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Dim DBSQL = General_Module.TipoDB("strConnSQL")

        CadenaOuter()
        Dim StrSql As String = _CreaCondicion(OpcionConsulta)

        Dim DataSet As DataSet = DBSQL.SeleccionaDB(StrSql, "PeriodoCita")

        _Err = DBSQL.Err
        _ErrorStr = DBSQL.ErrorStr
        Return DataSet
    End Function
    Private Function _SeleccionaLlave() As DataSet
        Dim DBSQL = General_Module.TipoDB("strConnSQL")
        Dim StrSql As String

        StrSql = "SELECT IDPeriodoCita, Nombre, Dia, Hora FROM PeriodoCita"
        StrSql += " WHERE IDPeriodoCita = " & IDPeriodoCita.ToString

        Dim DataSet As DataSet = DBSQL.SeleccionaDB(StrSql, "PeriodoCita")

        _Err = DBSQL.Err
        _ErrorStr = DBSQL.ErrorStr
        Return DataSet
    End Function
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim DBSQL = General_Module.TipoDB("strConnSQL")
        Dim StrSql As String

        StrSql = "SELECT IDPeriodoCita"
        If bAlias = True Then
            StrSql += " AS Identificador"
        End If

        StrSql += " ,Nombre, Dia, Hora"
        StrSql += " FROM PeriodoCita "

        ' The case names are the strings ComboSeleccion returns. For "PeriodoCita", Val reads the
        ' leading number and Str adds a leading space, so "12abc" becomes " 12" and non-numeric
        ' text becomes 0. The text fields use prefix LIKE, and any other CampoBusca adds no WHERE
        ' at all, returning every row.
        Select Case CampoBusca
            Case "PeriodoCita"
                StrSql += " WHERE IDPeriodoCita = " & Str(Val(ValorBusca))
            Case "Nombre"
                StrSql += " WHERE Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "Dia"
                StrSql += " WHERE Dia LIKE '" & _Texto(ValorBusca) & "%'"
            Case "Hora"
                StrSql += " WHERE Hora LIKE '" & _Texto(ValorBusca) & "%'"
        End Select

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(bAlias) Then
            StrSql += " ORDER BY IDPeriodoCita"
        Else
            StrSql += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim DataSet As DataSet = DBSQL.SeleccionaDB(StrSql, "PeriodoCita")

        _Err = DBSQL.Err
        _ErrorStr = DBSQL.ErrorStr
        Return DataSet
    End Function
    ''' <summary>
    ''' Fills the properties from the row with the current key. A missing row is reported as an
    ''' error through _Err and _ErrorStr rather than an exception. DataTable stays Nothing when the
    ''' query failed, which is why its disposal is guarded.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim DataSet As DataSet = _SeleccionaLlave()
        Dim DataTable As DataTable

        If _Err = False Then
            DataTable = DataSet.Tables(0)
            If DataTable.Rows.Count > 0 Then
                ' Each column must be non-null, since assigning DBNull to these typed properties
                ' throws during conversion.
                IDPeriodoCita = DataTable.Rows(0)("IDPeriodoCita")
                Nombre = DataTable.Rows(0)("Nombre")
                Dia = DataTable.Rows(0)("Dia")
                Hora = DataTable.Rows(0)("Hora")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad PeriodoCita para el IDPeriodoCita " & IDPeriodoCita.ToString
            End If
        End If
        If Not (DataSet Is Nothing) Then
            DataSet.Dispose()
            DataSet = Nothing
        End If
        If Not (DataTable Is Nothing) Then
            DataTable.Dispose()
            DataTable = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same exact-match filters as the availability query but with no join, and with the same 0 and
    ''' empty-string skips. The result table is named "Anden", not "PeriodoCita", so code reading
    ''' the table by name must use that name.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim DBSQL = General_Module.TipoDB("strConnSQL")
        Dim StrSql As String

        StrSql = "SELECT IDPeriodoCita, Nombre, Dia, Hora"
        StrSql += " FROM PeriodoCita "
        StrSql += " WHERE 1=1"

        If IDPeriodoCita <> Nothing Then
            StrSql += " AND IDPeriodoCita = " & IDPeriodoCita.ToString
        End If

        If Nombre <> Nothing Then
            StrSql += " AND Nombre = '" & _Texto(Nombre) & "'"
        End If

        If Dia <> Nothing Then
            StrSql += " AND Dia = '" & _Texto(Dia) & "'"
        End If

        If Hora <> Nothing Then
            StrSql += " AND Hora = '" & _Texto(Hora) & "'"
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(False) Then
            StrSql += " ORDER BY IDPeriodoCita"
        Else
            StrSql += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim DataSet As DataSet = DBSQL.SeleccionaDB(StrSql, "Anden")

        _Err = DBSQL.Err
        _ErrorStr = DBSQL.ErrorStr
        Return DataSet
    End Function
    Private Function _Maximo() As Long
        Dim DBSQL = General_Module.TipoDB("strConnSQL")
        Dim StrSql As String

        StrSql = "SELECT Max(IDPeriodoCita) FROM PeriodoCita"

        ' Val reads only the leading numeric text, so a result with no digits yields 0.
        Dim Valor As Long = Val(CStr(DBSQL.CampoDB(StrSql)))

        _Err = DBSQL.Err
        _ErrorStr = DBSQL.ErrorStr
        Return Valor
    End Function
    ''' <summary>
    ''' The ordinals 0 to 3 follow the order of the column list passed to _ComboBusqueda, so a
    ''' selected index maps back by position; e.g. 2 gives "Dia".
    ''' </summary>
    Private Enum TipoBusqueda
        IDPeriodoCita
        Nombre
        Dia
        Hora
    End Enum
    ''' <summary>
    ''' With the alias list only indexes 0 and 1 exist; any other index makes _ComboSeleccion return
    ''' Nothing.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDPeriodoCita
        Nombre
    End Enum
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDPeriodoCita
                    ' Returns the case name that _SeleccionaBusca expects for a key search, not
                    ' the column name.
                    Return "PeriodoCita"
                Case TipoBusqueda.Nombre
                    Return "Nombre"
                Case TipoBusqueda.Dia
                    Return "Dia"
                Case TipoBusqueda.Hora
                    Return "Hora"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDPeriodoCita
                    Return "PeriodoCita"
                Case TipoBusquedaAlias.Nombre
                    Return "Nombre"
            End Select
        End If
    End Function
    ''' <summary>
    ''' The items show Nombre and carry the key as their value. The list is cleared only after a
    ''' successful query, so on error the items already in the list remain.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim DBSQL = General_Module.TipoDB("strConnSQL")
        Dim StrSql As String

        StrSql = "SELECT IDPeriodoCita, Nombre FROM PeriodoCita"

        StrSql += " ORDER BY IDPeriodoCita"

        Dim DataSet As DataSet = DBSQL.SeleccionaDB(StrSql, "PeriodoCita")

        _Err = DBSQL.Err
        _ErrorStr = DBSQL.ErrorStr
        If _Err = False Then
            Dim DataTable As DataTable
            Dim DataRow As DataRow
            DataTable = DataSet.Tables(0)
            ComboBox.Items.Clear()
            If DataTable.Rows.Count > 0 Then
                For Each DataRow In DataTable.Rows
                    ComboBox.Items.Add(DataRow("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = DataRow("IDPeriodoCita")
                Next
            End If
        End If
    End Sub
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Sub Modifica()
        _Modifica()
    End Sub
    Public Overloads Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
    End Function
    Public Overloads Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    Public Overloads Function Maximo() As Long
        Return _Maximo()
    End Function
    ''' <summary>
    ''' The order of these column lists must match TipoBusqueda and TipoBusquedaAlias, because
    ''' ComboSeleccion maps an index back by position.
    ''' </summary>
    Public Overloads Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDPeriodoCita, Nombre, Dia, Hora", ddlBusqueda)
        Else
            _ComboBusqueda("IDPeriodoCita, Nombre", ddlBusqueda)
        End If
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function
    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        _CargaComboDB(ComboBox)
    End Sub


    Public Enum OpcionConsulta
        SeleccionaPeriodoCitaDisponible = 0
    End Enum
    ''' <summary>
    ''' Returns the Nombre for the key, or Nothing when the row is missing or the query failed.
    ''' </summary>
    Public Shared Function readIndex(ByVal _ID As Long) As String
        Dim TBL As New PeriodoCita_Class
        TBL.IDPeriodoCita = _ID
        TBL.SeleccionaProceso()
        If TBL.Err = False Then
            Return TBL.Nombre
        Else
            Return Nothing
        End If
    End Function


End Class
