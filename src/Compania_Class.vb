' Maps one row of the Compania table onto this object's properties and builds every SQL statement
' for it as text. Values are spliced in with quotes doubled by _Sql, and empty text becomes NULL.
' Each statement runs through the data object returned by TipoDB("strConnSQL"), and its Err and
' ErrorStr are copied into the inherited _Err and _ErrorStr for the caller to check. The public
' methods only forward to private ones. Searching and sorting read the inherited CampoBusca,
' ValorBusca, CampoOrdena and TipoOrdena, and keyed operations need IDCompania set first.
Imports Microsoft.VisualBasic

''' <summary>
''' Fecha de elaboración: Viernes, 12 de Marzo de 2010
''' </summary>
Public Class Compania_Class
    Inherits EmpresaGenerica_Class

#Region "Estructura"
    ''' <summary>
    ''' Backing field for the primary key. It is written into INSERT and into every WHERE clause as
    ''' a bare number, never quoted.
    ''' </summary>
    Dim _IDCompania As Long
    ''' <summary>
    ''' Backing field for Nmonico. The table definition at the end gives its column as VarChar (3),
    ''' so longer text is left for the database to reject or cut.
    ''' </summary>
    Dim _Nmonico As String

    ''' <summary>
    ''' Only CuentaPorLlave exists, and _CreaCuentaCondicion builds SQL for that case alone.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
    End Enum

#End Region

#Region "Enumeradores privados"
    ''' <summary>
    ''' The values 0 to 5 are mapped to column names by _ComboSeleccion. They follow the same order
    ''' as the comma list ComboBusqueda passes, so keep the two in step when adding a search column.
    ''' </summary>
    Private Enum TipoBusqueda
        IDCompania
        Nombre
        RazonSocial
        RFC
        Nmonico
        CorreoElectronico
    End Enum

    ''' <summary>
    ''' Reduced search list used when bAlias is True. Its order matches the two-column list in
    ''' ComboBusqueda.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDCompania
        Nombre
    End Enum

#End Region

#Region "Propiedades"
    ''' <summary>
    ''' The key that _Elimina, _Modifica, _SeleccionaLlave, _SeleccionaProceso and the count query
    ''' filter on. _Agrega inserts it explicitly, and Maximo reads the current highest value.
    ''' </summary>
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain accessor. _Agrega and _Modifica write an empty or Nothing value as NULL, and
    ''' _SeleccionaProceso reads NULL back as Nothing.
    ''' </summary>
    Public Property Nmonico() As String
        Get
            Return _Nmonico
        End Get
        Set(ByVal Value As String)
            _Nmonico = Value
        End Set
    End Property

#End Region

#Region "Métodos"

