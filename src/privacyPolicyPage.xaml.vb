Imports Windows.UI.Xaml.Controls

''' <summary>
''' プライバシーポリシーを表示するページ
''' </summary>
Public NotInheritable Class privacyPolicyPage
    Inherits Page

End Class
