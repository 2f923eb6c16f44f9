' Hides a RadHtmlPlaceholder while any ancestor implementing INotifyLayoutChange is changing
' layout, then restores it. On load, the placeholder's URL is saved and the tree above it is
' walked; each such ancestor gets start and end handlers and raises a counter if it is already
' changing. The counter drives visibility: becoming one collapses the placeholder and clears its
' URL, and returning to zero shows it and reloads the saved URL.
Imports Telerik.Windows.Controls
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Windows.Media.Animation

Public Partial Class MainPage
    Inherits UserControl

#Region "Private members"

    Private sourceUri As Uri
    ''' <summary>
    ''' Number of ancestor layout changes in progress, always set through NestedCount.
    ''' </summary>
    Private m_nestedCount As Integer = 0
    Private m_IsLayoutChanging As Boolean

#End Region

#Region "Private properties"

    Private Property NestedCount As Integer
        Get
            Return Me.m_nestedCount
        End Get
        Set(value As Integer)
            ' Clamps at zero so an extra end event cannot push the count negative.
            If value < 0 Then
                value = 0
            End If
            Me.m_nestedCount = value
            ' For example, 0 to 1 hides, 1 to 2 does nothing, and 1 to 0 restores.
            If Me.m_nestedCount = 1 Then
                If Me.htmlPlaceholder.HtmlPresenter IsNot Nothing Then
                    Me.htmlPlaceholder.Visibility = Visibility.Collapsed
                    Me.htmlPlaceholder.SourceUrl = Nothing
                End If
            ElseIf Me.m_nestedCount = 0 AndAlso Me.htmlPlaceholder.Visibility = Visibility.Collapsed Then
                Me.htmlPlaceholder.Visibility = Visibility.Visible
                Me.htmlPlaceholder.SourceUrl = Me.sourceUri
            End If
        End Set
    End Property

    Private Property IsLayoutChanging As Boolean
        Get
            Return Me.m_IsLayoutChanging
        End Get
        Set(value As Boolean)
            Me.m_IsLayoutChanging = value
        End Set
    End Property

#End Region

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

#Region "Private methods"

    Private Sub AttachToINotifyLayoutChange(holder As RadHtmlPlaceholder)
        ' Resets the counter before counting ancestors again.
        Me.ClearNotifyLayoutChangeParents()
        Dim notifyLayoutChange As INotifyLayoutChange
        Dim parent As DependencyObject = holder.Parent
        While parent IsNot Nothing
            notifyLayoutChange = TryCast(parent, INotifyLayoutChange)
            If notifyLayoutChange IsNot Nothing Then
                Me.AddNotifyLayoutChangeParent(notifyLayoutChange)
                ' OrElse means that once this flag is true, later walks leave it true.
                Me.IsLayoutChanging = Me.IsLayoutChanging OrElse notifyLayoutChange.IsLayoutChanging
            End If
            ' Walks up through visual parents rather than logical parents.
            parent = VisualTreeHelper.GetParent(parent)
        End While
    End Sub

    Private Sub AddNotifyLayoutChangeParent(parent As INotifyLayoutChange)
        AddHandler parent.LayoutChangeStarted, AddressOf ParentElement_LayoutChangeStarted
        AddHandler parent.LayoutChangeEnded, AddressOf ParentElement_LayoutChangeEnded
        If parent.IsLayoutChanging Then
            Me.NestedCount += 1
        End If
    End Sub

    Private Sub ClearNotifyLayoutChangeParents()
        Me.NestedCount = 0
    End Sub

    Private Sub ParentElement_LayoutChangeEnded(sender As Object, e As EventArgs)
        Me.NestedCount -= 1
    End Sub

    Private Sub ParentElement_LayoutChangeStarted(sender As Object, e As EventArgs)
        Me.NestedCount += 1
    End Sub

    Private Sub HtmlPlaceholder_Loaded(sender As Object, e As RoutedEventArgs)
        ' Keeps the earlier saved URL when the placeholder's URL is Nothing.
        sourceUri = If(TryCast(sender, RadHtmlPlaceholder).SourceUrl, sourceUri)
        Me.AttachToINotifyLayoutChange(TryCast(sender, RadHtmlPlaceholder))
    End Sub

#End Region

End Class
