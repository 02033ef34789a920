' Stores and reads the link between a company's product and an image in the ImagenProducto table.
' Each public method calls a private one that builds a SQL statement from the current property
' values and runs it through the object returned by TipoDB("strConnSQL"). That object's Err and
' ErrorStr are then copied into _Err and _ErrorStr, so callers check those after every call.
' Agrega, Modifica, Elimina and SeleccionaLlave need IDCompania, IDProducto and IDImagen set
' first. Listing and searching read CampoOrdena, TipoOrdena, CampoBusca and ValorBusca instead.
Option Explicit On 

Public Class ImagenProducto_Class
    Inherits LORSANIX.ImagenGenerica_Class

#Region "Variables"
    ' Hereda de ImagenGenerica_Class, las variables del IDImagen, IDServidor, IDDirectorioArchivo, FechaHora 
    Private _IDCompania As Integer
    ''' <summary>
    ''' The product key is a string, so wherever it enters SQL it is wrapped in quotes and any
    ''' single quote in it is doubled.
    ''' </summary>
    Private _IDProducto As String

#End Region

#Region "Enumeradores"
    ''' <summary>
    ''' ComboSeleccion maps an integer back to a member by position, so the order matters:
    ''' IDCompania is 0, IDProducto is 1, IDImagen is 2.
    ''' </summary>
    Private Enum TipoBusqueda
        IDCompania
        IDProducto
        IDImagen
    End Enum
#End Region

#Region "Propiedades"
    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Integer)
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

