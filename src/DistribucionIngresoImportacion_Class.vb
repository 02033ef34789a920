' Builds and runs SQL DELETE, UPDATE, SELECT and COUNT statements against the
' DistribucionIngresoImportacion table, using the connection that TipoDB returns for
' "strConnInterfaz". The caller first sets the properties, then calls Elimina, Modifica,
' Selecciona or CuentaPorCondicion. Each public method hands off to a private builder and executor
' pair. The properties serve both as values to write and as filter conditions, and the chosen enum
' case decides which role each property plays. Once Comando is assigned, every later statement
' runs through that command object. After each call, the error state of the connection object is
' copied into _Err and _ErrorStr for the caller to check.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math

Public Class DistribucionIngresoImportacion_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Each value picks one UPDATE shape in _CreaCadenaModificacion; the cases differ in which
    ''' columns are set and which properties act as filters.
    ''' </summary>
    Public Enum TipoModificacion
        CancelaDoctoAntiguo = 0
        CondicionEstadoInterfaz = 1
        CondicionDoctoEdoIntFecha = 2
    End Enum

    ''' <summary>
    ''' Picks the WHERE clause that _CreaCadenaEliminacion appends to the DELETE statement.
    ''' </summary>
    Public Enum TipoEliminacion
        CondicionEstadoInterfaz = 0
        CondicionFecha = 1
    End Enum

    Public Enum OpcionCuenta
        CuentaPorDocumentoEstado = 0
    End Enum

    ''' <summary>
    ''' Passed as the extra argument to EjecutaDB and SeleccionaDB whenever _EsTransaccion is True.
    ''' </summary>
    Private _Comando As Object

    'Variables de propriedad
    Private _EsTransaccion As Boolean = False

    Private _IDDocumentoIngreso As String
    Private _IDDetalleIngreso As Integer
    Private _IDDestino As String
    Private _IDDestinoAux As String
    Private _IDBodega As Long
    Private _LoteFabricante As String
    Private _LoteProveedor As String
    Private _CantidadRecibida As Double
    Private _CantidadPedida As Double
    Private _CantidadAduana As Double
    Private _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' Serves as the filter ("WHERE IDEstadoInterfaz = ...") in deletes, updates and selects, while
    ''' _IDEstadoInterfaz is the value written by SET and the filter only in the count.
    ''' </summary>
    Private _IDEstadoInterfazCondicion As Integer
    ''' <summary>
    ''' Used as a date cutoff by most statements, but CondicionDoctoEdoIntFecha also writes it as
    ''' the new DateTime value.
    ''' </summary>
    Private _FechaHora As DateTime
    Private _FechaHoraInicial As DateTime
    Private _FechaHoraFinal As DateTime

    ''' <summary>
    ''' Setting this, even to Nothing, turns on _EsTransaccion, and nothing in this class turns it
    ''' off again, so every later operation on the instance passes Comando.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    'Definición de Propiedades
    Public Property IDDocumentoIngreso() As String
        Get
            IDDocumentoIngreso = _IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
        End Set
    End Property

    Public Property IDDetalleIngreso() As Integer
        Get
            IDDetalleIngreso = _IDDetalleIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleIngreso = Value
        End Set
    End Property

    Public Property IDDestino() As String
        Get
            IDDestino = _IDDestino
        End Get
        Set(ByVal Value As String)
            _IDDestino = Value
        End Set
    End Property

    Public Property IDDestinoAux() As String
        Get
            IDDestinoAux = _IDDestinoAux
        End Get
        Set(ByVal Value As String)
            _IDDestinoAux = Value
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Public Property LoteFabricante() As String
        Get
            LoteFabricante = _LoteFabricante
        End Get
        Set(ByVal Value As String)
            _LoteFabricante = Value
        End Set
    End Property

    Public Property LoteProveedor() As String
        Get
            LoteProveedor = _LoteProveedor
        End Get
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounds on both set and get to General_Module.nDECIMALES. Math.Round defaults to
    ''' round-half-to-even, so an exact midpoint goes to the even digit. CantidadRecibida and
    ''' CantidadAduana follow the same rule.
    ''' </summary>
    Public Property CantidadPedida() As Double
        Get
            CantidadPedida = System.Math.Round(_CantidadPedida, General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadPedida = System.Math.Round(Value, General_Module.nDECIMALES)
        End Set
    End Property

    Public Property CantidadRecibida() As Double
        Get
            CantidadRecibida = System.Math.Round(_CantidadRecibida, General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadRecibida = System.Math.Round(Value, General_Module.nDECIMALES)
        End Set
    End Property

    Public Property CantidadAduana() As Double
        Get
            CantidadAduana = System.Math.Round(_CantidadAduana, General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadAduana = System.Math.Round(Value, General_Module.nDECIMALES)
        End Set
    End Property

    Public Property IDEstadoInterfaz() As Integer
        Get
            IDEstadoInterfaz = _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property

    Public Property IDEstadoInterfazCondicion() As Integer
        Get
            IDEstadoInterfazCondicion = _IDEstadoInterfazCondicion
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfazCondicion = Value
        End Set
    End Property

    Public Property FechaHora() As DateTime
        Get
            FechaHora = _FechaHora
        End Get
        Set(ByVal Value As DateTime)
            _FechaHora = Value
        End Set
    End Property

    Public Property FechaHoraInicial() As DateTime
        Get
            FechaHoraInicial = _FechaHoraInicial
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraInicial = Value
        End Set
    End Property

    Public Property FechaHoraFinal() As DateTime
        Get
            FechaHoraFinal = _FechaHoraFinal
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraFinal = Value
        End Set
    End Property

    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String
        Dim strCADENA As String

        ' An enum value that matches neither case leaves the statement without a WHERE clause, so
        ' it applies to every row.
        strCADENA = "DELETE FROM DistribucionIngresoImportacion"

        Select Case TipoEliminacion
            Case TipoEliminacion.CondicionEstadoInterfaz
                ' The integer is concatenated unquoted; this clause deletes all rows whose status
                ' equals IDEstadoInterfazCondicion.
                strCADENA = strCADENA & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
            Case TipoEliminacion.CondicionFecha
                ' Removes rows strictly older than FechaHora. This case formats with
                ' FormateaFecha, while most other date filters use FormateaFechaHora.
                strCADENA = strCADENA & " WHERE DateTime < " & FormateaFecha(FechaHora)
        End Select

        Return strCADENA
    End Function

    ''' <summary>
    ''' Resolves the connection, builds the DELETE and executes it, either inside the caller's
    ''' Comando or on its own.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)
        Dim objConnectionDB As Object
        Dim strCommandString As String

        objConnectionDB = TipoDB("strConnInterfaz")

        strCommandString = _CreaCadenaEliminacion(TipoEliminacion)

        If _EsTransaccion Then
            objConnectionDB.EjecutaDB(strCommandString, Comando)
        Else
            objConnectionDB.EjecutaDB(strCommandString)
        End If

        ' Copied after every execution, so the caller inspects _Err right after Elimina returns.
        _Err = objConnectionDB.Err
        _ErrorStr = objConnectionDB.ErrorStr
    End Sub

    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String
        Dim strCADENA As String

        strCADENA = "UPDATE DistribucionIngresoImportacion SET "

        Select Case TipoModificacion
            ' Moves rows whose current status is 1 or 4 and whose DateTime is before FechaHora to
            ' the status in IDEstadoInterfaz.
            Case TipoModificacion.CancelaDoctoAntiguo
                strCADENA = strCADENA & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strCADENA = strCADENA & " WHERE IDEstadoInterfaz IN (1,4)"
                strCADENA = strCADENA & " AND DateTime < " & FormateaFechaHora(FechaHora)
            Case TipoModificacion.CondicionEstadoInterfaz
                strCADENA = strCADENA & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString

                strCADENA = strCADENA & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString

                ' Comparing a DateTime with Nothing tests against the default DateTime value. When
                ' FechaHora was never set, the update is filtered only by status.
                If FechaHora <> Nothing Then
                    strCADENA = strCADENA & " AND DateTime >= " & FormateaFecha(FechaHora)
                End If
            Case TipoModificacion.CondicionDoctoEdoIntFecha
                ' Sets both the status and the timestamp, but only for one document whose status
                ' is IDEstadoInterfazCondicion and whose DateTime is at or after FechaHoraInicial.
                strCADENA = strCADENA & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString & ","
                strCADENA = strCADENA & " DateTime = " & FormateaFechaHora(FechaHora)

                ' Doubling single quotes keeps the literal intact; for example, a document id of
                ' O'B becomes 'O''B'.
                strCADENA = strCADENA & " WHERE IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
                strCADENA = strCADENA & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                strCADENA = strCADENA & " AND DateTime >= " & FormateaFechaHora(FechaHoraInicial)
        End Select

        Return strCADENA
    End Function

    ''' <summary>
    ''' Follows the same execution and error-copy steps as _Elimina, with the statement built by
    ''' _CreaCadenaModificacion.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim objConnectionDB As Object
        Dim strCommandString As String

        objConnectionDB = TipoDB("strConnInterfaz")

        strCommandString = _CreaCadenaModificacion(OpcionModifica)

        If _EsTransaccion Then
            objConnectionDB.EjecutaDB(strCommandString, Comando)
        Else
            objConnectionDB.EjecutaDB(strCommandString)
        End If

        _Err = objConnectionDB.Err
        _ErrorStr = objConnectionDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns the rows of one document detail from FechaHora onward, optionally limited to one
    ''' status, ordered either by the caller's validated order or by the default key order.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objConnectionDB As Object
        Dim strCommandString As String
        Dim DS As DataSet

        objConnectionDB = TipoDB("strConnInterfaz")

        strCommandString = "SELECT IDDocumentoIngreso, IDDetalleIngreso, IDDestino, IDBodega, LoteFabricante, LoteProveedor,"
        strCommandString = strCommandString & " CantidadPedida, CantidadRecibida, CantidadAduana, IDEstadoInterfaz, DateTime"
        strCommandString = strCommandString & " FROM DistribucionIngresoImportacion"
        ' Only the column side is trimmed, so stored values with padding still match, but a padded
        ' IDDocumentoIngreso property does not.
        strCommandString = strCommandString & " WHERE LTRIM(RTRIM(IDDocumentoIngreso)) = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        strCommandString = strCommandString & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
        strCommandString = strCommandString & " AND DateTime >= " & FormateaFechaHora(FechaHora)

        ' The integer is converted to Boolean, so 0 adds no status filter and any nonzero value
        ' adds one; a status of 0 therefore cannot be selected with this filter.
        If IDEstadoInterfazCondicion Then strCommandString = strCommandString & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString

        ' Or evaluates both Nothing checks, and OrElse then calls _OrdenValido only when both are
        ' set. Any failure falls back to the fixed default order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strCommandString = strCommandString & " ORDER BY IDDocumentoIngreso, IDDetalleIngreso, IDDestino, IDBodega, DateTime"
        Else
            strCommandString = strCommandString & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            DS = objConnectionDB.SeleccionaDB(strCommandString, "DistribucionIngresoImportacion", Comando)
        Else
            DS = objConnectionDB.SeleccionaDB(strCommandString, "DistribucionIngresoImportacion")
        End If

        _Err = objConnectionDB.Err
        _ErrorStr = objConnectionDB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Whitelists the caller's sort settings before they are concatenated into SQL. TipoOrdena,
    ''' trimmed, must equal ASC or DESC in any letter case. Each comma-separated item of
    ''' CampoOrdena, trimmed, must match one of the listed columns case-insensitively. For example,
    ''' "IDBodega, DateTime" with "desc" passes and yields "ORDER BY IDBodega, DateTime desc", where
    ''' SQL applies the direction only to DateTime. A trailing comma produces an empty item, which
    ''' fails.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Dim arrCampos As String() = {"IDDocumentoIngreso", "IDDetalleIngreso", "IDDestino", "IDBodega", "LoteFabricante", "LoteProveedor", _
                                     "CantidadPedida", "CantidadRecibida", "CantidadAduana", "IDEstadoInterfaz", "DateTime"}
        Dim strTipo As String = Trim(CStr(TipoOrdena))

        If String.Compare(strTipo, "ASC", True) <> 0 AndAlso String.Compare(strTipo, "DESC", True) <> 0 Then Return False

        For Each strCampo As String In CStr(CampoOrdena).Split(","c)
            Dim blnExiste As Boolean = False
            For Each strPermitido As String In arrCampos
                If String.Compare(Trim(strCampo), strPermitido, True) = 0 Then
                    blnExiste = True
                    Exit For
                End If
            Next
            If Not blnExiste Then Return False
        Next

        Return True
    End Function

    ''' <summary>
    ''' Unlike _Selecciona, this filter uses IDEstadoInterfaz rather than IDEstadoInterfazCondicion
    ''' and always applies it.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim strCommandString As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorDocumentoEstado
                strCommandString = "SELECT Count(*) AS nRegistros"
                strCommandString = strCommandString & " FROM DistribucionIngresoImportacion"

                strCommandString = strCommandString & " WHERE LTRIM(RTRIM(IDDocumentoIngreso)) = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
                strCommandString = strCommandString & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
                strCommandString = strCommandString & " AND IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strCommandString = strCommandString & " AND DateTime >= " & FormateaFechaHora(FechaHora)
        End Select

        Return strCommandString
    End Function

    ''' <summary>
    ''' Runs the count query and reads nRegistros from the first row. The Integer result is widened
    ''' to Double on return.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim nRegistros As Integer = 0
        Dim objConnectionDB As Object
        Dim strCommadString As String
        Dim DS As DataSet
        Dim DT As DataTable

        objConnectionDB = TipoDB("strConnInterfaz")

        strCommadString = ""

        strCommadString = strCommadString & _CreaCuentaCondicion(OpcionCuenta)

        If _EsTransaccion Then
            DS = objConnectionDB.SeleccionaDB(strCommadString, "DistribucionIngresoImportacion", Comando)
        Else
            DS = objConnectionDB.SeleccionaDB(strCommadString, "DistribucionIngresoImportacion")
        End If

        ' On success, a null count becomes Nothing, which is stored as 0 in the Integer; an empty
        ' result also leaves the count at 0.
        If Not objConnectionDB.err Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                nRegistros = IIf(DT.Rows(0).IsNull("nRegistros"), Nothing, DT.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = objConnectionDB.Err
            _ErrorStr = objConnectionDB.ErrorStr
        End If

        ' Disposes the DataSet and DataTable once the count has been copied into nRegistros.
        If DS IsNot Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

        If DT IsNot Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        Return nRegistros
    End Function

    ''' <summary>
    ''' The public entry points only delegate, so the property setup described above must happen
    ''' before each call.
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
