' Declares a page class that holds a private application ID string constant for its own use.
Imports Windows.Storage
Imports Windows.Storage.Pickers
Imports Windows.Graphics.Imaging
Imports Windows.UI
Imports Windows.UI.Xaml.Media.Imaging
Imports Windows.UI.Xaml.Controls
Imports Windows.Web.Http
Imports System.Runtime.Serialization.Json


Public NotInheritable Class DataIchiranShowPage
    Inherits Page
    Private Const AppID As String = "YOUR_APP_ID"

End Class
