''' <summary>
''' Declares a public class with no members, so its instances hold no state and offer no behavior
''' beyond Object.
''' </summary>
Public Class Out_door_covered_EXP

End Class
