' Reads and writes rows of the Embarque table, using the public properties as the column values of
' one row. Each public method calls a private twin that builds a SQL statement by string
' concatenation from those properties and from CampoOrdena, TipoOrdena, CampoBusca and ValorBusca.
' Every statement goes to the object returned by TipoDB("strConnSQL"), and Comando is passed along
' as well once that property has been set. Selects return a DataSet, and every method copies the
' outcome into _Err and _ErrorStr, so callers check those after each call. SeleccionaProceso loads
' a row back into the properties so that it can be edited and written again with Modifica.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web.HttpContext
Imports System.Configuration

Public Class Embarque_Class
    Inherits EntidadGenerica_Class

#Region "Enumeradores"
    ''' <summary>
    ''' Chooses the counting statement in _CreaCuentaCondicion; PorLlave, its only member, counts
    ''' rows that have the current IDEmbarque.
    ''' </summary>
    Public Enum TipoCuenta
        PorLlave
    End Enum
    ''' <summary>
    ''' Chooses the WHERE clause built by _CreaCadenaConsulta and _CreaCadenaConsultaBusca, which
    ''' have cases for PorArmar and PorLiberar.
    ''' </summary>
    Public Enum TipoConsulta
        PorArmar
        PorLiberar
        PorAnden
    End Enum
    ' IDEstadoEmbarque of the EstadoEmbarque rows: a shipment is applied (released to picking) at 3.
    Public Enum EstadoEmbarque
        Aplicado = 3
    End Enum
    'Tipos de opciones a buscar
    Private Enum TipoBusqueda
        IDEmbarque
        IDTipoEmbarque
        TipoEmbarque
        FechaSurtido
        FechaEntrega
    End Enum
#End Region

#Region "Variables"
    ''' <summary>
    ''' Held as Object and passed to SeleccionaDB and EjecutaDB without being inspected, so any
    ''' command object those calls accept can be shared here.
    ''' </summary>
    Private _Comando                As Object
    ''' <summary>
    ''' Becomes True the first time Comando is set, and nothing in this class resets it, so every
    ''' later call on the instance passes Comando.
    ''' </summary>
    Private _EsTransaccion          As Boolean = False
#End Region

