' Provides insert, delete, update, key lookup, search, count and list-filling operations for three
' catalog tables that each hold only a key column and a Nombre column. The constructor picks the
' table and key column names from the Entidad value. Most query methods build their SQL text from
' those two names together with ID, Nombre, CampoBusca, ValorBusca, CampoOrdena and TipoOrdena.
' Each database call goes through TipoDB("strConnSQL"), and its Err and ErrorStr end up in the
' inherited _Err and _ErrorStr, so callers check Err after a call. The public methods only forward
' to their private counterparts.
Imports System.Web.UI.WebControls

''' <summary>
''' ABC de las tablas sólo con NOMBRE.
''' Entidades:
''' EstadoCalidad = Los estados de aprobación de los calendarios.
''' Filial = Nombre de las filiales
''' CentroCosto = Centros de Costo de las filiales
''' </summary>
Public Class EntidadABCStr_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' SeleccionRF always runs a fixed EstadoCalidad query, whichever entity the instance was built
    ''' for.
    ''' </summary>
    Public Enum TipoConsulta
        SeleccionRF
    End Enum
    ''' <summary>
    ''' Chosen at construction, where New maps each value to a table and a key column; any other
    ''' value leaves both names unset.
    ''' </summary>
    Public Enum Entidad
        EstadoCalidad
        CentroCosto
        Filial
    End Enum
    ''' <summary>
    ''' Declaration order makes Identificador 0 and Nombre 1, and _ComboSeleccion compares the
    ''' incoming integer against these.
    ''' </summary>
    Private Enum TipoBusqueda
        Identificador
        Nombre
    End Enum
    Public Enum OpcionCuenta
        CuentaPorLlave
    End Enum

#Region " Variables privadas con los nombres de los campos y la tabla "
    ''' <summary>
    ''' Key column name, such as "IDFilial"; it is set only in New and written directly into the SQL
    ''' text as an identifier.
    ''' </summary>
    Private _NombreCampo As String
    Private _NombreTabla As String
    ''' <summary>
    ''' The key is text and always appears quoted in SQL, with its single quotes doubled first.
    ''' </summary>
    Private _ID As String
    Public Property ID() As String
        Get
            Return Me._ID
        End Get
        Set(ByVal Value As String)
            Me._ID = Value
        End Set
    End Property
    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return Me._Nombre
        End Get
        Set(ByVal Value As String)
            Me._Nombre = Value
        End Set
    End Property
#End Region


