' Shows and edits the notes, observation and exit temperature of the exit documents tied to the
' shipment named by the IDEmbarque query-string value. On first load the page reads those fields
' into its text boxes. On accept it checks the temperature, writes the fields back with one
' UPDATE, and reports the outcome from the row count the batch returns.
#Region "Imports..."
Imports System.Web.UI.WebControls.WebControl
#End Region

Partial Public Class sld_AcuseSalidaObservaciones
    Inherits System.Web.UI.Page

#Region "Modulo..."
    ''' <summary>
    ''' Builds one batch of text SQL, doubling single quotes in each value, so O'Brien is sent as
    ''' O''Brien.
    ''' </summary>
    Private Function ModificaRecepcionTransporte() As String
        Dim DBNew_Class As New DBNew_Class()
        Dim sSQL As String
        Dim sResult As String

        'Armando la Consulta
        sSQL = "  UPDATE DocumentoSalida "
        sSQL &= " SET "
        sSQL &= " Nota1='" & Replace(txtNota1.Text, "'", "''") & "'"
        sSQL &= " , Nota2='" & Replace(txtNota2.Text, "'", "''") & "'"
        sSQL &= " , Observacion='" & Replace(txtObservacion.Text, "'", "''") & "'"

        ' An empty or non-numeric temperature leaves Nota3 as it was, while the three text columns
        ' are always overwritten.
        If (IsNumeric(txtTemperaturaSalida.Text)) Then
            ' The invariant culture makes a parsed 4.5 come out as "4.5", keeping the decimal
            ' point that SQL expects.
            sSQL &= " , Nota3=" & CDbl(txtTemperaturaSalida.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If

        ' Every exit document linked to the shipment through DetalleSalida gets the same values.
        sSQL &= " WHERE IDDocumentoSalida IN (SELECT IDDocumentoSalida FROM DetalleSalida(NOLOCK)"
        sSQL &= "        WHERE IDEmbarque='" & Replace(Me.Page.Request.QueryString().Get("IDEmbarque").ToString(), "'", "''") & "')"
        ' The batch's first result is the number of rows the UPDATE changed.
        sSQL &= " SELECT @@RowCount "

        sResult = DBNew_Class.ObtienePrimerDato(sSQL)

        DBNew_Class.Dispose()

        Return sResult
    End Function
    Private Sub CargadaDatosRecepcion()
        Dim DBNew_Class As New DBNew_Class()
        Dim sSQL As String
        Dim DataTable As DataTable

        'Armando la Consulta
        sSQL = "  SELECT Nota1,Nota2,Observacion,Nota3 TemperaturaSalida,' 'TemperaturaIngreso "
        sSQL &= " FROM DocumentoSalida(NOLOCK)"
        sSQL &= " WHERE IDDocumentoSalida IN (SELECT IDDocumentoSalida FROM DetalleSalida(NOLOCK)"
        sSQL &= "        WHERE IDEmbarque='" & Replace(Me.Page.Request.QueryString().Get("IDEmbarque").ToString(), "'", "''") & "')"

        DataTable = DBNew_Class.ObtienConsulta(sSQL).Tables(0)

        ' When several documents match, only the first row fills the form.
        If (DataTable.Rows.Count > 0) Then
            txtNota1.Text = IIf(DataTable.Rows(0).IsNull("Nota1"), Nothing, DataTable.Rows(0)("Nota1"))
            txtNota2.Text = IIf(DataTable.Rows(0).IsNull("Nota2"), Nothing, DataTable.Rows(0)("Nota2"))
            txtObservacion.Text = IIf(DataTable.Rows(0).IsNull("Observacion"), Nothing, DataTable.Rows(0)("Observacion"))
            txtTemperaturaIngreso.Text = IIf(DataTable.Rows(0).IsNull("TemperaturaIngreso"), Nothing, DataTable.Rows(0)("TemperaturaIngreso"))
            txtTemperaturaSalida.Text = IIf(DataTable.Rows(0).IsNull("TemperaturaSalida"), Nothing, DataTable.Rows(0)("TemperaturaSalida"))
        End If

        DBNew_Class.Dispose()
    End Sub
#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loading only on first request keeps a postback from overwriting the user's edits.
        If (Me.Page.IsPostBack = False) Then
            CargadaDatosRecepcion()
        End If
    End Sub

    Protected Sub cmdAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        Dim sResult As String

        ' In VB an empty string equals Nothing, so a blank temperature skips this check.
        If (txtTemperaturaSalida.Text <> Nothing) Then
            If (Not IsNumeric(txtTemperaturaSalida.Text)) Then
                Common_Class.DisplayMsg(Me, "Error", "El campo Temp Salida debe de ser numerico.", False)
                Exit Sub
            End If
        End If

        sResult = ModificaRecepcionTransporte()

        ' A numeric result is the row count; anything else is shown as the error text.
        If (IsNumeric(sResult)) Then
            Common_Class.DisplayMsg(Me, "Observaciones", "Informacion agregada.", False)
        Else
            Common_Class.DisplayMsg(Me, "Error", sResult, False)
        End If
    End Sub
End Class
