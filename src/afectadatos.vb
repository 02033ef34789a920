' Shared helpers that run SQL text against a connection string: one executes a statement, one
' reads a single scalar into the caller's variable, one copies a named field of the first row into
' it, and one returns a filled DataSet. Each call creates its own connection.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.HttpServerUtility

Public Class afectadatos

    Public Shared Sub afectar(ByVal ds As String, ByRef com As String)
        Dim conexion As New SqlConnection(ds)
        ' Opened before the Try block, so a failed Open leaves nothing for Finally to close.
        conexion.Open()
        Try
            Dim commando As New SqlCommand
            commando.Connection = conexion
            commando.CommandText = com
            commando.ExecuteReader()
        Finally
            conexion.Close()
        End Try
    End Sub
    Public Shared Sub Seleccionar(ByVal ds As String, ByRef com As String, ByRef control As Object)
        Dim conexion As New SqlConnection(ds)
        conexion.Open()
        Dim commando As New SqlCommand(com, conexion)
        ' ExecuteScalar yields the first column of the first row. Because control is ByRef, the
        ' caller's variable is replaced with that value as a String (empty when there are no rows).
        control = Convert.ToString(commando.ExecuteScalar)
        conexion.Close()
    End Sub
    Public Shared Sub carga(ByVal dss As String, ByRef consulta As String, ByRef tabla As String, ByRef campo As String, ByRef control As Object)
        Dim conexion As New SqlConnection(dss)
        Dim da As New SqlDataAdapter(consulta, conexion)
        Dim ds As New DataSet
        da.Fill(ds, tabla)
        ' With no rows, control keeps its previous value.
        If ds.Tables(0).Rows.Count > 0 Then
            ' A database null in campo becomes an empty string.
            control = ds.Tables(0).Rows(0).Item(campo).ToString
        End If
    End Sub
    Public Shared Function llenaDataset(ByVal dss As String, ByVal consulta As String) As DataSet
        Dim conexion As New SqlConnection(dss)
        Dim da As New SqlDataAdapter(consulta, conexion)
        Dim ds As New DataSet
        da.Fill(ds)
        Return ds

    End Function
End Class
