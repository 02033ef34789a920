' Reads or rewrites one value in the appSettings section of an XML configuration file, looked up
' by key. Both methods load the whole file and walk the children of the first appSettings element.
' Each looks for an element whose first attribute is named "key" and holds the requested name,
' then uses that element's second attribute. The outcome goes into shared Err and ErrStr, so every
' caller and every thread sees the result of the most recent call.
Imports System.Xml

Public Class Persistencia_Class

    ''' <summary>
    ''' _ErrStr is assigned only on failure paths. After a success it still holds the message from
    ''' any earlier failure.
    ''' </summary>
    Private Shared _Err As Boolean
    Private Shared _ErrStr As String

    Public Shared ReadOnly Property Err() As Boolean
        Get
            Return _Err
        End Get
    End Property
    Public Shared ReadOnly Property ErrStr() As String
        Get
            Return _ErrStr
        End Get
    End Property

    ''' <summary>
    ''' Err ends True when the key was found and the file was saved. It ends False when the key was
    ''' missing or an exception occurred.
    ''' </summary>
    Public Shared Sub _ModificarConfiguracion(ByVal ArchivoConfiguracion As String, ByVal Elemento As String, ByVal Valor As String)

        Dim blnErr As Boolean
        Dim rdr As XmlDocument
        Dim ndeNodo As XmlNode
        Dim intRegistro As Integer

        Try
            rdr = New XmlDocument
            ' With no resolver, external DTDs or entities referenced by the file are not fetched
            ' during Load.
            rdr.XmlResolver = Nothing
            rdr.Load(ArchivoConfiguracion)
            ' Item(0) returns Nothing when the file has no appSettings element. The ChildNodes
            ' access that follows then throws, and the general Catch handles it.
            ndeNodo = rdr.SelectNodes("//appSettings").Item(0)
            intRegistro = 0
            blnErr = False
            ' blnErr serves as a "found" flag. The loop stops at the first match, so when a key
            ' appears more than once only the first occurrence changes.
            Do While Not (blnErr) And (intRegistro) < ndeNodo.ChildNodes.Count
                If ndeNodo.ChildNodes(intRegistro).NodeType = XmlNodeType.Element Then
                    ' Skips comments, whitespace and elements without attributes. The key must be
                    ' the first attribute, so <add value="x" key="k"/> is not matched.
                    If ndeNodo.ChildNodes(intRegistro).Attributes.Count > 0 AndAlso ndeNodo.ChildNodes(intRegistro).Attributes(0).NodeType = XmlNodeType.Attribute Then
                        If ndeNodo.ChildNodes(intRegistro).Attributes(0).LocalName = "key" Then
                            If ndeNodo.ChildNodes(intRegistro).Attributes(0).Value = Elemento Then
                                ' Overwrites the second attribute whatever its name is.
                                ndeNodo.ChildNodes(intRegistro).Attributes(1).Value = Valor
                                blnErr = True
                            End If
                        End If
                    End If
                End If
                If Not (blnErr) Then intRegistro = intRegistro + 1
            Loop
            If blnErr Then
                ' The file is rewritten only when a match was changed, and the whole document is
                ' saved back to the same path.
                rdr.Save(ArchivoConfiguracion)
            Else
                _ErrStr = "Registro no encontrado"
            End If
        Catch xex As XmlException
            blnErr = False
            _ErrStr = xex.Message
        Catch ex As Exception
            blnErr = False
            _ErrStr = ex.Message
        End Try

        _Err = blnErr

    End Sub

    ''' <summary>
    ''' Returns the second attribute of the first matching element. It returns Nothing when the key
    ''' is missing or loading fails.
    ''' </summary>
    Public Shared Function _LeerConfiguracion(ByVal ArchivoConfiguracion As String, ByVal Elemento As String) As String

        Dim blnErr As Boolean
        Dim rdr As XmlDocument
        Dim ndeNodo As XmlNode
        Dim intRegistro As Integer
        Dim strValor As String = Nothing

        Try
            rdr = New XmlDocument
            rdr.XmlResolver = Nothing
            rdr.Load(ArchivoConfiguracion)
            ndeNodo = rdr.SelectNodes("//appSettings").Item(0)
            intRegistro = 0
            blnErr = False
            Do While Not (blnErr) And (intRegistro) < ndeNodo.ChildNodes.Count
                If ndeNodo.ChildNodes(intRegistro).NodeType = XmlNodeType.Element Then
                    If ndeNodo.ChildNodes(intRegistro).Attributes.Count > 0 AndAlso ndeNodo.ChildNodes(intRegistro).Attributes(0).NodeType = XmlNodeType.Attribute Then
                        If ndeNodo.ChildNodes(intRegistro).Attributes(0).LocalName = "key" Then
                            If ndeNodo.ChildNodes(intRegistro).Attributes(0).Value = Elemento Then
                                strValor = ndeNodo.ChildNodes(intRegistro).Attributes(1).Value
                                blnErr = True
                            End If
                        End If
                    End If
                End If
                If Not (blnErr) Then intRegistro = intRegistro + 1
            Loop
            If Not (blnErr) Then _ErrStr = "Registro no encontrado"
        Catch xex As XmlException
            blnErr = False
            _ErrStr = xex.Message
        Catch ex As Exception
            blnErr = False
            _ErrStr = ex.Message
        End Try

        ' The flag is inverted here, unlike in _ModificarConfiguracion: after a read, Err is True
        ' when the key was not found or an exception occurred.
        _Err = Not (blnErr)

        Return strValor

    End Function

End Class
