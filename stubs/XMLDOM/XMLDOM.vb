' Stand-in for the COM class Microsoft.XMLDOM, which is not here: the members that the city
' forms call through CreateObject, built on System.Xml.
Imports System.Runtime.InteropServices
Imports System.Xml

<ProgId("Microsoft.XMLDOM")>
Public Class XMLDOM
    Private ReadOnly document As New XmlDocument()

    ''' <summary>
    ''' Accepted for the callers; load always reads the whole file before it returns.
    ''' </summary>
    Public Property [async] As Boolean = True
    Public Property resolveExternals As Boolean = True

    ''' <summary>
    ''' False, as the COM class answers, for a missing or malformed file.
    ''' </summary>
    Public Function load(ByVal path As String) As Boolean
        If Not resolveExternals Then document.XmlResolver = Nothing
        Try
            document.Load(path)
            Return True
        Catch ex As Exception When TypeOf ex Is XmlException OrElse TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Takes a tag name with an optional condition, such as luaitem[@key='CityName'], and gives the
    ''' matching elements in document order; each answers getAttribute.
    ''' </summary>
    Public Function getElementsByTagName(ByVal pattern As String) As XmlNodeList
        Return document.SelectNodes("//" & pattern)
    End Function
End Class
