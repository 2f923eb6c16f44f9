' The start: plays the plug-in and prints what the placeholder shows.
Imports Telerik.Windows.Controls

Module Program
    Sub Main()
        Dim app As New HtmlPlaceHolderSL3.App()
        app.Start()
        Dim placeholder As RadHtmlPlaceholder = app.RootVisual.FindName("htmlPlaceholder")
        Show("loaded", placeholder)
        ' Run returns only after the dispatcher queue is empty, so the change end queued by
        ' IsExpanded has run before the last Show.
        app.Run(Sub()
                    DirectCast(placeholder.Parent, RadExpander).IsExpanded = False
                    ' Printed before that queued end runs, so it shows the state during the
                    ' change.
                    Show("collapsing", placeholder)
                End Sub)
        Show("collapsed", placeholder)
    End Sub

    Sub Show(state As String, placeholder As RadHtmlPlaceholder)
        Console.WriteLine($"{state}: {placeholder.Visibility} {placeholder.SourceUrl}")
    End Sub
End Module
