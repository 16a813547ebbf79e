<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>  _
Partial Public NotInheritable Class MainPage
    Inherits Global.Windows.UI.Xaml.Controls.Page
    Implements Global.Windows.UI.Xaml.Markup.IComponentConnector
    
    '''<summary>
    '''InitializeComponent 呼び出す必要がある手動で作成された関数。 
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As Global.System.Uri = New Global.System.Uri("ms-appx:///MainPage.xaml")
        Global.Windows.UI.Xaml.Application.LoadComponent(Me, resourceLocater, Global.Windows.UI.Xaml.Controls.Primitives.ComponentResourceLocation.Application)
         
         cameraComboBox = CType(Me.FindName("cameraComboBox"),Global.Windows.UI.Xaml.Controls.ComboBox)
         CaptureElement1 = CType(Me.FindName("CaptureElement1"),Global.Windows.UI.Xaml.Controls.CaptureElement)
         Image1 = CType(Me.FindName("Image1"),Global.Windows.UI.Xaml.Controls.Image)
         backButton = CType(Me.FindName("backButton"),Global.Windows.UI.Xaml.Controls.Button)
         commentTextBox = CType(Me.FindName("commentTextBox"),Global.Windows.UI.Xaml.Controls.TextBox)
         DateTextBlock = CType(Me.FindName("DateTextBlock"),Global.Windows.UI.Xaml.Controls.TextBlock)
         fileListBox = CType(Me.FindName("fileListBox"),Global.Windows.UI.Xaml.Controls.ListBox)
         MediaElement1 = CType(Me.FindName("MediaElement1"),Global.Windows.UI.Xaml.Controls.MediaElement)
         myFrame = CType(Me.FindName("myFrame"),Global.Windows.UI.Xaml.Controls.Frame)
         AppBar1 = CType(Me.FindName("AppBar1"),Global.Windows.UI.Xaml.Controls.AppBar)
         shutterButton = CType(Me.FindName("shutterButton"),Global.Windows.UI.Xaml.Controls.Button)
         saveButton = CType(Me.FindName("saveButton"),Global.Windows.UI.Xaml.Controls.Button)
         ichiranButton = CType(Me.FindName("ichiranButton"),Global.Windows.UI.Xaml.Controls.Button)
    End Sub
    
    '''<summary>
    '''Connect() 呼び出す必要がある手動で作成された関数。
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Public Overloads Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements Global.Windows.UI.Xaml.Markup.IComponentConnector.Connect
        _contentLoaded = true
    End Sub
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents cameraComboBox As Global.Windows.UI.Xaml.Controls.ComboBox
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents CaptureElement1 As Global.Windows.UI.Xaml.Controls.CaptureElement
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents Image1 As Global.Windows.UI.Xaml.Controls.Image
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents backButton As Global.Windows.UI.Xaml.Controls.Button
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents commentTextBox As Global.Windows.UI.Xaml.Controls.TextBox
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents DateTextBlock As Global.Windows.UI.Xaml.Controls.TextBlock
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents fileListBox As Global.Windows.UI.Xaml.Controls.ListBox
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents MediaElement1 As Global.Windows.UI.Xaml.Controls.MediaElement
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents myFrame As Global.Windows.UI.Xaml.Controls.Frame
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents AppBar1 As Global.Windows.UI.Xaml.Controls.AppBar
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents shutterButton As Global.Windows.UI.Xaml.Controls.Button
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents saveButton As Global.Windows.UI.Xaml.Controls.Button
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents ichiranButton As Global.Windows.UI.Xaml.Controls.Button
    
    Private _contentLoaded As Boolean
End Class
