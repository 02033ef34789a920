Imports System.Web.UI.WebControls
Public Class Destino_Class
    Inherits EmpresaGenerica_Class

#Region "Atributos de la Clase"

    Private _IDDestino As String
    Private _IDClienteDestino As String
    Private _IDTipoDestino As Integer
    Private _IDPrioridad As Integer
    Private _IDZona As Long
    Private _DiasCaducidad As Integer
    Private _IDCompania As Integer
    Private _NombreTipo As String
    Private _NombrePrioridad As String
    Private _NombreZona As String
    Private _NombreCompania As String

#End Region

#Region "Declaraciones de Tipo y Enumeraciones"

    'La enumeración TipoBusqueda define en primer lugar el nombre del campo por el 
    'que se busca y en segundo lugar el valor numérico que se envía para su 
    'localización. El número debe coincidir con el indicado en el SELECT Case 
    'de la función _ComboBusqueda, que en la página debe ser el indicado como 
    'Selected en el control DropDownList con el que se realiza la búsqueda
    Private Enum TipoBusqueda
        IDDestino = 0
        Nombre = 1
        IDTipoDestino = 2
        TipoDestino = 3
        IDPrioridad = 4
        Prioridad = 5
        IDZona = 6
        Zona = 7
    End Enum
    Private Enum TipoBusquedaAlias
        IDDestino = 0
        Nombre = 1
    End Enum

    Public Enum OpcionCuenta
        CuentaPorLlave = 0
    End Enum

#End Region

#Region "Propiedades"

    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal Valor As String)
            _IDDestino = Valor
        End Set
    End Property

    Public Property IDClienteDestino() As String
        Get
            Return _IDClienteDestino
        End Get
        Set(ByVal Valor As String)
            _IDClienteDestino = Valor
        End Set
    End Property

    Public Property IDTipoDestino() As Integer
        Get
            Return _IDTipoDestino
        End Get
        Set(ByVal Valor As Integer)
            _IDTipoDestino = Valor
        End Set
    End Property

    Public Property IDPrioridad() As Integer
        Get
            Return _IDPrioridad
        End Get
        Set(ByVal Valor As Integer)
            _IDPrioridad = Valor
        End Set
    End Property

    Public Property IDZona() As Long
        Get
            Return _IDZona
        End Get
        Set(ByVal Valor As Long)
            _IDZona = Valor
        End Set
    End Property

    Public Property DiasCaducidad() As Integer
        Get
            Return _DiasCaducidad
        End Get
        Set(ByVal Valor As Integer)
            _DiasCaducidad = Valor
        End Set
    End Property

    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal Valor As Integer)
            _IDCompania = Valor
        End Set
    End Property

    Public ReadOnly Property NombreTipo() As String
        Get
            Return _NombreTipo
        End Get
    End Property

    Public ReadOnly Property NombrePrioridad() As String
        Get
            Return _NombrePrioridad
        End Get
    End Property

    Public ReadOnly Property NombreZona() As String
        Get
            Return _NombreZona
        End Get
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property


#End Region

