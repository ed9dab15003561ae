Imports OBRIVIA.Authentication.Identity
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.IO

Namespace Global.System.Web
    ''' <summary>
    ''' Rebuilds an approximate raw HTTP request as text: the request line, each header, a blank
    ''' line, then the body. ToRaw calls the three writers in that order on one StringWriter.
    ''' </summary>
    Public Module HttpRequestExtensions
        Public Function [ToRaw](request As HttpRequest) As String
            Dim raw As New StringWriter()

            Write_FirstLineRequest(request, raw)
            Write_RequestHeader(request, raw)
            Write_Body(request, raw)

            Return raw.ToString()
        End Function

        Private Sub Write_FirstLineRequest(this As HttpRequest, raw As StringWriter)
            'add method and url to request raw string with version http, e.g.GET /image.png HTTP/ 1.1
            raw.Write(this.HttpMethod)
            ' Url.ToString writes the absolute URL with scheme and host, not only the path.
            raw.Write(elvavelAccountCodes.SPACE_CHAR & this.Url.ToString())
            raw.WriteLine(elvavelAccountCodes.SPACE_CHAR & this.ServerVariables(elvavelAccountCodes.HTTP_VERSION))
        End Sub

        Private Sub Write_RequestHeader(this As HttpRequest, raw As StringWriter)
            ' The headers collection gives one line per header name, so repeated headers appear
            ' once with their values joined.
            For Each header As String In this.Headers.AllKeys
                raw.WriteLine(String.Format(elvavelAccountCodes.HeaderLine_format, header, this.Headers(header)))
            Next

            raw.WriteLine() ' Empty line ends the header list
        End Sub

        Private Sub Write_Body(this As HttpRequest, raw As StringWriter)
            Dim rdr As New StreamReader(this.InputStream)
            Try
                Dim strbody As String = rdr.ReadToEnd()
                raw.WriteLine(strbody)
            Finally
                ' The input stream is rewound even when reading fails, so later code can read the
                ' body from the start.
                rdr.BaseStream.Position = 0
            End Try
        End Sub

    End Module
End Namespace
