''' <summary>
''' Small utilities.
''' </summary>
Friend Module gUtils

    ''' <summary>Pauses for the given seconds while the windows stay responsive.</summary>
    Friend Sub WaitASec(ByVal seconds As Integer)
        Dim untilTime As DateTime = Now.AddSeconds(seconds)
        Do While Now < untilTime
            Application.DoEvents()
            System.Threading.Thread.Sleep(50)
        Loop
    End Sub

End Module