#Region "Funciones Generico"

    'Duplica las comillas simples de un valor alfanumérico para la instrucción SQL
    Private Shared Function _Texto(ByVal Valor As String) As String
        Return If(Valor Is Nothing, Nothing, Valor.Replace("'", "''"))
    End Function

    'Agrega un nuevo registro
    Private Sub _Agrega()
        Dim ConfiguracionCompania As New ConfiguracionCompania_Class
        'Recupera el tipo de la base de datos a utilizar
        Dim objCnn As Object = TipoDB("strConnSQL")
        'sql es el encargado de generar la instrucción en SQL
        Dim sql As String

        'Construye instrucción en sql
        sql = "INSERT INTO Destino (IDDestino,IDClienteDestino,IDTipoDestino,IDPrioridad,IDZona,"
        sql &= " Nombre, RazonSocial, RFC, CalleNumero,"
        sql &= " ColoniaPoblacion,DelegacionMunicipio,EstadoFederativo,Pais,CodigoPostal,Lada,"
        sql &= " Telefono1,Telefono2,Fax,CorreoElectronico,Contacto,Observacion,Nota1,Nota2,DiasCaducidad, IDCompania)"
        'Todos los valores alfanuméricos deben llevar dentro de '', mientras que los numéricos no deben llevarlos.
        sql = sql & " VALUES ('" & _Texto(IDDestino) & "',"
        sql = sql & IIf(IDClienteDestino = Nothing, "NULL", "'" & _Texto(IDClienteDestino) & "'") & ","
        sql = sql & IDTipoDestino.ToString & ","
        sql = sql & IDPrioridad.ToString & ","
        sql = sql & IDZona.ToString & ","
        sql = sql & IIf(Nombre = Nothing, "NULL", "'" & _Texto(Nombre) & "'") & ","
        sql = sql & IIf(RazonSocial = Nothing, "NULL", "'" & _Texto(RazonSocial) & "'") & ","
        sql = sql & IIf(RFC = Nothing, "NULL", "'" & _Texto(RFC) & "'") & ","
        sql = sql & IIf(CalleNumero = Nothing, "NULL", "'" & _Texto(CalleNumero) & "'") & ","
        sql = sql & IIf(ColoniaPoblacion = Nothing, "NULL", "'" & _Texto(ColoniaPoblacion) & "'") & ","
        sql = sql & IIf(DelegacionMunicipio = Nothing, "NULL", "'" & _Texto(DelegacionMunicipio) & "'") & ","
        sql = sql & IIf(EstadoFederativo = Nothing, "NULL", "'" & _Texto(EstadoFederativo) & "'") & ","
        sql = sql & IIf(Pais = Nothing, "NULL", "'" & _Texto(Pais) & "'") & ","
        sql = sql & IIf(CodigoPostal = Nothing, "NULL", "'" & _Texto(CodigoPostal) & "'") & ","
        sql = sql & IIf(Lada = Nothing, "NULL", "'" & _Texto(Lada) & "'") & ","
        sql = sql & IIf(Telefono1 = Nothing, "NULL", "'" & _Texto(Telefono1) & "'") & ","
        sql = sql & IIf(Telefono2 = Nothing, "NULL", "'" & _Texto(Telefono2) & "'") & ","
        sql = sql & IIf(Fax = Nothing, "NULL", "'" & _Texto(Fax) & "'") & ","
        sql = sql & IIf(CorreoElectronico = Nothing, "NULL", "'" & _Texto(CorreoElectronico) & "'") & ","
        sql = sql & IIf(Contacto = Nothing, "NULL", "'" & _Texto(Contacto) & "'") & ","
        sql = sql & IIf(Observacion = Nothing, "NULL", "'" & _Texto(Observacion) & "'") & ","
        sql = sql & IIf(Nota1 = Nothing, "NULL", "'" & _Texto(Nota1) & "'") & ","
        sql = sql & IIf(Nota2 = Nothing, "NULL", "'" & _Texto(Nota2) & "'") & ","
        sql = sql & IIf(DiasCaducidad = 0, "NULL", DiasCaducidad.ToString) & ","
        sql = sql & IIf(IDCompania = 0, "NULL", IDCompania.ToString) & ")"

        'Ejecuta la instrucción sql directamente en la base de datos
        objCnn.EjecutaDB(sql)

        _Err = objCnn.Err
        _ErrorStr = objCnn.ErrorStr
        If _Err = False Then
            ConfiguracionCompania.IDCompania = IDCompania
            ConfiguracionCompania.SeleccionaProceso()
            If ConfiguracionCompania.VinculadoTMS = "SI" Then
                _ImportaDestino()
            End If
        End If
        ConfiguracionCompania = Nothing
    End Sub 'FIN: Private Sub _Agrega()

    'Elimina un registro, de la tabla Destino.
    Private Sub _Elimina()
        'Recupera el tipo de la base de datos a utilizar
        Dim objCnn As Object = TipoDB("strConnSQL")

        'sql es el encargado de generar la instrucción en SQL
        Dim sql As String
        sql = "DELETE FROM Destino"
        'La cláusula Where debe ser construida con los campos que conforman la llave del registro
        sql = sql & " WHERE IDDestino = '" & IDDestino.ToString & "'"

        'Ejecuta la instrucción sql directamente en la base de datos
        objCnn.EjecutaDB(sql)

        _Err = objCnn.Err
        _ErrorStr = objCnn.ErrorStr
    End Sub 'FIN: Private Sub _Elimina()

    'Modifica un registro de la tabla Destino
    Private Sub _Modifica()
        Dim ConfiguracionCompania As New ConfiguracionCompania_Class
        'Recupera el tipo de la base de datos a utilizar
        Dim objCnn As Object = TipoDB("strConnSQL")
        'sql es el encargado de generar la instrucción en SQL
        Dim sql As String
        'Construye instrucción en sql
        sql = "UPDATE Destino SET "
        sql = sql & " IDTipoDestino       = " & IDTipoDestino.ToString & ","
        sql = sql & " IDPrioridad         = " & IDPrioridad.ToString & ","
        sql = sql & " IDZona              = " & IDZona.ToString & ","
        sql = sql & " Nombre              = '" & _Texto(Nombre) & "',"
        sql = sql & " RazonSocial         = '" & _Texto(RazonSocial) & "',"
        sql = sql & " RFC                 = " & IIf(RFC = Nothing, "NULL", "'" & _Texto(RFC) & "'") & ","
        sql = sql & " CalleNumero         = " & IIf(CalleNumero = Nothing, "NULL", "'" & _Texto(CalleNumero) & "'") & ","
        sql = sql & " ColoniaPoblacion    = " & IIf(ColoniaPoblacion = Nothing, "NULL", "'" & _Texto(ColoniaPoblacion) & "'") & ","
        sql = sql & " DelegacionMunicipio = " & IIf(DelegacionMunicipio = Nothing, "NULL", "'" & _Texto(DelegacionMunicipio) & "'") & ","
        sql = sql & " EstadoFederativo    = " & IIf(EstadoFederativo = Nothing, "NULL", "'" & _Texto(EstadoFederativo) & "'") & ","
        sql = sql & " Pais                = " & IIf(Pais = Nothing, "NULL", "'" & _Texto(Pais) & "'") & ","
        sql = sql & " CodigoPostal        = " & IIf(CodigoPostal = Nothing, "NULL", "'" & _Texto(CodigoPostal) & "'") & ","
        sql = sql & " Lada                = " & IIf(Lada = Nothing, "NULL", "'" & _Texto(Lada) & "'") & ","
        sql = sql & " Telefono1           = " & IIf(Telefono1 = Nothing, "NULL", "'" & _Texto(Telefono1) & "'") & ","
        sql = sql & " Telefono2           = " & IIf(Telefono2 = Nothing, "NULL", "'" & _Texto(Telefono2) & "'") & ","
        sql = sql & " Fax                 = " & IIf(Fax = Nothing, "NULL", "'" & _Texto(Fax) & "'") & ","
        sql = sql & " CorreoElectronico   = " & IIf(CorreoElectronico = Nothing, "NULL", "'" & _Texto(CorreoElectronico) & "'") & ","
        sql = sql & " Contacto            = " & IIf(Contacto = Nothing, "NULL", "'" & _Texto(Contacto) & "'") & ","
        sql = sql & " Observacion         = " & IIf(Observacion = Nothing, "NULL", "'" & _Texto(Observacion) & "'") & ","
        sql = sql & " Nota1               = " & IIf(Nota1 = Nothing, "NULL", "'" & _Texto(Nota1) & "'") & ","
        sql = sql & " Nota2               = " & IIf(Nota2 = Nothing, "NULL", "'" & _Texto(Nota2) & "'") & ","
        sql = sql & " DiasCaducidad       = " & IIf(DiasCaducidad = 0, "NULL", "'" & DiasCaducidad.ToString & "'") & ","
        sql = sql & " IDCLienteDestino    = " & IIf(IDClienteDestino = Nothing, "NULL", "'" & _Texto(IDClienteDestino) & "'") & ","
        sql = sql & " IDCompania          = " & IIf(IDCompania = 0, "NULL", IDCompania.ToString)
        'La cláusula Where debe ser construida con los campos que conforman la llave del registro
        sql = sql & " WHERE IDDestino = '" & _Texto(IDDestino) & "'"
        'Ejecuta la instrucción sql directamente en la base de datos
        objCnn.EjecutaDB(sql)

        _Err = objCnn.Err
        _ErrorStr = objCnn.ErrorStr
        If _Err = False Then
            ConfiguracionCompania.IDCompania = IDCompania
            ConfiguracionCompania.SeleccionaProceso()
            If ConfiguracionCompania.VinculadoTMS = "SI" Then
                _ImportaDestino()
            End If
        End If
        ConfiguracionCompania = Nothing
    End Sub 'FIN: Private Sub _Modifica()

    'Devuelve un conjunto de registros de la tabla Destino
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        'Recupera el tipo de la base de datos a utilizar
        Dim objCnn As Object = TipoDB("strConnSQL")
        'sql es el encargado de generar la instrucción en SQL.
        Dim sql As String

        'Construye la instrucción SQL de búsqueda
        sql = "SELECT IDDestino"
        If bAlias = True Then
            sql = sql & " AS Identificador"
        End If
        sql = sql & " , D.IDTipoDestino, T.Nombre AS NombreTipo, D.IDPrioridad, P.Nombre AS NombrePrioridad, D.IDZona, Z.Nombre AS NombreZona, D.Nombre, "
        sql = sql & " D.RazonSocial, D.RFC, D.CalleNumero, D.ColoniaPoblacion, D.DelegacionMunicipio, D.EstadoFederativo, D.Pais, D.CodigoPostal, D.Lada, D.Telefono1, D.Telefono2, "
        sql = sql & " D.Fax, D.CorreoElectronico, D.Contacto, D.Observacion, D.Nota1, D.Nota2,DiasCaducidad"
        sql = sql & " FROM Destino AS D INNER JOIN"
        sql = sql & " TipoDestino AS T ON D.IDTipoDestino = T.IDTipoDestino INNER JOIN"
        sql = sql & " Prioridad AS P ON D.IDPrioridad = P.IDPrioridad INNER JOIN"
        sql = sql & " Zona AS Z ON D.IDZona = Z.IDZona"
        sql = sql & " WHERE 1 = 1"
        If IDClienteDestino <> Nothing Then
            sql = sql & " AND D.IDCLienteDestino='" & IDClienteDestino & "'"
        End If
        'La cláusula Order By se ha añadido para garantizar el 
        'ordenamiento cuando se hacen varias llamadas con ordenamientos
        'diferentes en una página
        sql = sql & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        'Se envía la instrucción SQL para su ejecución
        Dim rs As DataSet = objCnn.SeleccionaDB(sql, "Destino")
        'Se recuperan las propiedades Err y ErrorStr, por si existiera o se 
        'quiera comprobar su estado después de la ejecución de la función.
        _Err = objCnn.Err
        _ErrorStr = objCnn.ErrorStr

        Return rs
    End Function

    'Devuelve un valor del registro de la tabla Destino
    Private Function _SeleccionaLlave() As DataSet
        'Recupera el tipo de la base de datos a utilizar
        Dim objCnn As Object = TipoDB("strConnSQL")

        'sql es el encargado de generar la instrucción en SQL.
        Dim sql As String

        'Construye la instrucción SQL de búsqueda
        sql = "SELECT  D.IDDestino, D.IDTipoDestino, T.Nombre AS NombreTipo, D.IDPrioridad, P.Nombre AS NombrePrioridad, D.IDZona, Z.Nombre AS NombreZona, D.Nombre, "
        sql = sql & " D.RazonSocial, D.RFC, D.CalleNumero, D.ColoniaPoblacion, D.DelegacionMunicipio, D.EstadoFederativo, D.Pais, D.CodigoPostal, D.Lada, D.Telefono1, D.Telefono2, "
        sql = sql & " D.Fax, D.CorreoElectronico, D.Contacto, D.Observacion, D.Nota1, D.Nota2, D.IDClienteDestino,DiasCaducidad, D.IDCompania, C.Nombre As NombreCompania"
        sql = sql & " FROM Destino AS D INNER JOIN"
        sql = sql & " TipoDestino AS T ON D.IDTipoDestino = T.IDTipoDestino INNER JOIN"
        sql = sql & " Prioridad AS P ON D.IDPrioridad = P.IDPrioridad INNER JOIN"
        sql = sql & " Zona AS Z ON D.IDZona = Z.IDZona LEFT JOIN"
        sql = sql & " Compania AS C ON D.IDCompania = C.IDCompania"
        'La cláusula Where debe ser construida con los campos que conforman la llave del registro
        sql = sql & " WHERE IDDestino = '" & IDDestino & "'"


        'Se envía la instrucción SQL para su ejecución
        Dim rs As DataSet = objCnn.SeleccionaDB(sql, "Destino")
        'Se recuperan las propiedades Err y ErrorStr, por si existiera o se 
        'quiera comprobar su estado después de la ejecución de la función.
        _Err = objCnn.Err
        _ErrorStr = objCnn.ErrorStr

        Return rs
    End Function

    'Devuelve un conjunto de registros de la tabla Destino que cumplen con una condición
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        'Recupera el tipo de la base de datos a utilizar
        Dim objCnn As Object = TipoDB("strConnSQL")
        'sql es el encargado de generar la instrucción en SQL.
        Dim sql As String
        'Construye la instrucción SQL de búsqueda
        sql = "SELECT IDDestino"
        If bAlias = True Then
            sql = sql & " AS Identificador"
        End If
        sql = sql & " , D.IDTipoDestino, T.Nombre AS NombreTipo, D.IDPrioridad, P.Nombre AS NombrePrioridad, D.IDZona, Z.Nombre AS NombreZona, D.Nombre, "
        sql = sql & " D.RazonSocial, D.RFC, D.CalleNumero, D.ColoniaPoblacion, D.DelegacionMunicipio, D.EstadoFederativo, D.Pais, D.CodigoPostal, D.Lada, D.Telefono1, D.Telefono2, "
        sql = sql & " D.Fax, D.CorreoElectronico, D.Contacto, D.Observacion, D.Nota1, D.Nota2,DiasCaducidad"
        sql = sql & " FROM Destino AS D INNER JOIN"
        sql = sql & " TipoDestino AS T ON D.IDTipoDestino = T.IDTipoDestino INNER JOIN"
        sql = sql & " Prioridad AS P ON D.IDPrioridad = P.IDPrioridad INNER JOIN"
        sql = sql & " Zona AS Z ON D.IDZona = Z.IDZona"
        sql = sql & " WHERE 1 = 1"

        'La cláusula Where debe de construirse para cada propiedad del objeto Destino.
        Select Case CampoBusca
            Case "IDDestino"
                sql = sql & " AND IDDestino LIKE '" & _Texto(ValorBusca) & "%'"
            Case "Nombre"
                sql = sql & " AND D.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "IDTipoDestino"
                sql = sql & " AND D.IDTipoDestino = '" & _Texto(ValorBusca) & "'"
            Case "TipoDestino"
                sql = sql & " AND T.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "IDPrioridad"
                sql = sql & " AND D.IDPrioridad = '" & _Texto(ValorBusca) & "'"
            Case "Prioridad"
                sql = sql & " AND P.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "IDZona"
                sql = sql & " AND D.IDZona = '" & _Texto(ValorBusca) & "'"
            Case "Zona"
                sql = sql & " AND Z.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
        End Select
        If IDClienteDestino <> Nothing Then
            sql = sql & " AND D.IDCLienteDestino='" & IDClienteDestino & "'"
        End If
        'La cláusula Order By se ha añadido para garantizar el 
        'ordenamiento cuando se hacen varias llamadas con ordenamientos
        'diferentes en una página
        sql = sql & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        'Se envía la instrucción SQL para su ejecución
        Dim rs As DataSet = objCnn.SeleccionaDB(sql, "Destino")
        'Se recuperan las propiedades Err y ErrorStr, por si existiera o se 
        'quiera comprobar su estado después de la ejecución de la función.
        _Err = objCnn.Err
        _ErrorStr = objCnn.ErrorStr

        Return rs
    End Function

    'Devuelve todos los campos de la tabla Destino en las
    'propiedades de la clase Destino
    Private Sub _SeleccionaProceso()

        Dim rs As DataSet = _SeleccionaLlave() 'Obtenemos los datos del Destino
        Dim tbl As DataTable

        'Revisamos que no exista error en la obtención del Destino
        If _Err = False Then

            tbl = rs.Tables(0)

            'Revisamos que el Destino existe
            If (tbl.Rows.Count > 0) Then

                'Si el Destino existe asignamos los datos
                IDDestino = tbl.Rows(0)("IDDestino")
                IDTipoDestino = tbl.Rows(0)("IDTipoDestino")
                _NombreTipo = tbl.Rows(0)("NombreTipo")
                IDPrioridad = tbl.Rows(0)("IDPrioridad")
                _NombrePrioridad = tbl.Rows(0)("NombrePrioridad")
                IDZona = tbl.Rows(0)("IDZona")
                _NombreZona = tbl.Rows(0)("NombreZona")
                Nombre = tbl.Rows(0)("Nombre")
                RazonSocial = tbl.Rows(0)("RazonSocial")
                RFC = IIf(tbl.Rows(0).IsNull("RFC"), Nothing, tbl.Rows(0)("RFC"))
                CalleNumero = IIf(tbl.Rows(0).IsNull("CalleNumero"), Nothing, tbl.Rows(0)("CalleNumero"))
                ColoniaPoblacion = IIf(tbl.Rows(0).IsNull("ColoniaPoblacion"), Nothing, tbl.Rows(0)("ColoniaPoblacion"))
                DelegacionMunicipio = IIf(tbl.Rows(0).IsNull("DelegacionMunicipio"), Nothing, tbl.Rows(0)("DelegacionMunicipio"))
                EstadoFederativo = IIf(tbl.Rows(0).IsNull("EstadoFederativo"), Nothing, tbl.Rows(0)("EstadoFederativo"))
                Pais = IIf(tbl.Rows(0).IsNull("Pais"), Nothing, tbl.Rows(0)("Pais"))
                CodigoPostal = IIf(tbl.Rows(0).IsNull("CodigoPostal"), Nothing, tbl.Rows(0)("CodigoPostal"))
                Lada = IIf(tbl.Rows(0).IsNull("Lada"), Nothing, tbl.Rows(0)("Lada"))
                Telefono1 = IIf(tbl.Rows(0).IsNull("Telefono1"), Nothing, tbl.Rows(0)("Telefono1"))
                Telefono2 = IIf(tbl.Rows(0).IsNull("Telefono2"), Nothing, tbl.Rows(0)("Telefono2"))
                Fax = IIf(tbl.Rows(0).IsNull("Fax"), Nothing, tbl.Rows(0)("Fax"))
                CorreoElectronico = IIf(tbl.Rows(0).IsNull("CorreoElectronico"), Nothing, tbl.Rows(0)("CorreoElectronico"))
                Contacto = IIf(tbl.Rows(0).IsNull("Contacto"), Nothing, tbl.Rows(0)("Contacto"))
                Observacion = IIf(tbl.Rows(0).IsNull("Observacion"), Nothing, tbl.Rows(0)("Observacion"))
                Nota1 = IIf(tbl.Rows(0).IsNull("Nota1"), Nothing, tbl.Rows(0)("Nota1"))
                Nota2 = IIf(tbl.Rows(0).IsNull("Nota2"), Nothing, tbl.Rows(0)("Nota2"))
                IDClienteDestino = IIf(tbl.Rows(0).IsNull("IDClienteDestino"), Nothing, tbl.Rows(0)("IDClienteDestino"))
                DiasCaducidad = IIf(tbl.Rows(0).IsNull("DiasCaducidad"), Nothing, tbl.Rows(0)("DiasCaducidad"))
                IDCompania = IIf(tbl.Rows(0).IsNull("IDCompania"), Nothing, tbl.Rows(0)("IDCompania"))
                _NombreCompania = IIf(tbl.Rows(0).IsNull("NombreCompania"), Nothing, tbl.Rows(0)("NombreCompania"))

            Else
                'En el caso de que el Destino no exista retornamos un error
                _Err = True
                _ErrorStr = "Falta información en la entidad Destino para el IDDestino " & IDDestino
            End If
        End If

        'Liberamos la memoria del DataSet y la DataTable
        If (rs IsNot Nothing) Then

            rs.Dispose()
            rs = Nothing
        End If

        If (tbl IsNot Nothing) Then

            tbl.Dispose()
            tbl = Nothing
        End If

    End Sub

    'Versión privada de la función.
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Dim CampoSeleccion As String
        If bAlias = False Then
            'La selección de un elemento del ComboBox representa 
            'el elemento que aparecerá como Selected en el control 
            'DropDownList con el que se realiza la búsqueda, en donde 
            'debe concordar con el valor numérico de TipoBusqueda
            Select Case Seleccion
                Case TipoBusqueda.IDDestino
                    CampoSeleccion = "IDDestino"
                Case TipoBusqueda.Nombre
                    CampoSeleccion = "Nombre"
                Case TipoBusqueda.IDTipoDestino
                    CampoSeleccion = "IDTipoDestino"
                Case TipoBusqueda.TipoDestino
                    CampoSeleccion = "TipoDestino"
                Case TipoBusqueda.IDPrioridad
                    CampoSeleccion = "IDPrioridad"
                Case TipoBusqueda.Prioridad
                    CampoSeleccion = "Prioridad"
                Case TipoBusqueda.IDZona
                    CampoSeleccion = "IDZona"
                Case TipoBusqueda.Zona
                    CampoSeleccion = "Zona"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDDestino
                    CampoSeleccion = "IDDestino"
                Case TipoBusquedaAlias.Nombre
                    CampoSeleccion = "Nombre"
            End Select
        End If

        Return CampoSeleccion
    End Function