#Region "Métodos operativos"
    ''' <summary>
    ''' Builds one INSERT that lists 23 columns and 23 values in the same order. A column added to
    ''' the list needs its value added at the same position.
    ''' </summary>
    Private Sub _Agrega()
        Dim objDatos As Object
        Dim strCampos As String
        Dim strValores As String


        objDatos = TipoDB("strConnSQL")

        strCampos = "INSERT INTO Compania (IDCompania,Nombre,RazonSocial,RFC,NMonico,CalleNumero,"
        strCampos += " ColoniaPoblacion,DelegacionMunicipio,EstadoFederativo,Pais,CodigoPostal,Lada,"
        strCampos += " Telefono1,Telefono2,Fax,CorreoElectronico,Contacto,Observacion,Nota1,Nota2,DestinatarioWMS,DestinatarioInterfaz,LogoCia)"

        strValores = " VALUES ("

        ' The key goes in unquoted because the column is numeric.
        strCampos += strValores & IDCompania.ToString & ","

        ' Nombre and RazonSocial are always quoted because the table marks them NOT NULL. A
        ' Nothing value passes through _Sql unchanged and concatenates as '', an empty string
        ' rather than NULL.
        strCampos += "'" & _Sql(Nombre) & "',"
        strCampos += "'" & _Sql(RazonSocial) & "',"
        ' In VB, comparing with vbNullString is True for both Nothing and "", so either gives
        ' NULL. For example, RFC "O'Hara" becomes 'O''Hara', and "" becomes NULL. IIf evaluates
        ' both branches, but _Sql accepts Nothing, so that is harmless here.
        strCampos += IIf(RFC = vbNullString, "NULL", "'" & _Sql(RFC) & "'") & ","
        strCampos += IIf(Nmonico = vbNullString, "NULL", "'" & _Sql(Nmonico) & "'") & ","
        strCampos += IIf(CalleNumero = vbNullString, "NULL", "'" & _Sql(CalleNumero) & "'") & ","
        strCampos += IIf(ColoniaPoblacion = vbNullString, "NULL", "'" & _Sql(ColoniaPoblacion) & "'") & ","
        strCampos += IIf(DelegacionMunicipio = vbNullString, "NULL", "'" & _Sql(DelegacionMunicipio) & "'") & ","
        strCampos += IIf(EstadoFederativo = vbNullString, "NULL", "'" & _Sql(EstadoFederativo) & "'") & ","
        strCampos += IIf(Pais = vbNullString, "NULL", "'" & _Sql(Pais) & "'") & ","
        strCampos += IIf(CodigoPostal = vbNullString, "NULL", "'" & _Sql(CodigoPostal) & "'") & ","
        strCampos += IIf(Lada = vbNullString, "NULL", "'" & _Sql(Lada) & "'") & ","
        strCampos += IIf(Telefono1 = vbNullString, "NULL", "'" & _Sql(Telefono1) & "'") & ","
        strCampos += IIf(Telefono2 = vbNullString, "NULL", "'" & _Sql(Telefono2) & "'") & ","
        strCampos += IIf(Fax = vbNullString, "NULL", "'" & _Sql(Fax) & "'") & ","
        strCampos += IIf(CorreoElectronico = vbNullString, "NULL", "'" & _Sql(CorreoElectronico) & "'") & ","
        strCampos += IIf(Contacto = vbNullString, "NULL", "'" & _Sql(Contacto) & "'") & ","
        strCampos += IIf(Observacion = vbNullString, "NULL", "'" & _Sql(Observacion) & "'") & ","
        strCampos += IIf(Nota1 = vbNullString, "NULL", "'" & _Sql(Nota1) & "'") & ","
        strCampos += IIf(Nota2 = vbNullString, "NULL", "'" & _Sql(Nota2) & "'") & ","
        strCampos += IIf(DestinatarioWMS = vbNullString, "NULL", "'" & _Sql(DestinatarioWMS) & "'") & ","
        strCampos += IIf(DestinatarioInterfaz = vbNullString, "NULL", "'" & _Sql(DestinatarioInterfaz) & "'") & ","
        ' The last value closes the VALUES parenthesis instead of adding a comma.
        strCampos += IIf(LogoCia = vbNullString, "NULL", "'" & _Sql(LogoCia) & "'") & ")"


        ' Late-bound call on the object from TipoDB. Whether a duplicate key or constraint failure
        ' shows up in Err depends on that object.
        objDatos.EjecutaDB(strCampos)

        ' Errors are only copied, never raised, so callers must test Err after Agrega.
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

    End Sub

    ''' <summary>
    ''' Removes the row whose key equals IDCompania. Because the key is numeric, no quoting is
    ''' needed.
    ''' </summary>
    Private Sub _Elimina()
        Dim objDatos As Object
        Dim strCampos As String

        objDatos = TipoDB("strConnSQL")

        strCampos = "DELETE FROM Compania"
        strCampos += " WHERE IDCompania = " & IDCompania.ToString


        objDatos.EjecutaDB(strCampos)



        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

    End Sub

    ''' <summary>
    ''' Rewrites every non-key column from the current properties, with empty ones written as NULL.
    ''' A property never loaded therefore clears its column, so load the row with SeleccionaProceso
    ''' before changing fields.
    ''' </summary>
    Private Sub _Modifica()
        Dim objDatos As Object
        Dim strCampos As String

        objDatos = TipoDB("strConnSQL")

        strCampos = "UPDATE Compania SET "

        strCampos += " Nombre = '" & _Sql(Nombre) & "',"
        strCampos += " RazonSocial = '" & _Sql(RazonSocial) & "',"
        strCampos += " RFC = " & IIf(RFC = vbNullString, "NULL", "'" & _Sql(RFC) & "'") & ","
        strCampos += " NMonico = " & IIf(Nmonico = vbNullString, "NULL", "'" & _Sql(Nmonico) & "'") & ","
        strCampos += " CalleNumero = " & IIf(CalleNumero = vbNullString, "NULL", "'" & _Sql(CalleNumero) & "'") & ","
        strCampos += " ColoniaPoblacion = " & IIf(ColoniaPoblacion = vbNullString, "NULL", "'" & _Sql(ColoniaPoblacion) & "'") & ","
        strCampos += " DelegacionMunicipio = " & IIf(DelegacionMunicipio = vbNullString, "NULL", "'" & _Sql(DelegacionMunicipio) & "'") & ","
        strCampos += " EstadoFederativo = " & IIf(EstadoFederativo = vbNullString, "NULL", "'" & _Sql(EstadoFederativo) & "'") & ","
        strCampos += " Pais = " & IIf(Pais = vbNullString, "NULL", "'" & _Sql(Pais) & "'") & ","
        strCampos += " CodigoPostal = " & IIf(CodigoPostal = vbNullString, "NULL", "'" & _Sql(CodigoPostal) & "'") & ","
        strCampos += " Lada = " & IIf(Lada = vbNullString, "NULL", "'" & _Sql(Lada) & "'") & ","
        strCampos += " Telefono1 = " & IIf(Telefono1 = vbNullString, "NULL", "'" & _Sql(Telefono1) & "'") & ","
        strCampos += " Telefono2 = " & IIf(Telefono2 = vbNullString, "NULL", "'" & _Sql(Telefono2) & "'") & ","
        strCampos += " Fax = " & IIf(Fax = vbNullString, "NULL", "'" & _Sql(Fax) & "'") & ","
        strCampos += " CorreoElectronico = " & IIf(CorreoElectronico = vbNullString, "NULL", "'" & _Sql(CorreoElectronico) & "'") & ","
        strCampos += " Contacto            = " & IIf(Contacto = vbNullString, "NULL", "'" & _Sql(Contacto) & "'") & ","
        strCampos += " Observacion         = " & IIf(Observacion = vbNullString, "NULL", "'" & _Sql(Observacion) & "'") & ","
        strCampos += " Nota1               = " & IIf(Nota1 = vbNullString, "NULL", "'" & _Sql(Nota1) & "'") & ","
        strCampos += " Nota2               = " & IIf(Nota2 = vbNullString, "NULL", "'" & _Sql(Nota2) & "'") & ","
        strCampos += " DestinatarioWMS         = " & IIf(DestinatarioWMS = vbNullString, "NULL", "'" & _Sql(DestinatarioWMS) & "'") & ","
        strCampos += " DestinatarioInterfaz      = " & IIf(DestinatarioInterfaz = vbNullString, "NULL", "'" & _Sql(DestinatarioInterfaz) & "'") & ","
        strCampos += " LogoCia         = " & IIf(LogoCia = vbNullString, "NULL", "'" & _Sql(LogoCia) & "'")

        ' The key is not in the SET list, so this statement cannot change it. Changing a key means
        ' Elimina followed by Agrega.
        strCampos += " WHERE IDCompania = " & IDCompania.ToString


        objDatos.EjecutaDB(strCampos)

        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

    End Sub

    ''' <summary>
    ''' Returns every row. With bAlias the key column is renamed Identificador, which is why
    ''' _Ordenamiento also accepts that name.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim objDatos As Object, strCampos As String
        Dim ds As DataSet

        objDatos = TipoDB("strConnSQL")

        strCampos = "SELECT IDCompania"
        If bAlias Then
            strCampos &= " AS Identificador"
        End If

        strCampos &= " ,Nombre,RazonSocial,RFC,NMonico,CalleNumero,"
        strCampos &= " ColoniaPoblacion,DelegacionMunicipio,EstadoFederativo,Pais,CodigoPostal,Lada,"
        strCampos &= " Telefono1,Telefono2,Fax,CorreoElectronico,Contacto, Observacion, Nota1, Nota2,DestinatarioWMS, DestinatarioInterfaz, LogoCia"
        strCampos &= " FROM Compania"

        'Adicionando ordenamiento
        strCampos &= _Ordenamiento()

        ' The second argument names the table inside the returned DataSet.
        ds = objDatos.SeleccionaDB(strCampos, "Compania")
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return ds

    End Function

    ''' <summary>
    ''' Same column list as _Selecciona, but with no alias and no ORDER BY, limited to the current
    ''' key. It returns at most one row because IDCompania is the primary key.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objDatos As Object, strCampos As String
        Dim ds As DataSet

        objDatos = TipoDB("strConnSQL")

        strCampos = "SELECT IDCompania,Nombre,RazonSocial,RFC,NMonico,CalleNumero,"
        strCampos &= " ColoniaPoblacion,DelegacionMunicipio,EstadoFederativo,Pais,CodigoPostal,Lada,"
        strCampos &= " Telefono1,Telefono2,Fax,CorreoElectronico,Contacto, Observacion, Nota1, Nota2,DestinatarioWMS, DestinatarioInterfaz, LogoCia"
        strCampos &= " FROM Compania"

        strCampos &= " WHERE IDCompania = " & IDCompania.ToString

        ds = objDatos.SeleccionaDB(strCampos, "Compania")
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return ds

    End Function

    ''' <summary>
    ''' The filter is chosen by the column name in CampoBusca. Text columns use a prefix LIKE, so
    ''' ValorBusca "Ac" becomes LIKE 'Ac%'. Only quotes are escaped, so % or _ typed by the user
    ''' still act as wildcards. An unrecognised CampoBusca adds no WHERE and returns all rows.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim objDatos As Object, strCampos As String
        Dim ds As DataSet

        objDatos = TipoDB("strConnSQL")

        strCampos = "SELECT IDCompania"
        If bAlias Then
            strCampos &= " AS Identificador"
        End If

        strCampos &= " ,Nombre,RazonSocial,RFC,NMonico,CalleNumero,"
        strCampos &= " ColoniaPoblacion,DelegacionMunicipio,EstadoFederativo,Pais,CodigoPostal,Lada,"
        strCampos &= " Telefono1,Telefono2,Fax,CorreoElectronico,Contacto, Observacion, Nota1, Nota2,DestinatarioWMS, DestinatarioInterfaz, LogoCia"
        strCampos &= " FROM Compania"

        Select Case CampoBusca
            ' Val reads leading digits only, so "12abc" searches for 12 and "abc" searches for 0.
            Case "IDCompania" : strCampos &= " WHERE IDCompania= " & Val(ValorBusca).ToString
            Case "Nombre" : strCampos &= " WHERE Nombre LIKE '" & _Sql(ValorBusca) & "%'"
            Case "RazonSocial" : strCampos &= " WHERE RazonSocial LIKE '" & _Sql(ValorBusca) & "%'"
            Case "RFC" : strCampos &= " WHERE RFC LIKE '" & _Sql(ValorBusca) & "%'"
            Case "Nmonico" : strCampos &= " WHERE Nmonico LIKE '" & _Sql(ValorBusca) & "%'"
            Case "CorreoElectronico" : strCampos &= " WHERE CorreoElectronico LIKE '" & _Sql(ValorBusca) & "%'"
        End Select

        'Adicionando ordenamiento
        strCampos &= _Ordenamiento()

        ds = objDatos.SeleccionaDB(strCampos, "Compania")
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return ds

    End Function

    ''' <summary>
    ''' Loads the row for IDCompania into the properties through _SeleccionaLlave. When no row
    ''' matches, it sets _Err with a message, so readIndex and other callers can treat a missing
    ''' company as an error.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim ds As DataSet
        Dim dt As DataTable

        ds = _SeleccionaLlave()
        If Not _Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                IDCompania = dt.Rows(0).Item("IDCompania")
                ' Read without a null check because the table defines these two columns as NOT
                ' NULL.
                Nombre = dt.Rows(0).Item("Nombre")
                RazonSocial = dt.Rows(0).Item("RazonSocial")
                ' Mirror of the write side: a NULL column becomes Nothing. A later Modifica then
                ' writes it back as NULL.
                RFC = IIf(dt.Rows(0).IsNull("RFC"), vbNullString, dt.Rows(0).Item("RFC"))
                Nmonico = IIf(dt.Rows(0).IsNull("Nmonico"), vbNullString, dt.Rows(0).Item("Nmonico"))
                CalleNumero = IIf(dt.Rows(0).IsNull("CalleNumero"), vbNullString, dt.Rows(0).Item("CalleNumero"))
                ColoniaPoblacion = IIf(dt.Rows(0).IsNull("ColoniaPoblacion"), vbNullString, dt.Rows(0).Item("ColoniaPoblacion"))
                DelegacionMunicipio = IIf(dt.Rows(0).IsNull("DelegacionMunicipio"), vbNullString, dt.Rows(0).Item("DelegacionMunicipio"))
                EstadoFederativo = IIf(dt.Rows(0).IsNull("EstadoFederativo"), vbNullString, dt.Rows(0).Item("EstadoFederativo"))
                Pais = IIf(dt.Rows(0).IsNull("Pais"), vbNullString, dt.Rows(0).Item("Pais"))
                CodigoPostal = IIf(dt.Rows(0).IsNull("CodigoPostal"), vbNullString, dt.Rows(0).Item("CodigoPostal"))
                Lada = IIf(dt.Rows(0).IsNull("Lada"), vbNullString, dt.Rows(0).Item("Lada"))
                Telefono1 = IIf(dt.Rows(0).IsNull("Telefono1"), vbNullString, dt.Rows(0).Item("Telefono1"))
                Telefono2 = IIf(dt.Rows(0).IsNull("Telefono2"), vbNullString, dt.Rows(0).Item("Telefono2"))
                Fax = IIf(dt.Rows(0).IsNull("Fax"), vbNullString, dt.Rows(0).Item("Fax"))
                CorreoElectronico = IIf(dt.Rows(0).IsNull("CorreoElectronico"), vbNullString, dt.Rows(0).Item("CorreoElectronico"))
                Contacto = IIf(dt.Rows(0).IsNull("Contacto"), vbNullString, dt.Rows(0).Item("Contacto"))
                Observacion = IIf(dt.Rows(0).IsNull("Observacion"), vbNullString, dt.Rows(0).Item("Observacion"))
                Nota1 = IIf(dt.Rows(0).IsNull("Nota1"), vbNullString, dt.Rows(0).Item("Nota1"))
                Nota2 = IIf(dt.Rows(0).IsNull("Nota2"), vbNullString, dt.Rows(0).Item("Nota2"))
                DestinatarioWMS = IIf(dt.Rows(0).IsNull("DestinatarioWMS"), vbNullString, dt.Rows(0).Item("DestinatarioWMS"))
                DestinatarioInterfaz = IIf(dt.Rows(0).IsNull("DestinatarioInterfaz"), vbNullString, dt.Rows(0).Item("DestinatarioInterfaz"))
                LogoCia = IIf(dt.Rows(0).IsNull("LogoCia"), vbNullString, dt.Rows(0).Item("LogoCia"))
            Else
                ' Set here because an empty result is not an error from the data object's point of
                ' view.
                _Err = True
                _ErrorStr = "Falta información en la entidad Compania para el IDCompania " & IDCompania.ToString
            End If
        End If

        ' Runs whether or not the load succeeded. dt stays Nothing when the query failed, which
        ' the next check allows for.
        If (Not ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If

        If (Not dt Is Nothing) Then
            dt.Dispose()
            dt = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Reads the highest key as text through CampoDB. Val turns "17" into 17, and empty or
    ''' non-numeric text into 0, so an empty table gives 0.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim objDatos As Object, strCampos As String
        Dim strMaximo As String

        objDatos = TipoDB("strConnSQL")

        strCampos = "SELECT Max(IDCompania) FROM Compania"
        strMaximo = objDatos.CampoDB(strCampos)
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return CLng(Val(strMaximo))

    End Function

    ''' <summary>
    ''' Returns all rows, optionally filtered by Pais with an exact match. WHERE 1 = 1 lets each
    ''' optional condition start with AND without tracking which one comes first.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim objDatos As Object, strCampos As String
        Dim ds As DataSet

        objDatos = TipoDB("strConnSQL")

        strCampos = "SELECT IDCompania,Nombre,RazonSocial,RFC,NMonico,CalleNumero,"
        strCampos &= " ColoniaPoblacion,DelegacionMunicipio,EstadoFederativo,Pais,CodigoPostal,Lada,"
        strCampos &= " Telefono1,Telefono2,Fax,CorreoElectronico,Contacto, Observacion, Nota1, Nota2,DestinatarioWMS,DestinatarioInterfaz,LogoCia"
        strCampos &= " FROM Compania"

        strCampos &= " WHERE 1 = 1"
        If Pais <> vbNullString Then
            strCampos &= " AND Pais = '" & _Sql(Pais) & "'"
        End If

        'Adicionando ordenamiento
        strCampos &= _Ordenamiento()

        ds = objDatos.SeleccionaDB(strCampos, "Compania")
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return ds

    End Function

#End Region

#Region "Métodos de acceso"


#End Region

#Region "Métodos generales"
    ''' <summary>
    ''' Turns a search-list index into a column name for CampoBusca. For example, 3 gives "RFC".
    ''' With bAlias, 1 gives "Nombre", and any index outside the list leaves the result as Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String

        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDCompania : _ComboSeleccion = "IDCompania"
                Case TipoBusqueda.Nombre : _ComboSeleccion = "Nombre"
                Case TipoBusqueda.RazonSocial : _ComboSeleccion = "RazonSocial"
                Case TipoBusqueda.RFC : _ComboSeleccion = "RFC"
                Case TipoBusqueda.Nmonico : _ComboSeleccion = "Nmonico"
                Case TipoBusqueda.CorreoElectronico : _ComboSeleccion = "CorreoElectronico"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDCompania : _ComboSeleccion = "IDCompania"
                Case TipoBusquedaAlias.Nombre : _ComboSeleccion = "Nombre"
            End Select
        End If

    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a SQL literal, for example O'Hara becomes
    ''' O''Hara. Nothing is returned unchanged, so callers concatenating it get an empty string.
    ''' </summary>
    Private Shared Function _Sql(ByVal Valor As String) As String
        If Valor Is Nothing Then
            Return Valor
        End If
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds the ORDER BY from CampoOrdena and TipoOrdena, accepting only columns in this list and
    ''' only ASC or DESC. Anything else falls back to the key. For example, " nombre " with "desc"
    ''' gives " ORDER BY Nombre DESC", using the list's own spelling rather than the caller's text.
    ''' </summary>
    Private Function _Ordenamiento() As String
        Dim campos As String() = {"IDCompania", "Identificador", "Nombre", "RazonSocial", "RFC", "NMonico", "CalleNumero", _
            "ColoniaPoblacion", "DelegacionMunicipio", "EstadoFederativo", "Pais", "CodigoPostal", "Lada", _
            "Telefono1", "Telefono2", "Fax", "CorreoElectronico", "Contacto", "Observacion", "Nota1", "Nota2", _
            "DestinatarioWMS", "DestinatarioInterfaz", "LogoCia"}

        ' Either value empty means no requested sort, so the key order is used.
        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            Return " ORDER BY IDCompania"
        End If

        Dim strCampo As String = CStr(CampoOrdena).Trim()
        Dim strTipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        ' The direction is checked before the column so that text outside ASC or DESC never
        ' reaches the SQL.
        If strTipo <> "ASC" AndAlso strTipo <> "DESC" Then
            Return " ORDER BY IDCompania"
        End If

        For Each campo As String In campos
            If String.Equals(campo, strCampo, StringComparison.OrdinalIgnoreCase) Then
                Return " ORDER BY " & campo & " " & strTipo
            End If
        Next

        Return " ORDER BY IDCompania"
    End Function
#End Region

#Region "Métodos condicionales"
    ''' <summary>
    ''' Builds a COUNT query for the chosen option. Only CuentaPorLlave is handled, and any other
    ''' value leaves the result as Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion &= " FROM Compania"
                _CreaCuentaCondicion &= " WHERE IDCompania = " & IDCompania.ToString
        End Select
    End Function

    ''' <summary>
    ''' Runs the count query and returns the first row's nRegistros, or 0 if there is no row or it
    ''' is NULL. _Err and _ErrorStr are written only when the data object reports a failure, so an
    ''' earlier value stays otherwise.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim cCuenta As Integer = 0
        Dim objDatos As Object, strCampos As String
        Dim ds As DataSet
        Dim dt As DataTable

        objDatos = TipoDB("strConnSQL")

        strCampos &= _CreaCuentaCondicion(OpcionCuenta)
        ds = objDatos.SeleccionaDB(strCampos, "Compania")
        If Not objDatos.err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' A NULL count gives Nothing, which becomes 0 when stored in the Integer.
                cCuenta = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = objDatos.Err
            _ErrorStr = objDatos.ErrorStr
        End If

        Return cCuenta
    End Function
