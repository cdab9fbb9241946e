Imports System.IO
Imports System.Net
Imports System.Xml

''' <summary>
''' Downloads of the devices' files over HTTP.
''' </summary>
Public Class ClassGetHTTPFile

    ''' <summary>
    ''' The document at vURL; a DTD it names is not fetched.
    ''' </summary>
    Public Shared Function URLDownLoadToXml(ByVal vURL As String) As XmlDocument
        Dim Doc As New XmlDocument With {.XmlResolver = Nothing}
        Using Client As New WebClient
            Doc.LoadXml(Client.DownloadString(vURL))
        End Using
        Return Doc
    End Function

    ''' <summary>
    ''' Saves the file at vURL to a new temporary file and returns its name.
    ''' </summary>
    Public Shared Function URLDownLoadToFile(ByVal vURL As String) As String
        Dim FileName As String = Path.GetTempFileName()
        Using Client As New WebClient
            Client.DownloadFile(vURL, FileName)
        End Using
        Return FileName
    End Function

End Class
