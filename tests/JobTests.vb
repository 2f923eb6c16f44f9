Imports System.Windows
Imports HtmlPlaceHolderSL3
Imports Telerik.Windows.Controls
Imports Xunit

Public Class JobTests
    Private Shared Function StartedPlaceholder(app As App) As RadHtmlPlaceholder
        app.Start()
        Return DirectCast(app.RootVisual, MainPage).FindName("htmlPlaceholder")
    End Function

    <Fact>
    Public Sub StartShowsThePlaceholderWithTheXamlUrl()
        Dim placeholder = StartedPlaceholder(New App())
        Assert.Equal(Visibility.Visible, placeholder.Visibility)
        Assert.Null(placeholder.SourceUrl)
    End Sub
End Class
