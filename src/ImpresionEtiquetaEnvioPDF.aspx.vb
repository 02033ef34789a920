' Sends the browser to a stored PDF shipping label whose file name is the Guia query-string value,
' and does so on every request.
Imports System.Data.SqlClient

Public Class ImpresionEtiquetaEnvioPDF
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Guia As String = Replace(Page.Request.QueryString.Get("Guia"), """", "")
        Dim MyPCVariables As New VariablesPC_Class
        GeneraAcuseReciboPDF(Guia)

        If (Not Page.IsPostBack) Then

        End If
    End Sub

    Private Sub GeneraAcuseReciboPDF(ByVal Guia As String)

        ' Slashes of both kinds are removed so the value stays a single file name; e.g. "12/34"
        ' gives "1234.pdf".
        Dim ruta As String = "/LORSANIX/Etiquetas/EtiquetaFedex/" & Guia.Replace("\", "").Replace("/", "") & ".pdf"
        Response.Redirect(ruta)

    End Sub

End Class