#End Region

#Region "Funciones para manejar listas (ListBox, ComboBox, LinkButton)"

#End Region

#Region "Funciones para Reportes"
    'Devuelve un conjunto de registros de la tabla Destino
    Private Function _SeleccionaBuscaRF() As DataSet
        'Recupera el tipo de la base de datos a utilizar
        Dim objCnn As Object = TipoDB("strConnSQL")

        'sql es el encargado de generar la instrucción en SQL.
        Dim sql As String

        'Construye la instrucción SQL de búsqueda
        sql = "SELECT Nombre, IDDestino"
        sql = sql & " FROM Destino "

        'La cláusula Where debe de construirse para cada propiedad del objeto Destino.
        If ValorBusca <> Nothing Then
            sql = sql & " WHERE Nombre LIKE '%" & _Texto(ValorBusca) & "%'"
        End If

        sql = sql & " ORDER BY Nombre"

        'Se envía la instrucción SQL para su ejecución
        Dim rs As DataSet = objCnn.SeleccionaDB(sql, "Destino")
        'Se recuperan las propiedades Err y ErrorStr, por si existiera o se 
        'quiera comprobar su estado después de la ejecución de la función.
        _Err = objCnn.Err
        _ErrorStr = objCnn.ErrorStr

        Return rs
    End Function
