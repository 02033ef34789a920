''' <summary>
''' Exposes a read-only error flag and message text whose protected backing fields only this class
''' and its subclasses can assign.
''' </summary>
Public Class ErrorGenerica_Class

    Protected _Err As Boolean
    Protected _ErrorStr As String

    Public ReadOnly Property Err() As Boolean
        Get
            Err = _Err
        End Get
    End Property

    Public ReadOnly Property ErrorStr() As String
        Get
            ErrorStr = _ErrorStr
        End Get
    End Property

End Class