#Region "Propiedades Públicas y de Sólo Lectura"

    ''' <summary>
    ''' Setting this property, even to Nothing, switches the instance to passing the shared command
    ''' on every later statement.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return (_Comando)
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = CBool(True)
        End Set
    End Property

    ''' <summary>
    ''' Key of the shipment, used as a quoted string in the WHERE clauses of Elimina, Modifica,
    ''' SeleccionaLlave and CuentaPorCondicion; Nothing is sent as an empty literal ''.
    ''' </summary>
    Public Property IDEmbarque() As String
        Get
            Return (_IDEmbarque)
        End Get
        Set(ByVal Value As String)
            _IDEmbarque = Value
        End Set
    End Property

    ''' <summary>
    ''' In Selecciona, SeleccionaBusca and SeleccionaBuscaGeneral the value 0 (a Long's Nothing)
    ''' means no warehouse filter, but the PorArmar and PorLiberar queries always write it, so there
    ''' 0 matches only IDBodega = 0.
    ''' </summary>
    Public Property IDBodega() As Long
        Get
            Return (_IDBodega)
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return (_IDCompania)
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDTipoEmbarque() As Integer
        Get
            Return (_IDTipoEmbarque)
        End Get
        Set(ByVal Value As Integer)
            _IDTipoEmbarque = Value
        End Set
    End Property

    ''' <summary>
    ''' Date's Nothing (the default date) stands for a NULL column: Agrega and Modifica write NULL
    ''' for it, and SeleccionaProceso sets it when the column is NULL.
    ''' </summary>
    Public Property FechaSurtido() As Date
        Get
            Return (_FechaSurtido)
        End Get
        Set(ByVal Value As Date)
            _FechaSurtido = Value
        End Set
    End Property

    Public Property FechaEntrega() As Date
        Get
            Return (_FechaEntrega)
        End Get
        Set(ByVal Value As Date)
            _FechaEntrega = Value
        End Set
    End Property

    ''' <summary>
    ''' Observacion, Nota1 and Nota2 write NULL when they are Nothing or empty, because a String
    ''' compared with Nothing in VB is equal for both.
    ''' </summary>
    Public Property Observacion() As String
        Get
            Return (_Observacion)
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property

    Public Property Nota1() As String
        Get
            Return (_Nota1)
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property

    Public Property Nota2() As String
        Get
            Return (_Nota2)
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property

    ''' <summary>
    ''' The three Nombre properties are read-only and get filled only by SeleccionaProceso, from the
    ''' joined Bodega, Compania and TipoEmbarque rows.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return (_NombreBodega)
        End Get
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            Return (_NombreCompania)
        End Get
    End Property

    Public ReadOnly Property NombreTipoEmbarque() As String
        Get
            Return (_NombreTipoEmbarque)
        End Get
    End Property

    ''' <summary>
    ''' Used only by the PorArmar and PorLiberar queries, to keep shipments whose warehouse is
    ''' linked to this user and company in UsuarioBodegaCompania.
    ''' </summary>
    Public Property IDUsuario() As String
        Get
            Return (_IDUsuario)
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

#End Region

#Region "Variables Privadas para las Propiedades Publicas"
    Private _IDEmbarque                 As String
    Private _IDBodega                   As Long
    Private _IDCompania                 As Long
    Private _IDTipoEmbarque             As Integer
    Private _FechaSurtido               As Date
    Private _FechaEntrega               As Date
    Private _Observacion                As String
    Private _Nota1                      As String
    Private _Nota2                      As String
    Private _NombreBodega               As String
    Private _NombreCompania             As String
    Private _NombreTipoEmbarque         As String
    Private _IDUsuario                  As String
#End Region

#Region "Métodos Privados"

#Region "Metodos de Armado SQL"
    ''' <summary>
    ''' Makes a value ready to sit inside single quotes in SQL: Nothing becomes an empty string and
    ''' each ' is doubled, so Almacen 'A' becomes Almacen ''A''.
    ''' </summary>
    Private Function _Literal(ByVal Valor As String) As String
        If Valor Is Nothing Then Return String.Empty
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause from CampoOrdena and TipoOrdena, for example "E.FechaEntrega"
    ''' with " desc " becomes " ORDER BY [E].[FechaEntrega] DESC".
    ''' </summary>
    Private Function _Orden() As String
        ' A dotted name is split so that each part is quoted separately; quoting the whole string
        ' at once would turn "E.Nombre" into one identifier, [E.Nombre].
        Dim Partes() As String = CStr(CampoOrdena).Split("."c)
        Dim Constructor As New SqlCommandBuilder()
        For i As Integer = 0 To Partes.Length - 1
            ' QuoteIdentifier wraps the part in the builder's default brackets and doubles any ]
            ' inside it.
            Partes(i) = Constructor.QuoteIdentifier(Partes(i).Trim())
        Next
        ' Only DESC, in any case and with spaces around it, sorts descending; any other value,
        ' including a typo, sorts ascending.
        Dim Sentido As String = IIf(String.Compare(CStr(TipoOrdena).Trim(), "DESC", True) = 0, "DESC", "ASC")
        Return " ORDER BY " & String.Join(".", Partes) & " " & Sentido
    End Function
#End Region

#Region "Metodo Agrega"
    ''' <summary>
    ''' Inserts one row from the current properties; IDEmbarque is supplied by the caller, not
    ''' generated here.
    ''' </summary>
    Private Sub _Agrega()
        Dim DB                  As Object = TipoDB("strConnSQL")
        Dim strSQLCommand       As String

        strSQLCommand = "INSERT INTO Embarque (IDEmbarque,IDBodega,IDCompania,IDTipoEmbarque,"
        strSQLCommand = strSQLCommand & " FechaSurtido,FechaEntrega, observacion,Nota1,Nota2)"
        strSQLCommand = strSQLCommand & " VALUES ('"
        strSQLCommand = strSQLCommand & _Literal(IDEmbarque) & "',"
        ' The three IDs are numeric and go in unquoted, so a property left unset inserts 0.
        strSQLCommand = strSQLCommand & IDBodega.ToString & ","
        strSQLCommand = strSQLCommand & IDCompania.ToString & ","
        strSQLCommand = strSQLCommand & IDTipoEmbarque.ToString & ","
        ' IIf evaluates both branches, so FormateaFecha also runs for the default date and only
        ' its result is discarded; its text is inserted without added quotes.
        strSQLCommand = strSQLCommand & IIf(FechaSurtido = Nothing, "NULL", FormateaFecha(FechaSurtido)) & ","
        strSQLCommand = strSQLCommand & IIf(FechaEntrega = Nothing, "NULL", FormateaFecha(FechaEntrega)) & ","
        ' Text columns are quoted and escaped through _Literal; Nothing or an empty string inserts
        ' NULL rather than ''.
        strSQLCommand = strSQLCommand & IIf(Observacion = Nothing, "NULL", "'" & _Literal(Observacion) & "'") & ","
        strSQLCommand = strSQLCommand & IIf(Nota1 = Nothing, "NULL", "'" & _Literal(Nota1) & "'") & ","
        strSQLCommand = strSQLCommand & IIf(Nota2 = Nothing, "NULL", "'" & _Literal(Nota2) & "'") & ")"

        ' Every data method repeats this branch: with a command set through Comando the statement
        ' is sent with it, otherwise on its own.
        If Me._EsTransaccion Then
            DB.EjecutaDB(strSQLCommand, Comando)
        Else
            DB.EjecutaDB(strSQLCommand)
        End If

        ' No result is returned; success or failure is read from _Err and _ErrorStr, which are
        ' overwritten on every call.
        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr
    End Sub
#End Region

#Region "Metodo Elimina"
    ''' <summary>
    ''' Deletes by IDEmbarque alone; no other property takes part, and a key that matches no row
    ''' leaves the table unchanged.
    ''' </summary>
    Private Sub _Elimina()
        Dim DB                  As Object = TipoDB("strConnSQL")
        Dim strSQLCommand       As String

        strSQLCommand = "DELETE FROM Embarque"
        strSQLCommand = strSQLCommand & " WHERE IDEmbarque = '" & _Literal(IDEmbarque) & "'"

        If Me._EsTransaccion Then
            DB.EjecutaDB(strSQLCommand, Comando)
        Else
            DB.EjecutaDB(strSQLCommand)
        End If

        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr
    End Sub
#End Region

#Region "Metodo Modifica"
    ''' <summary>
    ''' Overwrites every column except the key from the properties, so a property left at its
    ''' default writes NULL for dates and text or 0 for IDs; load the row with SeleccionaProceso
    ''' first when only some fields change.
    ''' </summary>
    Private Sub _Modifica()
        Dim DB                  As Object = TipoDB("strConnSQL")
        Dim strSQLCommand       As String

        strSQLCommand = "UPDATE Embarque SET "
        strSQLCommand = strSQLCommand & " IDBodega = " & IDBodega.ToString & ","
        strSQLCommand = strSQLCommand & " IDCompania = " & IDCompania.ToString & ","
        strSQLCommand = strSQLCommand & " IDTipoEmbarque =" & IDTipoEmbarque.ToString & ","
        strSQLCommand = strSQLCommand & " FechaSurtido = " & IIf(FechaSurtido = Nothing, "NULL", FormateaFecha(FechaSurtido)) & ","
        strSQLCommand = strSQLCommand & " FechaEntrega = " & IIf(FechaEntrega = Nothing, "NULL", FormateaFecha(FechaEntrega)) & ","
        strSQLCommand = strSQLCommand & " Observacion = " & IIf(Observacion = Nothing, "NULL", "'" & _Literal(Observacion) & "'") & ","
        strSQLCommand = strSQLCommand & " Nota1 = " & IIf(Nota1 = Nothing, "NULL", "'" & _Literal(Nota1) & "'") & ","
        strSQLCommand = strSQLCommand & " Nota2 = " & IIf(Nota2 = Nothing, "NULL", "'" & _Literal(Nota2) & "'")
        ' IDEmbarque is only matched here and never set, so the key of an existing row cannot be
        ' changed through this method.
        strSQLCommand = strSQLCommand & " WHERE IDEmbarque = '" & _Literal(IDEmbarque) & "'"

        If Me._EsTransaccion Then
            DB.EjecutaDB(strSQLCommand, Comando)
        Else
            DB.EjecutaDB(strSQLCommand)
        End If

        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr
    End Sub
