' Stand-in for the Windows Runtime's Windows.UI.Xaml: the window, its elements and the controls
' that the app's pages hold, doing their plain work in memory.
Imports System.IO
Imports Windows.UI.Xaml.Controls.Primitives

Namespace Windows.Foundation

    Public Structure Rect
        Public Property Width As Double
        Public Property Height As Double
    End Structure

End Namespace

Namespace Windows.UI.Xaml

    Public Enum Visibility
        Visible = 0
        Collapsed = 1
    End Enum

    Public NotInheritable Class Window
        Public Shared Property Current As Window
        Public Property Content As UIElement
        ''' <summary>
        ''' Bounds is fixed at 1366 by 768 in this stub, whereas Windows reports the window's actual
        ''' size.
        ''' </summary>
        Public ReadOnly Property Bounds As New Foundation.Rect With {.Width = 1366, .Height = 768}
        Friend ReadOnly Settings As New ApplicationSettings.SettingsPane
        Friend ReadOnly Popups As New List(Of Popup)

        ''' <summary>
        ''' Activate does nothing in this stub; on Windows it shows the window and brings it to the
        ''' foreground.
        ''' </summary>
        Public Sub Activate()
        End Sub
    End Class

    Public Class RoutedEventArgs
    End Class

    Public NotInheritable Class DependencyProperty
        Friend Name As String
    End Class

    Public Class DependencyObject
        Friend ReadOnly Values As New Dictionary(Of String, Object)

        Public Sub SetValue(dp As DependencyProperty, value As Object)
            ' The value is only recorded for printing; unlike Windows, setting Canvas.Left or Top
            ' here moves nothing on screen.
            Values(dp.Name) = value
        End Sub
    End Class

    Public Class UIElement
        Inherits DependencyObject
        Public Property Visibility As Visibility
    End Class

    Public Class FrameworkElement
        Inherits UIElement
        Public Property Name As String
        Public Property Width As Double
        Public Property Height As Double

        ''' <summary>What the window prints of this element beside its name and type.</summary>
        Friend Overridable ReadOnly Property State As String
            Get
                Return String.Concat(Values.Select(Function(v) $" {v.Key}={v.Value}"))
            End Get
        End Property

        Friend Function Describe() As String
            Dim control = TryCast(Me, Controls.Control)
            Return (Name & " " & Me.GetType().Name).Trim & If(Visibility = Visibility.Collapsed, " collapsed", "") &
                If(control IsNot Nothing AndAlso Not control.IsEnabled, " disabled", "") & State
        End Function
    End Class

End Namespace

Namespace Windows.UI.Xaml.Controls

    Public Class Control
        Inherits FrameworkElement
        Public Property IsEnabled As Boolean = True
    End Class

    Public Class UserControl
        Inherits Control
        ''' <summary>The elements that LoadComponent created from the XAML, in its order.</summary>
        Friend ReadOnly Elements As New List(Of FrameworkElement)

        Public Function FindName(name As String) As Object
            ' Only elements that LoadComponent created are searched, so the name of a tag this
            ' stub has no type for gives Nothing.
            Return Elements.FirstOrDefault(Function(e) e.Name = name)
        End Function
    End Class

    Public Class Page
        Inherits UserControl

        Protected Friend Overridable Sub OnNavigatedTo(e As Navigation.NavigationEventArgs)
        End Sub
    End Class

    Public Class Frame
        Inherits Control
        Public Property Content As Object

        Public Function Navigate(sourcePageType As Type, parameter As Object) As Boolean
            Dim newPage = DirectCast(Activator.CreateInstance(sourcePageType), Page)
            ' Navigation keeps no back stack in this stub, unlike a Windows Frame.
            Content = newPage
            newPage.OnNavigatedTo(New Navigation.NavigationEventArgs(parameter))
            Return True
        End Function

        Friend Overrides ReadOnly Property State As String
            Get
                Return If(Content Is Nothing, "", " page=" & Content.GetType.Name)
            End Get
        End Property
    End Class

    Public Class AppBar
        Inherits Control
    End Class

    Public Class Button
        Inherits Control
        Public Event Click(sender As Object, e As RoutedEventArgs)

        Friend Sub Tap()
            RaiseEvent Click(Me, New RoutedEventArgs)
        End Sub
    End Class

    Public Class TextBox
        Inherits Control
        Public Property Text As String = ""

        Friend Overrides ReadOnly Property State As String
            Get
                Return " text=" & Text
            End Get
        End Property
    End Class

    Public Class TextBlock
        Inherits FrameworkElement
        Public Property Text As String = ""

        Friend Overrides ReadOnly Property State As String
            Get
                Return " text=" & Text
            End Get
        End Property
    End Class

    Public Class Image
        Inherits FrameworkElement
        Public Property Source As Media.Imaging.BitmapImage

        Friend Overrides ReadOnly Property State As String
            Get
                Return If(Source Is Nothing, "", " image=" & Path.GetFileName(Source.File))
            End Get
        End Property
    End Class

    Public Class CaptureElement
        Inherits FrameworkElement
        Public Property Source As Global.Windows.Media.Capture.MediaCapture

        Friend Overrides ReadOnly Property State As String
            Get
                Return If(Source IsNot Nothing AndAlso Source.Previewing, " preview=" & Path.GetFileName(Source.Camera), "")
            End Get
        End Property
    End Class

    Public Class MediaElement
        Inherits FrameworkElement
        Private played As Boolean

        Public Sub Play()
            played = True
        End Sub

        Friend Overrides ReadOnly Property State As String
            Get
                Return If(played, " played", "")
            End Get
        End Property
    End Class

    Public Class SelectionChangedEventArgs
        Inherits RoutedEventArgs
    End Class

    Public Class ComboBox
        Inherits Selector
    End Class

    Public Class ListBox
        Inherits Selector
    End Class

    Public Class GridView
        Inherits Selector
    End Class

    Public NotInheritable Class Canvas
        Public Shared ReadOnly LeftProperty As New DependencyProperty With {.Name = "Left"}
        Public Shared ReadOnly TopProperty As New DependencyProperty With {.Name = "Top"}
    End Class

