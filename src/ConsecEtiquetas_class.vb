' Holds a single integer, Consecutivo, through a plain property that reads and writes its backing
' field.
Option Strict On
Option Explicit On
Imports System.Web
Imports System.Math
Public Class ConsecEtiquetas_class

    Private _Consecutivo As Integer

    Public Property Consecutivo() As Integer
        Get
            Consecutivo = _Consecutivo
        End Get
        Set(ByVal value As Integer)
            _Consecutivo = value
        End Set
    End Property
End Class