#End Region

#Region "Metodo Selecciona"
    ''' <summary>
    ''' Lists shipments with the names of their warehouse, company and type, optionally narrowed by
    ''' IDBodega and IDCompania.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim DB                      As Object = TipoDB("strConnSQL")
        Dim strSQLCommand           As String
        Dim DS                      As DataSet

        strSQLCommand = "SELECT E.IDEmbarque, E.IDBodega, B.Nombre AS NombreBodega, E.IDCompania, C.Nombre AS NombreCompania, E.IDTipoEmbarque, TE.Nombre AS NombreTipoEmbarque, "
        strSQLCommand = strSQLCommand & " E.FechaSurtido, E.FechaEntrega, E.Observacion, E.Nota1, E.Nota2"
        ' Inner joins drop any shipment whose IDBodega, IDCompania or IDTipoEmbarque has no
        ' matching row in the joined table.
        strSQLCommand = strSQLCommand & " FROM Embarque AS E INNER JOIN"
        strSQLCommand = strSQLCommand & " Bodega AS B ON E.IDBodega = B.IDBodega INNER JOIN"
        strSQLCommand = strSQLCommand & " Compania AS C ON E.IDCompania = C.IDCompania INNER JOIN"
        strSQLCommand = strSQLCommand & " TipoEmbarque AS TE ON E.IDTipoEmbarque = TE.IDTipoEmbarque"
        ' The always-true condition lets each optional filter below start with AND, whether or not
        ' an earlier one was added.
        strSQLCommand = strSQLCommand & " WHERE 1 = 1"
        ' For a Long, Nothing is 0, so 0 skips the filter; with IDBodega 4 and IDCompania 0 only "
        ' AND E.IDBodega = 4" is added.
        If IDBodega <> Nothing Then strSQLCommand = strSQLCommand & " AND E.IDBodega = " & IDBodega.ToString
        If IDCompania <> Nothing Then strSQLCommand = strSQLCommand & " AND E.IDCompania = " & IDCompania.ToString
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then 'Se uso por llave primaria para no llevar el campo donde sera la ordenacion,
            strSQLCommand = strSQLCommand & " ORDER BY IDEmbarque" 'por que al ordenar solo este, dos veces consecutivas
        Else 'el resultado es en modo ascendente, ya que ordena dos veces lo mismo.
            strSQLCommand = strSQLCommand & _Orden()
        End If
        If Me._EsTransaccion Then
            DS = DB.SeleccionaDB(strSQLCommand, "Embarque", Comando)
        Else
            DS = DB.SeleccionaDB(strSQLCommand, "Embarque")
        End If

        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr

        Return (DS)
    End Function
#End Region

#Region "Metodo _CreaCadenaConsulta"
    ''' <summary>
    ''' Returns the full SELECT, with ORDER BY, for the PorArmar and PorLiberar lists; _Selecciona
    ''' with an option runs it as is.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        ' Arma la instruccion SELECT de acuerdo a la opcion
        '------------------------------------------------------------------------------------------
        Dim strSQLCommand   As String  'Cadena SQL
        ' This local string hides the TipoDB function inside the method; the first value of the
        ' strDB application setting picks the dialect used by PorLiberar, so the key must exist.
        Dim TipoDB          As String = ConfigurationSettings.AppSettings.GetValues("strDB")(0)

        Select Case OpcionConsulta                   'Tipo consulta

            Case TipoConsulta.PorArmar

                'La Consulta debe de obtener

                ' Embarques con Detalles en estados Asignada(1), Proceso(2),Planeada(3),Pausa(4),Complemento(5),Problemas(6)
                ' Del Usuario

                strSQLCommand = "SELECT E.IDEmbarque, E.IDBodega, B.Nombre AS NombreBodega, E.IDCompania, C.Nombre AS NombreCompania, E.IDTipoEmbarque, TE.Nombre AS NombreTipoEmbarque, "
                strSQLCommand = strSQLCommand & " E.FechaSurtido, E.FechaEntrega, E.Observacion, E.Nota1, E.Nota2"
                strSQLCommand = strSQLCommand & " FROM Embarque AS E INNER JOIN"
                strSQLCommand = strSQLCommand & " Bodega AS B ON E.IDBodega = B.IDBodega INNER JOIN"
                strSQLCommand = strSQLCommand & " Compania AS C ON E.IDCompania = C.IDCompania INNER JOIN"
                strSQLCommand = strSQLCommand & " TipoEmbarque AS TE ON E.IDTipoEmbarque = TE.IDTipoEmbarque"
                ' Unlike _Selecciona, both IDs are always written here, so a warehouse or company
                ' of 0 is compared literally and not skipped.
                strSQLCommand = strSQLCommand & " WHERE E.IDBodega = " & IDBodega.ToString
                strSQLCommand = strSQLCommand & " AND E.IDCompania = " & IDCompania.ToString
                strSQLCommand = strSQLCommand & " AND E.IDEmbarque IN (SELECT IDEmbarque FROM DetalleEmbarque"
                strSQLCommand = strSQLCommand & " WHERE IDEstadoEmbarque IN (1,2,3,4,5,6))"

                'Se busca que el embarque pertenesca a la bodega del usuario

                strSQLCommand = strSQLCommand & " AND E.IDBodega IN "
                ' Restricts the result to warehouses linked to IDUsuario for the same IDCompania,
                ' so a user with no such link gets no rows.
                strSQLCommand = strSQLCommand & " (SELECT IDBodega FROM UsuarioBodegaCompania "
                strSQLCommand = strSQLCommand & " WHERE IDUsuario = '" & _Literal(IDUsuario) & "'"
                strSQLCommand = strSQLCommand & " AND IDCompania = " & IDCompania.ToString & ")"

                If CampoOrdena = Nothing Or TipoOrdena = Nothing Then 'Se uso por llave primaria para no llevar el campo donde sera la ordenacion,
                    strSQLCommand = strSQLCommand & " ORDER BY E.IDEmbarque" 'por que al ordenar solo este, dos veces consecutivas
                Else 'el resultado es en modo ascendente, ya que ordena dos veces lo mismo.
                    strSQLCommand = strSQLCommand & _Orden()
                End If

            Case TipoConsulta.PorLiberar

                ' Embarques (cabecera)que tengan Detalles en Estado Por Surtir(2),
                ' En Surtido(3) y no tengan trabajos de surtido asignados
                ' y que pertenesca a la bodega del usuario
                strSQLCommand = "SELECT  E.IDEmbarque, E.IDBodega, B.Nombre AS NombreBodega, E.IDCompania, C.Nombre AS NombreCompania, E.IDTipoEmbarque, TE.Nombre AS NombreTipoEmbarque, "
                strSQLCommand = strSQLCommand & " E.FechaSurtido, E.FechaEntrega, E.Observacion, E.Nota1, E.Nota2"
                strSQLCommand = strSQLCommand & " FROM Embarque AS E INNER JOIN"
                strSQLCommand = strSQLCommand & " Bodega AS B ON E.IDBodega = B.IDBodega INNER JOIN"
                strSQLCommand = strSQLCommand & " Compania AS C ON E.IDCompania = C.IDCompania INNER JOIN"
                strSQLCommand = strSQLCommand & " TipoEmbarque AS TE ON E.IDTipoEmbarque = TE.IDTipoEmbarque"
                strSQLCommand = strSQLCommand & " WHERE E.IDBodega = " & IDBodega.ToString
                strSQLCommand = strSQLCommand & " AND E.IDCompania = " & IDCompania.ToString
                strSQLCommand = strSQLCommand & " AND E.IDEmbarque IN (SELECT IDEmbarque FROM DetalleEmbarque"
                ' Parentheses opened here and in the next lines stay open until the dialect branch
                ' below appends "))))", so strDB must be SQL, ORA or DB2 for the statement to be
                ' complete.
                strSQLCommand = strSQLCommand & " WHERE ((IDEstadoEmbarque = 2)"
                ' A detail in state 3, the value of EstadoEmbarque.Aplicado, counts only when its
                ' picking state is NULL or 1 and none of its detail rows has a picking task in
                ' state 5 or 13 with a user assigned.
                strSQLCommand = strSQLCommand & " OR  (IDEstadoEmbarque = 3 "
                strSQLCommand = strSQLCommand & " AND (IDEstadoSurtido IS NULL OR IDEstadoSurtido = 1)"

                ' Each branch compares the pair IDEmbarque and IDDetalleEmbarque with the pairs in
                ' DetalleTareaSurtido, using syntax the chosen database accepts.
                Select Case TipoDB
                    Case "SQL"
                        ' SQL Server's STR pads a number to 10 characters, so 'E01' with detail 7
                        ' becomes 'E01' followed by nine spaces and 7; both sides use the same
                        ' expression, so equal pairs give equal strings.
                        strSQLCommand = strSQLCommand & " AND (IDEmbarque + STR(IDDetalleEmbarque)) NOT IN ("
                        strSQLCommand = strSQLCommand & " SELECT IDEmbarque + STR(IDDetalleEmbarque)"
                        strSQLCommand = strSQLCommand & " FROM DetalleTareaSurtido"
                        strSQLCommand = strSQLCommand & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                        strSQLCommand = strSQLCommand & " AND IDUsuario IS NOT NULL))))"
                    Case "ORA"
                        ' Oracle compares the two columns directly as a row value, with no string
                        ' built.
                        strSQLCommand = strSQLCommand & " AND (IDEmbarque,IDDetalleEmbarque) NOT IN ("
                        strSQLCommand = strSQLCommand & " SELECT IDEmbarque,IDDetalleEmbarque"
                        strSQLCommand = strSQLCommand & " FROM DetalleTareaSurtido"
                        strSQLCommand = strSQLCommand & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                        strSQLCommand = strSQLCommand & " AND IDUsuario IS NOT NULL))))"
                    Case "DB2"
                        ' DB2 joins the key and the detail number as text with CONCAT and CHAR,
                        ' the same expression on both sides.
                        strSQLCommand = strSQLCommand & " AND (IDEmbarque CONCAT CHAR(IDDetalleEmbarque)) NOT IN ("
                        strSQLCommand = strSQLCommand & " SELECT IDEmbarque CONCAT CHAR(IDDetalleEmbarque)"
                        strSQLCommand = strSQLCommand & " FROM DetalleTareaSurtido"
                        strSQLCommand = strSQLCommand & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                        strSQLCommand = strSQLCommand & " AND IDUsuario IS NOT NULL))))"
                End Select

                ' Appended after the four closing parentheses, so this condition applies to the
                ' outer shipment query and not to the detail subquery.
                strSQLCommand = strSQLCommand & " AND E.IDBodega IN "
                strSQLCommand = strSQLCommand & " (SELECT IDBodega FROM UsuarioBodegaCompania "
                strSQLCommand = strSQLCommand & " WHERE IDUsuario = '" & _Literal(IDUsuario) & "'"
                strSQLCommand = strSQLCommand & " AND IDCompania = " & IDCompania.ToString & ")"

                If CampoOrdena = Nothing Or TipoOrdena = Nothing Then 'Se uso por llave primaria para no llevar el campo donde sera la ordenacion,
                    strSQLCommand = strSQLCommand & " ORDER BY E.IDEmbarque" 'por que al ordenar solo este, dos veces consecutivas
                Else 'el resultado es en modo ascendente, ya que ordena dos veces lo mismo.
                    strSQLCommand = strSQLCommand & _Orden()
                End If

        End Select

        Return (strSQLCommand)

    End Function
