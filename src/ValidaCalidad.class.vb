' Reads and writes rows of the ControlCalidad table and looks up the related DocumentoIngreso,
' Armado and ConfiguracionIngreso rows. Callers first fill the public properties, then call a
' public method; each one only forwards to a private counterpart that builds an SQL string from
' those properties. Every statement runs through a late-bound object returned by TipoDB, and its
' Err and ErrorStr are then copied into the inherited error fields. Setting Comando or Conexion
' routes all later calls through that command or connection for the rest of the object's life.
Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' _Err and _ErrorStr, overwritten after every database call, belong to the inherited
''' ErrorGenerica_Class, so each call replaces the previous call's error state.
''' </summary>
Public Class ValidaCalidad_Class
    Inherits LORSANIX.ErrorGenerica_Class

    ''' <summary>
    ''' Only used as the key of the UPDATE. It defaults to 0, so it has to be set before
    ''' actualizaControlCalidad, or the statement targets id '0'.
    ''' </summary>
    Private _id As Integer
    Private _IDDocumentoIngreso As String
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDProducto As String
    Private _IDUsuario As String
    Private _IDArmado As Integer
    Private _IDTipoIngreso As Integer
    ''' <summary>
    ''' Written only by the INSERT. The UPDATE leaves the stored percentage as it was.
    ''' </summary>
    Private _Porcentaje As Long
    Private _AnoMes As Integer
    Private _CantidadRecibida As Long
    Private _Inspeccion As Double
    Private _IDOrigen As String
    Private _Comando As Object
    ''' <summary>
    ''' Turned on only by the Comando setter and never cleared. When both flags are on, the SELECT
    ''' methods use Comando rather than Conexion.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _Conexion As Object
    ''' <summary>
    ''' Only the SELECT methods check this flag. The INSERT and UPDATE go through Comando or run
    ''' without either object.
    ''' </summary>
    Private _ConConexion As Boolean = False

    Public Property id() As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    Public Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal value As Integer)
            _IDTipoIngreso = value
        End Set
    End Property

    Public Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal value As String)
            _IDDocumentoIngreso = value
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Long)
            _IDCompania = value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal value As String)
            _IDProducto = value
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

    Public Property IDArmado() As Integer
        Get
            Return _IDArmado
        End Get
        Set(ByVal value As Integer)
            _IDArmado = value
        End Set
    End Property

    Public Property Porcentaje() As Long
        Get
            Return _Porcentaje
        End Get
        Set(ByVal value As Long)
            _Porcentaje = value
        End Set
    End Property

    Public Property AnoMes() As Integer
        Get
            Return _AnoMes
        End Get
        Set(ByVal value As Integer)
            _AnoMes = value
        End Set
    End Property

    Public Property CantidadRecibida() As Long
        Get
            Return _CantidadRecibida
        End Get
        Set(ByVal value As Long)
            _CantidadRecibida = value
        End Set
    End Property

    Public Property Inspeccion() As Double
        Get
            Return _Inspeccion
        End Get
        Set(ByVal value As Double)
            _Inspeccion = value
        End Set
    End Property

    Public Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
        Set(ByVal value As String)
            _IDOrigen = value
        End Set
    End Property

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Any assignment, even Nothing, switches this instance into command mode for good.
            _EsTransaccion = True
        End Set
    End Property

    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(ByVal value As Object)
            _Conexion = value
            ' As with Comando, any assignment sets the flag permanently.
            _ConConexion = True
        End Set
    End Property

    Private Function _buscaControlCalidad() As DataSet
        Dim cn As Object

        ' cn is declared As Object and Option Strict is Off, so SeleccionaDB, EjecutaDB, Err and
        ' ErrorStr are resolved at run time; a misspelt member fails only when the line runs.
        cn = TipoDB("strConnSQL")
        CadenaOuter()

        Dim strSql As String

        strSql = "SELECT * FROM ControlCalidad "
        ' Numeric properties are concatenated inside quotes, e.g. IDCompania 3 becomes IDCompania
        ' = '3'. Their text holds no quote, so only the string properties need escaping.
        strSql = strSql & "WHERE IDCompania = '" & IDCompania & "'"
        strSql = strSql & "and IDBodega = '" & IDBodega & "' "
        ' Replace doubles single quotes, so a product code A'B is sent as 'A''B' and stays one
        ' literal.
        strSql = strSql & "and IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSql = strSql & "and IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        ' A row matches only when all five keys agree: company, warehouse, product, origin and
        ' AnoMes.
        strSql = strSql & "and AnoMes = '" & AnoMes & "'"

        ' The priority is the caller's command, then the caller's connection, then the object's
        ' own connection.
        If _EsTransaccion Then
            _buscaControlCalidad = cn.SeleccionaDB(strSql, "ControlCalidad", Comando)
        ElseIf _ConConexion Then
            _buscaControlCalidad = cn.SeleccionaDB(strSql, "ControlCalidad", Conexion)
        Else
            _buscaControlCalidad = cn.SeleccionaDB(strSql, "ControlCalidad")
        End If

        ' The returned DataSet is whatever SeleccionaDB produced. Callers must read _ErrorStr to
        ' tell a failed query from an empty result.
        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
        cn = Nothing
    End Function

    Private Function _buscaDocumentoIngreso() As DataSet
        Dim cn As Object

        cn = TipoDB("strConnSQL")
        CadenaOuter()

        Dim strSql As String

        ' A document is identified by its ID together with company and warehouse; the same ID
        ' under another warehouse is not returned.
        strSql = "SELECT * FROM DocumentoIngreso where IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        strSql = strSql & " AND IDCompania = '" & IDCompania & "' "
        strSql = strSql & " AND IDBodega = '" & IDBodega & "'"

        If _EsTransaccion Then
            _buscaDocumentoIngreso = cn.SeleccionaDB(strSql, "DocumentoIngreso", Comando)
        ElseIf _ConConexion Then
            _buscaDocumentoIngreso = cn.SeleccionaDB(strSql, "DocumentoIngreso", Conexion)
        Else
            _buscaDocumentoIngreso = cn.SeleccionaDB(strSql, "DocumentoIngreso")
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
        cn = Nothing
    End Function

    Private Function _agregaControlCalidad() As Boolean
        Dim cn As Object
        Dim strSql As String

        ' Starts as False so that any exit before the result check reports failure.
        _agregaControlCalidad = False


        cn = TipoDB("strConnSQL")

        strSql = "INSERT INTO ControlCalidad "
        strSql = strSql & "(IDCompania"
        strSql = strSql & ",IDBodega"
        strSql = strSql & ",IDProducto"
        strSql = strSql & ",IDOrigen"
        strSql = strSql & ",AnoMes"
        strSql = strSql & ",Porcentaje"
        strSql = strSql & ",CantidadRecibida"
        strSql = strSql & ",Inspeccion)"
        ' Values follow the column list position by position. Adding a column means editing both
        ' lists in the same order.
        strSql = strSql & "VALUES("
        strSql = strSql & "'" & IDCompania & "',"
        strSql = strSql & "'" & IDBodega & "',"
        strSql = strSql & "'" & Replace(IDProducto, "'", "''") & "',"
        strSql = strSql & "'" & Replace(IDOrigen, "'", "''") & "',"
        strSql = strSql & "'" & AnoMes & "',"
        strSql = strSql & "'" & Porcentaje & "',"
        strSql = strSql & "'" & CantidadRecibida & "',"
        ' Inspeccion is a Double, and & converts it with the current culture's number format, so
        ' the decimal separator in the SQL text depends on that setting.
        strSql = strSql & "'" & Inspeccion & "')"

        ' Unlike the SELECT methods, this path has no Conexion branch. A caller that only set
        ' Conexion gets a plain EjecutaDB(strSql).
        If _EsTransaccion Then
            cn.EjecutaDB(strSql, Comando)
        Else
            cn.EjecutaDB(strSql)
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr

        ' Visual Basic string equality treats Nothing and "" as equal, so either value counts as
        ' success.
        If _ErrorStr = vbNullString Then
            _agregaControlCalidad = True
        Else
            _agregaControlCalidad = False
        End If

    End Function

    Private Function _actualizaControlCalidad() As Boolean
        Dim cn As Object
        Dim strSql As String

        _actualizaControlCalidad = False


        cn = TipoDB("strConnSQL")

        ' Only CantidadRecibida and Inspeccion change. Company, warehouse, product, origin, AnoMes
        ' and Porcentaje keep their stored values.
        strSql = "UPDATE ControlCalidad set"
        strSql = strSql & " CantidadRecibida = '" & CantidadRecibida & "',"
        strSql = strSql & " Inspeccion = '" & Inspeccion & "'"
        strSql = strSql & " WHERE id = '" & id & "'"

        ' Same routing as the INSERT: only Comando is honoured here.
        If _EsTransaccion Then
            cn.EjecutaDB(strSql, Comando)
        Else
            cn.EjecutaDB(strSql)
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr

        If _ErrorStr = vbNullString Then
            _actualizaControlCalidad = True
        Else
            _actualizaControlCalidad = False
        End If


    End Function

    Private Function _buscaArmadoDatos() As DataSet
        Dim cn As Object

        cn = TipoDB("strConnSQL")
        CadenaOuter()

        Dim strSql As String

        ' Armado rows whose ControlCalidadPorcentaje is null are filtered out, so such an IDArmado
        ' yields an empty table rather than an error.
        strSql = "SELECT * FROM Armado where IDArmado = '" & IDArmado & "' and IDCompania = '" & IDCompania & "' and ControlCalidadPorcentaje is not null"

        If _EsTransaccion Then
            _buscaArmadoDatos = cn.SeleccionaDB(strSql, "Armado", Comando)
        ElseIf _ConConexion Then
            _buscaArmadoDatos = cn.SeleccionaDB(strSql, "Armado", Conexion)
        Else
            _buscaArmadoDatos = cn.SeleccionaDB(strSql, "Armado")
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
        cn = Nothing
    End Function

    Private Function _buscaConfiguracionIngreso() As DataSet
        Dim cn As Object

        cn = TipoDB("strConnSQL")
        CadenaOuter()

        Dim strSql As String

        ' The configuration is chosen by company, warehouse and IDTipoIngreso. IDDocumentoIngreso
        ' and IDProducto play no part in it.
        strSql = "SELECT * FROM ConfiguracionIngreso"
        strSql = strSql & " WHERE IDCompania = '" & IDCompania & "'"
        strSql = strSql & " AND IDBodega = '" & IDBodega & "'"
        strSql = strSql & " AND IDTipoIngreso = '" & IDTipoIngreso & "'"

        If _EsTransaccion Then
            _buscaConfiguracionIngreso = cn.SeleccionaDB(strSql, "ConfiguracionIngreso", Comando)
        ElseIf _ConConexion Then
            _buscaConfiguracionIngreso = cn.SeleccionaDB(strSql, "ConfiguracionIngreso", Conexion)
        Else
            _buscaConfiguracionIngreso = cn.SeleccionaDB(strSql, "ConfiguracionIngreso")
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
        cn = Nothing
    End Function

    ''' <summary>
    ''' The public methods add nothing to the private ones; properties and flags must already be set
    ''' when they are called.
    ''' </summary>
    Public Function buscaControlCalidad() As DataSet
        buscaControlCalidad = _buscaControlCalidad()
    End Function

    Public Function buscaDocumentoIngreso() As DataSet
        buscaDocumentoIngreso = _buscaDocumentoIngreso()
    End Function

    Public Function agregaControlCalidad() As Boolean
        agregaControlCalidad = _agregaControlCalidad()
    End Function

    Public Function actualizaControlCalidad() As Boolean
        actualizaControlCalidad = _actualizaControlCalidad()
    End Function

    Public Function buscaArmadoDatos() As DataSet
        buscaArmadoDatos = _buscaArmadoDatos()
    End Function

    Public Function buscaConfiguracionIngreso() As DataSet
        buscaConfiguracionIngreso = _buscaConfiguracionIngreso()
    End Function

End Class