End Namespace

Namespace Windows.UI.Xaml.Controls.Primitives

    Public Enum ComponentResourceLocation
        Application = 0
    End Enum

    Public Class Selector
        Inherits Control
        Private source As Object
        Private index As Integer = -1

        Public Event SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Public ReadOnly Property Items As New ItemCollection(Me)

        ''' <summary>Replaces the items; a selection is cleared, and SelectionChanged raised, as Windows does.</summary>
        Public Property ItemsSource As Object
            Get
                Return source
            End Get
            Set(value As Object)
                source = Nothing
                Items.Clear()
                For Each item In If(DirectCast(value, IEnumerable), {})
                    Items.Add(item)
                Next
                source = value
                SelectedIndex = -1
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return index
            End Get
            Set(value As Integer)
                If value = index Then Return
                ' Any index is accepted here, even one beyond the items, where Windows throws;
                ' SelectedItem then gives Nothing.
                index = value
                RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs)
            End Set
        End Property

        Public ReadOnly Property SelectedItem As Object
            Get
                Return If(index >= 0 AndAlso index < Items.Count, Items(index), Nothing)
            End Get
        End Property

        Friend Overrides ReadOnly Property State As String
            Get
                Return $" items=[{String.Join(", ", Items)}] selected={index}"
            End Get
        End Property
    End Class

    ''' <summary>The items of a Selector: while an ItemsSource is set, they are cleared only through it, as on Windows.</summary>
    Public NotInheritable Class ItemCollection
        Inherits ObjectModel.Collection(Of Object)
        Private ReadOnly owner As Selector

        Friend Sub New(owner As Selector)
            Me.owner = owner
        End Sub

        Protected Overrides Sub ClearItems()
            If owner.ItemsSource IsNot Nothing Then Throw New InvalidOperationException("Items cannot change while ItemsSource is in use.")
            MyBase.ClearItems()
        End Sub
    End Class

    Public NotInheritable Class Popup
        Inherits FrameworkElement
        Public Property IsLightDismissEnabled As Boolean
        Public Property Child As FrameworkElement

        Public Property IsOpen As Boolean
            Get
                Return Window.Current.Popups.Contains(Me)
            End Get
            Set(value As Boolean)
                Window.Current.Popups.Remove(Me)
                If value Then Window.Current.Popups.Add(Me)
            End Set
        End Property
    End Class

End Namespace

Namespace Windows.UI.Xaml.Navigation

    Public NotInheritable Class NavigationEventArgs
        Public ReadOnly Property Parameter As Object

        Friend Sub New(navigationParameter As Object)
            Parameter = navigationParameter
        End Sub
    End Class

End Namespace

Namespace Windows.UI.Xaml.Markup

    Public Interface IComponentConnector
        Sub Connect(connectionId As Integer, target As Object)
    End Interface

End Namespace

Namespace Windows.UI.Xaml.Media.Imaging

    Public NotInheritable Class BitmapImage
        Friend File As String

        ''' <summary>Takes the picture from the stream; the window shows which file it came from.</summary>
        Public Sub SetSource(streamSource As FileStream)
            ' Only the stream's file name is kept; unlike Windows, no image data is read or
            ' decoded.
            File = streamSource.Name
        End Sub
    End Class

End Namespace