#End Region

#Region "Metodo Selecciona x Opcion Consulta"
    ''' <summary>
    ''' Runs the statement from _CreaCadenaConsulta unchanged and returns its rows in a table named
    ''' Embarque.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim DB                      As Object = TipoDB("strConnSQL")
        Dim strSQLCommand           As String
        Dim DS                      As DataSet

        strSQLCommand = _CreaCadenaConsulta(OpcionConsulta)
        If Me._EsTransaccion Then
            DS = DB.SeleccionaDB(strSQLCommand, "Embarque", Comando)
        Else
            DS = DB.SeleccionaDB(strSQLCommand, "Embarque")
        End If

        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr

        Return (DS)
    End Function
#End Region

#Region "Metodo SeleccionaLlave"
    ''' <summary>
    ''' Reads one shipment by IDEmbarque with the same columns and joins as the lists;
    ''' SeleccionaProceso reads only the first row of the result.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim DB                  As Object = TipoDB("strConnSQL")
        Dim strSQLCommand       As String
        Dim DS                  As DataSet

        strSQLCommand = "SELECT  E.IDEmbarque, E.IDBodega, B.Nombre AS NombreBodega, E.IDCompania, C.Nombre AS NombreCompania, E.IDTipoEmbarque, TE.Nombre AS NombreTipoEmbarque, "
        strSQLCommand = strSQLCommand & " E.FechaSurtido, E.FechaEntrega, E.Observacion, E.Nota1, E.Nota2"
        ' WITH (NOLOCK) is a SQL Server table hint that reads without taking shared locks, so the
        ' row can reflect changes not yet committed by another transaction.
        strSQLCommand = strSQLCommand & " FROM Embarque AS E WITH (NOLOCK) INNER JOIN"
        strSQLCommand = strSQLCommand & " Bodega AS B WITH (NOLOCK) ON E.IDBodega = B.IDBodega INNER JOIN"
        strSQLCommand = strSQLCommand & " Compania AS C WITH (NOLOCK) ON E.IDCompania = C.IDCompania INNER JOIN"
        strSQLCommand = strSQLCommand & " TipoEmbarque AS TE WITH (NOLOCK) ON E.IDTipoEmbarque = TE.IDTipoEmbarque"
        strSQLCommand = strSQLCommand & " WHERE E.IDEmbarque = '" & _Literal(IDEmbarque) & "'"
        If Me._EsTransaccion Then
            DS = DB.SeleccionaDB(strSQLCommand, "Embarque", Comando)
        Else
            DS = DB.SeleccionaDB(strSQLCommand, "Embarque")
        End If

        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr

        Return (DS)
    End Function