#End Region

#Region "Funciones para ReadIndex"
    'Este método static es utilizado para obtener el 
    'nombre de la entidad de Destino.
    Public Shared Function readIndex(ByVal _ID As String) As String
        Dim Destino As New Destino_Class
        Destino.IDDestino = _ID
        Destino.SeleccionaProceso()
        If Destino.Err = False Then
            readIndex = Destino.Nombre
        Else
            readIndex = Nothing
        End If
    End Function
#End Region

#Region "Funciones para cuenta y calculo"

    'Esta función crea la instrucción para realizar cuentas
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " FROM Destino"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " WHERE IDDestino = '" & IDDestino & "'"
                'Agregar un caso nuevo por cada condición previamente planeada
        End Select
    End Function

    'Realiza cuentas generales por diferentes condiciones
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim iCuenta As Integer = 0
        'Recupera el tipo de la base de datos a utilizar
        Dim objCnn As Object = TipoDB("strConnSQL")

        'sql es el encargado de generar la instrucción en SQL.
        Dim sql As String
        Dim rs As DataSet
        Dim tbl As DataTable
        'Construye la instrucción SQL de búsqueda
        sql = sql & _CreaCuentaCondicion(OpcionCuenta)
        rs = objCnn.SeleccionaDB(sql, "Destino")

        If Not objCnn.err Then
            tbl = rs.Tables(0)
            If tbl.Rows.Count > 0 Then
                iCuenta = IIf(tbl.Rows(0).IsNull("nRegistros"), Nothing, tbl.Rows(0)("nRegistros"))
            End If
        Else
            'Recupera las propiedades Err y ErrorStr
            _Err = objCnn.Err
            _ErrorStr = objCnn.ErrorStr
        End If

        Return iCuenta
    End Function
