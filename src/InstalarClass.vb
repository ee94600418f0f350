Imports System.IO
Imports System.Net
Public Class InstalarClass
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below follow whichever DownloadClass instance is
    ''' currently assigned; each new assignment moves the progress handlers to that downloader.
    ''' </summary>
    Dim WithEvents _Downloader As DownloadClass
    Dim NomeCaminho As String
    Dim LinkDownload As String
    Public Sub New()
        NomeCaminho = "C:\Servico"
        ' When the ZENVONOR_LINK environment variable is set, it replaces the default base URL,
        ' because the two-argument If returns its first value unless that is Nothing. File URLs
        ' append the name directly to this base, as the default's trailing slash allows.
        LinkDownload = If(Environment.GetEnvironmentVariable("ZENVONOR_LINK"), "https://www.downloads.example/site/download/Servico/")
    End Sub
    Public Sub Instalar()
        With My.Computer.FileSystem
            If Not .DirectoryExists("C:\Servico") Then
                .CreateDirectory("C:\Servico")
            End If
            If Not .DirectoryExists(NomeCaminho & "\Start") Then
                .CreateDirectory(NomeCaminho & "\Start")
            End If
            Try
                Dim request As HttpWebRequest
                Dim response As HttpWebResponse = Nothing
                Dim reader As StreamReader
                request = DirectCast(WebRequest.Create(LinkDownload & "/" & "Download.txt"), HttpWebRequest)
                response = DirectCast(request.GetResponse(), HttpWebResponse)
                reader = New StreamReader(response.GetResponseStream())
                Dim line As String
                ' Manifest lines have the form name|version; lines with fewer than two fields are
                ' skipped and extra fields are ignored.
                While reader.Peek() >= 0
                    line = reader.ReadLine()
                    Dim columns = line.Split(New Char() {"|"c})
                    If columns.Length < 2 Then Continue While
                    Dim NomeArquivo = columns(0)
                    Dim VersaoArquivo = columns(1)
                    Dim File = NomeCaminho & "\Start" & "\" & NomeArquivo
                    Dim Target = NomeCaminho & "\Start"
                    Dim FileDownload = LinkDownload & NomeArquivo
                    ' Both the local check path and the save path must resolve under Start. A
                    ' manifest name such as ..\x.dll resolves to C:\Servico\x.dll, so that entry
                    ' is skipped without any message.
                    If Not EstaDentroDaPasta(File, Target) OrElse Not EstaDentroDaPasta(Target.TrimEnd(New Char() {"\"c}) & GetFileNameFromURL(FileDownload), Target) Then
                        Continue While
                    End If
                    ' An existing file is replaced only when it is older than the manifest
                    ' version; a missing file is always downloaded.
                    If .FileExists(File) Then
                        Dim VersionTarget = GetFileVersionInfo(File)
                        Dim VersaoLocal As Version = Nothing
                        Dim VersaoRemota As Version = Nothing
                        Dim Desatualizado As Boolean
                        If Version.TryParse(VersionTarget, VersaoLocal) AndAlso Version.TryParse(VersaoArquivo, VersaoRemota) Then
                            Desatualizado = VersaoLocal < VersaoRemota
                        Else
                            Desatualizado = VersionTarget < VersaoArquivo
                        End If
                        If Desatualizado Then
                            _Downloader = New DownloadClass()
                            _Downloader.DownloadFileWithProgress(FileDownload, Target.TrimEnd(New Char() {"\"c}) & GetFileNameFromURL(FileDownload))
                        End If
                    Else
                        _Downloader = New DownloadClass()
                        _Downloader.DownloadFileWithProgress(FileDownload, Target.TrimEnd(New Char() {"\"c}) & GetFileNameFromURL(FileDownload))
                    End If
                End While
                reader.Close()
                response.Close()
                ' The batch file is deleted and rewritten on every run but is never executed here.
                ' It copies the Start libraries into SysWOW64, registers the two COM DLLs with
                ' regsvr32, and ends with pause.
                If .FileExists(NomeCaminho & "\Start\Setup 64Bit Exe como administrador.bat") Then
                    .DeleteFile(NomeCaminho & "\Start\Setup 64Bit Exe como administrador.bat")
                End If
                FileOpen(1, NomeCaminho & "\Start\Setup 64Bit Exe como administrador.bat", OpenMode.Output)
                PrintLine(1, "@echo off")
                PrintLine(1, "xcopy  C:\Servico\Start\FPLib.dll C:\Windows\SysWOW64 /s /v /c /h /r /y /i ")
                PrintLine(1, "xcopy C:\Servico\Start\Interop.UCBioBSPCOMLib.dll  C:\Windows\SysWOW64 /s /v /c /h /r /y /i ")
                PrintLine(1, "xcopy C:\Servico\Start\Interop.UCSAPICOMLib.dll C:\Windows\SysWOW64 /s /v /c /h /r /y /i ")
                PrintLine(1, "xcopy C:\Servico\Start\UCBioBSP.dll C:\Windows\SysWOW64 /s /v /c /h /r /y /i ")
                PrintLine(1, "xcopy C:\Servico\Start\UCBioBSPCOM C:\Windows\SysWOW64 /s /v /c /h /r /y /i ")
                PrintLine(1, "xcopy C:\Servico\Start\UCBioBSPCOM.dll C:\Windows\SysWOW64 /s /v /c /h /r /y /i ")
                PrintLine(1, "xcopy C:\Servico\Start\UCBioBSPJNI.dll C:\Windows\SysWOW64 /s /v /c /h /r /y /i")
                PrintLine(1, "xcopy C:\Servico\Start\UCSAPI40.dll C:\Windows\SysWOW64 /s /v /c /h /r /y /i")
                PrintLine(1, "xcopy C:\Servico\Start\UCSAPICOM.dll C:\Windows\SysWOW64 /s /v /c /h /r /y /i")
                PrintLine(1, "xcopy C:\Servico\Start\UNIONCOMM.SDK.UCBioBSP.dll C:\Windows\SysWOW64 /s /v /c /h /r /y /i")
                PrintLine(1, "xcopy C:\Servico\Start\VHMLib.dll C:\Windows\SysWOW64 /s /v /c /h /r /y /i")
                PrintLine(1, "xcopy C:\Servico\Start\WSEngine.dll C:\Windows\SysWOW64 /s /v /c /h /r /y /i")
                PrintLine(1, "xcopy C:\Servico\Start\WSQ_library.dll C:\Windows\SysWOW64 /s /v /c /h /r /y /i")
                PrintLine(1, "regsvr32 C:\Windows\SysWOW64\UCBioBSPCOM.dll")
                PrintLine(1, "regsvr32 C:\Windows\SysWOW64\UCSAPICOM.dll")
                PrintLine(1, "pause")
                ' FileClose with no arguments closes every file opened through FileOpen, including
                ' file number 1.
                FileClose()
            Catch ex As Exception
                ' Any failure, including an unreachable manifest, shows the message and ends the
                ' application.
                MessageBox.Show("Error: " & ex.Message)
                Application.Exit()
            End Try
        End With
    End Sub
    Private Function GetFileVersionInfo(ByVal filename As String) As String
        Try
            'just return file version info: 
            Return Version.Parse(FileVersionInfo.GetVersionInfo(filename).FileVersion).ToString()
        Catch ex As Exception
            Return "0.0.0.0"
        End Try
    End Function
    Private Function EstaDentroDaPasta(ByVal caminho As String, ByVal pasta As String) As Boolean
        ' The appended separator stops a sibling such as C:\Servico\StartOld from passing as
        ' inside C:\Servico\Start. Case is ignored, as on Windows paths.
        Dim basePath = Path.GetFullPath(pasta.Replace("\"c, Path.DirectorySeparatorChar)).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Return Path.GetFullPath(caminho.Replace("\"c, Path.DirectorySeparatorChar)).StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function
    Private Function GetFileNameFromURL(ByVal URL As String) As String
        If URL.IndexOf("/"c) = -1 Then Return String.Empty
        Return "\" & URL.Substring(URL.LastIndexOf("/"c) + 1)
    End Function
    ''' <summary>
    ''' Resets the progress bar on the form's default instance for each new download, with the byte
    ''' count converted by CInt as its maximum.
    ''' </summary>
    Private Sub _Downloader_FileDownloadSizeObtained(ByVal iFileSize As Long) Handles _Downloader.FileDownloadSizeObtained
        UpdateForm.ProgBar.Value = 0
        UpdateForm.ProgBar.Maximum = CInt(iFileSize)
    End Sub
    ''' <summary>
    ''' The label shows downloaded bytes against the bar maximum, both formatted by
    ''' DownloadClass.FormatFileSize; DoEvents lets the form repaint and handle input while this
    ''' callback runs.
    ''' </summary>
    Private Sub _Downloader_AmountDownloadedChanged(ByVal iNewProgress As Long) Handles _Downloader.AmountDownloadedChanged
        UpdateForm.ProgBar.Value = CInt(iNewProgress)
        UpdateForm.lblProgress.Text = DownloadClass.FormatFileSize(iNewProgress) & " de " & DownloadClass.FormatFileSize(UpdateForm.ProgBar.Maximum) & " baixando"
        Application.DoEvents()
    End Sub
End Class
