''' <summary>
''' Declares a public class with no members, so instances hold no state or behavior.
''' </summary>
Public Class RepRTNDisposedRecord

End Class
