Option Strict On
Option Explicit On
Imports System.Web


Partial Public Class _default
End Class
