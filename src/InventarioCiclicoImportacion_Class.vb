''' <summary>
''' Builds and runs SQL against the InventarioCiclicoImportacion table: deletes, updates of the
''' interface state, a filtered select and a row count. Callers set the public properties first,
''' because each statement builder reads them as SET values or WHERE filters. They then call
''' Elimina, Modifica, Selecciona or CuentaPorCondicion, whose private counterparts build the text
''' and run it through the object returned by TipoDB("strConnInterfaz"). Each copies that object's
''' Err and ErrorStr into the inherited _Err and _ErrorStr. Once Comando is assigned, every later
''' call passes it along with the statement.
''' </summary>
Public Class InventarioCiclicoImportacion_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Chooses which UPDATE _CreaCadenaModificacion builds; each value decides which properties go
    ''' into SET and which into WHERE.
    ''' </summary>
    Public Enum TipoModificacion
        CancelaDoctoAntiguo = 0
        CondicionEstadoInterfaz = 1
        CondicionUbicaProdEdoIntFecha = 2
        CondicionEdoIntFecha = 3
    End Enum

    ''' <summary>
    ''' Chooses the WHERE clause _CreaCadenaEliminacion appends; any other value leaves the DELETE
    ''' without a WHERE clause.
    ''' </summary>
    Public Enum TipoEliminacion
        CondicionEstadoInterfaz = 0
        CondicionFecha = 1
    End Enum

    ''' <summary>
    ''' Single option understood by _CreaCuentaCondicion; other values leave its SQL unbuilt.
    ''' </summary>
    Public Enum OpcionCuenta
        PorEstadoInterfaz = 0
    End Enum

    Private _Comando As Object
    ''' <summary>
    ''' Set to False only by Sub New and to True only by the Comando setter, so once a command is
    ''' assigned it stays in use for every later call on this instance.
    ''' </summary>
    Private _EsTransaccion As Boolean
    Private _IDBodega As Long
    Private _IDUbicacion As Long
    Private _IDCompania As Long
    Private _IDProducto As String
    Private _IDEstadoInventario As Integer
    Private _Cantidad As Double
    Private _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' Value matched against the IDEstadoInterfaz column in WHERE clauses, while IDEstadoInterfaz
    ''' is the value written by SET.
    ''' </summary>
    Private _IDEstadoInterfazCondicion As Integer
    Private _FechaHora As DateTime
    Private _FechaHoraInicial As DateTime
    Private _FechaHoraFinal As DateTime

    ''' <summary>
    ''' Column names _EsOrdenValido accepts in CampoOrdena; only names listed here reach the ORDER
    ''' BY text.
    ''' </summary>
    Private Shared ReadOnly _CamposOrdenables As String() = {"IDBodega", "IDUbicacion", "IDCompania", "IDProducto", "Cantidad", "IDEstadoInterfaz", "DateTime"}

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            ' Any assignment, even Nothing, switches the instance to passing Comando on every
            ' statement.
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Public Property IDEstadoInventario() As Integer
        Get
            Return _IDEstadoInventario
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInventario = Value
        End Set
    End Property

    Public Property Cantidad() As Double
        Get
            ' Rounded to nDECIMALES places both when stored and when read.
            Return Math.Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property

    Public Property IDEstadoInterfazCondicion() As Integer
        Get
            Return _IDEstadoInterfazCondicion
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfazCondicion = Value
        End Set
    End Property

    Public Property FechaHora() As DateTime
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As DateTime)
            _FechaHora = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only by the CondicionUbicaProdEdoIntFecha update, as the lower bound on DateTime.
    ''' </summary>
    Public Property FechaHoraInicial() As DateTime
        Get
            Return _FechaHoraInicial
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraInicial = Value
        End Set
    End Property

    Public Property FechaHoraFinal() As DateTime
        Get
            Return _FechaHoraFinal
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraFinal = Value
        End Set
    End Property

    Public Sub New()
        _EsTransaccion = False
    End Sub

    ''' <summary>
    ''' Returns True only when Tipo, trimmed, is ASC or DESC in any case, and every comma-separated
    ''' name in Campos, trimmed, matches _CamposOrdenables ignoring case. Example: "idbodega,
    ''' Cantidad" with " desc" passes, but "IDBodega DESC" fails because the whole piece is compared
    ''' as one name.
    ''' </summary>
    Private Function _EsOrdenValido(ByVal Campos As String, ByVal Tipo As String) As Boolean
        Dim strTipo As String = CStr(Tipo).Trim()
        If Not (String.Equals(strTipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(strTipo, "DESC", StringComparison.OrdinalIgnoreCase)) Then
            Return False
        End If
        ' A trailing or doubled comma yields an empty piece that matches no allowed name, so the
        ' whole order is rejected.
        For Each strCampo As String In CStr(Campos).Split(","c)
            Dim bEncontrado As Boolean = False
            For Each strPermitido As String In _CamposOrdenables
                If String.Equals(strCampo.Trim(), strPermitido, StringComparison.OrdinalIgnoreCase) Then
                    bEncontrado = True
                    Exit For
                End If
            Next
            If Not bEncontrado Then
                Return False
            End If
        Next
        Return True
    End Function

    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String
        '-------------------------------------------------------------------------------------------
        ' Propósito: Construir cadena de eliminación del inventario cíclico importado
        '------------------------------------------------------------------------------------------- 
        Dim strcad As String

        strcad = "DELETE FROM InventarioCiclicoImportacion"

        Select Case TipoEliminacion
            Case InventarioCiclicoImportacion_Class.TipoEliminacion.CondicionEstadoInterfaz
                ' The condition state is written as a bare number, so every row in that state is
                ' deleted.
                strcad = strcad & " WHERE IDEstadoInterfaz = " & CStr(IDEstadoInterfazCondicion)
            Case InventarioCiclicoImportacion_Class.TipoEliminacion.CondicionFecha
                ' Removes rows whose DateTime is strictly earlier than FechaHora as formatted by
                ' FormateaFecha.
                strcad = strcad & " WHERE DateTime < " & FormateaFecha(FechaHora)
        End Select

        Return strcad
    End Function

    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)
        '------------------------------------------------------------------------------------------------
        ' Procedimiento: _Elimina
        ' Propósito: Elimina registros del inventario cíclico importado en la Base de Datos
        '------------------------------------------------------------------------------------------------
        Dim objDB As Object
        Dim strcad As String

        objDB = TipoDB("strConnInterfaz")

        ' The statement is built from the current property values at call time, so they must be
        ' set before Elimina.
        strcad = _CreaCadenaEliminacion(TipoEliminacion)

        ' With a command assigned, it is passed as the second argument so the statement runs on
        ' that command.
        If _EsTransaccion = True Then
            objDB.EjecutaDB(strCad, Comando)
        Else
            objDB.EjecutaDB(strCad)
        End If

        ' Error state is copied after every run, success or not, so callers check _Err after each
        ' call.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String
        '------------------------------------------------------------------------------------------------
        ' Procedimiento: _CreaCadenaModificacion
        ' Propósito: Crear la cadena de modificación para un ajuste de inventario
        '------------------------------------------------------------------------------------------------
        Dim strCad As String

        strCad = "UPDATE InventarioCiclicoImportacion SET "

        Select Case TipoModificacion
            ' Sets the new state on rows currently in state 1 or 4 dated before FechaHora.
            ' Example: IDEstadoInterfaz = 3 gives "SET IDEstadoInterfaz = 3 WHERE IDEstadoInterfaz
            ' IN (1,4) AND DateTime < ...".
            Case TipoModificacion.CancelaDoctoAntiguo
                strCad = strCad & " IDEstadoInterfaz = " & CStr(IDEstadoInterfaz)
                strCad = strCad & " WHERE IDEstadoInterfaz IN (1,4)"
                strCad = strCad & " AND DateTime < " & FormateaFecha(FechaHora)
                Exit Select
            Case TipoModificacion.CondicionEstadoInterfaz
                strCad = strCad & " IDEstadoInterfaz = " & CStr(IDEstadoInterfaz)
                strCad = strCad & " WHERE IDEstadoInterfaz = " & CStr(IDEstadoInterfazCondicion)
                ' CDate(Nothing) is DateTime's default value, so an unset FechaHora drops the date
                ' bound and every row in the condition state changes.
                If FechaHora <> CDate(Nothing) Then
                    strCad = strCad & " AND DateTime >= " & FormateaFecha(FechaHora)
                End If
                Exit Select
            ' Targets one warehouse, location, company and product in the condition state, dated
            ' at or after FechaHoraInicial, and stamps DateTime with FechaHora along with the new
            ' state.
            Case TipoModificacion.CondicionUbicaProdEdoIntFecha
                strCad = strCad & " IDEstadoInterfaz = " & CStr(IDEstadoInterfaz) & ","
                strCad = strCad & " DateTime = " & FormateaFechaHora(FechaHora)

                strCad = strCad & " WHERE IDBodega = " & CStr(IDBodega)
                strCad = strCad & " AND IDUbicacion = " & CStr(IDUbicacion)
                strCad = strCad & " AND IDCompania = " & CStr(IDCompania)
                ' Single quotes are doubled so the product code stays inside the literal; "A'B"
                ' becomes 'A''B'.
                strCad = strCad & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
                strCad = strCad & " AND IDEstadoInterfaz = " & CStr(IDEstadoInterfazCondicion)
                strCad = strCad & " AND DateTime >= " & FormateaFechaHora(FechaHoraInicial)
                Exit Select
            ' No date bound here: every row in the condition state receives the new state and the
            ' FechaHora stamp.
            Case TipoModificacion.CondicionEdoIntFecha
                strCad = strCad & " IDEstadoInterfaz = " & CStr(IDEstadoInterfaz) & ","
                strCad = strCad & " DateTime = " & FormateaFechaHora(FechaHora)

                strCad = strCad & " WHERE IDEstadoInterfaz = " & CStr(IDEstadoInterfazCondicion)
        End Select

        ' Assigning to the function name sets its return value.
        _CreaCadenaModificacion = strCad
    End Function

    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        '------------------------------------------------------------------------------------------------
        ' Procedimiento: _Modifica
        ' Propósito: Modifica registros del inventario cíclico importado en la Base de Datos
        '------------------------------------------------------------------------------------------------
        Dim objDB As Object
        Dim strcad As String

        objDB = TipoDB("strConnInterfaz")

        ' Same flow as _Elimina: build from current properties, run with or without Comando, then
        ' copy the error state.
        strcad = _CreaCadenaModificacion(OpcionModifica)

        If _EsTransaccion = True Then
            objDB.EjecutaDB(strCad, Comando)
        Else
            objDB.EjecutaDB(strCad)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        '-------------------------------------------------------------------------------------
        ' Devuelve el inventario cíclico importado
        '-------------------------------------------------------------------------------------
        Dim ods As DataSet
        Dim objDB As Object
        Dim strcad As String

        objDB = TipoDB("strConnInterfaz")

        strcad = "SELECT IDBodega, IDUbicacion, IDCompania, IDProducto, Cantidad, IDEstadoInterfaz, DateTime"
        strcad = strcad & " FROM InventarioCiclicoImportacion"
        ' FechaHora always bounds the select from below; when unset it is DateTime's default
        ' value.
        strcad = strcad & " WHERE DateTime >= " & FormateaFecha(FechaHora)

        ' Zero in IDBodega, IDCompania or IDEstadoInterfazCondicion means that filter is left out.
        If IDBodega <> 0 Then
            strcad = strcad & " AND IDBodega = " & CStr(IDBodega)
        End If

        If IDCompania <> 0 Then
            strcad = strcad & " AND IDCompania = " & CStr(IDCompania)
        End If

        If IDEstadoInterfazCondicion <> 0 Then
            strcad = strcad & " AND IDEstadoInterfaz = " & CStr(IDEstadoInterfazCondicion)
        End If

        ' CampoOrdena and TipoOrdena come from the base class. When either is Nothing or an empty
        ' string (VB's = treats them alike), or fails _EsOrdenValido, the default order is used.
        ' Otherwise the validated text is appended as given.
        If (CampoOrdena = Nothing Or TipoOrdena = Nothing) OrElse Not _EsOrdenValido(CampoOrdena, TipoOrdena) Then
            strcad = strcad & " ORDER BY IDBodega, IDUbicacion, IDCompania, IDProducto"
        Else
            strcad = strcad & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion = True Then
            ods = objDB.SeleccionaDB(strcad, "InventarioCiclicoImportacion", Comando)
        Else
            ods = objDB.SeleccionaDB(strcad, "InventarioCiclicoImportacion")
        End If

        ' Error state is copied before returning, so a failed select is detected through _Err, not
        ' through the DataSet.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return ods
    End Function

    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        '-------------------------------------------------------------------------------------
        ' Función que crea las cadena SQL que nos permite Contar el nº de registros
        '-------------------------------------------------------------------------------------
        Dim strSelect As String

        Select Case OpcionCuenta
            Case OpcionCuenta.PorEstadoInterfaz
                strSelect = "SELECT Count(*) AS nRegistros"
                strSelect = strSelect & " FROM InventarioCiclicoImportacion"
                ' "WHERE 1=1" lets the optional condition always be appended with AND.
                strSelect = strSelect & " WHERE 1=1"

                ' Zero means no state filter, so the count covers the whole table.
                If _IDEstadoInterfazCondicion <> 0 Then
                    strSelect = strSelect & " AND IDEstadoInterfaz = " & CStr(_IDEstadoInterfazCondicion)
                End If
        End Select

        Return strSelect
    End Function

    ''' <summary>
    ''' Runs the count from _CreaCuentaCondicion and reads nRegistros from the first row of the
    ''' first table. It returns 0 when the object reports an error or the result has no rows.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        '-------------------------------------------------------------------------------------
        ' Función que devuelve en una variable double el nº de registros
        '-------------------------------------------------------------------------------------
        Dim objDB As Object
        Dim cadOuter As String
        Dim strSQL As String

        Dim ods As DataSet
        Dim odt As DataTable
        Dim nCont As Integer

        nCont = 0
        objDB = TipoDB("strConnInterfaz")
        cadOuter = CadenaOuter()
        strSQL = strSQL & _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion = True Then
            ods = objDB.SeleccionaDB(strSQL, "InventarioCiclicoImportacion", Comando)
        Else
            ods = objDB.SeleccionaDB(strSQL, "InventarioCiclicoImportacion")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        ' The table is read only when the database object reports no error.
        If Not objDB.err Then
            odt = ods.Tables(0)

            If odt.Rows.Count > 0 Then
                ' A NULL count yields Nothing, which becomes 0 when stored in the Integer nCont.
                nCont = IIf(odt.Rows(0).IsNull("nRegistros"), Nothing, odt.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = objDB.Err
            _ErrorStr = objDB.ErrorStr
        End If

        ' Both the DataSet and the DataTable are disposed before the count is returned.
        If Not ods Is Nothing Then
            ods.Dispose()
            ods = Nothing
        End If

        If Not odt Is Nothing Then
            odt.Dispose()
            odt = Nothing
        End If

        ' The Integer count is widened to Double by the return type.
        Return nCont
    End Function

    ''' <summary>
    ''' Public entry points only forward to the private methods, so filters, new values and Comando
    ''' must already be set on the instance.
    ''' </summary>
    Public Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)
        Call _Elimina(TipoEliminacion)
    End Sub

    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        Call _Modifica(TipoModificacion)
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
