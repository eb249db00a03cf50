' Tests share process-wide state (the data folder variable, the open database, the login, and
' libgdiplus, which crashes when forms are made on two threads at once), so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helper: a private application-data folder for each test class, so preferences, logs and
''' databases of one run never meet another's.
''' </summary>
Friend Module TestDb

    Friend Function NewDataFolder() As String
        Dim folder As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "bc8test_" & Guid.NewGuid.ToString("N"))
        System.IO.Directory.CreateDirectory(folder)
        Environment.SetEnvironmentVariable("BASECODE8_DATA", folder)
        Return folder
    End Function

End Module
