' What a Silverlight build generates from MainPage.xaml.
Partial Public Class MainPage
    Friend htmlPlaceholder As Telerik.Windows.Controls.RadHtmlPlaceholder

    Public Sub InitializeComponent()
        System.Windows.Application.LoadComponent(Me, New Uri("/HtmlPlaceHolderSL3;component/MainPage.xaml", UriKind.Relative))
        Me.htmlPlaceholder = Me.FindName("htmlPlaceholder")
    End Sub
End Class