#End Region

#Region "Metodo SeleccionaBusca"
    ''' <summary>
    ''' Same list as _Selecciona plus one search condition chosen by CampoBusca and ValorBusca; a
    ''' CampoBusca that matches no case adds no condition.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim DB                      As Object = TipoDB("strConnSQL")
        Dim strSQLCommand           As String
        Dim DS                      As DataSet

        strSQLCommand = "SELECT E.IDEmbarque, E.IDBodega, B.Nombre AS NombreBodega, E.IDCompania, C.Nombre AS NombreCompania, E.IDTipoEmbarque, TE.Nombre AS NombreTipoEmbarque, "
        strSQLCommand = strSQLCommand & " E.FechaSurtido, E.FechaEntrega, E.Observacion, E.Nota1, E.Nota2"
        strSQLCommand = strSQLCommand & " FROM Embarque AS E INNER JOIN"
        strSQLCommand = strSQLCommand & " Bodega AS B ON E.IDBodega = B.IDBodega INNER JOIN"
        strSQLCommand = strSQLCommand & " Compania AS C ON E.IDCompania = C.IDCompania INNER JOIN"
        strSQLCommand = strSQLCommand & " TipoEmbarque AS TE ON E.IDTipoEmbarque = TE.IDTipoEmbarque"
        strSQLCommand = strSQLCommand & " WHERE 1 = 1"

        If IDBodega <> Nothing Then strSQLCommand = strSQLCommand & " AND E.IDBodega = " & IDBodega.ToString
        If IDCompania <> Nothing Then strSQLCommand = strSQLCommand & " AND E.IDCompania = " & IDCompania.ToString

        ' The case names match those that _ComboSeleccion returns, and IDBodega and Bodega are
        ' also accepted here.
        Select Case CampoBusca              'Obtiene el Campo tabla por el que se filtrara
            Case "IDEmbarque"
                ' A prefix search: ValorBusca "EMB" becomes LIKE 'EMB%'; _Literal doubles quotes
                ' only, so % or _ typed into ValorBusca also act as wildcards.
                strSQLCommand = strSQLCommand & " AND E.IDEmbarque LIKE '" & _Literal(ValorBusca) & "%'"
            Case "IDBodega"
                ' The ID cases compare with a quoted literal such as '5', leaving the conversion
                ' to a number to the database.
                strSQLCommand = strSQLCommand & " AND E.IDBodega = '" & _Literal(ValorBusca) & "'"
            Case "Bodega"
                strSQLCommand = strSQLCommand & " AND B.Nombre LIKE '" & _Literal(ValorBusca) & "%'"
            Case "IDTipoEmbarque"
                strSQLCommand = strSQLCommand & " AND E.IDTipoEmbarque = '" & _Literal(ValorBusca) & "'"
            Case "TipoEmbarque"
                strSQLCommand = strSQLCommand & " AND TE.Nombre LIKE '" & _Literal(ValorBusca) & "%'"
            Case "FechaSurtido"
                ' The two date cases test equality against FormateaFecha's output for ValorBusca,
                ' inserted without added quotes.
                strSQLCommand = strSQLCommand & " AND E.FechaSurtido = " & FormateaFecha(ValorBusca)
            Case "FechaEntrega"
                strSQLCommand = strSQLCommand & " AND E.FechaEntrega = " & FormateaFecha(ValorBusca)
        End Select

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQLCommand = strSQLCommand & " ORDER BY E.IDEmbarque"
        Else
            strSQLCommand = strSQLCommand & _Orden()
        End If

        If Me._EsTransaccion Then            'Si es transaccion agrega a variable global Command
            DS = DB.SeleccionaDB(strSQLCommand, "Embarque", Comando)
        Else                                'Si no solo relaiza la consulta
            DS = DB.SeleccionaDB(strSQLCommand, "Embarque")
        End If

        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr
        Return (DS)
    End Function
#End Region

#Region "Metodo _CreaCadenaConsultaBusca"
    ''' <summary>
    ''' Builds the PorArmar or PorLiberar SELECT without ORDER BY, ending on a closed parenthesis so
    ''' _SeleccionaBusca can append " AND ..." search conditions and then the ordering.
    ''' </summary>
    Private Function _CreaCadenaConsultaBusca(ByVal OpcionConsulta As TipoConsulta) As String
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        ' Arma La instruccion SELECT de acuerdo a la opcion
        '------------------------------------------------------------------------------------------
        Dim strSQLCommand       As String  'Cadena SQL
        Dim TipoDB              As String = ConfigurationSettings.AppSettings.GetValues("strDB")(0)

        Select Case OpcionConsulta                   'Tipo Consulta
            ' In this search version PorArmar keeps only the warehouse, company and user
            ' conditions; it does not check the states of the DetalleEmbarque rows.
            Case TipoConsulta.PorArmar
                'La Consulta debe de obtener

                ' Embarques con Detalles en estados Asignada(1), Proceso(2),Planeada(3),Pausa(4),Complemento(5),Problemas(6)
                ' Del Usuario

                strSQLCommand = "SELECT E.IDEmbarque, E.IDBodega, B.Nombre AS NombreBodega, E.IDCompania, C.Nombre AS NombreCompania, E.IDTipoEmbarque, TE.Nombre AS NombreTipoEmbarque, "
                strSQLCommand = strSQLCommand & " E.FechaSurtido, E.FechaEntrega, E.Observacion, E.Nota1, E.Nota2"
                strSQLCommand = strSQLCommand & " FROM Embarque AS E INNER JOIN"
                strSQLCommand = strSQLCommand & " Bodega AS B ON E.IDBodega = B.IDBodega INNER JOIN"
                strSQLCommand = strSQLCommand & " Compania AS C ON E.IDCompania = C.IDCompania INNER JOIN"
                strSQLCommand = strSQLCommand & " TipoEmbarque AS TE ON E.IDTipoEmbarque = TE.IDTipoEmbarque"
                strSQLCommand = strSQLCommand & " WHERE E.IDBodega = " & IDBodega.ToString
                strSQLCommand = strSQLCommand & " AND E.IDCompania = " & IDCompania.ToString

                'Se busca que el embarque pertenesca a la bodega del usuario

                strSQLCommand = strSQLCommand & " AND E.IDBodega IN "
                strSQLCommand = strSQLCommand & " (SELECT IDBodega FROM UsuarioBodegaCompania "
                strSQLCommand = strSQLCommand & " WHERE IDUsuario = '" & _Literal(IDUsuario) & "'"
                strSQLCommand = strSQLCommand & " AND IDCompania = " & IDCompania.ToString & ")"

            Case TipoConsulta.PorLiberar

                ' Embarques (cabecera)que tengan Detalles en Estado Por Surtir(2),
                ' En Surtido(3) y no tengan trabajos de surtido asignados
                ' y que pertenesca a la bodega del usuario
                strSQLCommand = "SELECT E.IDEmbarque, E.IDBodega, B.Nombre AS NombreBodega, E.IDCompania, C.Nombre AS NombreCompania, E.IDTipoEmbarque, TE.Nombre AS NombreTipoEmbarque, "
                strSQLCommand = strSQLCommand & " E.FechaSurtido, E.FechaEntrega, E.Observacion, E.Nota1, E.Nota2"
                strSQLCommand = strSQLCommand & " FROM Embarque AS E INNER JOIN"
                strSQLCommand = strSQLCommand & " Bodega AS B ON E.IDBodega = B.IDBodega INNER JOIN"
                strSQLCommand = strSQLCommand & " Compania AS C ON E.IDCompania = C.IDCompania INNER JOIN"
                strSQLCommand = strSQLCommand & " TipoEmbarque AS TE ON E.IDTipoEmbarque = TE.IDTipoEmbarque"
                strSQLCommand = strSQLCommand & " WHERE E.IDBodega = " & IDBodega.ToString
                strSQLCommand = strSQLCommand & " AND E.IDCompania = " & IDCompania.ToString
                strSQLCommand = strSQLCommand & " AND E.IDEmbarque IN (SELECT IDEmbarque FROM DetalleEmbarque"
                strSQLCommand = strSQLCommand & " WHERE ((IDEstadoEmbarque = 2)"
                strSQLCommand = strSQLCommand & " OR  (IDEstadoEmbarque = 3 "
                strSQLCommand = strSQLCommand & " AND (IDEstadoSurtido IS NULL OR IDEstadoSurtido = 1)"

                Select Case TipoDB
                    Case "SQL"
                        strSQLCommand = strSQLCommand & " AND (IDEmbarque + STR(IDDetalleEmbarque)) NOT IN ("
                        strSQLCommand = strSQLCommand & " SELECT IDEmbarque + STR(IDDetalleEmbarque)"
                        strSQLCommand = strSQLCommand & " FROM DetalleTareaSurtido"
                        strSQLCommand = strSQLCommand & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                        strSQLCommand = strSQLCommand & " AND IDUsuario IS NOT NULL))))"
                    Case "ORA"
                        strSQLCommand = strSQLCommand & " AND (IDEmbarque,IDDetalleEmbarque) NOT IN ("
                        strSQLCommand = strSQLCommand & " SELECT IDEmbarque,IDDetalleEmbarque"
                        strSQLCommand = strSQLCommand & " FROM DetalleTareaSurtido"
                        strSQLCommand = strSQLCommand & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                        strSQLCommand = strSQLCommand & " AND IDUsuario IS NOT NULL))))"
                    Case "DB2"
                        strSQLCommand = strSQLCommand & " AND (IDEmbarque CONCAT CHAR(IDDetalleEmbarque)) NOT IN ("
                        strSQLCommand = strSQLCommand & " SELECT IDEmbarque CONCAT CHAR(IDDetalleEmbarque)"
                        strSQLCommand = strSQLCommand & " FROM DetalleTareaSurtido"
                        strSQLCommand = strSQLCommand & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                        strSQLCommand = strSQLCommand & " AND IDUsuario IS NOT NULL))))"
                End Select

                strSQLCommand = strSQLCommand & " AND E.IDBodega IN "
                strSQLCommand = strSQLCommand & " (SELECT IDBodega FROM UsuarioBodegaCompania "
                strSQLCommand = strSQLCommand & " WHERE IDUsuario = '" & _Literal(IDUsuario) & "'"
                strSQLCommand = strSQLCommand & " AND IDCompania = " & IDCompania.ToString & ")"

        End Select
        Return (strSQLCommand)

    End Function
#End Region

#Region "Metodo SeleccionaBusca x Opcion Consulta"
    ''' <summary>
    ''' Runs the option query from _CreaCadenaConsultaBusca, adds the CampoBusca condition and the
    ''' ordering, in that order so the AND lands inside the WHERE clause before ORDER BY.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim DB                      As Object = TipoDB("strConnSQL")
        Dim strSQLCommand           As String
        Dim DS                      As DataSet

        strSQLCommand = _CreaCadenaConsultaBusca(OpcionConsulta)
        ' Same search cases as the _SeleccionaBusca without options; each clause starts with AND
        ' because the base statement always ends with a WHERE clause.
        Select Case CampoBusca              'Obtiene el Campo tabla por el que se filtrara
            Case "IDEmbarque"
                strSQLCommand = strSQLCommand & " AND E.IDEmbarque LIKE '" & _Literal(ValorBusca) & "%'"
            Case "IDBodega"
                strSQLCommand = strSQLCommand & " AND E.IDBodega = '" & _Literal(ValorBusca) & "'"
            Case "Bodega"
                strSQLCommand = strSQLCommand & " AND B.Nombre LIKE '" & _Literal(ValorBusca) & "%'"
            Case "IDTipoEmbarque"
                strSQLCommand = strSQLCommand & " AND E.IDTipoEmbarque = '" & _Literal(ValorBusca) & "'"
            Case "TipoEmbarque"
                strSQLCommand = strSQLCommand & " AND TE.Nombre LIKE '" & _Literal(ValorBusca) & "%'"
            Case "FechaSurtido"
                strSQLCommand = strSQLCommand & " AND E.FechaSurtido = " & FormateaFecha(ValorBusca)
            Case "FechaEntrega"
                strSQLCommand = strSQLCommand & " AND E.FechaEntrega = " & FormateaFecha(ValorBusca)
        End Select

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQLCommand = strSQLCommand & " ORDER BY E.IDEmbarque"
        Else
            strSQLCommand = strSQLCommand & _Orden()
        End If

        If Me._EsTransaccion Then            'Si es transaccion agrega a variable global Command
            ' Rows come back in a table named Anden here, unlike the Embarque name used by the
            ' other selects, so callers that read DS.Tables by name must use Anden.
            DS = DB.SeleccionaDB(strSQLCommand, "Anden", Comando)
        Else                                'Si no solo relaiza la consulta
            DS = DB.SeleccionaDB(strSQLCommand, "Anden")
        End If

        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr
        Return (DS)
    End Function
