Imports Windows.UI.Xaml.Controls

''' <summary>
''' 設定チャームの「このアプリについて」に表示するパネル
''' </summary>
Public NotInheritable Class AboutControl
    Inherits UserControl

End Class
