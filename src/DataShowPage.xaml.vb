Imports System.IO
Imports Windows.Storage
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Media.Imaging

''' <summary>
''' 日記の1件（写真とコメント）を表示するページ
''' </summary>
Public NotInheritable Class DataShowPage
    Inherits Page

    ''' <summary>
    ''' パラメーターは fileListBox の項目（写真名または XML ファイル名）
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overrides Async Sub OnNavigatedTo(e As Navigation.NavigationEventArgs)

        Dim item As String = e.Parameter.ToString
        Dim imageName = item

        ' どちらの名前も先頭20文字が撮影日時で、XMLファイルの名前になる
        Dim myXMLFolder = Await KnownFolders.PicturesLibrary.CreateFolderAsync("ImageDiaryXML", CreationCollisionOption.OpenIfExists)
        ' The first 20 characters of either kind of name select the XML file, so an item shorter
        ' than 20 characters makes Substring throw. FirstOrDefault gives Nothing when no file
        ' matches.
        Dim myXMLFile = (Await myXMLFolder.GetFilesAsync()).FirstOrDefault(Function(f) Path.GetFileName(f.Path) = item.Substring(0, 20) & ".xml")

        ' コメントが保存されていなければ写真だけを表示する
        If myXMLFile IsNot Nothing Then
            Dim xElm = XElement.Parse(Await FileIO.ReadTextAsync(myXMLFile))
            CommentTextBlock.Text = xElm...<Comment>.Value
            ' For an XML item, the photo name comes from its ImageName element. For a photo item,
            ' the item already is that name.
            If item.EndsWith(".xml") Then imageName = xElm...<ImageName>.Value
        End If

        Dim myFolder = Await KnownFolders.PicturesLibrary.CreateFolderAsync("ImageDiary", CreationCollisionOption.OpenIfExists)
        Dim myImageFile = (Await myFolder.GetFilesAsync()).FirstOrDefault(Function(f) Path.GetFileName(f.Path) = imageName)

        ' Without a matching photo the image stays empty, though a comment may still be shown.
        If myImageFile IsNot Nothing Then
            Dim showBmp As New BitmapImage
            Using myStream = Await myImageFile.OpenReadAsync()
                showBmp.SetSource(myStream)
            End Using
            ShowImage.Source = showBmp
        End If

        ' Because this is an Async Sub, the base call runs only after every await above has
        ' finished.
        MyBase.OnNavigatedTo(e)
    End Sub

End Class
