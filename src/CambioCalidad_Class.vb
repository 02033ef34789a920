' Stores and reads rows of the CambiosCalidad table, each identified by warehouse, company, origin
' quality state and destination quality state, by building SQL text from the entity's properties
' and running it through the object returned by TipoDB. Every private procedure copies Err and
' ErrorStr from that object into the inherited _Err and _ErrorStr instead of throwing, so callers
' must check them after each call. The public Overloads members only delegate to the private
' procedures. The key properties must be set before deleting, updating or loading, since every
' WHERE clause is built from them.
Imports System.Globalization
Imports System.Text.RegularExpressions

Public Class CambioCalidad_Class
    Inherits EntidadGenerica_Class
    'Modificacion: TAG_001
    'Fecha de modificación: 01/04/2016
    'Cuerpo de la modificación: Se anade columna TipoMovimiento
#Region " Atributos "
    'Llave primaria
    Private _IDBodega As Integer
    Private _IDCompania As Integer
    Private _IDEstadoCalidadOrigen As String
    Private _IDEstadoCalidadDestino As String
    'Sin llave primaria  
    Private _TipoMovimiento As String
    'Campos Adicionales
    Public _NombreBodega As String
    ''' <summary>
    ''' Set from correlated subqueries on EstadoCalidad, and left as Nothing when no state name is
    ''' found for the row.
    ''' </summary>
    Public _NombreEdoCalOrigen As String
    Public _NombreEdoCalDestino As String
#End Region

    Public Sub New()
    End Sub

#Region " Get, Set "

    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Integer)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDEstadoCalidadOrigen() As String
        Get
            Return _IDEstadoCalidadOrigen
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidadOrigen = Value
        End Set
    End Property

    Public Property IDEstadoCalidadDestino() As String
        Get
            Return _IDEstadoCalidadDestino
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidadDestino = Value
        End Set
    End Property

    Public Property TipoMovimiento() As String
        Get
            Return _TipoMovimiento
        End Get
        Set(ByVal Value As String)
            _TipoMovimiento = Value
        End Set
    End Property

    'Campos Adicionales         
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

#End Region

    'Tipos de Busquedas
    Private Enum TipoBusqueda
        ''' <summary>
        ''' These names are compared as text with CampoBusca in _SeleccionaBusca, so renaming a
        ''' member changes which search values are recognised.
        ''' </summary>
        IDBodega
        Bodega
        IDNave
        Nombre
    End Enum

    'Tipos de Busquedas, en caso de Alias
    Private Enum TipoBusquedaAlias
        IDNave
        Nombre
    End Enum

