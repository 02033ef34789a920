' Declares HistTransDetalleIngreso_Class as an empty public class with no members.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient


Public Class HistTransDetalleIngreso_Class

End Class
