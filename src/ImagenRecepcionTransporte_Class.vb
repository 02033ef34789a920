' Reads and writes rows of the ImagenRecepcionTransporte table, which pairs a reception-transport
' ID with an image ID plus server, directory, timestamp and note values. Each public method
' forwards to a private worker that builds one SQL string, runs it through the object returned by
' TipoDB("strConnSQL"), then copies that object's Err and ErrorStr into _Err and _ErrorStr instead
' of raising. Callers set the key and data properties first, call the operation, then inspect
' those error fields. Searches depend on CampoBusca holding a value produced by ComboSeleccion,
' and listing order comes from CampoOrdena and TipoOrdena.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Math
Public Class ImagenRecepcionTransporte_Class
    Inherits ImagenGenerica_Class
    ''' <summary>
    ''' Text half of the composite key; it is always written into SQL inside single quotes with
    ''' embedded quotes doubled.
    ''' </summary>
    Private _IDRecepcionTransporte As String





    Property IDRecepcionTransporte() As String
        Get
            Return _IDRecepcionTransporte
        End Get
        Set(ByVal Value As String)
            _IDRecepcionTransporte = Value
        End Set
    End Property


    ''' <summary>
    ''' Implicit values 0 and 1; these are the integers ComboSeleccion expects.
    ''' </summary>
    Private Enum TipoBusqueda
        IDRecepcionTransporte
        IDImagen
    End Enum

    Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Text fields have quotes doubled, so an Observacion of O'Neil becomes 'O''Neil'; numeric IDs
    ''' go in unquoted via ToString and the date goes through FormateaFechaHora.
    ''' </summary>
    Private Sub _Agrega()
        Dim db As Object
        db = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "INSERT INTO ImagenRecepcionTransporte(IDRecepcionTransporte, IDImagen, IDServidor,"
        strSQL += " IDDirectorioArchivo, FechaHora, Observacion)"
        strSQL += " VALUES ('" & Replace(IDRecepcionTransporte, "'", "''") & "',"
        strSQL += IDImagen.ToString & ","
        strSQL += IDServidor.ToString & ","
        strSQL += IDDirectorioArchivo.ToString & ","
        strSQL += FormateaFechaHora(FechaHora) & ",'" & Replace(Observacion, "'", "''") & "')"
        strSQL = db.EjecutaDB(strSQL)
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub


    ''' <summary>
    ''' Matches on both key parts, so other images of the same reception are left in place.
    ''' </summary>
    Private Sub _Elimina()
        Dim db As Object
        db = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "DELETE FROM ImagenRecepcionTransporte"
        strSQL += " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
        strSQL += " AND IDImagen = " & IDImagen.ToString
        strSQL = db.EjecutaDB(strSQL)
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub


    ''' <summary>
    ''' Key columns appear only in the WHERE clause, so this cannot move an image to another
    ''' reception; that needs Elimina followed by Agrega.
    ''' </summary>
    Private Sub _Modifica()
        Dim db As Object
        db = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "UPDATE ImagenRecepcionTransporte"
        strSQL += " SET IDServidor       = " & IDServidor.ToString & ","
        strSQL += " IDDirectorioArchivo  = " & IDDirectorioArchivo.ToString & ","
        strSQL += " FechaHora            = " & FormateaFechaHora(FechaHora) & ","
        strSQL += " Observacion          = '" & Replace(Observacion, "'", "''") & "'"
        strSQL += " WHERE IDRecepcionTransporte      = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
        strSQL += " AND IDImagen = " & IDImagen.ToString
        strSQL = db.EjecutaDB(strSQL)
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub


    ''' <summary>
    ''' Returns every row with no filter, sorted by the clause _Orden builds.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim db As Object
        db = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "SELECT IDRecepcionTransporte, IDImagen, IDServidor, IDDirectorioArchivo,"
        strSQL += " FechaHora, Observacion"
        strSQL += " FROM ImagenRecepcionTransporte"
        strSQL += " ORDER BY " & _Orden()
        Dim ds As DataSet
        ds = db.SeleccionaDB(strSQL, "ImagenRecepcionTransporte")
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return ds
    End Function

    ''' <summary>
    ''' Uses the same two-column key as Elimina and Modifica, so it reads back what those would
    ''' touch.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim db As Object
        db = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "SELECT IDRecepcionTransporte, IDImagen, IDServidor, IDDirectorioArchivo,"
        strSQL += " FechaHora, Observacion"
        strSQL += " FROM ImagenRecepcionTransporte"
        strSQL += " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
        strSQL += " AND IDImagen = " & IDImagen.ToString
        Dim ds As DataSet
        ds = db.SeleccionaDB(strSQL, "ImagenRecepcionTransporte")
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return ds
    End Function


    ''' <summary>
    ''' A CampoBusca of "IDRecepcionTransporte" does a prefix LIKE, and "ImagenRecepcionTransporte"
    ''' does an exact IDImagen match, where ValorBusca "12abc" yields 12 and "abc" yields 0. Any
    ''' other value adds no WHERE and returns all rows.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim db As Object
        db = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "SELECT IDRecepcionTransporte, IDImagen, IDServidor, IDDirectorioArchivo,"
        strSQL += " FechaHora, Observacion"
        strSQL += " FROM ImagenRecepcionTransporte"
        Select Case CampoBusca
            Case "IDRecepcionTransporte"
                strSQL += " WHERE IDRecepcionTransporte LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "ImagenRecepcionTransporte"
                strSQL += " WHERE IDImagen = " & CLng(Val(ValorBusca)).ToString
        End Select
        strSQL += " ORDER BY " & _Orden()
        Dim ds As DataSet
        ds = db.SeleccionaDB(strSQL, "ImagenRecepcionTransporte")
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return ds
    End Function


    ''' <summary>
    ''' Only a listed column name can reach ORDER BY, matched without regard to case, so CampoOrdena
    ''' " fechahora " with TipoOrdena "desc" gives "FechaHora DESC". Empty or unknown input falls
    ''' back to "IDRecepcionTransporte ASC", and "" &amp; turns Nothing into "".
    ''' </summary>
    Private Function _Orden() As String
        Dim campo As String = Trim("" & CampoOrdena)
        Dim columnas() As String = {"IDRecepcionTransporte", "IDImagen", "IDServidor", "IDDirectorioArchivo", "FechaHora", "Observacion"}
        Dim columna As String = "IDRecepcionTransporte"
        For Each c As String In columnas
            If String.Compare(c, campo, True) = 0 Then columna = c
        Next
        Dim direccion As String = "ASC"
        If String.Compare(Trim("" & TipoOrdena), "DESC", True) = 0 Then direccion = "DESC"
        Return columna & " " & direccion
    End Function


    ''' <summary>
    ''' Returns the exact strings _SeleccionaBusca switches on, so 1 gives
    ''' "ImagenRecepcionTransporte". Any other number returns Nothing, which leaves the search
    ''' unfiltered.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDRecepcionTransporte
                _ComboSeleccion = "IDRecepcionTransporte"
            Case TipoBusqueda.IDImagen
                _ComboSeleccion = "ImagenRecepcionTransporte"
        End Select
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

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    ''' <summary>
    ''' Hands the table name to the shared _ComboBusqueda helper, which fills the passed dropdown.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("ImagenRecepcionTransporte", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
End Class
