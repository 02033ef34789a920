' Stands in for Microsoft Excel driven through COM (Microsoft.Office.Interop.Excel), which can't be had
' on Linux: only the members ExportExcel_Class calls. A workbook keeps its cells in memory and SaveAs
' writes the sheet as tab-separated text (which Excel opens); formatting calls are accepted and ignored.
Imports System.Collections.Generic
Imports System.IO

Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks

        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Add() As Workbook
            ' The new workbook has no sheets until Worksheets.Add is called, whereas Excel's
            ' Workbooks.Add already gives one holding at least one sheet.
            Return New Workbook
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Worksheets As New Sheets

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly Hojas As New List(Of Worksheet)

        Public Function Add() As Worksheet
            Dim Hoja As New Worksheet
            Hojas.Add(Hoja)
            Return Hoja
        End Function
    End Class

    Public Class Worksheet
        Friend ReadOnly Celdas As New Dictionary(Of Integer, Dictionary(Of Integer, Object))
        Public ReadOnly Property Cells As Range
        Public ReadOnly Property Rows As Range
        Public ReadOnly Property Columns As Range

        Public Sub New()
            Cells = New Range(Me)
            Rows = New Range(Me)
            Columns = New Range(Me)
        End Sub

        Public Sub SaveAs(ByVal Filename As Object)
            Using Escritor As New StreamWriter(CStr(Filename))
                For Each Renglon In Celdas.Keys.OrderBy(Function(k) k)
                    Dim Columnas = Celdas(Renglon)
                    Dim Ultima As Integer = Columnas.Keys.Max()
                    Dim Valores As New List(Of String)
                    For Columna As Integer = 1 To Ultima
                        Valores.Add(If(Columnas.ContainsKey(Columna), CStr(Columnas(Columna)), ""))
                    Next
                    Escritor.WriteLine(String.Join(vbTab, Valores))
                Next
            End Using
        End Sub
    End Class

    Public Class Range
        Private ReadOnly Hoja As Worksheet
        Public ReadOnly Property Font As New Font
        Public Property HorizontalAlignment As Object

        Friend Sub New(ByVal Hoja As Worksheet)
            Me.Hoja = Hoja
        End Sub

        ' Cells(row, column) = value writes a cell; Rows(n) / Columns(n) give a range to format.
        Default Public Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Object
            Get
                ' Reading ignores both indexes and returns a fresh Range with no value. Excel's
                ' Cells(row, column) instead gives the Range of that cell, whose contents can be
                ' read back.
                Return New Range(Hoja)
            End Get
            Set(ByVal value As Object)
                Dim Renglon As Integer = CInt(RowIndex)
                If Not Hoja.Celdas.ContainsKey(Renglon) Then Hoja.Celdas(Renglon) = New Dictionary(Of Integer, Object)
                Hoja.Celdas(Renglon)(CInt(ColumnIndex)) = value
            End Set
        End Property

        Public Sub AutoFit()
        End Sub
    End Class

    Public Class Font
        Public Property Bold As Object
    End Class
End Namespace
