''' <summary>
''' Stores and queries package labels by building SQL text from the entity's properties and passing
''' it to a late-bound database object from TipoDB("strConnSQL"). Each public method forwards to a
''' private worker that composes the statement, runs it, and copies the database object's Err and
''' ErrorStr into the entity's error fields. Setting Comando makes later writes and reads run on
''' that command, and setting Conexion makes reads use that connection; neither flag is ever
''' cleared. Callers should check the error fields after each call, because this code reports
''' failures there rather than raising them.
''' </summary>
Public Class EtiquetaEmpaque_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Chooses which SELECT _CreaCadenaConsulta builds for Selecciona.
    ''' </summary>
    Public Enum TipoConsulta
        PorIDEmbarque
        PorIDEmbarqueExcluyendoEmpaques
        PorIDEmbarqueSinExcluirEmpaques
    End Enum
    ''' <summary>
    ''' Chooses the sub-query that decides which EtiquetaMaestra rows Elimina(OpcionElimina)
    ''' deletes: pending picking tasks (DetalleTareaSurtido) or recorded picks (RegistroSurtido).
    ''' </summary>
    Public Enum TipoElimina
        EnEmbarqueLiberacion
        EnEmbarqueCierre
    End Enum


#Region "Propiedades"

    Private _Comando As Object
    ''' <summary>
    ''' Assigning any value, Nothing included, turns on transaction mode for every later write and
    ''' read of this instance. There is no way to turn it off again.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
    Private _EsTransaccion As Boolean = False

    Private _Conexion As Object
    ''' <summary>
    ''' Assigning a value makes reads use this connection when no Comando has been set. Writes
    ''' ignore it and open their own connection.
    ''' </summary>
    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(ByVal value As Object)
            _Conexion = value
            _ConConexion = True
        End Set
    End Property
    Private _ConConexion As Boolean = False


    Private _EtiquetaEmpaque As String
    Public Property EtiquetaEmpaque() As String
        Get
            Return _EtiquetaEmpaque
        End Get
        Set(ByVal value As String)
            _EtiquetaEmpaque = value
        End Set
    End Property
    Private _IDBodega As Long
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property
    Private _IDEmbarque As String
    Public Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal value As String)
            _IDEmbarque = value
        End Set
    End Property
    Private _IDDetalleEmbarque As Long
    Public Property IDDetalleEmbarque() As Long
        Get
            Return _IDDetalleEmbarque
        End Get
        Set(ByVal value As Long)
            _IDDetalleEmbarque = value
        End Set
    End Property

    Private _Peso As Double
    Public Property Peso() As Double
        Get
            Return _Peso
        End Get
        Set(ByVal value As Double)
            _Peso = value
        End Set
    End Property
    Private _IDBascula As Integer
    Public Property IDBascula() As Integer
        Get
            Return _IDBascula
        End Get
        Set(ByVal value As Integer)
            _IDBascula = value
        End Set
    End Property

    Private _CantidadEmpaque As Double
    Public Property CantidadEmpaque() As Double
        Get
            Return _CantidadEmpaque
        End Get
        Set(ByVal value As Double)
            _CantidadEmpaque = value
        End Set
    End Property
    Private _NombreBodega As String
    ''' <summary>
    ''' Filled only by SeleccionaProceso from the Bodega join, so it stays Nothing until a
    ''' successful lookup.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

#End Region


