' Runs a small HTTP server on TCP port 8765 so that a phone on the same network can act as a
' barcode scanner for the desktop program. Démarrer resolves the local IPv4 address used by
' UrlScanner, starts the listener and starts a background accept loop. Each accepted connection
' gets its own background thread, which parses one request, answers it and closes. The root page
' either reads codes live with the browser's BarcodeDetector and posts them to /scan, or uploads a
' photo to /decode, where ZXing decodes it. A non-empty POST to /scan raises ScanReçu on that
' connection's worker thread, not on the caller's thread.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports ZXing
Imports ZXing.Common

Public Class ScannerServeur

    ''' <summary>
    ''' Carries the trimmed body of each non-blank POST to /scan and is raised on the per-connection
    ''' worker thread, so UI handlers have to marshal back themselves.
    ''' </summary>
    Public Event ScanReçu(code As String)

    Private _listener As TcpListener
    Private _thread   As Thread
    ''' <summary>
    ''' Cleared by Arrêter, but the accept loop only tests it between connections, so stopping
    ''' relies on Stop making the blocking accept throw.
    ''' </summary>
    Private _actif As Boolean = False
    ''' <summary>
    ''' The same fixed port goes into the listener, the URL shown to the user and the firewall rule.
    ''' </summary>
    Private ReadOnly _Port As Integer = 8765
    ''' <summary>
    ''' Stays empty until Démarrer runs, which makes UrlScanner return an empty string before the
    ''' first start.
    ''' </summary>
    Private _adresseIP As String = ""

    Public ReadOnly Property Port As Integer
        Get
            Return _Port
        End Get
    End Property

    Public ReadOnly Property AdresseIP As String
        Get
            Return _adresseIP
        End Get
    End Property

    Public ReadOnly Property UrlScanner As String
        Get
            Return If(String.IsNullOrEmpty(_adresseIP), "", $"http://{_adresseIP}:{Port}")
        End Get
    End Property

    ''' <summary>
    ''' The address is resolved before the bind, so AdresseIP is filled even when the listener
    ''' cannot start and the function returns False.
    ''' </summary>
    Public Function Démarrer() As Boolean
        _adresseIP = ObtenirIPLocale()
        ' The placeholder keeps the displayed URL visibly unusable instead of blank when no IPv4
        ' address was found.
        If String.IsNullOrEmpty(_adresseIP) Then _adresseIP = "???.???.???.???"
        Try
            ' IPAddress.Any accepts on every interface, not only on the address shown to the user.
            _listener = New TcpListener(IPAddress.Any, Port)
            _listener.Start()
            ' Set before the thread starts so the loop's first test of _actif passes.
            _actif = True
            ' A background thread does not keep the process alive when the application exits.
            _thread = New Thread(AddressOf BoucleÉcoute) With {
                .IsBackground = True,
                .Name         = "ScannerWiFi"
            }
            _thread.Start()
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Sub Arrêter()
        ' Stopping the listener makes the pending AcceptTcpClient throw, which ends BoucleÉcoute;
        ' connections already handed to worker threads run to completion.
        _actif = False
        Try : _listener?.Stop() : Catch : End Try
    End Sub

    ''' <summary>
    ''' Adds an inbound TCP allow rule for the port through PowerShell's firewall cmdlets, only when
    ''' no rule with that display name exists yet, so repeated calls do not create duplicates.
    ''' Refusing the elevation prompt throws, and that failure is swallowed like every other one.
    ''' </summary>
    Public Sub OuvrirPortPareFeu()
        Try
            Dim r As String = $"ZalriVel Scanner"
            Dim ps As String = String.Format("$r='{0}';$p={1};", r, Port) & _
                "if(!(Get-NetFirewallRule -DisplayName $r -ErrorAction SilentlyContinue)){" & _
                "New-NetFirewallRule -DisplayName $r -Direction Inbound " & _
                "-Protocol TCP -LocalPort $p -Action Allow | Out-Null}"
            ' The runas verb only takes effect with UseShellExecute set to True, and it is what
            ' requests administrator rights.
            Dim psi As New ProcessStartInfo("powershell.exe") With {
                .Arguments       = $"-NoProfile -NonInteractive -WindowStyle Hidden -Command ""{ps}""",
                .UseShellExecute = True,
                .Verb            = "runas",
                .WindowStyle     = ProcessWindowStyle.Hidden
            }
            Dim proc As Process = Process.Start(psi)
            ' Waits at most 8 seconds, then returns without checking the exit code, whether or not
            ' the rule was created.
            If proc IsNot Nothing Then proc.WaitForExit(8000)
        Catch
        End Try
    End Sub

    Private Sub BoucleÉcoute()
        While _actif
            Try
                Dim client As TcpClient = _listener.AcceptTcpClient()
                ' The 15-second timeouts make a stalled read or write throw inside GérerClient
                ' instead of leaving that thread blocked indefinitely.
                client.ReceiveTimeout = 15000
                client.SendTimeout    = 15000
                ' One thread per connection keeps a slow phone from delaying the next accept.
                Dim t As New Thread(Sub() GérerClient(client)) With {.IsBackground = True}
                t.Start()
            Catch
                ' Any accept failure, including the one caused by Arrêter, ends the loop for good,
                ' and listening again needs a new Démarrer.
                Exit While
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Handles exactly one request per connection: headers into a 64 KiB buffer, then method, path
    ''' and Content-Length, then the body, a route on the path, and a response with Connection:
    ''' close. Every exception is swallowed, so a broken connection just receives no answer.
    ''' </summary>
    Private Sub GérerClient(client As TcpClient)
        Try
            Using client
                Using stream As NetworkStream = client.GetStream()

                    ' New Byte(65535) allocates 65536 bytes; headers longer than that are cut off
                    ' at the end of the buffer.
                    Dim buf As Byte() = New Byte(65535) {}
                    Dim lu As Integer = 0, sepPos As Integer = -1
                    ' Reads until the CR LF CR LF that ends HTTP headers appears, the buffer is
                    ' full, or the peer stops sending. The whole received prefix is rescanned
                    ' after each read, so a separator split across two reads is still found. Bytes
                    ' after the separator, the start of the body, may already be in buf.
                    Do
                        If lu >= buf.Length Then Exit Do
                        Dim n As Integer = stream.Read(buf, lu, buf.Length - lu)
                        If n <= 0 Then Exit Do
                        lu += n
                        For i As Integer = 0 To lu - 4
                            If buf(i) = 13 AndAlso buf(i+1) = 10 AndAlso
                               buf(i+2) = 13 AndAlso buf(i+3) = 10 Then
                                ' sepPos is the index of the first body byte; for example, headers
                                ' of 120 bytes including the final CR LF CR LF give sepPos 120.
                                sepPos = i + 4 : Exit For
                            End If
                        Next
                    Loop While sepPos <= 0
                    ' Accepts headers that end with a bare LF LF.
                    If sepPos < 0 Then
                        For i As Integer = 0 To lu - 2
                            If buf(i) = 10 AndAlso buf(i+1) = 10 Then
                                sepPos = i + 2 : Exit For
                            End If
                        Next
                    End If

                    ' With no separator found, everything read is treated as headers.
                    Dim headerStr As String = Encoding.UTF8.GetString(buf, 0, If(sepPos > 0, sepPos, lu))

                    ' For example, 'POST /scan?x=1 HTTP/1.1' gives method POST and, once the query
                    ' string is dropped, path /scan.
                    Dim reqLine As String() = headerStr.Split(vbLf)(0).Trim().Split(" "c)
                    Dim methodHttp As String = If(reqLine.Length > 0, reqLine(0).Trim().ToUpper(), "GET")
                    Dim path As String = If(reqLine.Length > 1, reqLine(1).Trim(), "/")
                    If path.Contains("?") Then path = path.Split("?"c)(0)

                    ' Only the first Content-Length header counts. An unparsable value makes
                    ' TryParse leave 0, so no body is read beyond what is already in the buffer.
                    Dim contentLength As Long = 0
                    For Each line As String In headerStr.Split(vbLf)
                        If line.TrimStart().StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase) Then
                            Long.TryParse(line.Substring(line.IndexOf(":"c) + 1).Trim(), contentLength)
                            Exit For
                        End If
                    Next

                    Dim corpsBytes As Byte() = Nothing
                    If contentLength > 0 AndAlso sepPos > 0 Then
                        ' Caps the body at 10,000,000 bytes; any larger declared length is cut,
                        ' and the rest stays unread on the socket.
                        Dim maxTaille As Integer = CInt(Math.Min(contentLength, 10000000))
                        Dim corpsArr As Byte() = New Byte(maxTaille - 1) {}

                        ' Copies the body bytes that arrived with the headers, then reads the
                        ' remainder in chunks of at most 8192 bytes. For example, Content-Length
                        ' 5000 with 300 body bytes already in buf copies 300 and reads 4700 more.
                        Dim dejaLu As Integer = CInt(Math.Min(CLng(lu) - sepPos, CLng(maxTaille)))
                        If dejaLu > 0 Then Array.Copy(buf, sepPos, corpsArr, 0, dejaLu)
                        Dim reste As Integer = maxTaille - dejaLu
                        Dim idx   As Integer = dejaLu
                        While reste > 0
                            Dim x As Integer = stream.Read(corpsArr, idx, Math.Min(reste, 8192))
                            ' If the peer closes early, the array keeps trailing zero bytes up to
                            ' the declared length.
                            If x <= 0 Then Exit While
                            idx += x : reste -= x
                        End While
                        corpsBytes = corpsArr
                    End If

                    Dim corps As String = ""
                    ' Bodies of 100,000 bytes or more, such as uploaded photos, are not converted
                    ' to text. In that case, or when no Content-Length was given, the text comes
                    ' from the body bytes that arrived with the headers.
                    If corpsBytes IsNot Nothing AndAlso corpsBytes.Length < 100000 Then
                        corps = Encoding.UTF8.GetString(corpsBytes).Trim()
                    ElseIf sepPos > 0 AndAlso lu > sepPos Then
                        corps = Encoding.UTF8.GetString(buf, sepPos, lu - sepPos).Trim()
                    End If

                    Dim réponse As String      = ""
                    Dim statut As String       = "200 OK"
                    Dim typeContenu As String  = "text/html; charset=utf-8"

                    ' Routing ignores the path's case, and the method matters only on /scan; a GET
                    ' to /decode reads no body and so answers NOTFOUND.
                    Select Case path.ToLower()

                        Case "/"
                            réponse = PageScannerHTML()

                        Case "/scan"

                            ' Only a non-blank POST body raises ScanReçu, but every request to
                            ' /scan gets 200 OK, so the page cannot tell whether a handler used
                            ' the code.
                            If methodHttp = "POST" AndAlso Not String.IsNullOrWhiteSpace(corps) Then
                                RaiseEvent ScanReçu(corps.Trim())
                            End If
                            réponse      = "OK"
                            typeContenu  = "text/plain; charset=utf-8"

                        Case "/decode"

                            ' Passes the raw body bytes rather than the text, because the page
                            ' posts a JPEG blob.
                            réponse      = DécoderImage(corpsBytes)
                            typeContenu  = "text/plain; charset=utf-8"

                        Case "/ping"
                            réponse      = "ZalriVel SCANNER OK"
                            typeContenu  = "text/plain; charset=utf-8"

                        Case Else
                            réponse     = "Not Found"
                            statut      = "404 Not Found"
                            typeContenu = "text/plain"
                    End Select


                    Dim corpsRéponse As Byte() = Encoding.UTF8.GetBytes(réponse)
                    ' Content-Length is the UTF-8 byte count rather than the character count, so
                    ' accented page text is sized correctly. The wildcard CORS header lets pages
                    ' from other origins call these endpoints.
                    Dim header As String =
                        $"HTTP/1.1 {statut}" & vbCrLf &
                        $"Content-Type: {typeContenu}" & vbCrLf &
                        $"Content-Length: {corpsRéponse.Length}" & vbCrLf &
                        $"Access-Control-Allow-Origin: *" & vbCrLf &
                        $"Cache-Control: no-cache" & vbCrLf &
                        $"Connection: close" & vbCrLf &
                        vbCrLf
                    ' ASCII is enough here because every value written into the header is ASCII.
                    Dim headerBytes As Byte() = Encoding.ASCII.GetBytes(header)
                    stream.Write(headerBytes, 0, headerBytes.Length)
                    stream.Write(corpsRéponse, 0, corpsRéponse.Length)

                End Using
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text of the first code ZXing finds. It returns NOTFOUND when the body is
    ''' missing, when GDI+ cannot load the image, or when no code is readable, and the page compares
    ''' against that literal.
    ''' </summary>
    Private Function DécoderImage(imageBytes As Byte()) As String

        If imageBytes Is Nothing OrElse imageBytes.Length = 0 Then Return "NOTFOUND"

        Try
            Using ms As New MemoryStream(imageBytes)
                Using bmp As New Bitmap(ms)

                    Dim rect  As New Rectangle(0, 0, bmp.Width, bmp.Height)
                    ' Locking as Format32bppArgb converts any source format to 4 bytes per pixel,
                    ' stored in memory as B, G, R, A, which is the BGRA32 layout given to ZXing.
                    Dim bmpD  As BitmapData = bmp.LockBits(rect,
                                                            ImageLockMode.ReadOnly,
                                                            System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                    ' For 32-bit pixels a row takes width times 4 bytes; for example, a 900x600
                    ' image gives stride 3600 and a 2,160,000-byte array.
                    Dim bytes As Byte() = New Byte(Math.Abs(bmpD.Stride) * bmp.Height - 1) {}
                    Marshal.Copy(bmpD.Scan0, bytes, 0, bytes.Length)
                    ' Unlocking right after the copy leaves ZXing working on a managed array while
                    ' the bitmap can be disposed.
                    bmp.UnlockBits(bmpD)

                    Dim src   As New ZXing.RGBLuminanceSource(bytes, bmp.Width, bmp.Height,
                                                               ZXing.RGBLuminanceSource.BitmapFormat.BGRA32)
                    ' HybridBinarizer thresholds local blocks rather than the whole image, which
                    ' suits unevenly lit phone photos.
                    Dim bin   As New ZXing.BinaryBitmap(New HybridBinarizer(src))

                    Dim reader As New ZXing.MultiFormatReader()
                    Dim hints  As New Dictionary(Of ZXing.DecodeHintType, Object)()
                    ' TRY_HARDER trades speed for accuracy, and with no format hint
                    ' MultiFormatReader tries every format it supports.
                    hints(ZXing.DecodeHintType.TRY_HARDER) = True
                    ' Whether the reader returns Nothing or throws, a failed decode ends in
                    ' NOTFOUND.
                    Dim res    As ZXing.Result = reader.decode(bin, hints)

                    If Not res Is Nothing Then Return res.Text
                End Using
            End Using
        Catch
        End Try

        Return "NOTFOUND"
    End Function

    Private Function ObtenirIPLocale() As String
        Try
            ' Connecting a UDP socket sends no packet; it only makes the OS choose the outgoing
            ' route, whose local address is the LAN address a phone can reach. The port number
            ' only completes the endpoint.
            Using sock As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.IP)
                sock.Connect(My.Settings.LocalIpProbeHost, 65530)
                Return DirectCast(sock.LocalEndPoint, IPEndPoint).Address.ToString()
            End Using
        Catch
            Try
                ' Fallback when the probe fails: take the first IPv4 host address not starting
                ' with 169., which skips the self-assigned 169.254 range.
                For Each addr As IPAddress In Dns.GetHostEntry(Dns.GetHostName()).AddressList
                    If addr.AddressFamily = AddressFamily.InterNetwork AndAlso
                       Not addr.ToString().StartsWith("169.") Then
                        Return addr.ToString()
                    End If
                Next
            Catch : End Try
            ' An empty result makes Démarrer fall back to the placeholder address.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Builds the whole page served at / as one string, with inline CSS and script and no external
    ''' resources.
    ''' </summary>
    Private Function PageScannerHTML() As String
        Dim sb As New StringBuilder()
        sb.AppendLine("<!DOCTYPE html>")
        sb.AppendLine("<html lang='fr'>")
        sb.AppendLine("<head>")
        sb.AppendLine("<meta charset='utf-8'>")
        sb.AppendLine("<meta name='viewport' content='width=device-width,initial-scale=1,maximum-scale=1'>")
        sb.AppendLine("<title>ZalriVel Scanner</title>")
        sb.AppendLine("<style>")
        sb.AppendLine("*{box-sizing:border-box;margin:0;padding:0}")
        sb.AppendLine("body{background:#0f172a;color:#fff;font-family:Arial,sans-serif;")
        sb.AppendLine("  display:flex;flex-direction:column;align-items:center;min-height:100vh;padding:16px}")
        sb.AppendLine("h1{font-size:1.15em;color:#93c5fd;margin-bottom:4px}")
        sb.AppendLine("p.sub{font-size:.8em;color:#64748b;margin-bottom:12px}")
        sb.AppendLine("#video{width:100%;max-width:420px;border-radius:14px;")
        sb.AppendLine("  border:3px solid #4361ee;background:#1e293b;display:block}")
        sb.AppendLine("#bar-wrap{width:100%;max-width:420px;height:6px;background:#1e293b;")
        sb.AppendLine("  margin:6px 0;border-radius:3px;overflow:hidden}")
        sb.AppendLine("#bar{height:100%;width:0%;background:#4361ee;transition:width .3s}")
        sb.AppendLine("#status{margin:10px 0;font-size:1em;font-weight:700;text-align:center;min-height:28px}")
        sb.AppendLine("#last{font-size:.85em;color:#94a3b8;margin:4px 0 8px 0}")
        sb.AppendLine(".badge{background:#4361ee;color:#fff;padding:3px 12px;border-radius:16px;")
        sb.AppendLine("  display:inline-block;font-family:monospace;font-size:.95em}")
        sb.AppendLine(".ok{color:#4ade80}.err{color:#f87171}.warn{color:#fbbf24}")
        sb.AppendLine("#tip{margin-top:12px;font-size:.76em;color:#475569;text-align:center;line-height:1.8}")
        sb.AppendLine("#btnPhoto{display:none;width:100%;max-width:420px;padding:24px 0;font-size:1.4em;")
        sb.AppendLine("  background:#4361ee;color:#fff;border:none;border-radius:14px;margin:12px 0;cursor:pointer;letter-spacing:.5px}")
        sb.AppendLine("#btnPhoto:active{background:#2d4bd4;transform:scale(.98)}")
        sb.AppendLine("#inpPhoto{display:none}")
        sb.AppendLine("</style></head>")
        sb.AppendLine("<body>")
        sb.AppendLine("<h1>ZalriVel - Scanner</h1>")
        sb.AppendLine("<p class='sub'>Scannez un QR code ou code-barres produit</p>")
        ' playsinline and muted let mobile browsers autoplay the camera stream inside the page
        ' instead of going full screen.
        sb.AppendLine("<video id='video' autoplay playsinline muted></video>")
        sb.AppendLine("<div id='bar-wrap'><div id='bar'></div></div>")
        sb.AppendLine("<button id='btnPhoto' onclick='inpPhoto.click()'>&#128247;&nbsp; Scanner un code</button>")
        ' capture='environment' asks the phone to open the rear camera instead of a file picker.
        sb.AppendLine("<input id='inpPhoto' type='file' accept='image/*' capture='environment'>")
        sb.AppendLine("<div id='status'>Initialisation...</div>")
        sb.AppendLine("<div id='last'></div>")
        sb.AppendLine("<div id='tip'></div>")
        sb.AppendLine("<script>")
        ' lastCode and scanning debounce the live detector: a code held in view is sent once, then
        ' again only after 2.5 seconds.
        sb.AppendLine("var lastCode='',scanning=true;")
        sb.AppendLine("var video=document.getElementById('video');")
        sb.AppendLine("var statusEl=document.getElementById('status');")
        sb.AppendLine("var lastEl=document.getElementById('last');")
        sb.AppendLine("var bar=document.getElementById('bar');")
        sb.AppendLine("var btnPhoto=document.getElementById('btnPhoto');")
        sb.AppendLine("var inpPhoto=document.getElementById('inpPhoto');")
        sb.AppendLine("var tipEl=document.getElementById('tip');")
        sb.AppendLine("")
        ' Uses live camera mode only when getUserMedia succeeds and BarcodeDetector exists, and
        ' photo mode otherwise. Browsers expose getUserMedia only on secure origins, and this page
        ' is plain HTTP on a LAN address, so phones usually end up in photo mode.
        sb.AppendLine("function init(){")
        sb.AppendLine("  if(!navigator.mediaDevices||!navigator.mediaDevices.getUserMedia){")
        sb.AppendLine("    modeCapturePhoto(); return;")
        sb.AppendLine("  }")
        sb.AppendLine("  navigator.mediaDevices.getUserMedia({video:{facingMode:'environment',width:{ideal:1280}}})")
        sb.AppendLine("  .then(function(stream){")
        sb.AppendLine("    video.srcObject=stream; video.play();")
        sb.AppendLine("    statusEl.textContent='Pret - pointez vers un code';")
        sb.AppendLine("    statusEl.className='ok';")
        sb.AppendLine("    tipEl.textContent='Scan automatique actif (BarcodeDetector)';")
        sb.AppendLine("    if('BarcodeDetector' in window){ startDetector(); }")
        sb.AppendLine("    else{")
        sb.AppendLine("      statusEl.textContent='BarcodeDetector absent dans ce navigateur';")
        sb.AppendLine("      statusEl.className='warn';")
        sb.AppendLine("      video.style.display='none';")
        sb.AppendLine("      modeCapturePhoto();")
        sb.AppendLine("    }")
        sb.AppendLine("  }).catch(function(){ modeCapturePhoto(); });")
        sb.AppendLine("}")
        sb.AppendLine("")
        ' Photo mode scales the picture down, re-encodes it, sends it to /decode, and forwards any
        ' returned text to /scan just like a live detection.
        sb.AppendLine("function modeCapturePhoto(){")
        sb.AppendLine("  video.style.display='none';")
        sb.AppendLine("  btnPhoto.style.display='block';")
        sb.AppendLine("  statusEl.textContent='Pret - appuyez pour scanner';")
        sb.AppendLine("  statusEl.className='warn';")
        sb.AppendLine("  tipEl.textContent='Mode photo : le PC decode l image automatiquement.';")
        sb.AppendLine("  inpPhoto.addEventListener('change',function(){")
        sb.AppendLine("    var file=inpPhoto.files[0];")
        sb.AppendLine("    if(!file)return;")
        sb.AppendLine("    statusEl.textContent='Traitement...'; statusEl.className='warn';")
        sb.AppendLine("    bar.style.width='20%';")
        sb.AppendLine("    var img=new Image();")
        sb.AppendLine("    img.onload=function(){")
        ' The longer side becomes at most 900 px and the image is never enlarged; for example, a
        ' 4000x3000 photo gives scale 0.225 and a 900x675 canvas.
        sb.AppendLine("      var MAX=900;")
        sb.AppendLine("      var scale=Math.min(MAX/img.naturalWidth,MAX/img.naturalHeight,1);")
        sb.AppendLine("      var w=Math.round(img.naturalWidth*scale);")
        sb.AppendLine("      var h=Math.round(img.naturalHeight*scale);")
        sb.AppendLine("      var cv=document.createElement('canvas');")
        sb.AppendLine("      cv.width=w; cv.height=h;")
        sb.AppendLine("      cv.getContext('2d').drawImage(img,0,0,w,h);")
        sb.AppendLine("      URL.revokeObjectURL(img.src);")
        sb.AppendLine("      bar.style.width='50%';")
        ' JPEG at quality 0.92 keeps the upload small, far below the server's 10,000,000-byte body
        ' cap.
        sb.AppendLine("      cv.toBlob(function(blob){")
        sb.AppendLine("        fetch('/decode',{method:'POST',body:blob})")
        sb.AppendLine("        .then(function(r){return r.text();})")
        sb.AppendLine("        .then(function(code){")
        ' Clearing the input lets the same photo be picked again and still fire change.
        sb.AppendLine("          inpPhoto.value='';")
        sb.AppendLine("          bar.style.width='90%';")
        sb.AppendLine("          code=(code||'').trim();")
        ' NOTFOUND is the server's answer when no code was decoded.
        sb.AppendLine("          if(code&&code!='NOTFOUND'){")
        sb.AppendLine("            envoyerCode(code);")
        sb.AppendLine("          }else{")
        sb.AppendLine("            statusEl.textContent='Aucun code detecte - rapprochez puis reessayez';")
        sb.AppendLine("            statusEl.className='err';")
        sb.AppendLine("            bar.style.width='0%';")
        sb.AppendLine("          }")
        sb.AppendLine("        }).catch(function(e){")
        sb.AppendLine("          inpPhoto.value='';")
        sb.AppendLine("          statusEl.textContent='Erreur: '+e.message;")
        sb.AppendLine("          statusEl.className='err';")
        sb.AppendLine("          bar.style.width='0%';")
        sb.AppendLine("        });")
        sb.AppendLine("      },'image/jpeg',0.92);")
        sb.AppendLine("    };")
        sb.AppendLine("    img.src=URL.createObjectURL(file);")
        sb.AppendLine("  });")
        sb.AppendLine("}")
        sb.AppendLine("")
        ' Polls the video every 200 ms for the listed formats and uses only the first code found
        ' in a frame.
        sb.AppendLine("function startDetector(){")
        sb.AppendLine("  var det=new BarcodeDetector({formats:['qr_code','code_128','ean_13','ean_8','code_39','upc_a','upc_e','data_matrix']});")
        sb.AppendLine("  setInterval(function(){")
        ' readyState below 2 means no current frame is available yet.
        sb.AppendLine("    if(!scanning||video.readyState<2)return;")
        sb.AppendLine("    det.detect(video).then(function(codes){")
        sb.AppendLine("      if(codes.length>0){")
        sb.AppendLine("        var code=codes[0].rawValue.trim();")
        sb.AppendLine("        if(code&&code!==lastCode){")
        sb.AppendLine("          lastCode=code; scanning=false;")
        sb.AppendLine("          envoyerCode(code);")
        ' After 2.5 seconds the same code may be sent again and polling resumes.
        sb.AppendLine("          setTimeout(function(){lastCode='';scanning=true;},2500);")
        sb.AppendLine("        }")
        sb.AppendLine("      }")
        sb.AppendLine("    }).catch(function(){});")
        sb.AppendLine("  },200);")
        sb.AppendLine("}")
        sb.AppendLine("")
        ' Posts the code as plain text to /scan, where the server raises ScanReçu with it and
        ' replies OK.
        sb.AppendLine("function envoyerCode(code){")
        sb.AppendLine("  statusEl.innerHTML='Envoi: <span class=badge>'+code+'</span>';")
        sb.AppendLine("  bar.style.width='60%';")
        sb.AppendLine("  fetch('/scan',{method:'POST',headers:{'Content-Type':'text/plain'},body:code})")
        sb.AppendLine("  .then(function(r){")
        sb.AppendLine("    bar.style.width='100%';")
        ' r.ok reflects only the HTTP status, which /scan returns as 200 even for an empty body.
        sb.AppendLine("    if(r.ok){")
        sb.AppendLine("      statusEl.innerHTML='&#10003; Produit: <span class=badge>'+code+'</span>';")
        sb.AppendLine("      statusEl.className='ok';")
        sb.AppendLine("      lastEl.textContent='Dernier: '+code;")
        sb.AppendLine("      if(navigator.vibrate)navigator.vibrate(150);")
        sb.AppendLine("    }else{")
        sb.AppendLine("      statusEl.textContent='Erreur serveur '+r.status;")
        sb.AppendLine("      statusEl.className='err';")
        sb.AppendLine("    }")
        sb.AppendLine("    setTimeout(function(){bar.style.width='0%';},700);")
        sb.AppendLine("  }).catch(function(e){")
        sb.AppendLine("    statusEl.innerHTML='PC injoignable: '+e.message;")
        sb.AppendLine("    statusEl.className='err';")
        sb.AppendLine("  });")
        sb.AppendLine("}")
        sb.AppendLine("init();")
        sb.AppendLine("</script>")
        sb.AppendLine("</body></html>")
        Return sb.ToString()
    End Function

End Class
