' Declares HistTransDocumentoIngreso_Class as an empty public class with no members.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient


Public Class HistTransDocumentoIngreso_Class


End Class