#End Region

#Region "Funciones para la comunicación con TMS"
    Private Sub _ImportaDestino()
        Dim actualizaBitacora As New TMS.ActualizaBitacora
        Dim listaDestinatario As New List(Of TMS.Destinatario_Class)
        Dim listaClienteDestino As New List(Of TMS.ClienteDestino_Class)
        Dim destinatario As New TMS.Destinatario_Class
        Dim clienteDestino As New ClienteDestino_Class

        'Agrega al arreglo de destinatarios
        listaDestinatario.Add(New TMS.Destinatario_Class)

        'Se asignan los datos del destinatario
        listaDestinatario(0).IDDestinatario = IDDestino
        listaDestinatario(0).IDClienteDestino = IDClienteDestino
        listaDestinatario(0).Nombre = Nombre
        listaDestinatario(0).RazonSocial = RazonSocial
        listaDestinatario(0).RFC = RFC
        listaDestinatario(0).Calle = CalleNumero
        listaDestinatario(0).Colonia = ColoniaPoblacion
        listaDestinatario(0).Delegacion = DelegacionMunicipio
        listaDestinatario(0).CP = CodigoPostal
        listaDestinatario(0).Observaciones = Observacion
        listaDestinatario(0).Latitud = "0.00"
        listaDestinatario(0).Longitud = "0.00"
        listaDestinatario(0).Activo = 1
        listaDestinatario(0).Pais = Pais
        listaDestinatario(0).Telefono = Telefono1

        clienteDestino.IDClienteDestino = IDClienteDestino
        clienteDestino.SeleccionaProceso()

        listaClienteDestino.Add(New TMS.ClienteDestino_Class)
        listaClienteDestino(0).IDClienteDestino = IDClienteDestino
        listaClienteDestino(0).NombreComercial = clienteDestino.Nombre
        listaClienteDestino(0).RazonSocial = clienteDestino.Nombre
        listaClienteDestino(0).Colonia = clienteDestino.ColoniaPoblacion
        listaClienteDestino(0).Direccion = clienteDestino.CalleNumero
        listaClienteDestino(0).Email = clienteDestino.CorreoElectronico
        listaClienteDestino(0).IDCompania = clienteDestino.IDCompania
        listaClienteDestino(0).Pais = clienteDestino.Pais
        listaClienteDestino(0).Contacto = clienteDestino.Contacto
        listaClienteDestino(0).RFC = clienteDestino.RFC
        listaDestinatario(0).ListaClienteDestino = listaClienteDestino.ToArray

        'Agrega un detalle a la bitácora
        If actualizaBitacora.AgregaDestino(listaDestinatario.ToArray) = False Then
            _Err = True
            _ErrorStr = "Ha ocurrido un error al exportar a TMS"
        End If

        listaDestinatario = Nothing
    End Sub
