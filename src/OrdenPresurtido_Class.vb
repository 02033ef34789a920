' Declares OrdenPresurtido_Class as an empty public class with no members.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Public Class OrdenPresurtido_Class
End Class
