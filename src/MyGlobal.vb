''' <summary>
''' Pauses the calling thread for intMsec milliseconds through Thread.Sleep.
''' </summary>
Module MyGlobal

    Public Sub Sleep(ByVal intMsec As Integer)
        Threading.Thread.Sleep(intMsec)
    End Sub

End Module
