' Runs SQL Server queries for callers that pass complete SQL text. Each instance holds one
' connection string read from appSettings, and each query method uses its own connection and
' releases it before returning. ObtienConsulta fills a DataSet through ConectaSqlDB,
' ObtienePrimerUltimoDato builds on it to capture two scalar values, and EjecutaQuery runs a
' non-query. SqlExceptions in these are reported through Err and ErrorStr rather than thrown, so
' callers must check Err after each call; ObtieneInformacionReporte lets errors propagate instead.
Imports System
Imports System.Web.UI
Imports System.Math
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports LORSANIX.General_Module
Imports LORSANIX.General_ModuleWS
Imports System.Web.HttpContext

Public Class DBNew_ClassWS
    ''' <summary>
    ''' Starts as the strConnSQL setting; CambiaCadenaConexionInterfaz replaces it for every later
    ''' call on the same instance.
    ''' </summary>
    Private _strConexionString As String
    Private _Err As Boolean
    Private _ErrorStr As String
    Private _PrimerValorConsulta As String
    Private _UltimoValorConsulta As String

    Public Sub New()
        _strConexionString = ConfigurationSettings.AppSettings.GetValues("strConnSQL").GetValue(0)
    End Sub
    Public ReadOnly Property PrimerValorConsulta() As String
        Get
            Return _PrimerValorConsulta
        End Get
    End Property
    Public ReadOnly Property UltimoValorConsulta() As String
        Get
            Return _UltimoValorConsulta
        End Get
    End Property
    Public ReadOnly Property Err() As Boolean
        Get
            Return _Err
        End Get
    End Property
    Public ReadOnly Property ErrorStr() As String
        Get
            Return _ErrorStr
        End Get
    End Property
    Public Sub CambiaCadenaConexionInterfaz()
        _strConexionString = ConfigurationSettings.AppSettings.GetValues("strConnInterfaz").GetValue(0)
    End Sub
    ''' <summary>
    ''' Returns a new, unopened connection; callers open it themselves or rely on
    ''' SqlDataAdapter.Fill, which opens and closes a closed connection on its own.
    ''' </summary>
    Public Function ConectaSqlDB() As SqlClient.SqlConnection
        Dim strConexionStringTemp As String = _strConexionString
        _Err = False

        Try
            ConectaSqlDB = New SqlClient.SqlConnection(strConexionStringTemp)
        Catch ex As SqlException
            _Err = True
            _ErrorStr = ex.Message
            ConectaSqlDB = Nothing
        Finally
            strConexionStringTemp = Nothing
        End Try

    End Function
    Public Function ObtienConsulta(ByVal SqlQuery As String) As DataSet

        Dim oSQLConn As SqlConnection = ConectaSqlDB()
        Dim oSQLAdp As New SqlDataAdapter(SqlQuery, oSQLConn)
        Dim ds As New DataSet

        ' Queries here stop after 200 seconds; EjecutaQuery and ObtieneInformacionReporte use 0,
        ' which means no limit.
        oSQLAdp.SelectCommand.CommandTimeout = 200

        _Err = False
        Try
            oSQLAdp.Fill(ds)
        Catch objException As SqlException
            _Err = True
            _ErrorStr = objException.Message
            ' Callers get Nothing on failure, so they must test Err before touching the result.
            ds = Nothing
        End Try

        ObtienConsulta = ds
        oSQLConn.Close()
        oSQLConn.Dispose()

        ds = Nothing
        oSQLConn = Nothing

    End Function
    ''' <summary>
    ''' Reads column 0 of the first row of the first table and column 0 of the last row of the last
    ''' table. For result sets (A,B) and (X,Y,Z) that gives "A" and "Z". Both stay Nothing when the
    ''' query fails or the first table is empty; the last one also stays Nothing when the last table
    ''' is empty.
    ''' </summary>
    Public Sub ObtienePrimerUltimoDato(ByVal SqlQuery As String)

        _PrimerValorConsulta = Nothing
        _UltimoValorConsulta = Nothing

        Dim mds As DataSet = ObtienConsulta(SqlQuery)

        If Not _Err Then
            Dim mts As DataTable = mds.Tables(0)
            Dim registros As Integer
            ' With a single result set the first and last tables are the same table, so both
            ' values come from table 0.
            Dim tablas As Integer = CInt(mds.Tables.Count.ToString)

            ' The first table's row count is tested before both reads, the last table's before
            ' the last read.
            If mts.Rows.Count > 0 Then
                _PrimerValorConsulta = mds.Tables(0).Rows(0).Item(0).ToString()

                mts = mds.Tables((tablas - 1))
                registros = mts.Rows.Count

                If registros > 0 Then
                    _UltimoValorConsulta = mds.Tables((tablas - 1)).Rows(registros - 1).Item(0).ToString()
                End If
            End If

            If Not mts Is Nothing Then
                mts.Dispose()
                mts = Nothing
            End If

        End If

        If Not mds Is Nothing Then
            mds.Dispose()
            mds = Nothing
        End If

    End Sub
    Public Sub EjecutaQuery(ByVal SqlQuery As String)

        Dim oSQLConn As SqlConnection = ConectaSqlDB()
        Dim oSQLCmd As New SqlCommand(SqlQuery, oSQLConn)

        oSQLCmd.CommandTimeout = 0

        _Err = False
        Try
            oSQLConn.Open()

            ' The affected-row count is stored as text, e.g. an UPDATE touching 3 rows leaves "3"
            ' in PrimerValorConsulta; on failure the field keeps its previous value.
            _PrimerValorConsulta = oSQLCmd.ExecuteNonQuery()
        Catch objException As SqlException
            _Err = True
            _ErrorStr = objException.Message
        End Try

        ' Open itself may have failed, so Close is called only when the connection got past
        ' Closed.
        If oSQLConn.State <> ConnectionState.Closed Then
            oSQLConn.Close()
        End If

        oSQLConn.Dispose()
        oSQLCmd.Dispose()

        oSQLCmd = Nothing
        oSQLConn = Nothing

    End Sub
    Public Function ObtieneInformacionReporte(ByVal strSPConParametros As String) As DataSet

        Dim da As New SqlDataAdapter
        Dim ds As New DataSet
        Dim objConn
        Dim objCmd


        ' The connection is built directly rather than through ConectaSqlDB, so Err and ErrorStr
        ' are not updated; any exception reaches the caller after Finally closes the connection.
        objConn = New SqlConnection(_strConexionString)
        Try
            objConn.Open()

            'El objeto va a retornar un dataset
            objCmd = New SqlCommand(strSPConParametros, objConn)
            objCmd.CommandType = CommandType.Text
            objCmd.CommandTimeout = 0

            da.SelectCommand = objCmd
            ' The first result set lands in a table named "Informacion"; further result sets get
            ' numbered names after it.
            da.Fill(ds, "Informacion")

            ObtieneInformacionReporte = ds

            ' ahora limpio los datos usados:
            ds.Dispose()
            da.Dispose()
            objCmd.Dispose()
        Finally
            objConn.Close()
            objConn.Dispose()
        End Try
    End Function


End Class
