' Drives the data-access classes directly with SQL and checks what they return: EjecutaQuery's
' affected-row count as text, ObtienePrimerDato's first value as text, DataSets from SeleccionaDB
' and ObtienConsulta, commit and rollback, and errors reported in Err and ErrorStr instead of
' thrown. Each test returns at once when EnOtroDominio() is True. The tests that write use
' TipoAnden keys 9001 to 9005 and call Limpia first, so rows left by a failed run do not break
' their inserts.
Imports System.Data.SqlClient
Imports Xunit

' The program's data-access classes against the SQL Server stand-in (database LORSANIX from db/).
Public Class DatosTests
    Inherits PruebaEnSitio

    Private Const Prueba As Integer = 9001

    Private Sub Limpia()
        ' The range 9001 to 9010 covers every key these tests insert.
        Call New DBNew_Class().EjecutaQuery("Delete From TipoAnden Where IDTipoAnden Between 9001 And 9010")
    End Sub

    <Fact>
    Public Sub DBNewInsertaActualizaBorraYCuenta()
        If EnOtroDominio() Then Return
        Limpia()
        Dim DB As New DBNew_Class
        Assert.Equal("1", DB.EjecutaQuery("Insert Into TipoAnden (IDTipoAnden, Nombre) Values (9001, 'Rampa')"))
        Assert.Equal("1", DB.EjecutaQuery("Update TipoAnden Set Nombre = Nombre + ' norte' Where IDTipoAnden = 9001"))
        Assert.Equal("Rampa norte", DB.ObtienePrimerDato("Select Nombre From TipoAnden (NOLOCK) Where IDTipoAnden = 9001"))
        Assert.Equal("1", DB.EjecutaQuery("Delete TipoAnden Where IDTipoAnden = 9001"))
        ' A second delete of the same row finds nothing and returns "0", not an error.
        Assert.Equal("0", DB.EjecutaQuery("Delete TipoAnden Where IDTipoAnden = 9001"))
    End Sub

    <Fact>
    Public Sub DataSetConNombresDeSqlServer()
        If EnOtroDominio() Then Return
        ' The alias names the first column and the third is an unnamed expression. The second
        ' argument names the DataTable, and the first column keeps the integer type of
        ' IDTipoAnden.
        Dim DS As DataSet = New DBSql_Class("strConnSQL").SeleccionaDB(
            "Select Top 1 IDTipoAnden As Clave, Nombre, ISNULL(IDClaseTipoAnden, '') From TipoAnden Order By IDTipoAnden", "Tipos")
        Dim Tabla As DataTable = DS.Tables("Tipos")
        Assert.Equal("Clave", Tabla.Columns(0).ColumnName)
        Assert.Equal("Nombre", Tabla.Columns(1).ColumnName)
        Assert.Equal(1, Tabla.Rows.Count)
        Assert.Equal(GetType(Integer), Tabla.Columns(0).DataType)
    End Sub

    <Fact>
    Public Sub TransaccionConfirmadaYRevertida()
        If EnOtroDominio() Then Return
        Limpia()
        Dim T1 As New DBSQLTransaccion_Class("strConnSQL")
        T1.cmd.CommandText = "Insert Into TipoAnden (IDTipoAnden, Nombre) Values (9002, 'Confirmada')"
        T1.cmd.ExecuteNonQuery()
        T1.commit()
        Dim T2 As New DBSQLTransaccion_Class("strConnSQL")
        T2.cmd.CommandText = "Insert Into TipoAnden (IDTipoAnden, Nombre) Values (9003, 'Revertida')"
        T2.cmd.ExecuteNonQuery()
        T2.rollback()
        Dim DB As New DBNew_Class
        ' A separate DBNew_Class reads the table, so only the committed insert of 9002 is seen;
        ' 9003 was rolled back.
        Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From TipoAnden Where IDTipoAnden = 9002"))
        Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From TipoAnden Where IDTipoAnden = 9003"))
    End Sub

    <Fact>
    Public Sub ErrorDeSqlSeReportaEnErr()
        If EnOtroDominio() Then Return
        Dim DB As New DBSql_Class("strConnSQL")
        ' A bad statement does not throw: Err is set and ErrorStr carries the database's message,
        ' which is expected in Spanish.
        DB.EjecutaDB("Insert Into TablaQueNoExiste (X) Values (1)")
        Assert.True(DB.Err)
        Assert.StartsWith("El objeto no existe", DB.ErrorStr)
        Dim WS As New DBNew_ClassWS
        WS.EjecutaQuery("Update TablaQueNoExiste Set X = 1")
        Assert.True(WS.Err)
    End Sub

    <Fact>
    Public Sub ConsultaDelServicioConFechasDelPrograma()
        If EnOtroDominio() Then Return
        ' Dates as General_Module.FormateaFechaHora writes them ('yyyyMMdd HH:mm:ss') and day-first ones.
        Dim WS As New DBNew_ClassWS
        ' From the 1st at 10:00 to the 5th at midnight, DateDiff counts 4 day boundaries; the hour
        ' does not count.
        WS.ObtienePrimerUltimoDato("Select DateDiff(day, '20240301 10:00:00', Convert(datetime, '05/03/2024', 103))")
        Assert.False(WS.Err, WS.ErrorStr)
        Assert.Equal("4", WS.PrimerValorConsulta)
    End Sub

    <Fact>
    Public Sub TopEnSubconsultaYUpdateConJoin()
        If EnOtroDominio() Then Return
        Limpia()
        Dim DB As New DBNew_Class
        DB.EjecutaQuery("Insert Into TipoAnden (IDTipoAnden, IDClaseTipoAnden, Nombre) Values (9004, 2, 'A')")
        DB.EjecutaQuery("Insert Into TipoAnden (IDTipoAnden, IDClaseTipoAnden, Nombre) Values (9005, 2, 'B')")
        ' Top 1 ordered descending picks only 9005, so one row is updated and 9004 keeps 'A'.
        Assert.Equal("1", DB.EjecutaQuery("Update T Set T.Nombre = C.Nombre From TipoAnden T Inner Join ClaseTipoAnden C On C.IDClaseTipoAnden = T.IDClaseTipoAnden " &
                                          "Where T.IDTipoAnden In (Select Top 1 IDTipoAnden From TipoAnden Where IDTipoAnden Between 9004 And 9005 Order By IDTipoAnden Desc)"))
        Assert.Equal("Clase Tipo Anden 2", DB.ObtienePrimerDato("Select Nombre From TipoAnden Where IDTipoAnden = 9005"))
        Assert.Equal("A", DB.ObtienePrimerDato("Select Nombre From TipoAnden Where IDTipoAnden = 9004"))
        Limpia()
    End Sub

    <Fact>
    Public Sub LoteConDosResultados()
        If EnOtroDominio() Then Return
        ' The loop runs three times, so @n is 3 and the If takes its first Select. The batch's two
        ' result sets become the DataSet's two tables, in order.
        Dim DS As DataSet = New DBNew_Class().ObtienConsulta(
            "Declare @n int Set @n = 0 While @n < 3 Begin Set @n = @n + 1 End " &
            "If @n = 3 Select @n As Vueltas Else Select 0 As Vueltas " &
            "Select IsNull(Null, 'x') + '-' + Convert(varchar(10), @n) As Texto")
        Assert.Equal(2, DS.Tables.Count)
        Assert.Equal("3", DS.Tables(0).Rows(0)("Vueltas").ToString())
        Assert.Equal("x-3", DS.Tables(1).Rows(0)("Texto").ToString())
    End Sub
End Class
