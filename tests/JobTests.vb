Imports System.Windows
Imports HtmlPlaceHolderSL3
Imports Telerik.Windows.Controls
Imports Xunit

Public Class JobTests
    Private Shared ReadOnly Url As New Uri("http://www.example.com/")

    ''' <summary>
    ''' Start raises Startup and then Loaded through the tree in one dispatcher drain, so the
    ''' placeholder is looked up only after both.
    ''' </summary>
    Private Shared Function StartedPlaceholder(app As App) As RadHtmlPlaceholder
        app.Start()
        Return DirectCast(app.RootVisual, MainPage).FindName("htmlPlaceholder")
    End Function

    <Fact>
    Public Sub StartShowsThePlaceholderWithTheXamlUrl()
        Dim placeholder = StartedPlaceholder(New App())
        Assert.Equal(Visibility.Visible, placeholder.Visibility)
        Assert.Equal(Url, placeholder.SourceUrl)
    End Sub

    <Fact>
    Public Sub CollapsingTheExpanderHidesThePlaceholderUntilTheChangeEnds()
        Dim app As New App()
        Dim placeholder = StartedPlaceholder(app)
        Dim during As Visibility, duringUrl As Uri
        app.Run(Sub()
                    DirectCast(placeholder.Parent, RadExpander).IsExpanded = False
                    during = placeholder.Visibility
                    duringUrl = placeholder.SourceUrl
                    ' A second Loaded during the change must not bring the page back, because the
                    ' test expects SourceUrl to stay Nothing until the queued change end runs.
                    placeholder.OnLoaded() ' again, while hidden
                End Sub)
        Assert.Equal({Visibility.Collapsed, Visibility.Visible}, {during, placeholder.Visibility})
        Assert.Equal({Nothing, Url}, {duringUrl, placeholder.SourceUrl})
    End Sub

    <Fact>
    Public Sub TwoChangesKeepThePlaceholderHiddenUntilBothEnd()
        Dim app As New App()
        Dim placeholder = StartedPlaceholder(app)
        Dim expander As RadExpander = placeholder.Parent
        Dim between As Visibility
        app.Run(Sub()
                    expander.IsExpanded = False
                    ' The queue then holds the end of the first change, this capture and the end
                    ' of the second change, so the capture runs with one change ended and one
                    ' still open.
                    Deployment.Current.Dispatcher.BeginInvoke(New Action(Sub() between = placeholder.Visibility))
                    expander.IsExpanded = True
                End Sub)
        Assert.Equal({Visibility.Collapsed, Visibility.Visible}, {between, placeholder.Visibility})
    End Sub

    <Fact>
    Public Sub AnUnhandledErrorIsReportedToThePage()
        Dim errors As New IO.StringWriter()
        ' HtmlWindow.Eval writes to standard error, so redirecting it captures the script sent to
        ' the page.
        Console.SetError(errors)
        Call New App().Run(Sub() Throw New Exception("a ""b""" & vbCrLf & "c"))
        ' Run returned without rethrowing, so the App's UnhandledException handler must set
        ' Handled; the expected text has the message's double quotes as single quotes and CR LF as
        ' LF.
        Assert.StartsWith("throw new Error(""Unhandled Error in Silverlight Application a 'b'" & vbLf & "c   at ", errors.ToString())
    End Sub
End Class
