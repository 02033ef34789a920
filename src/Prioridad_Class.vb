''' <summary>
''' Maps rows of the Prioridad table (IDPrioridad, Nombre, Porcentaje) onto properties and builds
''' SQL text to insert, update, delete, list, look up by key, search, count, and fill a dropdown.
''' Each operation gets a database object from TipoDB("strConnSQL"), runs its query and copies
''' DB.Err and DB.ErrorStr into _Err and _ErrorStr, so callers check those after each call.
''' Assigning Comando routes every later insert, update and delete through that command so they
''' share its transaction, while reads never use it. Callers set IDPrioridad (and Nombre, Porcentaje
''' for writes) before calling. CampoBusca/ValorBusca steer searches and CampoOrdena/TipoOrdena
''' steer ordering.
''' </summary>
Public Class Prioridad_Class
    Inherits EntidadGenerica_Class

#Region " Enums "

    ''' <summary>
    ''' Values 0, 1 and 2 are the combo indexes that _ComboSeleccion turns into column names, in the
    ''' same order as the column list ComboBusqueda passes without alias.
    ''' </summary>
    Private Enum TipoBusqueda
        IDPrioridad
        Nombre
        Porcentaje
    End Enum

    ''' <summary>
    ''' Two-entry variant matching the "IDPrioridad,Nombre" list used when bAlias is True.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDPrioridad
        Nombre
    End Enum

    Public Enum OpcionCuenta
        CuentaPorLlave
    End Enum

#End Region

