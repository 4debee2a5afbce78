''' <summary>
''' Thrown by DisplayChange when the requested display mode is not applied.
''' </summary>
Public Class QualityNotSupportedException
    Inherits Exception

End Class