#Region " Procedimientos Privados "
    ''' <summary>
    ''' Numeric keys go into the SQL unquoted and strings are quoted with each apostrophe doubled,
    ''' so an origin of O'K is written as 'O''K'.
    ''' </summary>
    Private Sub _Agrega()
        Dim strSQL As String, DBNew As Object

        DBNew = TipoDB("strConnSQL")
        strSQL = "INSERT INTO CambiosCalidad (IDBodega,IDCompania,IDEstadoCalidadOrigen,IDEstadoCalidadDestino,TipoMovimiento)"
        strSQL &= " VALUES (" & Me.IDBodega.ToString() & "," & Me.IDCompania.ToString & ",'" & Replace(Me.IDEstadoCalidadOrigen, "'", "''") & "','" & Replace(Me.IDEstadoCalidadDestino, "'", "''") & "','" & Replace(Me.TipoMovimiento, "'", "''") & "')"

        'TAG_001 FC//Inicia 
        DBNew.EjecutaDB(strSQL)
        ' A failed insert does not raise here; the result is only visible through _Err and
        ' _ErrorStr.
        Me._Err = DBNew.Err
        Me._ErrorStr = DBNew.ErrorStr
        'TAG_001 FC//Termina
    End Sub

    ''' <summary>
    ''' Matches all four key columns, so TipoMovimiento plays no part in choosing the row to delete.
    ''' </summary>
    Private Sub _Elimina()
        Dim strSQL As String, DBNew As Object

        DBNew = TipoDB("strConnSQL")
        strSQL = "DELETE FROM CambiosCalidad"
        strSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString()
        strSQL &= " AND IDCompania = " & Me.IDCompania.ToString
        'TAG_001 FC//Inicia
        strSQL &= " AND IDEstadoCalidadOrigen = '" & Replace(Me.IDEstadoCalidadOrigen.ToString(), "'", "''") & "'"
        ' ToString is called on both state strings, so they must not be Nothing before calling.
        strSQL &= " AND IDEstadoCalidadDestino = '" & Replace(Me.IDEstadoCalidadDestino.ToString(), "'", "''") & "'"
        'TAG_001 F//Termina

        DBNew.EjecutaDB(strSQL)
        Me._Err = DBNew.Err
        Me._ErrorStr = DBNew.ErrorStr
    End Sub

    ''' <summary>
    ''' The WHERE clause uses the current property values as the old key, and SET writes the new
    ''' destination. The properties are not updated afterwards, so the object still holds the old
    ''' destination and a later key lookup will not find the changed row.
    ''' </summary>
    Private Sub _Modifica(ByVal NuevoECD As String, ByVal NuevoTipoMov As String)
        Dim strSQL As String, DBNew As Object
        DBNew = TipoDB("strConnSQL")

        strSQL = "UPDATE CambiosCalidad"

        strSQL &= " SET IDEstadoCalidadDestino = '" & Replace(NuevoECD, "'", "''") & "',"
        strSQL &= " TipoMovimiento = '" & Replace(NuevoTipoMov, "'", "''") & "'"

        strSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString()
        strSQL &= " AND IDCompania = " & Me.IDCompania.ToString
        strSQL &= " AND IDEstadoCalidadOrigen = '" & Replace(Me.IDEstadoCalidadOrigen, "'", "''") & "'"
        strSQL &= " AND IDEstadoCalidadDestino = '" & Replace(Me.IDEstadoCalidadDestino, "'", "''") & "'"
        DBNew.EjecutaDB(strSQL)
        Me._Err = DBNew.Err
        Me._ErrorStr = DBNew.ErrorStr

    End Sub

    ''' <summary>
    ''' The inner joins to bodega and compania mean a row comes back only when its warehouse and
    ''' company also exist. The state names come from subqueries and are NULL when EstadoCalidad has
    ''' no match.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim strSQL As String, DBNew As Object, DSResultado As DataSet

        DBNew = TipoDB("strConnSQL")
        strSQL = "select cc.IDBodega, b.Nombre NombreB, cc.IDCompania, c.Nombre NombreC, IDEstadoCalidadOrigen,"
        'TAG_001 FC//Inicia
        strSQL &= "(select nombre from EstadoCalidad "
        strSQL &= "where idestadocalidad=idestadocalidadorigen) NombreEdoCalOrigen ,"
        strSQL &= "IDEstadoCalidadDestino,"
        strSQL &= "(select nombre from EstadoCalidad where idestadocalidad=IDEstadoCalidadDestino) NombreEdoCalDestino,TipoMovimiento  "
        'TAG_001 FC//Termina
        strSQL &= "from cambioscalidad cc inner join bodega b on cc.idbodega=b.idbodega  "
        strSQL &= "inner join compania c on c.idcompania=cc.idcompania"
        strSQL &= " WHERE cc.IDBodega = " & IDBodega.ToString()
        strSQL &= " AND cc.IDCompania = " & IDCompania.ToString()
        strSQL &= " AND IDEstadoCalidadOrigen = '" & Replace(IDEstadoCalidadOrigen.ToString(), "'", "''") & "'"
        strSQL &= " AND IDEstadoCalidadDestino = '" & Replace(IDEstadoCalidadDestino.ToString(), "'", "''") & "'"
        DSResultado = DBNew.SeleccionaDB(strSQL, "CambiosCalidad")
        Me._Err = DBNew.Err
        Me._ErrorStr = DBNew.ErrorStr
        Return DSResultado
    End Function

    ''' <summary>
    ''' Searches Nave rows joined to Bodega rather than CambiosCalidad. The filters come from
    ''' IDBodega, CampoBusca and ValorBusca, and the order from CampoOrdena and TipoOrdena.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim strSQL As String, DBNew As Object, DSResultado As DataSet

        DBNew = TipoDB("strConnSQL")
        strSQL = _
            "SELECT N.IDBodega, B.Nombre AS NombreBodega, N.IDNave"

        'Nota: Para el ComboBox de Alias se debe de ocupar el Identificador, sin importar si es un alias numerico o no.
        If bAlias Then
            ' With bAlias the IDNave column is returned under the name Identificador, whatever
            ' form its values take.
            strSQL &= " AS Identificador"
        End If

        strSQL &= " ,N.Nombre"
        strSQL &= " FROM Nave AS N INNER JOIN Bodega AS B ON N.IDBodega = B.IDBodega"
        ' An always-true start lets every optional filter below begin with AND.
        strSQL &= " WHERE 1 = 1"

        ' An IDBodega of 0 means no warehouse filter.
        If IDBodega <> 0 Then
            strSQL &= " AND N.IDBodega = " & IDBodega.ToString()
        End If

        strSQL &= " AND N.IDBodega = B.IDBodega"

        Dim nValorBusca As Long
        ' A CampoBusca that matches no TipoBusqueda name adds no search filter at all.
        Select Case CampoBusca
            Case TipoBusqueda.IDBodega.ToString
                ' Non-numeric input such as 12a gives the condition 1 = 0, which yields an empty
                ' result instead of a malformed query.
                If Long.TryParse(ValorBusca, nValorBusca) Then
                    strSQL &= " AND N.IDBodega = " & nValorBusca.ToString(CultureInfo.InvariantCulture)
                Else
                    strSQL &= " AND 1 = 0"
                End If
            Case TipoBusqueda.Bodega.ToString
                ' This is a prefix match: Nor becomes LIKE 'Nor%'.
                strSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDNave.ToString
                If Long.TryParse(ValorBusca, nValorBusca) Then
                    strSQL &= " AND IDNave = " & nValorBusca.ToString(CultureInfo.InvariantCulture)
                Else
                    strSQL &= " AND 1 = 0"
                End If
            Case TipoBusqueda.Nombre.ToString
                strSQL &= " AND N.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        ' The ORDER BY clause is added only when OrdenValido accepts both values; otherwise the
        ' rows come back in database order.
        If OrdenValido(CampoOrdena, TipoOrdena) Then
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        DSResultado = DBNew.SeleccionaDB(strSQL, "Nave")
        Me._Err = DBNew.Err
        Me._ErrorStr = DBNew.ErrorStr
        Return DSResultado
    End Function

    ''' <summary>
    ''' Each comma-separated item must be one name made of word characters, dots or brackets,
    ''' optionally followed by ASC or DESC. For example, "N.Nombre DESC, IDNave" passes, while
    ''' "Nombre," fails because its empty last item does not match. The tipo argument may be
    ''' Nothing, empty, ASC or DESC.
    ''' </summary>
    Private Shared Function OrdenValido(ByVal campos As String, ByVal tipo As String) As Boolean
        If String.IsNullOrEmpty(campos) Then Return False
        For Each campo As String In campos.Split(","c)
            If Not Regex.IsMatch(campo, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase) Then Return False
        Next
        Return tipo Is Nothing OrElse Regex.IsMatch(tipo, "^\s*(ASC|DESC)?\s*$", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Loads the row matching the four key properties into this object. IDCompania is not
    ''' reassigned, since it was already part of the key.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim DSResultado As DataSet, DTResultado As DataTable

        'Selecciona el nombre de las tablas
        DSResultado = Me._SeleccionaLlave()

        ' When the query itself failed, the properties are left untouched and the database error
        ' stays in _Err.
        If Me._Err = False Then
            DTResultado = DSResultado.Tables(0)

            If DTResultado.Rows.Count > 0 Then
                Me.IDBodega = DTResultado.Rows(0).Item("IDBodega")
                Me._NombreBodega = DTResultado.Rows(0).Item("NombreB")
                Me.IDEstadoCalidadOrigen = DTResultado.Rows(0).Item("IDEstadoCalidadOrigen")
                Me.IDEstadoCalidadDestino = DTResultado.Rows(0).Item("IDEstadoCalidadDestino")
                ' Nullable columns are mapped to Nothing so that a DBNull is not assigned to a
                ' string.
                Me.TipoMovimiento = IIf(DTResultado.Rows(0).IsNull("TipoMovimiento"), Nothing, DTResultado.Rows(0).Item("TipoMovimiento"))
                Me._NombreEdoCalOrigen = IIf(DTResultado.Rows(0).IsNull("NombreEdoCalOrigen"), Nothing, DTResultado.Rows(0).Item("NombreEdoCalOrigen"))
                Me._NombreEdoCalDestino = IIf(DTResultado.Rows(0).IsNull("NombreEdoCalDestino"), Nothing, DTResultado.Rows(0).Item("NombreEdoCalDestino"))
            Else
                ' Finding no row is reported as an error, just as a database failure is.
                Me._Err = True
                Me._ErrorStr = "Falta información en la entidad CambioCalidad para el IDBodega " & Me.IDBodega.ToString() & " y para el IDEstadoCalidadOrigen " & Me.IDEstadoCalidadOrigen.ToString()
            End If
        End If

        ' DTResultado stays Nothing when _Err was already set, which is why both objects are
        ' checked before Dispose.
        If Not DSResultado Is Nothing Then DSResultado.Dispose() : DSResultado = Nothing
        If Not DTResultado Is Nothing Then DTResultado.Dispose() : DTResultado = Nothing
    End Sub

