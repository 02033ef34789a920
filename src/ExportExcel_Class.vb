''' <summary>
''' Writes a DataTable into a new Excel workbook through Office interop: column names fill row 1 in
''' bold, each DataRow follows from row 2 as text, columns are auto-fitted and the sheet is saved to
''' File. On any exception it shows a message box, closes the workbook unsaved and returns False.
''' </summary>
Public Class ExportExcel_Class
	Public Function GridAExcel(ByVal InputTable As DataTable, ByRef File As String) As Boolean
		Dim xlApp As New Microsoft.Office.Interop.Excel.Application
		Dim xlWorkBook As Microsoft.Office.Interop.Excel.Workbook
		Dim xlWorkSheet As Microsoft.Office.Interop.Excel.Worksheet
		Dim t, r As Integer
		Dim c As Integer = 1

		Try
			t = 2
			r = 1

			xlWorkBook = xlApp.Workbooks.Add
			xlWorkSheet = xlWorkBook.Worksheets.Add

			For Each xCol As System.Data.DataColumn In InputTable.Columns
				xlWorkSheet.Cells(1, c) = xCol.ColumnName.ToString
				c = c + 1
			Next

			' t is the sheet row and r the column; r goes back to 1 after each DataRow so every
			' record starts in column 1.
			For Each xRow As System.Data.DataRow In InputTable.Rows
				For Each xCol As System.Data.DataColumn In InputTable.Columns
					xlWorkSheet.Cells(t, r) = xRow(xCol.ColumnName).ToString
					r = r + 1
				Next
				r = 1
				t = t + 1
			Next

			With xlWorkSheet
				.Rows(1).Font.Bold = 1
				.Rows(1).HorizontalAlignment = 3

				.Columns.AutoFit()
				.SaveAs(File)
			End With

			xlWorkBook.Close()
			xlApp.Quit()
		Catch Ex As Exception
			MsgBox(Ex.Message, MsgBoxStyle.Critical, "Error al exportar a Excel")
			Try
				If xlWorkBook IsNot Nothing Then xlWorkBook.Close(False)
			Catch
			End Try
			xlApp.Quit()
			Return False
		End Try

		xlWorkSheet = Nothing
		xlWorkBook = Nothing
		xlApp = Nothing
		Return True
	End Function
End Class