#End Region

    ''' <summary>
    ''' Inserts one row from all seven current properties. Numbers are joined with ToString, and
    ''' strings are quoted with embedded quotes doubled, so Observacion "it's" becomes 'it''s'.
    ''' FechaHora goes in exactly as FormateaFechaHora renders it, with no quotes added here.
    ''' </summary>
    Private Sub _Agrega()
        Dim o_tdb
        Dim strSQL As String

        o_tdb = TipoDB("strConnSQL")

        strSQL = "INSERT INTO ImagenProducto(IDCompania, IDProducto, IDImagen, IDServidor,"
        strSQL = strSQL & " IDDirectorioArchivo, FechaHora, Observacion)"
        strSQL = strSQL & " VALUES (" & IDCompania.ToString & ",'" & Replace(IDProducto, "'", "''") & "',"
        strSQL = strSQL & IDImagen.ToString & "," & IDServidor.ToString & ","
        strSQL = strSQL & IDDirectorioArchivo.ToString & ","
        strSQL = strSQL & FormateaFechaHora(FechaHora) & ",'" & Replace(Observacion, "'", "''") & "')"

        o_tdb.EjecutaDB(strSQL)

        ' Copying the state after each statement overwrites whatever error an earlier call left
        ' behind.
        _Err = o_tdb.Err
        _ErrorStr = o_tdb.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes the row matching the three-part key IDCompania + IDProducto + IDImagen. The other
    ''' properties play no part.
    ''' </summary>
    Private Sub _Elimina()
        Dim o_tdb
        Dim strSQL As String

        o_tdb = TipoDB("strConnSQL")

        strSQL = "DELETE FROM ImagenProducto"
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSQL = strSQL & " AND IDImagen = " & IDImagen.ToString

        o_tdb.EjecutaDB(strSQL)

        _Err = o_tdb.Err
        _ErrorStr = o_tdb.ErrorStr
    End Sub

    ''' <summary>
    ''' Only the non-key columns are updated. The three key columns form the WHERE clause, so
    ''' changing a key property before this call targets a different row, or none.
    ''' </summary>
    Private Sub _Modifica()
        Dim o_tdb
        Dim strSQL As String

        o_tdb = TipoDB("strConnSQL")

        strSQL = "UPDATE ImagenProducto"
        strSQL = strSQL & " SET IDServidor       = " & IDServidor.ToString & ","
        strSQL = strSQL & " IDDirectorioArchivo  = " & IDDirectorioArchivo.ToString & ","
        strSQL = strSQL & " FechaHora            = " & FormateaFechaHora(FechaHora) & ","
        strSQL = strSQL & " Observacion          = '" & Replace(Observacion, "'", "''") & "'"
        strSQL = strSQL & " WHERE IDCompania     = " & IDCompania.ToString
        strSQL = strSQL & " AND IDProducto       = '" & Replace(IDProducto, "'", "''") & "'"
        strSQL = strSQL & " AND IDImagen = " & IDImagen.ToString

        o_tdb.EjecutaDB(strSQL)

        _Err = o_tdb.Err
        _ErrorStr = o_tdb.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns all rows with no filter, in a table named "ImagenProducto". CampoOrdena and
    ''' TipoOrdena are appended as they stand, so they must hold a column name and ASC, DESC or
    ''' nothing.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim o_tdb
        Dim strSQL As String
        Dim rs As DataSet

        o_tdb = TipoDB("strConnSQL")

        strSQL = "SELECT IDCompania, IDProducto, IDImagen, IDServidor, IDDirectorioArchivo,"
        strSQL = strSQL & " FechaHora, Observacion"
        strSQL = strSQL & " FROM ImagenProducto"

        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        rs = o_tdb.SeleccionaDB(strSQL, "ImagenProducto")

        _Err = o_tdb.Err
        _ErrorStr = o_tdb.ErrorStr

        Return rs
    End Function 'Selecciona

    ''' <summary>
    ''' Fetches the rows whose three key columns all equal the current properties.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim o_tdb
        Dim strSQL As String
        Dim rs As DataSet

        o_tdb = TipoDB("strConnSQL")

        strSQL = "SELECT IDCompania, IDProducto, IDImagen, IDServidor, IDDirectorioArchivo,"
        strSQL = strSQL & " FechaHora, Observacion"
        strSQL = strSQL & " FROM ImagenProducto"
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSQL = strSQL & " AND IDImagen = " & IDImagen.ToString

        rs = o_tdb.SeleccionaDB(strSQL, "ImagenProducto")

        _Err = o_tdb.Err
        _ErrorStr = o_tdb.ErrorStr

        Return rs
    End Function 'SeleccionaLlave

    ''' <summary>
    ''' With CampoBusca "IDProducto", a ValorBusca of "AB" gives LIKE 'AB%', which is a prefix
    ''' match. "IDImagen" compares for equality against the quoted value. Any other CampoBusca,
    ''' including an empty one, adds no WHERE, so every row is returned.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim o_tdb
        Dim strSQL As String
        Dim rs As DataSet

        o_tdb = TipoDB("strConnSQL")

        strSQL = "SELECT IDCompania, IDProducto, IDImagen, IDServidor, IDDirectorioArchivo,"
        strSQL = strSQL & " FechaHora, Observacion"
        strSQL = strSQL & " FROM ImagenProducto"

        Select Case CampoBusca
            Case "IDProducto"
                strSQL = strSQL & " WHERE IDProducto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDImagen"
                strSQL = strSQL & " WHERE IDImagen = '" & Replace(ValorBusca, "'", "''") & "'"
        End Select

        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        rs = o_tdb.SeleccionaDB(strSQL, "ImagenProducto")

        _Err = o_tdb.Err
        _ErrorStr = o_tdb.ErrorStr

        Return rs
    End Function 'SeleccionaBusca

    ''' <summary>
    ''' The returned strings are the exact labels _SeleccionaBusca tests in CampoBusca. The value 0
    ''' (IDCompania) and any unlisted value match no case, so the function returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDProducto
                Return "IDProducto"
            Case TipoBusqueda.IDImagen
                Return "IDImagen"
        End Select
    End Function 'ComboSeleccion

#Region "Públicas"
    Public Sub Agrega()
        _Agrega()
    End Sub 'Agrega

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function 'Selecciona

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function 'SeleccionaLlave

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function 'SeleccionaBusca

    ''' <summary>
    ''' The drop-down is filled by _ComboBusqueda under the key "ImagenProducto".
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda)
        _ComboBusqueda("ImagenProducto", ddlBusqueda)
    End Sub 'ComboBusqueda()

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function 'ComboSeleccion


#End Region 'Públicas
End Class 'ImagenProducto_Class
