' Stores and reads rows of the ConfiguracionDocumentoIngreso table, keyed by IDBodega, IDCompania,
' IDTipoIngreso, Entidad and Campo, with each row holding Visible, Editable, Modificable,
' ValorDefault and Obligatorio settings. A caller sets the properties and then calls a public
' method. Each method builds SQL text from those properties and runs it through the object
' returned by TipoDB("strConnSQL"). It then copies Db.Err and Db.ErrorStr into _Err and _ErrorStr,
' so failures are reported through those fields rather than thrown. Assigning Comando routes every
' later statement on the instance through that command. SeleccionaProceso loads one keyed row back
' into the properties, and the Combo methods fill dropdowns with the field names that the search
' methods accept.
Imports LORSANIX.General_Module
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

''' <summary>
''' Error state (_Err, _ErrorStr) and the search and sort settings (CampoBusca, ValorBusca,
''' CampoOrdena, TipoOrdena) are not declared here and are read as inherited or imported members.
''' </summary>
Public Class ConfiguracionDocumentoIngreso_Class : Inherits EntidadGenerica_Class
    ''' <summary>
    ''' The members run in the same order as the indexes of _ComboSeleccion and the list in
    ''' ComboBusqueda, 0 for IDBodega through 10 for Obligatorio, so keep all three in step.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDTipoIngreso
        TipoIngreso
        Entidad
        Campo
        Visible
        Editable
        Modificable
        ValorDefault
        Obligatorio
    End Enum


    ''' <summary>
    ''' Holds the command object that the database calls use when _EsTransaccion is set; it is
    ''' passed through untyped.
    ''' </summary>
    Private _Comando As Object
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            ' Assigning any value, even Nothing, turns on transaction mode, and no code in this
            ' class sets _EsTransaccion back to False.
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' False until Comando is assigned, so by default each statement runs through the one-argument
    ''' EjecutaDB or two-argument SeleccionaDB overload.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' The three numeric key parts are written into SQL unquoted through ToString; a value of 0
    ''' means "no filter" in Selecciona and SeleccionaBuscaGeneral.
    ''' </summary>
    Private _IDBodega As Int64
    Public Property IDBodega() As Int64
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Int64)
            _IDBodega = value
        End Set
    End Property
    Private _IDCompania As Int64
    Public Property IDCompania() As Int64
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Int64)
            _IDCompania = value
        End Set
    End Property
    Private _IDTipoIngreso As Integer
    Public Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal value As Integer)
            _IDTipoIngreso = value
        End Set
    End Property
    Private _Entidad As String
    Public Property Entidad() As String
        Get
            Return _Entidad
        End Get
        Set(ByVal value As String)
            _Entidad = value
        End Set
    End Property
    Private _Campo As String
    Public Property Campo() As String
        Get
            Return _Campo
        End Get
        Set(ByVal value As String)
            _Campo = value
        End Set
    End Property
    ''' <summary>
    ''' The flag columns are held and written as quoted strings, so whatever text the caller sets is
    ''' stored unchanged apart from quote doubling.
    ''' </summary>
    Private _Visible As String
    Public Property Visible() As String
        Get
            Return _Visible
        End Get
        Set(ByVal value As String)
            _Visible = value
        End Set
    End Property
    Private _Modificable As String
    Public Property Modificable() As String
        Get
            Return _Modificable
        End Get
        Set(ByVal value As String)
            _Modificable = value
        End Set
    End Property
    Private _Editable As String
    Public Property Editable() As String
        Get
            Return _Editable
        End Get
        Set(ByVal value As String)
            _Editable = value
        End Set
    End Property

    Private _ValorDefault As String
    Public Property ValorDefault() As String
        Get
            Return _ValorDefault
        End Get
        Set(ByVal value As String)
            _ValorDefault = value
        End Set
    End Property

    Private _Obligatorio As String
    Public Property Obligatorio() As String
        Get
            Return _Obligatorio
        End Get
        Set(ByVal value As String)
            _Obligatorio = value
        End Set
    End Property
    ''' <summary>
    ''' The read-only name properties come only from the joined Bodega, Compania and TipoIngreso
    ''' tables and are filled only by SeleccionaProceso.
    ''' </summary>
    Private _NombreBodega As String
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    Private _NombreCompania As String
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    Private _NombreTipoIngreso As String
    Public ReadOnly Property NombreTipoIngreso() As String
        Get
            Return _NombreTipoIngreso
        End Get
    End Property
    '----------------------------------------------------
    Private Sub _Agrega()
        ' Builds a single INSERT from the current property values, for example IDBodega 3 and
        ' Campo "Nota1" give the fragments 3 and 'Nota1'.
        Dim Db As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "INSERT INTO ConfiguracionDocumentoIngreso (IDBodega,IDCompania,IDTipoIngreso,"
        strSQL &= " Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio)"
        strSQL &= " VALUES ("
        strSQL &= IDBodega.ToString & ","
        strSQL &= IDCompania.ToString & ","
        strSQL &= IDTipoIngreso.ToString & ",'"
        strSQL &= TextoSQL(Entidad) & "','"
        strSQL &= TextoSQL(Campo) & "','"
        strSQL &= TextoSQL(Visible) & "','"
        strSQL &= TextoSQL(Editable) & "','"
        strSQL &= TextoSQL(Modificable) & "',"
        ' In VB a String compared = Nothing is true for both Nothing and "", so an empty default
        ' is stored as SQL NULL. IIf evaluates both branches, which works here because TextoSQL
        ' returns Nothing for Nothing instead of failing.
        strSQL += IIf(ValorDefault = Nothing, "NULL", "'" & TextoSQL(ValorDefault) & "'") + ",'"
        strSQL &= TextoSQL(Obligatorio) & "')"
        If _EsTransaccion Then
            Db.EjecutaDB(strSQL, Comando)
        Else
            Db.EjecutaDB(strSQL)
        End If

        ' The outcome is only copied, never thrown, so the caller must check the error state after
        ' Agrega.
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
    End Sub

    Private Sub _Elimina()
        ' Deletes by all five key parts, and none are skipped when empty. A Nothing Entidad or
        ' Campo concatenates as '' and matches only empty values.
        Dim Db As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "DELETE FROM ConfiguracionDocumentoIngreso"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND IDTipoIngreso = " & IDTipoIngreso.ToString
        strSQL &= " AND Entidad = '" & TextoSQL(Entidad) & "'"
        strSQL &= " AND Campo = '" & TextoSQL(Campo) & "'"

        If _EsTransaccion Then
            Db.EjecutaDB(strSQL, Comando)
        Else
            Db.EjecutaDB(strSQL)
        End If
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
    End Sub

    Private Sub _Modifica()
        ' Only the five settings columns are updated. The key columns appear only in WHERE, so
        ' changing a key means calling Elimina and then Agrega.
        Dim Db As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "UPDATE ConfiguracionDocumentoIngreso SET "
        strSQL &= " Visible = '" & TextoSQL(Visible) & "',"
        strSQL &= " Editable = '" & TextoSQL(Editable) & "',"
        strSQL &= " Modificable = '" & TextoSQL(Modificable) & "',"
        ' Uses the same Nothing-or-empty test as the insert, so clearing ValorDefault to "" writes
        ' NULL.
        strSQL += " ValorDefault = " + IIf(ValorDefault = Nothing, "NULL", "'" & TextoSQL(ValorDefault) & "'") + ","
        strSQL &= " Obligatorio = '" & TextoSQL(Obligatorio) & "'"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND IDTipoIngreso = " & IDTipoIngreso.ToString
        strSQL &= " AND Entidad = '" & TextoSQL(Entidad) & "'"
        strSQL &= " AND Campo = '" & TextoSQL(Campo) & "'"

        If _EsTransaccion Then
            Db.EjecutaDB(strSQL, Comando)
        Else
            Db.EjecutaDB(strSQL)
        End If
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        ' Lists configuration rows with their names. The inner joins drop any row whose
        ' IDBodega/IDCompania pair has no BodegaCompania entry, or whose Bodega, Compania or
        ' TipoIngreso row is missing.
        Dim Db As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT  CI.IDBodega, B.Nombre AS NombreBodega, CI.IDCompania, C.Nombre AS NombreCompania, CI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, CI.Entidad, "
        strSQL &= " CI.Campo, CI.Visible, CI.Editable, CI.Modificable, CI.ValorDefault, CI.Obligatorio"
        strSQL &= " FROM ConfiguracionDocumentoIngreso AS CI INNER JOIN"
        strSQL &= " BodegaCompania AS BC ON CI.IDBodega = BC.IDBodega AND CI.IDCompania = BC.IDCompania INNER JOIN"
        strSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON CI.IDTipoIngreso = TI.IDTipoIngreso"
        ' WHERE 1 = 1 lets each optional filter be appended with a leading AND, whether or not an
        ' earlier one was added.
        strSQL &= " WHERE 1 = 1"
        ' IDCompania 0 lists every company. Any other value limits the list to that company, while
        ' IDBodega and the other keys are ignored here.
        If IDCompania <> 0 Then
            strSQL &= " AND CI.IDCompania = " & IDCompania.ToString
        End If
        ' Falls back to the key order unless CampoOrdena is an identifier or alias.identifier and
        ' TipoOrdena is ASC or DESC.
        If Not OrdenValido(CampoOrdena, TipoOrdena) Then
            strSQL &= " ORDER BY CI.IDBodega,CI.IDCompania,CI.IDTipoIngreso,Entidad,Campo"
        Else
            ' The sort values are inserted as given, for example "CI.Campo" and "desc" give ORDER
            ' BY CI.Campo desc. Unqualified names must not be ambiguous across the joined tables.
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim dsResultado As DataSet
        If _EsTransaccion Then 'Para tomar en cuenta una transaccion
            dsResultado = Db.SeleccionaDB(strSQL, "ConfiguracionDocumentoIngreso", Comando)
        Else
            dsResultado = Db.SeleccionaDB(strSQL, "ConfiguracionDocumentoIngreso")
        End If
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr

        Return dsResultado
    End Function


    Private Function _SeleccionaLlave() As DataSet
        ' Fetches the row matching all five key parts, with the same joins as Selecciona. A key
        ' whose row fails a join comes back as an empty table rather than as an error.
        Dim Db As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT CI.IDBodega, B.Nombre AS NombreBodega, CI.IDCompania, C.Nombre AS NombreCompania, CI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, CI.Entidad, "
        strSQL &= " CI.Campo, CI.Visible, CI.Editable, CI.Modificable, CI.ValorDefault, CI.Obligatorio"
        strSQL &= " FROM ConfiguracionDocumentoIngreso AS CI INNER JOIN"
        strSQL &= " BodegaCompania AS BC ON CI.IDBodega = BC.IDBodega AND CI.IDCompania = BC.IDCompania INNER JOIN"
        strSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON CI.IDTipoIngreso = TI.IDTipoIngreso"
        strSQL &= " WHERE CI.IDBodega = " & IDBodega.ToString
        strSQL &= " AND CI.IDCompania = " & IDCompania.ToString
        strSQL &= " AND CI.IDTipoIngreso = " & IDTipoIngreso.ToString
        strSQL &= " AND Entidad = '" & TextoSQL(Entidad) & "'"
        strSQL &= " AND Campo = '" & TextoSQL(Campo) & "'"

        Dim dsResultado As DataSet
        If _EsTransaccion Then 'Para tomar en cuenta una transaccion
            dsResultado = Db.SeleccionaDB(strSQL, "ConfiguracionDocumentoIngreso", Comando)
        Else
            dsResultado = Db.SeleccionaDB(strSQL, "ConfiguracionDocumentoIngreso")
        End If
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr

        Return dsResultado
    End Function

    Private Function _SeleccionaBusca() As DataSet
        ' Same joined list as Selecciona, plus one optional filter chosen by CampoBusca. An
        ' unrecognised CampoBusca adds no filter, and the company filter still applies.
        Dim Db As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT CI.IDBodega, B.Nombre AS NombreBodega, CI.IDCompania, C.Nombre AS NombreCompania, CI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, CI.Entidad, "
        strSQL &= " CI.Campo, CI.Visible, CI.Editable, CI.Modificable, CI.ValorDefault, CI.Obligatorio"
        strSQL &= " FROM ConfiguracionDocumentoIngreso AS CI INNER JOIN"
        strSQL &= " BodegaCompania AS BC ON CI.IDBodega = BC.IDBodega AND CI.IDCompania = BC.IDCompania INNER JOIN"
        strSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON CI.IDTipoIngreso = TI.IDTipoIngreso"
        strSQL &= " WHERE 1 = 1"
        If IDCompania <> 0 Then
            strSQL &= " AND CI.IDCompania = " & IDCompania.ToString
        End If
        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads the leading number of the text, so "12abc" gives 12, and text with no
                ' leading digits gives 0, which filters for ID 0.
                strSQL &= " AND CI.IDBodega = " & Val(ValorBusca)
            Case "Bodega"
                ' Text filters are prefix matches, for example "Cen" becomes LIKE 'Cen%'. TextoSQL
                ' only doubles quotes, so % or _ typed in ValorBusca still act as LIKE wildcards.
                strSQL &= " AND B.Nombre LIKE '" & TextoSQL(ValorBusca) & "%'"
            Case "IDCompania"
                ' When IDCompania is also set, this condition is ANDed with the earlier company
                ' filter, and two different values return no rows.
                strSQL &= " AND CI.IDCompania = " & Val(ValorBusca)
            Case "Compania"
                strSQL &= " AND C.Nombre LIKE '" & TextoSQL(ValorBusca) & "%'"
            Case "IDTipoIngreso"
                strSQL &= " AND CI.IDTipoIngreso = " & Val(ValorBusca)
            Case "TipoIngreso"
                strSQL &= " AND TI.Nombre LIKE '" & TextoSQL(ValorBusca) & "%'"
            Case "Entidad"
                strSQL &= " AND Entidad LIKE '" & TextoSQL(ValorBusca) & "%'"
            Case "Campo"
                strSQL &= " AND Campo LIKE '" & TextoSQL(ValorBusca) & "%'"
            Case "Visible"
                strSQL &= " AND Visible LIKE '" & TextoSQL(ValorBusca) & "%'"
            Case "Editable"
                strSQL &= " AND Editable LIKE '" & TextoSQL(ValorBusca) & "%'"
            Case "Modificable"
                strSQL &= " AND Modificable LIKE '" & TextoSQL(ValorBusca) & "%'"
            Case "ValorDefault"
                strSQL &= " AND ValorDefault LIKE '" & TextoSQL(ValorBusca) & "%'"
            Case "Obligatorio"
                strSQL &= " AND Obligatorio LIKE '" & TextoSQL(ValorBusca) & "%'"
        End Select

        If Not OrdenValido(CampoOrdena, TipoOrdena) Then
            strSQL &= " ORDER BY CI.IDBodega,CI.IDCompania,CI.IDTipoIngreso,Entidad,Campo"
        Else
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim dsResultado As DataSet
        If _EsTransaccion Then 'Para tomar en cuenta una transaccion
            dsResultado = Db.SeleccionaDB(strSQL, "ConfiguracionDocumentoIngreso", Comando)
        Else
            dsResultado = Db.SeleccionaDB(strSQL, "ConfiguracionDocumentoIngreso")
        End If
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr

        Return dsResultado
    End Function

    ''' <summary>
    ''' Loads one keyed row into this instance. Callers set the five key properties first, and on
    ''' success the key, settings and name properties all hold the stored values.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dsConf As DataSet = _SeleccionaLlave()
        Dim dt As DataTable
        ' Skips copying when the select itself failed, leaving the database error in _Err and
        ' _ErrorStr.
        If Not _Err Then
            dt = dsConf.Tables(0)
            If dt.Rows.Count > 0 Then
                ' Only the first row is read, and plain assignment converts each column to the
                ' property type.
                IDBodega = dt.Rows(0)("IDBodega")
                _NombreBodega = dt.Rows(0)("NombreBodega")
                IDCompania = dt.Rows(0)("IDCompania")
                _NombreCompania = dt.Rows(0)("NombreCompania")
                IDTipoIngreso = dt.Rows(0)("IDTipoIngreso")
                _NombreTipoIngreso = dt.Rows(0)("NombreTipoIngreso")
                Entidad = dt.Rows(0)("Entidad")
                Campo = dt.Rows(0)("Campo")
                Visible = dt.Rows(0)("Visible")
                Editable = dt.Rows(0)("Editable")
                Modificable = dt.Rows(0)("Modificable")
                ' A NULL ValorDefault becomes Nothing, matching how Agrega and Modifica turn
                ' Nothing back into NULL.
                ValorDefault = IIf(dt.Rows(0).IsNull("ValorDefault"), Nothing, dt.Rows(0)("ValorDefault"))
                Obligatorio = dt.Rows(0)("Obligatorio")
            Else
                ' When no row matches, the error message names the three numeric key parts, for
                ' example "...IDTipoIngreso 3,1,2".
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionDocumentoIngreso para el IDBodega,IDCompania,IDTipoIngreso "
                _ErrorStr &= IDBodega.ToString() & "," & IDCompania.ToString() & "," & IDTipoIngreso.ToString()
            End If

        End If

        ' The DataSet is released once its values are copied, since callers receive only the
        ' properties.
        If dsConf IsNot Nothing Then
            dsConf.Dispose()
            dsConf = Nothing
        End If
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    Private Function _SeleccionaBuscaGeneral() As DataSet
        ' Reads the table alone, without joins, so it returns no names and also includes rows that
        ' the joined queries would drop. Each key part filters only when non-zero or non-empty.
        Dim Db As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT IDBodega,IDCompania,IDTipoIngreso,Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio"
        strSQL &= " FROM ConfiguracionDocumentoIngreso"
        strSQL &= " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL &= " AND IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL &= " AND IDCompania = " & IDCompania.ToString
        End If
        If IDTipoIngreso <> 0 Then
            strSQL &= " AND IDTipoIngreso = " & IDTipoIngreso.ToString
        End If
        ' <> Nothing is false for both Nothing and "", so an empty Entidad or Campo means no
        ' filter.
        If Entidad <> Nothing Then
            strSQL &= " AND Entidad = '" & TextoSQL(Entidad) & "'"
        End If
        If Campo <> Nothing Then
            strSQL &= " AND Campo = '" & TextoSQL(Campo) & "'"
        End If
        If Not OrdenValido(CampoOrdena, TipoOrdena) Then
            ' The default order uses plain column names because this query has no CI alias.
            strSQL &= " ORDER BY IDBodega,IDCompania,IDTipoIngreso,Entidad,Campo"
        Else
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim dsResultado As DataSet
        If _EsTransaccion Then 'Para tomar en cuenta una transaccion
            dsResultado = Db.SeleccionaDB(strSQL, "ConfiguracionDocumentoIngreso", Comando)
        Else
            dsResultado = Db.SeleccionaDB(strSQL, "ConfiguracionDocumentoIngreso")
        End If
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
        Return dsResultado
    End Function


    ''' <summary>
    ''' Maps a dropdown index to the field name SeleccionaBusca expects, for example 3 gives
    ''' "TipoIngreso". Any index outside 0 to 10 returns Nothing, so no search filter is added.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim CampoRet As String
        Select Case Seleccion
            Case 0
                CampoRet = "IDBodega"
            Case 1
                CampoRet = "Bodega"
            Case 2
                CampoRet = "IDTipoIngreso"
            Case 3
                CampoRet = "TipoIngreso"
            Case 4
                CampoRet = "Entidad"
            Case 5
                CampoRet = "Campo"
            Case 6
                CampoRet = "Visible"
            Case 7
                CampoRet = "Editable"
            Case 8
                CampoRet = "Modificable"
            Case 9
                CampoRet = "ValorDefault"
            Case 10
                CampoRet = "Obligatorio"
        End Select
        Return CampoRet
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal, for example D'Ar
    ''' becomes D''Ar. Nothing passes through as Nothing.
    ''' </summary>
    Private Shared Function TextoSQL(ByVal Valor As String) As String
        Return If(Valor Is Nothing, Nothing, Valor.Replace("'", "''"))
    End Function

    ''' <summary>
    ''' Accepts a column such as "Campo" or "CI.Campo" and a direction of ASC or DESC in any case,
    ''' ignoring surrounding spaces. For example "Campo;x" or a direction of "UP" returns False.
    ''' </summary>
    Private Shared Function OrdenValido(ByVal Columna As String, ByVal Direccion As String) As Boolean
        If String.IsNullOrEmpty(Columna) OrElse String.IsNullOrEmpty(Direccion) Then Return False
        If Not Regex.IsMatch(Columna.Trim(), "^[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?$") Then Return False
        Dim Dir As String = Direccion.Trim().ToUpperInvariant()
        Return Dir = "ASC" OrElse Dir = "DESC"
    End Function

    '----------------------------------------------------
    Public Sub Agrega()
        ' Each public member only delegates to its private counterpart, so behaviour, transaction
        ' routing and error reporting all live in the private methods.
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' The list order gives each dropdown item the index that ComboSeleccion converts back into a
    ''' CampoBusca name.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega,Bodega,IDTipoIngreso,TipoIngreso,Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio", ddlBusqueda)
    End Sub
    ''' <summary>
    ''' These two entity names are the values ComboCampo switches on, so a new entity must be added
    ''' in both places.
    ''' </summary>
    Public Sub ComboEntidad(ByRef ddlEntidad As Object)
        _ComboBusqueda("DocumentoIngreso,DetalleIngreso", ddlEntidad)
    End Sub
    Public Sub ComboCampo(ByVal ddlEntidad As System.Web.UI.WebControls.DropDownList, ByRef ddlCampo As Object)
        ' Any other selected value, including an empty selection, leaves ddlCampo untouched.
        Select Case ddlEntidad.SelectedValue
            Case "DocumentoIngreso"
                _ComboBusqueda("IDDestino,DocumentoReferencia,FechaDocumento,FechaInicio,FechaFin,Observacion,Nota1,Nota2", ddlCampo)
            Case "DetalleIngreso"
                _ComboBusqueda("LoteFabricante,LoteProveedor,FacturaOriginal,NumeroPartidaOriginal,FechaFactura,FechaCaducidad,Costo,Observacion,Nota1,Nota2,FechaFabricacion,CajaXConjunto,UnidadXCaja", ddlCampo)
        End Select
    End Sub

    ''' <summary>
    ''' Turns the selected index of the ComboBusqueda dropdown into the CampoBusca value.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

End Class
