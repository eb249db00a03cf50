''' <summary>
''' Files and folders, and the desktop's opener for files, web pages and e-mail.
''' </summary>
Friend Module gFiles

    Friend Function CheckSeparator(ByVal path As String) As String
        If path.EndsWith("\") OrElse path.EndsWith("/") Then Return path
        Return path & System.IO.Path.DirectorySeparatorChar
    End Function

    ''' <summary>The program's temp folder, ending in a separator.</summary>
    Friend Function GetTempDirectory() As String
        Dim folder As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "baseCode8")
        If Not System.IO.Directory.Exists(folder) Then System.IO.Directory.CreateDirectory(folder)
        Return CheckSeparator(folder)
    End Function

    ''' <summary>A new unique file path with the extension in the temp folder; the file is not written.</summary>
    Friend Function CreateTempDirTempFile(ByVal extension As String, Optional ByVal baseName As String = "", Optional ByVal subFolder As String = "") As String
        Dim folder As String = GetTempDirectory()
        If subFolder.Length > 0 Then
            folder = CheckSeparator(folder & gText.CleanupFileName(subFolder))
            If Not System.IO.Directory.Exists(folder) Then System.IO.Directory.CreateDirectory(folder)
        End If
        If Not extension.StartsWith(".") Then extension = "." & extension
        Dim name As String = If(baseName.Length > 0, gText.CleanupFileName(baseName) & "_", "") & Now.ToString("yyyyMMddHHmmss") & "_" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Return folder & name & extension
    End Function

    Friend Sub DeleteDirectoryContents(ByVal folder As String)
        If Not System.IO.Directory.Exists(folder) Then Exit Sub
        For Each f As String In System.IO.Directory.GetFiles(folder)
            Try
                System.IO.File.Delete(f)
            Catch ex As Exception
                gLogs.WriteToLog(ex, False, f)
            End Try
        Next
    End Sub

    ''' <summary>Opens a file, folder, web address or mailto: link with the desktop's opener.</summary>
    Friend Sub LaunchFile(ByVal path As String, Optional ByVal windowStyle As Integer = 0, Optional ByVal waitForExit As Boolean = False)
        Try
            Dim psi As System.Diagnostics.ProcessStartInfo
            If Environment.OSVersion.Platform = PlatformID.Unix OrElse Environment.OSVersion.Platform = PlatformID.MacOSX Then
                ' A folder given with a Windows trailing "\" (as the main window's database label does)
                ' ends in "/" here; left as it is, it would escape the closing quote.
                If path.EndsWith("\") Then path = path.TrimEnd("\"c) & "/"
                psi = New System.Diagnostics.ProcessStartInfo("xdg-open", """" & path.Replace("""", "\""") & """") With {.UseShellExecute = False}
            Else
                psi = New System.Diagnostics.ProcessStartInfo(path) With {.UseShellExecute = True}
            End If
            Dim p As System.Diagnostics.Process = System.Diagnostics.Process.Start(psi)
            If waitForExit AndAlso p IsNot Nothing Then p.WaitForExit()
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, path)
        End Try
    End Sub

    Friend Sub OpenWebSite(ByVal url As String)
        LaunchFile(url, 0, False)
    End Sub

    Friend Sub RequestSendEmail(ByVal toAddress As String, ByVal subject As String, ByVal body As String, Optional ByVal showMessages As Boolean = False)
        LaunchFile("mailto:" & toAddress & "?subject=" & Uri.EscapeDataString(If(subject, "")) & "&body=" & Uri.EscapeDataString(If(body, "")), 0, False)
    End Sub

End Module
