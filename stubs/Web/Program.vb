' Stand-in for the company's web server, for this machine only (127.0.0.1). It is not the real
' server: it answers the pages AppAssist.exe calls, plainly.
'   checkforuserregister.php  registration check against users.json (a sign-in service, kept plain)
'   menualUpdateCDextraPath.php  saves each upload (the zip and its fields) under the uploads folder
'   setStatusAsExported.php   sets ImportStatus of that entry in the online MariaDB database
'   any other GET (the internet probe, sent here through http_proxy) is answered with 200.
' It listens with the prefix http://+:port/ so that it also takes the proxied probe (whose host is
' not 127.0.0.1), and it answers only requests from loopback addresses.
' Usage: dotnet run -- [port] [uploads folder]; the MariaDB connection comes from ONLINE_DB
' (a MySqlConnector connection string).
Imports MySqlConnector

Module Program
    Private ReadOnly Here As String = AppContext.BaseDirectory
    Private Uploads As String
    Private OnlineDb As String

    Sub Main(args As String())
        Dim port = If(args.Length > 0, args(0), "8081")
        Uploads = Path.GetFullPath(If(args.Length > 1, args(1), "uploads"))
        OnlineDb = If(Environment.GetEnvironmentVariable("ONLINE_DB"), "Server=127.0.0.1;Port=3306;Database=onlineassist;Uid=assist;Pwd=assist")
        Directory.CreateDirectory(Uploads)
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://+:" & port & "/")
        listener.Start()
        Console.WriteLine("web stand-in on 127.0.0.1:" & port & ", uploads in " & Uploads)
        Do
            Dim context = listener.GetContext()
            Try
                If IPAddress.IsLoopback(context.Request.RemoteEndPoint.Address) Then
                    Answer(context)
                Else
                    context.Response.StatusCode = 403
                End If
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                context.Response.StatusCode = 500
            End Try
            context.Response.Close()
        Loop
    End Sub

    Private Sub Answer(context As HttpListenerContext)
        Dim request = context.Request
        Dim page = request.Url.AbsolutePath
        Console.WriteLine(request.HttpMethod & " " & request.Url.ToString())
        Dim text As String
        If page.EndsWith("/checkforuserregister.php") Then
            text = CheckUser(ReadForm(request))
        ElseIf page.EndsWith("/setStatusAsExported.php") Then
            text = SetStatus(ReadForm(request)("dbid"))
        ElseIf request.HttpMethod = "POST" AndAlso page.EndsWith(".php") Then
            text = SaveUpload(request)
        Else
            text = "ok"
        End If
        Dim bytes = Encoding.UTF8.GetBytes(text)
        context.Response.ContentType = "text/plain; charset=utf-8"
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
    End Sub

    Private Function ReadForm(request As HttpListenerRequest) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        Using reader As New StreamReader(request.InputStream, Encoding.UTF8)
            For Each pair In reader.ReadToEnd().Split("&"c, StringSplitOptions.RemoveEmptyEntries)
                Dim parts = pair.Split("="c, 2)
                form(Uri.UnescapeDataString(parts(0))) = Uri.UnescapeDataString(If(parts.Length > 1, parts(1), "").Replace("+", " "))
            Next
        End Using
        Return form
    End Function

    Private Function CheckUser(form As Dictionary(Of String, String)) As String
        Dim users = JsonDocument.Parse(File.ReadAllText(Path.Combine(Here, "users.json"))).RootElement
        For Each u In users.EnumerateArray()
            If u.GetProperty("gstin").GetString() = form.GetValueOrDefault("gstin") AndAlso
               u.GetProperty("mobileno").GetString() = form.GetValueOrDefault("mobileno") Then
                If u.GetProperty("pass").GetString() <> form.GetValueOrDefault("pass") Then Return "error: wrong password"
                Return JsonSerializer.Serialize(New With {
                    .status = "success",
                    .user = New With {.jsmid = u.GetProperty("jsmid").GetInt32(), .gstin = u.GetProperty("gstin").GetString(),
                                      .comp = u.GetProperty("comp").GetString(), .type = u.GetProperty("type").GetString(),
                                      .status = u.GetProperty("status").GetString(), .expirydate = u.GetProperty("expirydate").GetString()}})
            End If
        Next
        Return "error: user not registered"
    End Function

    Private Function SetStatus(dbid As String) As String
        Dim changed = 0
        Using connection As New MySqlConnection(OnlineDb)
            connection.Open()
            For Each table In {"sales", "sales_order"}
                Using command As New MySqlCommand("UPDATE " & table & " SET ImportStatus = 'Exported' WHERE DbId = @dbid", connection)
                    command.Parameters.AddWithValue("@dbid", dbid)
                    changed += command.ExecuteNonQuery()
                End Using
            Next
        End Using
        Return JsonSerializer.Serialize(New With {.status = If(changed > 0, "success", "not found")})
    End Function

    ' Splits the multipart body by hand: each part's name, its file bytes or its text.
    Private Function SaveUpload(request As HttpListenerRequest) As String
        Dim boundary = Encoding.ASCII.GetBytes("--" & request.ContentType.Split("boundary=")(1).Trim(""""c))
        Dim body As Byte()
        Using buffer As New MemoryStream()
            request.InputStream.CopyTo(buffer)
            body = buffer.ToArray()
        End Using
        Dim folder = Path.Combine(Uploads, DateTime.Now.ToString("yyyyMMdd-HHmmss-fff"))
        Directory.CreateDirectory(folder)
        Dim fields As New Dictionary(Of String, String)
        Dim start = body.AsSpan().IndexOf(boundary)
        Do While start >= 0
            Dim rest = body.AsSpan(start + boundary.Length)
            Dim next_ = rest.IndexOf(boundary)
            If next_ < 0 Then Exit Do
            Dim part = rest.Slice(0, next_).ToArray()
            Dim headerEnd = part.AsSpan().IndexOf(Encoding.ASCII.GetBytes(vbCrLf & vbCrLf))
            Dim header = Encoding.UTF8.GetString(part, 0, headerEnd)
            Dim content = part.AsSpan(headerEnd + 4, part.Length - headerEnd - 6).ToArray()
            Dim name = header.Split("name=")(1).Split(";"c)(0).Split(vbCr)(0).Trim().Trim(""""c)
            If header.Contains("filename=") Then
                File.WriteAllBytes(Path.Combine(folder, name & ".zip"), content)
            Else
                fields(name) = Encoding.UTF8.GetString(content)
            End If
            start += boundary.Length + next_
        Loop
        File.WriteAllText(Path.Combine(folder, "fields.json"), JsonSerializer.Serialize(fields))
        Return DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
    End Function
End Module
