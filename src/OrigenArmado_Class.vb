' Keeps the Armado table, which pairs an integer IDArmado with a string IDOrigen. Public methods
' call private ones that build SQL from the two properties and run it through
' TipoDB("strConnSQL"). Each then copies Err and ErrorStr into _Err and _ErrorStr. IDArmado alone
' identifies the row for update, delete and key lookup. Both listing and searching take their
' ORDER BY from _OrdenSQL, which emits only known column names and directions.
Option Explicit On 

'''****************************************** 
'''* Clase OrigenArmado_Class
'''* Implementada: 26/05/2015
'''* Tablas Involucradas:
'''*          Armado
'''*          
'''****************************************** 

Public Class OrigenArmado_Class
    Inherits LORSANIX.EntidadGenerica_Class

#Region "Variables"
    ''' <summary>
    ''' This is the row key for Elimina, Modifica and SeleccionaLlave, which leaves IDOrigen as the
    ''' only column that can be changed.
    ''' </summary>
    Private _IDArmado As Integer
    Private _IDOrigen As String

#End Region

#Region "Enumeradores"
    ''' <summary>
    ''' The order sets the values ComboSeleccion receives: IDArmado is 0 and IDOrigen is 1.
    ''' </summary>
    Private Enum TipoBusqueda
        IDArmado
        IDOrigen
    End Enum
#End Region

#Region "Propiedades"
    Public Property IDArmado() As Integer
        Get
            Return _IDArmado
        End Get
        Set(ByVal Value As Integer)
            _IDArmado = Value
        End Set
    End Property
    Public Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
        Set(ByVal Value As String)
            _IDOrigen = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' IDOrigen is quoted with embedded single quotes doubled, so "O'Neil" is stored through
    ''' 'O''Neil'.
    ''' </summary>
    Private Sub _Agrega()
        Dim o_tdb
        Dim strSQL As String

        o_tdb = TipoDB("strConnSQL")

        strSQL = "INSERT INTO Armado(IDArmado, IDOrigen)"
        strSQL = strSQL & " VALUES (" & IDArmado.ToString & ",'" & Replace(IDOrigen, "'", "''") & "')"

        o_tdb.EjecutaDB(strSQL)

        _Err = o_tdb.Err
        _ErrorStr = o_tdb.ErrorStr
    End Sub

    ''' <summary>
    ''' Removes the rows whose IDArmado equals the property. IDOrigen is ignored.
    ''' </summary>
    Private Sub _Elimina()
        Dim o_tdb
        Dim strSQL As String

        o_tdb = TipoDB("strConnSQL")

        strSQL = "DELETE FROM Armado"
        strSQL = strSQL & " WHERE IDArmado = " & IDArmado.ToString

        o_tdb.EjecutaDB(strSQL)

        _Err = o_tdb.Err
        _ErrorStr = o_tdb.ErrorStr
    End Sub

    ''' <summary>
    ''' Rewrites IDOrigen for the row with the current IDArmado.
    ''' </summary>
    Private Sub _Modifica()
        Dim o_tdb
        Dim strSQL As String

        o_tdb = TipoDB("strConnSQL")

        strSQL = "UPDATE Armado"
        strSQL = strSQL & " SET IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        strSQL = strSQL & " WHERE IDArmado = " & IDArmado.ToString

        o_tdb.EjecutaDB(strSQL)

        _Err = o_tdb.Err
        _ErrorStr = o_tdb.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns all rows in a table named "Armado", sorted as _OrdenSQL decides.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim o_tdb
        Dim strSQL As String
        Dim rs As DataSet

        o_tdb = TipoDB("strConnSQL")

        strSQL = "SELECT IDArmado, IDOrigen"
        strSQL = strSQL & " FROM Armado"

        strSQL = strSQL & _OrdenSQL()

        rs = o_tdb.SeleccionaDB(strSQL, "Armado")

        _Err = o_tdb.Err
        _ErrorStr = o_tdb.ErrorStr

        Return rs
    End Function 'Selecciona

    Private Function _SeleccionaLlave() As DataSet
        Dim o_tdb
        Dim strSQL As String
        Dim rs As DataSet

        o_tdb = TipoDB("strConnSQL")

        strSQL = "SELECT IDArmado, IDOrigen FROM Armado"
        strSQL = strSQL & " WHERE IDArmado = " & IDArmado.ToString

        rs = o_tdb.SeleccionaDB(strSQL, "Armado")

        _Err = o_tdb.Err
        _ErrorStr = o_tdb.ErrorStr

        Return rs
    End Function 'SeleccionaLlave

    ''' <summary>
    ''' The CampoBusca label for the key is "Armado", not "IDArmado". It compares IDArmado with
    ''' ValorBusca as a quoted string, so "7" becomes '7'. "IDOrigen" is a prefix LIKE match. Any
    ''' other label adds no filter and returns every row.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim o_tdb
        Dim strSQL As String
        Dim rs As DataSet

        o_tdb = TipoDB("strConnSQL")

        strSQL = "SELECT IDArmado, IDOrigen"
        strSQL = strSQL & " FROM Armado "

        Select Case CampoBusca
            Case "Armado"
                strSQL = strSQL & " WHERE IDArmado = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "IDOrigen"
                strSQL = strSQL & " WHERE IDOrigen LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        strSQL = strSQL & _OrdenSQL()

        rs = o_tdb.SeleccionaDB(strSQL, "Armado")

        _Err = o_tdb.Err
        _ErrorStr = o_tdb.ErrorStr

        Return rs
    End Function 'SeleccionaBusca

    ''' <summary>
    ''' Index 0 returns "Armado" so that it matches the label _SeleccionaBusca tests. Any value
    ''' other than 0 or 1 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDArmado
                Return "Armado"
            Case TipoBusqueda.IDOrigen
                Return "IDOrigen"
        End Select
    End Function 'ComboSeleccion

    ''' <summary>
    ''' CampoOrdena is trimmed and upper-cased, and only "IDORIGEN" picks IDOrigen; anything else
    ''' sorts by IDArmado. The direction is kept only if it is ASC or DESC, otherwise it is left
    ''' empty and the database default applies. For example, " idorigen " with "desc" gives " ORDER
    ''' BY IDOrigen DESC", while "Nombre" with "x" gives " ORDER BY IDArmado ".
    ''' </summary>
    Private Function _OrdenSQL() As String
        Dim campo As String = "IDArmado"
        Dim tipo As String = ""
        ' Appending "" turns a Nothing property into an empty string before Trim and UCase run.
        Select Case UCase(Trim(CampoOrdena & ""))
            Case "IDORIGEN"
                campo = "IDOrigen"
        End Select
        Select Case UCase(Trim(TipoOrdena & ""))
            Case "ASC"
                tipo = "ASC"
            Case "DESC"
                tipo = "DESC"
        End Select
        Return " ORDER BY " & campo & " " & tipo
    End Function 'OrdenSQL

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
    ''' The drop-down is filled by _ComboBusqueda under the key "Armado".
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda)
        _ComboBusqueda("Armado", ddlBusqueda)
    End Sub 'ComboBusqueda()

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function 'ComboSeleccion


#End Region 'Públicas
End Class 'OrigenArmado_Class
