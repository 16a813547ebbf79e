<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>  _
Partial Public NotInheritable Class AboutControl
    Inherits Global.Windows.UI.Xaml.Controls.UserControl

    '''<summary>
    '''InitializeComponent 呼び出す必要がある手動で作成された関数。 
    '''</summary>
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As Global.System.Uri = New Global.System.Uri("ms-appx:///AboutControl.xaml")
        Global.Windows.UI.Xaml.Application.LoadComponent(Me, resourceLocater, Global.Windows.UI.Xaml.Controls.Primitives.ComponentResourceLocation.Application)
    End Sub

    Private _contentLoaded As Boolean
End Class
