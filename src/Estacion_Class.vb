' Reads and writes rows of an Estacion table, each keyed by the pair IDBodega and IDEstacion and
' joined to Bodega for the warehouse name, and fills web dropdowns and list boxes with them.
' Callers set the key and Nombre properties first, then call a public method, which forwards to a
' private one that builds SQL text by concatenation and runs it through the object returned by
' TipoDB("strConnSQL"). Each data method copies that object's Err and ErrorStr into _Err and
' _ErrorStr, so callers check Err after the call, the way readIndex does. Option Strict Off lets
' those calls bind late on a plain Object and lets Long arguments convert implicitly to the
' Integer properties.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports System.Data.SqlClient

Public Class Estacion_Class
    Inherits EntidadGenerica_Class

#Region "Declaraciones"

    Private _IDBodega As Integer
    Private _IDEstacion As Integer
    Private _Nombre As String
    ''' <summary>
    ''' Filled only by _SeleccionaProceso from the joined Bodega row, which is why its property has
    ''' no setter.
    ''' </summary>
    Private _NombreBodega As String

    ''' <summary>
    ''' Each value is the position of a field name in the non-alias list that ComboBusqueda passes
    ''' to _ComboBusqueda, and _ComboSeleccion maps the position back to the name that
    ''' _SeleccionaBusca recognizes in CampoBusca.
    ''' </summary>
    Private Enum TipoBusqueda
        [IDBodega] = 0
        [Bodega] = 1
        [IDEstacion] = 2
        [Nombre] = 3
    End Enum

    ''' <summary>
    ''' Positions in the shorter alias list, "IDEstacion,Nombre", so index 1 means Nombre here but
    ''' Bodega in TipoBusqueda.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        [IDEstacion] = 0
        [Nombre] = 1
    End Enum

#End Region

#Region "Propiedades"

    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDEstacion() As Integer
        Get
            Return _IDEstacion
        End Get
        Set(ByVal Value As Integer)
            _IDEstacion = Value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

#End Region

