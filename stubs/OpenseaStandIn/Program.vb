' Stand-in for opensea.io and its wallet, not the real marketplace: a small working replacement
' that the program's browser reaches here, where no network is. It is an HTTP proxy on
' 127.0.0.1:<port> that tunnels CONNECT opensea.io:443 and www.opensea.io:443 (and no other host)
' to its own HTTPS server, whose certificate it signs with a CA that it makes at start. It serves
' the marketplace's pages and the wallet's windows with the elements that Form_Main looks up, keeps
' what it is sent, and prints one line for each request, item created, listing and unlock.
' Usage: OpenseaStandIn <port> <wallet password> <Chromium policy file to write>
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.AspNetCore.Builder
Imports Microsoft.AspNetCore.Hosting
Imports Microsoft.AspNetCore.Http
Imports Microsoft.Extensions.Hosting

Module Program
    Class Item
        Public Id As Integer
        Public Collection, Name, Description, Chain, FileName, Price As String
        Public FileSize As Long
    End Class

    ReadOnly Items As New List(Of Item)
    Dim WalletPassword As String
    Dim WalletUnlocked As Boolean

    Sub Main(args As String())
        Dim port = Integer.Parse(args(0))
        WalletPassword = args(1)
        Dim ca = MakeCertificate("CN=OpenSea stand-in CA", Nothing)
        Dim site = MakeCertificate("CN=opensea.io", ca)

        Dim builder = WebApplication.CreateBuilder()
        builder.Configuration("Logging:LogLevel:Default") = "None"
        builder.WebHost.ConfigureKestrel(Sub(o) o.Listen(IPAddress.Loopback, port + 1, Sub(l) l.UseHttps(site)))
        Dim app = builder.Build()
        app.Run(AddressOf Serve)
        app.Start()

        Dim proxy As New TcpListener(IPAddress.Loopback, port)
        proxy.Start()
        ' Written once the stand-in listens: Chromium goes through it and trusts its CA.
        File.WriteAllText(args(2), "{""ProxySettings"": {""ProxyMode"": ""fixed_servers"", ""ProxyServer"": ""127.0.0.1:" & port &
                          """}, ""CACertificates"": [""" & Convert.ToBase64String(ca.RawData) & """]}")
        Console.WriteLine("stand-in: proxy on 127.0.0.1:" & port)
        While True
            Dim client = proxy.AcceptTcpClient()
            Task.Run(Function() Tunnel(client, port + 1))
        End While
    End Sub

    ''' <summary>
    ''' A CA certificate when issuer is Nothing, else a certificate for opensea.io and www.opensea.io
    ''' signed by the issuer.
    ''' </summary>
    Function MakeCertificate(subject As String, issuer As X509Certificate2) As X509Certificate2
        Dim key = RSA.Create(2048)
        Dim request As New CertificateRequest(subject, key, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
        request.CertificateExtensions.Add(New X509BasicConstraintsExtension(issuer Is Nothing, False, 0, True))
        If issuer Is Nothing Then
            request.CertificateExtensions.Add(New X509KeyUsageExtension(X509KeyUsageFlags.KeyCertSign, True))
            Return request.CreateSelfSigned(DateTimeOffset.Now.AddDays(-1), DateTimeOffset.Now.AddDays(30))
        End If
        Dim names As New SubjectAlternativeNameBuilder()
        names.AddDnsName("opensea.io")
        names.AddDnsName("www.opensea.io")
        request.CertificateExtensions.Add(names.Build())
        request.CertificateExtensions.Add(New X509EnhancedKeyUsageExtension(New OidCollection From {New Oid("1.3.6.1.5.5.7.3.1")}, False))
        Dim serial = BitConverter.GetBytes(DateTime.Now.Ticks)
        Using signed = request.Create(issuer, issuer.NotBefore, issuer.NotAfter, serial)
            Return X509CertificateLoader.LoadPkcs12(signed.CopyWithPrivateKey(key).Export(X509ContentType.Pfx), Nothing)
        End Using
    End Function

    ''' <summary>
    ''' Answers one proxy connection: a CONNECT to opensea.io is joined to the HTTPS server, anything
    ''' else is refused.
    ''' </summary>
    Async Function Tunnel(client As TcpClient, httpsPort As Integer) As Task
        Using client
            Dim stream = client.GetStream()
            Dim head As New Text.StringBuilder()
            While Not head.ToString().EndsWith(vbCrLf & vbCrLf)
                Dim b = stream.ReadByte()
                If b < 0 Then Return
                head.Append(ChrW(b))
            End While
            Dim words = head.ToString().Split(" "c)
            If words(0) <> "CONNECT" OrElse Not {"opensea.io:443", "www.opensea.io:443"}.Contains(words(1).ToLowerInvariant()) Then
                Await stream.WriteAsync(Text.Encoding.ASCII.GetBytes("HTTP/1.1 403 Forbidden" & vbCrLf & "Content-Length: 0" & vbCrLf & vbCrLf))
                Return
            End If
            Await stream.WriteAsync(Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 Connection established" & vbCrLf & vbCrLf))
            Using server As New TcpClient()
                Await server.ConnectAsync(IPAddress.Loopback, httpsPort)
                Dim upstream = server.GetStream()
                Await Task.WhenAny(stream.CopyToAsync(upstream), upstream.CopyToAsync(stream))
            End Using
        End Using
    End Function

    Function H(text As String) As String
        Return WebUtility.HtmlEncode(text)
    End Function

    ''' <summary>
    ''' A dialog whose close button holds an i element, at /html/body/div[n]/div/div/div/div[2]/button
    ''' when n - 1 divs stand before it in the body.
    ''' </summary>
    Function Dialog(id As String, text As String, shown As Boolean) As String
        Return $"<div id=""{id}"" style=""display:{If(shown, "block", "none")}""><div><div><div><div>{text}</div><div>" &
               $"<button onclick=""document.getElementById('{id}').style.display='none'""><i>&#10005;</i></button></div></div></div></div></div>"
    End Function

    Function FindItem(id As String) As Item
        SyncLock Items
            Return Items.FirstOrDefault(Function(i) i.Id.ToString() = id)
        End SyncLock
    End Function

    Function Listing(item As Item) As String
        Return If(item.Price Is Nothing, "not listed", "listed at " & H(item.Price))
    End Function

    Function ItemPage(item As Item, created As Boolean) As String
        Return $"<div id=""main""><div><div><div><div><span>{H(item.Name)}</span><span><a href=""/assets/{item.Id}/sell"">Sell</a></span></div></div>" &
               $"<p>{H(item.Description)}</p><p>Chain: {H(item.Chain)}. File: {H(item.FileName)}, {item.FileSize} bytes. " &
               Listing(item) & "</p></div></div></div>" &
               "<div></div><div></div><div></div>" & Dialog("created", "You created " & H(item.Name), created)
    End Function

    Async Function Serve(context As HttpContext) As Task
        Dim request = context.Request
        Dim path = request.Path.Value
        Console.WriteLine($"{request.Method} https://{request.Host}{path}")
        Dim form = If(request.HasFormContentType, Await request.ReadFormAsync(), Nothing)
        Dim parts = path.Split("/"c)
        Dim body As String = Nothing
        If path = "/" Then
            body = "<div id=""main""><div><div><div>OpenSea stand-in</div><div><div><div><div><a href=""/login"">Log in</a></div></div></div></div></div></div></div>"
        ElseIf path = "/login" Then
            body = "<div id=""__next""><div><div><nav><ul><li><button onclick=""show('wallets')"">Connect wallet</button></li></ul></nav></div>" &
                   "<aside id=""wallets"" style=""display:none""><div><div><ul><li>Coinbase</li><li>WalletConnect</li><li>Fortmatic</li><li>Portis</li>" &
                   "<li><button onclick=""show('wallet')"">Browser wallet</button></li></ul></div></div></aside>" &
                   "<aside id=""wallet"" style=""display:none""><div>Choose your wallet</div><div><div><div>Installed</div><div><ul><li>Other</li>" &
                   "<li><button onclick=""window.open('/wallet/unlock', 'wallet', 'width=360,height=540')""><div><img alt=""wallet"" style=""width:32px;height:32px""></div>" &
                   "<div>Browser wallet</div></button></li></ul></div></div></div></aside></div></div>" &
                   "<script>function show(id) { document.getElementById(id).style.display = 'block' }</script>"
        ElseIf parts.Length = 3 AndAlso parts(1) = "collection" Then
            Dim list As New Text.StringBuilder()
            SyncLock Items
                For Each item In Items.Where(Function(i) i.Collection = parts(2))
                    list.Append($"<li><a href=""/assets/{item.Id}"">{H(item.Name)}</a>: {H(item.Chain)}, {Listing(item)}</li>")
                Next
            End SyncLock
            body = $"<div id=""main""><div><div><div><span><a href=""/asset/create?collection={H(parts(2))}"">Add item</a></span></div>" &
                   $"<h1>{H(parts(2))}</h1><ul>{list}</ul></div></div></div>"
        ElseIf path = "/asset/create" AndAlso form Is Nothing Then
            body = "<div id=""__next""><div><main id=""main""><div><div><section><div><h1>Create new item</h1></div><div>" &
                   "<form method=""post"" action=""/asset/create"" enctype=""multipart/form-data"">" &
                   $"<input type=""hidden"" name=""collection"" value=""{H(request.Query("collection"))}"">" &
                   "<div>Image, video or audio <input type=""file"" id=""media"" name=""media""></div>" &
                   "<div>Name <input id=""name"" name=""name""></div>" &
                   "<div>Description <textarea id=""description"" name=""description""></textarea></div><div></div><div></div><div></div>" &
                   "<div><div><div>Blockchain</div><div onclick=""document.getElementById('chain').style.display = 'inline'"">Ethereum &#9662;</div></div>" &
                   "<input id=""chain"" name=""chain"" placeholder=""Ethereum"" style=""display:none""></div><div></div>" &
                   "<div><div><span><button type=""submit"">Create</button></span></div></div></form></div></section></div></div></main></div></div>"
        ElseIf path = "/asset/create" Then
            Dim media = form.Files("media")
            Dim item As New Item With {.Collection = form("collection"), .Name = form("name"), .Description = form("description"),
                .Chain = If(form("chain").ToString() = "", "Ethereum", form("chain").ToString()),
                .FileName = media?.FileName, .FileSize = If(media Is Nothing, 0, media.Length)}
            SyncLock Items
                item.Id = Items.Count + 1
                Items.Add(item)
            End SyncLock
            Console.WriteLine($"created item {item.Id} in {item.Collection}: name={item.Name}; description={item.Description}; " &
                              $"chain={item.Chain}; file={item.FileName}; size={item.FileSize}")
            body = ItemPage(item, True)
        ElseIf parts.Length >= 3 AndAlso parts(1) = "assets" AndAlso FindItem(parts(2)) IsNot Nothing Then
            Dim item = FindItem(parts(2))
            If parts.Length = 3 Then
                body = ItemPage(item, False)
            Else
                body = $"<div id=""main""><h1>List {H(item.Name)} for sale</h1>" &
                       "<form onsubmit=""document.getElementById('confirm').style.display = 'inline'; return false"">Price <input name=""price""> " &
                       "<button type=""submit"">Complete listing</button> <button id=""confirm"" type=""button"" style=""display:none"" " &
                       "class=""Blockreact__Block-sc-1xf18x6-0 Buttonreact__StyledButton-sc-glfma3-0 bhqEJb fzwDgL"" " &
                       $"onclick=""window.open('/wallet/sign?item={item.Id}&amp;price=' + encodeURIComponent(this.form.price.value), 'wallet', 'width=360,height=540')"">" &
                       "Sign with wallet</button></form></div><div></div><div></div>" & Dialog("listed", "Your item is listed", False)
            End If
        ElseIf path = "/wallet/sign" AndAlso form Is Nothing Then
            body = $"<div id=""app-content""><h2>Signature request</h2><p>List item {H(request.Query("item"))} at {H(request.Query("price"))}</p>" &
                   $"<form method=""post""><input type=""hidden"" name=""item"" value=""{H(request.Query("item"))}"">" &
                   $"<input type=""hidden"" name=""price"" value=""{H(request.Query("price"))}"">" &
                   "<button type=""submit"" data-testid=""request-signature__sign"">Sign</button></form></div>"
        ElseIf path = "/wallet/sign" AndAlso WalletUnlocked AndAlso FindItem(form("item")) IsNot Nothing Then
            Dim item = FindItem(form("item"))
            ' Signing here only stores the typed price text, and only once the unlock password has
            ' matched; nothing is signed with a key and no chain is written, unlike a real
            ' wallet's signature request.
            item.Price = form("price")
            Console.WriteLine($"listed item {item.Id} ({item.Name}) at {item.Price}")
            body = "<p>Signed.</p><script>var listed = opener && opener.document.getElementById('listed');" &
                   "if (listed) listed.style.display = 'block'; setTimeout(function () { close() }, 1000)</script>"
        ElseIf path = "/wallet/unlock" AndAlso form IsNot Nothing AndAlso form("password") = WalletPassword Then
            WalletUnlocked = True
            Console.WriteLine("wallet unlocked")
            body = "<p>Unlocked.</p><script>setTimeout(function () { close() }, 1000)</script>"
        ElseIf path = "/wallet/unlock" Then
            If form IsNot Nothing Then Console.WriteLine("wallet refused a wrong password")
            body = $"<form method=""post""><div id=""app-content""><div><div><h2>Welcome back!</h2><p>{If(form Is Nothing, "", "Incorrect password")}</p></div>" &
                   "<div><div><input type=""password"" id=""password"" name=""password""><div><button type=""submit"">Unlock</button></div></div></div></div></div></form>"
        End If
        If body Is Nothing Then
            context.Response.StatusCode = 404
            body = "<p>Not found</p>"
        End If
        context.Response.ContentType = "text/html; charset=utf-8"
        Await context.Response.WriteAsync("<!DOCTYPE html><html><head><title>OpenSea</title></head><body>" & body & "</body></html>")
    End Function
End Module
