' Stand-in for the Telerik controls that the page uses: no HTML is shown and no animation is drawn.
Imports System.Windows
Imports System.Windows.Controls

Namespace Telerik.Windows.Controls
    Public Interface INotifyLayoutChange
        ReadOnly Property IsLayoutChanging As Boolean
        Event LayoutChangeStarted As EventHandler
        Event LayoutChangeEnded As EventHandler
    End Interface

    Public Class RadHtmlPlaceholder
        Inherits FrameworkElement
        Public Property SourceUrl As Uri
        Public Property HtmlPresenter As Browser.HtmlElement

        ' The presenter is made before the Loaded handlers run.
        Friend Overrides Sub OnLoaded()
            HtmlPresenter = New Browser.HtmlElement()
            MyBase.OnLoaded()
        End Sub
    End Class

    Public Class RadExpander
        Inherits ContentControl
        Implements INotifyLayoutChange
        Private m_isExpanded As Boolean = True
        Public ReadOnly Property IsLayoutChanging As Boolean Implements INotifyLayoutChange.IsLayoutChanging
        Public Event LayoutChangeStarted As EventHandler Implements INotifyLayoutChange.LayoutChangeStarted
        Public Event LayoutChangeEnded As EventHandler Implements INotifyLayoutChange.LayoutChangeEnded

        ' Setting it is a user's click; the animation's end is queued on the dispatcher.
        Public Property IsExpanded As Boolean
            Get
                Return m_isExpanded
            End Get
            Set(value As Boolean)
                m_isExpanded = value
                _IsLayoutChanging = True
                RaiseEvent LayoutChangeStarted(Me, EventArgs.Empty)
                Deployment.Current.Dispatcher.BeginInvoke(New Action(AddressOf EndLayoutChange))
            End Set
        End Property

        Private Sub EndLayoutChange()
            _IsLayoutChanging = False
            RaiseEvent LayoutChangeEnded(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
