' Shared helpers that turn an exception into the caller's error flag and message. Both are passed
' ByRef, so the caller's own fields are written. ErrorDB picks a Spanish message from the first
' SQL Server error number, ErrorGral copies the exception message, and ErrorSistema forces a
' garbage collection first.
Imports System.Data.SqlClient
Imports System.Web.UI
Public Class Error_Class
    Public Shared Sub ErrorDB(ByVal ex As SqlException, ByRef _Err As Boolean, ByRef _ErrorStr As String)
        ' Only the first entry of Errors is examined. Known numbers such as 2627 (duplicate key)
        ' or 547 (constraint conflict) get a fixed prefix, and any other number keeps just the
        ' server's message.
        Select Case ex.Errors(0).Number
            Case 17
                _ErrorStr = "El servidor SQL Server no existe o se ha denegado el acceso."
            Case 207
                _ErrorStr = "Columna inválida en la consulta.  " & ex.Errors(0).Message
            Case 208
                _ErrorStr = "El objeto no existe en la base de datos.  " & ex.Errors(0).Message
            Case 245
                _ErrorStr = "Error de sintaxis al convertir el valor de tipo cadena a un valor de tipo entero.  " & ex.Errors(0).Message
            Case 547
                _ErrorStr = "No se puede agregar, eliminar o modificar el registro por un conflicto de integridad referencial.  " & ex.Errors(0).Message
            Case 2627
                _ErrorStr = "El registro que intenta agregar ya existe en el sistema.  " & ex.Errors(0).Message
            Case 3902
                _ErrorStr = "El sistema se encuentra ocupado. Intente nuevamente. " & ex.Errors(0).Message
            Case 18456
                _ErrorStr = "El usuario ASPNET no tiene los permisos necesarios.  " & ex.Errors(0).Message
            Case Else
                _ErrorStr = ex.Errors(0).Message
        End Select
        _Err = True
    End Sub
    Public Shared Sub ErrorGral(ByVal ex As Exception, ByRef _Err As Boolean, ByRef _ErrorStr As String)
        _Err = True
        _ErrorStr = ex.Message
    End Sub
    Public Shared Sub ErrorSistema(ByVal ex As SystemException, ByRef _Err As Boolean, ByRef _ErrorStr As String)
        ' Collects garbage and waits for pending finalizers before setting the flag, so the call
        ' blocks until those finalizers finish.
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()
        _Err = True
        _ErrorStr = "El sistema se encuentra ocupado intente nuevamente.  " & ex.Message
    End Sub

End Class
