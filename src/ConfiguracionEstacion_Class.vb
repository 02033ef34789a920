' Maintains the ConfiguracionEstacion rows, one per warehouse and station pair, each holding two
' optional picking priorities and a text setting. The public methods delegate to private ones that
' build SQL text, run it through the late-bound object from TipoDB("strConnSQL"), and copy that
' object's Err and ErrorStr into _Err and _ErrorStr. Setting Comando switches every later
' statement onto that command, so several entities can share one transaction. A caller typically
' sets the key properties, then calls SeleccionaProceso to load the rest, or calls Agrega,
' Modifica or Elimina, and checks _Err afterwards.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Web.Mail
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient


Public Class ConfiguracionEstacion_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Held as Object and passed straight to EjecutaDB and SeleccionaDB, which receive it as an
    ''' extra argument when _EsTransaccion is set.
    ''' </summary>
    Dim _Comando As Object
    ''' <summary>
    ''' Starts False, so statements run on their own until Comando is assigned.
    ''' </summary>
    Dim _EsTransaccion As Boolean = False

    Public Property Comando() As Object
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning any value turns transaction mode on, and nothing in this class turns it
            ' off again, so the instance keeps using Comando for every later call.
            _EsTransaccion = True
        End Set
        Get
            Comando = _Comando
        End Get
    End Property

    Private _IDBodega As Long
    Private _IDEstacion As Long

    Private _IDPrioridadSurtidoEmbarque As Integer
    Private _IDPrioridadSurtidoConsolidado As Integer

    Private _SurtidoConsConEtiqMtra As String

    Private _IDUsuario As String

    ''' <summary>
    ''' The four name fields are filled only by _SeleccionaProceso from the joined tables, which is
    ''' why their properties are read-only.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreEstacion As String
    Private _NombrePrioridadSurtidoEmbarque As String
    Private _NombrePrioridadSurtidoConsolidado As String

    ''' <summary>
    ''' The member names, through ToString, are the search keys that _SeleccionaBusca matches
    ''' against CampoBusca and that ComboBusqueda lists.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDEstacion
        Estacion
        IDPrioridadSurtidoEmbarque
        PrioridadSurtidoEmbarque
        IDPrioridadSurtidoConsolidado
        PrioridadSurtidoConsolidado
        SurtidoConsConEtiqMtra
    End Enum

    Public Property IDBodega() As Long
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDEstacion() As Long
        Get
            IDEstacion = _IDEstacion
        End Get
        Set(ByVal Value As Long)
            _IDEstacion = Value
        End Set
    End Property

    Public Property IDPrioridadSurtidoEmbarque() As Integer
        Get
            IDPrioridadSurtidoEmbarque = _IDPrioridadSurtidoEmbarque
        End Get
        Set(ByVal Value As Integer)
            _IDPrioridadSurtidoEmbarque = Value
        End Set
    End Property

    Public Property IDPrioridadSurtidoConsolidado() As Integer
        Get
            IDPrioridadSurtidoConsolidado = _IDPrioridadSurtidoConsolidado
        End Get
        Set(ByVal Value As Integer)
            _IDPrioridadSurtidoConsolidado = Value
        End Set
    End Property

    Public Property SurtidoConsConEtiqMtra() As String
        Get
            SurtidoConsConEtiqMtra = _SurtidoConsConEtiqMtra
        End Get
        Set(ByVal Value As String)
            _SurtidoConsConEtiqMtra = Value
        End Set
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            NombreBodega = _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreEstacion() As String
        Get
            NombreEstacion = _NombreEstacion
        End Get
    End Property

    Public ReadOnly Property NombrePrioridadSurtidoEmbarque() As String
        Get
            NombrePrioridadSurtidoEmbarque = _NombrePrioridadSurtidoEmbarque
        End Get
    End Property

    Public ReadOnly Property NombrePrioridadSurtidoConsolidado() As String
        Get
            NombrePrioridadSurtidoConsolidado = _NombrePrioridadSurtidoConsolidado
        End Get
    End Property

    Public Property IDUsuario() As String
        Get
            IDUsuario = _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Private Sub _Agrega()
        ' The same steps appear in each data method: build the command text, run it with or
        ' without Comando, then copy the outcome into _Err and _ErrorStr.
        Dim DB As Object = TipoDB("strConnSQL")
        Dim Cmd As String
        Cmd = "INSERT INTO ConfiguracionEstacion (IDBodega,IDEstacion,"
        Cmd = Cmd & " IDPrioridadSurtidoEmbarque,IDPrioridadSurtidoConsolidado,"
        Cmd = Cmd & " SurtidoConsConEtiqMtra)"
        Cmd = Cmd & " VALUES ("
        Cmd = Cmd & IDBodega.ToString & ","
        Cmd = Cmd & IDEstacion.ToString & ","
        ' A priority of zero is stored as NULL, so zero means "none": 0 becomes NULL and 3 becomes
        ' 3 in the VALUES list.
        Cmd = Cmd & IIf(IDPrioridadSurtidoEmbarque = 0, "NULL", IDPrioridadSurtidoEmbarque.ToString) & ","
        Cmd = Cmd & IIf(IDPrioridadSurtidoConsolidado = 0, "NULL", IDPrioridadSurtidoConsolidado.ToString) & ",'"
        ' Doubling single quotes keeps the text inside its SQL literal; O'Neil is written as
        ' 'O''Neil'.
        Cmd = Cmd & Replace(SurtidoConsConEtiqMtra, "'", "''") & "')"

        If _EsTransaccion Then
            DB.EjecutaDB(Cmd, Comando)
        Else
            DB.EjecutaDB(Cmd)
        End If

        ' Copied after every run, so a caller sees the result of the most recent statement only.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Builds the ORDER BY from CampoOrdena, a column or a comma list of columns, by bracketing
    ''' each dotted part and doubling any "]". For example, "CE.IDBodega,CE.IDEstacion" becomes
    ''' "[CE].[IDBodega], [CE].[IDEstacion]".
    ''' </summary>
    Private Function _OrdenSql() As String
        Dim Columnas() As String = CStr(CampoOrdena).Split(","c)
        For c As Integer = 0 To Columnas.Length - 1
            Dim Partes() As String = Columnas(c).Split("."c)
            For i As Integer = 0 To Partes.Length - 1
                Partes(i) = "[" & Replace(Trim(Partes(i)), "]", "]]") & "]"
            Next
            Columnas(c) = String.Join(".", Partes)
        Next
        ' Only a direction starting with DESC, in any case and after trimming, sorts descending;
        ' "desc" and "Descendente" give DESC, while any other value, such as "ASC" or "x", gives
        ' ASC.
        Dim Direccion As String = IIf(UCase(Trim(CStr(TipoOrdena))).StartsWith("DESC"), "DESC", "ASC")
        Return " ORDER BY " & String.Join(", ", Columnas) & " " & Direccion
    End Function

    Private Sub _Elimina()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim Cmd As String
        Cmd = "DELETE FROM ConfiguracionEstacion"
        ' The row is identified by both IDBodega and IDEstacion; either one alone would match
        ' stations from other warehouses.
        Cmd = Cmd & " WHERE IDBodega = " & IDBodega.ToString
        Cmd = Cmd & " AND IDEstacion = " & IDEstacion.ToString
        If _EsTransaccion Then
            DB.EjecutaDB(Cmd, Comando)
        Else
            DB.EjecutaDB(Cmd)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim Cmd As String
        Cmd = "UPDATE ConfiguracionEstacion SET "
        ' Uses the same zero-to-NULL rule as _Agrega, so a priority loaded as NULL and saved
        ' unchanged is written back as NULL.
        Cmd = Cmd & " IDPrioridadSurtidoEmbarque = " & IIf(IDPrioridadSurtidoEmbarque = 0, "NULL", IDPrioridadSurtidoEmbarque.ToString) & ","
        Cmd = Cmd & " IDPrioridadSurtidoConsolidado = " & IIf(IDPrioridadSurtidoConsolidado = 0, "NULL", IDPrioridadSurtidoConsolidado.ToString) & ","
        Cmd = Cmd & " SurtidoConsConEtiqMtra = '" & Replace(SurtidoConsConEtiqMtra, "'", "''") & "'"

        ' The key columns are only used in the WHERE clause and are never updated, so this method
        ' cannot move a row to another warehouse or station.
        Cmd = Cmd & " WHERE IDBodega = " & IDBodega.ToString
        Cmd = Cmd & " AND IDEstacion = " & IDEstacion.ToString
        If _EsTransaccion Then
            DB.EjecutaDB(Cmd, Comando)
        Else
            DB.EjecutaDB(Cmd)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        Call CadenaOuter()

        Dim DB As Object = TipoDB("strConnSQL")
        Dim Cmd As String

        ' The inner joins drop configuration rows whose warehouse or station has no match. The
        ' left outer joins keep rows with no priority and return NULL for those priority names.
        Cmd = "SELECT CE.IDBodega, B.Nombre AS NombreBodega, CE.IDEstacion, E.Nombre AS NombreEstacion, CE.IDPrioridadSurtidoEmbarque, "
        Cmd = Cmd & " PSE.Nombre AS NombrePrioridadSurtidoEmbarque, CE.IDPrioridadSurtidoConsolidado, PSC.Nombre AS NombrePrioridadSurtidoConsolidado, "
        Cmd = Cmd & " CE.SurtidoConsConEtiqMtra"
        Cmd = Cmd & " FROM ConfiguracionEstacion AS CE INNER JOIN"
        Cmd = Cmd & " Bodega AS B ON CE.IDBodega = B.IDBodega INNER JOIN"
        Cmd = Cmd & " Estacion AS E ON CE.IDBodega = E.IDBodega AND CE.IDEstacion = E.IDEstacion LEFT OUTER JOIN"
        Cmd = Cmd & " PrioridadSurtido AS PSE ON CE.IDPrioridadSurtidoEmbarque = PSE.IDPrioridadSurtido LEFT OUTER JOIN"
        Cmd = Cmd & " PrioridadSurtido AS PSC ON CE.IDPrioridadSurtidoConsolidado = PSC.IDPrioridadSurtido"

        ' Limits the list to warehouses that UsuarioBodegaCompania links to IDUsuario; a user with
        ' no links gets an empty result.
        Cmd = Cmd & " WHERE CE.IDBodega in (SELECT IDBodega "
        Cmd = Cmd & " FROM UsuarioBodegaCompania "
        Cmd = Cmd & " WHERE IDUsuario = " & "'" & Replace(IDUsuario, "'", "''") & "')"


        ' Without both a sort field and a direction, the list falls back to warehouse order;
        ' otherwise _OrdenSql builds the bracketed clause.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cmd = Cmd & " ORDER BY CE.IDBodega"
        Else
            Cmd = Cmd & _OrdenSql()
        End If

        If _EsTransaccion Then
            ' The DataSet table is named ConfiguracionEstacion whichever branch runs.
            _Selecciona = DB.SeleccionaDB(Cmd, "ConfiguracionEstacion", Comando)
        Else
            _Selecciona = DB.SeleccionaDB(Cmd, "ConfiguracionEstacion")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Function

    ''' <summary>
    ''' Uses the same joins as _Selecciona but filters by the exact key with no user filter and no
    ''' ORDER BY, so it returns at most the one configured pair.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim Cmd As String
        Cmd = "SELECT  CE.IDBodega, B.Nombre AS NombreBodega, CE.IDEstacion, E.Nombre AS NombreEstacion, CE.IDPrioridadSurtidoEmbarque, "
        Cmd = Cmd & " PSE.Nombre AS NombrePrioridadSurtidoEmbarque, CE.IDPrioridadSurtidoConsolidado, PSC.Nombre AS NombrePrioridadSurtidoConsolidado, "
        Cmd = Cmd & " CE.SurtidoConsConEtiqMtra"
        Cmd = Cmd & " FROM ConfiguracionEstacion AS CE INNER JOIN"
        Cmd = Cmd & " Bodega AS B ON CE.IDBodega = B.IDBodega INNER JOIN"
        Cmd = Cmd & " Estacion AS E ON CE.IDBodega = E.IDBodega AND CE.IDEstacion = E.IDEstacion LEFT OUTER JOIN"
        Cmd = Cmd & " PrioridadSurtido AS PSE ON CE.IDPrioridadSurtidoEmbarque = PSE.IDPrioridadSurtido LEFT OUTER JOIN"
        Cmd = Cmd & " PrioridadSurtido AS PSC ON CE.IDPrioridadSurtidoConsolidado = PSC.IDPrioridadSurtido"


        Cmd = Cmd & " WHERE CE.IDBodega = " & IDBodega.ToString
        Cmd = Cmd & " AND CE.IDEstacion = " & IDEstacion.ToString

        If _EsTransaccion Then
            _SeleccionaLlave = DB.SeleccionaDB(Cmd, "ConfiguracionEstacion", Comando)
        Else
            _SeleccionaLlave = DB.SeleccionaDB(Cmd, "ConfiguracionEstacion")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function

    Private Function _SeleccionaBusca() As DataSet
        Call CadenaOuter()

        Dim DB As Object = TipoDB("strConnSQL")
        Dim Cmd As String

        Cmd = "SELECT CE.IDBodega, B.Nombre AS NombreBodega, CE.IDEstacion, E.Nombre AS NombreEstacion, CE.IDPrioridadSurtidoEmbarque, "
        Cmd = Cmd & " PSE.Nombre AS NombrePrioridadSurtidoEmbarque, CE.IDPrioridadSurtidoConsolidado, PSC.Nombre AS NombrePrioridadSurtidoConsolidado, "
        Cmd = Cmd & " CE.SurtidoConsConEtiqMtra"
        Cmd = Cmd & " FROM ConfiguracionEstacion AS CE INNER JOIN"
        Cmd = Cmd & " Bodega AS B ON CE.IDBodega = B.IDBodega INNER JOIN"
        Cmd = Cmd & " Estacion AS E ON CE.IDBodega = E.IDBodega AND CE.IDEstacion = E.IDEstacion LEFT OUTER JOIN"
        Cmd = Cmd & " PrioridadSurtido AS PSE ON CE.IDPrioridadSurtidoEmbarque = PSE.IDPrioridadSurtido LEFT OUTER JOIN"
        Cmd = Cmd & " PrioridadSurtido AS PSC ON CE.IDPrioridadSurtidoConsolidado = PSC.IDPrioridadSurtido"


        Cmd = Cmd & " WHERE CE.IDBodega in (SELECT IDBodega "
        Cmd = Cmd & " FROM UsuarioBodegaCompania "
        Cmd = Cmd & " WHERE IDUsuario = " & "'" & Replace(IDUsuario, "'", "''") & "')"

        ' CampoBusca is compared with enum names such as "IDBodega" or "Estacion". A value
        ' matching no case adds no filter, so the query returns the user's whole list.
        Select Case CampoBusca
            Case TipoBusqueda.IDBodega.ToString
                ' Val reads the leading number, so "12abc" becomes 12 and "abc" becomes 0.
                Cmd = Cmd & " AND CE.IDBodega = " & Val(ValorBusca)
            Case TipoBusqueda.Bodega.ToString
                ' Name searches are prefix matches: ValorBusca "Nor" becomes LIKE 'Nor%'.
                Cmd = Cmd & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDEstacion.ToString
                Cmd = Cmd & " AND CE.IDEstacion = " & Val(ValorBusca)
            Case TipoBusqueda.Estacion.ToString
                Cmd = Cmd & " AND E.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDPrioridadSurtidoEmbarque.ToString
                Cmd = Cmd & " AND CE.IDPrioridadSurtidoEmbarque = " & Val(ValorBusca)
            Case TipoBusqueda.PrioridadSurtidoEmbarque.ToString
                Cmd = Cmd & " AND PSE.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDPrioridadSurtidoConsolidado.ToString
                Cmd = Cmd & " AND CE.IDPrioridadSurtidoConsolidado = " & Val(ValorBusca)
            Case TipoBusqueda.PrioridadSurtidoConsolidado.ToString
                Cmd = Cmd & " AND PSC.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.SurtidoConsConEtiqMtra.ToString
                ' This column is left unqualified; among the joined tables only CE has it.
                Cmd = Cmd & " AND SurtidoConsConEtiqMtra LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cmd = Cmd & " ORDER BY CE.IDBodega"
        Else
            Cmd = Cmd & _OrdenSql()
        End If

        If _EsTransaccion Then
            _SeleccionaBusca = DB.SeleccionaDB(Cmd, "ConfiguracionEstacion", Comando)
        Else
            _SeleccionaBusca = DB.SeleccionaDB(Cmd, "ConfiguracionEstacion")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function

    Private Sub _SeleccionaProceso()
        Dim ds As DataSet
        Dim dt As DataTable

        ' The key comes from IDBodega and IDEstacion, which must be set before the call.
        ds = _SeleccionaLlave()

        ' On a failed query the properties keep their earlier values.
        If Not _Err Then
            dt = ds.Tables(0)

            If dt.Rows.Count > 0 Then
                ' The row fills the public properties, and the name fields are read-only, so this
                ' method is the only way they get values.
                IDBodega = dt.Rows(0).Item("IDBodega")
                _NombreBodega = dt.Rows(0).Item("NombreBodega")
                IDEstacion = dt.Rows(0).Item("IDEstacion")
                _NombreEstacion = dt.Rows(0).Item("NombreEstacion")
                ' A NULL priority becomes Nothing, which is 0 for an Integer, and that matches the
                ' zero-means-NULL rule that Agrega and Modifica use.
                IDPrioridadSurtidoEmbarque = IIf(dt.Rows(0).IsNull("IDPrioridadSurtidoEmbarque"), Nothing, dt.Rows(0).Item("IDPrioridadSurtidoEmbarque"))
                _NombrePrioridadSurtidoEmbarque = IIf(dt.Rows(0).IsNull("NombrePrioridadSurtidoEmbarque"), Nothing, dt.Rows(0).Item("NombrePrioridadSurtidoEmbarque"))
                IDPrioridadSurtidoConsolidado = IIf(dt.Rows(0).IsNull("IDPrioridadSurtidoConsolidado"), Nothing, dt.Rows(0).Item("IDPrioridadSurtidoConsolidado"))
                _NombrePrioridadSurtidoConsolidado = IIf(dt.Rows(0).IsNull("NombrePrioridadSurtidoConsolidado"), Nothing, dt.Rows(0).Item("NombrePrioridadSurtidoConsolidado"))
                SurtidoConsConEtiqMtra = dt.Rows(0).Item("SurtidoConsConEtiqMtra")
            Else
                ' An empty result is reported as an error with the key appended; IDBodega 3 and
                ' IDEstacion 7 end the message with "3,7".
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionEstacion para el IDBodega,IDEstacion " & IDBodega.ToString
                _ErrorStr += "," & IDEstacion.ToString
            End If
        End If

        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not (dt Is Nothing) Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The public methods only delegate to their private versions, so the behaviour described on
    ''' each private method applies here.
    ''' </summary>
    Public Sub Agrega()
        Call _Agrega()
    End Sub

    Public Sub Elimina()
        Call _Elimina()
    End Sub

    Public Sub Modifica()
        Call _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function


    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso()
        Call _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' The list order and spelling match the TipoBusqueda names, so a selected entry hits a case in
    ''' _SeleccionaBusca. ddlBusqueda is passed on as given to _ComboBusqueda.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        Dim Busqueda As String

        Busqueda = "IDBodega,Bodega,IDEstacion,Estacion,"
        Busqueda += "IDPrioridadSurtidoEmbarque,PrioridadSurtidoEmbarque,"
        Busqueda += "IDPrioridadSurtidoConsolidado,PrioridadSurtidoConsolidado,"
        Busqueda += "SurtidoConsConEtiqMtra"
        Call _ComboBusqueda(Busqueda, ddlBusqueda)
    End Sub

End Class