#End Region

#Region " Procedimientos Overload's "
    ''' <summary>
    ''' Builds its own DBNew_Class instead of using TipoDB, and leaves _Err untouched. It returns
    ''' the count as text, for example "1" when the key exists and "0" otherwise.
    ''' </summary>
    Public Function _CuentaPorLlave() As String
        Dim DBNew As DBNew_Class, strSQL As String
        DBNew = New DBNew_Class
        strSQL = "SELECT Count(*) AS nRegistros"
        strSQL &= " FROM CambiosCalidad"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString()
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        'TAG_001 FC//Inicia
        strSQL &= " AND IDEstadoCalidadOrigen = '" & Replace(IDEstadoCalidadOrigen.ToString(), "'", "''") & "'"
        strSQL &= " AND IDEstadoCalidadDestino = '" & Replace(IDEstadoCalidadDestino, "'", "''") & "'"
        'TAG_001 FC//Termina
        Return DBNew.ObtienePrimerDato(strSQL)
    End Function

    Public Overloads Sub Agrega()
        Me._Agrega()
    End Sub
    Public Overloads Sub Elimina()
        Me._Elimina()
    End Sub
    Public Overloads Sub Modifica(ByVal edc As String, ByVal tm As String)
        Me._Modifica(edc, tm)
    End Sub

    Public Overloads Function SeleccionaLlave() As DataSet
        Return Me._SeleccionaLlave()
    End Function

    Public Overloads Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return Me._SeleccionaBusca(bAlias)
    End Function

    'Para seleccionar el nombre de la tabla origen, el nombre de tabla destino y la descripcion, en base a la llave primaria
    Public Overloads Sub SeleccionaProceso()
        Me._SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Passes a comma-separated list of the search fields offered to the inherited _ComboBusqueda.
    ''' The non-alias list matches the TipoBusqueda names used by _SeleccionaBusca; the alias list
    ''' offers only IDNave and Nombre.
    ''' </summary>
    Overloads Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If Not bAlias Then
            Me._ComboBusqueda("IDBodega, Bodega, IDNave, Nombre", ddlBusqueda)
        Else
            Me._ComboBusqueda("IDNave,Nombre", ddlBusqueda)
        End If
    End Sub
#End Region


End Class
