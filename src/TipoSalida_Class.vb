' Maps rows of the TipoSalida table onto an object with an integer key and two text columns,
' building SQL text from the object's fields and handing it to the connection object that TipoDB
' returns for "strConnSQL". After each database call, the data-access method copies DB.Err and
' DB.ErrorStr into the inherited _Err and _ErrorStr, so callers check Err after every operation.
' Each public member only forwards to its private counterpart. Listing and searching take their
' sort order from the inherited CampoOrdena and TipoOrdena through _OrdenSQL. Searching also reads
' CampoBusca and ValorBusca, whose keys match the strings ComboSeleccion returns.
' SeleccionaProceso loads the row for the current IDTipoSalida into the fields, which is how
' readIndex turns an ID into its Nombre.
Imports System.Web.UI.WebControls

Public Class TipoSalida_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Chooses which count query _CreaCuentaCondicion builds; CuentaPorLlave is the only option.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave = 0
    End Enum

    ''' <summary>
    ''' Positions in the unaliased search list, in the same order as the field names ComboBusqueda
    ''' passes when bAlias is False.
    ''' </summary>
    Private Enum TipoBusqueda
        IDTipoSalida = 0
        Nombre = 1
        Fraccionar = 2
    End Enum

    ''' <summary>
    ''' The aliased list has only the key and Nombre, matching the "IDTipoSalida,Nombre" list
    ''' ComboBusqueda passes when bAlias is True.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDTipoSalida = 0
        Nombre = 1
    End Enum

    Private _IDTipoSalida As Integer
    Private _Nombre As String
    Private _Fraccionar As String

    Public Property IDTipoSalida() As Integer
        Get
            IDTipoSalida = _IDTipoSalida
        End Get
        Set(ByVal Value As Integer)
            _IDTipoSalida = Value
        End Set
    End Property
    Public Property Nombre() As String
        Get
            Nombre = _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property
    Public Property Fraccionar() As String
        Get
            Fraccionar = _Fraccionar
        End Get
        Set(ByVal Value As String)
            _Fraccionar = Value
        End Set
    End Property

    ''' <summary>
    ''' Inserts the current field values as a new row. The key is written exactly as set, and
    ''' nothing here generates it. Single quotes in text are doubled, so ab'c is written as 'ab''c'.
    ''' </summary>
    Private Sub _Agrega()
        Dim DB
        Dim strSQL As String

        DB = TipoDB("strConnSQL")

        strSQL = "INSERT INTO TipoSalida(" & _
        "IDTipoSalida," & _
        "Nombre," & _
        "Fraccionar" & _
        ")"
        strSQL = strSQL & " VALUES (" & _
         CStr(_IDTipoSalida) & _
         ",'" & Replace(_Nombre, "'", "''") & _
         "','" & Replace(_Fraccionar, "'", "''") & "')"

        DB.EjecutaDB(strSQL)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes by key only; Nombre and Fraccionar play no part in which row goes.
    ''' </summary>
    Private Sub _Elimina()
        Dim DB
        Dim strSQL As String

        DB = TipoDB("strConnSQL")

        strSQL = "DELETE FROM TipoSalida"
        strSQL = strSQL & " WHERE IDTipoSalida = " & _
         CStr(_IDTipoSalida)

        DB.EjecutaDB(strSQL)

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    ''' <summary>
    ''' Rewrites Nombre and Fraccionar of the row matching _IDTipoSalida; the key itself cannot be
    ''' changed this way.
    ''' </summary>
    Private Sub _Modifica()
        Dim DB
        Dim strSQL As String

        DB = TipoDB("strConnSQL")

        strSQL = "UPDATE TipoSalida "
        strSQL = strSQL & " SET Nombre = '" & Replace(_Nombre, "'", "''") & "',"
        strSQL = strSQL & " Fraccionar = '" & Replace(_Fraccionar, "'", "''") & "'"
        strSQL = strSQL & " WHERE IDTipoSalida = " & _
         CStr(_IDTipoSalida)

        DB.EjecutaDB(strSQL)

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    ''' <summary>
    ''' Returns every row. With bAlias the key column comes back as Identificador, which is the only
    ''' case in which _OrdenSQL accepts IDENTIFICADOR as a sort field.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim DB
        Dim strSQL As String
        Dim GetDatos As DataSet

        DB = TipoDB("strConnSQL")

        strSQL = "SELECT IDTipoSalida"
        If bAlias Then
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " ,Nombre"
        strSQL = strSQL & ", Fraccionar"
        strSQL = strSQL & " FROM TipoSalida"
        strSQL = strSQL & _OrdenSQL(bAlias)

        GetDatos = DB.SeleccionaDB(strSQL, "TipoSalida")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return GetDatos
    End Function
    ''' <summary>
    ''' Builds the ORDER BY clause, comparing CampoOrdena and TipoOrdena after trimming and
    ''' upper-casing. Only the listed column names and ASC or DESC can reach the SQL. Anything else,
    ''' or either value unset, falls back to ordering by IDTipoSalida. Example: " nombre " with
    ''' "desc" gives " ORDER BY Nombre DESC", while "Nombre" with "up" gives " ORDER BY
    ''' IDTipoSalida".
    ''' </summary>
    Private Function _OrdenSQL(ByVal bAlias As Boolean) As String
        Dim Campo As String = ""
        Dim Tipo As String = ""

        If Not (CampoOrdena = Nothing Or TipoOrdena = Nothing) Then
            Tipo = CStr(TipoOrdena).Trim().ToUpperInvariant()
            Select Case CStr(CampoOrdena).Trim().ToUpperInvariant()
                Case "IDTIPOSALIDA"
                    Campo = "IDTipoSalida"
                Case "NOMBRE"
                    Campo = "Nombre"
                Case "FRACCIONAR"
                    Campo = "Fraccionar"
                Case "IDENTIFICADOR"
                    ' Without the alias the column Identificador does not exist in the query, so
                    ' Campo stays empty and the default order applies.
                    If bAlias Then Campo = "Identificador"
            End Select
        End If

        If Campo = "" Or (Tipo <> "ASC" And Tipo <> "DESC") Then
            Return " ORDER BY IDTipoSalida"
        End If
        Return " ORDER BY " & Campo & " " & Tipo
    End Function
    ''' <summary>
    ''' Reads the row for the current key without ordering; _SeleccionaProceso relies on this.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim DB
        Dim strSQL As String
        Dim GetDatos As DataSet

        DB = TipoDB("strConnSQL")

        strSQL = "SELECT IDTipoSalida, Nombre, Fraccionar FROM TipoSalida"
        strSQL = strSQL & " WHERE IDTipoSalida = " & _
         CStr(_IDTipoSalida)

        GetDatos = DB.SeleccionaDB(strSQL, "TipoSalida")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return GetDatos
    End Function
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim DB
        Dim strSQL As String
        Dim GetDatos As DataSet

        DB = TipoDB("strConnSQL")

        strSQL = "SELECT IDTipoSalida"
        If bAlias Then
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " ,Nombre"
        strSQL = strSQL & ", Fraccionar"
        strSQL = strSQL & " FROM TipoSalida "
        ' These keys match the values ComboSeleccion returns, with or without the alias. Any other
        ' CampoBusca adds no WHERE, so every row comes back.
        Select Case CampoBusca
            Case "TipoSalida", "IDTipoSalida"
                ' Val reads the leading digits, so "12abc" becomes 12 and text with no digits
                ' becomes 0. Str adds a leading space to positive numbers, which the SQL ignores.
                strSQL = strSQL & " WHERE IDTipoSalida = " & Str(Val(ValorBusca))
            Case "Nombre"
                ' Prefix match: ValorBusca "Ca" finds every Nombre starting with Ca.
                strSQL = strSQL & " WHERE Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Fraccionar"
                strSQL = strSQL & " WHERE Fraccionar LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        strSQL = strSQL & _OrdenSQL(bAlias)

        GetDatos = DB.SeleccionaDB(strSQL, "TipoSalida")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return GetDatos
    End Function
    ''' <summary>
    ''' Fills the fields from the row matching _IDTipoSalida. When no row exists, _Err is set with a
    ''' message naming the key. On a failed query the fields keep their earlier values.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dsProceso As DataSet
        Dim dtProceso As DataTable

        dsProceso = _SeleccionaLlave()
        If Not _Err Then
            dtProceso = dsProceso.Tables(0)
            If dtProceso.Rows.Count > 0 Then
                _IDTipoSalida = dtProceso.Rows(0)("IDTipoSalida")
                _Nombre = dtProceso.Rows(0)("Nombre")
                _Fraccionar = dtProceso.Rows(0)("Fraccionar")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad TipoSalida" & _
                " para el IDTipoSalida " & _
                CStr(_IDTipoSalida)
            End If
        End If

        ' Both the data set and its table are disposed on every path, including failures.
        If Not dsProceso Is Nothing Then
            dsProceso.Dispose()
            dsProceso = Nothing
        End If
        If Not dtProceso Is Nothing Then
            dtProceso.Dispose()
            dtProceso = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Returns the highest key in the table. Val turns the returned text into a number, yielding 0
    ''' when that text holds no digits.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim DB
        Dim strSQL As String
        Dim MaxRegistros As Long

        DB = TipoDB("strConnSQL")

        strSQL = "SELECT Max(IDTipoSalida) FROM TipoSalida"

        MaxRegistros = Val(CStr(DB.CampoDB(strSQL)))
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return MaxRegistros
    End Function

    ''' <summary>
    ''' Turns a list position into the CampoBusca key _SeleccionaBusca expects. Position 0 gives
    ''' "TipoSalida" unaliased and "IDTipoSalida" aliased; both filter by key. A position with no
    ''' match, such as 2 with the alias, returns Nothing, which makes the search return every row.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, _
                Optional ByVal bAlias As Boolean = False) As String
        Dim Valor As String

        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDTipoSalida
                    Valor = "TipoSalida"
                Case TipoBusqueda.Nombre
                    Valor = "Nombre"
                Case TipoBusqueda.Fraccionar
                    Valor = "Fraccionar"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDTipoSalida
                    Valor = "IDTipoSalida"
                Case TipoBusquedaAlias.Nombre
                    Valor = "Nombre"
            End Select
        End If

        Return Valor
    End Function
    ''' <summary>
    ''' Fills the dropdown with Nombre as text and the key as value, in key order. The items are
    ''' cleared only after a successful query, so on error the old items remain.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim DB
        Dim strSQL As String
        Dim GetDatos As DataSet
        Dim dtCombo As DataTable
        Dim drCombo As DataRow

        DB = TipoDB("strConnSQL")

        strSQL = "SELECT IDTipoSalida, Nombre FROM TipoSalida"
        strSQL = strSQL & " ORDER BY IDTipoSalida"
        GetDatos = DB.SeleccionaDB(strSQL, "TipoSalida")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        If Not _Err Then
            dtCombo = GetDatos.Tables(0)

            ComboBox.Items.Clear()
            If dtCombo.Rows.Count > 0 Then
                For Each drCombo In dtCombo.Rows
                    ComboBox.Items.Add(drCombo("Nombre"))
                    ' The value goes onto the item just added, which is always the last one.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = _
                        drCombo("IDTipoSalida")
                Next
            End If
        End If
        If Not GetDatos Is Nothing Then
            GetDatos.Dispose()
            GetDatos = Nothing
        End If
        If Not dtCombo Is Nothing Then
            dtCombo.Dispose()
            dtCombo = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds the count query for the chosen option; any other option returns Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim strSQL As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM TipoSalida"
                strSQL = strSQL & " WHERE IDTipoSalida = " & _
                 _IDTipoSalida.ToString
        End Select

        Return strSQL
    End Function
    ''' <summary>
    ''' Counts the rows that match the chosen condition. Cuenta is an Integer, so the Double
    ''' returned is always whole. A NULL count becomes 0, and so does a query that fails or returns
    ''' no row.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim DB
        Dim strSQL As String
        Dim GetDatos As DataSet
        Dim dtCuenta As DataTable
        Dim Cuenta As Integer

        Cuenta = 0
        DB = TipoDB("strConnSQL")

        ' strSQL is still Nothing here, and concatenating Nothing leaves just the built query.
        strSQL = strSQL & _CreaCuentaCondicion(OpcionCuenta)
        GetDatos = DB.SeleccionaDB(strSQL, "TipoSalida")

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        If Not DB.err Then
            dtCuenta = GetDatos.Tables(0)

            If dtCuenta.Rows.Count > 0 Then
                Cuenta = IIf(dtCuenta.Rows(0).IsNull("nRegistros"), Nothing, _
                            dtCuenta.Rows(0)("nRegistros"))
            End If
        End If

        If Not GetDatos Is Nothing Then
            GetDatos.Dispose()
            GetDatos = Nothing
        End If
        If Not dtCuenta Is Nothing Then
            dtCuenta.Dispose()
            dtCuenta = Nothing
        End If

        Return Cuenta
    End Function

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
    ''' <summary>
    ''' The field names are listed in the same order as the TipoBusqueda and TipoBusquedaAlias
    ''' values.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, _
                Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDTipoSalida, Nombre, Fraccionar", _
                    ddlBusqueda)
        Else
            _ComboBusqueda("IDTipoSalida,Nombre", _
                    ddlBusqueda)
        End If
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer, _
                Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function
    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    ''' <summary>
    ''' Looks up an ID's Nombre without keeping an instance. The result is Nothing when the row is
    ''' missing or the query fails. An _ID outside the Integer range makes CInt throw before any
    ''' query runs.
    ''' </summary>
    Public Shared Function readIndex(ByVal _ID As Long) As String
        Dim obj As New TipoSalida_Class

        obj.IDTipoSalida = CInt(_ID)
        obj.SeleccionaProceso()
        If Not obj.Err Then
            readIndex = obj.Nombre
        Else
            readIndex = Nothing
        End If
    End Function

    ''' <summary>
    ''' Example: with CuentaPorLlave this returns the number of rows whose key equals the current
    ''' IDTipoSalida.
    ''' </summary>
    Public Function CuentaPorCondicion( _
            ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
