' Runs SQL text against two SQL Server databases and hands back DataSets, single values or
' affected-row counts as strings. The main database's connection string comes from the appSettings
' key held in TipoDB. The external database's connection string is read from the main database
' through ObtienePrimerDato. Every fill method first clears the shared Mensaje field and sets it
' only when SqlClient reports an error. The single-value readers check Mensaje right after their
' fill, so they must run on the same instance with no other fill in between.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Configuration
Imports System.Drawing.Color
Imports System.Web.UI.WebControls
Imports System.Security.Cryptography
Imports System.Exception

Imports System.Data.SqlDbType

Public Class DBNew_Class
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Names the appSettings key for the main connection string; changing it before a call switches
    ''' which configured database ConectaSqlDB uses.
    ''' </summary>
    Private _TipoDB As String = "strConnSQL"
    ''' <summary>
    ''' Holds the raw SqlException text from the latest failed fill, without the apostrophe
    ''' replacement applied to Mensaje, and is never cleared on success.
    ''' </summary>
    Private _errorClase As String
    Private vTitulo As String
    Private vMensaje As String

    ''' <summary>
    ''' Error flag shared by the fill and single-value methods: empty means the latest fill
    ''' succeeded, otherwise it holds the error text with apostrophes turned into asterisks.
    ''' </summary>
    Dim Mensaje As String = ""

    Public Sub New()
        TipoDB = _TipoDB
    End Sub

    Public Property errorClase() As String
        Get
            Return Me._errorClase
        End Get
        Set(ByVal value As String)
            Me._errorClase = value
        End Set
    End Property

    Public Property TipoDB() As String
        Get
            Return Me._TipoDB
        End Get
        Set(ByVal value As String)
            Me._TipoDB = value
        End Set
    End Property

    ''' <summary>
    '''   Establece la conexión a la BD
    ''' </summary>
    ''' <returns>Objeto conexión</returns>
    Public Function ConectaSqlDB() As SqlClient.SqlConnection

        ' Takes the first value stored under the key; the key must exist, because this lookup runs
        ' before the Try.
        Dim sConn As String = ConfigurationSettings.AppSettings.GetValues(TipoDB).GetValue(0).ToString()

        Try
            Return (New SqlClient.SqlConnection(sConn))
        Catch ex As SqlClient.SqlException
            Return Nothing
        Finally
            sConn = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns the affected-row count as text, for example "3", or the SqlException message.
    ''' Callers tell the two apart only by the content of the string.
    ''' </summary>
    Public Function EjecutaQueryExterna(ByVal SqlQuery As String) As String

        Dim oConn As SqlClient.SqlConnection, oCmm As SqlClient.SqlCommand

        ' Each call reads the connection string afresh from ConfiguracionSistema, so a call costs
        ' one extra query on the main database.
        oConn = ConectaSqlDBExterna()
        oCmm = New SqlClient.SqlCommand(SqlQuery, oConn)
        ' A timeout of zero lets the command wait with no limit.
        oCmm.CommandTimeout = 0

        Try
            oConn.Open()
            EjecutaQueryExterna = CStr(oCmm.ExecuteNonQuery())
        Catch ex As SqlException
            EjecutaQueryExterna = ex.Message.Replace("'", "*")

        End Try

        ' Closes the connection only when Open succeeded and left it open.
        If oConn.State = ConnectionState.Closed Then
        Else
            oConn.Close()
        End If

        oConn.Dispose()
        oCmm.Dispose()

        oCmm = Nothing
        oConn = Nothing

    End Function

  
    '*******************************************************************************
    'Conecta a la BD externa
    '*******************************************************************************

    Public Function ConectaSqlDBExterna() As SqlClient.SqlConnection

        ' On a failed lookup ObtienePrimerDato returns the error text, which then becomes the
        ' connection string.
        Dim sConn As String = ObtienePrimerDato("Select ConexionLicencias From ConfiguracionSistema")

        Try
            Return (New SqlClient.SqlConnection(sConn))
        Catch ex As SqlClient.SqlException
            Return Nothing
        Finally
            sConn = Nothing
        End Try
    End Function

    '*******************************************************************************
    'Obtiene Primer Dato de una consulta externa
    '*******************************************************************************
    Public Function ObtienePrimerDatoExterna(ByVal SqlQuery As String) As String


        ' The fill below resets Mensaje only after the external connection lookup, so Mensaje
        ' reflects this fill alone.
        Dim objDS As DataSet = ObtienConsultaExterna(SqlQuery)

        ' Mensaje belongs to the instance; it is cleared before each fill and set only when that
        ' fill fails, so the Else branch is taken only for a failed fill.
        If Mensaje = "" Then

            Dim objTB As DataTable = objDS.Tables(0)

            If objTB.Rows.Count > 0 Then
                ' Returns the first column of the first row. A NULL converts to an empty string,
                ' so it cannot be told apart from an empty result.
                ObtienePrimerDatoExterna = objDS.Tables(0).Rows(0)(0).ToString()
            Else
                ObtienePrimerDatoExterna = ""
            End If

            If Not objTB Is Nothing Then
                objTB.Dispose()
                objTB = Nothing
            End If
        Else
            ObtienePrimerDatoExterna = Mensaje
        End If


        If Not objDS Is Nothing Then
            objDS.Dispose()
            objDS = Nothing
        End If

    End Function


    '*******************************************************************************
    'Obtiene Consulta Externa
    '*******************************************************************************

    Public Function ObtienConsultaExterna(ByVal SqlQuery As String) As DataSet

        Dim sConn As SqlClient.SqlConnection
        Dim oDA As SqlClient.SqlDataAdapter
        Dim oDS As DataSet

        sConn = ConectaSqlDBExterna()
        oDA = New SqlClient.SqlDataAdapter(SqlQuery, sConn)
        ' Fill waits up to 200 seconds. Fill opens and closes the connection itself, so no
        ' explicit Open is needed.
        oDA.SelectCommand.CommandTimeout = 200

        oDS = New DataSet
        Mensaje = ""

        Try
            oDA.Fill(oDS)
        Catch ex As SqlException
            errorClase = ex.Message
            ' Apostrophes become asterisks: for example, "Invalid column name 'x'." is stored as
            ' "Invalid column name *x*.".
            Mensaje = ex.Message.Replace("'", "*")
            oDS = Nothing
        End Try

        ' On failure this returns Nothing, so callers must check Mensaje before touching Tables.
        ObtienConsultaExterna = oDS
        sConn.Close()
        sConn.Dispose()
        oDS = Nothing
        sConn = Nothing

    End Function

    ''' <summary>
    '''   En base a un QUERY de tipo SELECT, regresa un DataSet como resultado.
    ''' </summary>
    ''' <param name="SqlQuery">Sentencia SELECT a ejecutar.</param>
    ''' <returns>Un <see cref="DataSet">objeto DataSet</see> con el resultado de la 
    ''' ejecución de la consulta.</returns>
    ''' <remarks>En la propiedad <b>Tables</b> del objeto <b>DataSet</b> regresado se encontrarán
    ''' las tablas con los datos del resultado de la consulta.</remarks>
    Public Function ObtienConsulta(ByVal SqlQuery As String) As DataSet
        Dim sConn As SqlClient.SqlConnection
        Dim oDA As SqlClient.SqlDataAdapter
        Dim oDS As DataSet
  

        ' Uses the main database named by TipoDB.
        sConn = ConectaSqlDB()
        oDA = New SqlClient.SqlDataAdapter(SqlQuery, sConn)
        oDA.SelectCommand.CommandTimeout = 200
        oDS = New DataSet()
        Mensaje = ""

        Try
            oDA.Fill(oDS)
        Catch ex As SqlException
            errorClase = ex.Message
            Mensaje = ex.Message.Replace("'", "*")
            oDS = Nothing
        End Try

        ObtienConsulta = oDS
        sConn.Close()
        sConn.Dispose()
        oDS = Nothing
        sConn = Nothing
    End Function

    ''' <summary>
    '''   Obtiene el primer dato de una consulta de tipo SELECT (primer columna del primer renglón).
    ''' </summary>
    ''' <param name="SqlQuery">Sentencia SELECT a ejecutar.</param>
    ''' <returns>Valor de tipo STRING con el primer byte de información.</returns>
    ''' <remarks>Puede ser usada como una función COUNT o EXISTS.</remarks>
    Public Function ObtienePrimerDato(ByVal SqlQuery As String) As String

        
        ' Works like ObtienePrimerDatoExterna but against the main database. It returns "" for no
        ' rows and the error text on failure.
        Dim objDS As DataSet = ObtienConsulta(SqlQuery)

        If Mensaje = "" Then

            Dim objTB As DataTable = objDS.Tables(0)

            If objTB.Rows.Count > 0 Then
                ObtienePrimerDato = objDS.Tables(0).Rows(0)(0).ToString()
            Else
                ObtienePrimerDato = ""
            End If

            If Not objTB Is Nothing Then
                objTB.Dispose()
                objTB = Nothing
            End If
        Else
            ObtienePrimerDato = Mensaje
        End If


        If Not objDS Is Nothing Then
            objDS.Dispose()
            objDS = Nothing
        End If
    End Function


    Public Function EjecutaQuery(ByVal SqlQuery As String) As String

        Dim oConn As SqlClient.SqlConnection, oCmm As SqlClient.SqlCommand

        oConn = ConectaSqlDB()
        oCmm = New SqlClient.SqlCommand(SqlQuery, oConn)
        ' Zero removes the command timeout, unlike the 200-second limit on fills.
        oCmm.CommandTimeout = 0

        Try
            oConn.Open()
            ' For a statement that affects no rows, such as a SELECT, ExecuteNonQuery returns -1,
            ' so the string is "-1".
            EjecutaQuery = CStr(oCmm.ExecuteNonQuery())
        Catch ex As SqlException
            EjecutaQuery = ex.Message.Replace("'", "*")
        End Try

        If oConn.State <> ConnectionState.Closed Then
            oConn.Close()
        End If

        oConn.Dispose()
        oCmm.Dispose()

        oCmm = Nothing
        oConn = Nothing

    End Function


    ''' <summary>
    ''' Reads the first column of the last row of the last result set. This lets a batch of several
    ''' statements return its final value.
    ''' </summary>
    Public Function ObtieneUltimoDato(ByVal SqlQuery As String) As String

        Dim numerotablas As Integer
        Dim numerorows As Integer
        Dim myTable As DataTable
        Dim myObjDS As DataSet = ObtienConsulta(SqlQuery)

        If Mensaje = "" Then

            ' Takes the number of tables returned by the batch. For a batch whose second SELECT
            ' yields 3 rows, numerotablas is 2 and the method reads Tables(1).Rows(2)(0).
            numerotablas = CInt(myObjDS.Tables.Count.ToString)
            myTable = myObjDS.Tables(numerotablas - 1)
            numerorows = myTable.Rows.Count

            If myTable.Rows.Count > 0 Then
                ' numerorows - 1 is the index of the last row; the Rows.Count check above keeps
                ' this index from being -1.
                ObtieneUltimoDato = myObjDS.Tables(numerotablas - 1).Rows(numerorows - 1)(0).ToString()
            Else
                ObtieneUltimoDato = ""
            End If

            If Not myTable Is Nothing Then
                myTable.Dispose()
                myTable = Nothing
            End If
        Else
            ' On a failed fill the method returns the error text in place of a value, just as
            ' ObtienePrimerDato does.
            ObtieneUltimoDato = Mensaje
        End If

        ' When the fill failed, myObjDS is Nothing and this disposal step is skipped.
        If Not myObjDS Is Nothing Then
            myObjDS.Dispose()
            myObjDS = Nothing
        End If

    End Function

End Class
