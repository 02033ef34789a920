''' <summary>
''' Maps one row of the ConfiguracionBodega table, keyed by IDBodega, to properties, and moves it to
''' and from the database with SQL text built by string concatenation. Callers set the properties
''' and then call Agrega, Modifica or Elimina. To load a record, they set IDBodega and call
''' SeleccionaProceso, which fills the properties and the read-only joined names. Selecciona,
''' SeleccionaBusca and SeleccionaBuscaGeneral return DataSets instead. Every database call goes
''' through the object returned by TipoDB("strConnSQL") and copies its Err and ErrorStr into the
''' inherited _Err and _ErrorStr, so callers read those after each call. Assigning Comando first
''' moves all later statements onto that transaction object, and sorting comes from CampoOrdena and
''' TipoOrdena through a whitelist in _OrdenSQL.
''' </summary>
Public Class ConfiguracionBodega_Class
    Inherits EntidadGenerica_Class

    '****************************************
    '* Declaración de Campos
    '****************************************

    Dim _Comando As Object
    ''' <summary>
    ''' Chooses between the transaction overload and the direct overload in every database call of
    ''' this class; only the Comando setter turns it on.
    ''' </summary>
    Dim _EsTransaccion As Boolean = False
    Dim _IDBodega As Long
    Dim _IDEtiquetaCargaCamion As Int32
    Dim _IDPrioridadReabasto As Int32
    Dim _IDPrioridadSurtidoEmbarque As Int32
    Dim _IDPrioridadSurtidoConsolidado As Int32
    Dim _SurtirPorEstacion As String
    Dim _ProcesadorEnArrastre As String
    Dim _ProcesadorAsignaUbicacion As String
    Dim _ReabastecerPorEstacion As String
    Dim _UtilizarContenedorReabasto As String
    Dim _ModoUbicarReabasto As String
    Dim _SurtidoConsConEtiqMtra As String
    Dim _ValidaVolumenEnEtiqMtra As String
    Dim _ValidaPesoEnEtiqMtra As String
    Dim _ConfirmaEnAndenConUbicacion As String
    Dim _IDUsuario As String

    ''' <summary>
    ''' Objeto que contiene la transacción con recurso de la Base de datos, en caso de usar transacción
    ''' </summary>
    ''' <value>Objeto</value>
    ''' <returns>Objeto</returns>
    ''' <remarks>No son necesarios parámetros.  Regresa objeto</remarks>
    Public Property Comando() As Object
        ' Deja el valor
        Set(ByVal value As Object)
            ' Any assignment, even Nothing, turns on _EsTransaccion, so from then on every insert,
            ' update, delete and select of this instance passes this object as the extra argument
            ' to EjecutaDB or SeleccionaDB. Nothing in this class turns the flag back off, so
            ' working outside the transaction again needs a new instance.
            _Comando = value
            _EsTransaccion = True
        End Set
        ' Da el valor
        Get
            Return _Comando
        End Get
    End Property
    ''' <summary>
    ''' Id de la bodega
    ''' </summary>
    ''' <remarks>No son necesarios parámetros.  Regresa un Long</remarks>
    Public Property IDBodega() As Long
        ' Deja el valor
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
        ' Da el valor
        Get
            Return _IDBodega
        End Get
    End Property
    ''' <summary>
    ''' Exposed as String over an Int32 field, so a numeric string such as "7" is converted on set
    ''' and the getter returns "7"; text that is not a number raises a conversion exception on set.
    ''' _Agrega and _Modifica write the value unquoted.
    ''' </summary>
    Public Property IDEtiquetaCargaCamion() As String
        ' Deja el valor
        Set(ByVal value As String)
            _IDEtiquetaCargaCamion = value
        End Set
        ' Da el valor
        Get
            Return _IDEtiquetaCargaCamion
        End Get
    End Property
    ''' <summary>
    ''' Written as-is on every save; the INNER JOIN on PrioridadReabasto in every select drops
    ''' configurations whose value has no matching priority row.
    ''' </summary>
    Public Property IDPrioridadReabasto() As Int32
        ' Deja el valor
        Set(ByVal value As Int32)
            _IDPrioridadReabasto = value
        End Set
        ' Da el valor
        Get
            Return _IDPrioridadReabasto
        End Get
    End Property
    ''' <summary>
    ''' A value of 0 stands for no priority: _Agrega and _Modifica write SQL NULL for it, and
    ''' _SeleccionaProceso stores 0 here when the column is NULL.
    ''' </summary>
    Public Property IDPrioridadSurtidoEmbarque() As Int32
        ' Deja el valor
        Set(ByVal value As Int32)
            _IDPrioridadSurtidoEmbarque = value
        End Set
        ' Da el valor
        Get
            Return _IDPrioridadSurtidoEmbarque
        End Get
    End Property
    ''' <summary>
    ''' Same convention as IDPrioridadSurtidoEmbarque: 0 maps to NULL both when writing and when
    ''' loading.
    ''' </summary>
    Public Property IDPrioridadSurtidoConsolidado() As Int32
        ' Deja el valor
        Set(ByVal value As Int32)
            _IDPrioridadSurtidoConsolidado = value
        End Set
        ' Da el valor
        Get
            Return _IDPrioridadSurtidoConsolidado
        End Get
    End Property
    ''' <summary>
    ''' This and the nine text settings after it are written as quoted literals with single quotes
    ''' doubled. _SeleccionaProceso loads them back without NULL checks, except
    ''' ConfirmaEnAndenConUbicacion.
    ''' </summary>
    Public Property SurtirPorEstacion() As String
        ' Deja el valor
        Set(ByVal value As String)
            _SurtirPorEstacion = value
        End Set
        ' Da el valor
        Get
            Return _SurtirPorEstacion
        End Get
    End Property
    Public Property ProcesadorEnArrastre() As String
        ' Deja el valor
        Set(ByVal value As String)
            _ProcesadorEnArrastre = value
        End Set
        ' Da el valor
        Get
            Return _ProcesadorEnArrastre
        End Get
    End Property
    Public Property ProcesadorAsignaUbicacion() As String
        ' Deja el valor
        Set(ByVal value As String)
            _ProcesadorAsignaUbicacion = value
        End Set
        ' Da el valor
        Get
            Return _ProcesadorAsignaUbicacion
        End Get
    End Property
    Public Property ReabastecerPorEstacion() As String
        ' Deja el valor
        Set(ByVal value As String)
            _ReabastecerPorEstacion = value
        End Set
        ' Da el valor
        Get
            Return _ReabastecerPorEstacion
        End Get
    End Property
    Public Property UtilizarContenedorReabasto() As String
        ' Deja el valor
        Set(ByVal value As String)
            _UtilizarContenedorReabasto = value
        End Set
        ' Da el valor
        Get
            Return _UtilizarContenedorReabasto
        End Get
    End Property
    Public Property ModoUbicarReabasto() As String
        ' Deja el valor
        Set(ByVal value As String)
            _ModoUbicarReabasto = value
        End Set
        ' Da el valor
        Get
            Return _ModoUbicarReabasto
        End Get
    End Property
    Public Property SurtidoConsConEtiqMtra() As String
        ' Deja el valor
        Set(ByVal value As String)
            _SurtidoConsConEtiqMtra = value
        End Set
        ' Da el valor
        Get
            Return _SurtidoConsConEtiqMtra
        End Get
    End Property
    Public Property ValidaVolumenEnEtiqMtra() As String
        ' Deja el valor
        Set(ByVal value As String)
            _ValidaVolumenEnEtiqMtra = value
        End Set
        ' Da el valor
        Get
            Return _ValidaVolumenEnEtiqMtra
        End Get
    End Property
    Public Property ValidaPesoEnEtiqMtra() As String
        ' Deja el valor
        Set(ByVal value As String)
            _ValidaPesoEnEtiqMtra = value
        End Set
        ' Da el valor
        Get
            Return _ValidaPesoEnEtiqMtra
        End Get
    End Property
    ''' <summary>
    ''' Declared without a type, so it is an Object property over a String field; it is the only
    ''' configuration text column that _SeleccionaProceso loads with a NULL check, turning NULL into
    ''' Nothing.
    ''' </summary>
    Public Property ConfirmaEnAndenConUbicacion()
        ' Deja el valor
        Set(ByVal value)
            _ConfirmaEnAndenConUbicacion = value
        End Set
        ' Da el valor
        Get
            Return _ConfirmaEnAndenConUbicacion
        End Get
    End Property

    ''' <summary>
    ''' A new instance starts with direct, non-transactional calls until Comando is assigned.
    ''' </summary>
    Public Sub New()
        _EsTransaccion = False
    End Sub

    '****************************************
    '* Implementación de Propiedades Comunes
    '****************************************

    ''' <summary>
    ''' Despliega el IDBodega
    ''' </summary>
    ''' <value>String</value>
    ''' <remarks>No son necesarios parametros.  Regresa un String</remarks>
    Dim _NombreBodega As String
    ''' <summary>
    ''' The Nombre read-only properties are filled only by _SeleccionaProceso from the joined
    ''' tables; they stay unset until a row is loaded, and changing the ID properties does not
    ''' refresh them.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    ''' <summary>
    ''' Despliega el IDEtiquetaCargaCamion
    ''' </summary>
    ''' <value>String</value>
    ''' <remarks>No son necesarios parametros.  Regresa un String</remarks>
    Dim _NombreEtiqueta As String
    Public ReadOnly Property NombreEtiqueta() As String
        Get
            Return _NombreEtiqueta
        End Get
    End Property

    ''' <summary>
    ''' Despliega el IDPrioridadReabasto
    ''' </summary>
    ''' <value>String</value>
    ''' <remarks>No son necesarios parametros.  Regresa un String</remarks>
    Dim _NombrePrioridadReabasto As String
    Public ReadOnly Property NombrePrioridadReabasto() As String
        Get
            Return _NombrePrioridadReabasto
        End Get
    End Property

    ''' <summary>
    ''' Despliega el IDPrioridadSurtidoEmbarque
    ''' </summary>
    ''' <value>String</value>
    ''' <remarks>No son necesarios parametros.  Regresa un String</remarks>
    Dim _NombrePrioridadSurtidoEmbarque As String
    ''' <summary>
    ''' Nothing when the shipment picking priority is NULL or has no matching PrioridadSurtido row,
    ''' because the select uses a LEFT OUTER JOIN for it.
    ''' </summary>
    Public ReadOnly Property NombrePrioridadSurtidoEmbarque() As String
        Get
            Return _NombrePrioridadSurtidoEmbarque
        End Get
    End Property

    ''' <summary>
    ''' Despliega el IDPrioridadSurtidoConsolidado
    ''' </summary>
    ''' <value>String</value>
    ''' <remarks>No son necesarios parametros.  Regresa un String</remarks>
    Dim _NombrePrioridadSurtidoConsolidado As String
    Public ReadOnly Property NombrePrioridadSurtidoConsolidado() As String
        Get
            Return _NombrePrioridadSurtidoConsolidado
        End Get
    End Property

    '****************************************
    '* Implementación de Reglas de Negocio
    '****************************************

    ''' <summary>
    ''' Agrega la información
    ''' </summary>
    ''' <remarks>No son necesarios parámetros.</remarks>
    Private Sub _Agrega()

        Dim strConSQL As Object
        Dim strSQL As String

        'Inicializa las variables
        strConSQL = TipoDB("strConnSQL")

        'Agrega a la entidad
        strSQL = "INSERT INTO ConfiguracionBodega (IDBodega,IDEtiquetaCargaCamion,"
        ' The column list and the VALUES list below must stay in the same order: fifteen columns,
        ' the first five numeric and unquoted, the last ten quoted text.
        strSQL += " IDPrioridadReabasto,IDPrioridadSurtidoEmbarque,IDPrioridadSurtidoConsolidado,"
        strSQL += " SurtirPorEstacion,ProcesadorEnArrastre,ProcesadorAsignaUbicacion,"
        strSQL += " ReabastecerPorEstacion,UtilizarContenedorReabasto,ModoUbicarReabasto,SurtidoConsConEtiqMtra,"
        strSQL += " ValidaVolumenEnEtiqMtra,ValidaPesoEnEtiqMtra,ConfirmaEnAndenConUbicacion)"
        strSQL += " VALUES ("
        ' No key is generated here, so IDBodega must be set by the caller before Agrega.
        strSQL += IDBodega.ToString & ","
        strSQL += IDEtiquetaCargaCamion.ToString & ","
        strSQL += IDPrioridadReabasto.ToString & ","
        ' With IDPrioridadSurtidoEmbarque = 4 this appends "4,", and with 0 (the Int32 value of
        ' Nothing) it appends "NULL,".
        strSQL += IIf(IDPrioridadSurtidoEmbarque <> Nothing, IDPrioridadSurtidoEmbarque.ToString, "NULL") + ","
        ' Ends with ",'" to open the quote of the first text value; each text line after it closes
        ' its own value and opens the next with "','".
        strSQL += IIf(IDPrioridadSurtidoConsolidado <> Nothing, IDPrioridadSurtidoConsolidado.ToString, "NULL") + ",'"
        ' Single quotes are doubled so the value stays inside its SQL literal; for example S'N is
        ' written as 'S''N'.
        strSQL += Replace(SurtirPorEstacion, "'", "''") & "','"
        strSQL += Replace(ProcesadorEnArrastre, "'", "''") & "','"
        strSQL += Replace(ProcesadorAsignaUbicacion, "'", "''") & "','"
        strSQL += Replace(ReabastecerPorEstacion, "'", "''") & "','"
        strSQL += Replace(UtilizarContenedorReabasto, "'", "''") & "','"
        strSQL += Replace(ModoUbicarReabasto, "'", "''") & "','"
        strSQL += Replace(SurtidoConsConEtiqMtra, "'", "''") & "','"
        strSQL += Replace(ValidaVolumenEnEtiqMtra, "'", "''") & "','"
        strSQL += Replace(ValidaPesoEnEtiqMtra, "'", "''") & "','"
        ' The last value closes both its own quote and the VALUES list.
        strSQL += Replace(ConfirmaEnAndenConUbicacion, "'", "''") + "')"

        ' The transaction overload is used only after Comando has been assigned.
        If _EsTransaccion Then
            strConSQL.EjecutaDB(strSQL, Comando)
        Else
            strConSQL.EjecutaDB(strSQL)
        End If

        ' The outcome is reported only through these inherited fields; nothing is thrown or
        ' returned here, so callers must read them after the call.
        _Err = strConSQL.Err
        _ErrorStr = strConSQL.ErrorStr

    End Sub

    ''' <summary>
    ''' Elimina la información
    ''' </summary>
    ''' <remarks>No son necesarios parámetros.</remarks>
    Private Sub _Elimina()

        Dim strConSQL As Object
        Dim strSQL As String

        strConSQL = TipoDB("strConnSQL")

        strSQL = "DELETE FROM ConfiguracionBodega"
        ' Removes the rows with this IDBodega; because the value is a Long, ToString yields only
        ' digits and possibly a minus sign.
        strSQL += " WHERE IDBodega = " & IDBodega.ToString

        If _EsTransaccion Then
            strConSQL.EjecutaDB(strSQL, Comando)
        Else
            strConSQL.EjecutaDB(strSQL)
        End If

        _Err = strConSQL.Err
        _ErrorStr = strConSQL.ErrorStr

    End Sub

    ''' <summary>
    ''' Modifica la información
    ''' </summary>
    ''' <remarks>No son necesarios parámetros.</remarks>
    Private Sub _Modifica()

        Dim strConSQL As Object
        Dim strSQL As String

        strConSQL = TipoDB("strConnSQL")

        ' IDBodega is not in the SET list; it only picks the row in the WHERE clause, so Modifica
        ' cannot change a configuration's key.
        strSQL = "UPDATE ConfiguracionBodega SET "
        strSQL += " IDEtiquetaCargaCamion = " & IDEtiquetaCargaCamion.ToString & ","
        strSQL += " IDPrioridadReabasto = " & IDPrioridadReabasto.ToString & ","
        ' Same 0-to-NULL mapping as in _Agrega, so saving a loaded record that has no shipment
        ' priority keeps the column NULL.
        strSQL += " IDPrioridadSurtidoEmbarque = " + IIf(IDPrioridadSurtidoEmbarque <> Nothing, IDPrioridadSurtidoEmbarque.ToString, "NULL") + ","
        strSQL += " IDPrioridadSurtidoConsolidado = " + IIf(IDPrioridadSurtidoConsolidado <> Nothing, IDPrioridadSurtidoConsolidado.ToString, "NULL") + ","
        strSQL += " SurtirPorEstacion = '" & Replace(SurtirPorEstacion, "'", "''") & "',"
        strSQL += " ProcesadorEnArrastre = '" & Replace(ProcesadorEnArrastre, "'", "''") & "',"
        strSQL += " ProcesadorAsignaUbicacion = '" & Replace(ProcesadorAsignaUbicacion, "'", "''") & "',"
        strSQL += " ReabastecerPorEstacion = '" & Replace(ReabastecerPorEstacion, "'", "''") & "',"
        strSQL += " UtilizarContenedorReabasto = '" & Replace(UtilizarContenedorReabasto, "'", "''") & "',"
        strSQL += " ModoUbicarReabasto = '" & Replace(ModoUbicarReabasto, "'", "''") & "',"
        strSQL += " SurtidoConsConEtiqMtra = '" & Replace(SurtidoConsConEtiqMtra, "'", "''") & "',"
        strSQL += " ValidaVolumenEnEtiqMtra = '" & Replace(ValidaVolumenEnEtiqMtra, "'", "''") & "',"
        strSQL += " ValidaPesoEnEtiqMtra = '" & Replace(ValidaPesoEnEtiqMtra, "'", "''") & "',"
        ' The last assignment has no trailing comma, so a new column needs one added to the line
        ' above it.
        strSQL += " ConfirmaEnAndenConUbicacion = '" + Replace(ConfirmaEnAndenConUbicacion, "'", "''") + "'"

        ' If no row has this IDBodega, the UPDATE changes nothing, and this method does not check
        ' the number of affected rows.
        strSQL += " WHERE IDBodega = " & IDBodega.ToString

        If _EsTransaccion Then
            strConSQL.EjecutaDB(strSQL, Comando)
        Else
            strConSQL.EjecutaDB(strSQL)
        End If

        _Err = strConSQL.Err
        _ErrorStr = strConSQL.ErrorStr

    End Sub

    ''' <summary>
    ''' Selecciona la información
    ''' </summary>
    ''' <remarks>No son necesarios parámetros.  Regresa un DataSet.</remarks>
    Private Function _Selecciona() As DataSet

        Dim strConSQL As Object
        Dim strSQL As String
        Dim dtsRes As DataSet

        Call CadenaOuter()

        strConSQL = TipoDB("strConnSQL")

        ' All selects in this class share this column list and these joins, and _SeleccionaProceso
        ' reads columns by these alias names, so renaming an alias affects loading.
        strSQL = "SELECT  CB.IDBodega, B.Nombre AS NombreBodega, CB.IDEtiquetaCargaCamion, E.Nombre AS NombreEtiqueta, CB.IDPrioridadReabasto, "
        strSQL += " PR.Nombre AS NombrePrioridadReabasto, CB.IDPrioridadSurtidoEmbarque, PSE.Nombre AS NombrePrioridadSurtidoEmbarque, CB.IDPrioridadSurtidoConsolidado, "
        strSQL += " PSC.Nombre AS NombrePrioridadSurtidoConsolidado, CB.SurtirPorEstacion, CB.ProcesadorEnArrastre, CB.ProcesadorAsignaUbicacion, CB.ReabastecerPorEstacion, "
        strSQL += " CB.UtilizarContenedorReabasto, CB.ModoUbicarReabasto, CB.SurtidoConsConEtiqMtra, CB.ValidaVolumenEnEtiqMtra, CB.ValidaPesoEnEtiqMtra, "
        strSQL += " CB.ConfirmaEnAndenConUbicacion"
        ' The three INNER JOINs drop any configuration whose bodega, label or restock priority has
        ' no matching row. The two LEFT OUTER JOINs keep rows whose surtido priorities are NULL
        ' and return NULL names for them.
        strSQL += " FROM ConfiguracionBodega AS CB INNER JOIN"
        strSQL += " Bodega AS B ON CB.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Etiqueta AS E ON CB.IDEtiquetaCargaCamion = E.IDEtiqueta INNER JOIN"
        strSQL += " PrioridadReabasto AS PR ON CB.IDPrioridadReabasto = PR.IDPrioridadReabasto LEFT OUTER JOIN"
        strSQL += " PrioridadSurtido AS PSE ON CB.IDPrioridadSurtidoEmbarque = PSE.IDPrioridadSurtido LEFT OUTER JOIN"
        strSQL += " PrioridadSurtido AS PSC ON CB.IDPrioridadSurtidoConsolidado = PSC.IDPrioridadSurtido"
        ' There is no WHERE clause, so every configuration that passes the joins is returned,
        ' sorted by _OrdenSQL.
        strSQL += _OrdenSQL()

        If _EsTransaccion Then
            dtsRes = strConSQL.SeleccionaDB(strSQL, "ConfiguracionBodega", Comando)
        Else
            dtsRes = strConSQL.SeleccionaDB(strSQL, "ConfiguracionBodega")
        End If

        _Err = strConSQL.Err
        _ErrorStr = strConSQL.ErrorStr

        Return dtsRes

    End Function

    ''' <summary>
    ''' Selecciona la información de acuerdo con la llave primaria
    ''' </summary>
    ''' <remarks>No son necesarios parámetros.  Regresa un DataSet.</remarks>
    Private Function _SeleccionaLlave() As DataSet

        Dim strConSQL As Object
        Dim strSQL As String
        Dim dtsRes As DataSet

        Call CadenaOuter()

        strConSQL = TipoDB("strConnSQL")

        strSQL = "SELECT CB.IDBodega, B.Nombre AS NombreBodega, CB.IDEtiquetaCargaCamion, E.Nombre AS NombreEtiqueta, CB.IDPrioridadReabasto, "
        strSQL += " PR.Nombre AS NombrePrioridadReabasto, CB.IDPrioridadSurtidoEmbarque, PSE.Nombre AS NombrePrioridadSurtidoEmbarque, CB.IDPrioridadSurtidoConsolidado, "
        strSQL += " PSC.Nombre AS NombrePrioridadSurtidoConsolidado, CB.SurtirPorEstacion, CB.ProcesadorEnArrastre, CB.ProcesadorAsignaUbicacion, CB.ReabastecerPorEstacion, "
        strSQL += " CB.UtilizarContenedorReabasto, CB.ModoUbicarReabasto, CB.SurtidoConsConEtiqMtra, CB.ValidaVolumenEnEtiqMtra, CB.ValidaPesoEnEtiqMtra, "
        strSQL += " CB.ConfirmaEnAndenConUbicacion"
        strSQL += " FROM ConfiguracionBodega AS CB INNER JOIN"
        strSQL += " Bodega AS B ON CB.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Etiqueta AS E ON CB.IDEtiquetaCargaCamion = E.IDEtiqueta INNER JOIN"
        strSQL += " PrioridadReabasto AS PR ON CB.IDPrioridadReabasto = PR.IDPrioridadReabasto LEFT OUTER JOIN"
        strSQL += " PrioridadSurtido AS PSE ON CB.IDPrioridadSurtidoEmbarque = PSE.IDPrioridadSurtido LEFT OUTER JOIN"
        strSQL += " PrioridadSurtido AS PSC ON CB.IDPrioridadSurtidoConsolidado = PSC.IDPrioridadSurtido"
        ' Filters on IDBodega only and adds no ORDER BY; _SeleccionaProceso reads just the first
        ' row of this result.
        strSQL += " WHERE CB.IDBodega = " & IDBodega.ToString

        If _EsTransaccion Then
            dtsRes = strConSQL.SeleccionaDB(strSQL, "ConfiguracionBodega", Comando)
        Else
            dtsRes = strConSQL.SeleccionaDB(strSQL, "ConfiguracionBodega")
        End If

        _Err = strConSQL.Err
        _ErrorStr = strConSQL.ErrorStr

        Return dtsRes

    End Function

    ''' <summary>
    ''' Selecciona la información de acuerdo con el tipo de búsqueda
    ''' </summary>
    ''' <remarks>No son necesarios parámetros.  Regresa un DataSet.</remarks>
    Private Function _SeleccionaBusca() As DataSet

        Dim strConSQL As Object
        Dim strSQL As String
        Dim dtsRes As DataSet

        Call CadenaOuter()

        strConSQL = TipoDB("strConnSQL")

        strSQL = "SELECT CB.IDBodega, B.Nombre AS NombreBodega, CB.IDEtiquetaCargaCamion, E.Nombre AS NombreEtiqueta, CB.IDPrioridadReabasto, "
        strSQL += " PR.Nombre AS NombrePrioridadReabasto, CB.IDPrioridadSurtidoEmbarque, PSE.Nombre AS NombrePrioridadSurtidoEmbarque, CB.IDPrioridadSurtidoConsolidado, "
        strSQL += " PSC.Nombre AS NombrePrioridadSurtidoConsolidado, CB.SurtirPorEstacion, CB.ProcesadorEnArrastre, CB.ProcesadorAsignaUbicacion, CB.ReabastecerPorEstacion, "
        strSQL += " CB.UtilizarContenedorReabasto, CB.ModoUbicarReabasto, CB.SurtidoConsConEtiqMtra, CB.ValidaVolumenEnEtiqMtra, CB.ValidaPesoEnEtiqMtra, "
        strSQL += " CB.ConfirmaEnAndenConUbicacion"
        strSQL += " FROM ConfiguracionBodega AS CB INNER JOIN"
        strSQL += " Bodega AS B ON CB.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Etiqueta AS E ON CB.IDEtiquetaCargaCamion = E.IDEtiqueta INNER JOIN"
        strSQL += " PrioridadReabasto AS PR ON CB.IDPrioridadReabasto = PR.IDPrioridadReabasto LEFT OUTER JOIN"
        strSQL += " PrioridadSurtido AS PSE ON CB.IDPrioridadSurtidoEmbarque = PSE.IDPrioridadSurtido LEFT OUTER JOIN"
        strSQL += " PrioridadSurtido AS PSC ON CB.IDPrioridadSurtidoConsolidado = PSC.IDPrioridadSurtido"
        ' WHERE 1 = 1 lets each search case below append its condition with a leading AND, and
        ' still leaves a valid query when CampoBusca matches no case.
        strSQL += " WHERE 1 = 1"

        ' CampoBusca picks the column and ValorBusca the value; an unrecognised CampoBusca adds no
        ' filter, so every row is returned.
        Select Case CampoBusca
            Case "IDBodega"
                ' Val keeps the leading number of ValorBusca, so "12abc" filters on 12 and text
                ' with no leading digits filters on 0, which keeps the SQL numeric.
                strSQL += " AND CB.IDBodega = " & Val(ValorBusca)
            Case "Bodega"
                ' Name searches are prefix matches: ValorBusca "Cen" becomes LIKE 'Cen%', with
                ' single quotes doubled first.
                strSQL += " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEtiquetaCargaCamion"
                strSQL += " AND CB.IDEtiquetaCargaCamion = " & Val(ValorBusca)
            Case "Etiqueta"
                strSQL += " AND E.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDPrioridadReabasto"
                strSQL += " AND CB.IDPrioridadReabasto = " & Val(ValorBusca)
            Case "PrioridadReabasto"
                strSQL += " AND PR.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDPrioridadSurtidoEmbarque"
                strSQL += " AND CB.IDPrioridadSurtidoEmbarque = " & Val(ValorBusca)
            Case "PrioridadSurtidoEmbarque"
                ' Rows whose shipment priority is NULL have a NULL PSE.Nombre, so this LIKE never
                ' matches them.
                strSQL += " AND PSE.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDPrioridadSurtidoConsolidado"
                strSQL += " AND CB.IDPrioridadSurtidoConsolidado = " & Val(ValorBusca)
            Case "PrioridadSurtidoConsolidado"
                strSQL += " AND PSC.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "SurtirPorEstacion"
                ' The text settings are compared by bare column name. ValidaVolumenEnEtiqMtra,
                ' ValidaPesoEnEtiqMtra and ConfirmaEnAndenConUbicacion have no case here and
                ' cannot be searched.
                strSQL += " AND SurtirPorEstacion LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "ProcesadorEnArrastre"
                strSQL += " AND ProcesadorEnArrastre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "ProcesadorAsignaUbicacion"
                strSQL += " AND ProcesadorAsignaUbicacion LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "ReabastecerPorEstacion"
                strSQL += " AND ReabastecerPorEstacion LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "UtilizarContenedorReabasto"
                strSQL += " AND UtilizarContenedorReabasto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "ModoUbicarReabasto"
                strSQL += " AND ModoUbicarReabasto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "SurtidoConsConEtiqMtra"
                strSQL += " AND SurtidoConsConEtiqMtra LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        ' Sorting is appended after the filter, the same as in _Selecciona.
        strSQL += _OrdenSQL()

        If _EsTransaccion Then
            dtsRes = strConSQL.SeleccionaDB(strSQL, "ConfiguracionBodega", Comando)
        Else
            dtsRes = strConSQL.SeleccionaDB(strSQL, "ConfiguracionBodega")
        End If

        _Err = strConSQL.Err
        _ErrorStr = strConSQL.ErrorStr

        Return dtsRes

    End Function

    ''' <summary>
    ''' Selecciona la información de acuerdo con la llave primaria y la despliega en propiedades
    ''' </summary>
    ''' <remarks>No son necesarios parámetros.</remarks>
    Private Sub _SeleccionaProceso()

        Dim dtsRes As DataSet
        Dim dtbRes As DataTable

        ' Loads by the current IDBodega, so that must be set first; on success every property,
        ' including the read-only names, is overwritten from the first row.
        dtsRes = _SeleccionaLlave()

        'Si no hay error en la obtención de la información
        If _Err = False Then
            ' Only the first table of the DataSet is read.
            dtbRes = dtsRes.Tables(0)

            'Si encuentra el registro
            If dtbRes.Rows.Count > 0 Then
                ' Columns without a NULL check are assigned directly, and assigning DBNull to
                ' these typed properties raises a cast exception, so they rely on the INNER JOINs
                ' and on the table holding values.
                IDBodega = dtbRes.Rows(0).Item("IDBodega")
                _NombreBodega = dtbRes.Rows(0).Item("NombreBodega")
                IDEtiquetaCargaCamion = dtbRes.Rows(0).Item("IDEtiquetaCargaCamion")
                _NombreEtiqueta = dtbRes.Rows(0).Item("NombreEtiqueta")
                IDPrioridadReabasto = dtbRes.Rows(0).Item("IDPrioridadReabasto")
                _NombrePrioridadReabasto = dtbRes.Rows(0).Item("NombrePrioridadReabasto")
                ' IIf turns a NULL into Nothing, which becomes 0 in the Int32 property; _Agrega
                ' and _Modifica later write that 0 back as NULL, so a load-then-save keeps the
                ' column NULL.
                IDPrioridadSurtidoEmbarque = IIf(dtbRes.Rows(0).IsNull("IDPrioridadSurtidoEmbarque"), Nothing, dtbRes.Rows(0).Item("IDPrioridadSurtidoEmbarque"))
                ' The name is Nothing whenever the ID is NULL or unmatched, because of the LEFT
                ' OUTER JOIN.
                _NombrePrioridadSurtidoEmbarque = IIf(dtbRes.Rows(0).IsNull("NombrePrioridadSurtidoEmbarque"), Nothing, dtbRes.Rows(0).Item("NombrePrioridadSurtidoEmbarque"))
                IDPrioridadSurtidoConsolidado = IIf(dtbRes.Rows(0).IsNull("IDPrioridadSurtidoConsolidado"), Nothing, dtbRes.Rows(0).Item("IDPrioridadSurtidoConsolidado"))
                _NombrePrioridadSurtidoConsolidado = IIf(dtbRes.Rows(0).IsNull("NombrePrioridadSurtidoConsolidado"), Nothing, dtbRes.Rows(0).Item("NombrePrioridadSurtidoConsolidado"))
                SurtirPorEstacion = dtbRes.Rows(0).Item("SurtirPorEstacion")
                ProcesadorEnArrastre = dtbRes.Rows(0).Item("ProcesadorEnArrastre")
                ProcesadorAsignaUbicacion = dtbRes.Rows(0).Item("ProcesadorAsignaUbicacion")
                ReabastecerPorEstacion = dtbRes.Rows(0).Item("ReabastecerPorEstacion")
                UtilizarContenedorReabasto = dtbRes.Rows(0).Item("UtilizarContenedorReabasto")
                ModoUbicarReabasto = dtbRes.Rows(0).Item("ModoUbicarReabasto")
                SurtidoConsConEtiqMtra = dtbRes.Rows(0).Item("SurtidoConsConEtiqMtra")
                ValidaVolumenEnEtiqMtra = dtbRes.Rows(0).Item("ValidaVolumenEnEtiqMtra")
                ValidaPesoEnEtiqMtra = dtbRes.Rows(0).Item("ValidaPesoEnEtiqMtra")
                ConfirmaEnAndenConUbicacion = IIf(dtbRes.Rows(0).IsNull("ConfirmaEnAndenConUbicacion"), Nothing, dtbRes.Rows(0).Item("ConfirmaEnAndenConUbicacion"))

            Else
                ' A missing row is reported the same way as a database error: _Err is set, and the
                ' properties keep their previous values.
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionBodega para el IDBodega " & IDBodega.ToString
            End If

        End If

        ' Both objects are released on every path; when _Err was already true after the select,
        ' dtbRes was never assigned and is skipped.
        If dtsRes Is Nothing = False Then
            dtsRes.Dispose()
            dtsRes = Nothing
        End If

        If dtbRes Is Nothing = False Then
            dtbRes.Dispose()
            dtbRes = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Selecciona la informaciòn de acuerdo con la llave primaria de la entidad CONFIGURACIÓN BODEGA
    ''' </summary>
    ''' <remarks>Sin son necesarios parámetros</remarks>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim strConSQL As Object
        Dim strSQL As String
        Dim dtsRes As DataSet

        Call CadenaOuter()

        strConSQL = TipoDB("strConnSQL")

        strSQL = "SELECT CB.IDBodega, B.Nombre AS NombreBodega, CB.IDEtiquetaCargaCamion, E.Nombre AS NombreEtiqueta, CB.IDPrioridadReabasto, "
        strSQL += " PR.Nombre AS NombrePrioridadReabasto, CB.IDPrioridadSurtidoEmbarque, PSE.Nombre AS NombrePrioridadSurtidoEmbarque, CB.IDPrioridadSurtidoConsolidado, "
        strSQL += " PSC.Nombre AS NombrePrioridadSurtidoConsolidado, CB.SurtirPorEstacion, CB.ProcesadorEnArrastre, CB.ProcesadorAsignaUbicacion, CB.ReabastecerPorEstacion, "
        strSQL += " CB.UtilizarContenedorReabasto, CB.ModoUbicarReabasto, CB.SurtidoConsConEtiqMtra, CB.ValidaVolumenEnEtiqMtra, CB.ValidaPesoEnEtiqMtra, "
        strSQL += " CB.ConfirmaEnAndenConUbicacion"
        strSQL += " FROM ConfiguracionBodega AS CB INNER JOIN"
        strSQL += " Bodega AS B ON CB.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Etiqueta AS E ON CB.IDEtiquetaCargaCamion = E.IDEtiqueta INNER JOIN"
        strSQL += " PrioridadReabasto AS PR ON CB.IDPrioridadReabasto = PR.IDPrioridadReabasto LEFT OUTER JOIN"
        strSQL += " PrioridadSurtido AS PSE ON CB.IDPrioridadSurtidoEmbarque = PSE.IDPrioridadSurtido LEFT OUTER JOIN"
        strSQL += " PrioridadSurtido AS PSC ON CB.IDPrioridadSurtidoConsolidado = PSC.IDPrioridadSurtido"
        strSQL += " WHERE 1 = 1"

        ' IDBodega 0, the Long value of Nothing, means no filter: with IDBodega = 3 only that
        ' bodega's configuration is returned, and with 0 every configuration is returned, sorted
        ' by _OrdenSQL.
        If IDBodega <> Nothing Then
            strSQL += " AND CB.IDBodega = " & IDBodega.ToString
        End If
        strSQL += _OrdenSQL()

        If _EsTransaccion Then
            dtsRes = strConSQL.SeleccionaDB(strSQL, "ConfiguracionBodega", Comando)
        Else
            dtsRes = strConSQL.SeleccionaDB(strSQL, "ConfiguracionBodega")
        End If

        _Err = strConSQL.Err
        _ErrorStr = strConSQL.ErrorStr

        Return dtsRes

    End Function

    ''' <summary>
    ''' Arma la cláusula de ordenamiento con columnas de la consulta y dirección ASC o DESC
    ''' </summary>
    ''' <remarks>No son necesarios parámetros.  Regresa un String.</remarks>
    Private Function _OrdenSQL() As String

        Dim strCampo As String
        Dim strTipo As String
        ' These are the sortable names: the select aliases, the CB-qualified columns and the
        ' joined name columns. Only text equal to one of them, ignoring case, reaches the SQL, and
        ' the entry from this list is used rather than the caller's text.
        Dim arrCampos() As String = {"IDBodega", "NombreBodega", "IDEtiquetaCargaCamion", "NombreEtiqueta", _
            "IDPrioridadReabasto", "NombrePrioridadReabasto", "IDPrioridadSurtidoEmbarque", "NombrePrioridadSurtidoEmbarque", _
            "IDPrioridadSurtidoConsolidado", "NombrePrioridadSurtidoConsolidado", "SurtirPorEstacion", "ProcesadorEnArrastre", _
            "ProcesadorAsignaUbicacion", "ReabastecerPorEstacion", "UtilizarContenedorReabasto", "ModoUbicarReabasto", _
            "SurtidoConsConEtiqMtra", "ValidaVolumenEnEtiqMtra", "ValidaPesoEnEtiqMtra", "ConfirmaEnAndenConUbicacion", _
            "CB.IDBodega", "CB.IDEtiquetaCargaCamion", "CB.IDPrioridadReabasto", "CB.IDPrioridadSurtidoEmbarque", _
            "CB.IDPrioridadSurtidoConsolidado", "CB.SurtirPorEstacion", "CB.ProcesadorEnArrastre", "CB.ProcesadorAsignaUbicacion", _
            "CB.ReabastecerPorEstacion", "CB.UtilizarContenedorReabasto", "CB.ModoUbicarReabasto", "CB.SurtidoConsConEtiqMtra", _
            "CB.ValidaVolumenEnEtiqMtra", "CB.ValidaPesoEnEtiqMtra", "CB.ConfirmaEnAndenConUbicacion", _
            "B.Nombre", "E.Nombre", "PR.Nombre", "PSE.Nombre", "PSC.Nombre"}

        ' An unset sort field or direction falls back to sorting by CB.IDBodega, and so do the two
        ' checks below.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return " ORDER BY CB.IDBodega"
        End If

        strCampo = Convert.ToString(CampoOrdena).Trim()
        ' The direction is trimmed and upper-cased, so " desc " is accepted as DESC; anything
        ' other than ASC or DESC falls back to the default.
        strTipo = Convert.ToString(TipoOrdena).Trim().ToUpperInvariant()

        If strTipo <> "ASC" And strTipo <> "DESC" Then
            Return " ORDER BY CB.IDBodega"
        End If

        ' Example: CampoOrdena "b.nombre" with TipoOrdena "asc" gives " ORDER BY B.Nombre ASC",
        ' while an unlisted name such as "Fecha" gives " ORDER BY CB.IDBodega".
        For Each strPermitido As String In arrCampos
            If String.Equals(strPermitido, strCampo, StringComparison.OrdinalIgnoreCase) Then
                Return " ORDER BY " & strPermitido & " " & strTipo
            End If
        Next

        Return " ORDER BY CB.IDBodega"

    End Function

    ''' <summary>
    ''' Lists the same nine search names, in the same order, as the list ComboBusqueda builds.
    ''' </summary>
    Private Enum TipoBusqueda

        IDBodega
        Bodega
        SurtirPorEstacion
        ProcesadorEnArrastre
        ProcesadorAsignaUbicacion
        ReabastecerPorEstacion
        UtilizarContenedorReabasto
        ModoUbicarReabasto
        SurtidoConsConEtiqMtra

    End Enum
    '******FUNCIONES PÚBLICAS****************************************

    Public Sub Agrega()
        ' This and the public members below only delegate to the private members of the same name,
        ' without adding checks or changing the error fields.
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
    ''' Builds a comma-separated list of nine search names and hands it, with the control, to the
    ''' inherited _ComboBusqueda. Each name equals a Case label in _SeleccionaBusca, so a name added
    ''' here needs a matching case there to filter anything.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)

        Dim strLista As String

        strLista = "IDBodega,Bodega,"
        strLista += "SurtirPorEstacion,ProcesadorEnArrastre,"
        strLista += "ProcesadorAsignaUbicacion,ReabastecerPorEstacion,"
        strLista += "UtilizarContenedorReabasto,ModoUbicarReabasto,SurtidoConsConEtiqMtra"

        Call _ComboBusqueda(strLista, ddlBusqueda)
    End Sub

End Class
