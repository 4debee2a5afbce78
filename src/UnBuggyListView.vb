''' <summary>
''' A ListView that enables optimized double buffering to reduce repaint flicker.
''' </summary>
Public Class UnBuggyListView
    Inherits ListView

    Public Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

End Class