#Region "Metodos Generador"

    ''' <summary>
    ''' Single quotes in the label are doubled, so a label such as O'K is stored as the literal O'K
    ''' and not treated as the end of the string.
    ''' </summary>
    Private Sub _Agrega()
        Dim DBEtiquetaEmpaque As Object = TipoDB("strConnSQL")

        Dim strSQL As String = "INSERT INTO EtiquetaEmpaque (EtiquetaEmpaque, IDBodega)"
        strSQL &= " VALUES ('" & Replace(EtiquetaEmpaque.ToString, "'", "''") & "'," & IDBodega.ToString & ")"

        If _EsTransaccion = True Then
            DBEtiquetaEmpaque.EjecutaDB(strSQL, Comando)
        Else
            DBEtiquetaEmpaque.EjecutaDB(strSQL)
        End If

        _Err = DBEtiquetaEmpaque.Err
        _ErrorStr = DBEtiquetaEmpaque.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by label alone, with no IDBodega filter, so every row carrying that label is
    ''' removed.
    ''' </summary>
    Private Sub _Elimina()
        Dim DBEtiquetaEmpaque As Object = TipoDB("strConnSQL")

        Dim strSQL As String = "DELETE FROM EtiquetaEmpaque"
        strSQL &= " WHERE EtiquetaEmpaque = '" & Replace(EtiquetaEmpaque.ToString, "'", "''") & "'"


        If _EsTransaccion = True Then
            DBEtiquetaEmpaque.EjecutaDB(strSQL, Comando)
        Else
            DBEtiquetaEmpaque.EjecutaDB(strSQL)
        End If

        _Err = DBEtiquetaEmpaque.Err
        _ErrorStr = DBEtiquetaEmpaque.ErrorStr
    End Sub

    ''' <summary>
    ''' Both options filter on the same IDEmbarque and IDDetalleEmbarque pair and differ only in the
    ''' source table of the sub-query. A value outside the enum returns an empty string.
    ''' </summary>
    Private Function CreaCadenaElimina(ByVal OpcionElimina As TipoElimina) As String
        Dim strSQL As String = ""

        Select Case OpcionElimina
            Case TipoElimina.EnEmbarqueLiberacion
                strSQL = "DELETE FROM EtiquetaMaestra"
                strSQL &= " WHERE EtiquetaMaestra IN (SELECT EtiquetaMaestra FROM DetalleTareaSurtido"
                strSQL &= " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
                strSQL &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString & ")"
            Case TipoElimina.EnEmbarqueCierre
                strSQL = "DELETE FROM EtiquetaMaestra"
                strSQL &= " WHERE EtiquetaMaestra IN (SELECT EtiquetaMaestra FROM RegistroSurtido"
                strSQL &= " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
                strSQL &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString & ")"
        End Select
        Return strSQL
    End Function

    ''' <summary>
    ''' Reads current picks (RegistroSurtido) and archived picks (HistRegistroSurtido) and combines
    ''' them, summing CantidadSurtida per label, warehouse and shipment.
    ''' </summary>
    Private Function _ConsultaPorIDEmbarque() As String
        Dim strSQL As String = ""
        strSQL = "SELECT A.EtiquetaMaestra AS EtiquetaEmpaque, A.IDBodega, B.Nombre AS NombreBodega, A.IDEmbarque, SUM(A.CantidadSurtida) AS CantidadSurtida"
        strSQL &= " FROM RegistroSurtido AS A WITH (NOLOCK) LEFT OUTER JOIN Bodega AS B WITH (NOLOCK) ON A.IDBodega = B.IDBodega"
        strSQL &= " WHERE A.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        ' In VB a string compared with Nothing is compared with "", so both Nothing and an empty
        ' label skip this filter and return every label of the shipment.
        If EtiquetaEmpaque <> Nothing Then
            strSQL &= " AND A.EtiquetaMaestra = '" & Replace(EtiquetaEmpaque, "'", "''") & "'"
        End If
        strSQL &= " GROUP BY A.EtiquetaMaestra, A.IDBodega, B.Nombre, A.IDEmbarque"
        ' UNION drops rows that are identical in both tables. A label with the same warehouse and
        ' sum in current and archived picks appears once, but differing sums give two rows.
        strSQL &= " UNION"
        strSQL &= " SELECT A.EtiquetaMaestra AS EtiquetaEmpaque, A.IDBodega, B.Nombre AS NombreBodega, A.IDEmbarque, SUM(A.CantidadSurtida) AS CantidadSurtida"
        strSQL &= " FROM HistRegistroSurtido AS A WITH (NOLOCK) LEFT OUTER JOIN Bodega AS B WITH (NOLOCK) ON A.IDBodega = B.IDBodega"
        strSQL &= " WHERE A.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        If EtiquetaEmpaque <> Nothing Then
            strSQL &= " AND A.EtiquetaMaestra = '" & Replace(EtiquetaEmpaque, "'", "''") & "'"
        End If
        strSQL &= " GROUP BY A.EtiquetaMaestra, A.IDBodega, B.Nombre, A.IDEmbarque"

        Return strSQL
    End Function

    ''' <summary>
    ''' Turns EtiquetaEmpaque, read as a comma-separated list, into quoted SQL literals. Values may
    ''' be wrapped in single quotes, with '' standing for one quote, and whitespace outside quotes
    ''' is dropped. For example, A1, 'B 2','O''K' yields 'A1','B 2','O''K'. An input of A,,B yields
    ''' 'A','','B'.
    ''' </summary>
    Private Function _ListaEtiquetas() As String
        Dim Texto As String = If(EtiquetaEmpaque, "")
        ' A blank or whitespace-only input is returned unchanged rather than as a quoted empty
        ' item. Callers test it with Trim.
        If Texto.Trim = "" Then
            Return Texto
        End If
        Dim Valores As New System.Collections.Generic.List(Of String)
        Dim Actual As New System.Text.StringBuilder
        Dim EnComillas As Boolean = False
        Dim i As Integer = 0
        While i < Texto.Length
            Dim c As Char = Texto(i)
            If EnComillas Then
                If c = "'"c Then
                    ' A doubled quote inside a quoted value becomes a literal quote, and the index
                    ' skips the second quote. A single quote closes the value instead.
                    If i + 1 < Texto.Length AndAlso Texto(i + 1) = "'"c Then
                        Actual.Append("'"c)
                        i += 1
                    Else
                        EnComillas = False
                    End If
                Else
                    Actual.Append(c)
                End If
            ElseIf c = "'"c Then
                EnComillas = True
            ElseIf c = ","c Then
                Valores.Add("'" & Replace(Actual.ToString, "'", "''") & "'")
                Actual.Length = 0
            ElseIf Not Char.IsWhiteSpace(c) Then
                Actual.Append(c)
            End If
            i += 1
        End While
        ' The last value has no trailing comma, so it is added here. A trailing comma therefore
        ' produces a final '' item.
        Valores.Add("'" & Replace(Actual.ToString, "'", "''") & "'")
        Return String.Join(",", Valores)
    End Function

    Private Function _ConsultaPorIDEmbarqueExcluyendoEmpaques() As String
        Dim Lista As String = _ListaEtiquetas()
        ' When the list is blank, the NOT IN clause is omitted and every label of the shipment is
        ' returned.
        Dim Excluye As String = If(Lista.Trim = "", "", " AND A.EtiquetaMaestra NOT IN (" & Lista & ")")
        ' The first SELECT names its column EtiquetaMaestra, and SQL Server takes UNION column
        ' names from the first SELECT. The result column is therefore EtiquetaMaestra, not
        ' EtiquetaEmpaque as in the PorIDEmbarque query.
        Return "SELECT A.EtiquetaMaestra, A.IDBodega, B.Nombre AS NombreBodega, A.IDEmbarque, SUM(A.CantidadSurtida) AS CantidadSurtida" & _
        " FROM RegistroSurtido AS A WITH (NOLOCK) LEFT OUTER JOIN Bodega AS B WITH (NOLOCK) ON A.IDBodega = B.IDBodega" & _
        " WHERE A.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'" & _
        Excluye & _
        " GROUP BY A.EtiquetaMaestra, A.IDBodega, B.Nombre, A.IDEmbarque" & _
        " UNION" & _
        " SELECT A.EtiquetaMaestra AS EtiquetaEmpaque, A.IDBodega, B.Nombre AS NombreBodega, A.IDEmbarque, SUM(A.CantidadSurtida) AS CantidadSurtida" & _
        " FROM HistRegistroSurtido AS A WITH (NOLOCK) LEFT OUTER JOIN Bodega AS B WITH (NOLOCK) ON A.IDBodega = B.IDBodega" & _
        " WHERE A.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'" & _
        Excluye & _
        " GROUP BY A.EtiquetaMaestra, A.IDBodega, B.Nombre, A.IDEmbarque"
    End Function

    ''' <summary>
    ''' Reads the EtiquetaEmpaque table itself, keeping only the listed labels for the shipment. The
    ''' inner join drops labels whose IDBodega has no Bodega row.
    ''' </summary>
    Private Function _ConsultaPorIDEmbarqueSinExcluirEmpaques() As String
        Return "SELECT EE.EtiquetaEmpaque, EE.IDBodega, B.Nombre as NombreBodega,EE.IDEmbarque,EE.CantidadEmpaque" & _
               " FROM EtiquetaEmpaque AS EE WITH (NOLOCK) INNER JOIN Bodega AS B WITH (NOLOCK) ON EE.IDBodega = B.IDBodega" & _
               " WHERE EE.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'" & _
               "   And EE.EtiquetaEmpaque  IN (" & _ListaEtiquetas() & ")"
    End Function


    ''' <summary>
    ''' Dispatches on the enum. A value outside it yields an empty string, which is then sent to
    ''' SeleccionaDB.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal _TipoConsulta As TipoConsulta) As String
        Dim strSQL As String = ""

        Select Case _TipoConsulta
            Case TipoConsulta.PorIDEmbarque
                strSQL = _ConsultaPorIDEmbarque()
            Case TipoConsulta.PorIDEmbarqueExcluyendoEmpaques
                strSQL = _ConsultaPorIDEmbarqueExcluyendoEmpaques()
            Case TipoConsulta.PorIDEmbarqueSinExcluirEmpaques
                strSQL = _ConsultaPorIDEmbarqueSinExcluirEmpaques()

        End Select
        Return strSQL
    End Function

    ''' <summary>
    ''' Overload of _Elimina that removes EtiquetaMaestra rows chosen by CreaCadenaElimina, not
    ''' EtiquetaEmpaque rows.
    ''' </summary>
    Private Sub _Elimina(ByVal OpcionElimina As TipoElimina)
        Dim DBEtiquetaMaestra As Object = TipoDB("strConnSQL")

        Dim strSQL As String = CreaCadenaElimina(OpcionElimina)


        If _EsTransaccion = True Then
            DBEtiquetaMaestra.EjecutaDB(strSQL, Comando)
        Else
            DBEtiquetaMaestra.EjecutaDB(strSQL)
        End If

        _Err = DBEtiquetaMaestra.Err
        _ErrorStr = DBEtiquetaMaestra.ErrorStr
    End Sub

    Private Function _Selecciona(ByVal _TipoConsulta As TipoConsulta) As DataSet
        Dim DBEtiquetaEmpaque As Object = TipoDB("strConnSQL")

        Dim strSQL As String = _CreaCadenaConsulta(_TipoConsulta)

        Dim Dataset_EtiquetaEmpaque As DataSet

        ' Precedence is command first, then the caller's connection, then a new connection. The
        ' result table is always named EtiquetaEmpaque.
        If _EsTransaccion = True Then
            Dataset_EtiquetaEmpaque = DBEtiquetaEmpaque.SeleccionaDB(strSQL, "EtiquetaEmpaque", Comando)
        ElseIf _ConConexion = True Then
            Dataset_EtiquetaEmpaque = DBEtiquetaEmpaque.SeleccionaDB(strSQL, "EtiquetaEmpaque", Conexion)
        Else
            Dataset_EtiquetaEmpaque = DBEtiquetaEmpaque.SeleccionaDB(strSQL, "EtiquetaEmpaque")
        End If

        _Err = DBEtiquetaEmpaque.Err
        _ErrorStr = DBEtiquetaEmpaque.ErrorStr
        Return Dataset_EtiquetaEmpaque
    End Function
    ''' <summary>
    ''' Looks up a single label by exact value. The inner join means a label whose warehouse is
    ''' missing from Bodega is reported as not found.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim DBEtiquetaEmpaque As Object = TipoDB("strConnSQL")

        Dim strSQL As String = "SELECT EE.EtiquetaEmpaque, EE.IDBodega, B.Nombre as NombreBodega"
        strSQL &= " FROM EtiquetaEmpaque AS EE WITH (NOLOCK) INNER JOIN Bodega AS B WITH (NOLOCK) ON EE.IDBodega = B.IDBodega"
        strSQL &= " WHERE EE.EtiquetaEmpaque = '" & Replace(EtiquetaEmpaque, "'", "''") & "'"

        Dim Dataset_EtiquetaEmpaque As DataSet

        If _EsTransaccion = True Then
            Dataset_EtiquetaEmpaque = DBEtiquetaEmpaque.SeleccionaDB(strSQL, "EtiquetaEmpaque", Comando)
        ElseIf _ConConexion = True Then
            Dataset_EtiquetaEmpaque = DBEtiquetaEmpaque.SeleccionaDB(strSQL, "EtiquetaEmpaque", Conexion)
        Else
            Dataset_EtiquetaEmpaque = DBEtiquetaEmpaque.SeleccionaDB(strSQL, "EtiquetaEmpaque")
        End If

        _Err = DBEtiquetaEmpaque.Err
        _ErrorStr = DBEtiquetaEmpaque.ErrorStr
        Return Dataset_EtiquetaEmpaque
    End Function
    ''' <summary>
    ''' Loads warehouse data for the label already set in EtiquetaEmpaque into this instance,
    ''' overwriting IDBodega and filling NombreBodega. Only the first row is used.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim Dataset_EtiquetaMaestra As DataSet = _SeleccionaLlave()
        Dim Tabla_EtiquetaMaestra As DataTable
        ' When the query already failed, the fields keep their old values and the query's error is
        ' left as is.
        If _Err = False Then
            Tabla_EtiquetaMaestra = Dataset_EtiquetaMaestra.Tables(0)
            If Tabla_EtiquetaMaestra.Rows.Count > 0 Then
                With Tabla_EtiquetaMaestra.Rows(0)
                    EtiquetaEmpaque = .Item("EtiquetaEmpaque")
                    IDBodega = .Item("IDBodega")
                    _NombreBodega = .Item("NombreBodega")
                End With
            Else
                ' A query that succeeds but returns no rows is still turned into an error, so
                ' callers need only check _Err.
                _Err = True
                _ErrorStr = "Falta información en la entidad EtiquetaMaestra para la EtiquetaMaestra " & EtiquetaEmpaque.ToString
            End If
        End If


        ' Both objects are disposed even after an error. The table is Nothing when the query
        ' failed.
        If Dataset_EtiquetaMaestra Is Nothing = False Then
            Dataset_EtiquetaMaestra.Dispose()
            Dataset_EtiquetaMaestra = Nothing
        End If
        If Tabla_EtiquetaMaestra Is Nothing = False Then
            Tabla_EtiquetaMaestra.Dispose()
            Tabla_EtiquetaMaestra = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Writes a history entry before and after the UPDATE through Empaque_Class, using user SYS and
    ''' the markers INICIA-UPDATE-CLASE and TERMINA-UPDATE-CLASE.
    ''' </summary>
    Private Sub _Modifica()
        Dim DBEtiquetaEmpaque As Object
        Dim strSQL As String
        Dim pEmpaque As New Empaque_Class
        Dim mIDEmbarque As String = IDEmbarque
        DBEtiquetaEmpaque = TipoDB("strConnSQL")
        ' The history call gets NA when no shipment is set. The UPDATE itself still tests the
        ' original IDEmbarque.
        If mIDEmbarque = Nothing Then
            mIDEmbarque = "NA"
        End If
        pEmpaque.RegistraHistEtiquetaEmpaque(mIDEmbarque, "SYS", EtiquetaEmpaque.Trim, _
                                                 CantidadEmpaque, 0, 0, "", "INICIA-UPDATE-CLASE")

        ' Each SET item is included only when its value is non-zero or non-empty. For example,
        ' Peso 12.5, IDBascula 0, IDEmbarque E1 and CantidadEmpaque 3 give SET Peso = 12.5 ,
        ' IDEmbarque = 'E1', CantidadEmpaque = 3.
        strSQL = "UPDATE EtiquetaEmpaque SET"
        If Peso <> 0 Then
            strSQL &= " Peso = " & Peso.ToString
        End If
        If Peso <> 0 And IDBascula <> 0 Then
            strSQL &= " , "
        End If
        If IDBascula <> 0 Then
            strSQL &= " IDBascula = " & IDBascula.ToString
        End If
        ' This separator is needed only when a Peso or IDBascula item was written before the
        ' shipment items.
        If (Peso <> 0 Or IDBascula <> 0) And IDEmbarque <> Nothing Then
            strSQL &= " , "
        End If

        ' CantidadEmpaque is updated only together with IDEmbarque. Setting a quantity without a
        ' shipment leaves it unchanged.
        If IDEmbarque <> Nothing Then
            strSQL &= " IDEmbarque = '" & Replace(IDEmbarque.ToString, "'", "''") & "',"
            strSQL &= " CantidadEmpaque = " & CantidadEmpaque
        End If

        ' Matches on both warehouse and trimmed label, unlike _Elimina(), which matches on the
        ' label only.
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND EtiquetaEmpaque = '" & Replace(EtiquetaEmpaque.Trim, "'", "''") & "'"


        If _EsTransaccion = True Then
            DBEtiquetaEmpaque.EjecutaDB(strSQL, Comando)
        Else
            DBEtiquetaEmpaque.EjecutaDB(strSQL)
        End If
        _Err = DBEtiquetaEmpaque.Err
        _ErrorStr = DBEtiquetaEmpaque.ErrorStr

        ' The closing history entry is written only after a successful UPDATE. A failure leaves
        ' only the opening entry.
        If _Err = False Then
            pEmpaque.RegistraHistEtiquetaEmpaque(mIDEmbarque, "SYS", EtiquetaEmpaque.Trim, _
                                                 CantidadEmpaque, 0, 0, "", "TERMINA-UPDATE-CLASE")
        End If
    End Sub
#End Region

#Region "Metodos"

    Public Sub Agrega()
        _Agrega()
    End Sub


    Public Sub Elimina()
        _Elimina()
    End Sub
    ''' <summary>
    ''' Deletes EtiquetaMaestra rows for IDEmbarque and IDDetalleEmbarque. The parameterless Elimina
    ''' deletes the EtiquetaEmpaque row for the label.
    ''' </summary>
    Public Sub Elimina(ByVal OpcionElimina As TipoElimina)
        _Elimina(OpcionElimina)
    End Sub


    Public Function Selecciona(ByVal _TipoConsulta As TipoConsulta) As DataSet
        Return _Selecciona(_TipoConsulta)
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub


    Public Sub Modifica()
        _Modifica()
    End Sub
#End Region


End Class
