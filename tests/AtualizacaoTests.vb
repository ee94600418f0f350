' Each test publishes its own folder on the download server's stand-in (stubs/servidor.sh) and runs
' the update in a scratch working folder, where Mono keeps C:\Servico\Start\... as file names.
Public Class AtualizacaoTests
    Implements IDisposable
    ''' <summary>
    ''' Each test gets its own random scratch folder, which holds both the published files and the
    ''' update's output.
    ''' </summary>
    ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Saved so that Dispose can undo the working-folder change made by Publicar.
    ''' </summary>
    ReadOnly PastaAnterior As String = Environment.CurrentDirectory
    ReadOnly Programa As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ZenvoNor.exe")
    Dim Servidor As Process

    ''' <summary>
    ''' The arquivos array is read as pairs: a file name at each even index and its bytes at the
    ''' next one.
    ''' </summary>
    Private Sub Publicar(ByVal lista As String, ParamArray arquivos() As Object)
        Dim publicado = Path.Combine(Pasta, "publicado")
        Directory.CreateDirectory(publicado)
        File.WriteAllText(Path.Combine(publicado, "Download.txt"), lista)
        For i = 0 To arquivos.Length - 1 Step 2
            File.WriteAllBytes(Path.Combine(publicado, arquivos(i)), arquivos(i + 1))
        Next
        ' Binding port 0 makes the OS pick a free port, and the listener is stopped so the server
        ' script can bind that port.
        Dim livre As New TcpListener(Net.IPAddress.Loopback, 0)
        livre.Start()
        Dim porta = CType(livre.LocalEndpoint, Net.IPEndPoint).Port
        livre.Stop()
        ' Standard error is redirected so the path-traversal test can inspect what the script
        ' wrote.
        Dim info As New ProcessStartInfo("bash", String.Format("""{0}"" ""{1}"" {2}", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "servidor.sh"), publicado, porta))
        info.UseShellExecute = False
        info.RedirectStandardError = True
        Servidor = Process.Start(info)
        ' Polls up to 100 times at 100 ms intervals, about 10 s, until the server accepts a
        ' connection; if it never does, the loop ends and the test goes on.
        For tentativa = 1 To 100
            Try
                Using cliente As New TcpClient("127.0.0.1", porta)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        ' Processes started afterwards inherit this variable, which holds the server's base URL.
        Environment.SetEnvironmentVariable("ZENVONOR_LINK", "http://127.0.0.1:" & porta & "/")
        Environment.CurrentDirectory = Pasta
    End Sub

    Private Function Local(ByVal nome As String) As String
        ' Off Windows, "C:\Servico\Start\Novo.txt" is not rooted, so it becomes one file name
        ' inside Pasta.
        Return Path.Combine(Pasta, "C:\Servico\Start\" & nome)
    End Function

    Private Function Aleatorio(ByVal tamanho As Integer) As Byte()
        Dim dados(tamanho - 1) As Byte
        ' Seeding with the size makes the bytes repeatable, and calls with different sizes give
        ' different data.
        Call New Random(tamanho).NextBytes(dados)
        Return dados
    End Function

    <Fact>
    Public Sub Programa_abre_atualiza_e_fecha_sozinho()
        Dim novo = Aleatorio(300000)
        Publicar("Novo.txt|1.0", "Novo.txt", novo)
        Dim info As New ProcessStartInfo("mono", """" & Programa & """")
        info.UseShellExecute = False
        Using programa = Process.Start(info)
            Assert.True(programa.WaitForExit(60000), "ZenvoNor.exe did not close by itself")
        End Using
        Assert.Equal(novo, File.ReadAllBytes(Local("Novo.txt")))
        Assert.True(File.Exists(Local("Setup 64Bit Exe como administrador.bat")))
    End Sub

    <Fact>
    Public Sub Instalar_baixa_o_que_falta_ou_esta_desatualizado_e_grava_o_bat()
        Dim novo = Aleatorio(300000)
        Dim remoto = Aleatorio(100)
        ' Atual.dll and Velho.dll are served the same bytes, so only their listed versions explain
        ' why one is kept and the other is replaced; the line without a pipe and the blank lines
        ' must not stop the install.
        Publicar("Novo.txt|1.0" & vbLf & "Leiame" & vbLf & "Atual.dll|1.0.0.0" & vbLf & "Velho.dll|2.0.0.0" & vbLf & vbLf, "Novo.txt", novo, "Atual.dll", remoto, "Velho.dll", remoto)
        Directory.CreateDirectory(Path.Combine(Pasta, "C:\Servico\Start"))
        File.Copy(Programa, Local("Atual.dll"))
        File.Copy(Programa, Local("Velho.dll"))
        ' The old content lets the assertion below prove that the .bat was rewritten.
        File.WriteAllText(Local("Setup 64Bit Exe como administrador.bat"), "antigo")

        Call New InstalarClass().Instalar()

        Assert.Equal(novo, File.ReadAllBytes(Local("Novo.txt")))
        Assert.Equal(File.ReadAllBytes(Programa), File.ReadAllBytes(Local("Atual.dll")))
        Assert.Equal(remoto, File.ReadAllBytes(Local("Velho.dll")))
        Assert.StartsWith("@echo off", File.ReadAllText(Local("Setup 64Bit Exe como administrador.bat")))
        Assert.Matches("^.+ de .+ baixando$", Global.ZenvoNor.My.MyProject.Forms.UpdateForm.lblProgress.Text)
    End Sub

    <Fact>
    Public Sub Instalar_recusa_entrada_que_sai_da_pasta_Start()
        Dim novo = Aleatorio(10)
        Publicar("..\Fora.txt|1.0" & vbLf & "Novo.txt|1.0", "Fora.txt", Aleatorio(20), "Novo.txt", novo)

        Call New InstalarClass().Instalar()

        Assert.Equal(novo, File.ReadAllBytes(Local("Novo.txt")))
        Assert.Empty(Directory.GetFileSystemEntries(Pasta, "*Fora*"))
        ' The server is killed first because ReadToEnd returns only after the stream closes; the
        ' check relies on the script writing requested paths to standard error.
        Servidor.Kill()
        Servidor.WaitForExit()
        Assert.DoesNotContain("Fora", Servidor.StandardError.ReadToEnd())
    End Sub

    <Fact>
    Public Sub FormatFileSize_escolhe_a_unidade_pelo_tamanho()
        Assert.Equal("500 bytes", DownloadClass.FormatFileSize(500))
        ' 1536 / 1024 = 1.5, which is formatted as "1.50 KB".
        Assert.Equal("1.50 KB", DownloadClass.FormatFileSize(1536))
        Assert.Equal("2.00 MB", DownloadClass.FormatFileSize(2L * 1024 * 1024))
        Assert.Equal("3.00 GB", DownloadClass.FormatFileSize(3L * 1024 * 1024 * 1024))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = PastaAnterior
        ' This check skips a server that was never started or was already killed by a test.
        If Servidor IsNot Nothing AndAlso Not Servidor.HasExited Then Servidor.Kill()
    End Sub
End Class
