Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Starts the app through its own Main on a temporary Pictures library and types commands as a user.</summary>
Public Class AppTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a fresh instance for each test, so every test gets its own empty Pictures and
    ''' Cameras folders, and Dispose removes both afterwards.
    ''' </summary>
    Private ReadOnly Pictures As String = Directory.CreateTempSubdirectory().FullName
    Private ReadOnly Cameras As String = Directory.CreateTempSubdirectory().FullName
    ''' <summary>
    ''' The first 20 characters are the timestamp through 秒; the "-1.5-2.5" tail carries a position,
    ''' as ThePositionNamesThePhoto shows for a photo taken with one.
    ''' </summary>
    Const Photo As String = "2026年01月02日03時04分05秒-1.5-2.5.jpg"

    ''' <summary>What the app printed: the launch, then each command, each ending with the window.</summary>
    Private Function Run(ParamArray commands As String()) As String()
        ' Environment variables and the Console streams are process-wide, which is why the
        ' assembly disables test parallelization; both are set before each call to Main.
        Environment.SetEnvironmentVariable("PICTURES_LIBRARY", Pictures)
        Environment.SetEnvironmentVariable("CAMERAS", Cameras)
        Dim output As New StringWriter
        ' Commands arrive one per line on standard input, in the order given, and the input ends
        ' after the last one.
        Console.SetIn(New StringReader(String.Join(vbLf, commands)))
        Console.SetOut(output)
        App.Main(Nothing)
        ' The separator ends each printed window, so element 0 holds the launch and element i
        ' holds the output after command i; for example, Run("tap backButton") is read as
        ' printed(0) for the start and printed(1) for the tap.
        Return output.ToString.Split("----" & vbLf)
    End Function

    ''' <summary>
    ''' The space after the name keeps a control from matching another whose name begins with it;
    ''' First throws when no line matches, which fails the test.
    ''' </summary>
    Private Shared Function Line(printed As String, name As String) As String
        Return printed.Split(vbLf).First(Function(l) l.StartsWith("  " & name & " "))
    End Function

    Private Sub Lay(folder As String, name As String, Optional content As String = "")
        Directory.CreateDirectory(Path.Combine(Pictures, folder))
        File.WriteAllText(Path.Combine(Pictures, folder, name), content)
    End Sub

    Private Sub LayComment()
        ' The comment file is named by the 20-character timestamp alone, so it pairs with the
        ' photo regardless of the position tail, and it names the photo inside.
        Lay("ImageDiaryXML", Photo.Substring(0, 20) & ".xml", $"<ImageDiary><Info><ImageName>{Photo}</ImageName><Comment>海</Comment></Info></ImageDiary>")
    End Sub

    <Fact>
    Sub StartListsThePhotosAndEnablesIchiranButton()
        Lay("ImageDiary", Photo)
        ' A .png file is expected in the list with a .jpg extension; "--" is a name with no
        ' position, the same form a photo taken without one gets.
        Lay("ImageDiary", "2026年01月02日03時04分06秒--.png")
        Dim printed = Run()
        Assert.Equal($"  fileListBox ListBox items=[{Photo}, 2026年01月02日03時04分06秒--.jpg] selected=-1", Line(printed(0), "fileListBox"))
        Assert.Equal("  ichiranButton Button", Line(printed(0), "ichiranButton"))
    End Sub

    <Fact>
    Sub FirstStartAndBackButtonShowAnEmptyList()
        ' No ImageDiary folder exists here, so both the first start and the return through
        ' backButton must cope with a missing library.
        Dim printed = Run("tap backButton")
        Assert.Contains("items=[]", Line(printed(0), "fileListBox"))
        Assert.Contains("items=[]", Line(printed(1), "fileListBox"))
    End Sub

    <Fact>
    Sub IchiranButtonShowsTheGridPage()
        Dim printed = Run("tap ichiranButton")
        Assert.Equal("  myFrame Frame page=DataIchiranShowPage", Line(printed(1), "myFrame"))
        Assert.Contains("GridView1", printed(1))
        Assert.Equal("  AppBar1 AppBar collapsed", Line(printed(1), "AppBar1"))
    End Sub

    <Fact>
    Sub ExitCompletesTheSuspendingDeferral()
        ' The exit command's whole window must be exactly these two lines, with the deferral
        ' completed before suspension is reported.
        Assert.Equal("suspending deferral completed" & vbLf & "suspended" & vbLf, Run("exit")(1))
    End Sub

    <Fact>
    Sub SelectingAPhotoShowsItWithItsComment()
        Lay("ImageDiary", Photo)
        LayComment()
        Dim printed = Run("select fileListBox 0")
        Assert.Equal("  myFrame Frame page=DataShowPage", Line(printed(1), "myFrame"))
        Assert.Equal("  ShowImage Image image=" & Photo, Line(printed(1), "ShowImage"))
        Assert.Equal("  CommentTextBlock TextBlock text=海", Line(printed(1), "CommentTextBlock"))
    End Sub

    <Fact>
    Sub APhotoWithoutCommentShowsNoComment()
        Lay("ImageDiary", Photo)
        Dim printed = Run("select fileListBox 0")
        Assert.Equal("  ShowImage Image image=" & Photo, Line(printed(1), "ShowImage"))
        Assert.Equal("  CommentTextBlock TextBlock text=", Line(printed(1), "CommentTextBlock"))
    End Sub

    <Fact>
    Sub SettingsListsEachCommandOnceAndAboutOpensAPopup()
        ' printed(2) is the window after the second "settings", which must still list each command
        ' once rather than twice; printed(3) follows "settings About".
        Dim printed = Run("settings", "settings", "settings About")
        Dim listed = {"settings command About: このアプリについて", "settings command プライバシーポリシー: プライバシーポリシー"}
        Assert.Equal(listed, printed(2).Split(vbLf).Where(Function(l) l.StartsWith("settings")))
        Assert.Contains("Popup Left=1020 Top=0" & vbLf & "AboutControl" & vbLf & "  TextBlock text=ImageDiary", printed(3))
    End Sub

    <Fact>
    Sub PrivacyPolicyShowsItsPage()
        Dim printed = Run("settings プライバシーポリシー")
        Assert.Equal("  myFrame Frame page=privacyPolicyPage", Line(printed(1), "myFrame"))
        Assert.Contains("privacyPolicyPage" & vbLf & "  TextBlock text=プライバシーポリシー", printed(1))
    End Sub

    <Fact>
    Sub WithoutACameraTheDialogShowsAndShutterStaysDisabled()
        Dim printed = Run()
        Assert.Contains("MessageDialog: カメラが装備されておりません。", printed(0))
        Assert.Equal("  shutterButton Button disabled", Line(printed(0), "shutterButton"))
    End Sub

    <Fact>
    Sub TakeSaveShowAndGoBack()
        ' Cameras are plain files whose contents become the photo, so picking index 1 (b.png) must
        ' leave the saved file holding "B".
        File.WriteAllText(Path.Combine(Cameras, "a.jpg"), "A")
        File.WriteAllText(Path.Combine(Cameras, "b.png"), "B")
        ' Window indexes follow the commands: 1 camera chosen, 2 shutter, 3 save with no comment,
        ' 4 typing, 5 save, 6 selecting the photo, 7 back.
        Dim printed = Run("select cameraComboBox 1", "tap shutterButton", "tap saveButton", "type commentTextBox 山", "tap saveButton",
                          "select fileListBox 0", "tap backButton")
        Assert.Contains("items=[a.jpg, b.png]", Line(printed(0), "cameraComboBox"))
        Assert.Equal("  CaptureElement1 CaptureElement preview=b.png", Line(printed(1), "CaptureElement1"))
        Assert.Equal("  shutterButton Button", Line(printed(1), "shutterButton"))

        Dim taken = Directory.GetFiles(Path.Combine(Pictures, "ImageDiary")).Single
        Dim name = Path.GetFileName(taken)
        Assert.Matches("^\d{4}年\d\d月\d\d日\d\d時\d\d分\d\d秒--\.jpg$", name)
        Assert.Equal("B", File.ReadAllText(taken))
        Assert.Equal("  Image1 Image image=" & name, Line(printed(2), "Image1"))
        Assert.Equal("  saveButton Button", Line(printed(2), "saveButton"))

        ' Saving with an empty comment shows a dialog and adds nothing to the list.
        Assert.StartsWith("MessageDialog: 何かコメントを入力してください。", printed(3))
        Assert.Contains("items=[]", Line(printed(3), "fileListBox"))
        ' After a successful save, the XML records both the photo's file name and the typed
        ' comment.
        Dim xml = XElement.Load(Path.Combine(Pictures, "ImageDiaryXML", name.Substring(0, 20) & ".xml"))
        Assert.Equal({name, "山"}, {xml...<ImageName>.Value, xml...<Comment>.Value})
        ' Right after saving, the list shows the comment file's name; after back (window 7), it
        ' shows the photo's name instead.
        Assert.Contains($"items=[{name.Substring(0, 20)}.xml]", Line(printed(5), "fileListBox"))

        Assert.Equal("  ShowImage Image image=" & name, Line(printed(6), "ShowImage"))
        Assert.Equal("  CommentTextBlock TextBlock text=山", Line(printed(6), "CommentTextBlock"))

        ' Back collapses the frame but keeps DataShowPage, and it clears the taken image and the
        ' comment box.
        Assert.Equal("  myFrame Frame collapsed page=DataShowPage", Line(printed(7), "myFrame"))
        Assert.Equal("  Image1 Image", Line(printed(7), "Image1"))
        Assert.Equal("  commentTextBox TextBox text=", Line(printed(7), "commentTextBox"))
        Assert.Contains($"items=[{name}]", Line(printed(7), "fileListBox"))
    End Sub

    <Fact>
    Sub ThePositionNamesThePhoto()
        File.WriteAllText(Path.Combine(Cameras, "a.jpg"), "A")
        ' A position given before the shutter ends up in the file name as "-35.5-139.25".
        Run("select cameraComboBox 0", "position 35.5 139.25", "tap shutterButton", "type commentTextBox 川", "tap saveButton")
        Dim name = Path.GetFileName(Directory.GetFiles(Path.Combine(Pictures, "ImageDiary")).Single)
        Assert.EndsWith("秒-35.5-139.25.jpg", name)
        Dim xml = XElement.Load(Path.Combine(Pictures, "ImageDiaryXML", name.Substring(0, 20) & ".xml"))
        Assert.Equal(name, xml...<ImageName>.Value)
    End Sub

    ''' <summary>
    ''' Deletion is recursive, so files the app created under ImageDiary and ImageDiaryXML go too.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Pictures, True)
        Directory.Delete(Cameras, True)
    End Sub
End Class
