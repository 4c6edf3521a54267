''' <summary>
''' Guide shown before a normal update. OK goes on; Cancel ends the run before anything is sent.
''' </summary>
Public Class GuideStart_Form

End Class
