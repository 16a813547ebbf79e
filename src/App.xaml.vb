' Sets up application startup. On each launch it hooks the Settings charm, creates a root Frame if
' the window has none, navigates that frame to MainPage when it is empty, and activates the
' window. Settings work runs as a chain: SettingsLoad subscribes onCommandsRequested, which adds
' one About command whose handler onSettingsCommand dispatches by command ID to ShowAbout.
' ShowAbout opens a light-dismiss popup that hosts an AboutControl at the right edge of the
' window. The ID constant is used both to create and to match the command, so both uses must stay
' in step.
Imports Windows.ApplicationModel.Activation
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls

''' <summary>
''' アプリケーション固有の動作を提供して、既定の Application クラスを補完します。
''' </summary>
Public NotInheritable Partial Class App
    Inherits Application
    Const SID_About As String = "About"
    Const SLB_About As String = "このアプリについて"

    ''' <summary>
    ''' シングルトンのアプリケーション オブジェクトを初期化します。これは、実行される作成したコードの
    ''' 最初の行であり、論理的に main() または WinMain() と等価です。
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' エンド ユーザーがアプリケーションを通常に起動した場合に呼び出されます。アプリケーションが
    ''' 起動された場合は、他のエントリ ポイントが使用されます。
    ''' </summary>
    ''' <param name="args">開始要求と処理の詳細についての情報。</param>
    Protected Overrides Sub OnLaunched(args As Windows.ApplicationModel.Activation.LaunchActivatedEventArgs)
        ' On the first launch the window has no content, so this yields Nothing and a frame is
        ' created below; on later launches the existing frame is reused.
        Dim rootFrame As Frame = DirectCast(Window.Current.Content, Frame)

        SettingsLoad()

        ' ウィンドウに既にコンテンツが表示されている場合は、アプリケーションの初期化を繰り返さずに、
        ' ウィンドウがアクティブであることだけを確認してください
        If rootFrame Is Nothing Then
            ' ナビゲーション コンテキストとして動作するフレームを作成し、最初のページへの
            ' ナビゲーションを行います
            rootFrame = New Frame()

            If args.PreviousExecutionState = ApplicationExecutionState.Terminated Then
            End If

            ' フレームを現在のウィンドウに配置します
            Window.Current.Content = rootFrame

        End If

        If rootFrame.Content Is Nothing Then
            ' ナビゲーションの履歴が復元されない場合は、最初のページにナビゲートします。
            ' このときに、必要な情報をナビゲーション パラメーターとして渡して新しいページを
            ' 構成します
            If Not rootFrame.Navigate(GetType(MainPage), args.Arguments) Then
                ' Navigation failure is treated as fatal, since there is then no page to show.
                Throw New Exception("Failed to create initial page")
            End If
        End If

        ' 現在のウィンドウがアクティブであることを確認します
        Window.Current.Activate()

    End Sub


    ''' <summary>
    ''' アプリケーションの実行が一時停止されたときに呼び出されます。アプリケーションが終了される
    ''' か、メモリの内容がそのままで再開されるかどうかに関わらず、アプリケーションの状態が保存されます。
    ''' </summary>
    ''' <param name="sender">一時停止要求の送信元。</param>
    ''' <param name="e">一時停止要求の詳細。</param>
    Private Sub OnSuspending(sender As Object, e As Windows.ApplicationModel.SuspendingEventArgs) Handles Me.Suspending
        Dim deferral As Windows.ApplicationModel.SuspendingDeferral = e.SuspendingOperation.GetDeferral()
        ' アプリケーションの状態を保存し、バックグラウンド動作があれば停止します
        deferral.Complete()
    End Sub


    ' SettingCharmの呼び出し
    Public Sub SettingsLoad()
        Dim mySettingsPane As Windows.UI.ApplicationSettings.SettingsPane
        mySettingsPane = Windows.UI.ApplicationSettings.SettingsPane.GetForCurrentView()
        AddHandler mySettingsPane.CommandsRequested, AddressOf onCommandsRequested
    End Sub

    Private Sub onCommandsRequested(mySettingsPane As Windows.UI.ApplicationSettings.SettingsPane _
                                    , args As Windows.UI.ApplicationSettings.SettingsPaneCommandsRequestedEventArgs)

        ' SettingsLoad runs on every launch and may attach this handler more than once; checking
        ' for an empty list keeps the pane to a single About entry.
        If args.Request.ApplicationCommands.Count = 0 Then
            Dim mySettingsCommand As Windows.UI.ApplicationSettings.SettingsCommand
            Dim myCommandHandler As Windows.UI.Popups.UICommandInvokedHandler = AddressOf onSettingsCommand
            mySettingsCommand = New Windows.UI.ApplicationSettings.SettingsCommand(SID_About, SLB_About, myCommandHandler)
            args.Request.ApplicationCommands.Add(mySettingsCommand)
        End If
    End Sub

    Private Sub onSettingsCommand(command As Windows.UI.Popups.IUICommand)
        Dim settingsCommand = DirectCast(command, Windows.UI.ApplicationSettings.SettingsCommand)
        ' Id is typed as Object, so it is turned into a string before matching; IDs other than
        ' SID_About are ignored.
        Select Case (settingsCommand.Id.ToString)
            Case SID_About
                ShowAbout()
        End Select
    End Sub

    Private Sub ShowAbout()
        Dim popWidth As Double = 346
        Dim settingsPopup = New Windows.UI.Xaml.Controls.Primitives.Popup
        ' Light dismiss lets a tap outside the popup close it.
        settingsPopup.IsLightDismissEnabled = True
        settingsPopup.Width = popWidth
        settingsPopup.Height = Windows.UI.Xaml.Window.Current.Bounds.Height
        Dim aboutCon As New AboutControl
        aboutCon.Width = popWidth
        aboutCon.Height = Window.Current.Bounds.Height
        settingsPopup.Child = aboutCon
        ' Right-aligns the panel: in a window 1366 wide, Left is 1366 - 346 = 1020, and the Top of
        ' 0 sets it flush with the top edge.
        settingsPopup.SetValue(Canvas.LeftProperty, Window.Current.Bounds.Width - popWidth)
        settingsPopup.SetValue(Canvas.TopProperty, 0)
        settingsPopup.IsOpen = True
    End Sub
End Class
