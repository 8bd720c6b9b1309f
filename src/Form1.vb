''' <summary>
''' Class whose constructor does nothing beyond calling InitializeComponent.
''' </summary>
Public Class Form1

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