#Region " Altas, Bajas, Cambios, Selecciones "
    Private Sub _Agrega()
        With TipoDB("strConnSQL")
            Dim strSQL As String
            ' The column list names the key column first and then Nombre, so the VALUES below must
            ' keep that order.
            strSQL = "INSERT INTO " & _NombreTabla & " (" & _NombreCampo & ",Nombre)"
            strSQL &= " VALUES ("
            ' Doubling single quotes keeps a value such as O'Neil as one literal, 'O''Neil'.
            strSQL &= "'" & Replace(ID, "'", "''") & "',"
            strSQL &= "'" & Replace(Nombre, "'", "''") & "')"
            .EjecutaDB(strSQL)
            ' The helper's error state is copied so callers can inspect Err after Agrega.
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
    End Sub
    Private Sub _Elimina()
        With TipoDB("strConnSQL")
            Dim strSQL As String
            strSQL = "DELETE FROM " & _NombreTabla
            ' Only rows whose key equals ID are removed.
            strSQL &= " WHERE " & _NombreCampo & " = '" & Replace(ID, "'", "''") & "'"
            .EjecutaDB(strSQL)
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
    End Sub
    Private Sub _Modifica()
        With TipoDB("strConnSQL")
            Dim strSQL As String
            strSQL = "UPDATE " & _NombreTabla & " SET "
            ' Only Nombre changes; the key identifies the row and cannot be changed by this
            ' method.
            strSQL &= " Nombre = '" & Replace(Nombre, "'", "''") & "'"
            strSQL &= " WHERE " & _NombreCampo & " = '" & Replace(ID, "'", "''") & "'"
            .EjecutaDB(strSQL)
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
    End Sub
    ''' <summary>
    ''' Lists every row of the table. bAlias renames the key column to Identificador so callers can
    ''' bind to one column name for any entity, and _CreaOrden receives the same flag so that ORDER
    ''' BY uses a name that exists in this query.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        With TipoDB("strConnSQL")
            Dim strSQL As String
            strSQL = "SELECT " & _NombreCampo
            If bAlias Then strSQL &= " AS " & "Identificador"
            strSQL &= " ,Nombre"
            strSQL &= " FROM " & _NombreTabla
            strSQL &= " WHERE 1 = 1"
            strSQL &= " ORDER BY " & _CreaOrden(bAlias)
            _Selecciona = .SeleccionaDB(strSQL, _NombreTabla)
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
    End Function
    ''' <summary>
    ''' Builds the ORDER BY text. Only Nombre, or Identificador when the key is aliased, is
    ''' accepted; anything else, including empty or Nothing, falls back to the key column. DESC is
    ''' used only when TipoOrdena is "desc" in any letter case, otherwise ASC. For example,
    ''' CampoOrdena " nombre " with TipoOrdena "Desc" gives "Nombre DESC", and CampoOrdena
    ''' "Identificador" with bAlias False on a Filial instance gives "IDFilial ASC".
    ''' </summary>
    Private Function _CreaOrden(ByVal bAlias As Boolean) As String
        Dim strCampo As String = _NombreCampo
        ' Appending "" turns Nothing into an empty string, so Trim does not fail.
        Dim strSolicitado As String = (CampoOrdena & "").Trim()
        If String.Equals(strSolicitado, "Nombre", StringComparison.OrdinalIgnoreCase) Then
            strCampo = "Nombre"
        ElseIf bAlias AndAlso String.Equals(strSolicitado, "Identificador", StringComparison.OrdinalIgnoreCase) Then
            strCampo = "Identificador"
        End If
        Dim strTipo As String = "ASC"
        If String.Equals((TipoOrdena & "").Trim(), "DESC", StringComparison.OrdinalIgnoreCase) Then strTipo = "DESC"
        Return strCampo & " " & strTipo
    End Function
    ''' <summary>
    ''' Joins key and name into one display column, EstadoCalidad; for example, key "A" and name
    ''' "Aprobado" give "A Aprobado".
    ''' </summary>
    Private Function CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Select Case OpcionConsulta

            Case TipoConsulta.SeleccionRF
                CreaCadenaConsulta = " SELECT IDEstadoCalidad + ' ' + Nombre as EstadoCalidad, IDEstadoCalidad, Nombre"
                CreaCadenaConsulta &= " FROM EstadoCalidad"
                CreaCadenaConsulta &= " ORDER BY IDEstadoCalidad"
        End Select
    End Function
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        With TipoDB("strConnSQL")
            Dim strSQL As String = CreaCadenaConsulta(OpcionConsulta)
            ' The result table is named EstadoCalidad to match the fixed query, not _NombreTabla.
            _Selecciona = .SeleccionaDB(strSQL, "EstadoCalidad")
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
    End Function
    ''' <summary>
    ''' Returns the rows whose key equals ID; _SeleccionaProceso relies on it to fill Nombre.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        With TipoDB("strConnSQL")
            Dim strSQL As String
            strSQL = "SELECT " & _NombreCampo & ", Nombre"
            strSQL &= " FROM " & _NombreTabla
            strSQL &= " WHERE " & _NombreCampo & " = '" & Replace(ID, "'", "''") & "'"
            _SeleccionaLlave = .SeleccionaDB(strSQL, _NombreTabla)
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
    End Function
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        With TipoDB("strConnSQL")
            Dim strSQL As String
            strSQL = "SELECT " & _NombreCampo
            If bAlias Then strSQL &= " AS " & "Identificador"
            strSQL &= " ,Nombre"
            strSQL &= " FROM " & _NombreTabla
            strSQL &= " WHERE 1=1"
            ' CampoBusca picks the filter. Identificador compares the key for equality, and Nombre
            ' does a prefix match with LIKE 'value%'. Any other value adds no filter, so every row
            ' is returned. For example, ValorBusca "Cal" with Nombre matches "Calidad" but not
            ' "Alta calidad".
            Select Case CampoBusca
                Case "Identificador"
                    strSQL &= " AND " & _NombreCampo & " = '" & Replace(ValorBusca, "'", "''") & "'"
                Case "Nombre"
                    strSQL &= " AND Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            End Select
            strSQL &= " ORDER BY " & _CreaOrden(bAlias)
            'Devuelve DataSet
            _SeleccionaBusca = .SeleccionaDB(strSQL, _NombreTabla)
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
    End Function
    ''' <summary>
    ''' Efectúa una selección dummy del DataReader. Cada cosa que requiera algo más especial
    ''' que una simple llamada, debe implementar esto con el contenido de _SeleccionaLlave.
    ''' Objetivo: Rellenar los campos del objeto.
    ''' </summary>    
    Private Sub _SeleccionaProceso()

        Dim ds As DataSet
        Dim dt As DataTable

        ' Fills Nombre from the key lookup. An empty result becomes an error whose message names
        ' the table, key column and ID, so readIndex and other callers see Err instead of a stale
        ' Nombre.
        ds = _SeleccionaLlave()
        If Not _Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' Only the first row is read if several match.
                Nombre = dt.Rows(0).Item("Nombre")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad " & _NombreTabla & " para el " & _NombreCampo & " " & ID
            End If
        End If
        ' dt stays Nothing when the query failed, hence the separate checks before each Dispose.
        If Not ds Is Nothing Then ds.Dispose()
        ds = Nothing
        If Not dt Is Nothing Then dt.Dispose()
        dt = Nothing

    End Sub
    ''' <summary>
    ''' Seleccion 1 (TipoBusqueda.Nombre) yields "Nombre"; 0 or any other integer yields
    ''' "Identificador".
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.Nombre : Return "Nombre"
            Case Else : Return "Identificador"
        End Select
    End Function

    ''' <summary>
    ''' Refills the dropdown with every row ordered by key, using Nombre as each item's text and the
    ''' key as its value. Clear runs only when the query succeeded, so on error the existing items
    ''' stay.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)

        Dim ds As DataSet
        Dim dt As DataTable
        Dim row As DataRow

        With TipoDB("strConnSQL")
            Dim strSQL As String
            strSQL = "SELECT " & _NombreCampo & ", Nombre FROM " & _NombreTabla
            strSQL &= " WHERE 1=1"
            strSQL &= " ORDER BY " & _NombreCampo
            ds = .SeleccionaDB(strSQL, _NombreTabla)
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With

        If Not _Err Then
            dt = ds.Tables(0)
            ComboBox.Items.Clear()
            If dt.Rows.Count > 0 Then
                For Each row In dt.Rows
                    ComboBox.Items.Add(row("Nombre"))
                    ' Setting Value on the item just added pairs the key with the name shown.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = row(_NombreCampo)
                Next
            End If
        End If
        If Not ds Is Nothing Then ds.Dispose()
        ds = Nothing
        If Not dt Is Nothing Then dt.Dispose()
        dt = Nothing

    End Sub
    ''' <summary>
    ''' Works the same as the one-argument overload but can put a Ninguno entry first; change both
    ''' together if the query changes.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList, ByVal bNinguna As Boolean)

        Dim ds As DataSet
        Dim dt As DataTable
        Dim row As DataRow

        With TipoDB("strConnSQL")
            Dim strSQL As String
            strSQL = "SELECT " & _NombreCampo & ", Nombre FROM " & _NombreTabla
            strSQL &= " WHERE 1=1"
            strSQL &= " ORDER BY " & _NombreCampo
            ds = .SeleccionaDB(strSQL, _NombreTabla)
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With

        If Not _Err Then
            dt = ds.Tables(0)
            ComboBox.Items.Clear()
            ' When bNinguna is set, the list starts with a "Ninguno" item whose Value equals its text,
            ' so catalog entries begin at index 1.
            If bNinguna Then ComboBox.Items.Add("Ninguno")
            If dt.Rows.Count > 0 Then
                For Each row In dt.Rows
                    ComboBox.Items.Add(row("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = row(_NombreCampo)
                Next
            End If
        End If
        If Not ds Is Nothing Then ds.Dispose()
        ds = Nothing
        If Not dt Is Nothing Then dt.Dispose()
        dt = Nothing

    End Sub
    ''' <summary>
    ''' ListBox version of the same load; the result table is named "Nombre" here, which does not
    ''' matter because the rows are read through Tables(0).
    ''' </summary>
    Private Sub _CargaListaDB(ByRef ListaBox As ListBox)

        Dim ds As DataSet
        Dim dt As DataTable
        Dim row As DataRow

        With TipoDB("strConnSQL")
            Dim strSQL As String
            strSQL = "SELECT " & _NombreCampo & ", Nombre FROM " & _NombreTabla
            strSQL &= " WHERE 1=1"
            strSQL &= " ORDER BY " & _NombreCampo
            ds = .SeleccionaDB(strSQL, "Nombre")
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With

        If Not _Err Then
            dt = ds.Tables(0)
            ListaBox.Items.Clear()
            If dt.Rows.Count > 0 Then
                For Each row In dt.Rows
                    ListaBox.Items.Add(row("Nombre"))
                    ListaBox.Items(ListaBox.Items.Count - 1).Value = row(_NombreCampo)
                Next
            End If
        End If
        If Not ds Is Nothing Then ds.Dispose()
        ds = Nothing
        If Not dt Is Nothing Then dt.Dispose()
        dt = Nothing

    End Sub
    ''' <summary>
    ''' Crea una cadena SQL con una condición according with OpcionCuenta
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        ' CuentaPorLlave counts the rows that have the current ID; a result above zero means the
        ' key already exists.
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion &= " FROM " & _NombreTabla
                _CreaCuentaCondicion &= " WHERE " & _NombreCampo.ToString & " = '" & Replace(ID, "'", "''") & "'"
        End Select
    End Function
    ''' <summary>
    ''' Obtiene el número de registros según la opción
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim ds As DataSet
        Dim dt As DataTable
        ' The count stays 0 on error or on an empty result, and a NULL count also gives 0 because
        ' Nothing converts to 0 for an Integer.
        Dim nCuenta As Integer = 0

        With TipoDB("strConnSQL")
            Dim strSQL As String
            strSQL &= _CreaCuentaCondicion(OpcionCuenta)
            ds = .SeleccionaDB(strSQL, _NombreTabla)
            ' Error state is copied only on failure, so a successful count leaves any earlier _Err
            ' of this instance unchanged.
            If Not .err Then
                dt = ds.Tables(0)
                If dt.Rows.Count > 0 Then
                    nCuenta = IIf((dt.Rows(0).IsNull("nRegistros")), Nothing, dt.Rows(0).Item("nRegistros"))
                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With

        If Not ds Is Nothing Then ds.Dispose()
        ds = Nothing
        If Not dt Is Nothing Then dt.Dispose()
        dt = Nothing

        ' The Integer count is widened to Double for the return value.
        Return nCuenta

    End Function
#End Region

#Region " Métodos visibles de alta, baja, actualización, selección "
    ''' <summary>
    ''' Callers set ID, and Nombre where needed, before these calls and check Err afterwards.
    ''' </summary>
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
        Return _Selecciona(bAlias)
    End Function
    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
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
    ''' The fixed field list matches the names that _SeleccionaBusca accepts in CampoBusca.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        _ComboBusqueda("Identificador, Nombre", ddlBusqueda)
    End Sub
    ''' <summary>
    ''' Maps the index chosen in the search combo to the field name to put in CampoBusca.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        _CargaComboDB(ComboBox)
    End Sub
    Public Sub CargaComboDB(ByRef ComboBox As DropDownList, ByVal bNinguna As Boolean)
        _CargaComboDB(ComboBox, bNinguna)
    End Sub
    Public Sub CargaListaDB(ByRef ListaBox As ListBox)
        _CargaListaDB(ListaBox)
    End Sub
    ''' <summary>
    ''' Builds a temporary instance for the entity, loads it by key and returns Nombre, or Nothing
    ''' when the lookup fails or finds no row. For example, readIndex("01", Entidad.Filial) queries
    ''' Filial for IDFilial = '01'.
    ''' </summary>
    Public Shared Function readIndex(ByVal _ID As String, ByVal iEntidad As Entidad) As String
        'Devuelve el nombre sabiendo la PK
        Dim _EstadoCalidadStr As New EntidadABCStr_Class(iEntidad)
        _EstadoCalidadStr.ID = _ID
        _EstadoCalidadStr.SeleccionaProceso()
        If Not _EstadoCalidadStr.Err() Then
            Return _EstadoCalidadStr.Nombre
        Else
            Return Nothing
        End If

    End Function
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
#End Region

#Region " Concrecciones de la clase para cada tipo de objeto "
    ''' <summary>
    ''' The Entidad given here fixes the table and key column for the instance's lifetime, and every
    ''' SQL builder except the fixed SeleccionRF query reads them.
    ''' </summary>
    Public Sub New(ByVal iEntidad As Entidad)
        Select Case iEntidad
            Case Entidad.EstadoCalidad
                Me._NombreCampo = "IDEstadoCalidad"
                Me._NombreTabla = "EstadoCalidad"
            Case Entidad.CentroCosto
                Me._NombreCampo = "IDCentroCosto"
                Me._NombreTabla = "CentroCosto"
            Case Entidad.Filial
                Me._NombreCampo = "IDFilial"
                Me._NombreTabla = "Filial"
        End Select
    End Sub
#End Region

End Class
