' Maps one row of the Bascula table, keyed by IDBodega and IDBascula, to properties and builds SQL
' text from them for insert, delete, update and single-row lookup, and fills a DropDownList with
' the Bascula rows of one IDBodega. Each operation gets a database object from
' TipoDB("strConnSQL"), runs the statement and copies that object's Err and ErrorStr into the
' inherited _Err and _ErrorStr, so callers check those after every call. Set the key properties
' before calling any operation. Assigning Comando first routes writes through that command, while
' reads never use it.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Bascula_Class
    Inherits ErrorGenerica_Class

#Region "Declaraciones"
    ''' <summary>
    ''' Command handed to EjecutaDB for writes once _EsTransaccion is set; it is held as Object and
    ''' never inspected here.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False so writes run standalone until the Comando setter turns it on.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Integer
    Private _IDBascula As Integer
    Private _Nombre As String
    Private _Peso As Double
#End Region

#Region "Propiedades"
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Any assignment, even Nothing, makes Agrega, Elimina and Modifica run through this command
            ' from then on. The flag is never cleared.
            _EsTransaccion = True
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
    Public Property IDBascula() As Integer
        Get
            Return _IDBascula
        End Get
        Set(ByVal value As Integer)
            _IDBascula = value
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
    Public Property Peso() As Double
        Get
            Return _Peso
        End Get
        Set(ByVal value As Double)
            _Peso = value
        End Set
    End Property
#End Region

#Region "Implementacion de metodos"
    Private Sub _Agrega()
        Dim fDB As Object
        Dim strSQL As String

        fDB = TipoDB("strConnSQL")
        ' Only Nothing is refused, so an empty Nombre passes and is inserted as ''. On refusal no
        ' SQL runs and _Err stays True.
        If Nombre Is Nothing Then
            _Err = True
            _ErrorStr = "Falta información en la entidad Bascula para la Bascula " + IDBascula.ToString
            Exit Sub
        End If
        strSQL = "INSERT INTO Bascula(IDBodega, IDBascula, Nombre, Peso)"
        strSQL = strSQL & " VALUES (" & IDBodega.ToString & "," & IDBascula.ToString
        ' Quotes in Nombre are doubled so the literal stays intact, e.g. Norte's becomes
        ' 'Norte''s'; the numeric values are appended as their text.
        strSQL = strSQL & ",'" & Nombre.ToString.Replace("'", "''") & "'," & Peso.ToString & ")"
        ' With a Comando the statement runs on the caller's command; otherwise EjecutaDB receives
        ' only the SQL. Elimina and Modifica choose the same way.
        If _EsTransaccion = True Then
            With fDB
                .EjecutaDB(strSQL, Comando)
            End With
        Else
            With fDB
                .EjecutaDB(strSQL)
            End With
        End If
        ' Overwrites any earlier error state, so after the call _Err reflects only this statement.
        _Err = fDB.Err
        _ErrorStr = fDB.ErrorStr
    End Sub
    Private Sub _Elimina()
        Dim fDB As Object
        Dim strSQL As String

        fDB = TipoDB("strConnSQL")
        ' Deletes by both key columns, so only rows matching IDBodega and IDBascula together are
        ' removed.
        strSQL = "DELETE FROM Bascula"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDBascula = " & IDBascula.ToString
        If _EsTransaccion = True Then
            With fDB
                .EjecutaDB(strSQL, Comando)
            End With
        Else
            With fDB
                .EjecutaDB(strSQL)
            End With
        End If
        _Err = fDB.Err
        _ErrorStr = fDB.ErrorStr
    End Sub
    Private Sub _Modifica()
        Dim fDB As Object
        Dim strSQL As String
        Dim strSeparador As String = " "

        fDB = TipoDB("strConnSQL")
        strSQL = "UPDATE Bascula SET"
        ' Comparing a String with Nothing treats Nothing and "" alike, so an empty Nombre leaves
        ' the column unchanged; the separator becomes a comma only when Nombre was written.
        If Nombre <> Nothing Then
            strSQL = strSQL & " Nombre = '" & Nombre.ToString.Replace("'", "''") & "'"
            strSeparador = ", "
        End If
        ' For a Double, Nothing is 0, so a Peso of 0 is never written. E.g. Nombre "" with Peso
        ' 12.5 gives SET Peso = 12.5, and Nombre "A" with Peso 12.5 gives SET Nombre = 'A', Peso =
        ' 12.5.
        If Peso <> Nothing Then
            strSQL = strSQL & strSeparador & "Peso = " & Peso.ToString
        End If
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDBascula = " & IDBascula.ToString
        If _EsTransaccion = True Then
            With fDB
                .EjecutaDB(strSQL, Comando)
            End With
        Else
            With fDB
                .EjecutaDB(strSQL)
            End With
        End If
        _Err = fDB.Err
        _ErrorStr = fDB.ErrorStr
    End Sub
    Private Function _SeleccionaLlave() As DataSet
        Dim fDB As Object
        Dim strSQL As String
        Dim dsCursor As DataSet

        fDB = TipoDB("strConnSQL")
        strSQL = "SELECT IDBodega,IDBascula,Nombre,Peso "
        ' NOLOCK lets SQL Server read without taking shared locks, and this read ignores Comando
        ' even when a transaction is set.
        strSQL = strSQL & " FROM Bascula WITH (NOLOCK)"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & "   AND IDBascula = " & IDBascula.ToString
        With fDB
            dsCursor = .SeleccionaDB(strSQL, "Bascula")
        End With
        _Err = fDB.Err
        _ErrorStr = fDB.ErrorStr
        _SeleccionaLlave = dsCursor
    End Function
    Private Sub _SeleccionaProceso()
        Dim dsCursor As DataSet = Nothing
        Dim dtDatos As DataTable = Nothing
        dsCursor = _SeleccionaLlave()
        ' Only on success is the first row copied into the properties, replacing the key values
        ' with those the database returned.
        If _Err = False Then
            dtDatos = dsCursor.Tables(0)
            If dtDatos.Rows.Count > 0 Then
                IDBodega = CInt(dtDatos.Rows(0)("IDBodega"))
                IDBascula = CInt(dtDatos.Rows(0)("IDBascula"))
                Nombre = CStr(dtDatos.Rows(0)("Nombre"))
                Peso = CDbl(dtDatos.Rows(0)("Peso"))
            Else
                ' A key with no matching row is reported as an error, with the same message Agrega
                ' uses.
                _Err = True
                _ErrorStr = "Falta información en la entidad Bascula para la Bascula " + IDBascula.ToString
            End If
        End If
        ' The DataSet and its table are disposed whether the lookup succeeded or failed.
        If dsCursor IsNot Nothing Then
            dsCursor.Dispose()
            dsCursor = Nothing
        End If
        If dtDatos IsNot Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If
    End Sub
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim fDB As Object
        Dim strSQL As String
        Dim dsCursor As DataSet
        Dim dtDatos As DataTable = Nothing
        Dim drRenglon As DataRow
        fDB = TipoDB("strConnSQL")
        ' Lists only the Bascula rows of the current IDBodega, ordered by IDBascula, so the combo
        ' order follows the ID.
        strSQL = "SELECT IDBascula, Nombre FROM Bascula"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " ORDER BY IDBascula"
        With fDB
            dsCursor = .SeleccionaDB(strSQL, "Bascula")
        End With
        _Err = fDB.Err
        _ErrorStr = fDB.ErrorStr
        If _Err = False Then
            dtDatos = dsCursor.Tables(0)
            ' Items are cleared only after a successful query; on error the list keeps its
            ' previous entries.
            ComboBox.Items.Clear()
            If dtDatos.Rows.Count > 0 Then
                For Each drRenglon In dtDatos.Rows
                    ' Each item shows Nombre and carries IDBascula as its Value, set on the item
                    ' just added.
                    ComboBox.Items.Add(drRenglon("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CStr(drRenglon("IDBascula"))
                Next
            End If
        End If
        If dsCursor IsNot Nothing Then
            dsCursor.Dispose()
            dsCursor = Nothing
        End If
        If dtDatos IsNot Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If
    End Sub
#End Region

#Region "Constructores y destructores"
#End Region

#Region "Implementacion de la interface del objeto"
    ''' <summary>
    ''' The public methods forward straight to the private implementations with no extra checks.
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
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        _CargaComboDB(ComboBox)
    End Sub
#End Region

End Class
