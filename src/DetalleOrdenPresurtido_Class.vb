' Declares a public class with no members, alongside the SQL client namespace import.
#Region "Imports"

Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

#End Region

Public Class DetalleOrdenPresurtido_Class

End Class
