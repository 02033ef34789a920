''' <summary>
''' Maps rows of the Zona table to an object. Each operation builds SQL text by concatenation, runs
''' it through the object TipoDB returns for "strConnSQL", and then copies that object's Err and
''' ErrorStr into the inherited _Err and _ErrorStr. The public methods only forward to the private
''' ones. Key-based calls (delete, update, key select, load and count) read IDZona, so it must be
''' set first, while searches and ordering read the inherited CampoBusca, ValorBusca, CampoOrdena
''' and TipoOrdena. SeleccionaProceso fills the properties from the row found by IDZona.
''' </summary>
Public Class Zona_Class
    Inherits EntidadGenerica_Class

#Region "Atributos"
    ''' <summary>
    ''' IDZona is the key every WHERE clause filters on, and it is written into the SQL as a bare
    ''' number.
    ''' </summary>
    Private _IDZona As Int64
    Private _Nombre As String
    Private _Nmonico As String
    Private _NombreEstado As String
    Private _CodigoArea As String
#End Region

#Region "Propiedades"
    Property IDZona() As Int64
        Get
            Return _IDZona
        End Get
        Set(ByVal Value As Int64)
            _IDZona = Value
        End Set
    End Property

    Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Property Nmonico() As String
        Get
            Return _Nmonico
        End Get
        Set(ByVal Value As String)
            _Nmonico = Value
        End Set
    End Property

    Property NombreEstado() As String
        Get
            Return _NombreEstado
        End Get
        Set(ByVal Value As String)
            _NombreEstado = Value
        End Set
    End Property

    Property CodigoArea() As String
        Get
            Return _CodigoArea
        End Get
        Set(ByVal Value As String)
            _CodigoArea = Value
        End Set
    End Property
#End Region

#Region "Enumeraciones"
    ''' <summary>
    ''' The values follow the order of the column list that ComboBusqueda passes without alias, so
    ''' ComboSeleccion can map a selected index back to a column.
    ''' </summary>
    Private Enum TipoBusqueda
        IDZona = 0
        Nombre = 1
        Nmonico = 2
        NombreEstado = 3
        CodigoArea = 4
    End Enum

    ''' <summary>
    ''' Same mapping for the two-column list used when bAlias is True.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDZona = 0
        Nombre = 1
    End Enum

    Public Enum OpcionCuenta
        CuentaPorLlave = 0
    End Enum
#End Region

