' Image button control that shows an icon over a coloured rectangle. While the left mouse button
' is held, the rectangle turns black. On release it goes back to the ForeColor value. Two
' dependency properties hold the image and brush, and the CLR property setters also copy each
' value onto Icon or BgRect.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Imports System.Windows.Media
Imports System.Windows.Input

Public Class PButton
    Inherits UserControl

    ''' <summary>
    ''' These are registered without metadata or change callbacks. A value set through SetValue or a
    ''' binding is stored but does not reach Icon or BgRect; only the property setters below update
    ''' those visuals.
    ''' </summary>
    Public Shared Shadows ReadOnly ImageProperty As DependencyProperty = _
                      DependencyProperty.Register("Image", GetType(BitmapSource), GetType(PButton))
    Public Shared Shadows ReadOnly ForeColorProperty As DependencyProperty = _
    DependencyProperty.Register("ForeColor", GetType(Brush), GetType(PButton))

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Shadows Property Image() As BitmapSource
        Set(ByVal value As BitmapSource)
            Icon.Source = value
            SetValue(ImageProperty, value)
        End Set
        Get
            Return GetValue(ImageProperty)
        End Get
    End Property

    Public Shadows Property ForeColor() As Brush
        Set(ByVal value As Brush)
            BgRect.Fill = value
            SetValue(ForeColorProperty, value)
        End Set
        Get
            Return GetValue(ForeColorProperty)
        End Get
    End Property

    Private Sub PButton_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        ' A black fill shows the button as pressed.
        BgRect.Fill = New SolidColorBrush(Color.FromRgb(0, 0, 0))
    End Sub

    Private Sub PButton_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseLeftButtonUp
        ' The stored ForeColor is restored. If it was never set, the dependency property default
        ' is Nothing, so the rectangle is left with no fill.
        BgRect.Fill = ForeColor
    End Sub
End Class
