' Reads, inserts, updates and deletes ClienteDestino rows by building SQL text and running it
' through a late-bound helper that TipoDB("strConnSQL") returns. The key, the catalog ids and the
' text fields set on an instance are written into the SQL, and _SeleccionaProceso copies a loaded
' row back into those same properties. After each database call, _Err and _ErrorStr are
' overwritten from the helper, so a caller must check Err after every operation before trusting
' its result. Every text value is passed through _EscapaTexto, and every ORDER BY clause is built
' by _OrdenSQL. The reads use inner joins to TipoDestino, Prioridad and Zona, so a row whose ids
' have no match in those tables is never returned.
Imports System.Web.HttpServerUtility
Imports System.Data.SqlClient
Imports System.Collections.Generic


''' <summary>
''' Entity for one destination record, keyed by a string IDClienteDestino; the three Nombre*
''' read-only properties are filled only when a row is loaded through SeleccionaProceso.
''' </summary>
Public Class ClienteDestino_Class
    Inherits EmpresaGenerica_Class
    ''' <summary>
    ''' CuentaPorLlave is the only option, and it is the only case that _CreaCuentaCondicion turns
    ''' into SQL.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
    End Enum
    ''' <summary>
    ''' The member names are compared as strings against CampoBusca in _SeleccionaBusca, so renaming
    ''' a member changes which search value matches.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDClienteDestino
        Nombre
    End Enum
    ''' <summary>
    ''' The numeric order 0 to 7 is the index that _ComboSeleccion maps back to a field name, and it
    ''' matches the order of the list passed to _ComboBusqueda; the names are also compared as
    ''' strings against CampoBusca.
    ''' </summary>
    Private Enum TipoBusqueda
        IDCLienteDestino
        Nombre
        IDTipoDestino
        TipoDestino
        IDPrioridad
        Prioridad
        IDZona
        Zona
    End Enum
    ''' <summary>
    ''' The key is text, so every WHERE clause quotes it and escapes it.
    ''' </summary>
    Private _IDCLienteDestino As String
    Public Property IDClienteDestino() As String
        Get
            Return _IDCLienteDestino
        End Get
        Set(value As String)
            _IDCLienteDestino = value
        End Set
    End Property
    Private _IDCompania As String
    Public Property IDCompania() As String
        Get
            Return _IDCompania
        End Get
        Set(value As String)
            _IDCompania = value
        End Set
    End Property
    ''' <summary>
    ''' The catalog ids are written into INSERT and UPDATE unquoted through ToString; an id that was
    ''' never set is sent as 0.
    ''' </summary>
    Private _IDTipoDestino As Integer
    Public Property IDTipoDestino() As Integer
        Get
            Return _IDTipoDestino
        End Get
        Set(value As Integer)
            _IDTipoDestino = value
        End Set
    End Property
    Private _IDPrioridad As Integer
    Public Property IDPrioridad() As Integer
        Get
            Return _IDPrioridad
        End Get
        Set(value As Integer)
            _IDPrioridad = value
        End Set
    End Property
    Private _IDZona As Long
    Public Property IDZona() As Long
        Get
            Return _IDZona
        End Get
        Set(value As Long)
            _IDZona = value
        End Set
    End Property
    ''' <summary>
    ''' Stays Nothing until _SeleccionaProceso reads the joined catalog names; none of the writes
    ''' use these three values.
    ''' </summary>
    Private _NombreTipo As String
    Public ReadOnly Property NombreTipo() As String
        Get
            Return _NombreTipo
        End Get
    End Property
    Private _NombrePrioridad As String
    Public ReadOnly Property NombrePrioridad() As String
        Get
            Return _NombrePrioridad
        End Get
    End Property
    Private _NombreZona As String
    Public ReadOnly Property NombreZona() As String
        Get
            Return _NombreZona
        End Get
    End Property

    '** Duplica las comillas simples de un valor de texto para la sentencia SQL
    Private Shared Function _EscapaTexto(valor As String) As String
        ' For example, O'Brien becomes O''Brien, so the quote ends up inside the SQL literal
        ' instead of closing it.
        Return Replace(valor, "'", "''")
    End Function

    '** Arma la clausula de orden delimitando cada columna como identificador
    Private Shared Function _OrdenSQL(campo As String, tipo As String) As String
        ' Example: campo "D.Nombre, IDZona" with tipo "desc" splits on commas, then on dots, and
        ' gives "[D].[Nombre], [IDZona] DESC"; any "]" inside a name is doubled.
        Dim columnas As New List(Of String)
        For Each columna As String In Split(campo, ",")
            Dim partes As New List(Of String)
            For Each parte As String In Split(Trim(columna), ".")
                partes.Add("[" & Replace(Trim(parte), "]", "]]") & "]")
            Next
            columnas.Add(String.Join(".", partes.ToArray()))
        Next
        ' Only a tipo equal to DESC after trimming and upper-casing sorts descending; any other
        ' value, including an empty one, gives ASC.
        Return String.Join(", ", columnas.ToArray()) & If(UCase(Trim(tipo)) = "DESC", " DESC", " ASC")
    End Function

    ''' <summary>
    ''' Inserts a row from the current properties; the 23 columns listed must stay in the same order
    ''' as the 23 values appended below.
    ''' </summary>
    Private Sub _Agrega()
        Dim ClsDB As Object
        Dim SQL As String
        ' ClsDB is declared As Object, so EjecutaDB, SeleccionaDB, Err and ErrorStr are resolved
        ' only at run time.
        ClsDB = TipoDB("strConnSQL") '** Instancia la conexion
        SQL = "INSERT INTO ClienteDestino (IDClienteDestino,IDCompania,IDTipoDestino,IDPrioridad,IDZona,"
        SQL = SQL & " Nombre, RazonSocial, RFC, CalleNumero,"
        SQL = SQL & " ColoniaPoblacion,DelegacionMunicipio,EstadoFederativo,Pais,CodigoPostal,Lada,"
        SQL = SQL & " Telefono1,Telefono2,Fax,CorreoElectronico,Contacto,Observacion,Nota1,Nota2)"
        ' The key and IDCompania are always sent as quoted text; the three ids that follow are
        ' sent as bare numbers.
        SQL = SQL & " VALUES ('" & _EscapaTexto(IDClienteDestino) & "','" & _EscapaTexto(IDCompania) & "'," & IDTipoDestino.ToString() & ","
        SQL = SQL & IDPrioridad.ToString() & "," & IDZona.ToString() & ","
        ' In VB a string compared with Nothing is also equal when it is empty, so both Nothing and
        ' "" are stored as NULL.
        SQL = SQL & IIf(Nombre = Nothing, "NULL", "'" & _EscapaTexto(Nombre) & "'") & ","
        SQL = SQL & IIf(RazonSocial = Nothing, "NULL", "'" & _EscapaTexto(RazonSocial) & "'") & ","
        SQL = SQL & IIf(RFC = Nothing, "NULL", "'" & _EscapaTexto(RFC) & "'") & ","
        SQL = SQL & IIf(CalleNumero = Nothing, "NULL", "'" & _EscapaTexto(CalleNumero) & "'") & ","
        SQL = SQL & IIf(ColoniaPoblacion = Nothing, "NULL", "'" & _EscapaTexto(ColoniaPoblacion) & "'") & ","
        SQL = SQL & IIf(DelegacionMunicipio = Nothing, "NULL", "'" & _EscapaTexto(DelegacionMunicipio) & "'") & ","
        SQL = SQL & IIf(EstadoFederativo = Nothing, "NULL", "'" & _EscapaTexto(EstadoFederativo) & "'") & ","
        SQL = SQL & IIf(Pais = Nothing, "NULL", "'" & _EscapaTexto(Pais) & "'") & ","
        SQL = SQL & IIf(CodigoPostal = Nothing, "NULL", "'" & _EscapaTexto(CodigoPostal) & "'") & ","
        SQL = SQL & IIf(Lada = Nothing, "NULL", "'" & _EscapaTexto(Lada) & "'") & ","
        SQL = SQL & IIf(Telefono1 = Nothing, "NULL", "'" & _EscapaTexto(Telefono1) & "'") & ","
        SQL = SQL & IIf(Telefono2 = Nothing, "NULL", "'" & _EscapaTexto(Telefono2) & "'") & ","
        SQL = SQL & IIf(Fax = Nothing, "NULL", "'" & _EscapaTexto(Fax) & "'") & ","
        SQL = SQL & IIf(CorreoElectronico = Nothing, "NULL", "'" & _EscapaTexto(CorreoElectronico) & "'") & ","
        SQL = SQL & IIf(Contacto = Nothing, "NULL", "'" & _EscapaTexto(Contacto) & "'") & ","
        SQL = SQL & IIf(Observacion = Nothing, "NULL", "'" & _EscapaTexto(Observacion) & "'") & ","
        SQL = SQL & IIf(Nota1 = Nothing, "NULL", "'" & _EscapaTexto(Nota1) & "'") & ","
        SQL = SQL & IIf(Nota2 = Nothing, "NULL", "'" & _EscapaTexto(Nota2) & "'") & ")"
        ClsDB.EjecutaDB(SQL)
        ' Overwrites any earlier error state, so a failed insert is seen only through Err and
        ' ErrorStr afterwards.
        _Err = ClsDB.Err
        _ErrorStr = ClsDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by key alone, so IDClienteDestino must be set first; no other property takes part.
    ''' </summary>
    Private Sub _Elimina()
        Dim ClsDB As Object
        Dim SQL As String
        ClsDB = TipoDB("strConnSQL") '** Instancia la conexion
        SQL = "DELETE FROM ClienteDestino"
        SQL = SQL & " WHERE IDClienteDestino = '" & _EscapaTexto(IDClienteDestino.ToString()) & "'"
        ClsDB.EjecutaDB(SQL)
        _Err = ClsDB.Err
        _ErrorStr = ClsDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Updates every column except the key and IDCompania, which this statement never changes.
    ''' </summary>
    Private Sub _Modifica()
        Dim ClsDB As Object
        Dim SQL As String
        ClsDB = TipoDB("strConnSQL") '** Instancia la conexion
        SQL = "UPDATE ClienteDestino SET "
        SQL = SQL & " IDTipoDestino       = " & IDTipoDestino.ToString() & ","
        SQL = SQL & " IDPrioridad         = " & IDPrioridad.ToString() & ","
        SQL = SQL & " IDZona              = " & IDZona.ToString() & ","
        ' Nombre and RazonSocial are always written as quoted text and are never turned into NULL,
        ' unlike the fields that follow.
        SQL = SQL & " Nombre              = '" & _EscapaTexto(Nombre) & "',"
        SQL = SQL & " RazonSocial         = '" & _EscapaTexto(RazonSocial) & "',"
        SQL = SQL & " RFC                 = " & IIf(RFC = Nothing, "NULL", "'" & _EscapaTexto(RFC) & "'") & ","
        SQL = SQL & " CalleNumero         = " & IIf(CalleNumero = Nothing, "NULL", "'" & _EscapaTexto(CalleNumero) & "'") & ","
        SQL = SQL & " ColoniaPoblacion    = " & IIf(ColoniaPoblacion = Nothing, "NULL", "'" & _EscapaTexto(ColoniaPoblacion) & "'") & ","
        SQL = SQL & " DelegacionMunicipio = " & IIf(DelegacionMunicipio = Nothing, "NULL", "'" & _EscapaTexto(DelegacionMunicipio) & "'") & ","
        SQL = SQL & " EstadoFederativo    = " & IIf(EstadoFederativo = Nothing, "NULL", "'" & _EscapaTexto(EstadoFederativo) & "'") & ","
        SQL = SQL & " Pais                = " & IIf(Pais = Nothing, "NULL", "'" & _EscapaTexto(Pais) & "'") & ","
        SQL = SQL & " CodigoPostal        = " & IIf(CodigoPostal = Nothing, "NULL", "'" & _EscapaTexto(CodigoPostal) & "'") & ","
        SQL = SQL & " Lada                = " & IIf(Lada = Nothing, "NULL", "'" & _EscapaTexto(Lada) & "'") & ","
        SQL = SQL & " Telefono1           = " & IIf(Telefono1 = Nothing, "NULL", "'" & _EscapaTexto(Telefono1) & "'") & ","
        SQL = SQL & " Telefono2           = " & IIf(Telefono2 = Nothing, "NULL", "'" & _EscapaTexto(Telefono2) & "'") & ","
        SQL = SQL & " Fax                 = " & IIf(Fax = Nothing, "NULL", "'" & _EscapaTexto(Fax) & "'") & ","
        SQL = SQL & " CorreoElectronico   = " & IIf(CorreoElectronico = Nothing, "NULL", "'" & _EscapaTexto(CorreoElectronico) & "'") & ","
        SQL = SQL & " Contacto            = " & IIf(Contacto = Nothing, "NULL", "'" & _EscapaTexto(Contacto) & "'") & ","
        SQL = SQL & " Observacion         = " & IIf(Observacion = Nothing, "NULL", "'" & _EscapaTexto(Observacion) & "'") & ","
        SQL = SQL & " Nota1               = " & IIf(Nota1 = Nothing, "NULL", "'" & _EscapaTexto(Nota1) & "'") & ","
        SQL = SQL & " Nota2               = " & IIf(Nota2 = Nothing, "NULL", "'" & _EscapaTexto(Nota2) & "'")
        ' The row to change is chosen only by the key property, so the key itself cannot be
        ' changed through this method.
        SQL = SQL & " WHERE IDClienteDestino = '" & _EscapaTexto(IDClienteDestino) & "'"
        ClsDB.EjecutaDB(SQL)
        _Err = ClsDB.Err
        _ErrorStr = ClsDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns every row with its catalog names; when bAlias is true the key column comes back as
    ''' Identificador, for consumers that expect a generic column name.
    ''' </summary>
    Private Function _Selecciona(bAlias As Boolean) As DataSet
        Dim ClsDB As Object
        Dim SQL As String
        Dim rs As DataSet
        ClsDB = TipoDB("strConnSQL")
        SQL = "SELECT IDClienteDestino"
        If bAlias Then
            SQL = SQL & " AS Identificador"
        End If
        SQL = SQL & " , D.IDTipoDestino, T.Nombre AS NombreTipo, D.IDPrioridad, P.Nombre AS NombrePrioridad, D.IDZona, Z.Nombre AS NombreZona, D.Nombre, "
        SQL = SQL & " D.RazonSocial, D.RFC, D.CalleNumero, D.ColoniaPoblacion, D.DelegacionMunicipio, D.EstadoFederativo, D.Pais, D.CodigoPostal, D.Lada, D.Telefono1, D.Telefono2, "
        SQL = SQL & " D.Fax, D.CorreoElectronico, D.Contacto, D.Observacion, D.Nota1, D.Nota2, D.IDCompania"
        SQL = SQL & " FROM ClienteDestino AS D INNER JOIN"
        SQL = SQL & " TipoDestino AS T ON D.IDTipoDestino = T.IDTipoDestino INNER JOIN"
        SQL = SQL & " Prioridad AS P ON D.IDPrioridad = P.IDPrioridad INNER JOIN"
        SQL = SQL & " Zona AS Z ON D.IDZona = Z.IDZona"
        ' The sort column and direction come from CampoOrdena and TipoOrdena, and _OrdenSQL wraps
        ' each name in brackets.
        SQL = SQL & " ORDER BY " & _OrdenSQL(CampoOrdena, TipoOrdena)
        rs = ClsDB.SeleccionaDB(SQL, "ClienteDestino")
        _Err = ClsDB.Err
        _ErrorStr = ClsDB.ErrorStr
        Return rs
    End Function

    ''' <summary>
    ''' Same columns as _Selecciona, filtered by the current key, with no alias and no ORDER BY;
    ''' _SeleccionaProceso uses it.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim ClsDB As Object
        Dim SQL As String
        Dim rs As DataSet
        ClsDB = TipoDB("strConnSQL")
        SQL = "SELECT D.IDClienteDestino, D.IDTipoDestino, T.Nombre AS NombreTipo, D.IDPrioridad, P.Nombre AS NombrePrioridad, D.IDZona, Z.Nombre AS NombreZona, D.Nombre, "
        SQL = SQL & " D.RazonSocial, D.RFC, D.CalleNumero, D.ColoniaPoblacion, D.DelegacionMunicipio, D.EstadoFederativo, D.Pais, D.CodigoPostal, D.Lada, D.Telefono1, D.Telefono2, "
        SQL = SQL & " D.Fax, D.CorreoElectronico, D.Contacto, D.Observacion, D.Nota1, D.Nota2, D.IDCompania"
        SQL = SQL & " FROM ClienteDestino AS D INNER JOIN"
        SQL = SQL & " TipoDestino AS T ON D.IDTipoDestino = T.IDTipoDestino INNER JOIN"
        SQL = SQL & " Prioridad AS P ON D.IDPrioridad = P.IDPrioridad INNER JOIN"
        SQL = SQL & " Zona AS Z ON D.IDZona = Z.IDZona"
        SQL = SQL & " WHERE IDClienteDestino = '" & _EscapaTexto(IDClienteDestino) & "'"
        rs = ClsDB.SeleccionaDB(SQL, "ClienteDestino")
        _Err = ClsDB.Err
        _ErrorStr = ClsDB.ErrorStr
        Return rs
    End Function

    ''' <summary>
    ''' Same column list as _Selecciona, with at most one filter chosen by CampoBusca and using
    ''' ValorBusca.
    ''' </summary>
    Private Function _SeleccionaBusca(bAlias As Boolean) As DataSet
        Dim ClsDB As Object
        Dim SQL As String
        Dim rs As DataSet
        ClsDB = TipoDB("strConnSQL")
        SQL = "SELECT IDClienteDestino"
        If bAlias Then
            SQL = SQL & " AS Identificador"
        End If
        SQL = SQL & " , D.IDTipoDestino, T.Nombre AS NombreTipo, D.IDPrioridad, P.Nombre AS NombrePrioridad, D.IDZona, Z.Nombre AS NombreZona, D.Nombre, "
        SQL = SQL & " D.RazonSocial, D.RFC, D.CalleNumero, D.ColoniaPoblacion, D.DelegacionMunicipio, D.EstadoFederativo, D.Pais, D.CodigoPostal, D.Lada, D.Telefono1, D.Telefono2, "
        SQL = SQL & " D.Fax, D.CorreoElectronico, D.Contacto, D.Observacion, D.Nota1, D.Nota2, D.IDCompania"
        SQL = SQL & " FROM ClienteDestino AS D INNER JOIN"
        SQL = SQL & " TipoDestino AS T ON D.IDTipoDestino = T.IDTipoDestino INNER JOIN"
        SQL = SQL & " Prioridad AS P ON D.IDPrioridad = P.IDPrioridad INNER JOIN"
        SQL = SQL & " Zona AS Z ON D.IDZona = Z.IDZona"
        ' WHERE 1 = 1 lets each filter start with AND; if CampoBusca matches no case, no filter is
        ' added and all rows come back.
        SQL = SQL & " WHERE 1 = 1"

        ' Name filters are prefix matches: CampoBusca "Zona" with ValorBusca "Nor" adds Z.Nombre
        ' LIKE 'Nor%'. Id filters compare equal against a quoted value.
        Select Case CampoBusca
            ' The key case is matched through TipoBusquedaAlias because the matching TipoBusqueda
            ' member is spelled IDCLienteDestino.
            Case TipoBusquedaAlias.IDClienteDestino.ToString()
                SQL = SQL & " AND IDClienteDestino LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case TipoBusquedaAlias.Nombre.ToString()
                SQL = SQL & " AND D.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case TipoBusqueda.IDTipoDestino.ToString()
                SQL = SQL & " AND D.IDTipoDestino = '" & _EscapaTexto(ValorBusca) & "'"
            Case TipoBusqueda.TipoDestino.ToString()
                SQL = SQL & " AND T.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case TipoBusqueda.IDPrioridad.ToString()
                SQL = SQL & " AND D.IDPrioridad = '" & _EscapaTexto(ValorBusca) & "'"
            Case TipoBusqueda.Prioridad.ToString()
                SQL = SQL & " AND P.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case TipoBusqueda.IDZona.ToString()
                SQL = SQL & " AND D.IDZona = '" & _EscapaTexto(ValorBusca) & "'"
            Case TipoBusqueda.Zona.ToString()
                SQL = SQL & " AND Z.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"
        End Select
        SQL = SQL & " ORDER BY " & _OrdenSQL(CampoOrdena, TipoOrdena)
        rs = ClsDB.SeleccionaDB(SQL, "ClienteDestino")
        _Err = ClsDB.Err
        _ErrorStr = ClsDB.ErrorStr
        Return rs
    End Function

    ''' <summary>
    ''' Loads the row for the current key into the properties; a missing row is reported through
    ''' _Err and _ErrorStr rather than thrown.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim rs As DataSet
        Dim dts As DataTable
        rs = _SeleccionaLlave()
        ' The table is read only when the query itself succeeded; on a query error the properties
        ' keep their previous values.
        If Not _Err Then
            dts = rs.Tables(0)
            If dts.Rows.Count > 0 Then
                IDClienteDestino = dts.Rows(0).Item("IDClienteDestino")
                IDTipoDestino = dts.Rows(0).Item("IDTipoDestino")
                _NombreTipo = dts.Rows(0).Item("NombreTipo")
                IDPrioridad = dts.Rows(0).Item("IDPrioridad")
                _NombrePrioridad = dts.Rows(0).Item("NombrePrioridad")
                IDZona = dts.Rows(0).Item("IDZona")
                _NombreZona = dts.Rows(0).Item("NombreZona")

                Nombre = dts.Rows(0).Item("Nombre")
                RazonSocial = dts.Rows(0).Item("RazonSocial")
                ' Nullable columns are turned into Nothing through IsNull, so a later Modifica or
                ' Agrega writes them back as NULL.
                RFC = IIf(dts.Rows(0).IsNull("RFC") = True, Nothing, dts.Rows(0).Item("RFC"))
                CalleNumero = IIf(dts.Rows(0).IsNull("CalleNumero") = True, Nothing, dts.Rows(0).Item("CalleNumero"))
                ColoniaPoblacion = IIf(dts.Rows(0).IsNull("ColoniaPoblacion") = True, Nothing, dts.Rows(0).Item("ColoniaPoblacion"))
                DelegacionMunicipio = IIf(dts.Rows(0).IsNull("DelegacionMunicipio") = True, Nothing, dts.Rows(0).Item("DelegacionMunicipio"))
                EstadoFederativo = IIf(dts.Rows(0).IsNull("EstadoFederativo") = True, Nothing, dts.Rows(0).Item("EstadoFederativo"))
                Pais = IIf(dts.Rows(0).IsNull("Pais") = True, Nothing, dts.Rows(0).Item("Pais"))
                CodigoPostal = IIf(dts.Rows(0).IsNull("CodigoPostal") = True, Nothing, dts.Rows(0).Item("CodigoPostal"))
                Lada = IIf(dts.Rows(0).IsNull("Lada") = True, Nothing, dts.Rows(0).Item("Lada"))
                Telefono1 = IIf(dts.Rows(0).IsNull("Telefono1") = True, Nothing, dts.Rows(0).Item("Telefono1"))
                Telefono2 = IIf(dts.Rows(0).IsNull("Telefono2") = True, Nothing, dts.Rows(0).Item("Telefono2"))
                Fax = IIf(dts.Rows(0).IsNull("Fax") = True, Nothing, dts.Rows(0).Item("Fax"))
                CorreoElectronico = IIf(dts.Rows(0).IsNull("CorreoElectronico") = True, Nothing, dts.Rows(0).Item("CorreoElectronico"))
                Contacto = IIf(dts.Rows(0).IsNull("Contacto") = True, Nothing, dts.Rows(0).Item("Contacto"))
                Observacion = IIf(dts.Rows(0).IsNull("Observacion") = True, Nothing, dts.Rows(0).Item("Observacion"))
                Nota1 = IIf(dts.Rows(0).IsNull("Nota1") = True, Nothing, dts.Rows(0).Item("Nota1"))
                Nota2 = IIf(dts.Rows(0).IsNull("Nota2") = True, Nothing, dts.Rows(0).Item("Nota2"))
                IDCompania = dts.Rows(0).Item("IDCompania")
            Else
                ' No row for the key counts as an error, and the message includes the key that was
                ' looked up.
                _Err = True
                _ErrorStr = "Falta información en la entidad Destino para el IDDestino " & IDClienteDestino
            End If
        End If
        ' The DataSet is released here; the values already copied into the properties are what
        ' callers use afterwards.
        If Not rs Is Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
        If Not dts Is Nothing Then
            dts.Dispose()
            dts = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Maps an index back to its field name: for example, 5 gives "Prioridad". With bAlias only 0
    ''' and 1 are mapped, and any unmatched index returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(Seleccion As Integer, Optional bAlias As Boolean = False) As String
        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDCLienteDestino
                    _ComboSeleccion = "IDClienteDestino"
                Case TipoBusqueda.Nombre
                    _ComboSeleccion = "Nombre"
                Case TipoBusqueda.IDTipoDestino
                    _ComboSeleccion = "IDTipoDestino"
                Case TipoBusqueda.TipoDestino
                    _ComboSeleccion = "TipoDestino"
                Case TipoBusqueda.IDPrioridad
                    _ComboSeleccion = "IDPrioridad"
                Case TipoBusqueda.Prioridad
                    _ComboSeleccion = "Prioridad"
                Case TipoBusqueda.IDZona
                    _ComboSeleccion = "IDZona"
                Case TipoBusqueda.Zona
                    _ComboSeleccion = "Zona"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusqueda.IDCLienteDestino
                    _ComboSeleccion = "IDClienteDestino"
                Case TipoBusqueda.Nombre
                    _ComboSeleccion = "Nombre"
            End Select
        End If
    End Function

    ''' <summary>
    ''' Returns only Nombre and the key, ordered by Nombre; when ValorBusca is Nothing or empty, no
    ''' filter is added.
    ''' </summary>
    Private Function _SeleccionaBuscaRF() As DataSet
        Dim ClsDB As Object
        Dim SQL As String
        Dim rs As DataSet
        ClsDB = TipoDB("strConnSQL")
        SQL = "SELECT Nombre, IDClienteDestino"
        SQL = SQL & " FROM ClienteDestino "
        If ValorBusca <> Nothing Then
            ' This is a contains match: ValorBusca "ana" adds LIKE '%ana%'.
            SQL = SQL & " WHERE Nombre LIKE '%" & _EscapaTexto(ValorBusca) & "%'"
        End If
        SQL = SQL & " ORDER BY Nombre"
        rs = ClsDB.SeleccionaDB(SQL, "ClienteDestino")
        _Err = ClsDB.Err
        _ErrorStr = ClsDB.ErrorStr
        Return rs
    End Function

    ''' <summary>
    ''' Builds a count query for the current key; because OpcionCuenta has one member, Clave is
    ''' always set.
    ''' </summary>
    Private Function _CreaCuentaCondicion(OpcionCuenta As OpcionCuenta) As String
        Dim Clave As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                Clave = "SELECT Count(*) AS nRegistros"
                Clave = Clave & " FROM ClienteDestino"
                Clave = Clave & " WHERE IDClienteDestino = '" & _EscapaTexto(IDClienteDestino) & "'"
        End Select
        Return Clave
    End Function

    ''' <summary>
    ''' Returns the number of rows the condition matches, and 0 when the query fails or returns no
    ''' row. The Integer count is widened to Double.
    ''' </summary>
    Private Function _CuentaPorCondicion(OpcionCuenta As OpcionCuenta) As Double
        Dim rs As DataSet
        Dim dts As DataTable
        Dim ClsDB As Object
        Dim SQL As String
        Dim Cuenta As Integer = 0
        ClsDB = TipoDB("strConnSQL")
        ' SQL starts as Nothing, and concatenating it leaves only the text that
        ' _CreaCuentaCondicion built.
        SQL = SQL & _CreaCuentaCondicion(OpcionCuenta)
        rs = ClsDB.SeleccionaDB(SQL, "ClienteDestino")
        If Not ClsDB.err Then
            _Err = ClsDB.Err
            _ErrorStr = ClsDB.ErrorStr
            dts = rs.Tables(0)
            If dts.Rows.Count > 0 Then
                ' Reads the nRegistros alias set in _CreaCuentaCondicion, so renaming that alias
                ' breaks this line.
                Cuenta = IIf(dts.Rows(0).IsNull("nRegistros") = True, Nothing, dts.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = ClsDB.Err
            _ErrorStr = ClsDB.ErrorStr
        End If
        Return Cuenta
    End Function

    ''' <summary>
    ''' The public members only delegate to their private counterparts, so callers set the
    ''' properties first and then check Err.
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
    Public Function Selecciona(Optional bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca(Optional bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' The order of the names in this list matches the TipoBusqueda numbering, so an index chosen
    ''' from the list maps back to a field name through ComboSeleccion.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDClienteDestino, Nombre, IDTipoDestino, TipoDestino, IDPrioridad, Prioridad, IDZona, Zona", ddlBusqueda)
        Else
            _ComboBusqueda("IDClienteDestino,Nombre", ddlBusqueda)
        End If
    End Sub
    Public Function ComboSeleccion(Seleccion As Integer, Optional bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function
    ''' <summary>
    ''' Shared lookup: builds a new instance, loads it by _ID and returns its Nombre; it returns
    ''' Nothing when the key has no row or the query fails.
    ''' </summary>
    Public Shared Function readIndex(_ID As String) As String
        Dim Clase As New ClienteDestino_Class
        Clase.IDClienteDestino = _ID
        Clase.SeleccionaProceso()
        If Not Clase.Err Then
            Return Clase.Nombre
        Else
            Return Nothing
        End If
    End Function
    Public Function SeleccionaBuscaRF() As DataSet
        Return _SeleccionaBuscaRF()
    End Function
    ''' <summary>
    ''' A result above zero means a row with the current key exists, which lets callers check before
    ''' calling Agrega.
    ''' </summary>
    Public Function CuentaPorCondicion(OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
End Class
