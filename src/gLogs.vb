''' <summary>
''' Error and event log: one text file in the user's application-data folder.
''' </summary>
Friend Module gLogs

    Friend Function LogFilePath() As String
        Return System.IO.Path.Combine(gPrefs.AppDataFolder(), "baseCode8.log")
    End Function

    Friend Sub WriteToLog(ByVal ex As Exception, Optional ByVal showMessage As Boolean = False, Optional ByVal extra As String = "")
        ' A Nothing exception writes nothing and shows nothing.
        If ex Is Nothing Then Exit Sub
        ' extra goes in parentheses on the message line, and the full exception text, including
        ' the stack trace, follows on the next line.
        WriteErrorLog(ex.Message & If(extra.Length > 0, " (" & extra & ")", ""), ex.ToString, showMessage)
    End Sub

    Friend Sub WriteErrorLog(ByVal message As String, Optional ByVal detail As String = "", Optional ByVal showMessage As Boolean = False)
        Try
            ' Any failure to write the log is ignored, so logging raises nothing to the caller.
            ' The message box below is still shown.
            System.IO.File.AppendAllText(LogFilePath(), Now.ToString("yyyy-MM-dd HH:mm:ss") & "  " & message & vbCrLf &
                                         If(detail.Length > 0, detail & vbCrLf, ""))
        Catch
        End Try
        If showMessage Then
            MessageBox.Show(message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

End Module
