' Stand-in for the web server's RcpArch.ashx (not available here): takes the multipart/form-data
' POST that WebClient.UploadFile sends and writes the file under its own name into a folder.
' Uso: WebRcp.exe <puerto> <carpeta>
Imports System.IO
Imports System.Net
Imports System.Text

Module WebRcp
    Sub Main(ByVal Args() As String)
        Dim Lsn As New HttpListener
        Lsn.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", Args(0)))
        Lsn.Start()
        Directory.CreateDirectory(Args(1))
        Console.WriteLine("WebRcp en http://127.0.0.1:{0}/ guarda en {1}", Args(0), Args(1))
        Do
            Dim Ctx As HttpListenerContext = Lsn.GetContext()
            Try
                If Ctx.Request.HttpMethod = "POST" AndAlso Ctx.Request.Url.AbsolutePath.EndsWith("/RcpArch.ashx", StringComparison.OrdinalIgnoreCase) Then
                    Dim Nom As String = Arch_Grd(Ctx.Request, Args(1))
                    Console.WriteLine("Recibido {0}", Nom)
                Else
                    Ctx.Response.StatusCode = 404
                End If
            Catch Ex As Exception
                Console.WriteLine(Ex.Message)
                Ctx.Response.StatusCode = 400
            End Try
            Ctx.Response.Close()
        Loop
    End Sub

    ' The first part of the body: its headers name the file, its data runs up to the next boundary.
    Private Function Arch_Grd(ByVal Req As HttpListenerRequest, ByVal Fldr As String) As String
        Dim Lim As String = vbCrLf & "--" & Req.ContentType.Split({"boundary="}, StringSplitOptions.None)(1)
        Dim Cpo() As Byte
        Using Ms As New MemoryStream
            Req.InputStream.CopyTo(Ms)
            Cpo = Ms.ToArray
        End Using
        ' Latin-1 keeps one character a byte, so text positions are byte positions.
        Dim Txt As String = Encoding.GetEncoding(28591).GetString(Cpo)
        Dim Ini As Integer = Txt.IndexOf(vbCrLf & vbCrLf) + 4
        Dim Fin As Integer = Txt.IndexOf(Lim, Ini)
        Dim Nom As String = Path.GetFileName(Txt.Substring(0, Ini).Split({"filename="""}, StringSplitOptions.None)(1).Split(""""c)(0))

        Using Fs As New FileStream(Path.Combine(Fldr, Nom), FileMode.Create)
            Fs.Write(Cpo, Ini, Fin - Ini)
        End Using
        Return Nom
    End Function
End Module