#Region "Metodos de Acceso a Datos"

    Private Sub _Agrega()
        Dim objObjeto As Object
        Dim strSQL As String

        objObjeto = TipoDB("strConnSQL")

        strSQL = "INSERT INTO Estacion(IDBodega, IDEstacion, Nombre)"
        ' Keys go in as bare numbers, and apostrophes in Nombre are doubled so that O'Neil is sent
        ' as 'O''Neil' and stays inside the string literal.
        strSQL += " VALUES (" & IDBodega.ToString & "," & IDEstacion.ToString & ",'" & Replace(Nombre, "'", "''") & "')"
        objObjeto.EjecutaDB(strSQL)
        _Err = objObjeto.Err
        _ErrorStr = objObjeto.ErrorStr

    End Sub


    Private Sub _Elimina()
        Dim objObjeto As Object
        Dim strSQL As String

        objObjeto = TipoDB("strConnSQL")

        strSQL = "DELETE FROM Estacion"
        ' Both key parts are required because _Maximo numbers stations within each warehouse, so
        ' an IDEstacion alone can occur under several IDBodega values.
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        strSQL += " AND IDEstacion = " & IDEstacion.ToString
        objObjeto.EjecutaDB(strSQL)
        _Err = objObjeto.Err
        _ErrorStr = objObjeto.ErrorStr

    End Sub


    Private Sub _Modifica()
        Dim objObjeto As Object
        Dim strSQL As String

        objObjeto = TipoDB("strConnSQL")

        strSQL = "UPDATE Estacion"
        ' Only Nombre is rewritten; the two key columns only locate the row and cannot be changed
        ' here.
        strSQL += " SET Nombre = '" & Replace(Nombre, "'", "''") & "'"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        strSQL += " AND IDEstacion = " & IDEstacion.ToString
        objObjeto.EjecutaDB(strSQL)
        _Err = objObjeto.Err
        _ErrorStr = objObjeto.ErrorStr

    End Sub


    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim objObjeto As Object
        Dim dsDatos As DataSet
        Dim strSQL As String

        objObjeto = TipoDB("strConnSQL")

        strSQL = "SELECT E.IDBodega, B.Nombre AS NombreBodega, IDEstacion"
        ' With bAlias the station number comes back in a column named Identificador instead of
        ' IDEstacion.
        If bAlias Then
            strSQL += " AS Identificador"
        End If
        strSQL += " ,E.Nombre"
        strSQL += " FROM Estacion AS E INNER JOIN Bodega AS B ON E.IDBodega = B.IDBodega"
        ' An IDBodega of 0 means no warehouse filter. The condition joins the ON clause, and
        ' because the join is inner, stations of other warehouses are dropped just as a WHERE
        ' would drop them.
        If IDBodega <> 0 Then
            strSQL += " AND E.IDBodega = " & IDBodega.ToString
        End If

        ' CampoOrdena and TipoOrdena must already hold a column and a direction, such as E.Nombre
        ' and ASC, or the ORDER BY clause is left incomplete.
        strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena

        dsDatos = objObjeto.SeleccionaDB(strSQL, "Estacion")
        _Err = objObjeto.Err
        _ErrorStr = objObjeto.ErrorStr

        Return dsDatos

    End Function


    Private Function _SeleccionaLlave() As DataSet
        Dim objObjeto As Object
        Dim dsSeleccion As DataSet
        Dim strSQL As String

        objObjeto = TipoDB("strConnSQL")

        strSQL = "SELECT E.IDBodega, B.Nombre AS NombreBodega, E.IDEstacion, E.Nombre"
        strSQL += " FROM Estacion AS E INNER JOIN Bodega AS B ON E.IDBodega = B.IDBodega"
        ' Exact lookup on both key parts; _SeleccionaProceso relies on this to load one station.
        strSQL += " WHERE E.IDBodega = " & IDBodega.ToString
        strSQL += " AND IDEstacion = " & IDEstacion.ToString
        dsSeleccion = objObjeto.SeleccionaDB(strSQL, "Estacion")
        _Err = objObjeto.Err
        _ErrorStr = objObjeto.ErrorStr

        Return dsSeleccion

    End Function


    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim objObjeto As Object
        Dim dsDatos As DataSet
        Dim strSQL As String

        objObjeto = TipoDB("strConnSQL")

        strSQL = "SELECT E.IDBodega, B.Nombre AS NombreBodega, IDEstacion"
        If bAlias Then
            strSQL += " AS Identificador"
        End If
        strSQL += " ,E.Nombre"
        strSQL += " FROM Estacion AS E INNER JOIN Bodega AS B ON E.IDBodega = B.IDBodega"
        ' The always-true condition lets each optional filter below begin with AND without
        ' tracking whether it is the first.
        strSQL += " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL += " AND E.IDBodega = " & IDBodega.ToString
        End If
        ' CampoBusca holds one of the names returned by _ComboSeleccion; any other value adds no
        ' search condition and leaves only the warehouse filter.
        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads only leading digits, so "12abc" searches for 12 and "abc" for 0.
                strSQL += " AND E.IDBodega = " & Val(ValorBusca).ToString
            Case "Bodega"
                ' Prefix match: ValorBusca "Nor" finds every warehouse whose name begins with Nor.
                strSQL += " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEstacion"
                strSQL += " AND IDEstacion = " & Val(ValorBusca).ToString
            Case "Nombre"
                strSQL += " AND E.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena

        dsDatos = objObjeto.SeleccionaDB(strSQL, "Estacion")
        _Err = objObjeto.Err
        _ErrorStr = objObjeto.ErrorStr

        Return dsDatos

    End Function


    Private Sub _SeleccionaProceso()
        Dim Tabla As DataTable
        Dim DS As DataSet

        ' Loads the row for the current key and copies its columns into the properties. The
        ' message branch runs when the query succeeds but finds nothing.
        DS = _SeleccionaLlave()
        If Not _Err Then
            Tabla = DS.Tables(0)
            If Tabla.Rows.Count > 0 Then
                IDBodega = Ctype(Tabla.Rows(0).Item("IDBodega"),Integer)
                _NombreBodega = Ctype(Tabla.Rows(0).Item("NombreBodega"),String)
                IDEstacion = ctype(Tabla.Rows(0).Item("IDEstacion"),Integer)
                Nombre = Ctype(Tabla.Rows(0).Item("Nombre"),String)
            Else
                ' An empty result is reported like a database failure, so callers can test Err
                ' alone.
                _Err = True
                _ErrorStr = "Falta información en la entidad Estacion para " & _
                            "el IDBodega " & IDBodega.ToString & " y " & _
                            "para el IDEstacion " & IDEstacion.ToString
            End If
        End If

        ' Tabla stays Nothing when the query failed, so its cleanup below is skipped in that case.
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If

    End Sub


    Private Function _Maximo() As Long
        Dim objObjeto As Object
        Dim strSQL As String

        objObjeto = TipoDB("strConnSQL")

        strSQL = "SELECT Max(IDEstacion) FROM Estacion"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        ' Returns the highest IDEstacion within the current IDBodega. Val turns the returned value
        ' into a number, and text that does not start with digits gives 0.
        _Maximo = Val(CStr(objObjeto.CampoDB(strSQL)))
        _Err = objObjeto.Err
        _ErrorStr = objObjeto.ErrorStr

    End Function


    ''' <summary>
    ''' Turns a dropdown position back into a search field name; a position outside the chosen enum
    ''' returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ' Para que aparezcan en el Combo de selección

        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusqueda.IDBodega
                    Return "IDBodega"
                Case TipoBusqueda.Bodega
                    Return "Bodega"
                Case TipoBusqueda.IDEstacion
                    Return "IDEstacion"
                Case TipoBusqueda.Nombre
                    Return "Nombre"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDEstacion
                    Return "IDEstacion"
                Case TipoBusquedaAlias.Nombre
                    Return "Nombre"
            End Select
        End If

    End Function


    Private Sub _CargaComboDB(ByRef ComboBox As WebControls.DropDownList)
        Dim Tabla As DataTable
        Dim DS As DataSet
        Dim Fila As DataRow
        Dim objObjeto As Object
        Dim strSQL As String

        objObjeto = TipoDB("strConnSQL")

        strSQL = "SELECT IDBodega, IDEstacion, Nombre FROM Estacion"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        strSQL += " ORDER BY IDBodega, IDEstacion"
        DS = objObjeto.SeleccionaDB(strSQL, "Estacion")
        _Err = objObjeto.Err
        _ErrorStr = objObjeto.ErrorStr
        If Not _Err Then
            Tabla = DS.Tables(0)
            ' The control is cleared only after a successful query, so a failed query leaves its
            ' earlier items in place.
            ComboBox.Items.Clear()
            If Tabla.Rows.Count > 0 Then
                For Each Fila In Tabla.Rows
                    ' The item text is the station name and its Value is IDEstacion as text, so
                    ' the selected Value can be assigned back to IDEstacion.
                    ComboBox.Items.Add(Fila.Item("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = ctype(Fila.Item("IDEstacion"),String)
                Next
            End If
        End If

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Mirrors _CargaComboDB for a ListBox, with the same query, the same clearing rule and the
    ''' same text and value mapping.
    ''' </summary>
    Private Sub _CargaListaDB(ByRef ListaBox As WebControls.ListBox)
        Dim Tabla As DataTable
        Dim DS As DataSet
        Dim Fila As DataRow
        Dim objObjeto As Object
        Dim strSQL As String

        objObjeto = TipoDB("strConnSQL")

        strSQL = "SELECT IDBodega, IDEstacion, Nombre FROM Estacion"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        strSQL += " ORDER BY IDBodega, IDEstacion"
        DS = objObjeto.SeleccionaDB(strSQL, "Estacion")
        _Err = objObjeto.Err
        _ErrorStr = objObjeto.ErrorStr
        If Not _Err Then
            Tabla = DS.Tables(0)
            ListaBox.Items.Clear()
            If Tabla.Rows.Count > 0 Then
                For Each Fila In Tabla.Rows
                    ListaBox.Items.Add(Fila.Item("Nombre"))
                    ListaBox.Items(ListaBox.Items.Count - 1).Value = ctype(Fila.Item("IDEstacion"),String)
                Next
            End If
        End If

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If

    End Sub

#End Region

#Region "Metodos Publicos"

    ''' <summary>
    ''' Each public method only forwards to its private counterpart and adds no checks of its own.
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

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If Not bAlias Then
            ' The order of these names must match TipoBusqueda, so position 2 selected in the
            ' dropdown becomes "IDEstacion" through _ComboSeleccion.
            _ComboBusqueda("IDBodega, Bodega, IDEstacion, Nombre", ddlBusqueda)
        Else
            _ComboBusqueda("IDEstacion,Nombre", ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    Public Sub CargaListaDB(ByRef ListaBox As WebControls.ListBox)
        _CargaListaDB(ListaBox)
    End Sub

    ''' <summary>
    ''' Looks up one station name without a caller-held instance. Long arguments outside the Integer
    ''' range raise an OverflowException when they are assigned to the properties. Returns Nothing
    ''' when the query fails or no row matches.
    ''' </summary>
    Public Shared Function readIndex(ByVal _IDBodega As Long, ByVal _IDEstacion As Long) As String
        Dim objEstacion As New Estacion_Class
        objEstacion.IDBodega = _IDBodega
        objEstacion.IDEstacion = _IDEstacion
        objEstacion.SeleccionaProceso()
        If Not objEstacion.Err Then
            Return objEstacion.Nombre
        Else
            Return Nothing
        End If
    End Function
#End Region

End Class
