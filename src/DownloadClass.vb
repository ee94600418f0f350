''' <summary>
''' Downloads a URL to a file by streaming the HTTP response through a fixed buffer. It raises one
''' event with the announced length before any data, then another with the running byte total after
''' each written chunk. A shared helper formats byte counts with a unit.
''' </summary>
Public Class DownloadClass
    Public Event FileDownloadSizeObtained(ByVal iFileSize As Long)
    Public Event AmountDownloadedChanged(ByVal iNewProgress As Long)
    Public Sub DownloadFileWithProgress(ByVal URL As String, ByVal Location As String)
        Dim request = DirectCast(WebRequest.Create(URL), HttpWebRequest)
        Using response = DirectCast(request.GetResponse(), HttpWebResponse), FS As New FileStream(Location, FileMode.Create)
            ' HttpWebResponse reports -1 here when the server sends no length, so handlers get -1
            ' rather than a size.
            RaiseEvent FileDownloadSizeObtained(response.ContentLength)
            ' VB array bounds are inclusive, so this buffer holds 65536 bytes.
            Dim buffer(65535) As Byte
            Dim iTotal As Long = 0
            Using stream = response.GetResponseStream()
                Dim iRead = stream.Read(buffer, 0, buffer.Length)
                While iRead > 0
                    FS.Write(buffer, 0, iRead)
                    iTotal += iRead
                    RaiseEvent AmountDownloadedChanged(iTotal)
                    iRead = stream.Read(buffer, 0, buffer.Length)
                End While
            End Using
        End Using
    End Sub
    Public Shared Function FormatFileSize(ByVal Size As Long) As String
        Dim sizes() As String = {"bytes", "KB", "MB", "GB"}
        Dim dSize As Double = Size
        Dim i = 0
        ' The unit index stops at GB, so larger sizes stay in GB; 1536 divides once to 1.5 with i
        ' = 1.
        While dSize >= 1024 AndAlso i < sizes.Length - 1
            dSize /= 1024
            i += 1
        End While
        Return dSize.ToString(If(i = 0, "0", "0.00")) & " " & sizes(i)
    End Function
End Class