#End Region

#Region "Metodo Selecciona Proceso"
    ''' <summary>
    ''' Loads the row for IDEmbarque into the properties; the caller sets IDEmbarque first and then
    ''' checks _Err.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim DS              As DataSet
        Dim dt              As DataTable

        ' Goes through the public SeleccionaLlave, so _Err and _ErrorStr reflect this read before
        ' they are tested below.
        DS = SeleccionaLlave()
        If Not _Err Then
            dt = DS.Tables(0)
            If dt.Rows.Count > 0 Then
                ' Option Strict Off lets these Object values convert to the property types at run
                ' time.
                IDBodega = dt.Rows(0).Item("IDBodega")
                ' The names are written to the private fields because their properties are
                ' read-only.
                _NombreBodega = dt.Rows(0).Item("NombreBodega")
                IDCompania = dt.Rows(0).Item("IDCompania")
                _NombreCompania = dt.Rows(0).Item("NombreCompania")
                IDTipoEmbarque = dt.Rows(0).Item("IDTipoEmbarque")
                _NombreTipoEmbarque = dt.Rows(0).Item("NombreTipoEmbarque")
                ' A NULL date becomes the default date, which Agrega and Modifica turn back into
                ' NULL, so a load and save keeps the column NULL.
                FechaSurtido = IIf(dt.Rows(0).IsNull("FechaSurtido"), Nothing, dt.Rows(0).Item("FechaSurtido"))
                FechaEntrega = IIf(dt.Rows(0).IsNull("FechaEntrega"), Nothing, dt.Rows(0).Item("FechaEntrega"))
                Observacion = IIf(dt.Rows(0).IsNull("Observacion"), Nothing, dt.Rows(0).Item("Observacion"))
                Nota1 = IIf(dt.Rows(0).IsNull("Nota1"), Nothing, dt.Rows(0).Item("Nota1"))
                Nota2 = IIf(dt.Rows(0).IsNull("Nota2"), Nothing, dt.Rows(0).Item("Nota2"))
            Else
                ' A key with no matching row, or whose warehouse, company or type row is missing
                ' so the inner joins drop it, is reported as an error with the missing key in the
                ' message.
                _Err = True
                _ErrorStr = "Falta información en la entidad Embarque para el IDEmbarque " & IDEmbarque
            End If
        End If
        ' Libera Memoria
        If DS IsNot Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        ' dt stays Nothing when the read failed, so this check skips it in that case.
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub
#End Region

#Region "Metodo Selecciona Busqueda General"
    ''' <summary>
    ''' Like _Selecciona but with a third optional filter on IDTipoEmbarque; each of the three IDs
    ''' left at 0 adds no condition.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim DB                      As Object = TipoDB("strConnSQL")

        Dim strSQLCommand           As String
        Dim DS                      As DataSet

        strSQLCommand = "SELECT   E.IDEmbarque, E.IDBodega, B.Nombre AS NombreBodega, E.IDCompania, C.Nombre AS NombreCompania, E.IDTipoEmbarque, TE.Nombre AS NombreTipoEmbarque, "
        strSQLCommand = strSQLCommand & " E.FechaSurtido, E.FechaEntrega, E.Observacion, E.Nota1, E.Nota2"
        strSQLCommand = strSQLCommand & " FROM Embarque AS E INNER JOIN"
        strSQLCommand = strSQLCommand & " Bodega AS B ON E.IDBodega = B.IDBodega INNER JOIN"
        strSQLCommand = strSQLCommand & " Compania AS C ON E.IDCompania = C.IDCompania INNER JOIN"
        strSQLCommand = strSQLCommand & " TipoEmbarque AS TE ON E.IDTipoEmbarque = TE.IDTipoEmbarque"
        strSQLCommand = strSQLCommand & " WHERE 1 = 1"
        If IDBodega <> Nothing Then strSQLCommand = strSQLCommand & " AND E.IDBodega = " & IDBodega.ToString
        If IDCompania <> Nothing Then strSQLCommand = strSQLCommand & " AND E.IDCompania = " & IDCompania.ToString
        ' With IDBodega 2, IDCompania 0 and IDTipoEmbarque 5 the clause is WHERE 1 = 1 AND
        ' E.IDBodega = 2 AND E.IDTipoEmbarque = 5.
        If IDTipoEmbarque <> Nothing Then strSQLCommand = strSQLCommand & " AND E.IDTipoEmbarque = " & IDTipoEmbarque.ToString
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then 'Se uso por llave primaria para no llevar el campo donde sera la ordenacion,
            strSQLCommand = strSQLCommand & " ORDER BY IDEmbarque" 'por que al ordenar solo este, dos veces consecutivas
        Else 'el resultado es en modo ascendente, ya que ordena dos veces lo mismo.
            strSQLCommand = strSQLCommand & _Orden()
        End If

        If Me._EsTransaccion Then            'Si es transaccion agrega a variable global Command
            DS = DB.SeleccionaDB(strSQLCommand, "Embarque", Comando)
        Else                                'Si no solo relaiza la consulta
            DS = DB.SeleccionaDB(strSQLCommand, "Embarque")
        End If

        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr
        Return (DS)
    End Function
