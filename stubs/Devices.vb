' Stand-in for the Windows Runtime's devices: the cameras are the image files in the folder that
' CAMERAS names, and the location sensor reports the position that the `position` command gives.
Imports System.IO

Namespace Windows.Devices.Enumeration

    Public Enum DeviceClass
        VideoCapture = 4
    End Enum

    Public NotInheritable Class DeviceInformation
        Public Property Id As String
        Public Property Name As String

        ''' <summary>The cameras: CAMERAS' image files sorted by name, each named by its file and identified by its path.</summary>
        Public Shared Function FindAllAsync(deviceClass As DeviceClass) As Task(Of DeviceInformationCollection)
            Dim folder = Environment.GetEnvironmentVariable("CAMERAS")
            Dim cameras = If(Directory.Exists(folder), Directory.GetFiles(folder), {}).
                Where(Function(f) {".jpg", ".jpeg", ".png", ".bmp", ".gif"}.Contains(Path.GetExtension(f).ToLowerInvariant)).
                OrderBy(Function(f) f, StringComparer.Ordinal).
                Select(Function(f) New DeviceInformation With {.Id = f, .Name = Path.GetFileName(f)})
            Return Task.FromResult(New DeviceInformationCollection(cameras.ToList))
        End Function
    End Class

    Public NotInheritable Class DeviceInformationCollection
        Inherits Collections.ObjectModel.ReadOnlyCollection(Of DeviceInformation)

        Friend Sub New(devices As IList(Of DeviceInformation))
            MyBase.New(devices)
        End Sub
    End Class

End Namespace

Namespace Windows.Devices.Geolocation

    Public NotInheritable Class Geocoordinate
        Public Property Latitude As Double
        Public Property Longitude As Double
    End Class

    Public NotInheritable Class Geoposition
        Public Property Coordinate As Geocoordinate
    End Class

    Public NotInheritable Class PositionChangedEventArgs
        Public Property Position As Geoposition
    End Class

    Public NotInheritable Class Geolocator
        Friend Shared ReadOnly All As New List(Of Geolocator)

        Public Event PositionChanged(sender As Geolocator, args As PositionChangedEventArgs)

        Public Sub New()
            All.Add(Me)
        End Sub

        ''' <summary>The sensor reports a position to every Geolocator.</summary>
        Friend Shared Sub Report(latitude As Double, longitude As Double)
            Dim args As New PositionChangedEventArgs With {
                .Position = New Geoposition With {.Coordinate = New Geocoordinate With {.Latitude = latitude, .Longitude = longitude}}}
            For Each locator In All.ToList
                locator.Raise(args)
            Next
        End Sub

        Private Sub Raise(args As PositionChangedEventArgs)
            RaiseEvent PositionChanged(Me, args)
        End Sub
    End Class

End Namespace

Namespace Windows.Media.Capture

    Public NotInheritable Class MediaCaptureInitializationSettings
        Public Property VideoDeviceId As String
    End Class

    Public NotInheritable Class MediaCapture
        Implements IDisposable
        Friend Camera As String
        Friend Previewing As Boolean

        ''' <summary>Releases the camera: the preview stops and no photo can be taken.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Camera = Nothing
            Previewing = False
        End Sub

        Public Function InitializeAsync(mediaCaptureInitializationSettings As MediaCaptureInitializationSettings) As Task
            Camera = mediaCaptureInitializationSettings.VideoDeviceId
            Return Task.CompletedTask
        End Function

        Public Function StartPreviewAsync() As Task
            Previewing = True
            Return Task.CompletedTask
        End Function

        ''' <summary>Writes the camera's picture into the file; the encoding properties are taken and not used.</summary>
        Public Function CapturePhotoToStorageFileAsync(type As MediaProperties.ImageEncodingProperties, file As Storage.IStorageFile) As Task
            IO.File.Copy(Camera, file.Path, True)
            Return Task.CompletedTask
        End Function
    End Class

End Namespace

Namespace Windows.Media.MediaProperties

    Public NotInheritable Class ImageEncodingProperties
        Public Property Subtype As String
        Public Property Width As UInteger
        Public Property Height As UInteger
    End Class

End Namespace