#End Region

#Region "Métodos públicos"

    ''' <summary>
    ''' IDCompania must already hold the new key. Maximo gives the current highest one.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    ''' <summary>
    ''' Uses only IDCompania. The other properties are ignored.
    ''' </summary>
    Public Sub Elimina()
        _Elimina()
    End Sub

    ''' <summary>
    ''' See _Modifica: every column is overwritten from the current properties.
    ''' </summary>
    Public Sub Modifica()
        _Modifica()
    End Sub

    ''' <summary>
    ''' The bAlias flag only renames the key column to Identificador.
    ''' </summary>
    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function

    ''' <summary>
    ''' After this call, check Err. A missing row also sets it.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Returns 0 when the table is empty.
    ''' </summary>
    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    ''' <summary>
    ''' The comma lists must keep the order of TipoBusqueda and TipoBusquedaAlias, because
    ''' ComboSeleccion maps the chosen index back to a name by that order.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDCompania,Nombre,RazonSocial,RFC,Nmonico,CorreoElectronico", ddlBusqueda)
        Else
            _ComboBusqueda("IDCompania,Nombre", ddlBusqueda)
        End If

    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function

    ''' <summary>
    ''' Shared helper that builds a throwaway instance, loads the key and returns Nombre. It returns
    ''' Nothing on any error, including a missing row.
    ''' </summary>
    Shared Function readIndex(ByVal _ID As Long) As String
        Dim o As New Compania_Class
        o.IDCompania = _ID
        o.SeleccionaProceso()
        If Not o.Err Then
            Return o.Nombre
        Else
            Return Nothing
        End If
    End Function

#End Region
#Region "Métodos condicionales públicos"
    ''' <summary>
    ''' With CuentaPorLlave the result is 1 when IDCompania exists and 0 otherwise, since the key is
    ''' the primary key.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
