<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>  _
Partial Public NotInheritable Class DataShowPage
    Inherits Global.Windows.UI.Xaml.Controls.Page

    '''<summary>
    '''InitializeComponent 呼び出す必要がある手動で作成された関数。 
    '''</summary>
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As Global.System.Uri = New Global.System.Uri("ms-appx:///DataShowPage.xaml")
        Global.Windows.UI.Xaml.Application.LoadComponent(Me, resourceLocater, Global.Windows.UI.Xaml.Controls.Primitives.ComponentResourceLocation.Application)

         ShowImage = CType(Me.FindName("ShowImage"),Global.Windows.UI.Xaml.Controls.Image)
         CommentTextBlock = CType(Me.FindName("CommentTextBlock"),Global.Windows.UI.Xaml.Controls.TextBlock)
    End Sub

    Private WithEvents ShowImage As Global.Windows.UI.Xaml.Controls.Image

    Private WithEvents CommentTextBlock As Global.Windows.UI.Xaml.Controls.TextBlock

    Private _contentLoaded As Boolean
End Class
