' Reads and writes rows of the EtiquetaMaestra table, keyed by the label text, using SQL built by
' string concatenation and run through the object that TipoDB("strConnSQL") returns. Each
' operation follows the same path: build the SQL, run it on the assigned Comando if one was set
' (otherwise without it), then copy that object's Err and ErrorStr into _Err and _ErrorStr for the
' caller to check. SeleccionaProceso loads the keyed row, plus the joined type and warehouse
' names, into the entity's fields. The public methods only forward to their private counterparts.
Option Explicit On 
Imports System.Data
Imports System.Data.SqlClient
Public Class EtiquetaMaestra_Class
    Inherits EntidadGenerica_Class

    Private _Comando As Object
    ''' <summary>
    ''' Becomes True when Comando is assigned, and nothing in this class sets it back to False.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _Conexion As Object
    ''' <summary>
    ''' Becomes True when Conexion is assigned, and only _SeleccionaLlave reads it.
    ''' </summary>
    Private _ConConexion As Boolean = False
    Private _EtiquetaMaestra As String
    Private _IDTipoEtiquetaMaestra As Integer
    Private _IDBodega As Long
    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Long
    Private _NombreTipoEtiquetaMaestra As String
    Private _NombreBodega As String

    ''' <summary>
    ''' Setting a command switches every later insert, delete and select to run through that
    ''' command.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Comando = _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' Only the select path uses this connection, and only when no command was assigned.
    ''' </summary>
    Public Property Conexion() As Object
        Get
            Conexion = _Conexion
        End Get
        Set(ByVal Value As Object)
            _Conexion = Value
            _ConConexion = True
        End Set
    End Property

    Public Property EtiquetaMaestra() As String
        Get
            EtiquetaMaestra = _EtiquetaMaestra
        End Get
        Set(ByVal Value As String)
            _EtiquetaMaestra = Value
        End Set
    End Property

    Public Property IDTipoEtiquetaMaestra() As Integer
        Get
            IDTipoEtiquetaMaestra = _IDTipoEtiquetaMaestra
        End Get
        Set(ByVal Value As Integer)
            _IDTipoEtiquetaMaestra = Value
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

    Public Property IDEmbarque() As String
        Get
            IDEmbarque = _IDEmbarque
        End Get
        Set(ByVal Value As String)
            _IDEmbarque = Value
        End Set
    End Property

    Public Property IDDetalleEmbarque() As Long
        Get
            IDDetalleEmbarque = _IDDetalleEmbarque
        End Get
        Set(ByVal Value As Long)
            _IDDetalleEmbarque = Value
        End Set
    End Property

    Public ReadOnly Property NombreTipoEtiquetaMaestra() As String
        Get
            NombreTipoEtiquetaMaestra = _NombreTipoEtiquetaMaestra
        End Get
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            NombreBodega = _NombreBodega
        End Get
    End Property

    Private Sub _Agrega()
        Dim Cnn As Object
        Dim Sql As String

        'Crea el objeto conexion
        Cnn = TipoDB("strConnSQL")

        'Crea la cadena para insertar el registro
        Sql = "INSERT INTO EtiquetaMaestra (EtiquetaMaestra, IDTipoEtiquetaMaestra, IDBodega)"
        ' Single quotes in the label are doubled, so A'B is written as 'A''B'. The two IDs are
        ' numeric, so they are appended without quotes.
        Sql = Sql & " VALUES ('" & Replace(EtiquetaMaestra.ToString, "'", "''") & "'," & IDTipoEtiquetaMaestra.ToString & "," & IDBodega.ToString & ")"

        'Ejecuta la transccion
        If _EsTransaccion = True Then
            Cnn.EjecutaDB(Sql, Comando)
        Else
            Cnn.EjecutaDB(Sql)
        End If

        ' Errors are not raised here, so callers must read _Err and _ErrorStr after each call.
        _Err = Cnn.Err
        _ErrorStr = Cnn.ErrorStr

    End Sub

    Private Sub _Elimina()
        Dim Cnn As Object
        Dim Sql As String

        'Crea el objeto conexion
        Cnn = TipoDB("strConnSQL")

        'Crea la cadena para borrar el registro
        Sql = "DELETE FROM EtiquetaMaestra"
        ' Deletes by label text alone, so every row with that label is removed.
        Sql = Sql & " WHERE EtiquetaMaestra = '" & Replace(EtiquetaMaestra.ToString, "'", "''") & "'"

        'Ejecuta la transccion
        If _EsTransaccion = True Then
            Cnn.EjecutaDB(Sql, Comando)
        Else
            Cnn.EjecutaDB(Sql)
        End If

        _Err = Cnn.Err
        _ErrorStr = Cnn.ErrorStr

    End Sub

    ''' <summary>
    ''' Chooses which table supplies the labels to delete for a given shipment detail.
    ''' </summary>
    Public Enum TipoElimina
        EnEmbarqueLiberacion
        EnEmbarqueCierre
    End Enum

    ''' <summary>
    ''' Builds a bulk delete that removes every master label referenced by rows matching IDEmbarque
    ''' and IDDetalleEmbarque. EnEmbarqueLiberacion takes those labels from DetalleTareaSurtido, and
    ''' EnEmbarqueCierre takes them from RegistroSurtido.
    ''' </summary>
    Private Function CreaCadenaElimina(ByVal OpcionElimina As TipoElimina) As String
        Dim Sql As String

        Select Case OpcionElimina
            Case TipoElimina.EnEmbarqueLiberacion
                Sql = "DELETE FROM EtiquetaMaestra"
                Sql = Sql & " WHERE EtiquetaMaestra IN (SELECT EtiquetaMaestra FROM DetalleTareaSurtido"
                ' IDEmbarque is text, so it is quoted and its single quotes are doubled.
                ' IDDetalleEmbarque is numeric and is appended without quotes.
                Sql = Sql & " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
                Sql = Sql & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString & ")"
            Case TipoElimina.EnEmbarqueCierre
                Sql = "DELETE FROM EtiquetaMaestra"
                Sql = Sql & " WHERE EtiquetaMaestra IN (SELECT EtiquetaMaestra FROM RegistroSurtido"
                Sql = Sql & " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
                Sql = Sql & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString & ")"
        End Select

        Return Sql
    End Function

    Private Sub _Elimina(ByVal OpcionElimina As TipoElimina)
        Dim Cnn As Object
        Dim Sql As String

        'Crea el objeto conexion
        Cnn = TipoDB("strConnSQL")

        'Crea la cadena para borrar el registro
        Sql = CreaCadenaElimina(OpcionElimina)

        'Ejecuta la transccion
        If _EsTransaccion = True Then
            Cnn.EjecutaDB(Sql, Comando)
        Else
            Cnn.EjecutaDB(Sql)
        End If

        _Err = Cnn.Err
        _ErrorStr = Cnn.ErrorStr

    End Sub

    ''' <summary>
    ''' Returns the row joined with TipoEtiquetaMaestra and Bodega. Because these are inner joins, a
    ''' label whose type or warehouse row is missing returns no rows.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim Cnn As Object
        Dim Sql As String
        Dim Ds As DataSet

        'Crea el objeto conexion
        Cnn = TipoDB("strConnSQL")

        'Crea la cadena para seleccionar el registro
        Sql = "SELECT  EM.EtiquetaMaestra, EM.IDTipoEtiquetaMaestra, TEM.Nombre AS NombreTipoEtiquetaMaestra, EM.IDBodega, B.Nombre AS NombreBodega"
        Sql = Sql & " FROM EtiquetaMaestra AS EM INNER JOIN"
        Sql = Sql & " TipoEtiquetaMaestra AS TEM ON EM.IDTipoEtiquetaMaestra = TEM.IDTipoEtiquetaMaestra INNER JOIN"
        Sql = Sql & " Bodega AS B ON EM.IDBodega = B.IDBodega"
        Sql = Sql & " WHERE EM.EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'"

        ' The command takes precedence over the connection, and the connection takes precedence
        ' over the call that passes neither.
        If _EsTransaccion = True Then
            Ds = CType(Cnn.SeleccionaDB(Sql, "EtiquetaMaestra", Comando), DataSet)
        Else
            If _ConConexion = True Then
                Ds = CType(Cnn.SeleccionaDB(Sql, "EtiquetaMaestra", Conexion), DataSet)
            Else
                Ds = CType(Cnn.SeleccionaDB(Sql, "EtiquetaMaestra"), DataSet)
            End If
        End If

        _Err = Cnn.Err
        _ErrorStr = Cnn.ErrorStr

        Return Ds
    End Function

    Private Sub _SeleccionaProceso()
        Dim rs As DataSet = _SeleccionaLlave()
        Dim dt As DataTable
        ' The result table is read only when the select reported no error.
        If _Err = False Then
            dt = rs.Tables(0)
            ' An empty result counts as a failure: _Err is set and the message names the label
            ' that was looked up.
            If dt.Rows.Count > 0 Then
                'Asigna los valores de la base de datos a la entidad
                EtiquetaMaestra = CStr(dt.Rows(0).Item("EtiquetaMaestra"))
                IDTipoEtiquetaMaestra = CInt(dt.Rows(0).Item("IDTipoEtiquetaMaestra"))
                ' The two name fields are set only here, because their properties are read-only.
                _NombreTipoEtiquetaMaestra = CStr(dt.Rows(0).Item("NombreTipoEtiquetaMaestra"))
                IDBodega = CLng(dt.Rows(0).Item("IDBodega"))
                _NombreBodega = CStr(dt.Rows(0).Item("NombreBodega"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad EtiquetaMaestra para la EtiquetaMaestra " & EtiquetaMaestra.ToString
            End If
        End If

        'libera recursos
        If Not (rs Is Nothing) Then
            rs.Dispose()
            rs = Nothing
        End If
        If Not (dt Is Nothing) Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    Public Sub Agrega()
        Call _Agrega()
    End Sub

    Public Sub Elimina()
        Call _Elimina()
    End Sub

    Public Sub Elimina(ByVal OpcionElimina As TipoElimina)
        Call _Elimina(OpcionElimina)
    End Sub

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Sub SeleccionaProceso()
        Call _SeleccionaProceso()
    End Sub

End Class
