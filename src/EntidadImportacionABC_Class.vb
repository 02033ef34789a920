' Reads and writes five import catalog tables through one entity. The constructor picks the table,
' its key column and the column that holds IDWUC, plus a class column for TipoProductoImportacion
' alone, and every statement is then assembled from those names. Callers set the properties and
' then call Agrega, Modifica, Elimina, SeleccionaLlave, SeleccionaProceso or CuentaPorCondicion.
' Each of these opens a connection through TipoDB("strConnInterfaz"), runs hand-built SQL and
' copies the connection's Err and ErrorStr into the inherited _Err and _ErrorStr.
' SeleccionaProceso reads the row for ID back into the properties.
Imports System.Data


Public Class EntidadImportacionABC_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Key column that is matched against ID in every WHERE clause and inserted first.
    ''' </summary>
    Private _NombreCampo As String
    ''' <summary>
    ''' Column that stores IDWUC in inserts, updates and selects.
    ''' </summary>
    Private _NombreCampo1 As String
    ''' <summary>
    ''' Class column that is written from IDClase when bClase is True. Only the
    ''' TipoProductoImportacion case of the constructor assigns it.
    ''' </summary>
    Private _NombreCampo2 As String
    Private _NombreTabla As String

    Private _ID As String
    Private _IDClase As Integer
    Private _Nombre As String
    Private _IDWUC As Integer
    Private _IDEstadoInterfaz As Integer
    Private _FechaHora As Date

    ''' <summary>
    ''' The key is stored as text and quoted in SQL, so any quote inside it is doubled: O'Brien is
    ''' sent as 'O''Brien'.
    ''' </summary>
    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property
    Public Property IDClase() As Integer
        Get
            Return _IDClase
        End Get
        Set(ByVal value As Integer)
            _IDClase = value
        End Set
    End Property
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property
    Public Property IDWUC() As Integer
        Get
            Return _IDWUC
        End Get
        Set(ByVal value As Integer)
            _IDWUC = value
        End Set
    End Property
    Public Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal value As Integer)
            _IDEstadoInterfaz = value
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

    ''' <summary>
    ''' Constructor argument that chooses which import table the instance works on.
    ''' </summary>
    Public Enum Entidad
        TipoProductoImportacion
        DivisionProductoImportacion
        FamiliaProductoImportacion
        GrupoProductoImportacion
        LineaVentaImportacion
    End Enum
    Public Enum OpcionCuenta
        CuentaPorLlave
    End Enum

    ''' <summary>
    ''' Builds one INSERT whose column list and value list line up position by position. With bClase
    ''' True, the class column and IDClase go right after the key. For TipoProductoImportacion with
    ''' ID A1, IDClase 3, Nombre X, IDWUC 7 and IDEstadoInterfaz 1, the values read
    ''' ('A1',3,'X',7,1,date).
    ''' </summary>
    Private Sub _Agrega(ByVal bClase As Boolean)
        Dim SQLStr As String
        Dim Objeto As Object

        Objeto = TipoDB("strConnInterfaz")

        If Not bClase Then
            SQLStr = "INSERT INTO " & _NombreTabla & " (" & _NombreCampo & ",Nombre," & _NombreCampo1 & ",IDEstadoInterfaz,DateTime)"
            SQLStr = SQLStr & " VALUES ('"
            SQLStr = SQLStr & Replace(ID, "'", "''") & "',"
        Else
            SQLStr = "INSERT INTO " & _NombreTabla & " (" & _NombreCampo & "," & _NombreCampo2 & ",Nombre," & _NombreCampo1 & ",IDEstadoInterfaz,DateTime)"
            SQLStr = SQLStr & " VALUES ('"
            SQLStr = SQLStr & Replace(ID, "'", "''") & "',"
            SQLStr = SQLStr & IDClase.ToString & ","
        End If
        SQLStr = SQLStr & "'" & Replace(Nombre, "'", "''") & "',"
        SQLStr = SQLStr & IDWUC.ToString & ","
        SQLStr = SQLStr & IDEstadoInterfaz.ToString & ","
        ' FormateaFechaHora supplies the whole date literal, so no quotes are added around it
        ' here.
        SQLStr = SQLStr & FormateaFechaHora(FechaHora) & ")"

        Objeto.EjecutaDB(SQLStr)
        _Err = Objeto.Err
        _ErrorStr = Objeto.ErrorStr

    End Sub
    ''' <summary>
    ''' Deletes every row whose key column equals ID. No other condition narrows the match.
    ''' </summary>
    Private Sub _Elimina()
        Dim SQLStr As String
        Dim Objeto As Object

        Objeto = TipoDB("strConnInterfaz")

        SQLStr = "DELETE FROM " & _NombreTabla
        SQLStr = SQLStr & " WHERE " & _NombreCampo & " = '" & Replace(ID, "'", "''") & "'"

        Objeto.EjecutaDB(SQLStr)
        _Err = Objeto.Err
        _ErrorStr = Objeto.ErrorStr

    End Sub
    ''' <summary>
    ''' Updates every stored field except the key, which stays in the WHERE clause. bClase adds the
    ''' class column in the same way as in _Agrega.
    ''' </summary>
    Private Sub _Modifica(ByVal bClase As Boolean)
        Dim SQLStr As String
        Dim Objeto As Object

        Objeto = TipoDB("strConnInterfaz")

        SQLStr = "UPDATE " & _NombreTabla & " SET "
        If Not bClase Then
            SQLStr = SQLStr & " Nombre = '" & Replace(Nombre, "'", "''") & "',"
        Else
            SQLStr = SQLStr & " Nombre = '" & Replace(Nombre, "'", "''") & "',"
            SQLStr = SQLStr & _NombreCampo2 & " = " & IDClase.ToString & ","
        End If
        SQLStr = SQLStr & _NombreCampo1 & " = " & IDWUC.ToString & ","
        SQLStr = SQLStr & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString & ","
        SQLStr = SQLStr & " DateTime = " & FormateaFechaHora(FechaHora)
        SQLStr = SQLStr & " WHERE " & _NombreCampo & " = '" & Replace(ID, "'", "''") & "'"

        Objeto.EjecutaDB(SQLStr)
        _Err = Objeto.Err
        _ErrorStr = Objeto.ErrorStr

    End Sub
    ''' <summary>
    ''' Returns the row for ID as a DataSet whose table is named after _NombreTabla. Callers should
    ''' check _Err before reading Tables.
    ''' </summary>
    Private Function _SeleccionaLlave(ByVal bClase As Boolean) As System.Data.DataSet
        Dim SQLStr As String
        Dim Objeto As Object

        Objeto = TipoDB("strConnInterfaz")

        SQLStr = "SELECT " & _NombreCampo & ","
        If Not bClase Then
            SQLStr = SQLStr & _NombreCampo1 & ", Nombre,"
        Else
            SQLStr = SQLStr & _NombreCampo1 & ", Nombre," & _NombreCampo2 & ","
        End If
        SQLStr = SQLStr & " IDEstadoInterfaz, DateTime "
        SQLStr = SQLStr & " FROM " & _NombreTabla
        SQLStr = SQLStr & " WHERE " & _NombreCampo & " = '" & Replace(ID, "'", "''") & "'"

        _SeleccionaLlave = Objeto.SeleccionaDB(SQLStr, _NombreTabla)
        _Err = Objeto.Err
        _ErrorStr = Objeto.ErrorStr

    End Function
    ''' <summary>
    ''' Loads the row for ID into the properties. An empty result is turned into an error whose
    ''' message names the table, the key column and the ID, so _Err is True both when the query
    ''' fails and when the key is missing.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal bClase As Boolean)
        Dim DataSet As System.Data.DataSet
        Dim DataTable As System.Data.DataTable

        DataSet = Me._SeleccionaLlave(bClase)

        If Not _Err Then
            DataTable = DataSet.Tables(0)
            If DataTable.Rows.Count > 0 Then
                With DataTable
                    Nombre = .Rows(0)("Nombre")
                    ' The column names chosen for each table match _NombreCampo1. A null there
                    ' gives Nothing, which the Integer property stores as 0. IDClase is read only
                    ' in the TipoProductoImportacion case.
                    Select Case _NombreTabla
                        Case "TipoProductoImportacion"
                            IDWUC = IIf(.Rows(0).IsNull("IDTipoProductoLORSANIX"), Nothing, .Rows(0)("IDTipoProductoLORSANIX"))
                            IDClase = .Rows(0)("IDClaseTipoProducto")

                        Case "DivisionProductoImportacion"
                            IDWUC = IIf(.Rows(0).IsNull("IDDivisionProductoLORSANIX"), Nothing, .Rows(0)("IDDivisionProductoLORSANIX"))

                        Case "FamiliaProductoImportacion"
                            IDWUC = IIf(.Rows(0).IsNull("IDFamiliaProductoLORSANIX"), Nothing, .Rows(0)("IDFamiliaProductoLORSANIX"))

                        Case "GrupoProductoImportacion"
                            IDWUC = IIf(.Rows(0).IsNull("IDGrupoProductoLORSANIX"), Nothing, .Rows(0)("IDGrupoProductoLORSANIX"))

                        Case "LineaVentaImportacion"
                            IDWUC = IIf(.Rows(0).IsNull("IDLineaVentaLORSANIX"), Nothing, .Rows(0)("IDLineaVentaLORSANIX"))
                    End Select
                    IDEstadoInterfaz = .Rows(0)("IDEstadoInterfaz")
                    FechaHora = .Rows(0)("DateTime")
                End With
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad " & _NombreTabla & " para el " & _NombreCampo & " " & ID
            End If
        End If

        ' Both objects are released even after an error. DataTable is assigned only on success, so
        ' it stays Nothing when the query failed.
        If DataSet IsNot Nothing Then
            DataSet.Dispose()
            DataSet = Nothing
        End If
        If DataTable IsNot Nothing Then
            DataTable.Dispose()
            DataTable = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Returns the highest key in the table, converted with Val, which reads only the leading
    ''' numeric part of the text: "120" gives 120 and "12AB" gives 12.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim SQLStr As String
        Dim Objeto As Object

        Objeto = TipoDB("strConnInterfaz")

        SQLStr = "SELECT Max(" & _NombreCampo & ") FROM " & _NombreTabla
        _Maximo = Val(CStr(Objeto.CampoDB(SQLStr)))
        _Err = Objeto.Err
        _ErrorStr = Objeto.ErrorStr

    End Function
    ''' <summary>
    ''' Builds the counting query for the chosen option. CuentaPorLlave counts the rows whose key
    ''' equals ID, which gives 0 or more.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim SQLStr As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                SQLStr = "SELECT Count(*) AS nRegistros"

                SQLStr = SQLStr & " FROM " & Me._NombreTabla
                SQLStr = SQLStr & " WHERE " & Me._NombreCampo & " = '" & Replace(Me.ID, "'", "''") & "'"
        End Select

        Return SQLStr

    End Function
    ''' <summary>
    ''' Returns the count as a Double. It starts at 0, so a failed query or an empty result yields
    ''' 0.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim SQLStr As String
        Dim DataSet As System.Data.DataSet
        Dim DataTable As System.Data.DataTable
        Dim Conexion As Object

        _CuentaPorCondicion = 0
        Conexion = TipoDB("strConnInterfaz")

        ' SQLStr starts as Nothing, which concatenates as an empty string, so the statement is
        ' exactly the text built by _CreaCuentaCondicion.
        SQLStr = SQLStr & _CreaCuentaCondicion(OpcionCuenta)

        DataSet = Conexion.SeleccionaDB(SQLStr, Me._NombreTabla)
        ' _Err and _ErrorStr are copied from the connection after every count.
        _Err = Conexion.Err
        _ErrorStr = Conexion.ErrorStr
        If Not Conexion.err Then
            DataTable = DataSet.Tables(0)
            If DataTable.Rows.Count > 0 Then
                ' A null count becomes Nothing, which converts to 0 in the Double result.
                _CuentaPorCondicion = IIf(DataTable.Rows(0).IsNull("nRegistros"), Nothing, DataTable.Rows(0)("nRegistros"))
            End If
        Else
            _Err = Conexion.Err
            _ErrorStr = Conexion.ErrorStr
        End If

        If DataSet IsNot Nothing Then
            DataSet.Dispose()
            DataSet = Nothing
        End If
        If DataTable IsNot Nothing Then
            DataTable.Dispose()
            DataTable = Nothing
        End If

    End Function

    ''' <summary>
    ''' An Optional Boolean defaulting to Nothing means False, so a caller that omits bClase gets
    ''' the statement without the class column. Modifica, SeleccionaLlave and SeleccionaProceso use
    ''' the same default.
    ''' </summary>
    Public Sub Agrega(Optional ByVal bClase As Boolean = Nothing)
        Call _Agrega(bClase)
    End Sub
    Public Sub Elimina()
        Call _Elimina()
    End Sub
    Public Sub Modifica(Optional ByVal bClase As Boolean = Nothing)
        Call _Modifica(bClase)
    End Sub
    Public Function SeleccionaLlave(Optional ByVal bClase As Boolean = Nothing) As System.Data.DataSet
        SeleccionaLlave = _SeleccionaLlave(bClase)
    End Function
    Public Sub SeleccionaProceso(Optional ByVal bClase As Boolean = Nothing)
        Call _SeleccionaProceso(bClase)
    End Sub
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function

    ''' <summary>
    ''' Sets the table and column names that every statement concatenates, so it must run before any
    ''' other call. An Entidad value outside the five cases leaves all the names Nothing.
    ''' </summary>
    Public Sub New(ByVal iEntidad As Entidad)
        MyBase.New()

        Select Case iEntidad
            Case Entidad.TipoProductoImportacion
                _NombreCampo = "IDTipoProducto"
                _NombreCampo1 = "IDTipoProductoLORSANIX"
                _NombreCampo2 = "IDClaseTipoProducto"
                _NombreTabla = "TipoProductoImportacion"
            Case Entidad.DivisionProductoImportacion
                _NombreCampo = "IDDivisionProducto"
                _NombreCampo1 = "IDDivisionProductoLORSANIX"
                _NombreTabla = "DivisionProductoImportacion"
            Case Entidad.FamiliaProductoImportacion
                _NombreCampo = "IDFamiliaProducto"
                _NombreCampo1 = "IDFamiliaProductoLORSANIX"
                _NombreTabla = "FamiliaProductoImportacion"
            Case Entidad.GrupoProductoImportacion
                _NombreCampo = "IDGrupoProducto"
                _NombreCampo1 = "IDGrupoProductoLORSANIX"
                _NombreTabla = "GrupoProductoImportacion"
            Case Entidad.LineaVentaImportacion
                _NombreCampo = "IDLineaVenta"
                _NombreCampo1 = "IDLineaVentaLORSANIX"
                _NombreTabla = "LineaVentaImportacion"
        End Select

    End Sub

End Class
