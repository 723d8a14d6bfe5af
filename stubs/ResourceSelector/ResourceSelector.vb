' Stand-in for RIT's ResourceSelector.exe in batch mode: "-batch -path FILE" exports the test
' assets of the selection file named by the environment variable RIT_SELECTION (the export's own
' form: Project path, Environments, Folders/Folder/Asset with name and id; stubs/selection.xml is a
' sample). Into a new temporary folder it writes an HTML page and a placeholder image for each
' asset, then writes the export to FILE with each asset's html and image set to those files' paths
' in Windows form. Exit codes: 0 written, 1 no selection, 9001 -path missing or not writable.
Imports System.IO

Module ResourceSelector
    Function Main(args() As String) As Integer
        Dim i As Integer = Array.IndexOf(args, "-path")
        If i < 0 OrElse i + 1 >= args.Length Then Return 9001
        Dim selection As String = Environment.GetEnvironmentVariable("RIT_SELECTION")
        If String.IsNullOrEmpty(selection) OrElse Not File.Exists(selection) Then Return 1

        Dim export As XElement = XElement.Load(selection)
        Dim folder As String = Path.Combine(Path.GetTempPath(), "rit-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim n As Integer = 0
        For Each asset In export...<Asset>
            n += 1
            Dim html As String = Path.Combine(folder, n & ".html")
            Dim image As String = Path.Combine(folder, n & ".jpg")
            Call <html><body><h1><%= asset.@name %></h1><img src=<%= n & ".jpg" %>/></body></html>.Save(html)
            Using bitmap As New Drawing.Bitmap(1, 1)
                bitmap.Save(image, Drawing.Imaging.ImageFormat.Jpeg)
            End Using
            asset.@html = html.Replace("/", "\")
            asset.@image = image.Replace("/", "\")
        Next
        Try
            export.Save(args(i + 1))
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Directory.Delete(folder, True)
            Return 9001
        End Try
        Return 0
    End Function
End Module
