' Stand-in for the Windows Runtime's Windows.UI.Xaml.Application: the host that starts the app,
' loads its XAML, hands it the user's commands from standard input and prints the window.
Imports System.Globalization
Imports System.IO
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Controls.Primitives

Namespace Windows.UI.Xaml

    Public Delegate Sub ApplicationInitializationCallback(p As Object)

    Public Class Application
        Private Shared current As Application

        Public Event Suspending(sender As Object, e As ApplicationModel.SuspendingEventArgs)

        Public Sub New()
            current = Me
        End Sub

        Protected Friend Overridable Sub OnLaunched(args As ApplicationModel.Activation.LaunchActivatedEventArgs)
        End Sub

        ''' <summary>Launches the app, runs the user's commands until `exit` or the end of input, then suspends it.</summary>
        Public Shared Sub Start(callback As ApplicationInitializationCallback)
            Window.Current = New Window
            Dim thread As New WindowThread
            Threading.SynchronizationContext.SetSynchronizationContext(thread)
            Devices.Geolocation.Geolocator.All.Clear()
            callback(Nothing)
            current.OnLaunched(New ApplicationModel.Activation.LaunchActivatedEventArgs)
            thread.RunPosted()
            PrintWindow()
            Dim line = Console.ReadLine()
            While line IsNot Nothing AndAlso line.Trim <> "exit"
                Execute(line.Trim)
                thread.RunPosted()
                PrintWindow()
                line = Console.ReadLine()
            End While
            current.Suspend()
        End Sub

        ''' <summary>Raises Suspending and waits, as long as Windows would, for a deferral taken to be completed.</summary>
        Private Sub Suspend()
            Dim e As New ApplicationModel.SuspendingEventArgs
            RaiseEvent Suspending(Me, e)
            Dim deferral = e.SuspendingOperation.Deferral
            If deferral Is Nothing OrElse deferral.Completed.Wait(5000) Then Console.WriteLine("suspended")
        End Sub

        ''' <summary>Reads the XAML file from the output folder and creates the elements that the stand-in has.</summary>
        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri, componentResourceLocation As ComponentResourceLocation)
            Dim xaml = XDocument.Load(Path.Combine(AppContext.BaseDirectory, resourceLocator.AbsolutePath.TrimStart("/"c)))
            Dim root = TryCast(component, UserControl)
            If root Is Nothing Then Return
            For Each tag In xaml.Root.Descendants()
                Dim type = GetType(Window).Assembly.GetType("Windows.UI.Xaml.Controls." & tag.Name.LocalName)
                If type Is Nothing OrElse Not GetType(FrameworkElement).IsAssignableFrom(type) Then Continue For
                Dim element = DirectCast(Activator.CreateInstance(type), FrameworkElement)
                For Each attribute In tag.Attributes()
                    Dim target = type.GetProperty(attribute.Name.LocalName)
                    If target Is Nothing OrElse Not target.CanWrite Then Continue For
                    target.SetValue(element, If(target.PropertyType.IsEnum, [Enum].Parse(target.PropertyType, attribute.Value),
                                                Convert.ChangeType(attribute.Value, target.PropertyType, CultureInfo.InvariantCulture)))
                Next
                root.Elements.Add(element)
            Next
        End Sub

        ''' <summary>The page in the window, the page of each visible Frame in it, then each open Popup and its content.</summary>
        Private Shared Function Shown() As List(Of FrameworkElement)
            Dim all As New List(Of FrameworkElement)
            Dim content As Object = Window.Current.Content
            If TypeOf content Is Frame Then content = DirectCast(content, Frame).Content
            Dim page = TryCast(content, UserControl)
            If page IsNot Nothing Then
                AddView(all, page)
                For Each frame In page.Elements.OfType(Of Frame)
                    If frame.Visibility = Visibility.Visible Then AddView(all, TryCast(frame.Content, UserControl))
                Next
            End If
            For Each popup In Window.Current.Popups
                all.Add(popup)
                AddView(all, TryCast(popup.Child, UserControl))
            Next
            Return all
        End Function

        Private Shared Sub AddView(all As List(Of FrameworkElement), view As UserControl)
            If view Is Nothing Then Return
            all.Add(view)
            all.AddRange(view.Elements)
        End Sub

        Private Shared Sub PrintWindow()
            For Each element In Shown()
                Console.WriteLine(If(TypeOf element Is UserControl OrElse TypeOf element Is Popup, "", "  ") & element.Describe())
            Next
            Console.WriteLine("----")
        End Sub

        Private Shared Sub Execute(line As String)
            Dim words = line.Split(" "c, 3)
            Dim target = If(words.Length > 1, Shown().FirstOrDefault(Function(x) x.Name = words(1)), Nothing)
            Dim index As Integer, latitude, longitude As Double
            ' A light-dismiss popup closes when the user acts outside it.
            For Each popup In Window.Current.Popups.ToList
                If popup.IsLightDismissEnabled AndAlso Not TryCast(popup.Child, UserControl)?.Elements.Contains(target) Then popup.IsOpen = False
            Next
            If words(0) = "tap" AndAlso TypeOf target Is Button Then
                If DirectCast(target, Button).IsEnabled Then DirectCast(target, Button).Tap() Else Console.WriteLine(words(1) & " is disabled: nothing happens")
            ElseIf words(0) = "type" AndAlso TypeOf target Is TextBox Then
                DirectCast(target, TextBox).Text = If(words.Length > 2, words(2), "")
            ElseIf words(0) = "select" AndAlso TypeOf target Is Selector AndAlso words.Length > 2 AndAlso Integer.TryParse(words(2), index) Then
                DirectCast(target, Selector).SelectedIndex = index
            ElseIf words(0) = "settings" Then
                Window.Current.Settings.Open(If(words.Length > 1, line.Substring(9), Nothing))
            ElseIf words(0) = "position" AndAlso words.Length > 2 AndAlso
                Double.TryParse(words(1), NumberStyles.Float, CultureInfo.InvariantCulture, latitude) AndAlso
                Double.TryParse(words(2), NumberStyles.Float, CultureInfo.InvariantCulture, longitude) Then
                Devices.Geolocation.Geolocator.Report(latitude, longitude)
            Else
                Console.WriteLine("cannot do: " & line)
            End If
        End Sub
    End Class

    ''' <summary>The window's thread: what is posted to it, such as an async handler's unhandled exception, runs
    ''' after the current step, so that exception ends the app as on Windows.</summary>
    Friend NotInheritable Class WindowThread
        Inherits Threading.SynchronizationContext
        Private ReadOnly posted As New Queue(Of Action)

        Public Overrides Sub Post(d As Threading.SendOrPostCallback, state As Object)
            posted.Enqueue(Sub() d(state))
        End Sub

        Friend Sub RunPosted()
            While posted.Count > 0
                posted.Dequeue()()
            End While
        End Sub
    End Class

End Namespace
