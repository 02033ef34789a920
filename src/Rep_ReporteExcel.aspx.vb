' Exports every row of the usuario table to a uniquely named .xls file in the configured temp
' folder and then redirects the browser to that file, or shows an error if the export fails.
Imports System
Imports System.Web

Public Class Rep_ReporteExcel
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Dim StrRuta As String

        ' The first strRutaTemp value is joined directly to the file name, so it must end with a
        ' path separator.
        StrRuta = CStr(Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaTemp").GetValue(0))

        Dim strDocExcel As String
        Dim CL_DBNew As New DBNew_Class
        Dim CL_ExportExcel As New ExportExcel_Class
        Dim dt As DataTable
        Dim btnOK As Boolean = False
        Dim strSQL As String

        strSQL = "select * from usuario(nolock)"
        ' GUID format "N" gives 32 hex digits with no hyphens, so two users exporting at once get
        ' different file names.
        strDocExcel = "Prueba_" & Guid.NewGuid().ToString("N") & ".xls"
        dt = CL_DBNew.ObtienConsulta(strSQL).Tables(0)

        btnOK = CL_ExportExcel.GridAExcel(dt, StrRuta & strDocExcel)

        dt.Dispose()
        CL_DBNew.Dispose()

        dt = Nothing
        CL_ExportExcel = Nothing

        ' The export result is only checked after cleanup, so the connection is released even when
        ' the export fails.
        If btnOK = False Then
            Common_Class.DisplayError(Me, "Error", False)
            Exit Sub
        End If

        Response.Redirect("/LORSANIX/Temp/" & strDocExcel)
    End Sub

End Class