#Region " Variables "

    ''' <summary>
    ''' Set to True by the Comando setter and never reset, so once a command is assigned, all later
    ''' writes on this instance run through it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    Private _Comando As Object

    Private _IDPrioridad As Integer
    Private _Nombre As String
    Private _Porcentaje As Decimal

#End Region

#Region " Propiedades "

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDPrioridad() As Integer
        Get
            Return _IDPrioridad
        End Get
        Set(ByVal Value As Integer)
            _IDPrioridad = Value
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

    Public Property Porcentaje() As Decimal
        Get
            ' Rounded both when stored and when read; for example, with nDECIMALES of 2, a value
            ' of 12.345 is kept as 12.34 because Math.Round defaults to rounding half to even.
            Return System.Math.Round(_Porcentaje, LORSANIX.General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Decimal)
            _Porcentaje = System.Math.Round(Value, LORSANIX.General_Module.nDECIMALES)
        End Set
    End Property

#End Region

#Region " Metodos "

    Private Sub _Agrega()
        Dim DB As Object
        Dim Query As String

        DB = LORSANIX.General_Module.TipoDB("strConnSQL")
        ' Values are concatenated into the SQL text. Quotes in Nombre are doubled, so O'Neil
        ' becomes 'O''Neil'. IDPrioridad is taken as given and is not generated here.
        Query = " INSERT INTO Prioridad(IDPrioridad,Nombre,Porcentaje)"
        Query = Query & " VALUES ("
        Query = Query & IDPrioridad.ToString & ","
        Query = Query & "'" & Replace(Nombre, "'", "''") & "',"
        ' Invariant culture keeps the decimal separator a dot (7.5, never 7,5) whatever the server
        ' culture is.
        Query = Query & Porcentaje.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"

        If _EsTransaccion Then
            DB.EjecutaDB(Query, Comando)
        Else
            DB.EjecutaDB(Query)
        End If

        ' Copied after every execution, so a successful call also overwrites an earlier error
        ' state.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim DB As Object
        Dim Query As String

        DB = LORSANIX.General_Module.TipoDB("strConnSQL")
        Query = " UPDATE Prioridad SET"
        Query = Query & " Nombre = '" & Replace(Nombre, "'", "''") & "',"
        Query = Query & " Porcentaje = " & Porcentaje.ToString(System.Globalization.CultureInfo.InvariantCulture)
        ' Only the row whose key equals the current IDPrioridad is changed. The key itself cannot
        ' be updated through this method.
        Query = Query & " WHERE IDPrioridad = " & IDPrioridad.ToString

        If _EsTransaccion Then
            DB.EjecutaDB(Query, Comando)
        Else
            DB.EjecutaDB(Query)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim DB As Object
        Dim Query As String
        Dim DS As DataSet

        DB = LORSANIX.General_Module.TipoDB("strConnSQL")
        Query = "SELECT IDPrioridad"
        ' With the alias, the key column comes back as Identificador, which _ClausulaOrdena also
        ' accepts as a sort column.
        If bAlias Then Query = Query & " AS Identificador"
        Query = Query & " ,Nombre, Porcentaje"
        Query = Query & " FROM Prioridad"
        Query = Query & _ClausulaOrdena()

        DS = DB.SeleccionaDB(Query, "Prioridad")

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object
        Dim Query As String
        Dim DS As DataSet

        DB = LORSANIX.General_Module.TipoDB("strConnSQL")
        Query = "SELECT IDPrioridad, Nombre, Porcentaje"
        Query = Query & " FROM Prioridad"
        Query = Query & " WHERE IDPrioridad = " & IDPrioridad.ToString

        DS = DB.SeleccionaDB(Query, "Prioridad")

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim DB As Object
        Dim Query As String
        Dim DS As DataSet

        DB = LORSANIX.General_Module.TipoDB("strConnSQL")
        Query = "SELECT IDPrioridad"
        If bAlias Then Query = Query & " AS Identificador"
        Query = Query & " ,Nombre, Porcentaje"
        Query = Query & " FROM Prioridad "

        ' An unrecognised CampoBusca adds no WHERE, so every row is returned. Nombre is a prefix
        ' match: ValorBusca "Al" gives LIKE 'Al%'.
        Select Case CampoBusca
            Case "IDPrioridad" : Query = Query & _CondicionNumerica("IDPrioridad", ValorBusca)
            Case "Nombre" : Query = Query & " WHERE Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Porcentaje" : Query = Query & _CondicionNumerica("Porcentaje", ValorBusca)
        End Select
        Query = Query & _ClausulaOrdena()

        DS = DB.SeleccionaDB(Query, "Prioridad")

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function

    Private Function _CondicionNumerica(ByVal Campo As String, ByVal Valor As String) As String
        Dim Numero As Decimal
        ' "" & Valor turns Nothing into an empty string. "12.5" yields WHERE Porcentaje = 12.5.
        ' Text that does not parse, such as "abc" or "", yields WHERE 1 = 0, so no rows come back.
        If Decimal.TryParse("" & Valor, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, Numero) Then
            Return " WHERE " & Campo & " = " & Numero.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return " WHERE 1 = 0"
    End Function

    Private Function _ClausulaOrdena() As String
        ' The sort column is limited to four names, compared without regard to case, and anything
        ' else falls back to IDPrioridad. Direction is kept only if it is ASC or DESC. For
        ' example, CampoOrdena "nombre" with TipoOrdena " desc " gives " ORDER BY nombre DESC".
        Dim Campo As String = Trim("" & CampoOrdena)
        Dim Tipo As String = UCase(Trim("" & TipoOrdena))
        Select Case UCase(Campo)
            Case "IDPRIORIDAD", "NOMBRE", "PORCENTAJE", "IDENTIFICADOR"
            Case Else : Campo = "IDPrioridad"
        End Select
        If Tipo <> "ASC" AndAlso Tipo <> "DESC" Then Tipo = ""
        Return " ORDER BY " & Campo & " " & Tipo
    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ' An index outside the chosen enum matches no case, and the caller then receives Nothing.
        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusqueda.IDPrioridad : Return "IDPrioridad"
                Case TipoBusqueda.Nombre : Return "Nombre"
                Case TipoBusqueda.Porcentaje : Return "Porcentaje"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDPrioridad : Return "IDPrioridad"
                Case TipoBusquedaAlias.Nombre : Return "Nombre"
            End Select
        End If
    End Function

    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        Dim DB As Object
        Dim Query As String
        Dim DS As DataSet
        Dim DT As DataTable
        Dim DR As DataRow

        DB = LORSANIX.General_Module.TipoDB("strConnSQL")
        Query = "SELECT IDPrioridad, Nombre FROM Prioridad"
        Query = Query & " ORDER BY IDPrioridad"

        DS = DB.SeleccionaDB(Query, "Prioridad")

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        ' The list is cleared and refilled only when the query succeeded, so on error the existing
        ' items stay. Each item shows Nombre and carries IDPrioridad as its value.
        If Not _Err Then
            DT = DS.Tables(0)

            ComboBox.Items.Clear()
            If DT.Rows.Count > 0 Then
                For Each DR In DT.Rows
                    ComboBox.Items.Add(DR.Item("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CType(DR.Item("IDPrioridad"), String)
                Next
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

    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Select Case OpcionCuenta
            ' CuentaPorLlave is the only option. Any other value leaves the query text as Nothing.
            Case LORSANIX.Prioridad_Class.OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " FROM Prioridad"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " WHERE IDPrioridad = " & IDPrioridad.ToString
        End Select
    End Function

    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim DB As Object
        Dim DS As DataSet
        Dim DT As DataTable
        Dim Query As String

        _CuentaPorCondicion = 0
        DB = LORSANIX.General_Module.TipoDB("strConnSQL")

        Query = Query & _CreaCuentaCondicion(OpcionCuenta)

        DS = DB.SeleccionaDB(Query, "Prioridad")

        If Not DB.err Then
            DT = DS.Tables(0)

            ' A null count is mapped to 0. The result stays 0 when the query fails. Unlike the
            ' other methods, _Err and _ErrorStr are written here only on failure.
            If DT.Rows.Count > 0 Then _CuentaPorCondicion = CType(IIf(DT.Rows(0).IsNull("nRegistros"), Nothing, DT.Rows(0).Item("nRegistros")), Integer)
        Else
            _Err = DB.Err
            _ErrorStr = DB.ErrorStr
        End If
    End Function

    Private Sub _Elimina()
        Dim DB As Object
        Dim Query As String

        DB = LORSANIX.General_Module.TipoDB("strConnSQL")
        Query = "DELETE FROM Prioridad"
        Query = Query & " WHERE IDPrioridad = " & IDPrioridad.ToString

        ' Inside a transaction the delete runs on the caller's command, so it commits or rolls
        ' back with that command's other statements.
        If _EsTransaccion Then
            DB.EjecutaDB(Query, Comando)
        Else
            DB.EjecutaDB(Query)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

#End Region

#Region " Metodos Publicos "

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Sub Elimina()
        _Elimina()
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

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        ' These column lists must stay in step with the TipoBusqueda and TipoBusquedaAlias orders
        ' that ComboSeleccion uses to decode the chosen index.
        If Not bAlias Then _ComboBusqueda("IDPrioridad, Nombre, Porcentaje", ddlBusqueda)
        If bAlias Then _ComboBusqueda("IDPrioridad,Nombre", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    ''' <summary>
    ''' Returns the number of rows whose key equals the current IDPrioridad, for example 0 before
    ''' Agrega has inserted the row and 1 after.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

#End Region

End Class
