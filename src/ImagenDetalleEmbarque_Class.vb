' Manages rows of the ImagenEmbarque table, each linking an image to a shipment detail through the
' key IDEmbarque, IDDetalleEmbarque and IDImagen. Each private method builds one SQL statement
' from the instance's current property values, runs it through the object from
' TipoDB("strConnSQL"), and copies Err and ErrorStr into _Err and _ErrorStr. Public methods
' forward to these private methods unchanged. Callers set the key properties, plus the image
' columns for inserts and updates, before calling. None of these methods passes a transaction
' command.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Public Class ImagenDetalleEmbarque_Class
    Inherits ImagenGenerica_Class

    ''' <summary>
    ''' Values are 0 to 2 in declaration order; _ComboSeleccion turns 1 and 2 back into the field
    ''' names IDEmbarque and IDImagen.
    ''' </summary>
    Private Enum TipoBusqueda
        IDDetalleEmbarque
        IDEmbarque
        IDImagen
    End Enum

    Private _IDDetalleEmbarque As Integer
    Private _IDEmbarque As String
    Public Property IDEmbarque() As String
        Get
            Return Me._IDEmbarque
        End Get
        Set(ByVal value As String)
            Me._IDEmbarque = value
        End Set
    End Property

    Public Property IDDetalleEmbarque() As Integer
        Get
            Return Me._IDDetalleEmbarque
        End Get
        Set(ByVal value As Integer)
            Me._IDDetalleEmbarque = value
        End Set
    End Property

    ''' <summary>
    ''' Inserts one row from the current property values. Text columns are quoted with single quotes
    ''' doubled, numbers are added through ToString, and FechaHora goes through FormateaFechaHora.
    ''' For example, IDEmbarque E1, IDDetalleEmbarque 3 and IDImagen 10 give VALUES ('E1',3,10,...
    ''' </summary>
    Private Sub _Agrega()
        Dim objBD As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO ImagenEmbarque(IDEmbarque, IDDetalleEmbarque, IDImagen, IDServidor,"
        strSQL = strSQL & " IDDirectorioArchivo, FechaHora, Observacion)"
        strSQL = strSQL & " VALUES ('" & Replace(IDEmbarque, "'", "''") & "'," & IDDetalleEmbarque.ToString & ","
        strSQL = strSQL & IDImagen.ToString & "," & IDServidor.ToString & ","
        strSQL = strSQL & IDDirectorioArchivo.ToString & ","
        strSQL = strSQL & FormateaFechaHora(FechaHora) & ",'"
        strSQL = strSQL & Replace(Observacion, "'", "''") & "')"

        objBD.EjecutaDB(strSQL)
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by the full three-part key, so only the row for that exact shipment, detail and
    ''' image is removed.
    ''' </summary>
    Private Sub _Elimina()
        Dim objBD As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM ImagenEmbarque"
        strSQL = strSQL & " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        strSQL = strSQL & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        strSQL = strSQL & " AND IDImagen = " & IDImagen.ToString


        objBD.EjecutaDB(strSQL)
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr
    End Sub

    ''' <summary>
    ''' Rewrites only the non-key columns. The three key properties pick the row and are never
    ''' changed here, so moving an image to another detail takes Elimina followed by Agrega.
    ''' </summary>
    Private Sub _Modifica()
        Dim objBD As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE ImagenEmbarque"
        strSQL = strSQL & " SET IDServidor       = " & IDServidor.ToString & ","
        strSQL = strSQL & " IDDirectorioArchivo  = " & IDDirectorioArchivo.ToString & ","
        strSQL = strSQL & " FechaHora            = " & FormateaFechaHora(FechaHora) & ","
        strSQL = strSQL & " Observacion          = '" & Replace(Observacion, "'", "''") & "'"
        strSQL = strSQL & " WHERE IDDetalleEmbarque     = " & IDDetalleEmbarque.ToString
        strSQL = strSQL & " AND IDEmbarque       = '" & Replace(IDEmbarque, "'", "''") & "'"
        strSQL = strSQL & " AND IDImagen = " & IDImagen.ToString

        objBD.EjecutaDB(strSQL)
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns every row. CampoOrdena and TipoOrdena are placed into ORDER BY as they stand, so
    ''' they must hold a column name and a direction such as ASC or DESC.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objBD As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim objDataSet As DataSet

        strSQL = "SELECT IDDetalleEmbarque, IDEmbarque, IDImagen, IDServidor, IDDirectorioArchivo,"
        strSQL = strSQL & " FechaHora, Observacion"
        strSQL = strSQL & " FROM ImagenEmbarque"
        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        objDataSet = objBD.SeleccionaDB(strSQL, "ImagenEmbarque")
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr
        Return objDataSet
    End Function

    ''' <summary>
    ''' Reads the row that matches the full key; an empty table in the returned DataSet means no
    ''' such row exists.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objBD As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim objDataSet As DataSet

        strSQL = "SELECT IDDetalleEmbarque, IDEmbarque, IDImagen, IDServidor, IDDirectorioArchivo,"
        strSQL = strSQL & " FechaHora, Observacion"
        strSQL = strSQL & " FROM ImagenEmbarque"
        strSQL = strSQL & " WHERE IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        strSQL = strSQL & " AND IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        strSQL = strSQL & " AND IDImagen = " & IDImagen.ToString

        objDataSet = objBD.SeleccionaDB(strSQL, "ImagenEmbarque")
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr
        Return objDataSet
    End Function


    ''' <summary>
    ''' CampoBusca picks the filter. IDEmbarque does a prefix match, so ValorBusca EMB finds EMB001,
    ''' while IDImagen needs an exact match against the quoted value. Any other CampoBusca adds no
    ''' WHERE clause and returns all rows.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim objBD As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim objDataSet As DataSet

        strSQL = "SELECT IDDetalleEmbarque, IDEmbarque, IDImagen, IDServidor, IDDirectorioArchivo,"
        strSQL = strSQL & " FechaHora, Observacion"
        strSQL = strSQL & " FROM ImagenEmbarque"
        Select Case CampoBusca
            Case "IDEmbarque"
                strSQL = strSQL & " WHERE IDEmbarque LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDImagen"
                strSQL = strSQL & " WHERE IDImagen = '" & Replace(ValorBusca, "'", "''") & "'"
        End Select
        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        objDataSet = objBD.SeleccionaDB(strSQL, "ImagenEmbarque")
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr
        Return objDataSet
    End Function

    ''' <summary>
    ''' Turns a drop-down index back into a field name for CampoBusca: 1 gives IDEmbarque and 2
    ''' gives IDImagen.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim Resultado As String

        Select Case Seleccion
            Case TipoBusqueda.IDEmbarque
                Resultado = TipoBusqueda.IDEmbarque.ToString
            Case TipoBusqueda.IDImagen
                Resultado = TipoBusqueda.IDImagen.ToString
        End Select

        Return Resultado
    End Function

    ''' <summary>
    ''' These public members forward unchanged to the private underscore methods above.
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

    ''' <summary>
    ''' Passes the table name ImagenEmbarque, rather than a list of field names, to _ComboBusqueda.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("ImagenEmbarque", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

End Class
