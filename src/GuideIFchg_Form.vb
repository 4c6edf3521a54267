''' <summary>
''' Guide shown after the update of a 7481 rev A or B, again until the instrument opens over USB.
''' </summary>
Public Class GuideIFchg_Form

End Class