#End Region

#Region "Metodo _ComboSeleccion"
    ''' <summary>
    ''' Turns the selected index of the search list into the CampoBusca name understood by the
    ''' SeleccionaBusca methods.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        'ValorSelecionado de acuerda a la opcion del Combo 
        '------------------------------------------------------------------------------------------
        Dim ValorSelecionado As String

        ' Indices 0 to 4 follow the order of the list passed to _ComboBusqueda in ComboBusqueda,
        ' so both must change together; any other index returns Nothing.
        Select Case Seleccion
            Case 0
                ValorSelecionado = "IDEmbarque"
            Case 1
                ValorSelecionado = "IDTipoEmbarque"
            Case 2
                ValorSelecionado = "TipoEmbarque"
            Case 3
                ValorSelecionado = "FechaSurtido"
            Case 4
                ValorSelecionado = "FechaEntrega"
        End Select

        Return (ValorSelecionado)
    End Function
#End Region

#Region "Metodo _CreaCadenaPorLlave"
    ''' <summary>
    ''' Counts rows with the current IDEmbarque, so the result is 0 when that key is not yet in the
    ''' table.
    ''' </summary>
    Private Function _CreaCadenaPorLlave() As String
        'Crea SQL SELECT para TipoLlave = PorLlave
        '----------------------------------------------------
        Dim SQL                   As String

        SQL = String.Concat("SELECT COUNT(*) AS nRegistros", " FROM Embarque", " WHERE IDEmbarque = '", _Literal(IDEmbarque), "'")

        Return (SQL)
    End Function
#End Region

#Region "Metodo CreaCuentaCondicion"
    ''' <summary>
    ''' Maps the count option to its statement; PorLlave is the only case.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As TipoCuenta) As String
        'Crea SELECT según la opción de cuenta req.
        'CALL-->    _CreaCuentaCondicion(TipoLlave.PorLlave)
        '---------------------------------------------------
        Dim SQL       As String

        Select Case OpcionCuenta
            Case TipoCuenta.PorLlave
                SQL = _CreaCadenaPorLlave()
        End Select

        Return (SQL)
    End Function
#End Region

#Region "Metodo CuentaPorCondicion"
    ''' <summary>
    ''' Runs the count statement and returns the number of rows, or 0 when nothing is read; _Err and
    ''' _ErrorStr are written here only when the query fails.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As TipoCuenta) As Double
        Dim DB        As Object
        Dim nRegistros As Integer = 0
        Dim DS        As DataSet
        Dim DT        As DataTable
        Dim SQL       As String

        DB = TipoDB("strConnSQL")
        CadenaOuter()

        SQL = _CreaCuentaCondicion(OpcionCuenta)
        If Me._EsTransaccion Then
            DS = DB.SeleccionaDB(SQL, "Embarque", Comando)
        Else
            DS = DB.SeleccionaDB(SQL, "Embarque")
        End If

        ' The rows are read only after a successful query, so DS is used only when it was produced
        ' without error.
        If Not DB.err Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                ' COUNT returns one row; a NULL there becomes Nothing, which the Integer turns
                ' into 0.
                nRegistros = IIf(DT.Rows(0).IsNull("nRegistros"), Nothing, DT.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = DB.Err
            _ErrorStr = DB.ErrorStr
        End If

        ' Libera variables especiales de Memoria
        If DS IsNot Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If DT IsNot Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        ' The Integer count is widened to the Double return type, for example 1 becomes 1.0.
        Return (nRegistros)
    End Function
#End Region

#End Region

#Region "Métodos Públicos"
    ''' <summary>
    ''' The public methods only forward to their private twins, so changes to behaviour belong in
    ''' the private versions.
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

    ''' <summary>
    ''' Without an option the list uses the optional IDBodega and IDCompania filters; with one it
    ''' uses the fixed PorArmar or PorLiberar query.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Function SeleccionaBusca(ByVal OpcionConsulta As TipoConsulta) As DataSet
        SeleccionaBusca = _SeleccionaBusca(OpcionConsulta)
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Passes the search field names as one comma-separated string; their order defines the indices
    ''' that ComboSeleccion maps back to names.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDEmbarque,IDTipoEmbarque,TipoEmbarque,FechaSurtido,FechaEntrega", ddlBusqueda)
    End Sub

    ''' <summary>
    ''' Returns the CampoBusca name for a list index, or Nothing for an index outside 0 to 4.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

    ''' <summary>
    ''' Returns the count for the chosen option; a result of 0 with _Err False means no row has the
    ''' current IDEmbarque.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As TipoCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function

#End Region

End Class
