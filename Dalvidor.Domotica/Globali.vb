''' <summary>
''' Shared fields holding one AudioManager and one Domotica for program-wide access.
''' </summary>
Public Class Globali
   Public Shared Audio_Manager As AudioManager
   Public Shared DomoticaCom As Domotica
End Class
