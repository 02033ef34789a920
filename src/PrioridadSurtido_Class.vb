' Reads rows of the PrioridadSurtido table into DataSets and loads one row into this object's four
' properties. Each public method hands off to a private counterpart that builds the SQL text, runs
' it through the object returned by TipoDB("strConnSQL"), and copies that object's Err and
' ErrorStr into _Err and _ErrorStr, so callers check _Err after every call. When bAlias is True,
' the key column is returned as Identificador and rows are limited to those whose TipoBaseDatos
' equals the first appSettings value of strDB. Sorting is set by CampoOrdena and TipoOrdena, and
' searching by CampoBusca and ValorBusca, all of which must be set before the query runs.
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient

Public Class PrioridadSurtido_Class
    Inherits EntidadGenerica_Class

#Region "Variables Miembro"

    ''' <summary>
    ''' Row key. SeleccionaLlave and SeleccionaProceso filter on it, so it must be set before either
    ''' is called.
    ''' </summary>
    Private _IDPrioridadSurtido As Integer
    Private _Nombre As String
    ''' <summary>
    ''' With bAlias set, rows are kept only when this column equals the configured strDB value.
    ''' </summary>
    Private _TipoBaseDatos As String
    Private _CadenaPrioridad As String

#End Region

#Region "Propiedades"

    Property IDPrioridadSurtido() As Integer
        Get
            Return _IDPrioridadSurtido
        End Get

        Set(ByVal Value As Integer)
            _IDPrioridadSurtido = Value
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

    Property TipoBaseDatos() As String
        Get
            Return _TipoBaseDatos
        End Get

        Set(ByVal Value As String)
            _TipoBaseDatos = Value
        End Set
    End Property

    Property CadenaPrioridad() As String
        Get
            Return _CadenaPrioridad
        End Get

        Set(ByVal Value As String)
            _CadenaPrioridad = Value
        End Set
    End Property

#End Region

#Region "Metodos Públicos"


#End Region

#Region "Metodos Privados"

    ''' <summary>
    ''' Lists every row, or with bAlias True only rows for the configured database type, sorted by
    ''' the clause that _Ordena builds.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim objBase As Object
        Dim strSQL As String
        Dim strTipoBase As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB")(0)

        Dim objDataSet As DataSet

        objBase = TipoDB("strConnSQL")

        strSQL = "SELECT IDPrioridadSurtido"
        If bAlias Then strSQL += " AS Identificador"
        strSQL += " ,Nombre, TipoBaseDatos,CadenaPrioridad"
        strSQL += " FROM PrioridadSurtido"
        If bAlias Then strSQL += " WHERE TipoBaseDatos = '" & strTipoBase & "'"
        strSQL += " ORDER BY " & _Ordena(bAlias)

        ' The DataSet and its table are both named PrioridadSurtido. When _Err is True afterwards,
        ' callers should not rely on the returned DataSet.
        objDataSet = objBase.SeleccionaDB(strSQL, "PrioridadSurtido")
        _Err = objBase.Err
        _ErrorStr = objBase.ErrorStr

        Return objDataSet

    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim objBase As Object
        Dim strSQL As String

        Dim objDataSet As DataSet

        objBase = TipoDB("strConnSQL")

        strSQL = "SELECT IDPrioridadSurtido, TipoBaseDatos, Nombre, CadenaPrioridad"
        strSQL += " FROM PrioridadSurtido"
        ' The key is an Integer, so its text is inserted without quotes.
        strSQL += " WHERE IDPrioridadSurtido = " & Me.IDPrioridadSurtido.ToString

        objDataSet = objBase.SeleccionaDB(strSQL, "PrioridadSurtido")
        _Err = objBase.Err
        _ErrorStr = objBase.ErrorStr

        Return objDataSet

    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim objBase As Object
        Dim strSQL As String
        Dim strTipoBase As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB")(0)

        Dim objDataSet As DataSet

        objBase = TipoDB("strConnSQL")

        strSQL = "SELECT IDPrioridadSurtido"
        If bAlias Then strSQL += " AS Identificador"
        strSQL += " ,Nombre,TipoBaseDatos,CadenaPrioridad"
        strSQL += " FROM PrioridadSurtido"
        If bAlias Then
            strSQL += " WHERE TipoBaseDatos = '" & strTipoBase & "'"
        Else
            ' The always-true condition lets each search case below add its filter with AND in
            ' either branch.
            strSQL += " WHERE 1 = 1"
        End If

        ' CampoBusca is compared with the enum member names. A name with no match adds no filter,
        ' so the query returns every row the WHERE clause above allows.
        Select Case CampoBusca

            Case TipoBusqueda.IDPrioridadSurtido.ToString
                ' Val reads only the leading number, so "12abc" gives 12 and "abc" gives 0.
                ' Invariant formatting keeps a point as the decimal separator.
                strSQL += " AND IDPrioridadSurtido = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case TipoBusqueda.Nombre.ToString
                ' Quotes are doubled and a trailing % is added, giving a prefix match: "Ur"
                ' matches "Urgente".
                strSQL += " AND Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.TipoBaseDatos.ToString
                strSQL += " AND TipoBaseDatos LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.CadenaPrioridad.ToString
                strSQL += " AND CadenaPrioridad LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

        End Select


        strSQL += " ORDER BY " & _Ordena(bAlias)

        objDataSet = objBase.SeleccionaDB(strSQL, "PrioridadSurtido")
        _Err = objBase.Err
        _ErrorStr = objBase.ErrorStr

        Return objDataSet

    End Function

    ''' <summary>
    ''' Turns CampoOrdena into a column name from a fixed list. For example, "[nombre]" with " desc"
    ''' gives "Nombre DESC" and "3" gives "3 ", which sorts by the third selected column.
    ''' Identificador is accepted only with bAlias, because only then does the query define that
    ''' alias. Any other value falls back to IDPrioridadSurtido.
    ''' </summary>
    Private Function _Ordena(ByVal bAlias As Boolean) As String
        Dim strCampo As String = ("" & CampoOrdena).Trim()
        Dim strTipo As String = ("" & TipoOrdena).Trim().ToUpperInvariant()
        Dim strNombre As String = strCampo.TrimStart("["c).TrimEnd("]"c)
        Dim arrCampos As String() = {"IDPrioridadSurtido", "Nombre", "TipoBaseDatos", "CadenaPrioridad"}
        Dim strResultado As String = Nothing
        Dim intPosicion As Integer

        For Each strColumna As String In arrCampos
            If String.Equals(strColumna, strNombre, StringComparison.OrdinalIgnoreCase) Then strResultado = strColumna
        Next
        If bAlias AndAlso String.Equals("Identificador", strNombre, StringComparison.OrdinalIgnoreCase) Then strResultado = "Identificador"
        ' NumberStyles.None rejects signs and spaces. Positions 1 to 4 match the four columns the
        ' queries select.
        If strResultado Is Nothing AndAlso Integer.TryParse(strCampo, System.Globalization.NumberStyles.None, System.Globalization.CultureInfo.InvariantCulture, intPosicion) AndAlso intPosicion >= 1 AndAlso intPosicion <= arrCampos.Length Then
            strResultado = intPosicion.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        If strResultado Is Nothing Then strResultado = "IDPrioridadSurtido"

        ' A direction other than ASC or DESC is dropped, which leaves the database's default
        ' ascending order.
        If strTipo <> "ASC" AndAlso strTipo <> "DESC" Then strTipo = ""

        Return strResultado & " " & strTipo
    End Function

    ''' <summary>
    ''' Fills the properties from the row whose key is IDPrioridadSurtido. If the query succeeds but
    ''' finds no row, it sets _Err and a message that names the key.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim objDataSet As DataSet
        Dim objDataTable As DataTable

        objDataSet = _SeleccionaLlave()

        If Not _Err Then

            objDataTable = objDataSet.Tables(0)

            If objDataTable.Rows.Count > 0 Then
                Me.IDPrioridadSurtido = CType(objDataTable.Rows(0)("IDPrioridadSurtido"), Integer)
                Me.Nombre = CType(objDataTable.Rows(0)("Nombre"), String)
                Me.TipoBaseDatos = CType(objDataTable.Rows(0)("TipoBaseDatos"), String)
                Me.CadenaPrioridad = CType(objDataTable.Rows(0)("CadenaPrioridad"), String)
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad PrioridadSurtido para el IDPrioridadSurtido " & Me.IDPrioridadSurtido.ToString
            End If

        End If

        If Not (objDataSet Is Nothing) Then
            objDataSet.Dispose()
            objDataSet = Nothing
        End If
        ' objDataTable is assigned only when the query succeeded, so it is checked separately
        ' before disposal.
        If Not (objDataTable Is Nothing) Then
            objDataTable.Dispose()
            objDataTable = Nothing
        End If

    End Sub

#End Region

#Region "Metodos Públicos"

    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' With bAlias, only the key and Nombre are offered as search fields, the same two members as
    ''' TipoBusquedaAlias.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If Not bAlias Then
            _ComboBusqueda("IDPrioridadSurtido,Nombre,TipoBaseDatos,CadenaPrioridad", ddlBusqueda)
        Else
            _ComboBusqueda("IDPrioridadSurtido,Nombre", ddlBusqueda)
        End If
    End Sub

#End Region

#Region "Enumeraciones"

    ''' <summary>
    ''' _SeleccionaBusca uses the member names as text, so renaming a member changes which
    ''' CampoBusca values are recognised.
    ''' </summary>
    Private Enum TipoBusqueda
        IDPrioridadSurtido
        Nombre
        TipoBaseDatos
        CadenaPrioridad

    End Enum

    Private Enum TipoBusquedaAlias
        IDPrioridadSurtido
        Nombre
    End Enum

#End Region

End Class
