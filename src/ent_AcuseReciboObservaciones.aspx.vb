' Lets a user view and edit the notes, observation and entry and exit temperatures of one
' RecepcionTransporte row, chosen by the IDRecepcionTransporte query-string value. On first load,
' CargadaDatosRecepcion fills the text boxes from that row. cmdAceptar_Click checks that any
' filled temperature is numeric, then ModificaRecepcionTransporte writes the fields back and
' returns the affected-row count as a string. A positive count means saved, zero means no matching
' row, and non-numeric text is shown as the error.
Partial Class ent_AcuseReciboObservaciones
    Inherits System.Web.UI.Page

    Private Function ModificaRecepcionTransporte() As String
        Dim oDatos As New DBNew_Class
        Dim StrSQL As String

        StrSQL = "  UPDATE RecepcionTransporte "
        StrSQL &= " SET "
        ' Single quotes are doubled so text with an apostrophe stays inside the SQL literal, e.g.
        ' O'Neil becomes O''Neil.
        StrSQL &= " Nota1='" & Replace(txtNota1.Text, "'", "''") & "'"
        StrSQL &= " , Nota2='" & Replace(txtNota2.Text, "'", "''") & "'"
        StrSQL &= " , Observacion='" & Replace(txtObservacion.Text, "'", "''") & "'"

        ' A blank or non-numeric temperature leaves its column out of SET, so the stored value is
        ' kept. Invariant culture writes a dot decimal, so 3,5 typed under a comma-decimal culture
        ' becomes 3.5 in the SQL.
        If IsNumeric(txtTemperaturaIngreso.Text) Then
            StrSQL &= " , TemperaturaIngreso=" & CDbl(txtTemperaturaIngreso.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If

        If IsNumeric(txtTemperaturaSalida.Text) Then
            StrSQL &= " , TemperaturaSalida=" & CDbl(txtTemperaturaSalida.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If

        StrSQL &= " WHERE IDRecepcionTransporte='" & Replace(Page.Request.QueryString.Get("IDRecepcionTransporte").ToString, "'", "''") & "';"
        ' Ends the batch with the count of rows the UPDATE changed, which is 0 when the ID matches
        ' nothing.
        StrSQL &= " SELECT @@RowCount "
        ModificaRecepcionTransporte = oDatos.ObtienePrimerDato(StrSQL)
        oDatos.Dispose()
    End Function
    Private Sub CargadaDatosRecepcion()
        Dim StrSQL As String
        Dim oDatos As New DBNew_Class
        Dim dtbRecepcion As DataTable

        StrSQL = "  SELECT Nota1,Nota2,Observacion,TemperaturaIngreso,TemperaturaSalida "
        StrSQL &= " FROM RecepcionTransporte(NOLOCK)"
        StrSQL &= " WHERE IDRecepcionTransporte='" & Replace(Page.Request.QueryString.Get("IDRecepcionTransporte").ToString, "'", "''") & "'"
        dtbRecepcion = oDatos.ObtienConsulta(StrSQL).Tables(0)

        ' With no matching row the boxes stay empty; a DBNull column becomes Nothing and shows as
        ' an empty box.
        If dtbRecepcion.Rows.Count > 0 Then
            txtNota1.Text = IIf(dtbRecepcion.Rows(0).IsNull("Nota1"), Nothing, dtbRecepcion.Rows(0).Item("Nota1"))
            txtNota2.Text = IIf(dtbRecepcion.Rows(0).IsNull("Nota2"), Nothing, dtbRecepcion.Rows(0).Item("Nota2"))
            txtObservacion.Text = IIf(dtbRecepcion.Rows(0).IsNull("Observacion"), Nothing, dtbRecepcion.Rows(0).Item("Observacion"))
            txtTemperaturaIngreso.Text = IIf(dtbRecepcion.Rows(0).IsNull("TemperaturaIngreso"), Nothing, dtbRecepcion.Rows(0).Item("TemperaturaIngreso"))
            txtTemperaturaSalida.Text = IIf(dtbRecepcion.Rows(0).IsNull("TemperaturaSalida"), Nothing, dtbRecepcion.Rows(0).Item("TemperaturaSalida"))
        End If

        oDatos.Dispose()
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Loading only on the first request stops database values from overwriting the user's
        ' edits when the button posts back.
        If Not Page.IsPostBack Then
            CargadaDatosRecepcion()
        End If
    End Sub
    Protected Sub cmdAceptar_Click(sender As Object, e As System.EventArgs) Handles cmdAceptar.Click

        ' An empty box passes, so only filled, non-numeric text stops the save.
        If txtTemperaturaIngreso.Text <> Nothing Then
            If Not IsNumeric(txtTemperaturaIngreso.Text) Then
                Common_Class.DisplayMsg(Me, "Error", "El campo Temp Ingreso debe de ser numerico.", False)
                Exit Sub
            End If
        End If

        If txtTemperaturaSalida.Text <> Nothing Then
            If Not IsNumeric(txtTemperaturaSalida.Text) Then
                Common_Class.DisplayMsg(Me, "Error", "El campo Temp Salida debe de ser numerico.", False)
                Exit Sub
            End If
        End If

        Dim StrRes As String = ModificaRecepcionTransporte()

        ' A result of "1" reports success and "0" reports a missing record.
        If IsNumeric(StrRes) AndAlso CDbl(StrRes) > 0 Then
            Common_Class.DisplayMsg(Me, "Observaciones", "Informacion agregada.", False)
        ElseIf IsNumeric(StrRes) Then
            Common_Class.DisplayMsg(Me, "Error", "No se encontro el registro a modificar.", False)
        Else
            Common_Class.DisplayMsg(Me, "Error", StrRes, False)
        End If
    End Sub
End Class
