' Web page whose button handlers run one-off maintenance against the inventory database: capping
' assigned stock, renaming or merging product keys from the CambioClaves queue, deleting a product
' with its dependent rows, a trial task delete, and memory checks. Each database handler creates a
' DBSQLTransaccion_Class, binds parameters once on its cmd, and then reuses that command by
' swapping CommandText, so the statements in one unit share the same parameter values and the same
' transaction. Work is committed only after the last statement, and an exception rolls the whole
' unit back. The queue-driven handlers open a fresh transaction for each CambioClaves row, so one
' failing row does not undo the others. CambioClaves.Estado carries state between clicks: rows
' with 1 are read, a handled row is set to 2 or 4, and a failed row stays at 1 because the
' rollback also undoes its status change.
Partial Class cvg_TestForm
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs on Init, which comes before Load and before any of the click events below fire on a
    ''' postback.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Left empty, so nothing here resets the controls on postback, and the text boxes still hold
    ''' what the user typed when the click handlers read them.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub

    ''' <summary>
    ''' Recalculates InventarioBodega.Asignado for a single fixed warehouse and company from the
    ''' totals in the view vDiferenciaAsignado, in one transaction, and shows the affected row count
    ''' in TextBox2.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Created before the Try block so that the Catch and Finally blocks can reach the same
        ' transaction object.
        Dim sql As New DBSQLTransaccion_Class
        Try
            Dim strSQL As String
            ' The inner query sums assigned and shipped quantities per product and quality state,
            ' and HAVING keeps only groups where they differ. Each matching row gets Asignado
            ' minus that difference, capped at Inventario. Example: Asignado 50, Diferencia 10,
            ' Inventario 30 gives 40, which exceeds 30, so 30 is stored. Asignado 20, Diferencia
            ' -5, Inventario 30 gives 25, which is stored.
            strSQL = "Update InventarioBodega Set Asignado = Case WHEN (Asignado - B.Diferencia) > Inventario " + _
                                                                "Then Inventario " + _
                                                                "ELSE (Asignado - B.Diferencia) " + _
                                                            "END " + _
                                                        "From    InventarioBodega A " + _
                                                                "Inner Join ( " + _
                                                                            "     SELECT IDBodega,IDCompania,IDProducto,NombreProducto,IDEstadoCalidad,NombreEstadoCalidad, " + _
                                                                                      "      Sum(CantidadAsignado) CantidadAsignado, Sum(CantidadDetalleSalida) CantidadDetalleSalida, " + _
                                                                                      "      Sum(CantidadAsignado) - Sum(CantidadDetalleSalida) Diferencia " + _
                                                                            "   FROM vDiferenciaAsignado " + _
                                                                            "   WHERE IDBodega = 10001 " + _
                                                                              "      AND IDCompania = 1 " + _
                                                                            "   GROUP BY IDBodega,IDCompania,IDProducto,NombreProducto,IDEstadoCalidad,NombreEstadoCalidad " + _
                                                                            "   HAVING sum(CantidadAsignado) - sum(CantidadDetalleSalida) <> 0 " + _
                                                                           ") B on A.IDBodega = B.IDBodega and                                                                          A.IDCompania = B.IDCompania and                                                                          A.IDProducto = B.IDProducto and A.IDEstadoCalidad = B.IDEstadoCalidad "
            sql.cmd.CommandText = strSQL
            Dim ctaReg As Double
            ' ExecuteNonQuery returns the number of InventarioBodega rows the UPDATE...FROM
            ' touched. Groups that net to zero never reach the join, so their rows are not
            ' counted.
            ctaReg = sql.cmd.ExecuteNonQuery
            sql.commit()
            TextBox2.Text = ctaReg & " Registro(s)"
        Catch ex As Exception
            ' Any failure undoes the update. The exception text is dropped, and only a fixed
            ' message is shown.
            sql.rollback()
            TextBox2.Text = "Error en el proceso"
        Finally
            ' Finally releases the transaction object on both the commit path and the rollback
            ' path.
            sql.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Works through the CambioClaves rows with Estado 1. For each one it copies the Producto row
    ''' from the old key (Producto) to the new key (Nuevo), repoints every listed table from the old
    ''' key to the new one, and marks the queue row with Estado 2. The old Producto row is not
    ''' deleted here. At most the number typed in TextBox3 of rows are attempted.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim cld As New DBSql_Class
        ' The queue is read through a separate DBSql_Class, outside any transaction opened below.
        ' This lookup runs even when the numeric check that follows exits early.
        Dim dtCld As DataTable = cld.SeleccionaDB("Select Producto, Nuevo From CambioClaves Where Estado = 1", "CambioClaves").Tables("CambioClaves")

        Dim sql As DBSQLTransaccion_Class
        Dim i As Double

        ' The limit must be numeric because CDbl(TextBox3.Text) is evaluated after every row. A
        ' blank or non-numeric entry stops the handler before any row is touched.
        If Not IsNumeric(TextBox3.Text) Then Exit Sub
        For Each rioDTCliente As DataRow In dtCld.Rows
            Try
                ' A new transaction for each queue row, so a rollback undoes only this row's
                ' changes and leaves rows that were already committed in place.
                sql = New DBSQLTransaccion_Class
                ' Both parameters are bound once and stay on cmd for every statement in this
                ' iteration. Statements that reference only @Producto still carry @Nuevo without
                ' harm.
                sql.cmd.Parameters.AddWithValue("@Producto", rioDTCliente("Producto"))
                sql.cmd.Parameters.AddWithValue("@Nuevo", rioDTCliente("Nuevo"))

                ' INSERT...SELECT clones the old product row with the new key in IDProducto and
                ' every other listed column copied unchanged. If no row has the old key, zero rows
                ' are inserted and the updates below still run.
                sql.cmd.CommandText = "Insert Into Producto " + _
                                 "Select  IDCompania, @Nuevo as IDProducto, IDTipoProducto, IDDivisionProducto, IDGrupoProducto, IDFamiliaProducto, " + _
                                         "IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDRotacionABC, IDUnidadCubicacion, Nombre, " + _
                                         "Peso, Largo, Ancho, Alto, Volumen, CostoUnitario, CostoAlmacen, PesoPieza, LargoPieza, AnchoPieza, AltoPieza, " + _
                                         "VolumenPieza, UPC128, EAN13, DUN14, SeEmpaca, Etiqueta, Leyenda, Observacion, Nota1, Nota2 " + _
                                 "From Producto " + _
                                 "Where idproducto = @Producto"
                Dim res As Double = sql.cmd.ExecuteNonQuery

                ' Chr(9) is a tab, which SQL Server treats as ordinary whitespace, so this text
                ' runs as "Update Armado set idproducto = @Nuevo where ...".
                sql.cmd.CommandText = "Update" + Chr(9) + "Armado" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "ConfiguracionInventario" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "ConfiguracionSurtidoPC" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "ConfiguracionProducto" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "Conjunto" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "ConversionProducto" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "CriterioSurtido" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "CriterioSurtidoAux" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "CriterioEmpaque" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "CriterioAlmacenaje" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "CuentaInventario" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "DetalleAsignaExistencia" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "DetalleOrdenPresurtido" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "DetalleTareaSurtido" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "DetalleTareaResurtido" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "Fila" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "HistTransDetalleSalida" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "ImagenProducto" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "InventarioInicial" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "kardexsalida" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "kardexingreso" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "KardexAjuste" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "Kardex" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "Lote" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "PasilloSurtido" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                ' ProductoSustituto refers to a product from two columns, so it takes two updates:
                ' this one moves the base side and the next moves the substitute side.
                sql.cmd.CommandText = "Update" + Chr(9) + "ProductoSustituto " + Chr(9) + "set IDProductoBase = @Nuevo " + _
                                      "where IDProductoBase = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "ProductoSustituto " + Chr(9) + "set IDProductoSustituto = @Nuevo " + _
                                      "where IDProductoSustituto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "RegistroSurtido" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "TransConjunto" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "TransDetalleIngreso" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "HistTransConjunto" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "InventarioBodega" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "DetalleIngreso" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Update" + Chr(9) + "HistTransDetalleIngreso" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "DetalleSalida" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "DocumentoSalida" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "TransDocumentoSalida" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "TransDetalleSalida" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                sql.cmd.CommandText = "Update" + Chr(9) + "HistTransDocumentoSalida" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
                res = sql.cmd.ExecuteNonQuery

                ' The queue row is marked inside the same transaction as the key changes, so it
                ' reads 2 only if every statement above succeeded and the commit goes through.
                sql.cmd.CommandText = "Update" + Chr(9) + "CambioClaves" + Chr(9) + "set Estado = 2 where producto = @Producto"
                res = sql.cmd.ExecuteNonQuery


                ' One commit per row, so rows that finished earlier stay committed even if a later
                ' row fails.
                sql.commit()
            Catch ex As Exception
                ' The failed row's Estado stays at 1, so the next click picks it up again. No
                ' message is shown for it.
                sql.rollback()
            Finally
                ' The counter sits in Finally, so it counts every attempted row, failed or not.
                i += 1
            End Try
            ' The limit is checked after each row is processed. TextBox3 = "2" stops after two
            ' rows. "0" still processes one row, because i is already 1 when it is first compared.
            If i >= CDbl(TextBox3.Text) Then
                Exit For
            End If
        Next
        ' With an empty queue the loop never runs and sql stays Nothing, which is why it is
        ' checked before Dispose.
        If sql IsNot Nothing Then sql.Dispose()
    End Sub

    ''' <summary>
    ''' Deletes the product keyed in TextBox4 together with its rows in the dependent tables, all in
    ''' one transaction, and reports the result in Label5. Rows that are found through another table
    ''' are deleted before the rows their lookups depend on.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim sql As DBSQLTransaccion_Class
        Dim i As Double
        Try
            Label5.Text = ""
            sql = New DBSQLTransaccion_Class
            ' The key is passed as the raw text of TextBox4 and is not trimmed or validated. An
            ' unknown key deletes nothing and still reports success.
            sql.cmd.Parameters.AddWithValue("@Producto", TextBox4.Text)

            ' The subquery finds the product's IDArmado values in Armado. It has to run before
            ' Armado is cleared, or it would match nothing and leave the ArmadoOrigen rows behind.
            sql.cmd.CommandText = "Delete ArmadoOrigen Where IDArmado in (Select Distinct IDArmado From Armado Where IDProducto = @Producto)"
            Dim res As Double = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete Armado Where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "ConfiguracionInventario" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "ConfiguracionSurtidoPC" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "ConfiguracionProducto" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "HistTransConjunto" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "TransConjunto" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            ' Same dependency: ConjuntoTarea is matched through Conjunto, so it is cleared before
            ' the product's Conjunto rows go.
            sql.cmd.CommandText = "Delete" + Chr(9) + "ConjuntoTarea" + Chr(9) + "where idconjunto in (select idconjunto from conjunto where idproducto = @Producto)"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "Conjunto" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Delete" + Chr(9) + "ConversionProducto" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "CriterioSurtido" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "CriterioEmpaque" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "CriterioAlmacenaje" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "CuentaInventario" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "DetalleAsignaExistencia" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "DetalleOrdenPresurtido" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            ' DesgloseDetalleTareaSurtido is matched by idtarea through DetalleTareaSurtido, so it
            ' is cleared while those detail rows still exist.
            sql.cmd.CommandText = "Delete" + Chr(9) + "DesgloseDetalleTareaSurtido" + Chr(9) + "where idtarea in (select idtarea from DetalletareaSurtido where idproducto = @Producto)"
            res = sql.cmd.ExecuteNonQuery

            ' The tasks behind the product's picking and restocking detail rows are first tagged
            ' with Mensaje 'DELETED', because the details that identify them are deleted next.
            sql.cmd.CommandText = "Update tarea set Mensaje = 'DELETED' where idtarea in (Select idtarea from DetalleTareaSurtido where idproducto = @Producto)"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Update tarea set Mensaje = 'DELETED' where idtarea in (Select idtarea from DetalleTareaResurtido where idproducto = @Producto)"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "DetalleTareaSurtido" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "DetalleTareaResurtido" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            ' Deletes every tarea whose Mensaje is 'DELETED'. That includes tasks tagged by the
            ' two updates above and any other task that already carried that message.
            sql.cmd.CommandText = "Delete tarea where Mensaje = 'DELETED'"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Delete" + Chr(9) + "Fila" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "HistTransDetalleSalida" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "ImagenProducto" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "InventarioInicial" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "kardexsalida" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "kardexingreso" + Chr(9) + "Where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "KardexAjuste" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "Kardex" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "Lote" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Delete" + Chr(9) + "PasilloSurtido" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Delete" + Chr(9) + "ProductoSustituto " + Chr(9) + "where IDProductoBase =  @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "ProductoSustituto " + Chr(9) + "where IDProductoSustituto =  @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "RegistroSurtido" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Delete" + Chr(9) + "TransDetalleIngreso" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Delete" + Chr(9) + "InventarioBodega" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            ' The next three deletes reach DetalleIngresoRecibido, HistRecepcionDetIngreso and
            ' RecepcionDetIngreso by joining on the product's DetalleIngreso rows, so they must
            ' run before DetalleIngreso is cleared.
            sql.cmd.CommandText = "Delete DetalleIngresoRecibido From DetalleIngresoRecibido inner join DetalleIngreso on DetalleIngreso.IDDocumentoIngreso = DetalleIngresoRecibido.IDDocumentoIngreso and DetalleIngreso.IDDetalleIngreso = DetalleIngresoRecibido.IDDetalleIngreso Where DetalleIngreso.idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete HistRecepcionDetIngreso from HistRecepcionDetIngreso a inner join detalleingreso b on a.iddocumentoingreso = b.iddocumentoingreso and a.iddetalleingreso = b.iddetalleingreso where b.idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete RecepcionDetIngreso from RecepcionDetIngreso a inner join detalleingreso b on a.iddocumentoingreso = b.iddocumentoingreso and a.iddetalleingreso = b.iddetalleingreso where b.idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "DetalleIngreso" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Delete" + Chr(9) + "HistTransDetalleIngreso" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            ' DetalleAsignacionSustituto links two DetalleSalida lines, the original one and the
            ' substitute one. This delete and the next remove links on either side before
            ' DetalleSalida is cleared.
            sql.cmd.CommandText = "Delete DetalleAsignacionSustituto From DetalleAsignacionSustituto a inner Join DetalleSalida B on a.idDocumentoSalidaOriginal = b.idDocumentoSalida and a.idSubDetalleSalidaOriginal = b.idSubDetalleSalida Where b.idProducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete DetalleAsignacionSustituto From DetalleAsignacionSustituto a inner Join DetalleSalida B on a.idDocumentoSalidaSustituto = b.idDocumentoSalida and a.idSubDetalleSalidaSustituto = b.idSubDetalleSalida Where b.idProducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "DetalleSalida" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Delete" + Chr(9) + "DocumentoSalida" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Delete" + Chr(9) + "TransDocumentoSalida" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Delete" + Chr(9) + "TransDetalleSalida" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "HistTransDocumentoSalida  where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Delete" + Chr(9) + "UbicacionProductoInventario" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "UbicacionProductoInventarioSis" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "HistUbicacionProductoInv where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Delete" + Chr(9) + "HistUbicacionProductoInvSis where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            ' The Producto row goes last, after every statement that looks up the product or its
            ' related rows has run.
            sql.cmd.CommandText = "Delete" + Chr(9) + "Producto where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            ' Nothing above is permanent until this commit, and the success message is shown only
            ' after it.
            sql.commit()
            Label5.Text = TextBox4.Text & " eliminado con exito!!!"
        Catch ex As Exception
            ' The exception text replaces the label, and then every delete in this run is undone.
            Label5.Text = ex.Message.ToString
            sql.rollback()
        Finally
            i += 1
        End Try
        ' Disposed after the Try block instead of inside Finally.
        sql.Dispose()
    End Sub

    ''' <summary>
    ''' Merges the product in TextBox6 (old key) into the one in TextBox5 (new key) in one
    ''' transaction. Where the new key already owns rows that would collide, the old rows are
    ''' dropped or their quantities are summed into the new rows. Elsewhere the old key is simply
    ''' rewritten to the new one. Finally the old Producto row is deleted.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim sql As DBSQLTransaccion_Class
        Try
            sql = New DBSQLTransaccion_Class
            ' @Nuevo is the target key from TextBox5 and @Producto is the source key from
            ' TextBox6. Swapping the two text boxes reverses the direction of the merge.
            sql.cmd.Parameters.AddWithValue("@Nuevo", TextBox5.Text)
            sql.cmd.Parameters.AddWithValue("@Producto", TextBox6.Text)

            ' The product row is cloned only when the target key does not exist yet, so merging
            ' into an existing product keeps that product's own attributes.
            sql.cmd.CommandText = "Select Count(*) From Producto" + Chr(9) + "where idproducto = @Nuevo"
            If CDbl(sql.cmd.ExecuteScalar) = 0 Then
                sql.cmd.CommandText = "Insert Into Producto " + _
                                    "Select  IDCompania, @Nuevo as IDProducto, IDTipoProducto, IDDivisionProducto, IDGrupoProducto, IDFamiliaProducto, " + _
                                            "IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDRotacionABC, IDUnidadCubicacion, Nombre, " + _
                                            "Peso, Largo, Ancho, Alto, Volumen, CostoUnitario, CostoAlmacen, PesoPieza, LargoPieza, AnchoPieza, AltoPieza, " + _
                                            "VolumenPieza, UPC128, EAN13, DUN14, SeEmpaca, Etiqueta, Leyenda, Observacion, Nota1, Nota2 " + _
                                    "From Producto " + _
                                    "Where idproducto = @Producto"
                Dim resProducto As Double = sql.cmd.ExecuteNonQuery
            End If

            ' Pattern used for the configuration tables: if the target already has rows, the
            ' source rows are deleted, otherwise they are repointed. For Armado, the source's
            ' ArmadoOrigen rows are removed before its Armado rows are deleted.
            sql.cmd.CommandText = "Select Count(*) From Armado" + Chr(9) + "where idproducto = @Nuevo"
            If CDbl(sql.cmd.ExecuteScalar) = 0 Then

                sql.cmd.CommandText = "Update" + Chr(9) + "Armado" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
            Else
                sql.cmd.CommandText = "Delete ArmadoOrigen Where IDArmado in (Select Distinct IDArmado From Armado Where IDProducto = @Producto)"
                Dim resOrigen As Double = sql.cmd.ExecuteNonQuery

                sql.cmd.CommandText = "Delete" + Chr(9) + "Armado" + Chr(9) + "where idproducto = @Producto"
            End If
            ' Runs whichever CommandText the branch above left in place, either the update or the
            ' delete of Armado.
            Dim res As Double = sql.cmd.ExecuteNonQuery



            sql.cmd.CommandText = "Select Count(*) From ConfiguracionInventario" + Chr(9) + "where idproducto = @Nuevo"
            If CDbl(sql.cmd.ExecuteScalar) = 0 Then

                sql.cmd.CommandText = "Update" + Chr(9) + "ConfiguracionInventario" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
            Else
                sql.cmd.CommandText = "Delete" + Chr(9) + "ConfiguracionInventario" + Chr(9) + "where idproducto = @Producto"
            End If
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Select Count(*) From ConfiguracionSurtidoPC" + Chr(9) + "where idproducto = @Nuevo"
            If CDbl(sql.cmd.ExecuteScalar) = 0 Then
                sql.cmd.CommandText = "Update" + Chr(9) + "ConfiguracionSurtidoPC" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
            Else
                sql.cmd.CommandText = "Delete" + Chr(9) + "ConfiguracionSurtidoPC" + Chr(9) + "where idproducto = @Producto"
            End If
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Select Count(*) From ConfiguracionProducto" + Chr(9) + "where idproducto = @Nuevo"
            If CDbl(sql.cmd.ExecuteScalar) = 0 Then
                sql.cmd.CommandText = "Update" + Chr(9) + "ConfiguracionProducto" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
            Else
                sql.cmd.CommandText = "Delete" + Chr(9) + "ConfiguracionProducto" + Chr(9) + "where idproducto = @Producto"
            End If
            res = sql.cmd.ExecuteNonQuery

            ' Conjunto, and the update block that follows, are repointed without the existence
            ' check, so rows of both keys end up under the target.
            sql.cmd.CommandText = "Update" + Chr(9) + "Conjunto" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Select Count(*) From ConversionProducto" + Chr(9) + "where idproducto = @Nuevo"
            If CDbl(sql.cmd.ExecuteScalar) = 0 Then
                sql.cmd.CommandText = "Update" + Chr(9) + "ConversionProducto" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
            Else
                sql.cmd.CommandText = "Delete" + Chr(9) + "ConversionProducto" + Chr(9) + "where idproducto = @Producto"
            End If
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Select Count(*) From CriterioSurtido" + Chr(9) + "where idproducto = @Nuevo"
            If CDbl(sql.cmd.ExecuteScalar) = 0 Then
                sql.cmd.CommandText = "Update" + Chr(9) + "CriterioSurtido" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
            Else
                sql.cmd.CommandText = "Delete" + Chr(9) + "CriterioSurtido" + Chr(9) + "where idproducto = @Producto"
            End If
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Select Count(*) From CriterioEmpaque" + Chr(9) + "where idproducto = @Nuevo"
            If CDbl(sql.cmd.ExecuteScalar) = 0 Then

                sql.cmd.CommandText = "Update" + Chr(9) + "CriterioEmpaque" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
            Else

                sql.cmd.CommandText = "Delete" + Chr(9) + "CriterioEmpaque" + Chr(9) + "where idproducto = @Producto"
            End If
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Select Count(*) From CriterioAlmacenaje" + Chr(9) + "where idproducto = @Nuevo"
            If CDbl(sql.cmd.ExecuteScalar) = 0 Then

                sql.cmd.CommandText = "Update" + Chr(9) + "CriterioAlmacenaje" + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where idproducto = @Producto"
            Else

                sql.cmd.CommandText = "Delete" + Chr(9) + "CriterioAlmacenaje" + Chr(9) + "where idproducto = @Producto"
            End If
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Update" + Chr(9) + "CuentaInventario" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Update" + Chr(9) + "DetalleAsignaExistencia" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Update" + Chr(9) + "DetalleOrdenPresurtido" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Update" + Chr(9) + "DetalleTareaSurtido" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Update" + Chr(9) + "DetalleTareaResurtido" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            ' Fila rows of the source are deleted outright instead of being moved to the target.
            sql.cmd.CommandText = "Delete" + Chr(9) + "Fila" + Chr(9) + "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Update" + Chr(9) + "HistTransDetalleSalida" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Update" + Chr(9) + "InventarioInicial" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Update" + Chr(9) + "Lote" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            ' The pick-aisle decision goes through PasilloSurtido_Class with company 1 and the
            ' trimmed source key, not through a COUNT(*) on sql.cmd.
            Dim PasilloSurtido As PasilloSurtido_Class = New PasilloSurtido_Class
            With PasilloSurtido
                .IDCompania = 1
                .IDProducto = TextBox6.Text.Trim

                Dim cta As Int64 = .CuentaPorCondicion(PasilloSurtido_Class.OpcionCuenta.CuentaPorProducto)
                ' If the class reports an error, neither branch runs and the PasilloSurtido rows
                ' are left as they are. The merge then continues without raising an exception.
                If Not .Err Then
                    ' A count of 0 leads to the repointing update, and any other count leads to
                    ' deleting the source's rows.
                    If cta = 0 Then
                        sql.cmd.CommandText = "Update" + Chr(9) + "PasilloSurtido" + Chr(9) + "set idproducto = @Nuevo " + _
                                          "where idproducto = @Producto"
                    Else
                        sql.cmd.CommandText = "Delete PasilloSurtido    where idproducto = @Producto"

                    End If
                    res = sql.cmd.ExecuteNonQuery
                End If
            End With

            ' Only the IDProductoBase side is checked against the target. The substitute side,
            ' handled next, is always repointed.
            sql.cmd.CommandText = "Select Count(*) From ProductoSustituto" + Chr(9) + "where IDProductoBase = @Nuevo"
            If CDbl(sql.cmd.ExecuteScalar) = 0 Then
                sql.cmd.CommandText = "Update" + Chr(9) + "ProductoSustituto " + Chr(9) + "set IDProductoBase = @Nuevo " + _
                                      "where IDProductoBase = @Producto"
            Else
                sql.cmd.CommandText = "Delete" + Chr(9) + "ProductoSustituto" + Chr(9) + "where IDProductoBase = @Producto"
            End If
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Update" + Chr(9) + "ProductoSustituto " + Chr(9) + "set IDProductoSustituto = @Nuevo " + _
                                  "where IDProductoSustituto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Update" + Chr(9) + "RegistroSurtido" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Update" + Chr(9) + "TransConjunto" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Update" + Chr(9) + "TransDetalleIngreso" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Update" + Chr(9) + "HistTransConjunto" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            ' Stock rows with quality state 'A'. When the target has none, every source 'A' row is
            ' simply renamed. Otherwise the quantities are merged below.
            sql.cmd.CommandText = "Select Count(*) From InventarioBodega where idproducto = @Nuevo and IDEstadoCalidad = 'A'"
            If CDbl(sql.cmd.ExecuteScalar) = 0 Then
                sql.cmd.CommandText = "Update" + Chr(9) + "InventarioBodega " + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where IDProducto = @Producto and IDEstadoCalidad = 'A'"
            Else
                ' Sums the source's Asignado and Inventario per warehouse and company and adds
                ' them to the target's matching 'A' row. Example: source 10 in stock and 2
                ' assigned, target 5 and 1 in the same warehouse, so the target becomes 15 and 3.
                ' Warehouses where the target has no row are not touched here.
                sql.cmd.CommandText = "Update" + _
                        "    InventarioBodega " + _
                        "Set" + _
                        "    Asignado = InventarioBodega.Asignado + Cambio.Asignado," + _
                        "    Inventario = InventarioBodega.Inventario + Cambio.Inventario " + _
                        "From" + _
                        "    InventarioBodega  Inner Join (" + _
                            "    Select IDBodega, IDCompania, @Nuevo as IDProducto, IDEstadoCalidad, Sum(Asignado) as Asignado, Sum(Inventario) as Inventario " + _
                             "From InventarioBodega " + _
                             "Where idproducto = @Producto and IDEStadoCalidad = 'A' " + _
                             "Group by IDBodega, IDCompania, IDProducto, IDEstadoCalidad) as Cambio" + _
                     "    on InventarioBodega.IDBodega = Cambio.IDBodega and" + _
                     "       InventarioBodega.IDCompania = Cambio.IDCompania and" + _
                     "       InventarioBodega.IDPRoducto = Cambio.IDProducto and" + _
                     "       InventarioBodega.IDEstadoCalidad = Cambio.IDEstadoCalidad "
            End If
            res = sql.cmd.ExecuteNonQuery


            ' Moves the source 'A' rows that had no target row to add into, such as a source-only
            ' warehouse. After the plain rename in the branch above, this finds no source rows
            ' left.
            sql.cmd.CommandText = "Update InventarioBodega set idproducto = @Nuevo " + _
                                  "where IDProducto = @Producto and IDEstadoCalidad = 'A' and not exists (" + _
                                  "Select 1 From InventarioBodega N where N.IDBodega = InventarioBodega.IDBodega and " + _
                                  "N.IDCompania = InventarioBodega.IDCompania and N.IDProducto = @Nuevo and N.IDEstadoCalidad = 'A')"
            res = sql.cmd.ExecuteNonQuery

            ' Same merge for quality state 'Q', so the sums for 'A' and 'Q' are kept apart.
            sql.cmd.CommandText = "Select Count(*) From InventarioBodega where idproducto = @Nuevo and IDEstadoCalidad = 'Q'"
            If CDbl(sql.cmd.ExecuteScalar) = 0 Then
                sql.cmd.CommandText = "Update" + Chr(9) + "InventarioBodega " + Chr(9) + "set idproducto = @Nuevo " + _
                                      "where IDProducto = @Producto and IDEstadoCalidad = 'Q'"
            Else
                sql.cmd.CommandText = "Update" + _
                         "    InventarioBodega " + _
                         "Set" + _
                         "    Asignado = InventarioBodega.Asignado + Cambio.Asignado," + _
                         "    Inventario = InventarioBodega.Inventario + Cambio.Inventario " + _
                         "From" + _
                         "    InventarioBodega  Inner Join (" + _
                             "    Select IDBodega, IDCompania, @Nuevo as IDProducto, IDEstadoCalidad, Sum(Asignado) as Asignado, Sum(Inventario) as Inventario " + _
                              "From InventarioBodega " + _
                              "Where idproducto = @Producto and IDEStadoCalidad = 'Q' " + _
                              "Group by IDBodega, IDCompania, IDProducto, IDEstadoCalidad) as Cambio" + _
                      "    on InventarioBodega.IDBodega = Cambio.IDBodega and" + _
                      "       InventarioBodega.IDCompania = Cambio.IDCompania and" + _
                      "       InventarioBodega.IDPRoducto = Cambio.IDProducto and" + _
                      "       InventarioBodega.IDEstadoCalidad = Cambio.IDEstadoCalidad "
            End If
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Update InventarioBodega set idproducto = @Nuevo " + _
                                  "where IDProducto = @Producto and IDEstadoCalidad = 'Q' and not exists (" + _
                                  "Select 1 From InventarioBodega N where N.IDBodega = InventarioBodega.IDBodega and " + _
                                  "N.IDCompania = InventarioBodega.IDCompania and N.IDProducto = @Nuevo and N.IDEstadoCalidad = 'Q')"
            res = sql.cmd.ExecuteNonQuery

            ' Removes every source stock row still left: those whose quantities were summed into
            ' the target, and rows in any quality state other than 'A' or 'Q', which are not
            ' carried over.
            sql.cmd.CommandText = "Delete from InventarioBodega where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Update" + Chr(9) + "DetalleIngreso" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Update" + Chr(9) + "HistTransDetalleIngreso" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Update" + Chr(9) + "DetalleSalida" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Update" + Chr(9) + "DocumentoSalida" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Update" + Chr(9) + "TransDocumentoSalida" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Update" + Chr(9) + "TransDetalleSalida" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Update" + Chr(9) + "HistTransDocumentoSalida" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery


            sql.cmd.CommandText = "Update" + Chr(9) + "UbicacionProductoInventario" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Update" + Chr(9) + "UbicacionProductoInventarioSis" + Chr(9) + "set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Update" + Chr(9) + "HistUbicacionProductoInv set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.cmd.CommandText = "Update" + Chr(9) + "HistUbicacionProductoInvSis set idproducto = @Nuevo " + _
                                  "where idproducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            ' The source product row is removed only after every table has been moved off its key.
            sql.cmd.CommandText = "Delete" + Chr(9) + "Producto" + Chr(9) + "where IDProducto = @Producto"
            res = sql.cmd.ExecuteNonQuery

            sql.commit()
            ' Both keys are cleared only on success, which leaves the form ready for the next
            ' merge.
            TextBox6.Text = Nothing
            TextBox5.Text = Nothing
        Catch ex As Exception
            sql.rollback()
            ' On failure the error text is written over the source key box, and every change in
            ' this run is rolled back.
            TextBox6.Text = ex.Message.ToString
        Finally
            sql.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Runs a delete of the tasks linked to a shipment's first detail line and shows how many rows
    ''' it hit. The transaction is rolled back even on success, so the label reports a count and
    ''' nothing is removed.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim sql As DBSQLTransaccion_Class
        Dim noVeces As Double = 0
        Dim i As Double = 0
        Try
            sql = New DBSQLTransaccion_Class
            ' The shipment id is taken as the raw text of txtBloqueo.
            sql.cmd.Parameters.AddWithValue("@Embarque", txtBloqueo.Text)

            ' Deletes tarea rows joined to detalletareasurtido for that shipment where
            ' iddetalleembarque is 1. A task with several matching detail rows is deleted and
            ' counted once.
            sql.cmd.CommandText = "delete Tarea " + _
                                  "from tarea inner join detalletareasurtido " + _
                                  "on tarea.idtarea = detalletareasurtido.idtarea " + _
                                  "where idembarque = @Embarque and iddetalleembarque = 1 "
            i = sql.cmd.ExecuteNonQuery
            ' Shows the affected count before i is reused as the loop counter below.
            lblRowsBlck.Text = i.ToString & " registro(s)"
            ' Counts up to the value in txtciclosblck, whole steps only. "3" leaves noVeces at 3,
            ' "2.5" gives 2, and a non-numeric value throws and goes to the Catch block.
            For i = 1 To CDbl(txtciclosblck.Text)
                noVeces += 1
            Next
            ' Rollback on the success path discards the delete, so repeated clicks show the same
            ' count.
            sql.rollback()
        Catch ex As Exception
            sql.rollback()
            lblRowsBlck.Text = ex.Message.ToString
        End Try
        ' Runs after both paths, outside the Try block.
        sql.Dispose()
    End Sub


    ''' <summary>
    ''' Reads the whole producto table through TipoDB("strConnSQL"), passing this transaction's
    ''' command, and then commits. The DataSet is not used afterwards.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim sql As New DBSQLTransaccion_Class
        Dim ds As DataSet
        ds = TipoDB("strConnSQL").SeleccionaDB("Select * from producto", "Producto", sql.cmd)
        sql.commit()
    End Sub

    ''' <summary>
    ''' Works through the CambioClaves rows with Estado 1. A product with no Conjunto rows is
    ''' deleted along with its dependent rows and marked 2. A product that has Conjunto rows is left
    ''' in place and marked 4. Each queue row gets its own transaction.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim cld As New DBSql_Class
        ' The queue is read outside the per-row transactions, so rows changed by other work after
        ' this read are still handled from the snapshot.
        Dim dtCld As DataTable = cld.SeleccionaDB("Select Producto, Nuevo From CambioClaves Where Estado = 1", "CambioClaves").Tables("CambioClaves")
        Dim sql As DBSQLTransaccion_Class
        For Each rioDTCliente As DataRow In dtCld.Rows

            Try
                sql = New DBSQLTransaccion_Class
                ' DataRow column lookup ignores case here, so "producto" reads the same column
                ' that the SELECT returns as "Producto".
                sql.cmd.Parameters.AddWithValue("@Producto", rioDTCliente("producto"))
                sql.cmd.CommandText = "Select count(*) From conjunto Where IDProducto = @Producto"
                ' Only products with no Conjunto rows are deleted. The Conjunto delete inside this
                ' branch therefore matches nothing and only keeps the table list aligned with
                ' Button5_Click.
                If CDbl(sql.cmd.ExecuteScalar) = 0 Then

                    sql.cmd.CommandText = "Delete ArmadoOrigen Where IDArmado in (Select Distinct IDArmado From Armado Where IDProducto = @Producto)"
                    Dim res As Double = sql.cmd.ExecuteNonQuery
                    sql.cmd.CommandText = "Delete Armado Where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "ConfiguracionInventario" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "ConfiguracionSurtidoPC" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "ConfiguracionProducto" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "Conjunto" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "ConversionProducto" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "CriterioSurtido" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    ' Unlike Button5_Click, this list also clears CriterioSurtidoAux. It does not
                    ' delete tasks through the tarea table or touch the
                    ' UbicacionProductoInventario tables.
                    sql.cmd.CommandText = "Delete" + Chr(9) + "CriterioSurtidoAux" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "CriterioEmpaque" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "CriterioAlmacenaje" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "CuentaInventario" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "DetalleAsignaExistencia" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "DetalleOrdenPresurtido" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "DetalleTareaSurtido" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "DetalleTareaResurtido" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "Fila" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "HistTransDetalleSalida" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "ImagenProducto" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "InventarioInicial" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "kardexsalida" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "kardexingreso" + Chr(9) + "Where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "KardexAjuste" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "Kardex" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "Lote" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "PasilloSurtido" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "ProductoSustituto " + Chr(9) + "where IDProductoBase =  @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "ProductoSustituto " + Chr(9) + "where IDProductoSustituto =  @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "RegistroSurtido" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "TransConjunto" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "TransDetalleIngreso" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "HistTransConjunto" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "InventarioBodega" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    ' Received-receipt rows are matched through DetalleIngreso, so they are
                    ' deleted before DetalleIngreso.
                    sql.cmd.CommandText = "Delete DetalleIngresoRecibido From DetalleIngresoRecibido inner join DetalleIngreso on DetalleIngreso.IDDocumentoIngreso = DetalleIngresoRecibido.IDDocumentoIngreso and DetalleIngreso.IDDetalleIngreso = DetalleIngresoRecibido.IDDetalleIngreso Where DetalleIngreso.idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "DetalleIngreso" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "HistTransDetalleIngreso" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "DetalleSalida" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "DocumentoSalida" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "TransDocumentoSalida" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                    sql.cmd.CommandText = "Delete" + Chr(9) + "TransDetalleSalida" + Chr(9) + "where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Delete" + Chr(9) + "HistTransDocumentoSalida  where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    ' The Producto row is deleted after the dependent tables, and the queue row is
                    ' marked in the same transaction.
                    sql.cmd.CommandText = "Delete" + Chr(9) + "Producto where idproducto = @Producto"
                    res = sql.cmd.ExecuteNonQuery

                    sql.cmd.CommandText = "Update CambioClaves set Estado = 2 Where Producto = @Producto"
                    res = sql.cmd.ExecuteNonQuery


                Else
                    ' Products that still have Conjunto rows get status 4 and are kept, so later
                    ' clicks skip them because only Estado 1 is read.
                    sql.cmd.CommandText = "Update CambioClaves set Estado = 4 Where Producto = @Producto"
                    Dim res As Double = sql.cmd.ExecuteNonQuery

                End If
                ' One commit per queue row. A failure in one row leaves the rows committed before
                ' it in place.
                sql.commit()
            Catch ex As Exception
                ' The failed row stays at Estado 1, and no error text is shown.
                sql.rollback()
            End Try
        Next
        ' sql is Nothing only when the queue was empty, because otherwise the loop created at
        ' least one transaction.
        If sql IsNot Nothing Then sql.Dispose()
        ' Set after the loop whether or not any row failed.
        TextBox4.Text = "Listo!!!"
    End Sub

    ''' <summary>
    ''' Starts the automatic picking-task routine of ColaTarea_Class. This page passes it no input
    ''' and shows no result.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim ctrl As New ColaTarea_Class
        ctrl.TareasAutomaticasParaSurtido()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Dim Prog As String = "C:\Winapp\InterfazOBVETOR\bin\InterfazVeltatecMelrario.exe"
        Dim IdCompania As Integer = 1
        Dim Param As String = "Prueba"
        ' The company id and the parameter are joined with no separator, so the program receives "
        ' 1Prueba" after its path. The final argument -1 is passed as Shell's Timeout, and False
        ' means Shell returns without waiting for the program to exit.
        Shell(Prog & " " & CStr(IdCompania) & Param, AppWinStyle.NormalFocus, False, -1)
    End Sub

    ''' <summary>
    ''' Forces a full garbage collection of the web worker's managed heap and returns nothing to the
    ''' page.
    ''' </summary>
    Private Sub cmdMataMemoria_Click(sender As Object, e As EventArgs) Handles cmdMataMemoria.Click
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Repeatedly calls SeleccionaBuscaGeneral on one Conjunto_Class instance and forces a
    ''' collection whenever managed memory passes the limit. The loop ends only when the object's
    ''' Err flag becomes true.
    ''' </summary>
    Private Sub cmdPasilloSurtido_Click(sender As Object, e As EventArgs) Handles cmdPasilloSurtido.Click
        Dim ctrl As New Conjunto_Class
        Dim N As New System.Random
        ' GC.GetTotalMemory reports bytes, so this limit is 100,000,000 bytes, roughly 95 MiB.
        Dim Limite As Int64 = 100000000
        While Not ctrl.Err
            ctrl.SeleccionaBuscaGeneral(False)
            ' Passing False reads the current heap size without triggering a collection first.
            ' Collect followed by WaitForPendingFinalizers lets objects with finalizers finish
            ' before the loop continues.
            If GC.GetTotalMemory(False) > Limite Then
                GC.Collect()
                GC.WaitForPendingFinalizers()
            End If
        End While
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Shows the managed heap size in bytes as currently measured, without forcing a collection
        ' first.
        Label6.Text = GC.GetTotalMemory(False).ToString
    End Sub

End Class