#Region "Metodos Generador"
    ''' <summary>
    ''' Inserts the current property values as a new row, using the IDZona already set by the caller
    ''' as the key.
    ''' </summary>
    Private Sub _Agrega()
        With Me
            Dim DB As Object = TipoDB("strConnSQL")
            Dim strSQL As String = "INSERT INTO Zona (" _
                & "IDZona," _
                & "Nombre," _
                & "Nmonico," _
                & "NombreEstado," _
                & "CodigoArea)"
            strSQL += " VALUES ("
            strSQL += .IDZona.ToString & ","
            ' Single quotes are doubled so that an apostrophe inside the value does not end the
            ' SQL literal.
            strSQL += "'" & Replace(.Nombre, "'", "''") & "',"
            strSQL += "'" & Replace(.Nmonico, "'", "''") & "',"
            ' In VB a string compared with = Nothing is also true when it is empty, so both
            ' Nothing and "" are stored as NULL. Nombre and Nmonico have no such branch and are
            ' always written as quoted text.
            strSQL += IIf(.NombreEstado = Nothing, "NULL", "'" & Replace(.NombreEstado, "'", "''") & "'") + ","
            strSQL += IIf(.CodigoArea = Nothing, "NULL", "'" & Replace(.CodigoArea, "'", "''") & "'") + ")"
            ' After the call, _Err and _ErrorStr reflect only the outcome of this statement.
            DB.EjecutaDB(strSQL)
            _Err = DB.Err
            _ErrorStr = DB.ErrorStr
        End With
    End Sub

    ''' <summary>
    ''' Deletes the rows whose IDZona equals the current property value.
    ''' </summary>
    Private Sub _Elimina()
        With Me
            'Elimina registro
            Dim DB As Object = TipoDB("strConnSQL")
            Dim strSQL As String = "DELETE FROM Zona"
            strSQL += " WHERE IDZona = " & .IDZona.ToString
            DB.EjecutaDB(strSQL)
            _Err = DB.Err
            _ErrorStr = DB.ErrorStr
        End With
    End Sub

    ''' <summary>
    ''' Rewrites every non-key column of the row identified by IDZona. The key itself is never
    ''' changed by this statement.
    ''' </summary>
    Private Sub _Modifica()
        With Me
            'Actualiza datos
            Dim DB As Object = TipoDB("strConnSQL")
            Dim strSQL As String = "UPDATE Zona SET "
            strSQL += " Nombre = '" & Replace(.Nombre, "'", "''") & "'," _
                & " Nmonico = '" & Replace(.Nmonico, "'", "''") & "'," _
                & " NombreEstado = " & IIf(.NombreEstado = Nothing, "NULL", "'" & Replace(.NombreEstado, "'", "''") & "'") + "," _
                & " CodigoArea = " & IIf(.CodigoArea = Nothing, "NULL", "'" & Replace(.CodigoArea, "'", "''") & "'")
            strSQL += " WHERE IDZona = " & .IDZona.ToString
            DB.EjecutaDB(strSQL)
            _Err = DB.Err
            _ErrorStr = DB.ErrorStr
        End With
    End Sub

    ''' <summary>
    ''' Returns all rows in the order given by _ClausulaOrdena. With bAlias the key column comes
    ''' back named Identificador, which _ClausulaOrdena also accepts as a sort field.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT IDZona"
        If bAlias = True Then
            strSQL += " AS Identificador"
        End If
        strSQL += " ,Nombre, Nmonico, NombreEstado, CodigoArea"
        strSQL += " FROM Zona"
        strSQL += _ClausulaOrdena()
        Dim DS As DataSet = DB.SeleccionaDB(strSQL, "Zona")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return DS
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT IDZona,Nombre,Nmonico,NombreEstado,CodigoArea"
        strSQL += " FROM Zona"
        strSQL += " WHERE IDZona = " & Me.IDZona.ToString
        Dim DS As DataSet = DB.SeleccionaDB(strSQL, "Zona")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return DS
    End Function

    ''' <summary>
    ''' Filters on the column named by CampoBusca, and text columns match by prefix, so ValorBusca
    ''' "Nor" finds "Norte". Any other CampoBusca adds no WHERE clause and returns every row.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT IDZona"
        If bAlias = True Then
            ' There is no AS keyword here, but SQL still reads the word as a column alias.
            strSQL += " Identificador"
        End If
        strSQL += " ,Nombre, Nmonico, NombreEstado, CodigoArea"
        strSQL += " FROM Zona"
        Select Case Me.CampoBusca
            Case "IDZona"
                ' Val reads only the leading digits, so "12abc" searches for 12 and non-numeric
                ' text searches for 0.
                strSQL += " WHERE IDZona= " & Val(Me.ValorBusca)
            Case "Nombre"
                strSQL += " WHERE Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "Nmonico"
                strSQL += " WHERE Nmonico LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "NombreEstado"
                strSQL += " WHERE NombreEstado LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "CodigoArea"
                strSQL += " WHERE CodigoArea LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        End Select
        strSQL += _ClausulaOrdena()
        Dim DS As DataSet = DB.SeleccionaDB(strSQL, "Zona")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return DS
    End Function

    ''' <summary>
    ''' Sorting falls back to IDZona ascending. For example, CampoOrdena " nombre " with TipoOrdena
    ''' "desc" gives " ORDER BY Nombre DESC", while an unknown field or any TipoOrdena other than
    ''' DESC keeps the defaults. Column names come only from this fixed list, never from the
    ''' caller's text.
    ''' </summary>
    Private Function _ClausulaOrdena() As String
        Dim strCampo As String = "IDZona"
        Dim strTipo As String = "ASC"
        Select Case UCase(Trim(Convert.ToString(CampoOrdena)))
            Case "IDZONA", "IDENTIFICADOR"
                strCampo = "IDZona"
            Case "NOMBRE"
                strCampo = "Nombre"
            Case "NMONICO"
                strCampo = "Nmonico"
            Case "NOMBREESTADO"
                strCampo = "NombreEstado"
            Case "CODIGOAREA"
                strCampo = "CodigoArea"
        End Select
        If UCase(Trim(Convert.ToString(TipoOrdena))) = "DESC" Then
            strTipo = "DESC"
        End If
        Return " ORDER BY " & strCampo & " " & strTipo
    End Function

    ''' <summary>
    ''' Loads the first row found for IDZona into the properties, and NULL optional columns become
    ''' Nothing. An empty result sets _Err with a message naming the key and leaves the properties
    ''' as they were. DS and DT are disposed once they have been read.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim DS As DataSet = _SeleccionaLlave()
        Dim DT As DataTable = Nothing
        If _Err = False Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                Me.IDZona = DT.Rows(0)("IDZona")
                Me.Nombre = DT.Rows(0)("Nombre")
                Me.Nmonico = DT.Rows(0)("Nmonico")
                Me.NombreEstado = IIf(DT.Rows(0).IsNull("NombreEstado"), Nothing, DT.Rows(0)("NombreEstado"))
                Me.CodigoArea = IIf(DT.Rows(0).IsNull("CodigoArea"), Nothing, DT.Rows(0)("CodigoArea"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Origen para el IDZona " & Me.IDZona.ToString
            End If
        End If
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the largest key as an Int64 by applying Val to the text of the single value that
    ''' CampoDB returns.
    ''' </summary>
    Private Function _Maximo() As Int64
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT Max(IDZona) FROM Zona"
        Dim nMaximo As Int64 = Val(CStr(DB.CampoDB(strSQL)))
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return nMaximo
    End Function

    ''' <summary>
    ''' Translates a combo index back into a column name, for use as CampoBusca. An index outside
    ''' the chosen enum leaves the function result at Nothing, for example 3 with bAlias True.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDZona
                    _ComboSeleccion = "IDZona"
                Case TipoBusqueda.Nombre
                    _ComboSeleccion = "Nombre"
                Case TipoBusqueda.Nmonico
                    _ComboSeleccion = "Nmonico"
                Case TipoBusqueda.NombreEstado
                    _ComboSeleccion = "NombreEstado"
                Case TipoBusqueda.CodigoArea
                    _ComboSeleccion = "CodigoArea"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDZona
                    _ComboSeleccion = "IDZona"
                Case TipoBusquedaAlias.Nombre
                    _ComboSeleccion = "Nombre"
            End Select
        End If
    End Function

    ''' <summary>
    ''' Only CuentaPorLlave is handled, which counts the rows with the current IDZona. Any other
    ''' value returns Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " FROM Zona"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " WHERE IDZona = " & Me.IDZona.ToString
        End Select
    End Function

    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim nRegistros As Integer = 0
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        ' Appending to an unassigned string works because concatenation treats Nothing as empty.
        strSQL += _CreaCuentaCondicion(OpcionCuenta)
        Dim DS As DataSet = DB.SeleccionaDB(strSQL, "Zona")
        ' _Err and _ErrorStr are written only on failure, so a successful count leaves any earlier
        ' error state in place.
        If Not DB.err Then
            Dim DT As DataTable = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                ' A NULL count becomes Nothing, which converts to 0 for the Integer.
                nRegistros = IIf(DT.Rows(0).IsNull("nRegistros"), Nothing, DT.Rows(0)("nRegistros"))
            End If
        Else
            _Err = DB.Err
            _ErrorStr = DB.ErrorStr
        End If
        ' The Integer count is widened to the Double return type.
        _CuentaPorCondicion = nRegistros
    End Function
#End Region

#Region "Metodos Propios"

#End Region

#Region "Metodos Generador Publicos"
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Selecciona = _Selecciona(bAlias)
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        SeleccionaBusca = _SeleccionaBusca(bAlias)
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Column names are passed in the order of TipoBusqueda or TipoBusquedaAlias, which
    ''' ComboSeleccion relies on to turn the chosen index back into a name.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDZona, Nombre, Nmonico, NombreEstado, CodigoArea", ddlBusqueda)
        Else
            _ComboBusqueda("IDZona,Nombre", ddlBusqueda)
        End If
    End Sub

    Public Function Maximo() As Int64
        Maximo = _Maximo()
    End Function

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)
    End Function

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function
#End Region

#Region "Metodos Propios Publicos"

#End Region
End Class
