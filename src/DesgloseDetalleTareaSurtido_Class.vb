' Maps rows of the DesgloseDetalleTareaSurtido table to properties and builds SQL text from those
' properties to insert, update, delete and read them. Each row is keyed by IDTarea,
' IDDocumentoSalida, IDDetalleSalida and IDSubDetalleSalida and carries a required and a supplied
' quantity. A caller sets the key, quantity or embarque properties and then calls a public method,
' which forwards to a private twin. That twin concatenates the statement and passes it to the
' object returned by TipoDB("strConnSQL"). It then copies that object's Err and ErrorStr into _Err
' and _ErrorStr, so callers check those after each call. A second family of queries joins through
' DetalleSalida, DocumentoSalida and ConfiguracionSurtido to read per-task settings, and Boolean
' methods turn their row counts into yes/no answers.
Imports System.Configuration

Public Class DesgloseDetalleTareaSurtido_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Extra argument passed to EjecutaDB and SeleccionaDB once a transaction is in use. It is
    ''' typed as Object, so nothing here checks what is assigned.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True on the first assignment to Comando and is never reset within the instance, even
    ''' if Nothing is assigned later. Every write and every select tests it before anything else.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _Conexion As Object
    ''' <summary>
    ''' Set by the Conexion setter and read only by the select methods, and only when _EsTransaccion
    ''' is False. A Comando therefore always wins over a Conexion.
    ''' </summary>
    Private _ConConexion As Boolean = False

    ''' <summary>
    ''' Assigning this also switches the instance into transaction mode for all later statements
    ''' (see _EsTransaccion).
    ''' </summary>
    Public Property Comando() As Object
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
        Get
            Return _Comando
        End Get
    End Property

    ''' <summary>
    ''' Assigning this marks the instance as holding a connection. Agrega, Elimina and Modifica
    ''' never consult it; they use either Comando or the single-argument call.
    ''' </summary>
    Public Property Conexion() As Object
        Set(ByVal value As Object)
            _Conexion = value
            _ConConexion = True
        End Set
        Get
            Return _Conexion
        End Get
    End Property

    Private Enum TipoBusqueda
        IDTarea
        IDDocumentoSalida
        IDDetalleSalida
        IDSubDetalleSalida
        CantidadRequerida
        CantidadSurtida
    End Enum

    Public Enum TipoElimina
        TodoEmbarque
        CamionRemision
    End Enum

    ''' <summary>
    ''' Both values add the property amount to the stored column instead of replacing it, unlike the
    ''' parameterless Modifica, which overwrites both quantities.
    ''' </summary>
    Public Enum TipoModificacion
        AgregaSurtida
        AgregaRequerida
    End Enum

    ''' <summary>
    ''' Each value maps in _CreaCondicion to one statement builder. CantidadTotalEnMovtos yields a
    ''' single SUM, and the next four return breakdown rows. The remaining seven read one
    ''' ConfiguracionSurtido column for the task in IDTarea and back the Boolean methods of the
    ''' Procesos region.
    ''' </summary>
    Public Enum TipoConsulta
        CantidadTotalEnMovtos
        DeTareaNoSurtidos
        DeUnaTarea
        DeUnDetalleSalida
        DeUnDetalleEmbarque
        SeVerificaUbicacion
        SeConfirmaUbicacion
        SeVerificaSurtido
        PermiteCancelaSurtidor
        TieneDistribucionSalida
        ForzarReabastoEnSurtido
        VerificacionSurtido
    End Enum

    ''' <summary>
    ''' These four fields together identify one row. The key-based update, delete and
    ''' SeleccionaLlave statements filter on all four of them.
    ''' </summary>
    Private _IDTarea As String
    Private _IDDocumentoSalida As String
    Private _IDDetalleSalida As Long
    Private _IDSubDetalleSalida As Long
    Private _CantidadRequerida As Double
    Private _CantidadSurtida As Double
    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Long

    Public Property IDTarea() As String
        Set(ByVal value As String)
            _IDTarea = value
        End Set
        Get
            Return _IDTarea
        End Get
    End Property

    Public Property IDDocumentoSalida() As String
        Set(ByVal value As String)
            _IDDocumentoSalida = value
        End Set
        Get
            Return _IDDocumentoSalida
        End Get
    End Property

    Public Property IDDetalleSalida() As Long
        Set(ByVal value As Long)
            _IDDetalleSalida = value
        End Set
        Get
            Return _IDDetalleSalida
        End Get
    End Property

    Public Property IDSubDetalleSalida() As Long
        Set(ByVal value As Long)
            _IDSubDetalleSalida = value
        End Set
        Get
            Return _IDSubDetalleSalida
        End Get
    End Property

    ''' <summary>
    ''' The setter and the getter both round to nDECIMALES places, so the text concatenated into SQL
    ''' carries at most that many decimals. Math.Round sends midpoints to the even digit: with 2
    ''' places, 3.14159 becomes 3.14 and 2.125 becomes 2.12.
    ''' </summary>
    Public Property CantidadRequerida() As Double
        Set(ByVal value As Double)
            _CantidadRequerida = System.Math.Round(value, nDECIMALES)
        End Set
        Get
            Return System.Math.Round(_CantidadRequerida, nDECIMALES)
        End Get
    End Property

    ''' <summary>
    ''' Rounded the same way as CantidadRequerida, on both write and read.
    ''' </summary>
    Public Property CantidadSurtida() As Double
        Set(ByVal value As Double)
            _CantidadSurtida = System.Math.Round(value, nDECIMALES)
        End Set
        Get
            Return System.Math.Round(_CantidadSurtida, nDECIMALES)
        End Get
    End Property

    ''' <summary>
    ''' Has no getter; code inside the class reads _IDEmbarque directly.
    ''' </summary>
    Public WriteOnly Property IDEmbarque() As String
        Set(ByVal value As String)
            _IDEmbarque = value
        End Set
    End Property

    Public WriteOnly Property IDDetalleEmbarque() As Long
        Set(ByVal value As Long)
            _IDDetalleEmbarque = value
        End Set
    End Property

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal; for example A'B
    ''' becomes A''B. Nothing is returned unchanged, and concatenating it with &amp; yields an empty
    ''' literal ''.
    ''' </summary>
    Private Function _ComillasSQL(ByVal valor As String) As String
        If valor Is Nothing Then Return valor
        Return valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Inserts one row with all six columns in table order. The two string keys are quoted and
    ''' escaped; the numeric keys and quantities go in as bare numbers.
    ''' </summary>
    Private Sub _Agrega()
        Dim db As Object

        Dim strSQL As String

        db = TipoDB("strConnSQL")

        strSQL = " INSERT INTO DesgloseDetalleTareaSurtido ("
        strSQL &= " IDTarea,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL &= " CantidadRequerida,CantidadSurtida)"
        strSQL &= " VALUES ('"
        strSQL &= _ComillasSQL(IDTarea) & "','"
        strSQL &= _ComillasSQL(IDDocumentoSalida) & "',"
        strSQL &= IDDetalleSalida.ToString & ","
        strSQL &= IDSubDetalleSalida.ToString & ","
        ' A zero quantity is written as NULL, so 0 becomes NULL while 12.5 becomes 12.5. The
        ' reading methods map NULL back to 0, so a zero survives the round trip.
        strSQL &= IIf(CantidadRequerida = 0, "NULL", CantidadRequerida.ToString) + ","
        strSQL &= IIf(CantidadSurtida = 0, "NULL", CantidadSurtida.ToString) + ")"

        ' With a Comando set, the statement runs through it and joins that command's transaction;
        ' otherwise the single-argument call is used. Conexion plays no part here.
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        ' Each call overwrites the previous error state, so _Err must be read right after the call
        ' it belongs to.
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    Private Function _CreaCadenaElimina(ByVal TipoEliminacion As TipoElimina) As String
        Dim strSQL As String
        Dim Tipo As String

        ' Takes the first value of the strDB key in appSettings. If the key is absent, GetValues
        ' returns Nothing and the GetValue call fails.
        Tipo = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        Select Case TipoEliminacion
            Case TipoElimina.TodoEmbarque
                ' For "SQL" the statement uses DELETE ... FROM with an inner join; any other value
                ' uses an IN subquery instead. Both remove the rows whose IDTarea appears in
                ' DetalleTareaSurtido for the given embarque and embarque detail.
                If Tipo = "SQL" Then
                    strSQL = " DELETE desgloseDetalleTareaSurtido "
                    strSQL &= " FROM  DesgloseDetalleTareaSurtido inner Join DetalleTareaSurtido "
                    strSQL &= " ON    DesgloseDetalleTareaSurtido.IDTarea = DetalleTareaSurtido.IDTarea"
                    strSQL &= " WHERE IDEmbarque = '" & _ComillasSQL(_IDEmbarque) & "'"
                    strSQL &= " AND   IDDetalleEmbarque = " & _IDDetalleEmbarque.ToString
                Else
                    strSQL = "DELETE FROM DesgloseDetalleTareaSurtido"
                    strSQL &= " WHERE IDTarea in ( SELECT IDTarea"
                    strSQL &= " FROM DetalleTareaSurtido"
                    strSQL &= " WHERE IDEmbarque = '" & _ComillasSQL(_IDEmbarque) & "'"
                    strSQL &= " AND IDDetalleEmbarque = " & _IDDetalleEmbarque.ToString & ")"
                End If
            ' This case has no dialect branch. It matches on document and task only, so every
            ' detail and subdetail row of that document within the task is removed.
            Case TipoElimina.CamionRemision
                strSQL = " DELETE desgloseDetalleTareaSurtido "
                strSQL &= " WHERE IDDocumentoSalida = '" & _ComillasSQL(IDDocumentoSalida) & "'"
                strSQL &= " AND   IDTarea = '" & _ComillasSQL(IDTarea) & "'"
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Builds the statement with _CreaCadenaElimina, then runs it and copies the error state the
    ''' same way _Agrega does.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoElimina)
        Dim db As Object, strSQL As String

        db = TipoDB("strConnSQL")

        strSQL = _CreaCadenaElimina(TipoEliminacion)

        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes only the row matching all four key properties. When no row matches, the statement
    ''' affects nothing.
    ''' </summary>
    Private Sub _Elimina()
        Dim db As Object, strSQL As String

        db = TipoDB("strConnSQL")

        strSQL = "DELETE FROM DesgloseDetalleTareaSurtido"
        strSQL &= " WHERE IDTarea = '" & _ComillasSQL(IDTarea) & "'"
        strSQL &= "   AND IDDocumentoSalida = '" & _ComillasSQL(IDDocumentoSalida) & "'"
        strSQL &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
        strSQL &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Replaces both quantities at once, writing NULL for zero as the insert does. A quantity that
    ''' should stay unchanged must first be loaded into its property, for instance through
    ''' SeleccionaProceso, or it will be overwritten.
    ''' </summary>
    Private Sub _Modifica()
        Dim db As Object, strSQL As String

        db = TipoDB("strConnSQL")

        strSQL = "UPDATE DesgloseDetalleTareaSurtido SET "
        strSQL &= " CantidadRequerida = " & IIf(CantidadRequerida = 0, "NULL", CantidadRequerida.ToString) + ","
        strSQL &= " CantidadSurtida = " & IIf(CantidadSurtida = 0, "NULL", CantidadSurtida.ToString)
        strSQL &= " WHERE IDTarea = '" & _ComillasSQL(IDTarea) & "'"
        strSQL &= "   AND IDDocumentoSalida = '" & _ComillasSQL(IDDocumentoSalida) & "'"
        strSQL &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
        strSQL &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Builds an increment update on the four-key row: the stored column, as rendered by
    ''' FtoCampoCantidad, plus the current property value.
    ''' </summary>
    Private Function GeneraCadenaModificacion(ByVal TipoMod As TipoModificacion)
        Dim strSQL As String

        strSQL = "UPDATE DesgloseDetalleTareaSurtido SET "

        Select Case TipoMod
            Case TipoModificacion.AgregaSurtida
                ' For example, a stored CantidadSurtida of 3 with the property set to 2 yields "
                ' CantidadSurtida = <FtoCampoCantidad expression> + 2", leaving 5 in the row.
                strSQL = strSQL & " CantidadSurtida = " & FtoCampoCantidad("CantidadSurtida") & " + " & CantidadSurtida.ToString
                strSQL = strSQL & " WHERE IDTarea = '" & _ComillasSQL(IDTarea) & "'"
                strSQL = strSQL & "   AND IDDocumentoSalida = '" & _ComillasSQL(IDDocumentoSalida) & "'"
                strSQL = strSQL & "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
                strSQL = strSQL & "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString
            Case TipoModificacion.AgregaRequerida
                ' Same increment pattern, applied to CantidadRequerida and its property.
                strSQL = strSQL & " CantidadRequerida = " & FtoCampoCantidad("CantidadRequerida") & " + " & CantidadRequerida.ToString
                strSQL = strSQL & " WHERE IDTarea = '" & _ComillasSQL(IDTarea) & "'"
                strSQL = strSQL & "   AND IDDocumentoSalida = '" & _ComillasSQL(IDDocumentoSalida) & "'"
                strSQL = strSQL & "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
                strSQL = strSQL & "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Runs the increment built by GeneraCadenaModificacion, with the same transaction choice and
    ''' error copying as the other writes.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoMod As TipoModificacion)
        Dim db As Object, strSQL As String

        db = TipoDB("strConnSQL")

        strSQL = GeneraCadenaModificacion(TipoMod)

        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Reads every row of the table with no WHERE clause and returns the DataSet produced by
    ''' SeleccionaDB.
    ''' </summary>
    Private Function _Selecciona() As Data.DataSet
        Dim db As Object
        Dim strSQL As String

        db = TipoDB("strConnSQL")

        strSQL = " SELECT IDTarea,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL &= " CantidadRequerida,CantidadSurtida"
        strSQL &= " FROM DesgloseDetalleTareaSurtido"
        ' A custom order applies only when both CampoOrdena and TipoOrdena are set; if either is
        ' empty or Nothing, the fixed list is used. For example, "IDTarea" with "DESC" appends "
        ' ORDER BY IDTarea DESC".
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDBodega, IDCompania,IDTarea,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        ' Selects pick their channel in this order: the Comando when a transaction is set, then
        ' the Conexion, and otherwise the single form.
        If _EsTransaccion Then
            _Selecciona = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido", Comando)
        ElseIf _ConConexion Then
            _Selecciona = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido", Conexion)
        Else
            _Selecciona = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function

    ''' <summary>
    ''' Sums CantidadRequerida over all tasks for one detail and subdetail of a salida document.
    ''' Zeros were stored as NULL and SUM skips them. When no row matches, the single result row
    ''' holds NULL, which _TotalDetalleSalida turns into 0.
    ''' </summary>
    Private Function _CreaCadenaConsultaCantidadTotalEnMovtos() As String
        Dim strSQL As String

        strSQL = " SELECT SUM(CantidadRequerida) as TotalDetalleSalida"
        strSQL &= " FROM DesgloseDetalleTareaSurtido"
        strSQL &= " WHERE IDDocumentoSalida = '" & _ComillasSQL(IDDocumentoSalida) & "'"
        strSQL &= " AND IDDetalleSalida = " & IDDetalleSalida.ToString
        strSQL &= " AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

        Return strSQL
    End Function

    ''' <summary>
    ''' Returns the task's rows whose supplied amount is below the requirement. Required 10 with 4
    ''' supplied is included; 10 with 10 is not. A NULL CantidadRequerida makes the comparison
    ''' unknown, so that row is left out.
    ''' </summary>
    Private Function _CreaCadenaConsultaDeTareaNoSurtidos() As String
        Dim strSQL As String

        strSQL = " SELECT IDTarea,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL &= " CantidadRequerida, " & FtoCampoCantidad("CantidadSurtida") & " AS CantidadSurtida "
        strSQL &= " FROM DesgloseDetalleTareaSurtido"
        strSQL &= " WHERE IDTarea = '" & _ComillasSQL(IDTarea) & "'"
        strSQL &= " AND " & FtoCampoCantidad("CantidadSurtida") & " < CantidadRequerida"

        Return strSQL
    End Function

    ''' <summary>
    ''' Returns every row of the task in IDTarea, with CantidadSurtida passed through
    ''' FtoCampoCantidad and no ORDER BY.
    ''' </summary>
    Private Function _CreaCadenaConsultaDeUnaTarea() As String
        Dim strSQL As String

        strSQL = " SELECT IDTarea,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL &= " CantidadRequerida, " & FtoCampoCantidad("CantidadSurtida") & " AS CantidadSurtida "
        strSQL &= " FROM DesgloseDetalleTareaSurtido"
        strSQL &= " WHERE IDTarea = '" & _ComillasSQL(IDTarea) & "'"

        Return strSQL
    End Function

    ''' <summary>
    ''' Returns the rows of one salida detail and subdetail across all tasks, ordered by IDTarea
    ''' unless a custom order is set.
    ''' </summary>
    Private Function _CreaCadenaConsultaDeUnDetalleSalida() As String
        Dim strSQL As String

        strSQL = " SELECT IDTarea,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL &= " CantidadRequerida, " & FtoCampoCantidad("CantidadSurtida") & " AS CantidadSurtida "
        strSQL &= " FROM DesgloseDetalleTareaSurtido"
        strSQL &= " WHERE IDDocumentoSalida = '" & _ComillasSQL(IDDocumentoSalida) & "'"
        strSQL &= " AND IDDetalleSalida = " & IDDetalleSalida.ToString
        strSQL &= " AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDTarea"
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Filters breakdown rows by embarque through the matching DetalleSalida row. It reads
    ''' _IDEmbarque and _IDDetalleEmbarque, and it uses ISNULL for CantidadSurtida whatever strDB
    ''' holds.
    ''' </summary>
    Private Function _CreaCadenaConsultaDeUnDetalleEmbarque() As String
        Dim strSQL As String

        strSQL = "SELECT DDTS.IDTarea, DDTS.IDDocumentoSalida, DDTS.IDDetalleSalida, DDTS.IDSubDetalleSalida, DDTS.CantidadRequerida, ISNULL(DDTS.CantidadSurtida, 0) "
        strSQL &= " AS CantidadSurtida"
        strSQL &= " FROM DesgloseDetalleTareaSurtido AS DDTS INNER JOIN"
        strSQL &= " DetalleSalida AS DS ON DDTS.IDDocumentoSalida = DS.IDDocumentoSalida AND DDTS.IDDetalleSalida = DS.IDDetalleSalida AND "
        strSQL &= " DDTS.IDSubDetalleSalida = DS.IDSubDetalleSalida"
        strSQL &= " WHERE DS.IDEmbarque = '" & _ComillasSQL(_IDEmbarque) & "'"
        strSQL &= " AND DS.IDDetalleEmbarque = " & _IDDetalleEmbarque.ToString
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDTarea"
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' With strDB set to "SQL", returns a row only when the configuration matching the task's
    ''' document by bodega, compania and tipo de salida has VerificacionUbicacion = 'NO'. DISTINCT
    ''' collapses repeats into one row.
    ''' </summary>
    Private Function _CreaCadenaConsultaSeVerificaUbicacion() As String
        Dim strSQL As String, Tipo As String

        Tipo = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        If Tipo = "SQL" Then
            strSQL = "SELECT DISTINCT ConfiguracionSurtido.VerificacionUbicacion"
            strSQL &= " FROM ConfiguracionSurtido INNER JOIN ("
            strSQL &= "  DocumentoSalida INNER JOIN DesgloseDetalleTareaSurtido"
            ' The task filter sits in the inner join's ON clause; for an inner join this selects
            ' the same rows as a WHERE test would.
            strSQL &= "  ON IDTarea = '" & _ComillasSQL(IDTarea) & "'"
            strSQL &= "  AND DocumentoSalida.IDDocumentoSalida = DesgloseDetalleTareaSurtido.IDDocumentoSalida)"
            strSQL &= "  ON ConfiguracionSurtido.IDBodega = DocumentoSalida.IDBodega"
            strSQL &= "  AND ConfiguracionSurtido.IDCompania = DocumentoSalida.IDCompania"
            strSQL &= "  AND ConfiguracionSurtido.IDTipoSalida = DocumentoSalida.IDTipoSalida"
            strSQL &= " WHERE ConfiguracionSurtido.VerificacionUbicacion = 'NO'"
        ElseIf Tipo = "ORA" Then
        ElseIf Tipo = "DB2" Then
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Same shape as the location check, but it reads ConfirmaUbicacion and returns a row only when
    ''' that setting is 'NO'.
    ''' </summary>
    Private Function _CreaCadenaConsultaSeConfirmaUbicacion() As String
        Dim strSQL As String, Tipo As String

        Tipo = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        If Tipo = "SQL" Then
            strSQL = "SELECT DISTINCT ConfiguracionSurtido.ConfirmaUbicacion"
            strSQL &= " FROM ConfiguracionSurtido INNER JOIN ("
            strSQL &= "  DocumentoSalida INNER JOIN DesgloseDetalleTareaSurtido"
            strSQL &= "  ON IDTarea = '" & _ComillasSQL(IDTarea) & "'"
            strSQL &= "  AND DocumentoSalida.IDDocumentoSalida = DesgloseDetalleTareaSurtido.IDDocumentoSalida)"
            strSQL &= "  ON ConfiguracionSurtido.IDBodega = DocumentoSalida.IDBodega"
            strSQL &= "  AND ConfiguracionSurtido.IDCompania = DocumentoSalida.IDCompania"
            strSQL &= "  AND ConfiguracionSurtido.IDTipoSalida = DocumentoSalida.IDTipoSalida"
            strSQL &= " WHERE ConfiguracionSurtido.ConfirmaUbicacion = 'NO'"
        ElseIf Tipo = "ORA" Then
        ElseIf Tipo = "DB2" Then
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Returns the VerificacionSurtido setting for every breakdown row of the task, without a value
    ''' filter. The same setting may therefore appear once per row. The chain links the breakdown to
    ''' DetalleSalida on three keys, then DocumentoSalida, then ConfiguracionSurtido.
    ''' </summary>
    Private Function _CreaCadenaConsultaVerificacionSurtido() As String
        Dim strSQL As String, Tipo As String

        Tipo = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        If Tipo = "SQL" Then
            strSQL = " SELECT CS.VerificacionSurtido"
            strSQL &= " FROM DesgloseDetalleTareaSurtido AS DDTS INNER JOIN"
            strSQL &= " DetalleSalida AS DetS ON DDTS.IDDocumentoSalida = DetS.IDDocumentoSalida AND DDTS.IDDetalleSalida = DetS.IDDetalleSalida AND "
            strSQL &= " DDTS.IDSubDetalleSalida = DetS.IDSubDetalleSalida INNER JOIN"
            strSQL &= " DocumentoSalida AS DS ON DetS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
            strSQL &= " ConfiguracionSurtido AS CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida"
            strSQL &= " WHERE DDTS.IDTarea = '" + _ComillasSQL(IDTarea) + "'"
        ElseIf Tipo = "ORA" Then
        ElseIf Tipo = "DB2" Then
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Uses the same joins as VerificacionSurtido but keeps only rows whose setting is 'NO'.
    ''' _VerificacionSurtido relies on the row count of this query.
    ''' </summary>
    Private Function _CreaCadenaConsultaSeVerificaSurtido() As String
        Dim strSQL As String, Tipo As String

        Tipo = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        If Tipo = "SQL" Then
            strSQL = " SELECT CS.VerificacionSurtido"
            strSQL &= " FROM DesgloseDetalleTareaSurtido AS DDTS INNER JOIN"
            strSQL &= " DetalleSalida AS DetS ON DDTS.IDDocumentoSalida = DetS.IDDocumentoSalida AND DDTS.IDDetalleSalida = DetS.IDDetalleSalida AND "
            strSQL &= " DDTS.IDSubDetalleSalida = DetS.IDSubDetalleSalida INNER JOIN"
            strSQL &= " DocumentoSalida AS DS ON DetS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
            strSQL &= " ConfiguracionSurtido AS CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida"
            strSQL &= " WHERE DDTS.IDTarea = '" + _ComillasSQL(IDTarea) + "'"
            strSQL &= " AND CS.VerificacionSurtido = 'NO'"
        ElseIf Tipo = "ORA" Then
        ElseIf Tipo = "DB2" Then
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Keeps only rows whose CancelaSurtido setting is 'SI'. Any returned row makes
    ''' _CancelaSurtidoSurtidor answer True.
    ''' </summary>
    Private Function _CreaCadenaConsultaPermiteCancelaSurtidor() As String
        Dim strSQL As String, Tipo As String

        Tipo = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        If Tipo = "SQL" Then
            strSQL = " SELECT CS.CancelaSurtido"
            strSQL &= " FROM DesgloseDetalleTareaSurtido AS DDTS INNER JOIN"
            strSQL &= " DetalleSalida AS DetS ON DDTS.IDDocumentoSalida = DetS.IDDocumentoSalida AND DDTS.IDDetalleSalida = DetS.IDDetalleSalida AND "
            strSQL &= " DDTS.IDSubDetalleSalida = DetS.IDSubDetalleSalida INNER JOIN"
            strSQL &= " DocumentoSalida AS DS ON DetS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
            strSQL &= " ConfiguracionSurtido AS CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida"
            strSQL &= " WHERE DDTS.IDTarea = '" + _ComillasSQL(IDTarea) + "'"
            strSQL &= " AND CS.CancelaSurtido = 'SI'"
        ElseIf Tipo = "ORA" Then
        ElseIf Tipo = "DB2" Then
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Keeps only rows whose DistribucionSalida setting is 'SI'. _TieneDistibucionSalida counts
    ''' these rows.
    ''' </summary>
    Private Function _CreaCadenaConsultaTieneDistribucionSalida() As String
        Dim strSQL As String, Tipo As String

        Tipo = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        If Tipo = "SQL" Then
            strSQL = " SELECT CS.DistribucionSalida"
            strSQL &= " FROM DesgloseDetalleTareaSurtido AS DDTS INNER JOIN"
            strSQL &= " DetalleSalida AS DetS ON DDTS.IDDocumentoSalida = DetS.IDDocumentoSalida AND DDTS.IDDetalleSalida = DetS.IDDetalleSalida AND "
            strSQL &= " DDTS.IDSubDetalleSalida = DetS.IDSubDetalleSalida INNER JOIN"
            strSQL &= " DocumentoSalida AS DS ON DetS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
            strSQL &= " ConfiguracionSurtido AS CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida"
            strSQL &= " WHERE DDTS.IDTarea = '" + _ComillasSQL(IDTarea) + "'"
            strSQL &= " AND CS.DistribucionSalida = 'SI'"
        ElseIf Tipo = "ORA" Then
        ElseIf Tipo = "DB2" Then
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Keeps only rows whose ForzarReabastoEnSurtido setting is 'SI'. _TieneForzarReabastoEnSurtido
    ''' counts these rows.
    ''' </summary>
    Private Function _CreaCadenaForzarReabastoEnSurtido() As String
        Dim strSQL As String, Tipo As String

        Tipo = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        If Tipo = "SQL" Then
            strSQL = " SELECT CS.ForzarReabastoEnSurtido"
            strSQL &= " FROM DesgloseDetalleTareaSurtido AS DDTS INNER JOIN"
            strSQL &= " DetalleSalida AS DetS ON DDTS.IDDocumentoSalida = DetS.IDDocumentoSalida AND DDTS.IDDetalleSalida = DetS.IDDetalleSalida AND "
            strSQL &= " DDTS.IDSubDetalleSalida = DetS.IDSubDetalleSalida INNER JOIN"
            strSQL &= " DocumentoSalida AS DS ON DetS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
            strSQL &= " ConfiguracionSurtido AS CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida"
            strSQL &= " WHERE DDTS.IDTarea = '" + _ComillasSQL(IDTarea) + "'"
            strSQL &= " AND CS.ForzarReabastoEnSurtido = 'SI'"
        ElseIf Tipo = "ORA" Then
        ElseIf Tipo = "DB2" Then
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Public, so callers can obtain the full SELECT text for an option without running it. It
    ''' returns a complete statement, not just a condition, and every TipoConsulta value has a case.
    ''' </summary>
    Public Function _CreaCondicion(ByVal OpcionConsulta As TipoConsulta) As String
        Dim strSQL As String

        Select Case OpcionConsulta
            Case TipoConsulta.CantidadTotalEnMovtos
                strSQL = _CreaCadenaConsultaCantidadTotalEnMovtos()
            Case TipoConsulta.DeTareaNoSurtidos
                strSQL = _CreaCadenaConsultaDeTareaNoSurtidos()
            Case TipoConsulta.DeUnaTarea
                strSQL = _CreaCadenaConsultaDeUnaTarea()
            Case TipoConsulta.DeUnDetalleSalida
                strSQL = _CreaCadenaConsultaDeUnDetalleSalida()
            Case TipoConsulta.DeUnDetalleEmbarque
                strSQL = _CreaCadenaConsultaDeUnDetalleEmbarque()
            Case TipoConsulta.SeVerificaUbicacion
                strSQL = _CreaCadenaConsultaSeVerificaUbicacion()
            Case TipoConsulta.SeConfirmaUbicacion
                strSQL = _CreaCadenaConsultaSeConfirmaUbicacion()
            Case TipoConsulta.SeVerificaSurtido
                strSQL = _CreaCadenaConsultaSeVerificaSurtido()
            Case TipoConsulta.PermiteCancelaSurtidor
                strSQL = _CreaCadenaConsultaPermiteCancelaSurtidor()
            Case TipoConsulta.TieneDistribucionSalida
                strSQL = _CreaCadenaConsultaTieneDistribucionSalida()
            Case TipoConsulta.VerificacionSurtido
                strSQL = _CreaCadenaConsultaVerificacionSurtido()
            Case TipoConsulta.ForzarReabastoEnSurtido
                strSQL = _CreaCadenaForzarReabastoEnSurtido()
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Runs the statement chosen through _CreaCondicion, using the same Comando, Conexion, plain
    ''' precedence as the other selects.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As Data.DataSet
        Dim db As Object
        Dim strSQL As String

        db = TipoDB("strConnSQL")
        strSQL = _CreaCondicion(OpcionConsulta)

        If _EsTransaccion Then
            _Selecciona = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido", Comando)
        ElseIf _ConConexion Then
            _Selecciona = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido", Conexion)
        Else
            _Selecciona = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function

    ''' <summary>
    ''' Reads the single row for the four key properties. CantidadSurtida comes back raw, not
    ''' through FtoCampoCantidad, so a NULL arrives as DBNull and is handled by _SeleccionaProceso.
    ''' </summary>
    Private Function _SeleccionaLlave() As Data.DataSet
        Dim db As Object
        Dim strSQL As String

        db = TipoDB("strConnSQL")

        strSQL = " SELECT IDTarea,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL &= " CantidadRequerida,CantidadSurtida"
        strSQL &= " FROM DesgloseDetalleTareaSurtido"
        strSQL &= " WHERE IDTarea = '" + _ComillasSQL(IDTarea) + "'"
        strSQL &= "   AND IDDocumentoSalida = '" + _ComillasSQL(IDDocumentoSalida) + "'"
        strSQL &= "   AND IDDetalleSalida = " + IDDetalleSalida.ToString
        strSQL &= "   AND IDSubDetalleSalida = " + IDSubDetalleSalida.ToString

        If _EsTransaccion Then
            _SeleccionaLlave = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido", Comando)
        ElseIf _ConConexion Then
            _SeleccionaLlave = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido", Conexion)
        Else
            _SeleccionaLlave = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function
    ''' <summary>
    ''' The parameter shadows the IDDocumentoSalida property, so the property is neither read nor
    ''' changed. It returns that document's breakdown rows whose task in DetalleTareaSurtido has
    ''' IDEstadoTarea 7, 8 or 9.
    ''' </summary>
    Private Function _SeleccionaTareas(ByVal IDDocumentoSalida As String) As Data.DataSet
        Dim db As Object
        Dim strSQL As String

        db = TipoDB("strConnSQL")

        strSQL = " SELECT DDTS.IDTarea,DDTS.IDDocumentoSalida,DDTS.IDDetalleSalida,DDTS.IDSubDetalleSalida,"
        strSQL &= " DDTS.CantidadRequerida,DDTS.CantidadSurtida FROM DesgloseDetalleTareaSurtido AS DDTS inner join detalletareasurtido DTS "
        strSQL &= " on DDTS.IDTarea = DTS.IDTarea WHERE DDTS.IDDocumentoSalida = '" + _ComillasSQL(IDDocumentoSalida) + "' AND DTS.IDEstadoTarea in(7,8,9) "

        If _EsTransaccion Then
            _SeleccionaTareas = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido", Comando)
        ElseIf _ConConexion Then
            _SeleccionaTareas = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido", Conexion)
        Else
            _SeleccionaTareas = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function
    ''' <summary>
    ''' Builds the same statement as the parameterless _Selecciona, with all rows and the same
    ''' ordering rule.
    ''' </summary>
    Private Function _SeleccionaBusca() As Data.DataSet
        Dim db As Object
        Dim strSQL As String

        db = TipoDB("strConnSQL")

        strSQL = " SELECT IDTarea,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL &= " CantidadRequerida,CantidadSurtida"
        strSQL &= " FROM DesgloseDetalleTareaSurtido"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDBodega, IDCompania,IDTarea,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            _SeleccionaBusca = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido", Comando)
        ElseIf _ConConexion Then
            _SeleccionaBusca = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido", Conexion)
        Else
            _SeleccionaBusca = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function

    ''' <summary>
    ''' Fills both quantity properties from the row that matches the four key properties set
    ''' beforehand.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dtsSelecciona As Data.DataSet
        Dim dtrSelecciona As Data.DataTable

        dtsSelecciona = _SeleccionaLlave()

        If Not _Err Then
            dtrSelecciona = dtsSelecciona.Tables(0)
            If dtrSelecciona.Rows.Count > 0 Then
                ' IIf evaluates both branches, then yields Nothing for a NULL column. Assigning
                ' Nothing to a Double gives 0, so a stored NULL reads back as 0 after the setter
                ' rounds it.
                CantidadRequerida = IIf(dtrSelecciona.Rows(0).IsNull("CantidadRequerida"), Nothing, dtrSelecciona.Rows(0).Item("CantidadRequerida"))
                CantidadSurtida = IIf(dtrSelecciona.Rows(0).IsNull("CantidadSurtida"), Nothing, dtrSelecciona.Rows(0).Item("CantidadSurtida"))
            Else
                ' When no row matches, the error message lists the four key values in key order,
                ' for example "... T1,D1,3,1".
                _Err = True
                _ErrorStr = "Falta información en la entidad DesgloseDetalleTareaSurtido"
                _ErrorStr &= " para el IDTarea,IDDocumento,IDDetalleSalida,IDSubdetalleSalida "
                _ErrorStr &= IDTarea.ToString
                _ErrorStr &= "," & IDDocumentoSalida & "," & IDDetalleSalida.ToString & "," & IDSubDetalleSalida.ToString
            End If
        End If

        ' The DataSet is released after its values have been copied into properties. dtrSelecciona
        ' stays Nothing when the query failed, and the check skips it.
        If Not dtsSelecciona Is Nothing Then
            dtsSelecciona.Dispose()
            dtsSelecciona = Nothing
        End If
        If Not dtrSelecciona Is Nothing Then
            dtrSelecciona.Dispose()
            dtrSelecciona = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Copies the first row's four keys and two quantities into the properties and ignores any
    ''' further rows. The option must return all six columns, as DeTareaNoSurtidos, DeUnaTarea,
    ''' DeUnDetalleSalida and DeUnDetalleEmbarque do.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As TipoConsulta)
        Dim dtsSelecciona As Data.DataSet
        Dim dtrSelecciona As Data.DataTable

        dtsSelecciona = _Selecciona(OpcionConsulta)

        If Not _Err Then
            dtrSelecciona = dtsSelecciona.Tables(0)
            If dtrSelecciona.Rows.Count > 0 Then
                IDTarea = dtrSelecciona.Rows(0).Item("IDTarea")
                IDDocumentoSalida = dtrSelecciona.Rows(0).Item("IDDocumentoSalida")
                IDDetalleSalida = dtrSelecciona.Rows(0).Item("IDDetalleSalida")
                IDSubDetalleSalida = dtrSelecciona.Rows(0).Item("IDSubDetalleSalida")
                CantidadRequerida = IIf(dtrSelecciona.Rows(0).IsNull("CantidadRequerida"), Nothing, dtrSelecciona.Rows(0).Item("CantidadRequerida"))
                CantidadSurtida = IIf(dtrSelecciona.Rows(0).IsNull("CantidadSurtida"), Nothing, dtrSelecciona.Rows(0).Item("CantidadSurtida"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad DesgloseDetalleTareaSurtido. SeleccionProceso(opcion)"
            End If
        End If

        If Not dtsSelecciona Is Nothing Then
            dtsSelecciona.Dispose()
            dtsSelecciona = Nothing
        End If
        If Not dtrSelecciona Is Nothing Then
            dtrSelecciona.Dispose()
            dtrSelecciona = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns True when no configuration row says VerificacionUbicacion = 'NO', and False when one
    ''' does. On a query error, execution reaches End Function and the Boolean default False is
    ''' returned.
    ''' </summary>
    Private Function _VerificacionUbicacionSurtido() As Boolean
        Dim dtsSelecciona As Data.DataSet
        Dim dtrSelecciona As Data.DataTable

        dtsSelecciona = _Selecciona(TipoConsulta.SeVerificaUbicacion)

        If Not _Err Then
            dtrSelecciona = dtsSelecciona.Tables(0)
            If dtrSelecciona.Rows.Count > 0 Then
                Return False
            Else
                Return True
            End If
        Else
            If Not dtsSelecciona Is Nothing Then
                dtsSelecciona.Dispose()
                dtsSelecciona = Nothing
            End If
            If Not dtrSelecciona Is Nothing Then
                dtrSelecciona.Dispose()
                dtrSelecciona = Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' Uses the same logic as the location verification, applied to ConfirmaUbicacion: no 'NO' row
    ''' gives True, a 'NO' row gives False, and an error gives False.
    ''' </summary>
    Private Function _ConfirmaUbicacionSurtido() As Boolean
        Dim dtsSelecciona As Data.DataSet
        Dim dtrSelecciona As Data.DataTable

        dtsSelecciona = _Selecciona(TipoConsulta.SeConfirmaUbicacion)

        If Not _Err Then
            dtrSelecciona = dtsSelecciona.Tables(0)
            If dtrSelecciona.Rows.Count > 0 Then
                Return False
            Else
                Return True
            End If
        Else
            If Not dtsSelecciona Is Nothing Then
                dtsSelecciona.Dispose()
                dtsSelecciona = Nothing
            End If
            If Not dtrSelecciona Is Nothing Then
                dtrSelecciona.Dispose()
                dtrSelecciona = Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns True when no 'NO' row exists and also when the query fails. This differs from the
    ''' two location methods, which return False on error.
    ''' </summary>
    Private Function _VerificacionSurtido() As Boolean
        Dim dtsRegistros As Data.DataSet
        Dim dtrRegistros As Data.DataTable

        ' The function name serves as the result variable and starts at False, so only the
        ' branches below can turn it True.
        _VerificacionSurtido = False

        dtsRegistros = _Selecciona(TipoConsulta.SeVerificaSurtido)

        If Not _Err Then
            dtrRegistros = dtsRegistros.Tables(0)
            If dtrRegistros.Rows.Count <= 0 Then
                _VerificacionSurtido = True
            End If
        Else
            _VerificacionSurtido = True
        End If

        If Not dtsRegistros Is Nothing Then
            dtsRegistros.Dispose()
            dtsRegistros = Nothing
        End If
        If Not dtrRegistros Is Nothing Then
            dtrRegistros.Dispose()
            dtrRegistros = Nothing
        End If

        Return _VerificacionSurtido
    End Function

    ''' <summary>
    ''' Returns True only when at least one 'SI' row exists. An empty result or a query error both
    ''' give False.
    ''' </summary>
    Private Function _CancelaSurtidoSurtidor() As Boolean
        Dim dtsRegistros As Data.DataSet
        Dim dtrRegistros As Data.DataTable

        _CancelaSurtidoSurtidor = False

        dtsRegistros = _Selecciona(TipoConsulta.PermiteCancelaSurtidor)

        If Not _Err Then
            dtrRegistros = dtsRegistros.Tables(0)
            If dtrRegistros.Rows.Count > 0 Then _CancelaSurtidoSurtidor = True
        End If

        If Not dtsRegistros Is Nothing Then
            dtsRegistros.Dispose()
            dtsRegistros = Nothing
        End If
        If Not dtrRegistros Is Nothing Then
            dtrRegistros.Dispose()
            dtrRegistros = Nothing
        End If

        Return _CancelaSurtidoSurtidor
    End Function

    ''' <summary>
    ''' Returns True only when a DistribucionSalida = 'SI' row exists; an error gives False.
    ''' </summary>
    Private Function _TieneDistibucionSalida() As Boolean
        Dim dtsRegistros As Data.DataSet
        Dim dtrRegistros As Data.DataTable

        _TieneDistibucionSalida = False

        dtsRegistros = _Selecciona(TipoConsulta.TieneDistribucionSalida)

        If Not _Err Then
            dtrRegistros = dtsRegistros.Tables(0)
            If dtrRegistros.Rows.Count > 0 Then _TieneDistibucionSalida = True
        End If

        If Not dtsRegistros Is Nothing Then
            dtsRegistros.Dispose()
            dtsRegistros = Nothing
        End If
        If Not dtrRegistros Is Nothing Then
            dtrRegistros.Dispose()
            dtrRegistros = Nothing
        End If

        Return _TieneDistibucionSalida
    End Function

    ''' <summary>
    ''' Returns True only when a ForzarReabastoEnSurtido = 'SI' row exists; an error gives False.
    ''' </summary>
    Private Function _TieneForzarReabastoEnSurtido() As Boolean
        Dim dtsRegistros As Data.DataSet
        Dim dtrRegistros As Data.DataTable

        _TieneForzarReabastoEnSurtido = False

        dtsRegistros = _Selecciona(TipoConsulta.ForzarReabastoEnSurtido)

        If Not _Err Then
            dtrRegistros = dtsRegistros.Tables(0)
            If dtrRegistros.Rows.Count > 0 Then _TieneForzarReabastoEnSurtido = True
        End If

        If Not dtsRegistros Is Nothing Then
            dtsRegistros.Dispose()
            dtsRegistros = Nothing
        End If
        If Not dtrRegistros Is Nothing Then
            dtrRegistros.Dispose()
            dtrRegistros = Nothing
        End If

        Return _TieneForzarReabastoEnSurtido
    End Function

    ''' <summary>
    ''' "WHERE 1 = 1" lets the optional filter be appended with AND without tracking whether it is
    ''' the first condition.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As Data.DataSet
        Dim db As Object
        Dim strSQL As String

        db = TipoDB("strConnSQL")

        strSQL = " SELECT IDTarea,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL &= " CantidadRequerida,CantidadSurtida"
        strSQL &= " FROM DesgloseDetalleTareaSurtido"
        strSQL &= " WHERE 1 = 1"
        ' VB compares Nothing as an empty string, so an empty or unset IDTarea adds no filter and
        ' every row is returned.
        If IDTarea <> Nothing Then
            strSQL = strSQL & " AND IDTarea = '" & _ComillasSQL(IDTarea) & "'"
        End If
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido", Comando)
        ElseIf _ConConexion Then
            _SeleccionaBuscaGeneral = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido", Conexion)
        Else
            _SeleccionaBuscaGeneral = db.SeleccionaDB(strSQL, "DesgloseDetalleTareaSurtido")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim strSQLRegresa As String

        Return strSQLRegresa
    End Function

    ''' <summary>
    ''' Goes through the public Selecciona with CantidadTotalEnMovtos. Rows of 4, 6 and NULL sum to
    ''' 10, and no matching row gives NULL, returned as 0.
    ''' </summary>
    Private Function _TotalDetalleSalida() As Double
        Dim dtsRegistros As Data.DataSet
        Dim dtrRegistros As Data.DataTable

        _TotalDetalleSalida = 0

        dtsRegistros = Selecciona(TipoConsulta.CantidadTotalEnMovtos)

        If Not Err Then
            dtrRegistros = dtsRegistros.Tables(0)
            If dtrRegistros.Rows.Count > 0 Then
                _TotalDetalleSalida = IIf(dtrRegistros.Rows(0).IsNull("TotalDetalleSalida"), 0, dtrRegistros.Rows(0).Item("TotalDetalleSalida"))
            End If
        End If

        If Not dtsRegistros Is Nothing Then
            dtsRegistros.Dispose()
            dtsRegistros = Nothing
        End If
        If Not dtrRegistros Is Nothing Then
            dtrRegistros.Dispose()
            dtrRegistros = Nothing
        End If

        Return _TotalDetalleSalida
    End Function

#Region "Nuevos métodos"

    ''' <summary>
    ''' Each public method forwards to its private twin without extra checks. The state and ordering
    ''' rules of the private method apply unchanged.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina(ByVal TipoEliminacion As TipoElimina)
        _Elimina(TipoEliminacion)
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    ''' <summary>
    ''' Overwrites both quantities, so load or set both properties before calling.
    ''' </summary>
    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Sub Modifica(ByVal TipoMod As TipoModificacion)
        _Modifica(TipoMod)
    End Sub

    Public Function Selecciona() As Data.DataSet
        Return _Selecciona()
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As Data.DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As Data.DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As Data.DataSet
        Return _SeleccionaBusca()
    End Function

    Public Function SeleccionaBuscaGeneral() As Data.DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' Reads IDDocumentoSalida, IDDetalleSalida and IDSubDetalleSalida, which must be set
    ''' beforehand.
    ''' </summary>
    Public Function TotalDetalleSalida() As Double
        Return _TotalDetalleSalida()
    End Function

#End Region

#Region "Procesos"

    ''' <summary>
    ''' Set the four key properties first. Afterwards the quantities hold the stored values, or _Err
    ''' is True with the key listed in _ErrorStr.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Replaces the current key properties with those of the first returned row.
    ''' </summary>
    Public Sub SeleccionaProceso(ByVal OpcionConsulta As TipoConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    ''' <summary>
    ''' Reads IDTarea, which must be set; the same holds for the other Boolean checks below.
    ''' </summary>
    Public Function VerificacionUbicacionSurtido() As Boolean
        Return _VerificacionUbicacionSurtido()
    End Function

    Public Function ConfirmaUbicacionSurtido() As Boolean
        Return _ConfirmaUbicacionSurtido()
    End Function


    Public Function VerificacionSurtido() As Boolean
        Return _VerificacionSurtido()
    End Function

    Public Function CancelaSurtidoSurtidor() As Boolean
        Return _CancelaSurtidoSurtidor()
    End Function

    Public Function TieneDistibucionSalida() As Boolean
        Return _TieneDistibucionSalida()
    End Function

    Public Function TieneForzarReabastoEnSurtido() As Boolean
        Return _TieneForzarReabastoEnSurtido()
    End Function

#End Region

#Region "Funciones generales"

    ''' <summary>
    ''' Passes "Nombre" and the control to _ComboBusqueda. ByRef lets the callee replace the
    ''' caller's reference.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("Nombre", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
#End Region
    ''' <summary>
    ''' The document id comes only from the argument; the IDDocumentoSalida property is left as it
    ''' was.
    ''' </summary>
    Public Function SeleccionaTareas(ByVal IDDocumentoSalida As String) As Data.DataSet
        Return _SeleccionaTareas(IDDocumentoSalida)
    End Function

End Class
