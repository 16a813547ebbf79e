<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>  _
Partial Public NotInheritable Class DataIchiranShowPage
    Inherits Global.Windows.UI.Xaml.Controls.Page

    '''<summary>
    '''InitializeComponent 呼び出す必要がある手動で作成された関数。 
    '''</summary>
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As Global.System.Uri = New Global.System.Uri("ms-appx:///DataIchiranShowPage.xaml")
        Global.Windows.UI.Xaml.Application.LoadComponent(Me, resourceLocater, Global.Windows.UI.Xaml.Controls.Primitives.ComponentResourceLocation.Application)

         GridView1 = CType(Me.FindName("GridView1"),Global.Windows.UI.Xaml.Controls.GridView)
    End Sub

    Private WithEvents GridView1 As Global.Windows.UI.Xaml.Controls.GridView

    Private _contentLoaded As Boolean
End Class
