Imports System.Windows.Media.Animation
Imports System.Windows

Public Class Indicator
    Dim IsLocked As Boolean
    Public Shared ReadOnly LockedProperty As DependencyProperty =
    DependencyProperty.Register("Locked", GetType(Boolean),
    GetType(Indicator))

    Property Locked() As Boolean
        Get
            Return IsLocked
        End Get

        Set(ByVal value As Boolean)
            ' Each set starts a 150 ms fade; with no From it begins at the current opacity,
            ' replacing any running fade.
            Dim DblAnimU As New DoubleAnimation
            If value Then DblAnimU.To = 1 Else DblAnimU.To = 0
            DblAnimU.Duration = TimeSpan.FromMilliseconds(150)
            Rectangle3.BeginAnimation(UIElement.OpacityProperty, DblAnimU)
            IsLocked = value
        End Set

    End Property
End Class
