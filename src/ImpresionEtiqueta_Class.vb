''' <summary>
''' Holds one label-print request and saves it as a row in the ImpresionEtiquetas table. Each
''' property maps to one column. agrega builds an INSERT statement by joining text, adds the current
''' time as Fecha, and runs it through a database helper. The Comando and Conexion setters also set
''' flags. Because of this, setting Comando before calling agrega makes the insert run with the
''' caller's command. After every agrega call, Err and ErrorStr hold the helper's result.
''' </summary>
Public Class ImpresionEtiqueta_Class

    ''' <summary>
    ''' When this has been assigned, agrega passes it to EjecutaDB instead of running the statement
    ''' on its own.
    ''' </summary>
    Private _Comando As Object

    ''' <summary>
    ''' Only the Comando setter changes this, and nothing resets it. Once Comando is assigned, every
    ''' later agrega on this instance uses it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _Conexion As Object
    ''' <summary>
    ''' Set to True by the Conexion setter.
    ''' </summary>
    Private _ConConexion As Boolean = False
    ''' <summary>
    ''' Overwritten from the database helper after each agrega, and exposed read-only through Err
    ''' and ErrorStr.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String

    Private _ID As Integer
    Private _IDTipoEtiqueta As Integer
    Private _Valor As String
    Private _Impresora As String
    Private _IDEstadoImpresion As Integer

    Private _IDUusuario As String
    Private _Referencia As String
    Private _IDDetalleIngreso As Integer
    Private _IDBodega As Integer
    Private _IDCompania As Integer
    Private _IDTipoIngreso As Integer
    Private _IDTipoTransaccion As Integer
    Private _IDNivelImpresionEtiqueta As Integer
    Private _Cantidad As Integer

#Region "Propiedades"
    Public Property Cantidad() As Integer
        Get
            Return _Cantidad
        End Get
        Set(ByVal value As Integer)
            _Cantidad = value
        End Set
    End Property
    Public Property IDNivelImpresionEtiqueta() As Integer
        Get
            Return _IDNivelImpresionEtiqueta
        End Get
        Set(ByVal value As Integer)
            _IDNivelImpresionEtiqueta = value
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
    Public Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal value As Integer)
            _IDTipoIngreso = value
        End Set
    End Property

    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Integer)
            _IDCompania = value
        End Set
    End Property

    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Integer)
            _IDBodega = value
        End Set
    End Property

    Public Property IDDetalleIngreso() As Integer
        Get
            Return _IDDetalleIngreso
        End Get
        Set(ByVal value As Integer)
            _IDDetalleIngreso = value
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal value As String)
            _Referencia = value
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            Return _IDUusuario
        End Get
        Set(ByVal value As String)
            _IDUusuario = value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property

    Public Property IDTipoEtiqueta() As Integer
        Get
            Return _IDTipoEtiqueta
        End Get
        Set(ByVal value As Integer)
            _IDTipoEtiqueta = value
        End Set
    End Property

    Public Property Valor() As String
        Get
            Return _Valor
        End Get
        Set(ByVal value As String)
            _Valor = value
        End Set
    End Property

    Public Property Impresora() As String
        Get
            Return _Impresora
        End Get
        Set(ByVal value As String)
            _Impresora = value
        End Set
    End Property

    Public Property IDEstadoImpresion() As Integer
        Get
            Return _IDEstadoImpresion
        End Get
        Set(ByVal value As Integer)
            _IDEstadoImpresion = value
        End Set
    End Property

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Any assignment, even Nothing, switches agrega to the two-argument EjecutaDB call.
            _EsTransaccion = True
        End Set
    End Property

    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(ByVal value As Object)
            _Conexion = value
            _ConConexion = True
        End Set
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
#End Region

    Public Function agrega() As Boolean
        agrega = False
        ' Late-bound helper, so EjecutaDB, Err and ErrorStr are resolved at run time rather than
        ' checked at compile time.
        Dim sqlcmd As Object = TipoDB("strConnSQL")
        Dim sql As String = "INSERT INTO ImpresionEtiquetas"
        sql += " (IDTipoEtiqueta,Valor,Impresora,Fecha,IDEstadoImpresion,IDUsuario,Referencia,IDDetalleIngreso,"
        sql += "IDBodega,IDCompania,IDTipoIngreso,IDTipoTransaccion,IDNivelImpresionEtiqueta,Cantidad)"
        sql += " VALUES"
        ' Numeric values are also wrapped in quotes. Text values have each single quote doubled,
        ' so A'B is written as 'A''B'. The FormateaFechaHora result gets no quotes added here, so
        ' its text goes into the statement exactly as returned.
        sql += " ('" & IDTipoEtiqueta & "','" & Replace(Valor, "'", "''") & "','" & Replace(Impresora, "'", "''") & "'," & FormateaFechaHora(Now) & ",'" & IDEstadoImpresion & "',"
        sql += "'" & Replace(IDUsuario, "'", "''") & "','" & Replace(Referencia, "'", "''") & "','" & IDDetalleIngreso & "',"
        sql += "'" & IDBodega & "','" & IDCompania & "','" & IDTipoIngreso & "','" & IDTipoTransaccion & "','" & IDNivelImpresionEtiqueta & "','" & Cantidad & "')"

        ' The branch depends only on _EsTransaccion, which the Comando setter sets.
        If _EsTransaccion Then
            sqlcmd.EjecutaDB(sql, Comando)
        Else
            sqlcmd.EjecutaDB(sql)
        End If

        ' Copied whether or not the statement failed, so a successful call clears an error left by
        ' an earlier one.
        _Err = sqlcmd.Err
        _ErrorStr = sqlcmd.ErrorStr

        ' On failure the function returns False, and the caller reads ErrorStr for the helper's
        ' message.
        If Err Then
            agrega = False
            Exit Function
        End If

        agrega = True
    End Function

End Class
