' Stand-in for the Windows Runtime's Windows.ApplicationModel, Windows.UI.ApplicationSettings
' (the settings charm) and Windows.UI.Popups (message dialogs, printed to standard output).
Namespace Windows.ApplicationModel

    Public NotInheritable Class SuspendingEventArgs
        Public ReadOnly Property SuspendingOperation As New SuspendingOperation
    End Class

    Public NotInheritable Class SuspendingOperation
        Friend Deferral As SuspendingDeferral

        Public Function GetDeferral() As SuspendingDeferral
            Deferral = New SuspendingDeferral
            Return Deferral
        End Function
    End Class

    Public NotInheritable Class SuspendingDeferral
        Friend ReadOnly Completed As New Threading.ManualResetEventSlim

        Public Sub Complete()
            ' Windows prints nothing on Complete; this stub writes the line so the output shows
            ' the deferral finished.
            Console.WriteLine("suspending deferral completed")
            Completed.Set()
        End Sub
    End Class

End Namespace

Namespace Windows.ApplicationModel.Activation

    Public Enum ApplicationExecutionState
        NotRunning = 0
        Terminated = 3
    End Enum

    Public NotInheritable Class LaunchActivatedEventArgs
        ''' <summary>
        ''' PreviousExecutionState is fixed at NotRunning in this stub and Arguments at an empty
        ''' string. On Windows a launch can report an earlier state, such as Terminated.
        ''' </summary>
        Public ReadOnly Property PreviousExecutionState As ApplicationExecutionState = ApplicationExecutionState.NotRunning
        Public ReadOnly Property Arguments As String = ""
    End Class

End Namespace

Namespace Windows.UI.Popups

    Public Interface IUICommand
    End Interface

    Public Delegate Sub UICommandInvokedHandler(command As IUICommand)

    Public NotInheritable Class MessageDialog
        Private ReadOnly content As String

        Public Sub New(dialogContent As String)
            content = dialogContent
        End Sub

        ''' <summary>Prints the text and completes as if the user closed the dialog.</summary>
        Public Function ShowAsync() As Task
            Console.WriteLine("MessageDialog: " & content)
            Return Task.CompletedTask
        End Function
    End Class

End Namespace

Namespace Windows.UI.ApplicationSettings

    Public NotInheritable Class SettingsCommand
        Implements Popups.IUICommand
        Public ReadOnly Property Id As Object
        Public ReadOnly Property Label As String
        Private ReadOnly invoked As Popups.UICommandInvokedHandler

        Public Sub New(settingsCommandId As Object, label As String, handler As Popups.UICommandInvokedHandler)
            Id = settingsCommandId
            Me.Label = label
            invoked = handler
        End Sub

        Friend Sub Invoke()
            invoked(Me)
        End Sub
    End Class

    Public NotInheritable Class SettingsPaneCommandsRequest
        Public ReadOnly Property ApplicationCommands As New List(Of SettingsCommand)
    End Class

    Public NotInheritable Class SettingsPaneCommandsRequestedEventArgs
        Public ReadOnly Property Request As New SettingsPaneCommandsRequest
    End Class

    Public NotInheritable Class SettingsPane
        Public Event CommandsRequested(sender As SettingsPane, args As SettingsPaneCommandsRequestedEventArgs)

        Public Shared Function GetForCurrentView() As SettingsPane
            Return Xaml.Window.Current.Settings
        End Function

        ''' <summary>Opens the charm: asks for its commands, then prints them, or invokes the one whose Id is given.</summary>
        Friend Sub Open(id As String)
            Dim args As New SettingsPaneCommandsRequestedEventArgs
            RaiseEvent CommandsRequested(Me, args)
            For Each settingsCommand In args.Request.ApplicationCommands.ToList
                If id Is Nothing Then
                    Console.WriteLine($"settings command {settingsCommand.Id}: {settingsCommand.Label}")
                ElseIf settingsCommand.Id.ToString = id Then
                    settingsCommand.Invoke()
                End If
            Next
        End Sub
    End Class

End Namespace
