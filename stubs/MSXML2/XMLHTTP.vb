''' <summary>
''' Stand-in for the Windows COM object MSXML2.XMLHTTP, which is absent off Windows. It is compiled
''' into the program only there, where CreateObject("MSXML2.XMLHTTP") finds it by its ProgId. It has
''' just the members FormMain calls: Send makes the real HTTP request given to Open and leaves the
''' reply's body in responseText; a request that fails throws.
''' </summary>
<System.Runtime.InteropServices.ProgId("MSXML2.XMLHTTP")>
Public Class XMLHTTP
    Public responseText As String
    Private requestMethod As String
    Private requestUrl As String

    Public Sub Open(method As String, url As String, asynchronous As Boolean)
        requestMethod = method
        requestUrl = url
        responseText = Nothing
    End Sub

    Public Sub Send()
        Dim request = System.Net.WebRequest.Create(requestUrl)
        request.Method = requestMethod
        Using response = request.GetResponse(), reader As New System.IO.StreamReader(response.GetResponseStream())
            responseText = reader.ReadToEnd()
        End Using
    End Sub
End Class