#End Region
#End Region


End Class


#Region "Definicion de la tabla"
'******************************************************************************************
'Definición generada,  Viernes, 12 de Marzo de 2010
' Tabla: Compania
'******************************************************************************************
'CREATE TABLE Compania (
'IDCompania  Numeric (10,0) NOT NULL ,
'Nombre  VarChar (150) NOT NULL ,
'RazonSocial  VarChar (150) NOT NULL ,
'RFC  VarChar (20) NULL ,
'NMonico  VarChar (3) NULL ,
'CalleNumero  VarChar (250) NULL ,
'ColoniaPoblacion  VarChar (250) NULL ,
'DelegacionMunicipio  VarChar (250) NULL ,
'EstadoFederativo  VarChar (250) NULL ,
'Pais  VarChar (250) NULL ,
'CodigoPostal  VarChar (15) NULL ,
'Lada  VarChar (7) NULL ,
'Telefono1  VarChar (20) NULL ,
'Telefono2  VarChar (20) NULL ,
'Fax  VarChar (20) NULL ,
'CorreoElectronico  VarChar (150) NULL ,
'Contacto  VarChar (150) NULL ,
'Observacion  Text NULL ,
'Nota1  VarChar (255) NULL ,
'Nota2  VarChar (255) NULL ,
'DestinatarioWMS  VarChar (255) NULL ,
'DestinatarioInterfaz  VarChar (255) NULL ,
'LogoCia  VarChar (255) NULL ,
'Constraint Compania_PK Primary Key Clustered (IDCompania)
') 
'
'******************************************************************************************
#End Region
