' Stand-in for the Silverlight run-time and plug-in: the types the program uses, a XAML loader and a dispatcher; nothing is drawn.

Namespace System.Windows
    Public Enum Visibility
        Visible
        Collapsed
    End Enum

    Public Class RoutedEventArgs
        Inherits EventArgs
    End Class

    Public Class StartupEventArgs
        Inherits EventArgs
    End Class

    Public Class ApplicationUnhandledExceptionEventArgs
        Inherits EventArgs
        Public Property ExceptionObject As Exception
        Public Property Handled As Boolean
    End Class

    Public Class DependencyObject
    End Class

    Public Class FrameworkElement
        Inherits DependencyObject
        Friend ReadOnly Names As New Dictionary(Of String, Object)
        ''' <summary>
        ''' Settable here so the XAML builder can link children, whereas in Silverlight Parent is
        ''' read-only and set by the framework.
        ''' </summary>
        Public Property Parent As DependencyObject
        Public Property Visibility As Visibility
        Public Event Loaded(sender As Object, e As RoutedEventArgs)

        Public Function FindName(name As String) As Object
            Return Names.GetValueOrDefault(name)
        End Function

        ' Raises Loaded; containers pass it on to their content.
        Friend Overridable Sub OnLoaded()
            RaiseEvent Loaded(Me, New RoutedEventArgs())
        End Sub
    End Class

    Public Class Deployment
        Public Shared ReadOnly Property Current As New Deployment
        Public ReadOnly Property Dispatcher As New Threading.Dispatcher
    End Class

    Public Class Application
        Public Property RootVisual As FrameworkElement
        Public Event Startup(sender As Object, e As StartupEventArgs)
        Public Event [Exit] As EventHandler
        Public Event UnhandledException(sender As Object, e As ApplicationUnhandledExceptionEventArgs)

        ' The plug-in's start: Startup, then the root visual is loaded.
        Public Sub Start()
            Run(Sub()
                    RaiseEvent Startup(Me, New StartupEventArgs())
                    RootVisual.OnLoaded()
                End Sub)
        End Sub

        ' Queues the action and runs the dispatcher until its queue is empty, as the plug-in's loop does.
        Public Sub Run(action As Action)
            Dim dispatcher = Deployment.Current.Dispatcher
            dispatcher.BeginInvoke(action)
            Do While dispatcher.Pending.Count > 0
                Try
                    dispatcher.Pending.Dequeue().Invoke()
                Catch ex As Exception
                    Dim e As New ApplicationUnhandledExceptionEventArgs With {.ExceptionObject = If(TryCast(ex, Reflection.TargetInvocationException)?.InnerException, ex)}
                    RaiseEvent UnhandledException(Me, e)
                    If Not e.Handled Then Runtime.ExceptionServices.ExceptionDispatchInfo.Throw(e.ExceptionObject)
                End Try
            Loop
        End Sub

        ' Builds the embedded XAML that the locator's last segment names onto the component.
        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
            Using stream = component.GetType().Assembly.GetManifestResourceStream(resourceLocator.OriginalString.Split("/"c).Last())
                Build(component, component, XElement.Load(stream))
            End Using
        End Sub

        Private Shared Sub Build(component As Object, target As Object, element As XElement)
            For Each attribute In element.Attributes().Where(Function(a) Not a.IsNamespaceDeclaration AndAlso a.Name.LocalName <> "Class")
                Dim name = attribute.Name.LocalName
                Dim eventInfo = target.GetType().GetEvent(name)
                If name = "Name" Then
                    DirectCast(component, FrameworkElement).Names(attribute.Value) = target
                ElseIf eventInfo IsNot Nothing Then
                    eventInfo.AddEventHandler(target, [Delegate].CreateDelegate(eventInfo.EventHandlerType, component, attribute.Value))
                Else
                    Dim propertyInfo = target.GetType().GetProperty(name)
                    propertyInfo.SetValue(target, ComponentModel.TypeDescriptor.GetConverter(propertyInfo.PropertyType).ConvertFromInvariantString(attribute.Value))
                End If
            Next
            ' Property elements, whose names contain a dot, are skipped here, whereas the
            ' Silverlight XAML parser applies them.
            For Each child In element.Elements().Where(Function(c) Not c.Name.LocalName.Contains("."))
                Dim space = child.Name.NamespaceName
                space = If(space.StartsWith("clr-namespace:"), space.Substring(14).Split(";"c)(0), "System.Windows.Controls")
                Dim item As FrameworkElement = Activator.CreateInstance(GetType(Application).Assembly.GetType(space & "." & child.Name.LocalName))
                item.Parent = target
                If TypeOf target Is Controls.Grid Then target.Children.Add(item) Else target.Content = item
                Build(component, item, child)
            Next
        End Sub
    End Class
End Namespace

Namespace System.Windows.Threading
    Public Class Dispatcher
        Friend ReadOnly Pending As New Queue(Of Action)

        ''' <summary>
        ''' Silverlight's BeginInvoke returns a DispatcherOperation and runs on the UI thread's
        ''' loop; here it returns nothing and the action runs only when Application.Run drains the
        ''' queue.
        ''' </summary>
        Public Sub BeginInvoke(d As [Delegate], ParamArray args As Object())
            Pending.Enqueue(Sub() d.DynamicInvoke(args))
        End Sub
    End Class
End Namespace

Namespace System.Windows.Controls
    Public Class ContentControl
        Inherits FrameworkElement
        Public Property Content As Object

        Friend Overrides Sub OnLoaded()
            MyBase.OnLoaded()
            TryCast(Content, FrameworkElement)?.OnLoaded()
        End Sub
    End Class

    Public Class UserControl
        Inherits ContentControl
    End Class

    Public Class Grid
        Inherits FrameworkElement
        Public ReadOnly Property Children As New List(Of FrameworkElement)

        Friend Overrides Sub OnLoaded()
            MyBase.OnLoaded()
            Children.ForEach(Sub(child) child.OnLoaded())
        End Sub
    End Class
End Namespace

Namespace System.Windows.Media
    Public Class VisualTreeHelper
        Public Shared Function GetParent(reference As DependencyObject) As DependencyObject
            ' Returns the logical Parent, whereas Silverlight's GetParent walks the visual tree,
            ' where a ContentControl's content sits under template parts such as a
            ' ContentPresenter rather than directly under the control.
            Return TryCast(reference, FrameworkElement)?.Parent
        End Function
    End Class
End Namespace

Namespace System.Windows.Browser
    Public Class HtmlElement
    End Class

    Public Class HtmlPage
        Public Shared ReadOnly Property Window As New HtmlWindow
    End Class

    Public Class HtmlWindow
        ' Standard error stands for the browser's script console.
        Public Sub Eval(code As String)
            Console.Error.WriteLine(code)
        End Sub
    End Class
End Namespace
