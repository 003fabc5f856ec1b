' Shows a lock state by fading the Light element to full opacity when locked and to zero when not,
' over 150 ms, and keeps the flag that the getter returns.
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
            ' Each assignment starts a new fade, even when the value is unchanged.
            Dim Fade As New DoubleAnimation
            If value Then Fade.To = 1 Else Fade.To = 0
            Fade.Duration = TimeSpan.FromMilliseconds(150)
            Light.BeginAnimation(UIElement.OpacityProperty, Fade)
            IsLocked = value
        End Set

    End Property
End Class
