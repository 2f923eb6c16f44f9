' What a Silverlight build generates from Application.xaml.
Partial Public Class App
    Public Sub InitializeComponent()
        System.Windows.Application.LoadComponent(Me, New Uri("/HtmlPlaceHolderSL3;component/Application.xaml", UriKind.Relative))
    End Sub
End Class
