' Lets the user preview a chosen camera, take a 640 by 480 JPEG into an "ImageDiary" folder of the
' Pictures library, and attach a text comment saved as an XML file in an "ImageDiaryXML" folder.
' On navigation the page lists the saved photos and fills the camera combo box from the enumerated
' video devices. It also starts listening for position updates, whose latitude and longitude
' become part of each photo's name. Picking a camera initializes capture and enables the shutter.
' The shutter handler sets saveImageFileName and enables the save button, and the save handler
' relies on that name. Selecting a list entry, the list button or the settings pane command shows
' another page in myFrame, and the back button hides the frame and reloads the list.
Imports System.IO
Imports Windows.Media.Capture
Imports Windows.Storage
Imports Windows.Storage.Pickers
Imports Windows.Storage.Streams
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Media.Imaging
Imports Windows.Devices.Geolocation

NotInheritable Partial Class MainPage
    Inherits Page

    Private myIndex As Integer

    ''' <summary>
    ''' Files in the current directory
    ''' </summary>
    Private myPictureFiles As IReadOnlyList(Of IStorageFile)

    ''' <summary>
    ''' Manages the camera device
    ''' </summary>
    Private myMediaCapture As MediaCapture

    ''' <summary>
    ''' Index of the current file
    ''' </summary>
    Dim Index As Integer

    ''' <summary>
    ''' 写真用のBitmapImage
    ''' </summary>
    Dim saveBmp As BitmapImage

    ''' <summary>
    ''' Use for geolocation.
    ''' </summary>
    Private myGeolocator As Geolocator

    ''' <summary>
    ''' 緯度を保存するフィールド変数
    ''' </summary>
    Private myLatitude As String

    ''' <summary>
    ''' 経度を保存するフィールド変数
    ''' </summary>
    Private myLongitude As String

    Dim no As Integer = 0

    'カメラデバイスを識別するデバイス情報のコレクション
    Dim myCamera As Windows.Devices.Enumeration.DeviceInformationCollection

    ''' <summary>
    ''' 設定変更の通知に登録する
    ''' </summary>
    Dim mySetting As Windows.UI.ApplicationSettings.SettingsPane

    ''' <summary>
    ''' 保存する画像の名前
    ''' </summary>
    Dim saveImageFileName As String

    ''' <summary>
    ''' OnNavigatedTo()をオーバーライドしたイベントプロシージャ
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overrides Async Sub OnNavigatedTo(e As Navigation.NavigationEventArgs)

        ' 設定変更のイベントを登録する
        mySetting = Windows.UI.ApplicationSettings.SettingsPane.GetForCurrentView
        AddHandler mySetting.CommandsRequested, AddressOf mySetting_CommandsRequested


        ' データを更新する
        DataShow()

        ' カメラを取得する
        myCamera = Await Windows.Devices.Enumeration.DeviceInformation.FindAllAsync(Windows.Devices.Enumeration.DeviceClass.VideoCapture)
        ' With no video devices the combo box stays empty, so no selection can start a preview.
        ' ErrorShow is an Async Sub that is not awaited, so this method carries on while the
        ' dialog is open, and the shutter is disabled only after the dialog closes.
        If myCamera.Count = 0 Then
            ErrorShow()
        Else
            For Each myDevice In myCamera
                ' Names are added in the same order as myCamera, so the combo box SelectedIndex
                ' can later index myCamera directly.
                cameraComboBox.Items.Add(myDevice.Name)
            Next
        End If

        ' 緯度経度の取得を開始する
        myGeolocator = New Geolocator
        ' Each PositionChanged event overwrites the stored coordinates, so a photo name carries
        ' the last position reported before the shutter was pressed.
        AddHandler myGeolocator.PositionChanged, AddressOf myGeolocator_PositionChanged


        MyBase.OnNavigatedTo(e)
    End Sub

    ''' <summary>
    ''' 設定変更のイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mySetting_CommandsRequested(sender As Windows.UI.ApplicationSettings.SettingsPane, e As Windows.UI.ApplicationSettings.SettingsPaneCommandsRequestedEventArgs)

        ' プライバシーポリシーを設定する
        Dim privacyPolicy = New Windows.UI.ApplicationSettings.SettingsCommand("プライバシーポリシー", "プライバシーポリシー",
                                                                               Sub(command)
                                                                                   ' The privacy policy page is shown in the same frame
                                                                                   ' used for the data pages, and that frame is made
                                                                                   ' visible first.
                                                                                   myFrame.Visibility = Visibility.Visible
                                                                                   myFrame.Navigate(GetType(privacyPolicyPage), Nothing)
                                                                               End Sub)

        '登録されてなかったら追加する
        If e.Request.ApplicationCommands.Where(Function(x) x.Id = privacyPolicy.Id).Count = 0 Then
            e.Request.ApplicationCommands.Add(privacyPolicy)
        End If

    End Sub

    ''' <summary>
    ''' 緯度経度を取得するイベント
    ''' </summary>
    ''' <param name="sender">Geolocator.</param>
    ''' <param name="args">PositionChangedEventArgs.</param>
    Private Sub myGeolocator_PositionChanged(sender As Geolocator, args As PositionChangedEventArgs)

        Dim myCoor As Geocoordinate = args.Position.Coordinate

        ' The Double coordinates are stored as text, which the shutter handler concatenates
        ' straight into the photo file name.
        myLatitude = myCoor.Latitude
        myLongitude = myCoor.Longitude

    End Sub

    Private Sub fileListBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles fileListBox.SelectionChanged

        AppBar1.Visibility = Visibility.Collapsed

        Try
            myFrame.Visibility = Visibility.Visible

            ' When the list is reloaded the selection can become empty, so SelectedItem is Nothing
            ' and ToString throws. The Catch then hides the frame and brings the app bar back
            ' instead of navigating. Otherwise the selected name, ending in .jpg or .xml depending
            ' on which handler last filled the list, is the navigation parameter.
            Dim item = fileListBox.SelectedItem.ToString
            myFrame.Navigate(GetType(DataShowPage), item)


        Catch ex As Exception
            myFrame.Visibility = Visibility.Collapsed
            AppBar1.Visibility = Visibility.Visible

        End Try

    End Sub

    Private Sub backButton_Click(sender As Object, e As RoutedEventArgs) Handles backButton.Click

        ' Returns to the capture view: the frame is hidden, the last photo and comment are
        ' cleared, and the list is rebuilt from the photo folder.
        AppBar1.Visibility = Visibility.Visible
        AppBar1.IsEnabled = True
        myFrame.Visibility = Visibility.Collapsed
        Me.Image1.Source = Nothing
        commentTextBox.Text = String.Empty

        DataShow()
    End Sub

    Private Sub ichiranButton_Click(sender As Object, e As RoutedEventArgs) Handles ichiranButton.Click
        myFrame.Visibility = Visibility.Visible
        AppBar1.Visibility = Visibility.Collapsed

        myFrame.Navigate(GetType(DataIchiranShowPage), Nothing)
    End Sub

    Private Async Sub DataShow()
        'pic以下の画像すべてを取得する
        Dim myFolder = Await KnownFolders.PicturesLibrary.CreateFolderAsync("ImageDiary", CreationCollisionOption.OpenIfExists)

        Dim images As New List(Of String)
        Dim myImageList = Await myFolder.GetFilesAsync()

        If myImageList.Count > 0 Then
            For Each myItem In myImageList
                ' Each entry is shown with a .jpg extension whatever the stored extension is.
                images.Add(Path.GetFileNameWithoutExtension(myItem.Path) & ".jpg")
            Next
        Else
            fileListBox.ItemsSource = Nothing
        End If

        'リストボックスに画像ファイル名を設定
        fileListBox.ItemsSource = images

        ichiranButton.IsEnabled = True

    End Sub

    ''' <summary>
    ''' エラー時の処理
    ''' </summary>
    Private Async Sub ErrorShow()
        Dim myDialog As New Windows.UI.Popups.MessageDialog("カメラが装備されておりません。")
        Await myDialog.ShowAsync()

        shutterButton.IsEnabled = False

    End Sub

    ''' <summary>
    ''' Event handler for SelectionChanged event.
    ''' </summary>
    ''' <param name="sender">Object sending the event.</param>
    ''' <param name="e">Event arguments.</param>
    Private Async Sub cameraComboBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cameraComboBox.SelectionChanged

        Try

            Me.AppBar1.Visibility = Visibility.Visible

            'カメラの初期化及びMediaCaptureの生成
            If Me.myMediaCapture IsNot Nothing Then Me.myMediaCapture.Dispose()
            ' Any earlier MediaCapture is disposed first, so switching cameras releases the
            ' previous device before the new one is opened.
            Me.myMediaCapture = New MediaCapture
            Dim settings = New MediaCaptureInitializationSettings()
            ' An index of -1 or a failed initialization throws and lands in the Catch, leaving the
            ' shutter disabled.
            settings.VideoDeviceId = Me.myCamera(cameraComboBox.SelectedIndex).Id

            Await myMediaCapture.InitializeAsync(settings)

            'プレビュー表示
            Me.CaptureElement1.Source = Me.myMediaCapture
            Await myMediaCapture.StartPreviewAsync()

            ' This line is reached only when initialization and preview both succeed. On any
            ' failure the Catch disables the shutter button.
            shutterButton.IsEnabled = True

            'すでに初期化されていたら
        Catch
            shutterButton.IsEnabled = False
        End Try

    End Sub

    ''' <summary>
    ''' 撮影したデータを保存するイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Async Sub shutterButton_Click(sender As Object, e As RoutedEventArgs) Handles shutterButton.Click

        Me.MediaElement1.Play()

        'フォルダが存在しない場合は作成
        Dim myFolder = Await KnownFolders.PicturesLibrary.CreateFolderAsync("ImageDiary", Windows.Storage.CreationCollisionOption.OpenIfExists)

        'ファイル作成
        Dim file As StorageFile = Await myFolder.CreateFileAsync(DateTime.Now.ToString("yyyy年MM月dd日HH時mm分ss秒") & "-" & myLatitude & "-" & myLongitude & ".jpg")

        'ファイル名変更
        saveImageFileName = Path.GetFileName(file.Path)

        'フォトプロパティを取得
        Dim properties As New Windows.Media.MediaProperties.ImageEncodingProperties
        ' JPEG at 640 by 480 is the encoding requested for the captured photo.
        properties.Subtype = "jpeg"
        properties.Width = 640
        properties.Height = 480

        'ファイルへ保存
        Await myMediaCapture.CapturePhotoToStorageFileAsync(properties, file)

        'ファイルを読み込んで、Bitmapとしてその画像を表示
        myPictureFiles = Await myFolder.GetFilesAsync()

        ' The folder holds at least the file just created, so Index - 1 is a valid position and
        ' addresses the last file returned by GetFilesAsync. That file is read into saveBmp and
        ' shown in Image1.
        Index = myPictureFiles.Count

        saveBmp = New BitmapImage
        ' Using closes the read stream once SetSource has taken the image data.
        Using myStream = Await myPictureFiles(Index - 1).OpenReadAsync()
            saveBmp.SetSource(myStream)
        End Using
        Image1.Source = saveBmp

        ' saveImageFileName is set only in this handler, so enabling save here ties each comment
        ' to a photo taken on this page.
        saveButton.IsEnabled = True

    End Sub

    ''' <summary>
    ''' コメントデータをXML形式で保存する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Async Sub saveButton_Click(sender As Object, e As RoutedEventArgs) Handles saveButton.Click

        'コメントが入力できているか確認する
        If commentTextBox.Text = String.Empty Then
            ' An empty comment shows a message and returns before any folder or file is touched.
            Dim myDialog As New Windows.UI.Popups.MessageDialog("何かコメントを入力してください。")
            Await myDialog.ShowAsync()

            Exit Sub
        End If

        '1.フォルダ取得

        'フォルダが存在しない場合は作成
        Dim myFolder As StorageFolder = Await KnownFolders.PicturesLibrary.CreateFolderAsync("ImageDiaryXML", Windows.Storage.CreationCollisionOption.OpenIfExists)

        '2.書き込み処理

        'XMLの生成
        Dim XMLElement = New XElement("ImageDiary",
                              New XElement("Info",
                                           New XElement("ImageName", saveImageFileName),
                                           New XElement("Comment", commentTextBox.Text)
                                          )
                              )

        'XMLの整形
        Dim xElm As XElement, strXml As String
        xElm = XElement.Parse(XMLElement.ToString)
        ' The XML file is named from the first 20 characters of saveImageFileName, which are
        ' exactly the timestamp part. yyyy gives 4 characters, MM, dd, HH, mm and ss give 2 each,
        ' and the six unit characters give 1 each: 4 + 10 + 6 = 20. The coordinates therefore do
        ' not appear in the comment file name.
        strXml = xElm.ToString

        'XMLのファイル作成・取得
        Dim myXMLFile = Await myFolder.CreateFileAsync(saveImageFileName.Substring(0, 20) & ".xml",
                                                   CreationCollisionOption.ReplaceExisting)

        '作成したXMLファイルを文字をすべて削除してから開く
        Using myStream = Await myXMLFile.OpenAsync(FileAccessMode.ReadWrite)

            'Streamの書き込みコワいみたい？
            Dim writer As New DataWriter(myStream)
            ' DataWriter only buffers the string and StoreAsync commits it to the stream. The file
            ' was created with ReplaceExisting, so saving again for the same photo overwrites the
            ' earlier comment.
            writer.UnicodeEncoding = UnicodeEncoding.Utf8
            writer.WriteString(strXml)
            Await writer.StoreAsync()
        End Using

        Dim saveComment As New List(Of String)
        Dim myFileList = Await myFolder.GetFilesAsync()

        If myFileList.Count > 0 Then
            For Each myItem In myFileList
                ' After a save the list switches to comment files, each shown with .xml, and a
                ' selection then passes that name to DataShowPage.
                saveComment.Add(Path.GetFileNameWithoutExtension(myItem.Path) & ".xml")
            Next
        Else
            fileListBox.ItemsSource = Nothing
        End If

        'リストボックスに画像ファイル名を設定
        fileListBox.ItemsSource = saveComment
        ichiranButton.IsEnabled = True

    End Sub

End Class
