Public Class Bodega_Class
    Inherits EmpresaGenerica_Class

    Private _IDBodega As Long
    Private _Nmonico As String

    Private Enum TipoBusqueda
        IDBodega = 0
        Nombre
        RazonSocial
        RFC
        Nmonico
        CorreoElectronico
    End Enum

    Private Enum TipoBusquedaAlias
        IDBodega = 0
        Nombre
    End Enum

    Public Enum OpcionCuenta
        CuentaPorLlave = 0
    End Enum

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get

        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Public Property Nmonico() As String
        Get
            Return _Nmonico
        End Get

        Set(ByVal Value As String)
            _Nmonico = Value
        End Set
    End Property

    'Duplica las comillas simples para usar el valor dentro de una cadena de SQL
    Private Shared Function _Escapa(ByVal Valor As String) As String
        ' A single quote is doubled so the SQL text literal keeps its bounds: Bodega L'Est becomes
        ' Bodega L''Est.
        Return Replace(Valor, "'", "''")
    End Function

    'Arma la cláusula ORDER BY con una columna de la selección y el sentido ASC o DESC
    Private Function _OrdenaPor() As String
        Dim strCampo As String = Nothing
        Dim strTipo As String = UCase(Trim(CStr(TipoOrdena)))
        ' Only a name found in this list reaches the ORDER BY text. It is matched without regard
        ' to case and written with the list's spelling, so " rfc " with "desc" gives " ORDER BY
        ' RFC DESC".
        If Not (CampoOrdena = Nothing Or TipoOrdena = Nothing) Then
            ' Identificador is the name IDBodega takes when the selection is built with bAlias
            ' True.
            For Each strColumna As String In New String() {"IDBodega", "Identificador", "Nombre", "RazonSocial", "RFC", "NMonico", _
                    "CalleNumero", "ColoniaPoblacion", "DelegacionMunicipio", "EstadoFederativo", "Pais", "CodigoPostal", "Lada", _
                    "Telefono1", "Telefono2", "Fax", "CorreoElectronico", "Contacto", "Observacion", "Nota1", "Nota2"}
                If String.Equals(strColumna, Trim(CStr(CampoOrdena)), StringComparison.OrdinalIgnoreCase) Then
                    strCampo = strColumna
                End If
            Next
        End If
        ' An unknown column, or a direction other than ASC or DESC, falls back to ordering by
        ' IDBodega. The clause always starts with a space because it is appended to the SELECT
        ' text.
        If strCampo Is Nothing OrElse (strTipo <> "ASC" And strTipo <> "DESC") Then
            Return " ORDER BY IDBodega"
        End If
        Return " ORDER BY " + strCampo + " " + strTipo
    End Function

    Private Sub _Agrega()
        Dim dbConn As Object = TipoDB("strConnSQL") 'Conexión a la base de datos'
        Dim strSQL As String

        ' The column list and the VALUES list must stay in the same order, one value per column.
        strSQL = "INSERT INTO Bodega (IDBodega,Nombre,RazonSocial,RFC,NMonico,CalleNumero,"
        strSQL = strSQL + " ColoniaPoblacion,DelegacionMunicipio,EstadoFederativo,Pais,CodigoPostal,Lada,"
        strSQL = strSQL + " Telefono1,Telefono2,Fax,CorreoElectronico,Contacto,Observacion,Nota1,Nota2)"
        strSQL = strSQL + " VALUES ("
        ' IDBodega is not generated here; the caller sets it, for example from Maximo plus one.
        strSQL = strSQL + IDBodega.ToString + ",'"
        strSQL = strSQL + _Escapa(Nombre) + "','"
        strSQL = strSQL + _Escapa(RazonSocial) + "',"
        ' Comparing a String to Nothing with = is also True for "", so an empty field is stored as
        ' NULL, not as an empty string. Nombre and RazonSocial are always quoted and never sent as
        ' NULL.
        strSQL = strSQL + IIf(RFC = Nothing, "NULL", "'" + _Escapa(RFC) + "'") + ","
        strSQL = strSQL + IIf(Nmonico = Nothing, "NULL", "'" + _Escapa(Nmonico) + "'") + ","
        strSQL = strSQL + IIf(CalleNumero = Nothing, "NULL", "'" + _Escapa(CalleNumero) + "'") + ","
        strSQL = strSQL + IIf(ColoniaPoblacion = Nothing, "NULL", "'" + _Escapa(ColoniaPoblacion) + "'") + ","
        strSQL = strSQL + IIf(DelegacionMunicipio = Nothing, "NULL", "'" + _Escapa(DelegacionMunicipio) + "'") + ","
        strSQL = strSQL + IIf(EstadoFederativo = Nothing, "NULL", "'" + _Escapa(EstadoFederativo) + "'") + ","
        strSQL = strSQL + IIf(Pais = Nothing, "NULL", "'" + _Escapa(Pais) + "'") + ","
        strSQL = strSQL + IIf(CodigoPostal = Nothing, "NULL", "'" + _Escapa(CodigoPostal) + "'") + ","
        strSQL = strSQL + IIf(Lada = Nothing, "NULL", "'" + _Escapa(Lada) + "'") + ","
        strSQL = strSQL + IIf(Telefono1 = Nothing, "NULL", "'" + _Escapa(Telefono1) + "'") + ","
        strSQL = strSQL + IIf(Telefono2 = Nothing, "NULL", "'" + _Escapa(Telefono2) + "'") + ","
        strSQL = strSQL + IIf(Fax = Nothing, "NULL", "'" + _Escapa(Fax) + "'") + ","
        strSQL = strSQL + IIf(CorreoElectronico = Nothing, "NULL", "'" + _Escapa(CorreoElectronico) + "'") + ","
        strSQL = strSQL + IIf(Contacto = Nothing, "NULL", "'" + _Escapa(Contacto) + "'") + ","
        strSQL = strSQL + IIf(Observacion = Nothing, "NULL", "'" + _Escapa(Observacion) + "'") + ","
        strSQL = strSQL + IIf(Nota1 = Nothing, "NULL", "'" + _Escapa(Nota1) + "'") + ","
        strSQL = strSQL + IIf(Nota2 = Nothing, "NULL", "'" + _Escapa(Nota2) + "'") + ")"

        dbConn.EjecutaDB(strSQL)
        ' Each operation copies the error state of its connection object, so callers check Err
        ' after every call.
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
    End Sub

    'Construye las sentencias de SQL para eliminar el registro de la base de datos'
    Private Sub _Elimina()

        Dim dbConn As Object = TipoDB("strConnSQL") 'Conexión a la base de datos'
        Dim strSQL As String

        strSQL = "DELETE FROM Bodega"
        strSQL = strSQL + " WHERE IDBodega = " + IDBodega.ToString

        dbConn.EjecutaDB(strSQL)

        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
    End Sub

    'Construye las sentencias de SQL para modificar el registro en la base de datos'
    Private Sub _Modifica()

        Dim dbConn As Object = TipoDB("strConnSQL") 'Conexión a la base de datos'
        Dim strSQL As String

        ' Every column is rewritten, so any property left as Nothing or "" becomes NULL. Load the
        ' record with SeleccionaProceso before changing some fields and calling Modifica.
        strSQL = "UPDATE Bodega SET "
        strSQL = strSQL + " Nombre = '" + _Escapa(Nombre) + "',"
        strSQL = strSQL + " RazonSocial = '" + _Escapa(RazonSocial) + "',"
        strSQL = strSQL + " RFC = " + IIf(RFC = Nothing, "NULL", "'" + _Escapa(RFC) + "'") + ","
        strSQL = strSQL + " NMonico = " + IIf(Nmonico = Nothing, "NULL", "'" + _Escapa(Nmonico) + "'") + ","
        strSQL = strSQL + " CalleNumero = " + IIf(CalleNumero = Nothing, "NULL", "'" + _Escapa(CalleNumero) + "'") + ","
        strSQL = strSQL + " ColoniaPoblacion = " + IIf(ColoniaPoblacion = Nothing, "NULL", "'" + _Escapa(ColoniaPoblacion) + "'") + ","
        strSQL = strSQL + " DelegacionMunicipio = " + IIf(DelegacionMunicipio = Nothing, "NULL", "'" + _Escapa(DelegacionMunicipio) + "'") + ","
        strSQL = strSQL + " EstadoFederativo = " + IIf(EstadoFederativo = Nothing, "NULL", "'" + _Escapa(EstadoFederativo) + "'") + ","
        strSQL = strSQL + " Pais = " + IIf(Pais = Nothing, "NULL", "'" + _Escapa(Pais) + "'") + ","
        strSQL = strSQL + " CodigoPostal = " + IIf(CodigoPostal = Nothing, "NULL", "'" + _Escapa(CodigoPostal) + "'") + ","
        strSQL = strSQL + " Lada = " + IIf(Lada = Nothing, "NULL", "'" + _Escapa(Lada) + "'") + ","
        strSQL = strSQL + " Telefono1 = " + IIf(Telefono1 = Nothing, "NULL", "'" + _Escapa(Telefono1) + "'") + ","
        strSQL = strSQL + " Telefono2 = " + IIf(Telefono2 = Nothing, "NULL", "'" + _Escapa(Telefono2) + "'") + ","
        strSQL = strSQL + " Fax = " + IIf(Fax = Nothing, "NULL", "'" + _Escapa(Fax) + "'") + ","
        strSQL = strSQL + " CorreoElectronico = " + IIf(CorreoElectronico = Nothing, "NULL", "'" + _Escapa(CorreoElectronico) + "'") + ","
        strSQL = strSQL + " Contacto            = " + IIf(Contacto = Nothing, "NULL", "'" + _Escapa(Contacto) + "'") + ","
        strSQL = strSQL + " Observacion         = " + IIf(Observacion = Nothing, "NULL", "'" + _Escapa(Observacion) + "'") + ","
        strSQL = strSQL + " Nota1               = " + IIf(Nota1 = Nothing, "NULL", "'" + _Escapa(Nota1) + "'") + ","
        strSQL = strSQL + " Nota2               = " + IIf(Nota2 = Nothing, "NULL", "'" + _Escapa(Nota2) + "'")
        ' IDBodega is only the filter and is never changed by this statement.
        strSQL = strSQL + " WHERE IDBodega = " + IDBodega.ToString

        dbConn.EjecutaDB(strSQL)

        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
    End Sub

    'Construye las sentencias de SQL para generar el Select de lectura
    'del registro en la base de datos
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet

        Dim dbConn As Object = TipoDB("strConnSQL") 'Conexión a la base de datos'
        Dim strSQL As String

        strSQL = "SELECT  IDBodega"
        If bAlias Then
            ' With bAlias the key column is named Identificador in the returned table, so readers
            ' must use that name instead of IDBodega.
            strSQL = strSQL + " AS Identificador"
        End If
        strSQL = strSQL + " ,Nombre,RazonSocial,RFC,NMonico,CalleNumero,"
        strSQL = strSQL + " ColoniaPoblacion,DelegacionMunicipio,EstadoFederativo,Pais,CodigoPostal,Lada,"
        strSQL = strSQL + " Telefono1,Telefono2,Fax,CorreoElectronico,Contacto, Observacion, Nota1, Nota2"
        strSQL = strSQL + " FROM Bodega"

        'Si hay campo y tipo de ordenamiento, se ordena por el campo especificado
        strSQL = strSQL + _OrdenaPor()

        _Selecciona = dbConn.SeleccionaDB(strSQL, "Bodega")
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
    End Function

    'Construye las sentencias de SQL para generar el Select de lectura
    'del registro en la base de datos
    Private Function _SeleccionaLlave() As DataSet

        Dim dbConn As Object = TipoDB("strConnSQL") 'Conexión a la base de datos'
        Dim strSQL As String

        strSQL = "SELECT IDBodega,Nombre,RazonSocial,RFC,NMonico,CalleNumero,"
        strSQL = strSQL + " ColoniaPoblacion,DelegacionMunicipio,EstadoFederativo,Pais,CodigoPostal,Lada,"
        strSQL = strSQL + " Telefono1,Telefono2,Fax,CorreoElectronico,Contacto, Observacion, Nota1, Nota2"
        strSQL = strSQL + " FROM Bodega"
        strSQL = strSQL + " WHERE IDBodega = " + IDBodega.ToString

        _SeleccionaLlave = dbConn.SeleccionaDB(strSQL, "Bodega")
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
    End Function

    'Construye las sentencias de SQL para generar el Select de lectura
    'del registro en la base de datos
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet

        Dim dbConn As Object = TipoDB("strConnSQL") 'Conexión a la base de datos'
        Dim strSQL As String

        strSQL = "SELECT  IDBodega"
        If bAlias Then
            strSQL = strSQL + " AS Identificador"
        End If
        strSQL = strSQL + " ,Nombre,RazonSocial,RFC,NMonico,CalleNumero,"
        strSQL = strSQL + " ColoniaPoblacion,DelegacionMunicipio,EstadoFederativo,Pais,CodigoPostal,Lada,"
        strSQL = strSQL + " Telefono1,Telefono2,Fax,CorreoElectronico,Contacto, Observacion, Nota1, Nota2"
        strSQL = strSQL + " FROM Bodega"

        ' A CampoBusca not listed here adds no WHERE, so every record is returned.
        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads only the leading number of the text and gives 0 when there is none;
                ' Str puts a space before a non-negative value, so "12abc" becomes " 12".
                strSQL = strSQL + " WHERE IDBodega = " + Str(Val(ValorBusca))
            Case "Nombre"
                ' The value is matched as a prefix, so "Bod" finds "Bodega Norte". An empty value
                ' matches every non-NULL name, and a % or _ inside the value acts as a LIKE
                ' wildcard.
                strSQL = strSQL + " WHERE Nombre LIKE '" + _Escapa(ValorBusca) + "%'"
            Case "RazonSocial"
                strSQL = strSQL + " WHERE RazonSocial LIKE '" + _Escapa(ValorBusca) + "%'"
            Case "RFC"
                strSQL = strSQL + " WHERE RFC LIKE '" + _Escapa(ValorBusca) + "%'"
            Case "Nmonico"
                strSQL = strSQL + " WHERE Nmonico LIKE '" + _Escapa(ValorBusca) + "%'"
            Case "CorreoElectronico"
                strSQL = strSQL + " WHERE CorreoElectronico LIKE '" + _Escapa(ValorBusca) + "%'"
        End Select

        'Si hay campo y tipo de ordenamiento, se ordena por el campo especificado
        strSQL = strSQL + _OrdenaPor()

        _SeleccionaBusca = dbConn.SeleccionaDB(strSQL, "Bodega")
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
    End Function

    'Obtiene el registro por su llave y asigna los datos a las propiedades del objeto
    Private Sub _SeleccionaProceso()

        Dim dsDatos As DataSet
        dsDatos = _SeleccionaLlave()
        Dim dtDatos As DataTable
        If Not _Err Then
            dtDatos = dsDatos.Tables(0)
            If dtDatos.Rows.Count > 0 Then
                IDBodega = CLng(dtDatos.Rows(0)("IDBodega"))
                ' Nombre and RazonSocial are read without a NULL check, so those columns must hold
                ' a value or CStr fails on DBNull.
                Nombre = CStr(dtDatos.Rows(0)("Nombre"))
                RazonSocial = CStr(dtDatos.Rows(0)("RazonSocial"))
                ' NULL columns come back as Nothing, matching the rule that Nothing is written as
                ' NULL.
                RFC = CStr(IIf(dtDatos.Rows(0).IsNull("RFC"), Nothing, dtDatos.Rows(0)("RFC")))
                Nmonico = CStr(IIf(dtDatos.Rows(0).IsNull("Nmonico"), Nothing, dtDatos.Rows(0)("Nmonico")))
                CalleNumero = CStr(IIf(dtDatos.Rows(0).IsNull("CalleNumero"), Nothing, dtDatos.Rows(0)("CalleNumero")))
                ColoniaPoblacion = CStr(IIf(dtDatos.Rows(0).IsNull("ColoniaPoblacion"), Nothing, dtDatos.Rows(0)("ColoniaPoblacion")))
                DelegacionMunicipio = CStr(IIf(dtDatos.Rows(0).IsNull("DelegacionMunicipio"), Nothing, dtDatos.Rows(0)("DelegacionMunicipio")))
                EstadoFederativo = CStr(IIf(dtDatos.Rows(0).IsNull("EstadoFederativo"), Nothing, dtDatos.Rows(0)("EstadoFederativo")))
                Pais = CStr(IIf(dtDatos.Rows(0).IsNull("Pais"), Nothing, dtDatos.Rows(0)("Pais")))
                CodigoPostal = CStr(IIf(dtDatos.Rows(0).IsNull("CodigoPostal"), Nothing, dtDatos.Rows(0)("CodigoPostal")))
                Lada = CStr(IIf(dtDatos.Rows(0).IsNull("Lada"), Nothing, dtDatos.Rows(0)("Lada")))
                Telefono1 = CStr(IIf(dtDatos.Rows(0).IsNull("Telefono1"), Nothing, dtDatos.Rows(0)("Telefono1")))
                Telefono2 = CStr(IIf(dtDatos.Rows(0).IsNull("Telefono2"), Nothing, dtDatos.Rows(0)("Telefono2")))
                Fax = CStr(IIf(dtDatos.Rows(0).IsNull("Fax"), Nothing, dtDatos.Rows(0)("Fax")))
                CorreoElectronico = CStr(IIf(dtDatos.Rows(0).IsNull("CorreoElectronico"), Nothing, dtDatos.Rows(0)("CorreoElectronico")))
                Contacto = CStr(IIf(dtDatos.Rows(0).IsNull("Contacto"), Nothing, dtDatos.Rows(0)("Contacto")))
                Observacion = CStr(IIf(dtDatos.Rows(0).IsNull("Observacion"), Nothing, dtDatos.Rows(0)("Observacion")))
                Nota1 = CStr(IIf(dtDatos.Rows(0).IsNull("Nota1"), Nothing, dtDatos.Rows(0)("Nota1")))
                Nota2 = CStr(IIf(dtDatos.Rows(0).IsNull("Nota2"), Nothing, dtDatos.Rows(0)("Nota2")))
            Else
                ' A missing record is reported through Err and ErrorStr, and the properties keep
                ' the values they had before the call.
                _Err = True
                _ErrorStr = "Falta información en la entidad Bodega para el IDBodega " + IDBodega.ToString
            End If
        End If

        ' dtDatos is the first table of dsDatos. Both are disposed and cleared even after an
        ' error, when dtDatos was never assigned.
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If
    End Sub

    'Construye las sentencias de SQL para realizar el cálculo del máximo
    'Consecutivo de acuerdo a una llave primaria en la base de datos'
    Private Function _Maximo() As Long

        Dim dbConn As Object = TipoDB("strConnSQL") 'Conexión a la base de datos'
        Dim strSQL As String

        strSQL = "SELECT Max(IDBodega) FROM Bodega"
        ' Val turns the returned text into a number and gives 0 for text without a leading number.
        _Maximo = Val(CStr(dbConn.CampoDB(strSQL)))
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
    End Function

    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim dbConn As Object = TipoDB("strConnSQL") 'Conexión a la base de datos'
        Dim strSQL As String

        strSQL = "SELECT IDBodega,Nombre,RazonSocial,RFC,NMonico,CalleNumero,"
        strSQL = strSQL + " ColoniaPoblacion,DelegacionMunicipio,EstadoFederativo,Pais,CodigoPostal,Lada,"
        strSQL = strSQL + " Telefono1,Telefono2,Fax,CorreoElectronico,Contacto, Observacion, Nota1, Nota2"
        strSQL = strSQL + " FROM Bodega"

        'Con la búsqueda del caso principal se arma la estructura de la primera selección.
        strSQL = strSQL + " WHERE 1 = 1"

        ' The Pais filter is added only when Pais is neither Nothing nor "".
        If Not Pais = Nothing Then
            strSQL = strSQL + " AND Pais = '" + _Escapa(Pais.ToString) + "'"
        End If

        'Si hay campo y tipo de ordenamiento, se ordena por el campo especificado
        strSQL = strSQL + _OrdenaPor()

        _SeleccionaBuscaGeneral = dbConn.SeleccionaDB(strSQL, "Bodega")
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
    End Function

    'Configura el objeto Combo para obtener la clave del elemento'
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ' Seleccion is the position chosen in the list filled by ComboBusqueda. With bAlias False,
        ' 0 to 5 give IDBodega, Nombre, RazonSocial, RFC, Nmonico and CorreoElectronico, so 3
        ' gives "RFC". Both enums share 0 and 1, so mixing them here gives the same names. Any
        ' other value returns Nothing.
        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusquedaAlias.IDBodega
                    _ComboSeleccion = "IDBodega"
                Case TipoBusquedaAlias.Nombre
                    _ComboSeleccion = "Nombre"
                Case TipoBusqueda.RazonSocial
                    _ComboSeleccion = "RazonSocial"
                Case TipoBusqueda.RFC
                    _ComboSeleccion = "RFC"
                Case TipoBusqueda.Nmonico
                    _ComboSeleccion = "Nmonico"
                Case TipoBusqueda.CorreoElectronico
                    _ComboSeleccion = "CorreoElectronico"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDBodega
                    _ComboSeleccion = "IDBodega"
                Case TipoBusquedaAlias.Nombre
                    _ComboSeleccion = "Nombre"
            End Select
        End If

    End Function

    'PROPÓSITO: Cargar en el DropDownList las bodegas registradas.
    'SALIDAS:   NINGUNA
    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)

        Dim dbConn As Object = TipoDB("strConnSQL") 'Conexión a la base de datos'
        Dim strSQL As String

        strSQL = "SELECT IDBodega, Nombre FROM Bodega"
        strSQL = strSQL + " ORDER BY IDBodega"

        Dim dsDatos As DataSet
        Dim dtDatos As DataTable
        dsDatos = dbConn.SeleccionaDB(strSQL, "Bodega")
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr

        ' On error the list is not cleared, so it keeps its previous items.
        If Not _Err Then
            dtDatos = dsDatos.Tables(0)
            ComboBox.Items.Clear()
            If dtDatos.Rows.Count > 0 Then
                ' Con los registros devueltos por la consulta,
                ' se carga en el DropDownList
                Dim dtReader As DataRow
                For Each dtReader In dtDatos.Rows
                    ' The shown text is Nombre and the item value is IDBodega as text, in IDBodega
                    ' order regardless of CampoOrdena.
                    ComboBox.Items.Add(dtReader("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CStr(dtReader("IDBodega"))
                Next
            End If
        End If

        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If
    End Sub

    'Cuenta los registros que devuelve la selección de acuerdo a los criterios de ordenamiento'
    Private Function _Cuenta() As Integer

        Dim iRegistros As Integer = 0
        ' Every record is loaded and counted in memory; on error the count stays 0.
        Dim dtReporte As DataSet = _Selecciona(False) 'Obtiene los datos en un recordset
        Dim dtDatos As DataTable
        If Not Err Then
            dtDatos = dtReporte.Tables(0)
            If dtDatos.Rows.Count > 0 Then
                iRegistros = dtDatos.Rows.Count
            End If
        End If

        If Not dtReporte Is Nothing Then
            dtReporte.Dispose()
            dtReporte = Nothing
        End If
        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If

        Return (iRegistros)
    End Function

    'Construye la sentencia de SQL para obtener la Cuenta de acuerdo a un criterio
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        ' Only CuentaPorLlave has a statement; any other option returns Nothing as the SQL text.
        Select Case CInt(OpcionCuenta)
            Case OpcionCuenta.CuentaPorLlave
                ' A count of 0 means no record has this IDBodega, which can be checked before
                ' Agrega.
                _CreaCuentaCondicion = _
                    "SELECT Count(*) AS nRegistros" & _
                    " FROM Bodega" & _
                    " WHERE IDBodega = " & IDBodega.ToString
            Case Else
                'No hay sentencia para otra opción
        End Select

    End Function

    'Cuenta registros después de aplicarles un filtro y los devuelve en la propiedad Cuenta
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim dCuenta As Integer = 0

        Dim dbConn As Object = TipoDB("strConnSQL") 'Conexión a la base de datos

        Dim strSQL As String = _CreaCuentaCondicion(OpcionCuenta)
        'Obtiene el valor del campo que se busca
        Dim dsDatos As DataSet = dbConn.SeleccionaDB(strSQL, "Bodega")
        Dim dtDatos As DataTable
        ' Err and ErrorStr take the state of this call, so a successful count clears what the
        ' previous call left.
        _Err = dbConn.Err
        _ErrorStr = dbConn.ErrorStr
        If Not dbConn.err Then
            dtDatos = dsDatos.Tables(0)
            If dtDatos.Rows.Count > 0 Then
                ' A NULL count becomes Nothing, which CInt turns into 0.
                dCuenta = CInt(IIf(dtDatos.Rows(0).IsNull("nRegistros"), Nothing, dtDatos.Rows(0)("nRegistros")))
            End If
        Else
            _Err = dbConn.Err
            _ErrorStr = dbConn.ErrorStr
        End If

        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If

        Return (dCuenta)
    End Function

    'Da de alta el objeto en la base de datos'
    Public Sub Agrega()
        _Agrega()
    End Sub

    'Elimina el registro de la base de datos'
    Public Sub Elimina()
        _Elimina()
    End Sub

    'Actualiza el registro en la base de datos'
    Public Sub Modifica()
        _Modifica()
    End Sub

    'Obtiene los registros de la base de datos'
    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
    End Function

    'Obtiene el registro en la base de datos de acuerdo a la llave primaria
    'u ordenamiento contenidos en las propiedades del objeto'
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    'Obtiene los registros de la base de datos de acuerdo a la búsqueda
    'contenida en las llaves secundarias'
    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function

    'Obtiene toda la información de un bodega en particular
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    'Obtiene el registro de la base de datos y asigna los datos a las propiedades del objeto
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    'Obtiene el último numero de la llave primaria con fines de incrementarlo'
    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    'Configura el objeto Combo para busqueda del objeto'
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If Not bAlias Then
            ' The order of these names must match TipoBusqueda and TipoBusquedaAlias, because
            ' ComboSeleccion turns the chosen position back into a column name.
            _ComboBusqueda("IDBodega,Nombre,RazonSocial,RFC,Nmonico,CorreoElectronico", ddlBusqueda)
        Else
            _ComboBusqueda("IDBodega,Nombre", ddlBusqueda)
        End If
    End Sub

    'Configura el objeto Combo para obtener la clave del elemento'
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function

    'Carga en el DropDownList las bodegas registradas
    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    'Devuelve el nombre de la bodega del _id
    Public Shared Function readIndex(ByVal _ID As Long) As String
        ' A separate instance is used, so the caller's object and its Err are left as they were.
        ' Nothing is returned when the key is missing or the read fails.
        Dim _presupuestoClasificacion As New LORSANIX.Bodega_Class
        _presupuestoClasificacion.IDBodega = _ID
        _presupuestoClasificacion.SeleccionaProceso()
        If Not _presupuestoClasificacion.Err Then
            Return _presupuestoClasificacion.Nombre
        End If
        Return Nothing
    End Function

    'Cuenta los registros que devuelve la selección de acuerdo a los criterios de ordenamiento'
    Public Function Cuenta() As Integer
        Return _Cuenta()
    End Function

    'Cuenta registros después de aplicarles un filtro y los devuelve en la propiedad Cuenta
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
