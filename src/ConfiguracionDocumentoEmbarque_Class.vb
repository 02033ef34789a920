' Maintains rows of the ConfiguracionDocumentoEmbarque table, where each row is keyed by bodega,
' compania, tipo de embarque, entidad and campo, and holds the Visible, Editable, Modificable,
' ValorDefault and Obligatorio settings for one field. Callers set the properties, then call a
' public method that forwards to a private one. That method builds a SQL string by concatenation,
' runs it through the late-bound object returned by TipoDB("strConnSQL"), and copies that object's
' Err and ErrorStr back for the caller to check. A command set through Comando makes every
' statement run inside the caller's transaction, while a connection set through Conexion is used
' only by the select methods. SeleccionaProceso loads one keyed row back into the properties,
' readValorDefault wraps that in a single call, and the Combo methods supply names for drop-down
' lists and map a list position back to a search field name; Option Strict Off lets the late-bound
' calls compile.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Math
Imports System.Data.SqlClient

''' -----------------------------------------------------------------------------
''' Class	 : ConfiguracionDocumentoEmbarque
''' -----------------------------------------------------------------------------
''' <summary>
''' Es la clase que tiene las funciones necesarias para mantener la entidad ConfiguracionDocumentoEmbarque
''' </summary>
''' -----------------------------------------------------------------------------
Public Class ConfiguracionDocumentoEmbarque_Class : Inherits EntidadGenerica_Class

	''' <summary>
	''' Command supplied by the caller; once it is set, every insert, update, delete and select
	''' passes it to EjecutaDB or SeleccionaDB.
	''' </summary>
	Private _Comando As Object
	''' <summary>
	''' Becomes True on the first assignment to Comando and is never set back to False, so an
	''' instance stays on the transaction path for the rest of its life.
	''' </summary>
	Private _EsTransaccion As Boolean = False

	''' <summary>
	''' Connection supplied by the caller; only the select methods use it, and only when no Comando
	''' has been set.
	''' </summary>
	Private _Conexion As Object
	Private _ConConexion As Boolean = False

	''' <summary>
	''' IDBodega, IDCompania, IDTipoEmbarque, Entidad and Campo together form the WHERE clause of
	''' every update, delete and key lookup, so all five must be set before Modifica, Elimina,
	''' SeleccionaLlave or SeleccionaProceso is called.
	''' </summary>
	Private _IDBodega As Long
	Private _IDCompania As String
	Private _IDTipoEmbarque As Integer
	Private _Entidad As String
	Private _Campo As String
	Private _Visible As String
	Private _Editable As String
	Private _Modificable As String
	Private _ValorDefault As String
	Private _Obligatorio As String

	''' <summary>
	''' Display names that only _SeleccionaProceso fills, from the joined Bodega, Compania and
	''' TipoEmbarque tables; they stay Nothing until that method finds a row.
	''' </summary>
	Private _NombreBodega As String
	Private _NombreCompania As String
	Private _NombreTipoEmbarque As String

	''' -----------------------------------------------------------------------------
	''' Función	 : Comando
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Es la propiedad que recibe y envia el comando, que debe ser dado desde afuera
	''' </summary>
	''' <value>Comando a ejecutar</value>
	''' -----------------------------------------------------------------------------
	Public Property Comando() As Object
		Get
			Return _Comando
		End Get
		Set(ByVal Comando As Object)
			_Comando = Comando
			' The flag is set no matter what value is assigned, so assigning even Nothing switches
			' the instance to the transaction path.
			_EsTransaccion = True
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' Función	 : Conexion
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Es la propiedad que recibe y envia la conexión, que debe ser dado desde afuera
	''' </summary>
	''' <value>Conexión a utilizar</value>
	''' -----------------------------------------------------------------------------
	Public Property Conexion() As Object
		Get
			Return _Conexion
		End Get
		Set(ByVal Conexion As Object)
			_Conexion = Conexion
			' As with Comando, any assignment sets the flag; the selects then prefer this
			' connection unless Comando was also set.
			_ConConexion = True
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' Función	 : IDBodega
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Este valor clave es una propiedad Get / Set de tipo long
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Property IDBodega() As Long
		Get
			Return _IDBodega
		End Get
		Set(ByVal IDBodega As Long)
			_IDBodega = IDBodega
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' Función	 : IDCompania
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Este valor es una propiedad Get / Set de tipo long
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Property IDCompania() As Long
		Get
			Return _IDCompania
		End Get
		Set(ByVal IDCompania As Long)
			_IDCompania = IDCompania
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' Función	 : IDTipoEmbarque
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Este valor es una propiedad Get / Set de tipo int
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Property IDTipoEmbarque() As Integer
		Get
			Return _IDTipoEmbarque
		End Get
		Set(ByVal IDTipoEmbarque As Integer)
			_IDTipoEmbarque = IDTipoEmbarque
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' Función	 : Entidad
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Este valor es una propiedad Get / Set de tipo String
	''' </summary>
	''' <value>Descripción de la Entidad</value>
	''' -----------------------------------------------------------------------------
	Public Property Entidad() As String
		Get
			Return _Entidad
		End Get
		Set(ByVal Entidad As String)
			_Entidad = Entidad
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' Función	 : Campo
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Este valor es una propiedad Get / Set de tipo String
	''' </summary>
	''' <value>Descripción del Campo</value>
	''' -----------------------------------------------------------------------------
	Public Property Campo() As String
		Get
			Return _Campo
		End Get
		Set(ByVal Campo As String)
			_Campo = Campo
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' Función	 : Visible
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Este valor es una propiedad Get / Set de tipo String
	''' </summary>
	''' <value>Descripción del Visible</value>
	''' -----------------------------------------------------------------------------
	Public Property Visible() As String
		Get
			Return _Visible
		End Get
		Set(ByVal Visible As String)
			_Visible = Visible
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' Función	 : Modificable
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Este valor es una propiedad Get / Set de tipo String
	''' </summary>
	''' <value>Descripción del Modificable</value>
	''' -----------------------------------------------------------------------------
	Public Property Modificable() As String
		Get
			Return _Modificable
		End Get
		Set(ByVal Modificable As String)
			_Modificable = Modificable
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' Función	 : Editable
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Este valor es una propiedad Get / Set de tipo String
	''' </summary>
	''' <value>Descripción del Editable</value>
	''' -----------------------------------------------------------------------------
	Public Property Editable() As String
		Get
			Return _Editable
		End Get
		Set(ByVal Editable As String)
			_Editable = Editable
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' Función	 : ValorDefault
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Este valor es una propiedad Get / Set de tipo String
	''' </summary>
	''' <value>Descripción del ValorDefault</value>
	''' -----------------------------------------------------------------------------
	Public Property ValorDefault() As String
		Get
			Return _ValorDefault
		End Get
		Set(ByVal ValorDefault As String)
			_ValorDefault = ValorDefault
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' Función	 : Obligatorio
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Este valor es una propiedad Get / Set de tipo String
	''' </summary>
	''' <value>Descripción del Obligatorio</value>
	''' -----------------------------------------------------------------------------
	Public Property Obligatorio() As String
		Get
			Return _Obligatorio
		End Get
		Set(ByVal Obligatorio As String)
			_Obligatorio = Obligatorio
		End Set
	End Property

	''' -----------------------------------------------------------------------------
	''' Función	 : NombreBodega
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Este valor es la propiedad readonly de la descripción de NombreBodega
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public ReadOnly Property NombreBodega() As String
		Get
			Return _NombreBodega
		End Get
	End Property

	''' -----------------------------------------------------------------------------
	''' Función	 : NombreCompania
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Este valor es la propiedad readonly de la descripción de NombreCompania
	''' </summary>
	''' <value>Descripción de la Compañia</value>
	''' -----------------------------------------------------------------------------
	Public ReadOnly Property NombreCompania() As String
		Get
			Return _NombreCompania
		End Get
	End Property


	''' -----------------------------------------------------------------------------
	''' Función	 : NombreTipoEmbarque
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Este valor es la propiedad readonly de la descripción de NombreTipoEmbarque
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public ReadOnly Property NombreTipoEmbarque() As String
		Get
			Return _NombreTipoEmbarque
		End Get
	End Property

	''' -----------------------------------------------------------------------------
	''' Función	 : _ComillaSQL
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Duplica las comillas simples de un texto que va dentro de una literal SQL
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Shared Function _ComillaSQL(ByVal Valor As String) As String
		' Example: the text Nota'1 becomes Nota''1, so the quote stays part of the value inside
		' the single-quoted literal it is placed in.
		Return Replace(Valor, "'", "''")
	End Function

	''' -----------------------------------------------------------------------------
	''' Función	 : _OrdenValido
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Indica si el campo y el tipo de ordenación forman una cláusula ORDER BY válida
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Shared Function _OrdenValido(ByVal Campo As String, ByVal Tipo As String) As Boolean
		' The direction is trimmed and upper-cased before the check, so " desc" passes; any
		' direction other than ASC or DESC makes the caller fall back to its default order.
		Dim LsTipo As String = UCase(Trim(Tipo))
		If LsTipo <> "ASC" And LsTipo <> "DESC" Then Return False
		' Only letters, digits, underscore and dot are accepted. This allows alias-qualified names
		' like CDE.Campo but rejects commas, inner spaces, quotes and semicolons, so only a single
		' column can be named; for example "Entidad, Campo" fails at the comma.
		For Each LcCaracter As Char In Trim(Campo)
			If Not (Char.IsLetterOrDigit(LcCaracter) Or LcCaracter = "_"c Or LcCaracter = "."c) Then Return False
		Next
		Return True
	End Function

	''' -----------------------------------------------------------------------------
	''' Función	 : _Agrega
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Es la función que ingresa un nuevo registro a la entidad ConfiguracionDocumentoEmbarque
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Sub _Agrega()

		' TipoDB returns a late-bound data-access object; its EjecutaDB runs the statement, and
		' its Err and ErrorStr report the outcome afterwards.
		Dim LoConn As Object = TipoDB("strConnSQL")
		Dim LoSQL As String

		LoSQL = "INSERT INTO ConfiguracionDocumentoEmbarque (IDBodega,IDCompania,IDTipoEmbarque,"
		LoSQL &= " Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio)"
		LoSQL &= " VALUES ("
		' Numeric keys go in unquoted, while every text column is escaped with _ComillaSQL and
		' wrapped in single quotes.
		LoSQL &= IDBodega.ToString & ","
		LoSQL &= IDCompania.ToString & ","
		LoSQL &= IDTipoEmbarque.ToString & ",'"
		LoSQL &= _ComillaSQL(Entidad) & "','"
		LoSQL &= _ComillaSQL(Campo) & "','"
		LoSQL &= _ComillaSQL(Visible) & "','"
		LoSQL &= _ComillaSQL(Editable) & "','"
		LoSQL &= _ComillaSQL(Modificable) & "',"
		' In Visual Basic an empty string compares equal to Nothing, so both Nothing and "" store
		' the unquoted keyword NULL rather than ''. IIf evaluates both branches, so _ComillaSQL
		' runs either way.
		LoSQL &= IIf(ValorDefault = Nothing, "NULL", "'" & _ComillaSQL(ValorDefault) & "'") & ",'"
		LoSQL &= _ComillaSQL(Obligatorio) & "')"

		' With a caller-supplied Comando the insert joins that transaction; otherwise EjecutaDB
		' receives only the statement, and Conexion is never consulted for writes.
		If _EsTransaccion Then
			LoConn.EjecutaDB(LoSQL, Comando)
		Else
			LoConn.EjecutaDB(LoSQL)
		End If

		' Nothing is thrown on failure, so the caller must read Err and ErrorStr after Agrega to
		' know whether the row was written.
		_Err = LoConn.Err
		_ErrorStr = LoConn.ErrorStr

	End Sub

	''' -----------------------------------------------------------------------------
	''' Función	 : _Elimina
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Es la función que elimina un registro a la entidad ConfiguracionDocumentoEmbarque
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Sub _Elimina()

		Dim LoConn As Object = TipoDB("strConnSQL")
		Dim LoSQL As String

		' Deletes by the full five-part key; because the IDs are Long and Integer, an unset ID is
		' written as 0 and matches 0 rather than being skipped.
		LoSQL = "DELETE FROM ConfiguracionDocumentoEmbarque"
		LoSQL &= " WHERE IDBodega = " & IDBodega.ToString
		LoSQL &= " AND IDCompania = " & IDCompania.ToString
		LoSQL &= " AND IDTipoEmbarque = " & IDTipoEmbarque.ToString()
		LoSQL &= " AND Entidad = '" & _ComillaSQL(Entidad) & "'"
		LoSQL &= " AND Campo = '" & _ComillaSQL(Campo) & "'"

		If _EsTransaccion Then
			LoConn.EjecutaDB(LoSQL, Comando)
		Else
			LoConn.EjecutaDB(LoSQL)
		End If

		_Err = LoConn.Err
		_ErrorStr = LoConn.ErrorStr

	End Sub

	''' -----------------------------------------------------------------------------
	''' Función	 : _Modifica
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Es la función que modifica un registro a la entidad ConfiguracionDocumentoEmbarque
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Sub _Modifica()

		Dim LoConn As Object = TipoDB("strConnSQL")
		Dim LoSQL As String

		' Only the five settings columns are rewritten, and the key columns appear solely in the
		' WHERE, so changing a key value takes Elimina followed by Agrega.
		LoSQL = "UPDATE ConfiguracionDocumentoEmbarque SET "
		LoSQL &= " Visible = '" & _ComillaSQL(Visible) & "',"
		LoSQL &= " Editable = '" & _ComillaSQL(Editable) & "',"
		LoSQL &= " Modificable = '" & _ComillaSQL(Modificable) & "',"
		' Same NULL rule as _Agrega: an empty or Nothing ValorDefault clears the column to NULL.
		LoSQL &= " ValorDefault = " & IIf(ValorDefault = Nothing, "NULL", "'" & _ComillaSQL(ValorDefault) & "'") & ","
		LoSQL &= " Obligatorio = '" & _ComillaSQL(Obligatorio) & "'"
		LoSQL &= " WHERE IDBodega = " & IDBodega.ToString
		LoSQL &= " AND IDCompania = " & IDCompania.ToString
		LoSQL &= " AND IDTipoEmbarque = " & IDTipoEmbarque.ToString()
		LoSQL &= " AND Entidad = '" & _ComillaSQL(Entidad) & "'"
		LoSQL &= " AND Campo = '" & _ComillaSQL(Campo) & "'"


		If _EsTransaccion Then
			LoConn.EjecutaDB(LoSQL, Comando)
		Else
			LoConn.EjecutaDB(LoSQL)
		End If

		_Err = LoConn.Err
		_ErrorStr = LoConn.ErrorStr

	End Sub

	''' -----------------------------------------------------------------------------
	''' Función	 : _Selecciona
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Es la función que selecciona registros a la entidad ConfiguracionDocumentoEmbarque
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Function _Selecciona() As DataSet

		Dim LoConn As Object = TipoDB("strConnSQL")
		Dim LoSQL As String

		' The INNER JOINs drop any configuration row whose bodega/compania pair is absent from
		' BodegaCompania, or whose IDTipoEmbarque has no TipoEmbarque row, so such rows never
		' appear in this listing.
		LoSQL = "SELECT CDE.IDBodega, B.Nombre AS NombreBodega, CDE.IDCompania, C.Nombre AS NombreCompania, CDE.IDTipoEmbarque, TI.Nombre AS NombreTipoEmbarque, "
		LoSQL &= " CDE.Entidad, CDE.Campo, CDE.Visible, CDE.Editable, CDE.Modificable, CDE.ValorDefault, CDE.Obligatorio"
		LoSQL &= " FROM ConfiguracionDocumentoEmbarque AS CDE INNER JOIN"
		LoSQL &= " BodegaCompania AS BC ON CDE.IDBodega = BC.IDBodega AND CDE.IDCompania = BC.IDCompania INNER JOIN"
		LoSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
		LoSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
		LoSQL &= " TipoEmbarque AS TI ON CDE.IDTipoEmbarque = TI.IDTipoEmbarque"
		' WHERE 1 = 1 lets each optional filter be appended with a leading AND, however many
		' apply.
		LoSQL &= " WHERE 1 = 1"

		' For a Long, comparing with Nothing means comparing with 0, so IDCompania 0 lists the
		' rows of every company.
		If IDCompania <> Nothing Then
			LoSQL &= " AND CDE.IDCompania = " & IDCompania.ToString()
		End If

		' The key order is used when either sort value is unset or rejected by _OrdenValido. The
		' check is grouped as (A Or B) OrElse C, so _OrdenValido is not called when a value is
		' unset.
		If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(CampoOrdena, TipoOrdena) Then
			LoSQL &= " ORDER BY CDE.IDBodega,CDE.IDCompania,CDE.IDTipoEmbarque,Entidad,Campo"
		Else
			' After passing the check, CampoOrdena and TipoOrdena are appended as given, without
			' trimming.
			LoSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
		End If

		' Connection priority is Comando first, then Conexion, then the call with no connection
		' argument; _SeleccionaLlave, _SeleccionaBusca and _SeleccionaBuscaGeneral follow the same
		' order.
		If _EsTransaccion Then
			_Selecciona = LoConn.SeleccionaDB(LoSQL, "ConfiguracionDocumentoEmbarque", Comando)
		ElseIf _ConConexion Then
			_Selecciona = LoConn.SeleccionaDB(LoSQL, "ConfiguracionDocumentoEmbarque", Conexion)
		Else
			_Selecciona = LoConn.SeleccionaDB(LoSQL, "ConfiguracionDocumentoEmbarque")
		End If

		_Err = LoConn.Err
		_ErrorStr = LoConn.ErrorStr

	End Function

	''' -----------------------------------------------------------------------------
	''' Función	 : _SeleccionaLlave
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Es la función que selecciona registros por llave a la entidad ConfiguracionDocumentoEmbarque
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Function _SeleccionaLlave() As DataSet

		Dim LoConn As Object = TipoDB("strConnSQL")
		Dim LoSQL As String

		' vbNewLine only separates clauses. The statement matches on all five key columns and has
		' no ORDER BY.
		LoSQL = "SELECT CDE.IDBodega, B.Nombre AS NombreBodega, CDE.IDCompania, C.Nombre AS NombreCompania, CDE.IDTipoEmbarque, TI.Nombre AS NombreTipoEmbarque, " & vbNewLine _
			& " CDE.Entidad, CDE.Campo, CDE.Visible, CDE.Editable, CDE.Modificable, CDE.ValorDefault, CDE.Obligatorio" & vbNewLine _
			& " FROM ConfiguracionDocumentoEmbarque AS CDE INNER JOIN" & vbNewLine _
			& " BodegaCompania AS BC ON CDE.IDBodega = BC.IDBodega AND CDE.IDCompania = BC.IDCompania INNER JOIN" & vbNewLine _
			& " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN" & vbNewLine _
			& " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN" & vbNewLine _
			& " TipoEmbarque AS TI ON CDE.IDTipoEmbarque = TI.IDTipoEmbarque" & vbNewLine _
			& " WHERE CDE.IDBodega = " & IDBodega.ToString() & vbNewLine _
			& " AND CDE.IDCompania = " & IDCompania.ToString() & vbNewLine _
			& " AND CDE.IDTipoEmbarque = " & IDTipoEmbarque.ToString() & vbNewLine _
			& " AND Entidad = '" & _ComillaSQL(Entidad) & "'" & vbNewLine _
			& " AND Campo = '" & _ComillaSQL(Campo) & "'" & vbNewLine

		If _EsTransaccion Then
			_SeleccionaLlave = LoConn.SeleccionaDB(LoSQL, "ConfiguracionDocumentoEmbarque", Comando)
		ElseIf _ConConexion Then
			_SeleccionaLlave = LoConn.SeleccionaDB(LoSQL, "ConfiguracionDocumentoEmbarque", Conexion)
		Else
			_SeleccionaLlave = LoConn.SeleccionaDB(LoSQL, "ConfiguracionDocumentoEmbarque")
		End If

		_Err = LoConn.Err
		_ErrorStr = LoConn.ErrorStr

	End Function

	''' -----------------------------------------------------------------------------
	''' Función	 : _SeleccionaBusca
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Es la función que selecciona registros por búsqueda a la entidad ConfiguracionDocumentoEmbarque
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Function _SeleccionaBusca() As DataSet

		Dim LoConn As Object = TipoDB("strConnSQL")
		Dim LoSQL As String

		LoSQL = "SELECT CDE.IDBodega, B.Nombre AS NombreBodega, CDE.IDCompania, C.Nombre AS NombreCompania, CDE.IDTipoEmbarque, TI.Nombre AS NombreTipoEmbarque, "
		LoSQL &= " CDE.Entidad, CDE.Campo, CDE.Visible, CDE.Editable, CDE.Modificable, CDE.ValorDefault, CDE.Obligatorio"
		LoSQL &= " FROM ConfiguracionDocumentoEmbarque AS CDE INNER JOIN"
		LoSQL &= " BodegaCompania AS BC ON CDE.IDBodega = BC.IDBodega AND CDE.IDCompania = BC.IDCompania INNER JOIN"
		LoSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
		LoSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
		LoSQL &= " TipoEmbarque AS TI ON CDE.IDTipoEmbarque = TI.IDTipoEmbarque"
		LoSQL &= " WHERE 1 = 1"

		' The IDCompania property filter is added on top of any CampoBusca filter, so a search on
		' IDCompania for a different company returns no rows.
		If IDCompania <> Nothing Then
			LoSQL &= " AND CDE.IDCompania = " & IDCompania.ToString()
		End If

		'Recibe el valor que se va a buscar 
		Select Case CampoBusca
			' ID searches use Val, which reads leading digits and ignores the rest: Val("12x")
			' gives 12 and Val("abc") gives 0, so a non-numeric value searches for ID 0.
			Case "IDBodega"
				LoSQL &= " AND CDE.IDBodega = " & Val(ValorBusca)
			' Text searches are prefix matches: ValorBusca "Cen" becomes LIKE 'Cen%'. A CampoBusca
			' that matches no Case adds no filter and returns the whole listing.
			Case "Bodega"
				LoSQL &= " AND B.Nombre LIKE '" & _ComillaSQL(ValorBusca) & "%'"
			Case "IDCompania"
				LoSQL &= " AND CDE.IDCompania = " & Val(ValorBusca)
			Case "Compania"
				LoSQL &= " AND C.Nombre LIKE '" & _ComillaSQL(ValorBusca) & "%'"
			Case "IDTipoEmbarque"
				LoSQL &= " AND CDE.IDTipoEmbarque = " & Val(ValorBusca)
			Case "TipoEmbarque"
				LoSQL &= " AND TI.Nombre LIKE '" & _ComillaSQL(ValorBusca) & "%'"
			Case "Entidad"
				LoSQL &= " AND Entidad LIKE '" & _ComillaSQL(ValorBusca) & "%'"
			Case "Campo"
				LoSQL &= " AND Campo LIKE '" & _ComillaSQL(ValorBusca) & "%'"
			Case "Visible"
				LoSQL &= " AND Visible LIKE '" & _ComillaSQL(ValorBusca) & "%'"
			Case "Editable"
				LoSQL &= " AND Editable LIKE '" & _ComillaSQL(ValorBusca) & "%'"
			Case "Modificable"
				LoSQL &= " AND Modificable LIKE '" & _ComillaSQL(ValorBusca) & "%'"
			Case "ValorDefault"
				LoSQL &= " AND ValorDefault LIKE '" & _ComillaSQL(ValorBusca) & "%'"
			Case "Obligatorio"
				LoSQL &= " AND Obligatorio LIKE '" & _ComillaSQL(ValorBusca) & "%'"
		End Select

		If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(CampoOrdena, TipoOrdena) Then
			LoSQL &= " ORDER BY CDE.IDBodega,CDE.IDCompania,CDE.IDTipoEmbarque,Entidad,Campo"
		Else
			LoSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
		End If

		If _EsTransaccion Then
			_SeleccionaBusca = LoConn.SeleccionaDB(LoSQL, "ConfiguracionDocumentoEmbarque", Comando)
		ElseIf _ConConexion Then
			_SeleccionaBusca = LoConn.SeleccionaDB(LoSQL, "ConfiguracionDocumentoEmbarque", Conexion)
		Else
			_SeleccionaBusca = LoConn.SeleccionaDB(LoSQL, "ConfiguracionDocumentoEmbarque")
		End If

		_Err = LoConn.Err
		_ErrorStr = LoConn.ErrorStr

	End Function

	''' -----------------------------------------------------------------------------
	''' Función	 : _SeleccionaProceso
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Es la función que selecciona registros de la entidad ConfiguracionDocumentoEmbarque e inicializa las propiedades con estos valores
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Sub _SeleccionaProceso()

		Dim LoDT As DataTable
		Dim LoDS As DataSet

		' Reuses _SeleccionaLlave, so the key properties must already be set and the same
		' connection priority applies.
		LoDS = _SeleccionaLlave()
		' If the query itself failed, the properties are left unchanged and the error reported by
		' SeleccionaDB is kept.
		If Not _Err Then
			LoDT = LoDS.Tables(0)
			If LoDT.Rows.Count > 0 Then
				' Only the first row is read. The key properties are overwritten with the stored
				' values, and the Nombre fields are set only here.
				IDBodega = LoDT.Rows(0)("IDBodega")
				_NombreBodega = LoDT.Rows(0)("NombreBodega")
				IDCompania = LoDT.Rows(0)("IDCompania")
				_NombreCompania = LoDT.Rows(0)("NombreCompania")
				IDTipoEmbarque = LoDT.Rows(0)("IDTipoEmbarque")
				_NombreTipoEmbarque = LoDT.Rows(0)("NombreTipoEmbarque")
				Entidad = LoDT.Rows(0)("Entidad")
				Campo = LoDT.Rows(0)("Campo")
				Visible = LoDT.Rows(0)("Visible")
				Editable = LoDT.Rows(0)("Editable")
				Modificable = LoDT.Rows(0)("Modificable")
				' A NULL ValorDefault becomes Nothing rather than DBNull, which matches the write
				' rule that turns Nothing into NULL, so the value round-trips through Modifica.
				ValorDefault = IIf(LoDT.Rows(0).IsNull("ValorDefault"), Nothing, LoDT.Rows(0)("ValorDefault"))
				Obligatorio = LoDT.Rows(0)("Obligatorio")
			Else
				' A missing row is reported as an error whose message carries the three numeric
				' keys; Entidad and Campo are not included.
				_Err = True
				_ErrorStr = "Falta información en la entidad ConfiguracionDocumentoEmbarque para el IDBodega,IDCompania,IDTipoEmbarque "
				_ErrorStr &= IDBodega.ToString() & "," & IDCompania.ToString() & "," & IDTipoEmbarque.ToString()
			End If
		End If

		' LoDT is assigned only in the success branch and otherwise stays Nothing, which is why
		' each object is checked separately before disposal.
		If LoDS IsNot Nothing Then
			LoDS.Dispose()
			LoDS = Nothing
		End If

		If LoDT IsNot Nothing Then
			LoDT.Dispose()
			LoDT = Nothing
		End If

	End Sub

	''' -----------------------------------------------------------------------------
	''' Función	 : _SeleccionaBuscaGeneral
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Es la función que selecciona registros por búsqueda general a la entidad ConfiguracionDocumentoEmbarque
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Function _SeleccionaBuscaGeneral() As DataSet

		Dim LoConn As Object = TipoDB("strConnSQL")
		Dim LoSQL As String

		' Reads only the base table, so unlike the other selects it returns no Nombre columns and
		' keeps rows that lack a BodegaCompania or TipoEmbarque match.
		LoSQL = "SELECT IDBodega,IDCompania,IDTipoEmbarque,Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio"
		LoSQL &= " FROM ConfiguracionDocumentoEmbarque"
		LoSQL &= " WHERE 1 = 1"

		' Each filter is added only for a non-default value: 0 for the numeric IDs, and Nothing or
		' empty for the strings. Example: IDBodega 5 and Entidad "Embarque" with the rest unset
		' give WHERE 1 = 1 AND IDBodega = 5 AND Entidad = 'Embarque'.
		If IDBodega <> Nothing Then
			LoSQL &= " AND IDBodega = " & IDBodega.ToString()
		End If

		If IDCompania <> Nothing Then
			LoSQL &= " AND IDCompania = " & IDCompania.ToString()
		End If

		If IDTipoEmbarque <> Nothing Then
			LoSQL &= " AND IDTipoEmbarque = " & IDTipoEmbarque.ToString()
		End If

		If Entidad <> Nothing Then
			LoSQL &= " AND Entidad = '" & _ComillaSQL(Entidad) & "'"
		End If

		If Campo <> Nothing Then
			LoSQL &= " AND Campo = '" & _ComillaSQL(Campo) & "'"
		End If

		If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(CampoOrdena, TipoOrdena) Then
			' There are no joins and so no CDE alias here; a CampoOrdena such as CDE.Campo passes
			' _OrdenValido but names an alias this query lacks.
			LoSQL &= " ORDER BY IDBodega,IDCompania,IDTipoEmbarque,Entidad,Campo"
		Else
			LoSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
		End If


		If _EsTransaccion Then
			_SeleccionaBuscaGeneral = LoConn.SeleccionaDB(LoSQL, "ConfiguracionDocumentoEmbarque", Comando)
		ElseIf _ConConexion Then
			_SeleccionaBuscaGeneral = LoConn.SeleccionaDB(LoSQL, "ConfiguracionDocumentoEmbarque", Conexion)
		Else
			_SeleccionaBuscaGeneral = LoConn.SeleccionaDB(LoSQL, "ConfiguracionDocumentoEmbarque")
		End If

		_Err = LoConn.Err
		_ErrorStr = LoConn.ErrorStr

	End Function

	''' -----------------------------------------------------------------------------
	''' Función	 : _ComboSeleccion
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Regresa el campo por el que se realizará la ordenación o búsqueda
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

		Dim TextoCampo As TipoBusqueda

		' Option Strict Off allows the Integer to be assigned to the enum without a cast. A value
		' outside 0 to 10 matches no Case, and the function returns Nothing.
		TextoCampo = Seleccion
		Select Case TextoCampo
			' Each name returned here is also a Case label in _SeleccionaBusca. Compania and
			' IDCompania have no enum entry, so they cannot be chosen through this mapping.
			Case TipoBusqueda.IDBodega : _ComboSeleccion = "IDBodega"
			Case TipoBusqueda.Bodega : _ComboSeleccion = "Bodega"
			Case TipoBusqueda.IDTipoEmbarque : _ComboSeleccion = "IDTipoEmbarque"
			Case TipoBusqueda.TipoEmbarque : _ComboSeleccion = "TipoEmbarque"
			Case TipoBusqueda.Entidad : _ComboSeleccion = "Entidad"
			Case TipoBusqueda.Campo : _ComboSeleccion = "Campo"
			Case TipoBusqueda.Visible : _ComboSeleccion = "Visible"
			Case TipoBusqueda.Editable : _ComboSeleccion = "Editable"
			Case TipoBusqueda.Modificable : _ComboSeleccion = "Modificable"
			Case TipoBusqueda.ValorDefault : _ComboSeleccion = "ValorDefault"
			Case TipoBusqueda.Obligatorio : _ComboSeleccion = "Obligatorio"
		End Select

	End Function

	''' <summary>
	''' The public members below only forward to the private ones. Inputs travel through the
	''' properties set beforehand, and the outcome comes back through Err and ErrorStr.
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

	Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
		' This list is in the same order as TipoBusqueda, so the position chosen in the drop-down
		' maps back to the same name in _ComboSeleccion; the two must be changed together.
		_ComboBusqueda("IDBodega,Bodega,IDTipoEmbarque,TipoEmbarque,Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio", ddlBusqueda)
	End Sub

	Public Sub ComboEntidad(ByRef ddlEntidad As Object)
		' These two names are exactly the values that ComboCampo switches on.
		_ComboBusqueda("Embarque,DetalleEmbarque", ddlEntidad)
	End Sub


	''' <summary>
	''' Fills ddlCampo with the field names for the entity chosen in ddlEntidad; any other
	''' selection, including none, leaves ddlCampo as it was.
	''' </summary>
	Public Sub ComboCampo(ByVal ddlEntidad As Web.UI.WebControls.DropDownList, ByRef ddlCampo As Object)
		Dim LsLista As String = ddlEntidad.SelectedValue
		Select Case LsLista
			Case "Embarque"
				_ComboBusqueda("FechaSurtido,FechaEntrega,Observacion,Nota1,Nota2", ddlCampo)
				Exit Sub
			Case "DetalleEmbarque"
				LsLista = "CargaPiso,CargaCamion,AplicaSurtidoConsolidado,CierraEmbarqueAutomatico,"
				LsLista &= "IDTipoAgrupacion, IDTipoSecuenciaCarga,"
				LsLista &= "FactorPeso,FactorVolumen,MultipleAnden,Placas,NumeroEconomico,Observacion,Nota1,Nota2,LiberaTareasSecuencias"
				_ComboBusqueda(LsLista, ddlCampo)
				Exit Sub
		End Select
	End Sub

	Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
		Return _ComboSeleccion(Seleccion)
	End Function

	''' <summary>
	''' Looks up one stored ValorDefault through a fresh instance. No Comando or Conexion is set on
	''' it, so the read always takes the default connection, outside any transaction the caller
	''' holds.
	''' </summary>
	Public Shared Function readValorDefault(ByVal _IDBodega As Long,
											ByVal _IDCompania As Long,
											ByVal _TipoEmbarque As Integer,
											ByVal _Entidad As String,
											ByVal _Campo As String) As String

		Dim lo_TipoEmbarque As ConfiguracionDocumentoEmbarque_Class
		lo_TipoEmbarque = New ConfiguracionDocumentoEmbarque_Class
		lo_TipoEmbarque.IDBodega = _IDBodega
		lo_TipoEmbarque.IDCompania = _IDCompania
		lo_TipoEmbarque.IDTipoEmbarque = _TipoEmbarque
		lo_TipoEmbarque.Entidad = _Entidad
		lo_TipoEmbarque.Campo = _Campo
		lo_TipoEmbarque.SeleccionaProceso()

		' Nothing is returned for a query error, for a missing row and for a stored NULL (which by
		' the write rule also covers an empty default), and the caller cannot tell these cases
		' apart.
		If Not lo_TipoEmbarque.Err Then
			Return lo_TipoEmbarque.ValorDefault
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' Values 0 to 10 are positions in the ComboBusqueda list, so reordering or inserting members
	''' shifts which field a selection means.
	''' </summary>
	Private Enum TipoBusqueda As Integer
		IDBodega = 0
		Bodega = 1
		IDTipoEmbarque = 2
		TipoEmbarque = 3
		Entidad = 4
		Campo = 5
		Visible = 6
		Editable = 7
		Modificable = 8
		ValorDefault = 9
		Obligatorio = 10
	End Enum

End Class