#End Region

#Region "+Funciones Rehechas"


    Public Sub CargaDestinosEmpaqueObservacion(ByRef ComboBox As DropDownList, ByVal EtiquetasMaestras As String)
        Dim objCnn As Object = TipoDB("strConnSQL")
        Dim sql As String

        sql = " select ds.Observacion IDDestino,ds.Observacion Nombre from registrosurtido r "
        sql &= " inner join DocumentoSalida ds on r.iddocumentosalida = ds.iddocumentosalida"
        sql &= vbTab & "and r.idcompania = ds.idcompania and r.idbodega = ds.idbodega"
        sql &= " inner join Destino de on ds.iddestino = de.iddestino"
        sql &= " where r.etiquetamaestra in(" & EtiquetasMaestras & ")"
        sql &= " group by ds.Observacion"

        Dim rs As DataSet = objCnn.SeleccionaDB(sql, "DestinosEmpaque")
        Dim tbl As DataTable = Nothing
        _Err = objCnn.Err
        _ErrorStr = objCnn.ErrorStr
        If _Err = False Then
            tbl = rs.Tables(0)
            ComboBox.Items.Clear()
            If tbl.Rows.Count > 0 Then

                For Each _Destino As DataRow In tbl.Rows
                    ComboBox.Items.Add(_Destino("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = _Destino("IDDestino")
                Next
            End If
        End If
        'Libera la memoria usada por el objeto.
        If rs IsNot Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
        If tbl IsNot Nothing Then
            tbl.Dispose()
            tbl = Nothing
        End If
    End Sub 'fin sub CargaDestinosEmpaqueObservacion


    Public Sub CargaDestinosEmpaque(ByRef ComboBox As DropDownList, ByVal EtiquetasMaestras As String)
        Dim objCnn As Object = TipoDB("strConnSQL")
        Dim sql As String

        sql = " select ds.IDDestino,de.nombre Nombre from registrosurtido r "
        sql &= " inner join DocumentoSalida ds on r.iddocumentosalida = ds.iddocumentosalida"
        sql &= vbTab & "and r.idcompania = ds.idcompania and r.idbodega = ds.idbodega"
        sql &= " inner join Destino de on ds.iddestino = de.iddestino"
        sql &= " where r.etiquetamaestra in(" & EtiquetasMaestras & ")"
        sql &= " group by ds.iddestino,de.Nombre"

        Dim rs As DataSet = objCnn.SeleccionaDB(sql, "DestinosEmpaque")
        Dim tbl As DataTable = Nothing
        _Err = objCnn.Err
        _ErrorStr = objCnn.ErrorStr
        If _Err = False Then
            tbl = rs.Tables(0)
            ComboBox.Items.Clear()
            If tbl.Rows.Count > 0 Then

                For Each _Destino As DataRow In tbl.Rows
                    ComboBox.Items.Add(_Destino("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = _Destino("IDDestino")
                Next
            End If
        End If
        'Libera la memoria usada por el objeto.
        If rs IsNot Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
        If tbl IsNot Nothing Then
            tbl.Dispose()
            tbl = Nothing
        End If
    End Sub 'fin sub CargaDestinosEmpaque

    Public Sub CargaDestinosEmpaque2(ByRef ComboBox As DropDownList, ByVal EtiquetasMaestras As String)
        Dim objCnn As Object = TipoDB("strConnSQL")
        Dim sql As String

        sql = " select ds.IDDestino,de.nombre Nombre from registrosurtido r "
        sql &= " inner join DocumentoSalida ds on r.iddocumentosalida = ds.iddocumentosalida"
        sql &= vbTab & "and r.idcompania = ds.idcompania and r.idbodega = ds.idbodega"
        sql &= " inner join Destino de on de.idcompania = ds.idcompania and ds.iddestino = de.iddestino"
        sql &= " where r.etiquetaempaque in(" & EtiquetasMaestras & ")"
        sql &= " group by ds.iddestino,de.Nombre"

        Dim rs As DataSet = objCnn.SeleccionaDB(sql, "DestinosEmpaque")
        Dim tbl As DataTable = Nothing
        _Err = objCnn.Err
        _ErrorStr = objCnn.ErrorStr
        If _Err = False Then
            tbl = rs.Tables(0)
            ComboBox.Items.Clear()
            If tbl.Rows.Count > 0 Then

                For Each _Destino As DataRow In tbl.Rows
                    ComboBox.Items.Add(_Destino("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = _Destino("IDDestino")
                Next
            End If
        End If
        'Libera la memoria usada por el objeto.
        If rs IsNot Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
        If tbl IsNot Nothing Then
            tbl.Dispose()
            tbl = Nothing
        End If
    End Sub 'fin sub CargaDestinosEmpaque2

#End Region

#Region "Funciones Públicas"

    Public Sub Agrega()
        _Agrega()
    End Sub 'FIN: Public Sub Agrega()

    Public Sub Elimina()
        _Elimina()
    End Sub 'FIN: Public Sub Elimina()

    Public Sub Modifica()
        _Modifica()
    End Sub 'FIN: Public Sub Modifica()

    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet

        Return _Selecciona(bAlias)
    End Function 'FIN: Public Function Selecciona() As DataSet

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function 'FIN: Public Function SeleccionaLlave() As DataSet

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function 'FIN: Public Function SeleccionaBusca() As DataSet

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDDestino, Nombre, IDTipoDestino, TipoDestino, IDPrioridad, Prioridad, IDZona, Zona", ddlBusqueda)
        Else
            _ComboBusqueda("IDDestino,Nombre", ddlBusqueda)
        End If
    End Sub

    'Función pública de ComboSeleccion
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function 'FIN: Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String

#End Region

#Region "Funciones Publicas para Reportes"
    Public Function SeleccionaBuscaRF() As DataSet
        Return _SeleccionaBuscaRF()
    End Function 'FIN: Public Function SeleccionaBuscaRF() As DataSet
#End Region

#Region "Funciones Publicas para cuenta y calculo"

    'Public function para realizar cuentas
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function 'FIN: Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

#End Region



End Class
