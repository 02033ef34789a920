' Writes a packing-list PDF for the query-string document ID into the configured strRutaPDF
' folder, then redirects the browser to that PDF if the report query returns rows.
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Configuration
Public Partial Class ImpresionEmpaquePDF
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strIDDoctoSalida As String = Replace(Page.Request.QueryString.Get("IDDoctoSalida"), Chr(34), "") 'IDRecepcion 015-3-RCP-15-1-2-0000001
        Dim VarPC = New VariablesPC_Class
        GeneraAcuseReciboPDF(strIDDoctoSalida)
        If Page.IsPostBack = True Then
        End If
    End Sub

    Private Sub GeneraAcuseReciboPDF(ByVal IDRecepcion As String)
        Dim RepPdf = New ReportePDF_Class
        Dim DBNew = New DBNew_Class
        Dim strArchivoPDF As String = ConfigurationSettings.AppSettings.GetValues("strRutaPDF").GetValue(0) & IDRecepcion.Replace("\", "").Replace("/", "") & ".pdf"
        RepPdf.ListaEmpaque(IDRecepcion, strArchivoPDF)
        ' With no rows, the page renders without redirecting.
        If RepPdf.ObtieneDatosListaEmpaque(IDRecepcion).Tables(0).Rows.Count > 0 Then
            Response.Redirect("/LORSANIX/PDF/" & IDRecepcion.Replace("\", "").Replace("/", "") & ".pdf")
        End If
    End Sub

End Class
